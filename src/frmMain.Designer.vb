Partial Class frmMain
    Inherits System.Windows.Forms.Form

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.mnuAn = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuMeal = New System.Windows.Forms.MenuItem
		Me.mnumealtab = New System.Windows.Forms.MenuItem
		Me.mnuTotmeal = New System.Windows.Forms.MenuItem
		Me.mnuColour = New System.Windows.Forms.MenuItem
		Me.mnuGrm = New System.Windows.Forms.MenuItem
		Me.mnuDay = New System.Windows.Forms.MenuItem
		Me.mnudaytab = New System.Windows.Forms.MenuItem
		Me.mnuTotday = New System.Windows.Forms.MenuItem
		Me.mnuDaydrv = New System.Windows.Forms.MenuItem
		Me.mnuRdaday = New System.Windows.Forms.MenuItem
		Me.mnuGrd = New System.Windows.Forms.MenuItem
		Me.mnuWeek = New System.Windows.Forms.MenuItem
		Me.mnuTotweek = New System.Windows.Forms.MenuItem
		Me.mnuWeekdrv = New System.Windows.Forms.MenuItem
		Me.mnuRdaweek = New System.Windows.Forms.MenuItem
		Me.mnuGrw = New System.Windows.Forms.MenuItem
		Me.mnuNutfoods = New System.Windows.Forms.MenuItem
		Me.mnuPie = New System.Windows.Forms.MenuItem
		Me.mnuWeekcomp = New System.Windows.Forms.MenuItem
		Me.mnuReport = New System.Windows.Forms.MenuItem
		Me.mnuMacro = New System.Windows.Forms.MenuItem
		Me.mnuQuiz = New System.Windows.Forms.MenuItem
		Me.mnuBoys = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuCh2 = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExp = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuCereals = New System.Windows.Forms.MenuItem
		Me.Fi1 = New System.Windows.Forms.MenuItem
		Me.Fi2 = New System.Windows.Forms.MenuItem
		Me.Fi3 = New System.Windows.Forms.MenuItem
		Me.Fi4 = New System.Windows.Forms.MenuItem
		Me.Fi5 = New System.Windows.Forms.MenuItem
		Me.Fi6 = New System.Windows.Forms.MenuItem
		Me.Fi7 = New System.Windows.Forms.MenuItem
		Me.Fi8 = New System.Windows.Forms.MenuItem
		Me.Fi9 = New System.Windows.Forms.MenuItem
		Me.Fi10 = New System.Windows.Forms.MenuItem
		Me.Fi11 = New System.Windows.Forms.MenuItem
		Me.Fi12 = New System.Windows.Forms.MenuItem
		Me.Fi13 = New System.Windows.Forms.MenuItem
		Me.mnuMilk = New System.Windows.Forms.MenuItem
		Me.mnuCow = New System.Windows.Forms.MenuItem
		Me.Fi14 = New System.Windows.Forms.MenuItem
		Me.Fi15 = New System.Windows.Forms.MenuItem
		Me.Fi16 = New System.Windows.Forms.MenuItem
		Me.Fi17 = New System.Windows.Forms.MenuItem
		Me.Fi18 = New System.Windows.Forms.MenuItem
		Me.Fi19 = New System.Windows.Forms.MenuItem
		Me.mnuInf = New System.Windows.Forms.MenuItem
		Me.Fi20 = New System.Windows.Forms.MenuItem
		Me.Fi21 = New System.Windows.Forms.MenuItem
		Me.Fi22 = New System.Windows.Forms.MenuItem
		Me.Fi23 = New System.Windows.Forms.MenuItem
		Me.Fi24 = New System.Windows.Forms.MenuItem
		Me.mnuCream = New System.Windows.Forms.MenuItem
		Me.Fi25 = New System.Windows.Forms.MenuItem
		Me.Fi26 = New System.Windows.Forms.MenuItem
		Me.Fi27 = New System.Windows.Forms.MenuItem
		Me.Fi28 = New System.Windows.Forms.MenuItem
		Me.Fi29 = New System.Windows.Forms.MenuItem
		Me.Fi30 = New System.Windows.Forms.MenuItem
		Me.mnuYog = New System.Windows.Forms.MenuItem
		Me.Fi31 = New System.Windows.Forms.MenuItem
		Me.Fi32 = New System.Windows.Forms.MenuItem
		Me.Fi33 = New System.Windows.Forms.MenuItem
		Me.Fi34 = New System.Windows.Forms.MenuItem
		Me.Fi35 = New System.Windows.Forms.MenuItem
		Me.Fi36 = New System.Windows.Forms.MenuItem
		Me.Fi37 = New System.Windows.Forms.MenuItem
		Me.mnuFiEgg = New System.Windows.Forms.MenuItem
		Me.Fi38 = New System.Windows.Forms.MenuItem
		Me.mnuEgdish = New System.Windows.Forms.MenuItem
		Me.Fi39 = New System.Windows.Forms.MenuItem
		Me.Fi40 = New System.Windows.Forms.MenuItem
		Me.mnuFiVeg = New System.Windows.Forms.MenuItem
		Me.mnuPot = New System.Windows.Forms.MenuItem
		Me.Fi41 = New System.Windows.Forms.MenuItem
		Me.Fi42 = New System.Windows.Forms.MenuItem
		Me.Fi43 = New System.Windows.Forms.MenuItem
		Me.Fi44 = New System.Windows.Forms.MenuItem
		Me.Fi45 = New System.Windows.Forms.MenuItem
		Me.Fi46 = New System.Windows.Forms.MenuItem
		Me.Fi47 = New System.Windows.Forms.MenuItem
		Me.Fi48 = New System.Windows.Forms.MenuItem
		Me.Fi49 = New System.Windows.Forms.MenuItem
		Me.mnuFiFruit = New System.Windows.Forms.MenuItem
		Me.Fi50 = New System.Windows.Forms.MenuItem
		Me.Fi51 = New System.Windows.Forms.MenuItem
		Me.Fi52 = New System.Windows.Forms.MenuItem
		Me.Fi53 = New System.Windows.Forms.MenuItem
		Me.MnuBaby = New System.Windows.Forms.MenuItem
		Me.Fi54 = New System.Windows.Forms.MenuItem
		Me.Fi55 = New System.Windows.Forms.MenuItem
		Me.mnuFish = New System.Windows.Forms.MenuItem
		Me.Fi56 = New System.Windows.Forms.MenuItem
		Me.Fi57 = New System.Windows.Forms.MenuItem
		Me.Fi58 = New System.Windows.Forms.MenuItem
		Me.Fi59 = New System.Windows.Forms.MenuItem
		Me.Fi60 = New System.Windows.Forms.MenuItem
		Me.mnuMeat = New System.Windows.Forms.MenuItem
		Me.mnuMeat2 = New System.Windows.Forms.MenuItem
		Me.Fi61 = New System.Windows.Forms.MenuItem
		Me.Fi62 = New System.Windows.Forms.MenuItem
		Me.Fi63 = New System.Windows.Forms.MenuItem
		Me.Fi64 = New System.Windows.Forms.MenuItem
		Me.Fi65 = New System.Windows.Forms.MenuItem
		Me.mnuPoul = New System.Windows.Forms.MenuItem
		Me.Fi66 = New System.Windows.Forms.MenuItem
		Me.Fi67 = New System.Windows.Forms.MenuItem
		Me.Fi68 = New System.Windows.Forms.MenuItem
		Me.Fi70 = New System.Windows.Forms.MenuItem
		Me.Fi71 = New System.Windows.Forms.MenuItem
		Me.Fi72 = New System.Windows.Forms.MenuItem
		Me.Fi73 = New System.Windows.Forms.MenuItem
		Me.Fi74 = New System.Windows.Forms.MenuItem
		Me.mnuGame = New System.Windows.Forms.MenuItem
		Me.Fi75 = New System.Windows.Forms.MenuItem
		Me.Fi76 = New System.Windows.Forms.MenuItem
		Me.Fi77 = New System.Windows.Forms.MenuItem
		Me.Fi78 = New System.Windows.Forms.MenuItem
		Me.Fi79 = New System.Windows.Forms.MenuItem
		Me.Fi80 = New System.Windows.Forms.MenuItem
		Me.mnuFats = New System.Windows.Forms.MenuItem
		Me.Fi81 = New System.Windows.Forms.MenuItem
		Me.Fi82 = New System.Windows.Forms.MenuItem
		Me.Fi83 = New System.Windows.Forms.MenuItem
		Me.Fi84 = New System.Windows.Forms.MenuItem
		Me.mnuBev = New System.Windows.Forms.MenuItem
		Me.Fi85 = New System.Windows.Forms.MenuItem
		Me.Fi86 = New System.Windows.Forms.MenuItem
		Me.Fi87 = New System.Windows.Forms.MenuItem
		Me.Fi88 = New System.Windows.Forms.MenuItem
		Me.mnuAlc = New System.Windows.Forms.MenuItem
		Me.Fi89 = New System.Windows.Forms.MenuItem
		Me.Fi90 = New System.Windows.Forms.MenuItem
		Me.Fi91 = New System.Windows.Forms.MenuItem
		Me.Fi92 = New System.Windows.Forms.MenuItem
		Me.Fi93 = New System.Windows.Forms.MenuItem
		Me.Fi94 = New System.Windows.Forms.MenuItem
		Me.Fi95 = New System.Windows.Forms.MenuItem
		Me.mnuConf = New System.Windows.Forms.MenuItem
		Me.Fi96 = New System.Windows.Forms.MenuItem
		Me.Fi97 = New System.Windows.Forms.MenuItem
		Me.mnuSna = New System.Windows.Forms.MenuItem
		Me.Fi98 = New System.Windows.Forms.MenuItem
		Me.Fi99 = New System.Windows.Forms.MenuItem
		Me.Fi100 = New System.Windows.Forms.MenuItem
		Me.mnuMisc = New System.Windows.Forms.MenuItem
		Me.Fi101 = New System.Windows.Forms.MenuItem
		Me.Fi102 = New System.Windows.Forms.MenuItem
		Me.Fi103 = New System.Windows.Forms.MenuItem
		Me.Fi104 = New System.Windows.Forms.MenuItem
		Me.Fi105 = New System.Windows.Forms.MenuItem
		Me.Fi106 = New System.Windows.Forms.MenuItem
		Me.Fi107 = New System.Windows.Forms.MenuItem
		Me.mnuExpa = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpb = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpba = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpbf = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpbj = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpbn = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpc = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpca = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpd = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpda = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpf = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpif = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpj = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpm = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpma = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpmc = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpme = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpo = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpp = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpq = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpse = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpsn = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuExpw = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuFd = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuFifoods = New System.Windows.Forms.MenuItem
		Me.mnuFried = New System.Windows.Forms.MenuItem
		Me.mnuVispor = New System.Windows.Forms.MenuItem
		Me.mnuKind = New System.Windows.Forms.MenuItem
		Me.mnuFi = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuNewwsp = New System.Windows.Forms.MenuItem
		Me.mnuOpwsp = New System.Windows.Forms.MenuItem
		Me.mnuEditPerson = New System.Windows.Forms.MenuItem
		Me.mnuNewrcpfi = New System.Windows.Forms.MenuItem
		Me.mnuExit = New System.Windows.Forms.MenuItem
		Me.mnuHe = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuHcontents = New System.Windows.Forms.MenuItem
		Me.mnuNutabb = New System.Windows.Forms.MenuItem
		Me.mnuHdyn = New System.Windows.Forms.MenuItem
		Me.mnuAbout = New System.Windows.Forms.MenuItem
		Me.mnuMen = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuMs = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuNtr = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuO = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuAdfind = New System.Windows.Forms.MenuItem
		Me.mnuOrder = New System.Windows.Forms.MenuItem
		Me.mnuSetup = New System.Windows.Forms.MenuItem
		Me.mnuOpt = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuOwn = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuRes = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuSpread = New System.Windows.Forms.MenuItem
		Me.mnuSpmeal = New System.Windows.Forms.MenuItem
		Me.mnuSpday = New System.Windows.Forms.MenuItem
		Me.mnuSpdiet = New System.Windows.Forms.MenuItem
		Me.mnuCreate = New System.Windows.Forms.MenuItem
		Me.mnuCusnew = New System.Windows.Forms.MenuItem
		Me.mnuSQL = New System.Windows.Forms.MenuItem
		Me.mnuQuest = New System.Windows.Forms.MenuItem
		Me.mnuQopen = New System.Windows.Forms.MenuItem
		Me.mnuQtype = New System.Windows.Forms.MenuItem
		Me.mnuPortions = New System.Windows.Forms.MenuItem
		Me.mnuEntquest = New System.Windows.Forms.MenuItem
		Me.mnuCalib = New System.Windows.Forms.MenuItem
		Me.mnuAnalquest = New System.Windows.Forms.MenuItem
		Me.mnuWebquest = New System.Windows.Forms.MenuItem
		Me.mnuVi = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuVi2 = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuVi3 = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuView = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuEasy = New System.Windows.Forms.MenuItem
		Me.mnuFlist = New System.Windows.Forms.MenuItem
		Me.mnuAct = New System.Windows.Forms.MenuItem
		Me.mnuWomen = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnugirls = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.mnuq = New Microsoft.VisualBasic.Compatibility.VB6.MenuItemArray(Me.components)
		Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
		Me.mnuFile = New System.Windows.Forms.MenuItem
		Me.mnuCus = New System.Windows.Forms.MenuItem
		Me.mnuCusdays = New System.Windows.Forms.MenuItem
		Me.mnuCusmeals = New System.Windows.Forms.MenuItem
		Me.mnuStandard = New System.Windows.Forms.MenuItem
		Me.mnuOpendiet = New System.Windows.Forms.MenuItem
		Me.mnuSavediet = New System.Windows.Forms.MenuItem
		Me.mnuActopen = New System.Windows.Forms.MenuItem
		Me.mnuActsave = New System.Windows.Forms.MenuItem
		Me.mnuCombine = New System.Windows.Forms.MenuItem
		Me.mnuAddpers = New System.Windows.Forms.MenuItem
		Me.mnuFindpers = New System.Windows.Forms.MenuItem
		Me.mnuDel = New System.Windows.Forms.MenuItem
		Me.mnuSelrcpfi = New System.Windows.Forms.MenuItem
		Me.mnuAddlocal = New System.Windows.Forms.MenuItem
		Me.mnuEditlocal = New System.Windows.Forms.MenuItem
		Me.mnuAddrda = New System.Windows.Forms.MenuItem
		Me.mnuRdaedit = New System.Windows.Forms.MenuItem
		Me.mnuOut = New System.Windows.Forms.MenuItem
		Me.mnuCopy = New System.Windows.Forms.MenuItem
		Me.mnuSave = New System.Windows.Forms.MenuItem
		Me.mnuPrint = New System.Windows.Forms.MenuItem
		Me.mnuSavint = New System.Windows.Forms.MenuItem
		Me.mnuSavlab = New System.Windows.Forms.MenuItem
		Me.mnuCrQuiz = New System.Windows.Forms.MenuItem
		Me.mnuV = New System.Windows.Forms.MenuItem
		Me.mnuSteasy = New System.Windows.Forms.MenuItem
		Me.mnuRecipe = New System.Windows.Forms.MenuItem
		Me.mnuFindrec = New System.Windows.Forms.MenuItem
		Me.mnuListrec = New System.Windows.Forms.MenuItem
		Me.mnuNewrec = New System.Windows.Forms.MenuItem
		Me.mnuCook = New System.Windows.Forms.MenuItem
		Me.mnuUserec = New System.Windows.Forms.MenuItem
		Me.mnuLabel = New System.Windows.Forms.MenuItem
		Me.mnuRecbook = New System.Windows.Forms.MenuItem
		Me.mnuExrecip = New System.Windows.Forms.MenuItem
		Me.mnuDassist = New System.Windows.Forms.MenuItem
		Me.mnuUS = New System.Windows.Forms.MenuItem
		Me.us1 = New System.Windows.Forms.MenuItem
		Me.us2 = New System.Windows.Forms.MenuItem
		Me.us3 = New System.Windows.Forms.MenuItem
		Me.us4 = New System.Windows.Forms.MenuItem
		Me.us5 = New System.Windows.Forms.MenuItem
		Me.us6 = New System.Windows.Forms.MenuItem
		Me.us7 = New System.Windows.Forms.MenuItem
		Me.us8 = New System.Windows.Forms.MenuItem
		Me.us9 = New System.Windows.Forms.MenuItem
		Me.us10 = New System.Windows.Forms.MenuItem
		Me.us11 = New System.Windows.Forms.MenuItem
		Me.us12 = New System.Windows.Forms.MenuItem
		Me.us13 = New System.Windows.Forms.MenuItem
		Me.us14 = New System.Windows.Forms.MenuItem
		Me.us15 = New System.Windows.Forms.MenuItem
		Me.us16 = New System.Windows.Forms.MenuItem
		Me.us17 = New System.Windows.Forms.MenuItem
		Me.us18 = New System.Windows.Forms.MenuItem
		Me.us19 = New System.Windows.Forms.MenuItem
		Me.us20 = New System.Windows.Forms.MenuItem
		Me.us21 = New System.Windows.Forms.MenuItem
		Me.us22 = New System.Windows.Forms.MenuItem
		Me.us23 = New System.Windows.Forms.MenuItem
		Me.us24 = New System.Windows.Forms.MenuItem
		Me.mnuAnal = New System.Windows.Forms.MenuItem
		Me.mnuAnalcus = New System.Windows.Forms.MenuItem
		Me.mnuActanal = New System.Windows.Forms.MenuItem
		Me.mnuSet = New System.Windows.Forms.MenuItem
		Me.mnuFicomp = New System.Windows.Forms.MenuItem
		Me.mnuPersonadd = New System.Windows.Forms.MenuItem
		Me.mnuFace = New System.Windows.Forms.MenuItem
		Me.mnuFsens = New System.Windows.Forms.MenuItem
		Me.mnuFsatsens = New System.Windows.Forms.MenuItem
		Me.mnuFnmessens = New System.Windows.Forms.MenuItem
		Me.mnuffibsens = New System.Windows.Forms.MenuItem
		Me.mnuFdefaults = New System.Windows.Forms.MenuItem
		Me.mnuRepupd = New System.Windows.Forms.MenuItem
		Me.mnuRDAchoose = New System.Windows.Forms.MenuItem
		Me.mnuBox = New System.Windows.Forms.MenuItem
		Me.mnuSus = New System.Windows.Forms.MenuItem
		Me.da = New System.Windows.Forms.MenuItem
		Me.en = New System.Windows.Forms.MenuItem
		Me.fi = New System.Windows.Forms.MenuItem
		Me.fr = New System.Windows.Forms.MenuItem
		Me.ge = New System.Windows.Forms.MenuItem
		Me.it = New System.Windows.Forms.MenuItem
		Me.li = New System.Windows.Forms.MenuItem
		Me.ma = New System.Windows.Forms.MenuItem
		Me.pl = New System.Windows.Forms.MenuItem
		Me.pr = New System.Windows.Forms.MenuItem
		Me.sp = New System.Windows.Forms.MenuItem
		Me.mnuResearch = New System.Windows.Forms.MenuItem
		Me.mnuOpendb = New System.Windows.Forms.MenuItem
		Me.mnuFGA = New System.Windows.Forms.MenuItem
		Me.mnuFinord = New System.Windows.Forms.MenuItem
		Me.mnuQuery = New System.Windows.Forms.MenuItem
		Me.mnuOpensql = New System.Windows.Forms.MenuItem
		Me.mnuSavesql = New System.Windows.Forms.MenuItem
		Me.mnuPass = New System.Windows.Forms.MenuItem
		Me.mnuChpass = New System.Windows.Forms.MenuItem
		Me.mnuUpdiet = New System.Windows.Forms.MenuItem
		Me.mnuEdprods = New System.Windows.Forms.MenuItem
		Me.mnuRefine = New System.Windows.Forms.MenuItem
		Me.mnuLocglob = New System.Windows.Forms.MenuItem
		Me.mnuDown = New System.Windows.Forms.MenuItem
		Me.mnufdtables = New System.Windows.Forms.MenuItem
		Me.mnuHelp = New System.Windows.Forms.MenuItem
		Me.mnuHkey = New System.Windows.Forms.MenuItem
		Me.mnuVideos = New System.Windows.Forms.MenuItem
		Me.mnuFAQ = New System.Windows.Forms.MenuItem
		Me.mnuNotes = New System.Windows.Forms.MenuItem
		Me.mnuManual = New System.Windows.Forms.MenuItem
		Me.ComboBox1 = New System.Windows.Forms.ComboBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.TextBox1 = New System.Windows.Forms.TextBox
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.Label2 = New System.Windows.Forms.Label
		Me.PictureBox1 = New System.Windows.Forms.PictureBox
		Me.PictureBox2 = New System.Windows.Forms.PictureBox
		Me.TextBox2 = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.CheckBox1 = New System.Windows.Forms.CheckBox
		Me.ComboBox2 = New System.Windows.Forms.ComboBox
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
		Me.Label4 = New System.Windows.Forms.Label
		Me.Button2 = New System.Windows.Forms.Button
		Me.Button3 = New System.Windows.Forms.Button
		Me.Button5 = New System.Windows.Forms.Button
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.ComboBox3 = New System.Windows.Forms.ComboBox
		Me.ComboBox4 = New System.Windows.Forms.ComboBox
		Me.PictureBox3 = New System.Windows.Forms.PictureBox
		Me.PictureBox4 = New System.Windows.Forms.PictureBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.TextBox3 = New System.Windows.Forms.TextBox
		Me.Label8 = New System.Windows.Forms.Label
		Me.WebClient1 = New System.Net.WebClient
		Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
		Me.PictureBox6 = New System.Windows.Forms.PictureBox
		Me.TextBox4 = New System.Windows.Forms.TextBox
		Me.TextBox5 = New System.Windows.Forms.TextBox
		Me.Button1 = New System.Windows.Forms.Button
		Me.ListBox1 = New System.Windows.Forms.ListBox
		Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
		Me.WebBrowser2 = New System.Windows.Forms.WebBrowser
		CType(Me.mnuAn, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuBoys, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuCh2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpa, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpb, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpba, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpbf, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpbj, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpbn, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpc, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpca, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpd, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpda, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpf, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpif, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpj, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpm, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpma, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpmc, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpme, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpp, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpq, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpse, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpsn, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuExpw, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuFd, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuFi, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuHe, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuMen, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuMs, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuNtr, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuO, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOpt, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuOwn, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuRes, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuVi, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuVi2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuVi3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuView, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuWomen, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnugirls, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.mnuq, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'mnuMeal
		'
		Me.mnuMeal.Index = 0
		Me.mnuAn.SetIndex(Me.mnuMeal, CType(0, Short))
		Me.mnuMeal.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnumealtab, Me.mnuTotmeal, Me.mnuColour, Me.mnuGrm})
		Me.mnuMeal.Text = "Meal or recipe"
		'
		'mnumealtab
		'
		Me.mnumealtab.Index = 0
		Me.mnumealtab.Text = "Table"
		'
		'mnuTotmeal
		'
		Me.mnuTotmeal.Index = 1
		Me.mnuTotmeal.Text = "Totals"
		'
		'mnuColour
		'
		Me.mnuColour.Index = 2
		Me.mnuColour.Text = "Colour analysis"
		'
		'mnuGrm
		'
		Me.mnuGrm.Index = 3
		Me.mnuGrm.Text = "Graph"
		'
		'mnuDay
		'
		Me.mnuDay.Index = 1
		Me.mnuAn.SetIndex(Me.mnuDay, CType(3, Short))
		Me.mnuDay.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnudaytab, Me.mnuTotday, Me.mnuDaydrv, Me.mnuRdaday, Me.mnuGrd})
		Me.mnuDay.Text = "Day"
		'
		'mnudaytab
		'
		Me.mnudaytab.Index = 0
		Me.mnudaytab.Text = "Table"
		'
		'mnuTotday
		'
		Me.mnuTotday.Index = 1
		Me.mnuTotday.Text = "Totals"
		'
		'mnuDaydrv
		'
		Me.mnuDaydrv.Index = 2
		Me.mnuDaydrv.Text = "Per DRV"
		'
		'mnuRdaday
		'
		Me.mnuRdaday.Index = 3
		Me.mnuRdaday.Text = "Per RDA"
		Me.mnuRdaday.Visible = False
		'
		'mnuGrd
		'
		Me.mnuGrd.Index = 4
		Me.mnuGrd.Text = "Graph"
		'
		'mnuWeek
		'
		Me.mnuWeek.Index = 2
		Me.mnuAn.SetIndex(Me.mnuWeek, CType(5, Short))
		Me.mnuWeek.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTotweek, Me.mnuWeekdrv, Me.mnuRdaweek, Me.mnuGrw, Me.mnuNutfoods, Me.mnuPie, Me.mnuWeekcomp, Me.mnuReport, Me.mnuMacro})
		Me.mnuWeek.Text = "Up to a week"
		'
		'mnuTotweek
		'
		Me.mnuTotweek.Index = 0
		Me.mnuTotweek.Text = "Totals"
		'
		'mnuWeekdrv
		'
		Me.mnuWeekdrv.Index = 1
		Me.mnuWeekdrv.Text = "Per DRV"
		'
		'mnuRdaweek
		'
		Me.mnuRdaweek.Index = 2
		Me.mnuRdaweek.Text = "Per RDA"
		Me.mnuRdaweek.Visible = False
		'
		'mnuGrw
		'
		Me.mnuGrw.Index = 3
		Me.mnuGrw.Text = "Graph"
		'
		'mnuNutfoods
		'
		Me.mnuNutfoods.Index = 4
		Me.mnuAn.SetIndex(Me.mnuNutfoods, CType(13, Short))
		Me.mnuNutfoods.Text = "Nutrient"
		'
		'mnuPie
		'
		Me.mnuPie.Index = 5
		Me.mnuAn.SetIndex(Me.mnuPie, CType(14, Short))
		Me.mnuPie.Text = "Food groups"
		'
		'mnuWeekcomp
		'
		Me.mnuWeekcomp.Index = 6
		Me.mnuWeekcomp.Text = "Comprehensive"
		'
		'mnuReport
		'
		Me.mnuReport.Index = 7
		Me.mnuAn.SetIndex(Me.mnuReport, CType(12, Short))
		Me.mnuReport.Text = "Report"
		'
		'mnuMacro
		'
		Me.mnuMacro.Index = 8
		Me.mnuMacro.Text = "Macronutrients"
		'
		'mnuQuiz
		'
		Me.mnuQuiz.Index = 6
		Me.mnuAn.SetIndex(Me.mnuQuiz, CType(9, Short))
		Me.mnuQuiz.Text = "Quiz"
		'
		'mnuCereals
		'
		Me.mnuExp.SetIndex(Me.mnuCereals, CType(0, Short))
		Me.mnuCereals.Index = 0
		Me.mnuCereals.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi1, Me.Fi2, Me.Fi3, Me.Fi4, Me.Fi5, Me.Fi6, Me.Fi7, Me.Fi8, Me.Fi9, Me.Fi10, Me.Fi11, Me.Fi12, Me.Fi13})
		Me.mnuCereals.Text = "Cereals and cereal products"
		'
		'Fi1
		'
		Me.Fi1.Index = 0
		Me.mnuExpa.SetIndex(Me.Fi1, CType(0, Short))
		Me.Fi1.Text = "Flours, grains and starches"
		'
		'Fi2
		'
		Me.Fi2.Index = 1
		Me.mnuExpa.SetIndex(Me.Fi2, CType(1, Short))
		Me.Fi2.Text = "Rice"
		'
		'Fi3
		'
		Me.Fi3.Index = 2
		Me.mnuExpa.SetIndex(Me.Fi3, CType(2, Short))
		Me.Fi3.Text = "Pasta"
		'
		'Fi4
		'
		Me.Fi4.Index = 3
		Me.mnuExpa.SetIndex(Me.Fi4, CType(3, Short))
		Me.Fi4.Text = "Breads"
		'
		'Fi5
		'
		Me.Fi5.Index = 4
		Me.mnuExpa.SetIndex(Me.Fi5, CType(4, Short))
		Me.Fi5.Text = "Rolls"
		'
		'Fi6
		'
		Me.Fi6.Index = 5
		Me.mnuExpa.SetIndex(Me.Fi6, CType(5, Short))
		Me.Fi6.Text = "Breakfast cereals"
		'
		'Fi7
		'
		Me.Fi7.Index = 6
		Me.mnuExpa.SetIndex(Me.Fi7, CType(6, Short))
		Me.Fi7.Text = "Infant cereal foods"
		'
		'Fi8
		'
		Me.Fi8.Index = 7
		Me.mnuExpa.SetIndex(Me.Fi8, CType(7, Short))
		Me.Fi8.Text = "Biscuits"
		'
		'Fi9
		'
		Me.Fi9.Index = 8
		Me.mnuExpa.SetIndex(Me.Fi9, CType(8, Short))
		Me.Fi9.Text = "Cakes"
		'
		'Fi10
		'
		Me.Fi10.Index = 9
		Me.mnuExpa.SetIndex(Me.Fi10, CType(9, Short))
		Me.Fi10.Text = "Pastry"
		'
		'Fi11
		'
		Me.Fi11.Index = 10
		Me.mnuExpa.SetIndex(Me.Fi11, CType(10, Short))
		Me.Fi11.Text = "Buns and pastries"
		'
		'Fi12
		'
		Me.Fi12.Index = 11
		Me.mnuExpa.SetIndex(Me.Fi12, CType(11, Short))
		Me.Fi12.Text = "Puddings"
		'
		'Fi13
		'
		Me.Fi13.Index = 12
		Me.mnuExpa.SetIndex(Me.Fi13, CType(12, Short))
		Me.Fi13.Text = "Savouries"
		'
		'mnuMilk
		'
		Me.mnuExp.SetIndex(Me.mnuMilk, CType(1, Short))
		Me.mnuMilk.Index = 1
		Me.mnuMilk.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCow, Me.Fi19, Me.mnuInf, Me.Fi24, Me.mnuCream, Me.Fi30, Me.mnuYog, Me.Fi34, Me.Fi35, Me.Fi36, Me.Fi37})
		Me.mnuMilk.Text = "Milk and milk products"
		'
		'mnuCow
		'
		Me.mnuCow.Index = 0
		Me.mnuExpb.SetIndex(Me.mnuCow, CType(0, Short))
		Me.mnuCow.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi14, Me.Fi15, Me.Fi16, Me.Fi17, Me.Fi18})
		Me.mnuCow.Text = "Cows milk"
		'
		'Fi14
		'
		Me.Fi14.Index = 0
		Me.mnuExpba.SetIndex(Me.Fi14, CType(0, Short))
		Me.Fi14.Text = "Skimmed milk"
		'
		'Fi15
		'
		Me.Fi15.Index = 1
		Me.mnuExpba.SetIndex(Me.Fi15, CType(1, Short))
		Me.Fi15.Text = "Semi-skimmed milk"
		'
		'Fi16
		'
		Me.Fi16.Index = 2
		Me.mnuExpba.SetIndex(Me.Fi16, CType(2, Short))
		Me.Fi16.Text = "Whole milk"
		'
		'Fi17
		'
		Me.Fi17.Index = 3
		Me.mnuExpba.SetIndex(Me.Fi17, CType(3, Short))
		Me.Fi17.Text = "Channel Island milk"
		'
		'Fi18
		'
		Me.Fi18.Index = 4
		Me.mnuExpba.SetIndex(Me.Fi18, CType(4, Short))
		Me.Fi18.Text = "Processed milks"
		'
		'Fi19
		'
		Me.Fi19.Index = 1
		Me.mnuExpb.SetIndex(Me.Fi19, CType(1, Short))
		Me.Fi19.Text = "Other milks"
		'
		'mnuInf
		'
		Me.mnuInf.Index = 2
		Me.mnuExpb.SetIndex(Me.mnuInf, CType(2, Short))
		Me.mnuInf.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi20, Me.Fi21, Me.Fi22, Me.Fi23})
		Me.mnuInf.Text = "Infant formulas"
		'
		'Fi20
		'
		Me.mnuExpbf.SetIndex(Me.Fi20, CType(0, Short))
		Me.Fi20.Index = 0
		Me.Fi20.Text = "Whey-based modified milks"
		'
		'Fi21
		'
		Me.mnuExpbf.SetIndex(Me.Fi21, CType(1, Short))
		Me.Fi21.Index = 1
		Me.Fi21.Text = "Non-whey-based modified milks"
		'
		'Fi22
		'
		Me.mnuExpbf.SetIndex(Me.Fi22, CType(2, Short))
		Me.Fi22.Index = 2
		Me.Fi22.Text = "Soya-based modified milks"
		'
		'Fi23
		'
		Me.mnuExpbf.SetIndex(Me.Fi23, CType(3, Short))
		Me.Fi23.Index = 3
		Me.Fi23.Text = "Follow-on formulas"
		'
		'Fi24
		'
		Me.Fi24.Index = 3
		Me.mnuExpb.SetIndex(Me.Fi24, CType(3, Short))
		Me.Fi24.Text = "Milk-based drinks"
		'
		'mnuCream
		'
		Me.mnuCream.Index = 4
		Me.mnuExpb.SetIndex(Me.mnuCream, CType(4, Short))
		Me.mnuCream.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi25, Me.Fi26, Me.Fi27, Me.Fi28, Me.Fi29})
		Me.mnuCream.Text = "Creams"
		'
		'Fi25
		'
		Me.mnuExpbj.SetIndex(Me.Fi25, CType(0, Short))
		Me.Fi25.Index = 0
		Me.Fi25.Text = "Fresh creams (pasteurised)"
		'
		'Fi26
		'
		Me.mnuExpbj.SetIndex(Me.Fi26, CType(1, Short))
		Me.Fi26.Index = 1
		Me.Fi26.Text = "Frozen creams (pasteurised)"
		'
		'Fi27
		'
		Me.Fi27.Index = 2
		Me.mnuExpbj.SetIndex(Me.Fi27, CType(2, Short))
		Me.Fi27.Text = "Sterilised creams"
		'
		'Fi28
		'
		Me.mnuExpbj.SetIndex(Me.Fi28, CType(3, Short))
		Me.Fi28.Index = 3
		Me.Fi28.Text = "UHT creams"
		'
		'Fi29
		'
		Me.mnuExpbj.SetIndex(Me.Fi29, CType(4, Short))
		Me.Fi29.Index = 4
		Me.Fi29.Text = "Imitation creams"
		'
		'Fi30
		'
		Me.Fi30.Index = 5
		Me.mnuExpb.SetIndex(Me.Fi30, CType(5, Short))
		Me.Fi30.Text = "Cheeses"
		'
		'mnuYog
		'
		Me.mnuYog.Index = 6
		Me.mnuExpb.SetIndex(Me.mnuYog, CType(6, Short))
		Me.mnuYog.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi31, Me.Fi32, Me.Fi33})
		Me.mnuYog.Text = "Yoghurts"
		'
		'Fi31
		'
		Me.Fi31.Index = 0
		Me.mnuExpbn.SetIndex(Me.Fi31, CType(0, Short))
		Me.Fi31.Text = "Whole milk yoghurts"
		'
		'Fi32
		'
		Me.Fi32.Index = 1
		Me.mnuExpbn.SetIndex(Me.Fi32, CType(1, Short))
		Me.Fi32.Text = "Low fat yoghurts"
		'
		'Fi33
		'
		Me.Fi33.Index = 2
		Me.mnuExpbn.SetIndex(Me.Fi33, CType(2, Short))
		Me.Fi33.Text = "Other yoghurts"
		'
		'Fi34
		'
		Me.Fi34.Index = 7
		Me.mnuExpb.SetIndex(Me.Fi34, CType(7, Short))
		Me.Fi34.Text = "Ice creams"
		'
		'Fi35
		'
		Me.Fi35.Index = 8
		Me.mnuExpb.SetIndex(Me.Fi35, CType(8, Short))
		Me.Fi35.Text = "Puddings and chilled desserts"
		'
		'Fi36
		'
		Me.Fi36.Enabled = False
		Me.Fi36.Index = 9
		Me.mnuExpb.SetIndex(Me.Fi36, CType(9, Short))
		Me.Fi36.Text = "Butter (see Fats)"
		Me.Fi36.Visible = False
		'
		'Fi37
		'
		Me.Fi37.Index = 10
		Me.mnuExpb.SetIndex(Me.Fi37, CType(10, Short))
		Me.Fi37.Text = "Savoury dishes and sauces"
		'
		'mnuFiEgg
		'
		Me.mnuExp.SetIndex(Me.mnuFiEgg, CType(2, Short))
		Me.mnuFiEgg.Index = 2
		Me.mnuFiEgg.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi38, Me.mnuEgdish})
		Me.mnuFiEgg.Text = "Eggs and dishes"
		'
		'Fi38
		'
		Me.Fi38.Index = 0
		Me.mnuExpc.SetIndex(Me.Fi38, CType(0, Short))
		Me.Fi38.Text = "Eggs"
		'
		'mnuEgdish
		'
		Me.mnuEgdish.Index = 1
		Me.mnuExpc.SetIndex(Me.mnuEgdish, CType(1, Short))
		Me.mnuEgdish.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi39, Me.Fi40})
		Me.mnuEgdish.Text = "Egg dishes"
		'
		'Fi39
		'
		Me.mnuExpca.SetIndex(Me.Fi39, CType(0, Short))
		Me.Fi39.Index = 0
		Me.Fi39.Text = "Savoury egg dishes"
		'
		'Fi40
		'
		Me.Fi40.Index = 1
		Me.mnuExpca.SetIndex(Me.Fi40, CType(1, Short))
		Me.Fi40.Text = "Sweet egg dishes"
		'
		'mnuFiVeg
		'
		Me.mnuExp.SetIndex(Me.mnuFiVeg, CType(3, Short))
		Me.mnuFiVeg.Index = 3
		Me.mnuFiVeg.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuPot, Me.Fi45, Me.Fi46, Me.Fi47, Me.Fi48, Me.Fi49})
		Me.mnuFiVeg.Text = "Vegetables"
		'
		'mnuPot
		'
		Me.mnuExpd.SetIndex(Me.mnuPot, CType(0, Short))
		Me.mnuPot.Index = 0
		Me.mnuPot.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi41, Me.Fi42, Me.Fi43, Me.Fi44})
		Me.mnuPot.Text = "Potatoes"
		'
		'Fi41
		'
		Me.mnuExpda.SetIndex(Me.Fi41, CType(0, Short))
		Me.Fi41.Index = 0
		Me.Fi41.Text = "Early potatoes"
		'
		'Fi42
		'
		Me.mnuExpda.SetIndex(Me.Fi42, CType(1, Short))
		Me.Fi42.Index = 1
		Me.Fi42.Text = "Main crop potatoes"
		'
		'Fi43
		'
		Me.mnuExpda.SetIndex(Me.Fi43, CType(2, Short))
		Me.Fi43.Index = 2
		Me.Fi43.Text = "Chipped old potatoes"
		'
		'Fi44
		'
		Me.mnuExpda.SetIndex(Me.Fi44, CType(3, Short))
		Me.Fi44.Index = 3
		Me.Fi44.Text = "Potato products"
		'
		'Fi45
		'
		Me.mnuExpd.SetIndex(Me.Fi45, CType(1, Short))
		Me.Fi45.Index = 1
		Me.Fi45.Text = "Beans and lentils"
		'
		'Fi46
		'
		Me.mnuExpd.SetIndex(Me.Fi46, CType(2, Short))
		Me.Fi46.Index = 2
		Me.Fi46.Text = "Peas"
		'
		'Fi47
		'
		Me.mnuExpd.SetIndex(Me.Fi47, CType(3, Short))
		Me.Fi47.Index = 3
		Me.Fi47.Text = "Vegetables, general"
		'
		'Fi48
		'
		Me.mnuExpd.SetIndex(Me.Fi48, CType(4, Short))
		Me.Fi48.Index = 4
		Me.Fi48.Text = "Vegetables, dried"
		'
		'Fi49
		'
		Me.mnuExpd.SetIndex(Me.Fi49, CType(5, Short))
		Me.Fi49.Index = 5
		Me.Fi49.Text = "Vegetable dishes"
		'
		'mnuFiFruit
		'
		Me.mnuExp.SetIndex(Me.mnuFiFruit, CType(4, Short))
		Me.mnuFiFruit.Index = 4
		Me.mnuFiFruit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi50, Me.Fi51})
		Me.mnuFiFruit.Text = "Fruit"
		'
		'Fi50
		'
		Me.Fi50.Index = 0
		Me.mnuExpf.SetIndex(Me.Fi50, CType(0, Short))
		Me.Fi50.Text = "Fruit, general"
		'
		'Fi51
		'
		Me.Fi51.Index = 1
		Me.mnuExpf.SetIndex(Me.Fi51, CType(1, Short))
		Me.Fi51.Text = "Fruit juices"
		'
		'Fi52
		'
		Me.mnuExp.SetIndex(Me.Fi52, CType(5, Short))
		Me.Fi52.Index = 5
		Me.Fi52.Text = "Nuts and seeds, general"
		'
		'Fi53
		'
		Me.mnuExp.SetIndex(Me.Fi53, CType(6, Short))
		Me.Fi53.Index = 6
		Me.Fi53.Text = "Herbs and spices"
		'
		'MnuBaby
		'
		Me.mnuExp.SetIndex(Me.MnuBaby, CType(7, Short))
		Me.MnuBaby.Index = 7
		Me.MnuBaby.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi54, Me.Fi55})
		Me.MnuBaby.Text = "Baby foods"
		'
		'Fi54
		'
		Me.mnuExpif.SetIndex(Me.Fi54, CType(0, Short))
		Me.Fi54.Index = 0
		Me.Fi54.Text = "Baby foods, granulated/powder"
		'
		'Fi55
		'
		Me.mnuExpif.SetIndex(Me.Fi55, CType(1, Short))
		Me.Fi55.Index = 1
		Me.Fi55.Text = "Baby foods, canned/bottled"
		'
		'mnuFish
		'
		Me.mnuExp.SetIndex(Me.mnuFish, CType(8, Short))
		Me.mnuFish.Index = 8
		Me.mnuFish.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi56, Me.Fi57, Me.Fi58, Me.Fi59, Me.Fi60})
		Me.mnuFish.Text = "Fish and fish products"
		'
		'Fi56
		'
		Me.mnuExpj.SetIndex(Me.Fi56, CType(0, Short))
		Me.Fi56.Index = 0
		Me.Fi56.Text = "White fish"
		'
		'Fi57
		'
		Me.mnuExpj.SetIndex(Me.Fi57, CType(1, Short))
		Me.Fi57.Index = 1
		Me.Fi57.Text = "Fatty fish"
		'
		'Fi58
		'
		Me.mnuExpj.SetIndex(Me.Fi58, CType(2, Short))
		Me.Fi58.Index = 2
		Me.Fi58.Text = "Crustacea"
		'
		'Fi59
		'
		Me.mnuExpj.SetIndex(Me.Fi59, CType(3, Short))
		Me.Fi59.Index = 3
		Me.Fi59.Text = "Molluscs"
		'
		'Fi60
		'
		Me.mnuExpj.SetIndex(Me.Fi60, CType(4, Short))
		Me.Fi60.Index = 4
		Me.Fi60.Text = "Fish products and dishes"
		'
		'mnuMeat
		'
		Me.mnuExp.SetIndex(Me.mnuMeat, CType(9, Short))
		Me.mnuMeat.Index = 9
		Me.mnuMeat.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMeat2, Me.mnuPoul, Me.mnuGame, Me.Fi78, Me.Fi79, Me.Fi80})
		Me.mnuMeat.Text = "Meat and meat products"
		'
		'mnuMeat2
		'
		Me.mnuExpm.SetIndex(Me.mnuMeat2, CType(0, Short))
		Me.mnuMeat2.Index = 0
		Me.mnuMeat2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi61, Me.Fi62, Me.Fi63, Me.Fi64, Me.Fi65})
		Me.mnuMeat2.Text = "Meat"
		'
		'Fi61
		'
		Me.mnuExpma.SetIndex(Me.Fi61, CType(0, Short))
		Me.Fi61.Index = 0
		Me.Fi61.Text = "Bacon"
		'
		'Fi62
		'
		Me.mnuExpma.SetIndex(Me.Fi62, CType(1, Short))
		Me.Fi62.Index = 1
		Me.Fi62.Text = "Beef"
		'
		'Fi63
		'
		Me.mnuExpma.SetIndex(Me.Fi63, CType(2, Short))
		Me.Fi63.Index = 2
		Me.Fi63.Text = "Lamb"
		'
		'Fi64
		'
		Me.mnuExpma.SetIndex(Me.Fi64, CType(3, Short))
		Me.Fi64.Index = 3
		Me.Fi64.Text = "Pork"
		'
		'Fi65
		'
		Me.mnuExpma.SetIndex(Me.Fi65, CType(4, Short))
		Me.Fi65.Index = 4
		Me.Fi65.Text = "Veal"
		'
		'mnuPoul
		'
		Me.mnuExpm.SetIndex(Me.mnuPoul, CType(1, Short))
		Me.mnuPoul.Index = 1
		Me.mnuPoul.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi66, Me.Fi67, Me.Fi68, Me.Fi70, Me.Fi71, Me.Fi72, Me.Fi73, Me.Fi74})
		Me.mnuPoul.Text = "Poultry"
		'
		'Fi66
		'
		Me.mnuExpmc.SetIndex(Me.Fi66, CType(0, Short))
		Me.Fi66.Index = 0
		Me.Fi66.Text = "Chicken"
		'
		'Fi67
		'
		Me.mnuExpmc.SetIndex(Me.Fi67, CType(1, Short))
		Me.Fi67.Index = 1
		Me.Fi67.Text = "Duck"
		'
		'Fi68
		'
		Me.mnuExpmc.SetIndex(Me.Fi68, CType(2, Short))
		Me.Fi68.Index = 2
		Me.Fi68.Text = "Goose"
		'
		'Fi70
		'
		Me.mnuExpmc.SetIndex(Me.Fi70, CType(3, Short))
		Me.Fi70.Index = 3
		Me.Fi70.Text = "Grouse"
		'
		'Fi71
		'
		Me.mnuExpmc.SetIndex(Me.Fi71, CType(4, Short))
		Me.Fi71.Index = 4
		Me.Fi71.Text = "Partridge"
		'
		'Fi72
		'
		Me.mnuExpmc.SetIndex(Me.Fi72, CType(5, Short))
		Me.Fi72.Index = 5
		Me.Fi72.Text = "Pheasant"
		'
		'Fi73
		'
		Me.mnuExpmc.SetIndex(Me.Fi73, CType(6, Short))
		Me.Fi73.Index = 6
		Me.Fi73.Text = "Pigeon"
		'
		'Fi74
		'
		Me.mnuExpmc.SetIndex(Me.Fi74, CType(7, Short))
		Me.Fi74.Index = 7
		Me.Fi74.Text = "Turkey"
		'
		'mnuGame
		'
		Me.mnuExpm.SetIndex(Me.mnuGame, CType(2, Short))
		Me.mnuGame.Index = 2
		Me.mnuGame.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi75, Me.Fi76, Me.Fi77})
		Me.mnuGame.Text = "Game"
		'
		'Fi75
		'
		Me.mnuExpme.SetIndex(Me.Fi75, CType(0, Short))
		Me.Fi75.Index = 0
		Me.Fi75.Text = "Hare"
		'
		'Fi76
		'
		Me.mnuExpme.SetIndex(Me.Fi76, CType(1, Short))
		Me.Fi76.Index = 1
		Me.Fi76.Text = "Rabbit"
		'
		'Fi77
		'
		Me.mnuExpme.SetIndex(Me.Fi77, CType(2, Short))
		Me.Fi77.Index = 2
		Me.Fi77.Text = "Venison"
		'
		'Fi78
		'
		Me.Fi78.Index = 3
		Me.mnuExpm.SetIndex(Me.Fi78, CType(3, Short))
		Me.Fi78.Text = "Offal"
		'
		'Fi79
		'
		Me.mnuExpm.SetIndex(Me.Fi79, CType(4, Short))
		Me.Fi79.Index = 4
		Me.Fi79.Text = "Meat products"
		'
		'Fi80
		'
		Me.mnuExpm.SetIndex(Me.Fi80, CType(5, Short))
		Me.Fi80.Index = 5
		Me.Fi80.Text = "Meat dishes"
		'
		'mnuFats
		'
		Me.mnuFats.Index = 10
		Me.mnuExp.SetIndex(Me.mnuFats, CType(10, Short))
		Me.mnuFats.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi81, Me.Fi82, Me.Fi83, Me.Fi84})
		Me.mnuFats.Text = "Fats and oils"
		'
		'Fi81
		'
		Me.mnuExpo.SetIndex(Me.Fi81, CType(0, Short))
		Me.Fi81.Index = 0
		Me.Fi81.Text = "Spreading fats"
		'
		'Fi82
		'
		Me.mnuExpo.SetIndex(Me.Fi82, CType(1, Short))
		Me.Fi82.Index = 1
		Me.Fi82.Text = "Animal fats"
		'
		'Fi83
		'
		Me.mnuExpo.SetIndex(Me.Fi83, CType(2, Short))
		Me.Fi83.Index = 2
		Me.Fi83.Text = "Oils"
		'
		'Fi84
		'
		Me.mnuExpo.SetIndex(Me.Fi84, CType(4, Short))
		Me.Fi84.Index = 3
		Me.Fi84.Text = "Non-animal fats"
		'
		'mnuBev
		'
		Me.mnuExp.SetIndex(Me.mnuBev, CType(11, Short))
		Me.mnuBev.Index = 11
		Me.mnuBev.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi85, Me.Fi86, Me.Fi87, Me.Fi88})
		Me.mnuBev.Text = "Beverages"
		'
		'Fi85
		'
		Me.mnuExpp.SetIndex(Me.Fi85, CType(0, Short))
		Me.Fi85.Index = 0
		Me.Fi85.Text = "Powdered drinks and essences"
		'
		'Fi86
		'
		Me.mnuExpp.SetIndex(Me.Fi86, CType(1, Short))
		Me.Fi86.Index = 1
		Me.Fi86.Text = "Infusions"
		'
		'Fi87
		'
		Me.mnuExpp.SetIndex(Me.Fi87, CType(2, Short))
		Me.Fi87.Index = 2
		Me.Fi87.Text = "Carbonated drinks"
		'
		'Fi88
		'
		Me.mnuExpp.SetIndex(Me.Fi88, CType(3, Short))
		Me.Fi88.Index = 3
		Me.Fi88.Text = "Squash and cordials"
		'
		'mnuAlc
		'
		Me.mnuExp.SetIndex(Me.mnuAlc, CType(12, Short))
		Me.mnuAlc.Index = 12
		Me.mnuAlc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi89, Me.Fi90, Me.Fi91, Me.Fi92, Me.Fi93, Me.Fi94})
		Me.mnuAlc.Text = "Alcoholic beverages"
		'
		'Fi89
		'
		Me.mnuExpq.SetIndex(Me.Fi89, CType(0, Short))
		Me.Fi89.Index = 0
		Me.Fi89.Text = "Beers"
		'
		'Fi90
		'
		Me.mnuExpq.SetIndex(Me.Fi90, CType(1, Short))
		Me.Fi90.Index = 1
		Me.Fi90.Text = "Ciders"
		'
		'Fi91
		'
		Me.mnuExpq.SetIndex(Me.Fi91, CType(2, Short))
		Me.Fi91.Index = 2
		Me.Fi91.Text = "Wines"
		'
		'Fi92
		'
		Me.mnuExpq.SetIndex(Me.Fi92, CType(3, Short))
		Me.Fi92.Index = 3
		Me.Fi92.Text = "Fortified wines"
		'
		'Fi93
		'
		Me.mnuExpq.SetIndex(Me.Fi93, CType(5, Short))
		Me.Fi93.Index = 4
		Me.Fi93.Text = "Liqueurs"
		'
		'Fi94
		'
		Me.mnuExpq.SetIndex(Me.Fi94, CType(6, Short))
		Me.Fi94.Index = 5
		Me.Fi94.Text = "Spirits"
		'
		'Fi95
		'
		Me.Fi95.Index = 13
		Me.mnuExp.SetIndex(Me.Fi95, CType(13, Short))
		Me.Fi95.Text = "Sugars, syrups and preserves"
		'
		'mnuConf
		'
		Me.mnuExp.SetIndex(Me.mnuConf, CType(14, Short))
		Me.mnuConf.Index = 14
		Me.mnuConf.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi96, Me.Fi97})
		Me.mnuConf.Text = "Confectionery"
		'
		'Fi96
		'
		Me.Fi96.Index = 0
		Me.mnuExpse.SetIndex(Me.Fi96, CType(0, Short))
		Me.Fi96.Text = "Chocolate confectionery"
		'
		'Fi97
		'
		Me.Fi97.Index = 1
		Me.mnuExpse.SetIndex(Me.Fi97, CType(1, Short))
		Me.Fi97.Text = "Non-chocolate confectionery"
		'
		'mnuSna
		'
		Me.mnuExp.SetIndex(Me.mnuSna, CType(15, Short))
		Me.mnuSna.Index = 15
		Me.mnuSna.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi98, Me.Fi99, Me.Fi100})
		Me.mnuSna.Text = "Savoury snacks"
		'
		'Fi98
		'
		Me.mnuExpsn.SetIndex(Me.Fi98, CType(0, Short))
		Me.Fi98.Index = 0
		Me.Fi98.Text = "Potato-based snacks"
		'
		'Fi99
		'
		Me.mnuExpsn.SetIndex(Me.Fi99, CType(1, Short))
		Me.Fi99.Index = 1
		Me.Fi99.Text = "Potato and mixed cereal snacks"
		'
		'Fi100
		'
		Me.mnuExpsn.SetIndex(Me.Fi100, CType(2, Short))
		Me.Fi100.Index = 2
		Me.Fi100.Text = "Non-potato snacks"
		'
		'mnuMisc
		'
		Me.mnuExp.SetIndex(Me.mnuMisc, CType(16, Short))
		Me.mnuMisc.Index = 16
		Me.mnuMisc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Fi101, Me.Fi102, Me.Fi103, Me.Fi104, Me.Fi105, Me.Fi106, Me.Fi107})
		Me.mnuMisc.Text = "Miscellaneous foods"
		'
		'Fi101
		'
		Me.Fi101.Index = 0
		Me.mnuExpw.SetIndex(Me.Fi101, CType(0, Short))
		Me.Fi101.Text = "Home made soups"
		'
		'Fi102
		'
		Me.Fi102.Index = 1
		Me.mnuExpw.SetIndex(Me.Fi102, CType(1, Short))
		Me.Fi102.Text = "Canned soups"
		'
		'Fi103
		'
		Me.Fi103.Index = 2
		Me.mnuExpw.SetIndex(Me.Fi103, CType(2, Short))
		Me.Fi103.Text = "Packet soups"
		'
		'Fi104
		'
		Me.Fi104.Index = 3
		Me.mnuExpw.SetIndex(Me.Fi104, CType(3, Short))
		Me.Fi104.Text = "Sauces"
		'
		'Fi105
		'
		Me.Fi105.Index = 4
		Me.mnuExpw.SetIndex(Me.Fi105, CType(4, Short))
		Me.Fi105.Text = "Dairy sauces"
		'
		'Fi106
		'
		Me.Fi106.Index = 5
		Me.mnuExpw.SetIndex(Me.Fi106, CType(7, Short))
		Me.Fi106.Text = "Pickles and chutneys"
		'
		'Fi107
		'
		Me.Fi107.Index = 6
		Me.mnuExpw.SetIndex(Me.Fi107, CType(8, Short))
		Me.Fi107.Text = "Miscellaneous"
		'
		'mnuFifoods
		'
		Me.mnuFd.SetIndex(Me.mnuFifoods, CType(2, Short))
		Me.mnuFifoods.Index = 3
		Me.mnuFifoods.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCereals, Me.mnuMilk, Me.mnuFiEgg, Me.mnuFiVeg, Me.mnuFiFruit, Me.Fi52, Me.Fi53, Me.MnuBaby, Me.mnuFish, Me.mnuMeat, Me.mnuFats, Me.mnuBev, Me.mnuAlc, Me.Fi95, Me.mnuConf, Me.mnuSna, Me.mnuMisc})
		Me.mnuFifoods.Text = "Find Foods"
		'
		'mnuFried
		'
		Me.mnuFried.Enabled = False
		Me.mnuFd.SetIndex(Me.mnuFried, CType(6, Short))
		Me.mnuFried.Index = 7
		Me.mnuFried.Text = "Fried foods"
		'
		'mnuVispor
		'
		Me.mnuFd.SetIndex(Me.mnuVispor, CType(9, Short))
		Me.mnuVispor.Index = 4
		Me.mnuVispor.Text = "Visualise portions"
		'
		'mnuKind
		'
		Me.mnuKind.Enabled = False
		Me.mnuKind.Index = 8
		Me.mnuKind.Text = "Dietetic products"
		'
		'mnuNewwsp
		'
		Me.mnuFi.SetIndex(Me.mnuNewwsp, CType(0, Short))
		Me.mnuNewwsp.Index = 0
		Me.mnuNewwsp.Text = "New workspace"
		'
		'mnuOpwsp
		'
		Me.mnuFi.SetIndex(Me.mnuOpwsp, CType(1, Short))
		Me.mnuOpwsp.Index = 1
		Me.mnuOpwsp.Text = "Open workspace"
		'
		'mnuEditPerson
		'
		Me.mnuEditPerson.Enabled = False
		Me.mnuFi.SetIndex(Me.mnuEditPerson, CType(2, Short))
		Me.mnuEditPerson.Index = 7
		Me.mnuEditPerson.Text = "Edit person data"
		'
		'mnuNewrcpfi
		'
		Me.mnuNewrcpfi.Enabled = False
		Me.mnuFi.SetIndex(Me.mnuNewrcpfi, CType(13, Short))
		Me.mnuNewrcpfi.Index = 9
		Me.mnuNewrcpfi.Text = "New recipe file "
		'
		'mnuExit
		'
		Me.mnuFi.SetIndex(Me.mnuExit, CType(18, Short))
		Me.mnuExit.Index = 15
		Me.mnuExit.Text = "Exit"
		'
		'mnuHcontents
		'
		Me.mnuHe.SetIndex(Me.mnuHcontents, CType(0, Short))
		Me.mnuHcontents.Index = 0
		Me.mnuHcontents.Text = "Contents"
		'
		'mnuNutabb
		'
		Me.mnuHe.SetIndex(Me.mnuNutabb, CType(1, Short))
		Me.mnuNutabb.Index = 6
		Me.mnuNutabb.Text = "Nutrients and abbreviations"
		'
		'mnuHdyn
		'
		Me.mnuHe.SetIndex(Me.mnuHdyn, CType(4, Short))
		Me.mnuHdyn.Index = 1
		Me.mnuHdyn.Text = "Dynamic help"
		'
		'mnuAbout
		'
		Me.mnuHe.SetIndex(Me.mnuAbout, CType(5, Short))
		Me.mnuAbout.Index = 8
		Me.mnuAbout.Text = "About"
		'
		'mnuAdfind
		'
		Me.mnuO.SetIndex(Me.mnuAdfind, CType(1, Short))
		Me.mnuAdfind.Index = 1
		Me.mnuAdfind.Text = "Advanced find"
		'
		'mnuOrder
		'
		Me.mnuO.SetIndex(Me.mnuOrder, CType(4, Short))
		Me.mnuOrder.Index = 3
		Me.mnuOrder.Text = "Order"
		'
		'mnuSetup
		'
		Me.mnuO.SetIndex(Me.mnuSetup, CType(6, Short))
		Me.mnuSetup.Index = 0
		Me.mnuSetup.Text = "Set-up analysis tables"
		'
		'mnuSpread
		'
		Me.mnuSpread.Enabled = False
		Me.mnuRes.SetIndex(Me.mnuSpread, CType(0, Short))
		Me.mnuSpread.Index = 0
		Me.mnuSpread.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSpmeal, Me.mnuSpday, Me.mnuSpdiet})
		Me.mnuSpread.Text = "Spreadsheet"
		'
		'mnuSpmeal
		'
		Me.mnuSpmeal.Index = 0
		Me.mnuSpmeal.Text = "By meal"
		'
		'mnuSpday
		'
		Me.mnuSpday.Index = 1
		Me.mnuSpday.Text = "By day"
		'
		'mnuSpdiet
		'
		Me.mnuSpdiet.Index = 2
		Me.mnuSpdiet.Text = "By diet"
		'
		'mnuCreate
		'
		Me.mnuCreate.Enabled = False
		Me.mnuRes.SetIndex(Me.mnuCreate, CType(1, Short))
		Me.mnuCreate.Index = 1
		Me.mnuCreate.Text = "Create database"
		'
		'mnuCusnew
		'
		Me.mnuRes.SetIndex(Me.mnuCusnew, CType(2, Short))
		Me.mnuCusnew.Index = 0
		Me.mnuCusnew.Text = "New custom workspace"
		'
		'mnuSQL
		'
		Me.mnuRes.SetIndex(Me.mnuSQL, CType(3, Short))
		Me.mnuSQL.Index = 0
		Me.mnuSQL.Text = "SQL"
		'
		'mnuQuest
		'
		Me.mnuRes.SetIndex(Me.mnuQuest, CType(5, Short))
		Me.mnuQuest.Index = 6
		Me.mnuQuest.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuQopen, Me.mnuQtype, Me.mnuPortions, Me.mnuEntquest, Me.mnuCalib, Me.mnuAnalquest, Me.mnuWebquest})
		Me.mnuQuest.Text = "Questionnaire"
		'
		'mnuQopen
		'
		Me.mnuQopen.Index = 0
		Me.mnuQopen.Text = "Design questions"
		'
		'mnuQtype
		'
		Me.mnuQtype.Index = 1
		Me.mnuQtype.Text = "Question type"
		'
		'mnuPortions
		'
		Me.mnuPortions.Index = 2
		Me.mnuPortions.Text = "Portions and nutrients"
		'
		'mnuEntquest
		'
		Me.mnuEntquest.Index = 3
		Me.mnuEntquest.Text = "Enter/edit questionnaires"
		'
		'mnuCalib
		'
		Me.mnuCalib.Index = 4
		Me.mnuCalib.Text = "Calibrate"
		'
		'mnuAnalquest
		'
		Me.mnuAnalquest.Index = 5
		Me.mnuAnalquest.Text = "Analyse"
		'
		'mnuWebquest
		'
		Me.mnuWebquest.Index = 6
		Me.mnuWebquest.Text = "Web questionnaire"
		'
		'mnuEasy
		'
		Me.mnuView.SetIndex(Me.mnuEasy, CType(1, Short))
		Me.mnuEasy.Index = 1
		Me.mnuEasy.Text = "Create easy screen"
		'
		'mnuFlist
		'
		Me.mnuView.SetIndex(Me.mnuFlist, CType(3, Short))
		Me.mnuFlist.Index = 1
		Me.mnuFlist.Text = "List meal"
		'
		'mnuAct
		'
		Me.mnuAct.Enabled = False
		Me.mnuView.SetIndex(Me.mnuAct, CType(5, Short))
		Me.mnuAct.Index = 5
		Me.mnuAct.Text = "Activity diary"
		'
		'MainMenu1
		'
		Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuOut, Me.mnuV, Me.mnuFifoods, Me.mnuUS, Me.mnuAnal, Me.mnuSet, Me.mnuResearch, Me.mnuPass, Me.mnuHelp})
		'
		'mnuFile
		'
		Me.mnuFile.Index = 0
		Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNewwsp, Me.mnuOpwsp, Me.mnuCus, Me.mnuStandard, Me.mnuCombine, Me.mnuAddpers, Me.mnuFindpers, Me.mnuEditPerson, Me.mnuDel, Me.mnuNewrcpfi, Me.mnuSelrcpfi, Me.mnuAddlocal, Me.mnuEditlocal, Me.mnuAddrda, Me.mnuRdaedit, Me.mnuExit})
		Me.mnuFile.Text = "Workspace"
		'
		'mnuCus
		'
		Me.mnuCus.Index = 2
		Me.mnuCus.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCusnew, Me.mnuCusdays, Me.mnuCusmeals})
		Me.mnuCus.Text = "Custom"
		'
		'mnuCusdays
		'
		Me.mnuCusdays.Index = 1
		Me.mnuCusdays.Text = "List days for person"
		'
		'mnuCusmeals
		'
		Me.mnuCusmeals.Index = 2
		Me.mnuCusmeals.Text = "List meals for day"
		'
		'mnuStandard
		'
		Me.mnuStandard.Index = 3
		Me.mnuStandard.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpendiet, Me.mnuSavediet, Me.mnuActopen, Me.mnuActsave})
		Me.mnuStandard.Text = "Standard"
		Me.mnuStandard.Visible = False
		'
		'mnuOpendiet
		'
		Me.mnuOpendiet.Enabled = False
		Me.mnuOpendiet.Index = 0
		Me.mnuOpendiet.Text = "Open diet file"
		'
		'mnuSavediet
		'
		Me.mnuSavediet.Enabled = False
		Me.mnuSavediet.Index = 1
		Me.mnuSavediet.Text = "Save diet file"
		'
		'mnuActopen
		'
		Me.mnuActopen.Enabled = False
		Me.mnuActopen.Index = 2
		Me.mnuActopen.Text = "Open activity file"
		'
		'mnuActsave
		'
		Me.mnuActsave.Enabled = False
		Me.mnuActsave.Index = 3
		Me.mnuActsave.Text = "Save activity file"
		'
		'mnuCombine
		'
		Me.mnuCombine.Enabled = False
		Me.mnuCombine.Index = 4
		Me.mnuCombine.Text = "Combine workspaces"
		'
		'mnuAddpers
		'
		Me.mnuAddpers.Enabled = False
		Me.mnuAddpers.Index = 5
		Me.mnuAddpers.Text = "Add person"
		'
		'mnuFindpers
		'
		Me.mnuFindpers.Enabled = False
		Me.mnuFindpers.Index = 6
		Me.mnuFindpers.Text = "Find a person"
		'
		'mnuDel
		'
		Me.mnuDel.Enabled = False
		Me.mnuDel.Index = 8
		Me.mnuDel.Text = "Delete person"
		'
		'mnuSelrcpfi
		'
		Me.mnuSelrcpfi.Enabled = False
		Me.mnuSelrcpfi.Index = 10
		Me.mnuSelrcpfi.Text = "Open recipe file"
		'
		'mnuAddlocal
		'
		Me.mnuAddlocal.Enabled = False
		Me.mnuAddlocal.Index = 11
		Me.mnuAddlocal.Text = "Add local food"
		'
		'mnuEditlocal
		'
		Me.mnuEditlocal.Enabled = False
		Me.mnuEditlocal.Index = 12
		Me.mnuEditlocal.Text = "Edit local food"
		'
		'mnuAddrda
		'
		Me.mnuAddrda.Enabled = False
		Me.mnuAddrda.Index = 13
		Me.mnuAddrda.Text = "Add RDA"
		'
		'mnuRdaedit
		'
		Me.mnuRdaedit.Enabled = False
		Me.mnuRdaedit.Index = 14
		Me.mnuRdaedit.Text = "Edit RDA"
		'
		'mnuOut
		'
		Me.mnuOut.Index = 1
		Me.mnuOut.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCopy, Me.mnuSave, Me.mnuPrint, Me.mnuSavint})
		Me.mnuOut.Text = "Output"
		'
		'mnuCopy
		'
		Me.mnuCopy.Index = 0
		Me.mnuCopy.Text = "Copy analysis"
		'
		'mnuSave
		'
		Me.mnuSave.Index = 1
		Me.mnuSave.Text = "Save analysis"
		'
		'mnuPrint
		'
		Me.mnuPrint.Index = 2
		Me.mnuPrint.Text = "Print analysis"
		'
		'mnuSavint
		'
		Me.mnuSavint.Enabled = False
		Me.mnuSavint.Index = 3
		Me.mnuSavint.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSavlab, Me.mnuEasy, Me.mnuCrQuiz})
		Me.mnuSavint.Text = "Save as interactive"
		'
		'mnuSavlab
		'
		Me.mnuSavlab.Index = 0
		Me.mnuSavlab.Text = "Food label"
		'
		'mnuCrQuiz
		'
		Me.mnuCrQuiz.Index = 2
		Me.mnuCrQuiz.Text = "Create quiz"
		'
		'mnuV
		'
		Me.mnuV.Index = 2
		Me.mnuV.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSteasy, Me.mnuFlist, Me.mnuRecipe, Me.mnuDassist, Me.mnuVispor, Me.mnuAct, Me.mnuQuiz, Me.mnuFried, Me.mnuKind})
		Me.mnuV.Text = "View"
		'
		'mnuSteasy
		'
		Me.mnuSteasy.Index = 0
		Me.mnuSteasy.Text = "Easy screen"
		'
		'mnuRecipe
		'
		Me.mnuRecipe.Enabled = False
		Me.mnuRecipe.Index = 2
		Me.mnuRecipe.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFindrec, Me.mnuListrec, Me.mnuNewrec, Me.mnuCook, Me.mnuUserec, Me.mnuLabel, Me.mnuRecbook, Me.mnuExrecip})
		Me.mnuRecipe.Text = "Recipes"
		'
		'mnuFindrec
		'
		Me.mnuFindrec.Index = 0
		Me.mnuFindrec.Text = "Find recipe"
		'
		'mnuListrec
		'
		Me.mnuListrec.Index = 1
		Me.mnuListrec.Text = "List recipe"
		'
		'mnuNewrec
		'
		Me.mnuNewrec.Index = 2
		Me.mnuNewrec.Text = "New recipe"
		'
		'mnuCook
		'
		Me.mnuCook.Index = 3
		Me.mnuCook.Text = "Save recipe"
		'
		'mnuUserec
		'
		Me.mnuUserec.Index = 4
		Me.mnuUserec.Text = "Use recipe"
		'
		'mnuLabel
		'
		Me.mnuLabel.Index = 5
		Me.mnuLabel.Text = "Make Label"
		'
		'mnuRecbook
		'
		Me.mnuRecbook.Index = 6
		Me.mnuRecbook.Text = "Recipe book"
		'
		'mnuExrecip
		'
		Me.mnuExrecip.Index = 7
		Me.mnuExrecip.Text = "Exit recipe"
		'
		'mnuDassist
		'
		Me.mnuDassist.Index = 3
		Me.mnuDassist.Text = "Dieting assistant"
		'
		'mnuUS
		'
		Me.mnuUS.Index = 4
		Me.mnuUS.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.us1, Me.us2, Me.us3, Me.us4, Me.us5, Me.us6, Me.us7, Me.us8, Me.us9, Me.us10, Me.us11, Me.us12, Me.us13, Me.us14, Me.us15, Me.us16, Me.us17, Me.us18, Me.us19, Me.us20, Me.us21, Me.us22, Me.us23, Me.us24})
		Me.mnuUS.Text = "Find US Foods"
		'
		'us1
		'
		Me.us1.Index = 0
		Me.us1.Text = "Dairy and Egg Products"
		'
		'us2
		'
		Me.us2.Index = 1
		Me.us2.Text = "Spices and Herbs"
		'
		'us3
		'
		Me.us3.Index = 2
		Me.us3.Text = "Baby Foods"
		'
		'us4
		'
		Me.us4.Index = 3
		Me.us4.Text = "Fats and Oils"
		'
		'us5
		'
		Me.us5.Index = 4
		Me.us5.Text = "Poultry Products"
		'
		'us6
		'
		Me.us6.Index = 5
		Me.us6.Text = "Soups, Sauces, and Gravies"
		'
		'us7
		'
		Me.us7.Index = 6
		Me.us7.Text = "Sausages and Luncheon Meats"
		'
		'us8
		'
		Me.us8.Index = 7
		Me.us8.Text = "Breakfast Cereals"
		'
		'us9
		'
		Me.us9.Index = 8
		Me.us9.Text = "Fruits and Fruit Juices"
		'
		'us10
		'
		Me.us10.Index = 9
		Me.us10.Text = "Pork Products"
		'
		'us11
		'
		Me.us11.Index = 10
		Me.us11.Text = "Vegetables and Vegetable Products"
		'
		'us12
		'
		Me.us12.Index = 11
		Me.us12.Text = "Nut and Seed Products"
		'
		'us13
		'
		Me.us13.Index = 12
		Me.us13.Text = "Beef Products"
		'
		'us14
		'
		Me.us14.Index = 13
		Me.us14.Text = "Beverages"
		'
		'us15
		'
		Me.us15.Index = 14
		Me.us15.Text = "Finfish and Shellfish Products"
		'
		'us16
		'
		Me.us16.Index = 15
		Me.us16.Text = "Legumes and Legume Products"
		'
		'us17
		'
		Me.us17.Index = 16
		Me.us17.Text = "Lamb, Veal, and Game Products"
		'
		'us18
		'
		Me.us18.Index = 17
		Me.us18.Text = "Baked Products"
		'
		'us19
		'
		Me.us19.Index = 18
		Me.us19.Text = "Sweets"
		'
		'us20
		'
		Me.us20.Index = 19
		Me.us20.Text = "Cereal Grains and Pasta"
		'
		'us21
		'
		Me.us21.Index = 20
		Me.us21.Text = "Fast Foods"
		'
		'us22
		'
		Me.us22.Index = 21
		Me.us22.Text = "Meals, Entrees, and Sidedishes"
		'
		'us23
		'
		Me.us23.Index = 22
		Me.us23.Text = "Snacks"
		'
		'us24
		'
		Me.us24.Index = 23
		Me.us24.Text = "Ethnic Foods"
		'
		'mnuAnal
		'
		Me.mnuAnal.Enabled = False
		Me.mnuAnal.Index = 5
		Me.mnuAnal.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMeal, Me.mnuDay, Me.mnuWeek, Me.mnuAnalcus, Me.mnuActanal})
		Me.mnuAnal.Text = "Analysis"
		'
		'mnuAnalcus
		'
		Me.mnuAnalcus.Index = 3
		Me.mnuAnalcus.Text = "Custom analysis"
		'
		'mnuActanal
		'
		Me.mnuActanal.Index = 4
		Me.mnuActanal.Text = "Activity"
		'
		'mnuSet
		'
		Me.mnuSet.Enabled = False
		Me.mnuSet.Index = 6
		Me.mnuSet.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSetup, Me.mnuAdfind, Me.mnuFicomp, Me.mnuOrder, Me.mnuPersonadd, Me.mnuFace, Me.mnuRepupd, Me.mnuRDAchoose, Me.mnuBox, Me.mnuSus})
		Me.mnuSet.Text = "Settings"
		'
		'mnuFicomp
		'
		Me.mnuFicomp.Index = 2
		Me.mnuFicomp.Text = "Find by composition"
		'
		'mnuPersonadd
		'
		Me.mnuPersonadd.Index = 4
		Me.mnuPersonadd.Text = "Include person data"
		'
		'mnuFace
		'
		Me.mnuFace.Index = 5
		Me.mnuFace.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFsens, Me.mnuFsatsens, Me.mnuFnmessens, Me.mnuffibsens, Me.mnuFdefaults})
		Me.mnuFace.Text = "Face sensitivity"
		'
		'mnuFsens
		'
		Me.mnuFsens.Index = 0
		Me.mnuFsens.Text = "Energy"
		'
		'mnuFsatsens
		'
		Me.mnuFsatsens.Index = 1
		Me.mnuFsatsens.Text = "Saturates"
		'
		'mnuFnmessens
		'
		Me.mnuFnmessens.Index = 2
		Me.mnuFnmessens.Text = "Sugars"
		'
		'mnuffibsens
		'
		Me.mnuffibsens.Index = 3
		Me.mnuffibsens.Text = "Fibre"
		'
		'mnuFdefaults
		'
		Me.mnuFdefaults.Index = 4
		Me.mnuFdefaults.Text = "Defaults"
		'
		'mnuRepupd
		'
		Me.mnuRepupd.Index = 6
		Me.mnuRepupd.Text = "Report"
		'
		'mnuRDAchoose
		'
		Me.mnuRDAchoose.Index = 7
		Me.mnuRDAchoose.Text = "Choose RDA"
		'
		'mnuBox
		'
		Me.mnuBox.Index = 8
		Me.mnuBox.Text = "Food box"
		'
		'mnuSus
		'
		Me.mnuSus.Index = 9
		Me.mnuSus.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.da, Me.en, Me.fi, Me.fr, Me.ge, Me.it, Me.li, Me.ma, Me.pl, Me.pr, Me.sp})
		Me.mnuSus.Text = "US language"
		'
		'da
		'
		Me.da.Index = 0
		Me.da.Text = "Danish"
		'
		'en
		'
		Me.en.Checked = True
		Me.en.Index = 1
		Me.en.Text = "English"
		'
		'fi
		'
		Me.fi.Index = 2
		Me.fi.Text = "Finnish"
		'
		'fr
		'
		Me.fr.Index = 3
		Me.fr.Text = "French"
		'
		'ge
		'
		Me.ge.Index = 4
		Me.ge.Text = "German"
		'
		'it
		'
		Me.it.Index = 5
		Me.it.Text = "Italian"
		'
		'li
		'
		Me.li.Index = 6
		Me.li.Text = "Lithuanian"
		'
		'ma
		'
		Me.ma.Index = 7
		Me.ma.Text = "Malaysian"
		'
		'pl
		'
		Me.pl.Index = 8
		Me.pl.Text = "Polish"
		'
		'pr
		'
		Me.pr.Index = 9
		Me.pr.Text = "Portugese"
		'
		'sp
		'
		Me.sp.Index = 10
		Me.sp.Text = "Spanish"
		'
		'mnuResearch
		'
		Me.mnuResearch.Index = 7
		Me.mnuResearch.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSpread, Me.mnuCreate, Me.mnuOpendb, Me.mnuFGA, Me.mnuFinord, Me.mnuQuery, Me.mnuQuest})
		Me.mnuResearch.Text = "Research"
		'
		'mnuOpendb
		'
		Me.mnuOpendb.Index = 2
		Me.mnuOpendb.Text = "Open Database"
		'
		'mnuFGA
		'
		Me.mnuFGA.Index = 3
		Me.mnuFGA.Text = "Food group analysis"
		'
		'mnuFinord
		'
		Me.mnuFinord.Index = 4
		Me.mnuFinord.Text = "Foods in order"
		'
		'mnuQuery
		'
		Me.mnuQuery.Index = 5
		Me.mnuQuery.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSQL, Me.mnuOpensql, Me.mnuSavesql})
		Me.mnuQuery.Text = "Query"
		'
		'mnuOpensql
		'
		Me.mnuOpensql.Index = 1
		Me.mnuOpensql.Text = "Open SQL file"
		'
		'mnuSavesql
		'
		Me.mnuSavesql.Index = 2
		Me.mnuSavesql.Text = "Save SQL file"
		'
		'mnuPass
		'
		Me.mnuPass.Index = 8
		Me.mnuPass.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuChpass, Me.mnuUpdiet, Me.mnuEdprods, Me.mnuRefine, Me.mnuLocglob, Me.mnuDown, Me.mnufdtables})
		Me.mnuPass.Text = "Password"
		'
		'mnuChpass
		'
		Me.mnuChpass.Enabled = False
		Me.mnuChpass.Index = 0
		Me.mnuChpass.Text = "Change password"
		'
		'mnuUpdiet
		'
		Me.mnuUpdiet.Enabled = False
		Me.mnuUpdiet.Index = 1
		Me.mnuUpdiet.Text = "Download dietetic product file"
		'
		'mnuEdprods
		'
		Me.mnuEdprods.Enabled = False
		Me.mnuEdprods.Index = 2
		Me.mnuEdprods.Text = "Edit dietetic product file"
		'
		'mnuRefine
		'
		Me.mnuRefine.Enabled = False
		Me.mnuRefine.Index = 3
		Me.mnuRefine.Text = "Redefine nutrient"
		'
		'mnuLocglob
		'
		Me.mnuLocglob.Enabled = False
		Me.mnuLocglob.Index = 4
		Me.mnuLocglob.Text = "Local to global"
		'
		'mnuDown
		'
		Me.mnuDown.Enabled = False
		Me.mnuDown.Index = 5
		Me.mnuDown.Text = "Download global food tables"
		'
		'mnufdtables
		'
		Me.mnufdtables.Enabled = False
		Me.mnufdtables.Index = 6
		Me.mnufdtables.Text = "Add food table"
		'
		'mnuHelp
		'
		Me.mnuHelp.Index = 9
		Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHcontents, Me.mnuHdyn, Me.mnuHkey, Me.mnuVideos, Me.mnuFAQ, Me.mnuNotes, Me.mnuNutabb, Me.mnuManual, Me.mnuAbout})
		Me.mnuHelp.Text = "Help"
		'
		'mnuHkey
		'
		Me.mnuHkey.Index = 2
		Me.mnuHkey.Text = "Keyword search"
		'
		'mnuVideos
		'
		Me.mnuVideos.Index = 3
		Me.mnuVideos.Text = "Videos"
		'
		'mnuFAQ
		'
		Me.mnuFAQ.Index = 4
		Me.mnuFAQ.Text = "Questions and answers"
		'
		'mnuNotes
		'
		Me.mnuNotes.Index = 5
		Me.mnuNotes.Text = "Notes and Internet"
		'
		'mnuManual
		'
		Me.mnuManual.Index = 7
		Me.mnuManual.Text = "WinDiets manual"
		'
		'ComboBox1
		'
		Me.ComboBox1.Location = New System.Drawing.Point(0, 40)
		Me.ComboBox1.Name = "ComboBox1"
		Me.ComboBox1.Size = New System.Drawing.Size(224, 22)
		Me.ComboBox1.TabIndex = 1
		Me.ComboBox1.TabStop = False
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(152, 24)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(56, 16)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "Filter by:"
		'
		'TextBox1
		'
		Me.TextBox1.Location = New System.Drawing.Point(0, 0)
		Me.TextBox1.Name = "TextBox1"
		Me.TextBox1.Size = New System.Drawing.Size(224, 20)
		Me.TextBox1.TabIndex = 1
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(0, 24)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(128, 16)
		Me.Label2.TabIndex = 3
		Me.Label2.Text = "Code or search word:"
		'
		'PictureBox1
		'
		Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
		Me.PictureBox1.Location = New System.Drawing.Point(128, 24)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
		Me.PictureBox1.TabIndex = 4
		Me.PictureBox1.TabStop = False
		'
		'PictureBox2
		'
		Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
		Me.PictureBox2.Location = New System.Drawing.Point(208, 24)
		Me.PictureBox2.Name = "PictureBox2"
		Me.PictureBox2.Size = New System.Drawing.Size(16, 16)
		Me.PictureBox2.TabIndex = 5
		Me.PictureBox2.TabStop = False
		'
		'TextBox2
		'
		Me.TextBox2.Location = New System.Drawing.Point(240, 16)
		Me.TextBox2.Name = "TextBox2"
		Me.TextBox2.Size = New System.Drawing.Size(64, 20)
		Me.TextBox2.TabIndex = 6
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(240, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(56, 16)
		Me.Label3.TabIndex = 7
		Me.Label3.Text = "Weight:"
		'
		'CheckBox1
		'
		Me.CheckBox1.Location = New System.Drawing.Point(240, 40)
		Me.CheckBox1.Name = "CheckBox1"
		Me.CheckBox1.Size = New System.Drawing.Size(72, 16)
		Me.CheckBox1.TabIndex = 8
		Me.CheckBox1.Text = "Ounces"
		'
		'ComboBox2
		'
		Me.ComboBox2.Location = New System.Drawing.Point(320, 16)
		Me.ComboBox2.Name = "ComboBox2"
		Me.ComboBox2.Size = New System.Drawing.Size(72, 22)
		Me.ComboBox2.TabIndex = 9
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(320, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(56, 16)
		Me.Label4.TabIndex = 10
		Me.Label4.Text = "Set find:"
		'
		'Button2
		'
		Me.Button2.BackColor = System.Drawing.Color.Lime
		Me.Button2.Location = New System.Drawing.Point(320, 48)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(72, 16)
		Me.Button2.TabIndex = 12
		Me.Button2.Text = "Confirm"
		Me.Button2.UseVisualStyleBackColor = False
		Me.Button2.Visible = False
		'
		'Button3
		'
		Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
		Me.Button3.Location = New System.Drawing.Point(408, 40)
		Me.Button3.Name = "Button3"
		Me.Button3.Size = New System.Drawing.Size(24, 24)
		Me.Button3.TabIndex = 13
		'
		'Button5
		'
		Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
		Me.Button5.Location = New System.Drawing.Point(552, 40)
		Me.Button5.Name = "Button5"
		Me.Button5.Size = New System.Drawing.Size(24, 24)
		Me.Button5.TabIndex = 15
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(408, 24)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(32, 16)
		Me.Label5.TabIndex = 16
		Me.Label5.Text = "Day:"
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(432, 48)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(120, 16)
		Me.Label6.TabIndex = 17
		Me.Label6.Text = "Move meals"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'ComboBox3
		'
		Me.ComboBox3.Location = New System.Drawing.Point(408, 0)
		Me.ComboBox3.Name = "ComboBox3"
		Me.ComboBox3.Size = New System.Drawing.Size(72, 22)
		Me.ComboBox3.TabIndex = 18
		'
		'ComboBox4
		'
		Me.ComboBox4.Location = New System.Drawing.Point(504, 0)
		Me.ComboBox4.Name = "ComboBox4"
		Me.ComboBox4.Size = New System.Drawing.Size(72, 22)
		Me.ComboBox4.TabIndex = 19
		'
		'PictureBox3
		'
		Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
		Me.PictureBox3.Location = New System.Drawing.Point(464, 24)
		Me.PictureBox3.Name = "PictureBox3"
		Me.PictureBox3.Size = New System.Drawing.Size(16, 16)
		Me.PictureBox3.TabIndex = 20
		Me.PictureBox3.TabStop = False
		'
		'PictureBox4
		'
		Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
		Me.PictureBox4.Location = New System.Drawing.Point(560, 24)
		Me.PictureBox4.Name = "PictureBox4"
		Me.PictureBox4.Size = New System.Drawing.Size(16, 16)
		Me.PictureBox4.TabIndex = 21
		Me.PictureBox4.TabStop = False
		'
		'Label7
		'
		Me.Label7.Location = New System.Drawing.Point(504, 24)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(40, 16)
		Me.Label7.TabIndex = 22
		Me.Label7.Text = "Meal:"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'TextBox3
		'
		Me.TextBox3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TextBox3.Location = New System.Drawing.Point(592, 32)
		Me.TextBox3.MaxLength = 6
		Me.TextBox3.Name = "TextBox3"
		Me.TextBox3.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.TextBox3.Size = New System.Drawing.Size(64, 26)
		Me.TextBox3.TabIndex = 24
		Me.TextBox3.WordWrap = False
		'
		'Label8
		'
		Me.Label8.Location = New System.Drawing.Point(592, 16)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(72, 16)
		Me.Label8.TabIndex = 25
		Me.Label8.Text = "Password:"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'WebClient1
		'
		Me.WebClient1.BaseAddress = ""
		Me.WebClient1.CachePolicy = Nothing
		Me.WebClient1.Credentials = Nothing
		Me.WebClient1.Encoding = CType(resources.GetObject("WebClient1.Encoding"), System.Text.Encoding)
		Me.WebClient1.Headers = CType(resources.GetObject("WebClient1.Headers"), System.Net.WebHeaderCollection)
		Me.WebClient1.QueryString = CType(resources.GetObject("WebClient1.QueryString"), System.Collections.Specialized.NameValueCollection)
		Me.WebClient1.UseDefaultCredentials = False
		'
		'PictureBox6
		'
		Me.PictureBox6.Location = New System.Drawing.Point(736, 0)
		Me.PictureBox6.Name = "PictureBox6"
		Me.PictureBox6.Size = New System.Drawing.Size(64, 64)
		Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
		Me.PictureBox6.TabIndex = 28
		Me.PictureBox6.TabStop = False
		'
		'TextBox4
		'
		Me.TextBox4.Location = New System.Drawing.Point(416, 0)
		Me.TextBox4.Name = "TextBox4"
		Me.TextBox4.Size = New System.Drawing.Size(56, 20)
		Me.TextBox4.TabIndex = 29
		Me.TextBox4.Text = "1"
		Me.TextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.TextBox4.Visible = False
		'
		'TextBox5
		'
		Me.TextBox5.Location = New System.Drawing.Point(512, 0)
		Me.TextBox5.Name = "TextBox5"
		Me.TextBox5.Size = New System.Drawing.Size(56, 20)
		Me.TextBox5.TabIndex = 30
		Me.TextBox5.Text = "0900"
		Me.TextBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.TextBox5.Visible = False
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(424, 40)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(136, 24)
		Me.Button1.TabIndex = 31
		Me.Button1.Text = "Set new day / meal"
		Me.Button1.Visible = False
		'
		'ListBox1
		'
		Me.ListBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ListBox1.ItemHeight = 14
		Me.ListBox1.Location = New System.Drawing.Point(576, 0)
		Me.ListBox1.Name = "ListBox1"
		Me.ListBox1.Size = New System.Drawing.Size(224, 60)
		Me.ListBox1.TabIndex = 32
		Me.ListBox1.Visible = False
		'
		'WebBrowser1
		'
		Me.WebBrowser1.Location = New System.Drawing.Point(0, 64)
		Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
		Me.WebBrowser1.Name = "WebBrowser1"
		Me.WebBrowser1.Size = New System.Drawing.Size(800, 496)
		Me.WebBrowser1.TabIndex = 33
		'
		'WebBrowser2
		'
		Me.WebBrowser2.Location = New System.Drawing.Point(0, 64)
		Me.WebBrowser2.MinimumSize = New System.Drawing.Size(20, 20)
		Me.WebBrowser2.Name = "WebBrowser2"
		Me.WebBrowser2.Size = New System.Drawing.Size(800, 496)
		Me.WebBrowser2.TabIndex = 34
		'
		'frmMain
		'
		Me.AllowDrop = True
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.Color.Silver
		Me.ClientSize = New System.Drawing.Size(800, 560)
		Me.Controls.Add(Me.WebBrowser2)
		Me.Controls.Add(Me.WebBrowser1)
		Me.Controls.Add(Me.ListBox1)
		Me.Controls.Add(Me.Button1)
		Me.Controls.Add(Me.TextBox5)
		Me.Controls.Add(Me.TextBox4)
		Me.Controls.Add(Me.PictureBox6)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.TextBox3)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.PictureBox4)
		Me.Controls.Add(Me.PictureBox3)
		Me.Controls.Add(Me.ComboBox4)
		Me.Controls.Add(Me.ComboBox3)
		Me.Controls.Add(Me.Label6)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Button5)
		Me.Controls.Add(Me.Button3)
		Me.Controls.Add(Me.Button2)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.ComboBox2)
		Me.Controls.Add(Me.CheckBox1)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.TextBox2)
		Me.Controls.Add(Me.PictureBox2)
		Me.Controls.Add(Me.PictureBox1)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.TextBox1)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.ComboBox1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(-4, 45)
		Me.MaximizeBox = False
		Me.Menu = Me.MainMenu1
		Me.Name = "frmMain"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "WinDiets"
		CType(Me.mnuAn, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuBoys, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuCh2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExp, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpa, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpb, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpba, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpbf, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpbj, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpbn, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpc, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpca, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpd, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpda, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpf, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpif, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpj, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpm, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpma, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpmc, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpme, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpo, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpp, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpq, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpse, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpsn, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuExpw, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuFd, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuFi, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuHe, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuMen, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuMs, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuNtr, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuO, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuOpt, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuOwn, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuRes, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuVi, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuVi2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuVi3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuView, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuWomen, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnugirls, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.mnuq, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
End Class
