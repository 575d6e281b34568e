' The easy screen and the quiz, shown from their templates and saved with the foods
' entered. Figures are per 100 g from data/composition.txt; DRVs of men 19-50 (person 1's group 8):
' energy 10600 kJ, vitamin C 40 mg, iron 8.7 mg.
Imports System.Linq
Imports System.Text.RegularExpressions

Public Class EasyQuizTests
    Public Sub New()
        Ui.Start()
    End Sub

    ' A new workspace whose file is given eaten rows (diet, day, meal, code, anum, amt, fname).
    Private Shared Function Workspace(ByVal ParamArray foods() As String) As String
        Dim dir As String = Ui.TempDir()
        Ui.Click("mnuNewwsp", dir & "/w")
        ' Each argument is the VALUES list of one row in the column order above, so text needs SQL
        ' quoting with a doubled single quote, as in 'Nan''s bread'. The rows go into w.wd8, the
        ' file Sql opens, so the name given to mnuNewwsp and the one in Sql must stay in step.
        Sql(dir, foods.Select(Function(f) "insert into eaten (diet, day, meal, code, anum, amt, fname) values (" & f & ")").ToArray())
        Return dir
    End Function

    Private Shared Sub Sql(ByVal dir As String, ByVal ParamArray statements() As String)
        Dim c As New ADODB.Connection
        c.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dir & "/w.wd8")
        ' Statements run in the given order on one connection, so a later statement can rely on
        ' rows an earlier one inserted.
        For Each s In statements
            c.Execute(s)
        Next
        c.Close()
    End Sub

    Private Shared Function Num(ByVal page As String, ByVal name As String) As Double
        ' Escape is needed because names such as en[0] hold brackets that would otherwise form a
        ' character class. The capture stops at the first semicolon, so "en[0]=922;" gives 922.
        ' The invariant culture reads the dot as the decimal point whatever the machine's locale.
        Dim m = Regex.Match(page, Regex.Escape(name) & "=([-0-9.E+]+);")
        Assert.True(m.Success, name & " not in page")
        Return Double.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Script() As String
        Return Ui.Run(Function() CStr(Ui.Page("W2").getElementsByTagName("SCRIPT")(0).innerHTML))
    End Function

    <Fact>
    Public Sub EasyScreenShowsFoodsAndSavesTheDaysFoodsWithSensitivities()
        Show("mnuSteasy")
        Assert.Contains("Easy screen", Ui.Text("W2"))
        ' The template shown from the program names its images by an absolute path to the binary
        ' folder, with forward slashes. The saved page names them bare and gets its own copies.
        Dim bin As String = IO.Path.GetDirectoryName(GetType(Project1.frmMain).Assembly.Location).Replace("\", "/")
        Assert.Contains("face[0].src=""" & bin & "/face-1.gif"";", Script())
        Assert.Contains("d[3]=""Cheese, Cheddar"";en[3]=1708;", Script())
        ' The template shows satsens 1. After mnuFsatsens with 50, the saved page carries 2, so
        ' the saved copy takes the current settings.
        Assert.Contains("sens=10;satsens=1;", Script())

        ' Day 1: bread and milk at breakfast, cheese at lunch, a named bread at dinner; a banana on
        ' day 2.
        Dim dir = Workspace("1,1,1,11101,1,44,'Bread, wholemeal'", "1,1,3,12201,4,40,'Cheese, Cheddar'",
                            "1,1,1,12101,3,200,'Milk, semi-skimmed, pasteurised'", "1,2,1,14102,10,100,'Bananas'",
                            "1,1,5,11102,2,30,'Nan''s bread'")
        Ui.Click("mnuFsatsens", "50")
        Show("mnuEasy", dir & "/easy")
        Assert.Contains("Easy screen", Ui.Text("W2"))
        ' Foods come out grouped by meal: meal 1 gives d[0] bread and d[1] milk, meal 3 gives d[2]
        ' cheese, and meal 5 gives d[3]. That is neither anum nor insertion order. The day-2
        ' banana is left out.
        Dim page = IO.File.ReadAllText(dir & "/easy.htm")
        Assert.Contains("d[0]='Bread, wholemeal';", page)
        Assert.Contains("d[1]='Milk, semi-skimmed, pasteurised';", page)
        Assert.Contains("d[2]='Cheese, Cheddar';", page)
        ' The apostrophe, stored once by SQL, is written escaped so it fits inside a single-quoted
        ' JavaScript string.
        Assert.Contains("d[3]='Nan\'s bread';", page)
        Assert.DoesNotContain("Bananas", page)
        ' Figures stay per 100 g and are not scaled to the portion: bread's en is 922 although 44
        ' g was eaten. The amount goes to por instead, as milk's 200 does.
        Assert.Equal(922, Num(page, "en[0]"), 3)
        Assert.Equal(2.8, Num(page, "sg[0]"), 3)
        Assert.Equal(5, Num(page, "df[0]"), 3)
        Assert.Equal(200, Num(page, "por[1]"), 3)
        Assert.Equal(34.4, Num(page, "fa[2]"), 3)
        Assert.Equal(21.7, Num(page, "sf[2]"), 3)
        Assert.Contains("meal[1][0]=0;", page)
        Assert.Contains("meal[1][1]=1;", page)
        Assert.Contains("meal[3][0]=2;", page)
        Assert.Contains("sens=10;satsens=2;nmessens=1;fibsens=1;", page)
        Assert.Contains("face[0].src=""face-1.gif"";", page)
        Assert.DoesNotContain("Olive oil", page)
        ' All seven face images, 0 to 6, are copied beside easy.htm so its bare src names resolve.
        For i = 0 To 6
            Assert.True(IO.File.Exists(dir & "/face-" & i & ".gif"))
        Next
    End Sub

    <Fact>
    Public Sub QuizShowsFoodsAndSavesTheMealsFoodsAgainstDrvs()
        Show("mnuQuiz")
        Assert.Contains("Food quiz", Ui.Text("W2"))
        Assert.Contains("food[11]=""Olive oil"";", Script())
        Assert.Contains("function start(){quiz();}", Script())

        Dim foods As New List(Of String)
        For i = 1 To 10
            ' Ten meal-1 rows, with anum 1 to 10 and 100 g each. Olive oil is in meal 2, so it
            ' must stay out of a quiz of meal 1.
            foods.Add("1,1,1,0," & i & ",100,'" & {"Bread, wholemeal", "Bread, white", "Milk", "Shepherd''s pie", "Eggs", "Potatoes", "Chips", "Carrots", "Apples", "Bananas"}(i - 1) & "'")
        Next
        foods.Add("1,1,2,0,12,11,'Olive oil'")
        Dim dir = Workspace(foods.ToArray())
        FindPerson()
        Show("mnuCrQuiz", dir & "/quiz")
        Assert.Contains("Food quiz", Ui.Text("W2"))
        Dim page = IO.File.ReadAllText(dir & "/quiz.htm")
        Assert.Contains("food[0]='Bread, wholemeal';", page)
        Assert.Contains("food[9]='Bananas';", page)
        Assert.Contains("food[3]='Shepherd\'s pie';", page)
        Assert.DoesNotContain("Olive oil", page)
        ' nut holds the percent of DRV, indexed nutrient first and then food. Bread's energy gives
        ' 922 * 100 / 10600 = 8.70. Bananas' vitamin C, in nut[10][9], gives 27.5. Bread's iron,
        ' in nut[13][0], gives 31.0.
        Assert.Equal(922 * 100 / 10600, Num(page, "nut[0][0]"), 3)
        Assert.Equal(11 * 100 / 40, Num(page, "nut[10][9]"), 3)
        Assert.Equal(2.7 * 100 / 8.7, Num(page, "nut[13][0]"), 3)
        Assert.Contains("num=num*10;num=parseInt(num);ch[nf]=num;", page)
        Assert.Contains("ID=""nbut""", page)
    End Sub

    <Fact>
    Public Sub FewFoodsYoungChildAndRecipeGiveTheirMessages()
        Dim foods As New List(Of String)
        For i = 1 To 9
            foods.Add("1,1,1,0," & i & ",100,'Food " & i & "'")
        Next
        Dim dir = Workspace(foods.ToArray())
        FindPerson()
        Ui.Click("mnuCrQuiz")
        Assert.Equal("You need at least 10 foods in the meal to make a quiz.", Ui.Said.Last())

        ' The food count is still nine, yet once FindPerson picks up agesex 2, the last message is
        ' the age one.
        Sql(dir, "update person set agesex=2 where diet=1")
        FindPerson()
        Ui.Click("mnuCrQuiz")
        Assert.Equal("You can only create a quiz based on DRVs for over 7-year-olds.", Ui.Said.Last())

        Ui.Click("mnuNewrcpfi", dir & "/r")
        Ui.Click("mnuNewrec")
        ' Finally leaves the recipe section even when the assertion fails.
        Try
            Ui.Click("mnuEasy")
            Assert.Equal("You can not do this while in recipe section.", Ui.Said.Last())
        Finally
            Ui.Click("mnuExrecip")
        End Try
        ' None of the three refused commands wrote a page into the workspace folder.
        Assert.Empty(IO.Directory.GetFiles(dir, "*.htm"))
    End Sub
End Class
