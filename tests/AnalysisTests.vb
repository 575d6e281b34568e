' Analyses, reference values and output, run from their menus on foods entered in a new
' workspace. Figures are worked by hand from data/composition.txt (per 100 g) and table drvs.
Public Class AnalysisTests
    Public Sub New()
        Ui.Start()
    End Sub

    ' A new workspace whose person 1 ate the foods given as "day meal code grams", added to the
    ' worksheet's eaten rows as the food entry does.
    Private Shared Sub Workspace(ParamArray eaten() As String)
        Ui.Click("mnuNewwsp", Ui.TempDir() & "/w")
        Ui.Run(Sub()
                   Dim rs As Object = Ui.Field("rs2")
                   For Each line In eaten
                       Dim p() As String = line.Split(" "c)
                       Dim food As Object = Ui.Field("cn").Execute("select anum, fname from foods where code=" & p(2))
                       rs.AddNew()
                       rs.Fields("diet").Value = 1
                       rs.Fields("day").Value = CInt(p(0))
                       rs.Fields("meal").Value = CInt(p(1))
                       rs.Fields("code").Value = CInt(p(2))
                       rs.Fields("anum").Value = food.Fields("anum").Value
                       rs.Fields("amt").Value = CSng(p(3))
                       rs.Fields("fname").Value = food.Fields("fname").Value
                       rs.Update()
                   Next
               End Sub)
    End Sub

    ' Day 1 breakfast: wholemeal bread 100 g, semi-skimmed milk 200 g; lunch: Cheddar 40 g.
    ' Day 2 breakfast: banana 150 g.
    Private Shared Sub Foods()
        Workspace("1 1 11101 100", "1 1 12101 200", "1 3 12201 40", "2 1 14102 150")
    End Sub

    Private Shared Function Html() As String
        Return Ui.Run(Function() CStr(Ui.Page("W2").body.innerHTML))
    End Function

    <Fact>
    Public Sub TotalsForMealDayAndWeek()
        Foods()
        ' Breakfast: fat 2.5 + 3.4 = 5.9 g, Int((5.9 * 37000 + 0.5) / 1312) / 10 = 16.6 % energy;
        ' iron 2.7 + 0.04 = 2.74 mg (shown 2.7) = 49.1 umol (not the 53.76 of a total rounded to 3 mg).
        Dim t As String = Show("mnuTotmeal")
        Assert.Contains("EnkJ1312", t)
        Assert.Contains("Fatg5.916.6 % energy", t)
        Assert.Contains("Femg2.749.1 umol", t)
        Assert.Contains("Camg2947.35 mmol", t)
        ' Day 1 with the cheese: protein 16.2 + 10.2 = 26.4 g, 22.4 % of 1995.2 kJ.
        t = Show("mnuTotday")
        Assert.Contains("EnkJ1995", t)
        Assert.Contains("Protg26.422.4 % energy", t)
        ' Average of the 2 days: (1995.2 + 604.5) / 2 = 1300 kJ; (26.4 + 1.8) / 2 = 14.1 g.
        t = Show("mnuTotweek")
        Assert.Contains("EnkJ1300", t)
        Assert.Contains("Protg14.1", t)
    End Sub

    <Fact>
    Public Sub TablesForMealAndDay()
        Foods()
        Dim t As String = Show("mnumealtab")
        Assert.Contains("Day 1 - Breakfast", t)
        Assert.Contains("FoodgEn kJProt gFat gCHO gSugrs gStrch gNSP g", t)
        Assert.Contains("Milk, semi-skimmed, pasteurised2003906.83.49.49.400", t)
        Assert.Contains("Total300131216.25.951.412.239.25", t)
        Assert.DoesNotContain("Cheddar", t)
        t = Show("mnudaytab")
        Assert.Contains("Cheese, Cheddar4068310.213.80000", t)
        Assert.Contains("Total340199526.419.751.412.239.25", t)
        Assert.DoesNotContain("Bananas", t)
    End Sub

    <Fact>
    Public Sub PerDrvForDayAndWeek()
        Foods()
        FindPerson()
        ' Men 19-50: energy 10600 kJ, protein 55.5 g, calcium 700 mg, vitamin C 40 mg.
        Dim t As String = Show("mnuDaydrv")
        Assert.Contains("Analysis of day 1", t)
        Assert.Contains("EnkJ19951060018", t)
        Assert.Contains("Protg26.455.547", t)
        Assert.Contains("Camg58270083", t)
        Assert.DoesNotContain("Water", t)
        ' Vitamin C (2 + 16.5) / 2 = 9.25, shown 9, 22 %.
        t = Show("mnuWeekdrv")
        Assert.Contains("Analysis of 2 days", t)
        Assert.Contains("Protg14.155.525", t)
        Assert.Contains("VitCmg94022", t)
    End Sub

    <Fact>
    Public Sub RdaAddChooseEditAndPerRda()
        Foods()
        Show("mnuAddrda")
        Ui.Run(Sub()
                   Ui.Page("W2").getElementsByName("rda")(5).value = "50"
                   Ui.Page("W2").getElementsByName("rda")(13).value = "10"
               End Sub)
        Ui.Click("Button2")
        Assert.Equal("Please enter a name for this RDA.", Ui.Said.Last())
        Ui.Run(Sub() Ui.Page("W2").getElementById("name").value = "Men")
        Ui.Click("Button2")
        Show("mnuRDAchoose")
        Ui.Run(Sub() Ui.Page("W2").getElementById("foodch").selectedIndex = 0)
        Ui.WaitFor(Function() Ui.F.mnuRdaday.Visible AndAlso Ui.F.mnuRdaday.Text = "RDA - Men")
        ' Iron 2.86 mg shows 2.9 and 29 % of 10 (not 3 and 30 %).
        Dim t As String = Show("mnuRdaday")
        Assert.Contains("Protg26.45052", t)
        Assert.Contains("Femg2.91029", t)
        Show("mnuRdaedit")
        Ui.Run(Sub() Ui.Page("W2").getElementById("foodch").selectedIndex = 0)
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "editrda2" AndAlso Html().Contains("value=""50"""))
        Ui.Run(Sub() Ui.Page("W2").getElementsByName("rda")(5).value = "25")
        Ui.Click("Button2")
        t = Show("mnuRdaweek")
        Assert.Contains("Analysis of 2 days", t)
        Assert.Contains("Protg14.12556", t)
        ' A new workspace has no RDA chosen.
        Workspace()
        Ui.Click("mnuRdaday")
        Assert.Equal("Please set the RDA first from the Settings menu.", Ui.Said.Last())
    End Sub

    <Fact>
    Public Sub ColourGraphsAndComprehensive()
        Foods()
        FindPerson()
        ' On the key's scale, pure blue at 100 % of the DRV: bread's 922 kJ is 22 / 255 of 10600,
        ' 255 - 22 = E9; milk's 240 mg calcium 87 / 255 of 700, 255 - 87 = A8.
        Assert.Contains("Day 1 - Breakfast", Show("mnuColour"))
        Assert.Contains("background-color:#E9E9FF", Html())
        Assert.Contains("background-color:#A8A8FF", Html())
        ' Bars are 400 px to 100 % DRV: vitamin C 2 mg of 40 is 20 px; the 2-day mean 9.25 mg 92.5.
        Assert.Contains("Day 1 - Breakfast", Show("mnuGrm"))
        Assert.Contains("blue;width:20;", Html())
        Assert.Contains("Day 1", Show("mnuGrd"))
        Assert.Contains("blue;width:20;", Html())
        Assert.Contains("2 days", Show("mnuGrw"))
        Assert.Contains("blue;width:92.5;", Html())
        Dim t As String = Show("mnuWeekcomp")
        Assert.Contains("Totals for day 2", t)
        Assert.Contains("Analysis of 2 days", t)
        Assert.Contains("Protg14.155.525Reference Nutrient Intake", t)
        Assert.Contains("150 gBananas", t)
    End Sub

    <Fact>
    Public Sub FoodGroupsNutrientMacrosCustomAndSpreadsheets()
        Foods()
        Ui.Click("mnuPie")
        Assert.Equal("You must set nutrient 1 from Advanced find first.", Ui.Said.Last())
        Show("mnuAdfind")
        Ui.Run(Sub() Ui.Page("W2").getElementById("n1").selectedIndex = 1)
        Ui.Click("Button2")
        ' Energy 2599.7 kJ: cereals 922 (35.5 %), milk and cheese 1073.2 (41.3 %), fruit 604.5.
        Dim t As String = Show("mnuPie")
        Assert.Contains("Cereals35.5%", t)
        Assert.Contains("Milk41.3%", t)
        Assert.Contains("Fruit, nuts23.3%", t)
        t = Show("mnuNutfoods")
        Assert.Contains("922Bread, wholemeal", t)
        Assert.Contains("683Cheese, Cheddar", t)
        ' CHO 86.24, fat 20.11, protein 28.2 g: 2603.31 kJ, fat 28.6 %, protein 18.4 %.
        Assert.Contains("Carbohydrate: 53%; Fat 28.6%; Protein: 18.4%; Alcohol: 0%", Show("mnuMacro"))
        t = Show("mnuAnalcus")
        Assert.Contains("Totals for day 1", t)
        Assert.Contains("kJgggggg6041.8", t)
        Assert.Contains("Person 111131216.2", Show("mnuSpmeal"))
        Assert.Contains("Person 11199526.4", Show("mnuSpday"))
        Assert.Contains("Person 1130014.1", Show("mnuSpdiet"))
    End Sub

    ' The face the report marks with a black border; 0 when none is.
    Private Shared Function Face() As Integer
        Dim m = System.Text.RegularExpressions.Regex.Match(Html(), "solid black[^>]*face-(\d)")
        Return If(m.Success, CInt(m.Groups(1).Value), 0)
    End Function

    <Fact>
    Public Sub ReportFaceSensitivitiesSettingsAndActivity()
        ' Cheddar 500 g and bread 200 g: 10384 kJ (98 % of 10600), saturates 109.5 g against
        ' 28.6 (+2), NMES 5.6 g against 66.3, fibre 10 g against 18 (56 %, under 75 %: +1).
        Workspace("1 1 12201 500", "1 3 11101 200")
        FindPerson()
        Dim t As String = Show("mnuReport")
        Assert.Contains("There are no activities.", Ui.Said)
        Assert.Contains("EnkJ103841060098", t)
        Assert.Contains("Protg14655.5263.6", t)
        Assert.Equal(4, Face())
        ' Fibre sensitivity 40 %: fibre is low under 40 % of its DRV only.
        Ui.Click("mnuffibsens", "40")
        Assert.Equal(2.4, CDbl(Ui.Run(Function() Ui.Field("cn3").Execute("select fibsens from settings").Fields(0).Value)), 3)
        Show("mnuReport")
        Assert.Equal(3, Face())
        ' Energy sensitivity 100 %: 98 % of the energy need counts as low, and no face is marked.
        Ui.Click("mnuFsens", "100")
        Show("mnuReport")
        Assert.Equal(0, Face())
        ' Text that is no number reads as 0 %, as for energy, and the worksheet stays open.
        Ui.Click("mnuFsatsens", "none")
        Assert.Equal(4.0, CDbl(Ui.Run(Function() Ui.Field("cn3").Execute("select satsens from settings").Fields(0).Value)), 3)
        Ui.Click("mnuFdefaults")
        Assert.Contains("The provision of protein is 263.6% of the  reference nutrient intake. Your protein intake is enough.", Show("mnuReport"))
        Assert.Equal(4, Face())
        ' Settings > Report: protein's message when high enough.
        Show("mnuRepupd")
        Ui.Run(Sub() Ui.Page("W2").getElementsByName("tx2")(5).value = "Plenty of protein.")
        Ui.Click("Button2")
        Assert.Contains("reference nutrient intake. Plenty of protein.", Show("mnuReport"))
        ' A day at activity level 4 (PAR 2.1): BMR 48 * 70 + 3653 = 7013 kJ, need 7013 * 2.1.
        Show("mnuAct")
        Ui.Run(Sub()
                   For i = 0 To 287
                       Ui.Page("W2").getElementsByTagName("SPAN")(i).innerHTML = "4"
                   Next
               End Sub)
        Ui.Click("Button2")
        t = Show("mnuReport")
        Assert.Contains("Your daily energy requirement is 14727 kJ. The average physical activity level over the time was 2.1 ", t)
    End Sub

    <Fact>
    Public Sub SetupTablesAndIncludePersonData()
        Foods()
        ' One table of seven: iron, energy, vitamin C, and CHO, sugars, starch, NSP as they were.
        Show("mnuSetup")
        Ui.Run(Sub()
                   Dim p As Object = Ui.Page("W2")
                   p.getElementsByName("r")(5).checked = False
                   p.getElementsByName("r")(0).checked = True
                   p.getElementById("1").selectedIndex = 13
                   p.getElementById("2").selectedIndex = 0
                   p.getElementById("3").selectedIndex = 10
               End Sub)
        Ui.Click("Button2")
        Assert.Equal(1, Ui.Field("numtab"))
        Assert.Equal(7, CInt(Ui.Run(Function() Ui.Field("cn3").Execute("select count(*) from nutorder").Fields(0).Value)))
        Dim t As String = Show("mnuTotmeal")
        Assert.Contains("NUTRIENTAMTFemg2.749.1 umolEnkJ1312VitCmg2CHOg51.4", t)
        Assert.DoesNotContain("Water", t)
        Ui.Click("mnuPersonadd")
        t = Show("mnuTotmeal")
        Assert.Contains("Name:Person 1", t)
        Assert.Contains("Weight:70 kg", t)
        Ui.Click("mnuPersonadd")
        Assert.DoesNotContain("Name:", Show("mnuTotmeal"))
    End Sub

    <Fact>
    Public Sub CopyPrintAndSaveAnalysis()
        Foods()
        Show("mnuTotmeal")
        Ui.Run(Sub() Clipboard.Clear())
        Ui.Click("mnuCopy")
        Assert.Equal("Analysis has been copied to the clipboard so you can paste it into another program.", Ui.Said.Last())
        Assert.Contains("Fat   g   5.9   16.6 % energy", Ui.Run(Function() Clipboard.GetText()))
        Dim n As Integer = Ui.Said.Count
        Ui.Click("mnuPrint")
        Assert.Equal(n + 1, Ui.Said.Count)
        Assert.DoesNotContain("No printers are installed.", Ui.Said)
        ' A dot in a folder's name is no extension.
        Dim file As String = Ui.TempDir() & "/my.diets/analysis"
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(file))
        Ui.Click("mnuSave", file)
        Assert.Contains("16.6 % energy", IO.File.ReadAllText(file & ".htm"))
        Workspace("1 1 12201 500")
        FindPerson()
        Show("mnuReport")
        Ui.Click("mnuSave", file & "2.htm")
        Assert.Contains("Report on Diet", IO.File.ReadAllText(file & "2.htm"))
    End Sub

    <Fact>
    Public Sub HarmlessMistakesGiveTheirMessages()
        Workspace()
        For Each item In {"mnuTotmeal", "mnumealtab", "mnudaytab", "mnuDaydrv", "mnuWeekdrv", "mnuGrd", "mnuWeekcomp", "mnuMacro", "mnuAnalcus"}
            Ui.Click(item)
            Assert.Equal("There are no foods.", Ui.Said.Last())
        Next
        Ui.Click("mnuReport")
        Assert.Equal("There is no dietary data to analyse or there was a file problem.", Ui.Said.Last())
        Workspace("1 1 11101 100")
        Ui.Click("mnuNewrcpfi", Ui.TempDir() & "/r")
        Ui.Click("mnuNewrec")
        Try
            Ui.Click("mnuAnalcus")
            Assert.Equal("You can not analyse days when constructing a recipe.", Ui.Said.Last())
        Finally
            Ui.Click("mnuExrecip")
        End Try
    End Sub
End Class
