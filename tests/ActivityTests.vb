' The activity diary, its custom-workspace bars, activity files and the analysis.
Public Class ActivityTests
    Public Sub New()
        Ui.Start()
    End Sub

    ' A new (custom) workspace, shown at its worksheet.
    Private Shared Function NewWorkspace(Optional ByVal custom As Boolean = False) As String
        Dim ws As String = Ui.TempDir() & "/a"
        Ui.Run(Sub() Ui.F.WebBrowser1.Visible = False)
        Ui.Click(If(custom, "mnuCusnew", "mnuNewwsp"), ws)
        Ui.WaitFor(Function() Ui.F.WebBrowser1.Visible)
        Return ws
    End Function

    ' Clicks a menu item and waits for its page in WebBrowser2 to hold the text.
    Private Shared Sub Show(ByVal menu As String, ByVal text As String, ParamArray answers() As String)
        Ui.Run(Sub() Ui.Page("W2").body.innerHTML = "")
        Ui.Click(menu, answers)
        Ui.WaitFor(Function() Ui.Text("W2").Contains(text))
    End Sub

    ' The diary as a user fills it (the page script pal writes each slot's level into its SPAN):
    ' slots from..287 at level lvl, the rest left at 1; then Confirm.
    Private Shared Sub Diary(ByVal from As Integer, ByVal lvl As Integer)
        Show("mnuAct", "Activity Diary Day")
        Ui.Run(Sub()
                   For i = from To 287
                       Ui.Page("W2").getElementsByTagName("SPAN")(i).innerHTML = CStr(lvl)
                   Next
               End Sub)
        Ui.Click("Button2")
        Ui.WaitFor(Function() Ui.F.WebBrowser1.Visible)
    End Sub

    <Fact>
    Public Sub DiarySavedByConfirmAndShownBack()
        Dim ws = NewWorkspace()
        Diary(192, 8)
        Assert.Equal(288L, CLng(Db(ws & ".wd8", "select count(*) from acts where diet=1 and day=1")))
        Assert.Equal(96L * 8 + 192, CLng(Db(ws & ".wd8", "select sum(level) from acts where diet=1 and day=1")))
        Assert.Equal(8L, CLng(Db(ws & ".wd8", "select level from acts where mins=192")))
        Show("mnuAct", "Activity Diary Day 1")
        Assert.Equal("1", Ui.Run(Function() CStr(Ui.Page("W2").getElementsByTagName("SPAN")(191).innerHTML)))
        Assert.Equal("8", Ui.Run(Function() CStr(Ui.Page("W2").getElementsByTagName("SPAN")(192).innerHTML)))
    End Sub

    <Fact>
    Public Sub CustomWorkspaceQuarterHourBarsSavedAndShownBack()
        Dim ws = NewWorkspace(True)
        Show("mnuAct", "Select Activities for Day 1")
        ' The page script actspanover sets a bar's height to MET x 8 as the mouse passes.
        Ui.Run(Sub() Ui.Page("W2").getElementById("5").style.height = "24px")
        Ui.Click("Button2")
        Ui.WaitFor(Function() Ui.F.WebBrowser1.Visible)
        Assert.Equal(96L, CLng(Db(ws & ".wd8", "select count(*) from acts where diet=1 and day=1")))
        Assert.Equal(95L * 10 + 24, CLng(Db(ws & ".wd8", "select sum(level) from acts where diet=1 and day=1")))
        Show("mnuAct", "Select Activities for Day 1")
        Assert.Equal(24.0, Ui.Run(Function() Val(Ui.Page("W2").getElementById("5").style.height)))
        Assert.Equal(10.0, Ui.Run(Function() Val(Ui.Page("W2").getElementById("6").style.height)))
    End Sub

    <Fact>
    Public Sub ActivityFileSavedFromOnePersonOpensIntoAnother()
        Dim ws = NewWorkspace()
        Diary(200, 5)
        Dim file As String = Ui.TempDir() & "/d1"
        Ui.Said.Clear()
        Ui.Click("mnuActsave", file)
        Assert.Contains("Activity file has been saved successfully.", Ui.Said)
        Ui.Click("mnuAddpers")
        Ui.Click("mnuActopen", file & ".act")
        Assert.Contains("Number of days activity diary entered = 1", Ui.Said)
        Assert.Equal(288L, CLng(Db(ws & ".wd8", "select count(*) from acts a, acts b where a.diet=1 and b.diet=2 and b.day=1 and a.mins=b.mins and a.level=b.level")))
        Assert.Equal(88L * 5 + 200, CLng(Db(ws & ".wd8", "select sum(level) from acts where diet=2")))
        ' A file that can't be opened (another program holds it) leaves the diary as it was.
        Using held As New IO.FileStream(file & ".act", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
            Ui.Click("mnuActopen", file & ".act")
        End Using
        Assert.Contains("Sharing violation", Ui.Said.Last())
        Assert.Equal(288L, CLng(Db(ws & ".wd8", "select count(*) from acts where diet=2")))
    End Sub

    <Fact>
    Public Sub AnalysisGivesEnergyByLevelBmrPalAndRequirement()
        Dim ws = NewWorkspace()
        Db(ws & ".wd8", "update person set age=40, sex='F', wt=60 where diet=1")
        Diary(144, 4)
        Show("mnuActanal", "Energy requirement")
        Dim t As String = Ui.Text("W2")
        ' Half the day at PAR 1 and half at 2.1: 720 + 1512 = 2232 factor-minutes, PAL 1.55;
        ' BMR of a woman of 30-59: 34 x 60 + 3538 = 5578; 5578 x 2232 / 1440 = 8645.9.
        Assert.Contains("Energy requirement: 5578 X 1.55 = 8645 kJ", t)
        ' The cells run together in the page text: level, mins, time %, energy %. Level 4's energy
        ' share is 144 x 2.1 x 5 / 2232 = 67.7 %, level 1's 720 / 2232 = 32.3 %, on the day and in
        ' the totals.
        Dim totals As String = t.Substring(t.IndexOf("For 1 days"))
        Assert.Contains("172050" & "32.3", totals)
        Assert.Contains("472050" & "67.7", totals)
        Assert.Contains("472050" & "67.7", t.Substring(0, t.IndexOf("For 1 days")))
    End Sub

    <Fact>
    Public Sub ChildDiaryAndAnalysisRefusedUnderTenAndWithoutActivities()
        Dim ws = NewWorkspace()
        Db(ws & ".wd8", "update person set age=9 where diet=1")
        ' Under 19 the diary's levels are described without work examples.
        Show("mnuAct", "playing an instrument")
        Assert.DoesNotContain("laboratory work", Ui.Text("W2"))
        Ui.Said.Clear()
        Ui.Click("mnuActanal")
        Assert.Contains("BMR can not be calculated for ages below 10 and hence the analysis is impossible.", Ui.Said)
        Db(ws & ".wd8", "update person set age=40 where diet=1")
        Ui.Click("mnuActanal")
        Assert.Contains("There are no activities.", Ui.Said)
    End Sub

    <Fact>
    Public Sub CustomAnalysisGivesHourlyRequirementIntakeAndBalance()
        Dim ws = NewWorkspace(True)
        ' 50 g of wholemeal bread (922 kJ per 100 g) at 01:30, in the hour to 2.
        Db(ws & ".wd8", "insert into eaten (diet, day, meal, code, anum, amt, fname) values (1, 1, 130, 11101, 1, 50, 'Bread')")
        Show("mnuAct", "Select Activities for Day 1")
        Ui.Run(Sub() Ui.Page("W2").getElementById("5").style.height = "24px")
        Ui.Click("Button2")
        Ui.WaitFor(Function() Ui.F.WebBrowser1.Visible)
        Show("mnuActanal", "Activity and Energy Intake")
        Dim t As String = Ui.Text("W2")
        ' A bar of height h costs h x 70 x 4.184 / 32 kJ a quarter: 91.525 at 10, 219.66 at 24.
        ' Hour 1: 366.1 spent, balance -366; hour 2: 3 x 91.525 + 219.66 = 494.2 spent, 461 eaten,
        ' balance -366.1 + 461 - 494.2 = -399.3.
        ' The cells run together in the page text: day, hour, requirement, intake, balance.
        Assert.Contains("1" & "1" & "366" & "0" & "-366" & "1" & "2" & "494" & "461" & "-399" & "1" & "3", t)
    End Sub
End Class
