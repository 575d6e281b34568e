' Research databases, SQL queries and food frequency questionnaires.
Public Class ResearchTests
    Public Sub New()
        Ui.Start()
    End Sub

    ' Reads rows of a database file afresh: each row's fields joined by "|", rows by ";".
    Private Shared Function Rows(ByVal file As String, ByVal sql As String) As String
        Dim cn As New ADODB.Connection, rs As ADODB.Recordset, s As String = ""
        cn.Open("Data Source=" & file)
        rs = cn.Execute(sql)
        Do While Not rs.EOF
            For i = 0 To rs.Fields.Count - 1
                s &= If(i > 0, "|", "") & CStr(rs.Fields(i).Value)
            Next
            s &= ";"
            rs.MoveNext()
        Loop
        cn.Close()
        Return s
    End Function

    ' A workspace where person 1 ate 50 g wholemeal bread and 200 g milk on day 1 and person 2
    ' 100 g bread on day 1 and 100 g milk on day 2 (rows put in the file, then Add person, which
    ' reopens the worksheet), made into a database with the extra nutrient Lact.
    Private Shared Function MakeDb() As String
        Dim dir As String = Ui.TempDir()
        Ui.Click("mnuNewwsp", dir & "/w")
        Dim cn As New ADODB.Connection
        cn.Open("Data Source=" & dir & "/w.wd8")
        cn.Execute("insert into eaten (diet, day, meal, code, anum, amt, fname) values (1,1,1,11101,1,50,'Bread'), (1,1,3,12101,3,200,'Milk'), (2,1,1,11101,1,100,'Bread'), (2,2,1,12101,3,100,'Milk')")
        cn.Close()
        Ui.Click("mnuAddpers")
        Ui.Click("mnuCreate")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Create Database"))
        Ui.Run(Sub() Ui.Page("W2").getElementById("foodch").options(1).selected = True)
        Ui.Click("Button2", dir & "/db")
        Ui.WaitFor(Function() Ui.Text("W1").Contains("Day 1"))
        Return dir & "/db.mdb"
    End Function

    <Fact>
    Public Sub CreateDatabaseHoldsTheWorkspaceFoods()
        Dim db As String = MakeDb()
        Assert.Equal("0|Bread|11101|0|4|922|0;1|Milk|12101|0|15|195|4.7;", Rows(db, "select numb, food, code, q, groups, En, Lact from foods order by numb"))
        Assert.Equal("1|1|1|0|50;1|1|3|1|200;2|1|1|0|100;2|2|1|1|100;", Rows(db, "select diets, days, meals, numb, weight from diets order by diets, days"))
        Assert.Equal("1|Person 1;2|New person;", Rows(db, "select diets, name from person"))
        Assert.Equal("100|;", Rows(db, "select count(*), max(quest) from quests where calc=0"))
    End Sub

    ' The texts of a page's table cells, joined by "|".
    Private Shared Function Cells(ByVal which As String) As String
        Return Ui.Run(Function()
                          Dim td As Object = Ui.Page(which).getElementsByTagName("td"), s As New List(Of String)
                          For i = 0 To td.length - 1
                              s.Add(td(i).innerText.Trim())
                          Next
                          Return String.Join("|", s)
                      End Function)
    End Function

    ' Typing SQL the way sql(i) copies an example into the box.
    Private Shared Sub TypeSql(ByVal sql As String)
        Ui.Run(Sub() Ui.Page("W1").getElementById("sql").value = sql)
    End Sub

    <Fact>
    Public Sub OpenDatabaseAndRunTypedSql()
        Dim db As String = MakeDb()
        Ui.Click("mnuOpendb", db)
        Ui.Click("mnuSQL")
        Ui.WaitFor(Function() Ui.Text("W1").Contains("Structured Query"))
        TypeSql("select diets, sum(weight*En/100) as kJ from diets, foods where diets.numb=foods.numb group by diets")
        Ui.Click("Button2")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("kJ"))
        Assert.Equal("diets|kJ|1|851|2|1117", Cells("W2"))
        Ui.Click("Button2")
        Assert.True(Ui.Run(Function() F.WebBrowser1.Visible And CStr(Ui.Field("dowhat")) = "sql"))
    End Sub

    <Fact>
    Public Sub SaveAndOpenSqlFile()
        Dim dir As String = Ui.TempDir()
        Ui.Click("mnuSQL")
        Ui.WaitFor(Function() Ui.Text("W1").Contains("Structured Query"))
        TypeSql("select food from foods")
        Ui.Click("mnuSavesql", dir & "/q")
        Assert.Equal("select food from foods", IO.File.ReadAllText(dir & "/q.sql").Trim())
        TypeSql("")
        Ui.Click("mnuOpensql", dir & "/q.sql")
        Assert.Equal("select food from foods" & vbCrLf, Ui.Run(Function() CStr(Ui.Page("W1").getElementById("sql").value)))
    End Sub

    ' With no database open, or with SQL that is wrong, Confirm says so and stays on the page.
    <Fact>
    Public Sub SqlWithNoDatabaseOrWrongSqlGivesItsMessage()
        Dim db As String = MakeDb()
        Ui.Said.Clear()
        Ui.Click("mnuSQL")
        Ui.WaitFor(Function() Ui.Text("W1").Contains("Structured Query"))
        TypeSql("select * from foods")
        Ui.Click("Button2")
        Ui.Click("mnuOpendb", db)
        TypeSql("select * form foods")
        Ui.Click("Button2")
        Assert.Equal({"A database needs to be opened.", "There is something wrong with the syntax of the SQL."}, Ui.Said.Where(Function(m) Not m.Contains("File name:")))
        Assert.Equal("sql", Ui.Run(Function() CStr(Ui.Field("dowhat"))))
    End Sub

    ' Design questions: what qforward, qnext and qforward do (bread into question 1, milk into
    ' question 2), the texts typed; Question type: per day for question 2; then Portions.
    Private Shared Sub Design(ByVal db As String)
        Ui.Click("mnuOpendb", db)
        Ui.Click("mnuQopen")
        Ui.WaitFor(Function() Ui.Page("W2").getElementsByTagName("select").length = 101)
        Ui.Run(Sub()
                   Dim sel As Object = Ui.Page("W2").getElementsByTagName("select"), inp As Object = Ui.Page("W2").getElementsByTagName("input")
                   sel(0).innerHTML = ""
                   sel(1).innerHTML = "<option>Bread</option>"
                   sel(2).innerHTML = "<option>Milk</option>"
                   Ui.Page("W2").getElementById("now").innerHTML = "2"
                   inp(4).value = "Bread"
                   inp(5).value = "Milk"
               End Sub)
        Ui.Click("Button2")
        Ui.Click("mnuQtype")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Type of Question"))
        Ui.Run(Sub()
                   Ui.Page("W2").getElementsByTagName("input")(3).checked = False
                   Ui.Page("W2").getElementsByTagName("input")(4).checked = True
               End Sub)
        Ui.Click("Button2")
        Ui.Click("mnuPortions")
    End Sub

    <Fact>
    Public Sub DesignQuestionsTypesAndPortions()
        Dim db As String = MakeDb()
        ' Only the research database open: Confirm shows no worksheet.
        Ui.CloseWorkspace()
        Ui.Said.Clear()
        Design(db)
        Assert.Equal({"You can now enter data from questionnaires."}, Ui.Said.Where(Function(m) Not m.Contains("File name:")))
        Assert.Equal("Bread|1;Milk|2;", Rows(db, "select food, q from foods order by numb"))
        Assert.Equal("1|Bread|0|150|75|1|922|0;2|Milk|1|300|150|1|195|4.7;3||0|0|0|1|0|0;", Rows(db, "select numbq, quest, calc, totwt, porwt, fact, En, Lact from quests where numbq<4"))
        ' A question's text with an apostrophe, as a database made elsewhere may hold (the
        ' program's own entry turns it into `), comes back whole.
        Ui.Db(db, "update quests set quest='Nan''s bread' where numbq=1")
        Ui.Show("mnuQopen")
        Assert.Equal("Nan's bread", Ui.Run(Function() CStr(Ui.Page("W2").getElementsByTagName("input")(4).value)))
    End Sub

    ' Checks radio i of the group named name on the questionnaire page, as a click does.
    Private Shared Sub Tick(ByVal name As String, ByVal i As Integer)
        Ui.Run(Sub()
                   Dim group As Object = Ui.Page("W2").getElementsByName(name)
                   For k = 0 To group.length - 1
                       group(k).checked = (k = i)
                   Next
               End Sub)
    End Sub

    Private Shared Sub WaitForQuestionnaire(ByVal number As String)
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Enter Questionnaire Data") AndAlso CStr(Ui.Page("W2").getElementById("person").value) = number)
    End Sub

    ' Person 1: bread 3 times a week, large; milk 2 a day, small. Person 2: bread monthly (M),
    ' medium; milk never.
    Private Shared Sub EnterTwo()
        Ui.Click("mnuEntquest")
        WaitForQuestionnaire("1")
        Tick("1", 5)
        Tick("S1", 2)
        Tick("2", 2)
        Tick("S2", 0)
        Ui.Click("Button2", "Yes")
        WaitForQuestionnaire("2")
        Tick("1", 1)
        Ui.Click("Button2", "No")
    End Sub

    <Fact>
    Public Sub EnterAndEditQuestionnaires()
        Dim db As String = MakeDb()
        Ui.CloseWorkspace()
        Design(db)
        Ui.Said.Clear()
        EnterTwo()
        Assert.Equal({"Do you want to enter another questionnaire?", "Do you want to enter another questionnaire?"}, Ui.Said)
        Assert.Equal("1|1|3|2;1|2|2|0;1|3|N|1;2|1|M|1;2|2|N|1;2|3|N|1;", Rows(db, "select person, qn, freq, bors from people where qn<4 and person<3 order by person, qn"))
        ' Edit: a number never entered is refused; typing number 1 brings back its answers.
        Ui.Click("mnuEntquest")
        WaitForQuestionnaire("3")
        Ui.Run(Sub() Ui.Page("W2").getElementById("person").value = "9")
        Ui.Said.Clear()
        Ui.Click("Button2")
        Assert.Equal({"There is no such questionnaire."}, Ui.Said)
        Ui.Run(Sub() Ui.Page("W2").getElementById("person").value = "1")
        Ui.Click("Button2")
        WaitForQuestionnaire("1")
        Assert.True(Ui.Run(Function() Ui.Page("W2").getElementsByName("1")(5).checked And Ui.Page("W2").getElementsByName("S1")(2).checked And Ui.Page("W2").getElementsByName("2")(2).checked))
        Ui.Click("Button2", "No")
        Assert.Equal("1|1|3|2;1|2|2|0;1|3|N|1;", Rows(db, "select person, qn, freq, bors from people where qn<4 and person=1"))
        ' A database with 50 questions and 40 answers of person 1 is reviewed and saved.
        Ui.Db(db, "delete from quests where numbq>50")
        Ui.Db(db, "delete from people where person=1 and qn>40")
        Ui.Click("mnuEntquest")
        WaitForQuestionnaire("3")
        Ui.Run(Sub() Ui.Page("W2").getElementById("person").value = "1")
        Ui.Click("Button2")
        WaitForQuestionnaire("1")
        Assert.True(Ui.Run(Function() Ui.Page("W2").getElementsByName("1")(5).checked And Ui.Page("W2").getElementsByName("2")(2).checked))
        Ui.Click("Button2", "No")
        Assert.Equal("1|1|3|2;1|2|2|0;", Rows(db, "select person, qn, freq, bors from people where qn<3 and person=1"))
    End Sub

    <Fact>
    Public Sub CalibrateQuestionnaires()
        Dim db As String = MakeDb()
        Design(db)
        EnterTwo()
        ' Calibrate: factor = weighed total x 2 people x 7 / (weekly uses x 3 diet-days x portion):
        ' bread 150*2*7 / ((3*1.3 + 0.25*1) * 3 * 75) = 2.249; milk 300*2*7 / (2*7*0.7 * 3 * 150) = 0.952.
        Ui.Said.Clear()
        Ui.Click("mnuCalib")
        Assert.Equal({"Calibration complete."}, Ui.Said)
        Assert.Equal("2.249;0.952;1;", Rows(db, "select round(fact, 3) from quests where numbq<4"))
    End Sub

    ' Analyse: per person and nutrient, the sum over questions of uses a week x size x portion
    ' x value per 100 g / 700. Person 1 energy: 3*1.3*75*922/700 + 2*7*0.7*150*195/700 = 794.76,
    ' lactose 2*7*0.7*150*4.7/700 = 9.87; person 2 energy 0.25*75*922/700 = 24.7.
    <Fact>
    Public Sub AnalyseQuestionnaires()
        Dim db As String = MakeDb()
        Design(db)
        EnterTwo()
        Ui.Click("mnuAnalquest")
        Ui.WaitFor(Function() Cells("W2").StartsWith("En|"))
        Dim c() As String = Cells("W2").Split("|"c)
        Assert.Equal(3 * 43, c.Length)
        Assert.Equal({"Lact", "794.76", "9.87", "24.7"}, {c(42), c(43), c(85), c(86)})
    End Sub

    ' The web questionnaire: a page whose script holds each question's name, type, portion
    ' (porwt x fact) and values per 100 g, shown in WebBrowser2.
    <Fact>
    Public Sub WebQuestionnaire()
        Dim db As String = MakeDb()
        Design(db)
        ' Save SQL file with no query page on screen says so, and leaves no file open.
        Ui.Said.Clear()
        Ui.Click("mnuSavesql", db & ".sql")
        Assert.Contains("You must open a database first.", Ui.Said)
        ' A 101st question whose nutrients are missing (Null).
        Ui.Db(db, "insert into quests (numbq, quest, totwt, porwt, fact, calc) values (101, 'Extra', 0, 0, 1, 0)")
        Ui.Click("mnuWebquest", IO.Path.GetDirectoryName(db) & "/web")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("FOOD FREQUENCY QUESTIONNAIRE"))
        Dim page As String = IO.File.ReadAllText(IO.Path.GetDirectoryName(db) & "/web.htm")
        For Each s In {"q[0]='Bread'", "typ[0]='0'", "por[0]='75'", "nut[1][0]=922", "q[1]='Milk'", "typ[1]='1'", "por[1]='150'", "nut[1][1]=195", "nn[1]='En';", "uni[1]='kJ';", "n=101",
                       "for(a=0;a<101;a++){siz[a]=1;fr[a]=0;wt[a]=0}", "nut[1][100]=0" & vbCrLf}
            Assert.Contains(s, page)
        Next
    End Sub

    ' With energy as nutrient 1 of Advanced find: bread 150 g x 922 / 100 = 1383 kJ, milk
    ' 300 g x 195 / 100 = 585 kJ; by group (15 milk, 4 bread) and person: 390, 461 and 195, 922.
    <Fact>
    Public Sub FoodsInOrderAndFoodGroupAnalysis()
        Dim db As String = MakeDb()
        Ui.Click("mnuOpendb", db)
        Ui.Click("mnuAdfind")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Advanced find"))
        Ui.Run(Sub() Ui.Page("W2").getElementById("n1").selectedIndex = 1)
        Ui.Click("Button2")
        Ui.Click("mnuFinord")
        Ui.WaitFor(Function() Cells("W2").StartsWith("Food|"))
        Assert.Equal("Food|En (kJ)|Bread|1383|Milk|585", Cells("W2"))
        Ui.Click("mnuFGA")
        Ui.WaitFor(Function() Cells("W2").StartsWith("15|"))
        Assert.Equal("15|4|390|461|195|922", Cells("W2"))
    End Sub

    ' Create database from a workspace without foods or under the workspace's name, and the
    ' research menus with no database open (Create database closes it), say what is missing.
    <Fact>
    Public Sub ResearchMenusSayWhatIsMissing()
        Dim dir As String = IO.Path.GetDirectoryName(MakeDb())
        Ui.Said.Clear()
        For Each menu In {"mnuQopen", "mnuQtype", "mnuPortions", "mnuEntquest", "mnuCalib", "mnuAnalquest", "mnuFinord", "mnuFGA"}
            Ui.Click(menu)
        Next
        Ui.Click("mnuWebquest", dir & "/web")
        Ui.Click("mnuCreate")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Create Database"))
        Ui.Click("Button2", dir & "/w")
        Ui.Click("mnuNewwsp", dir & "/empty")
        Ui.Click("mnuCreate")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Create Database"))
        Ui.Click("Button2")
        Dim opened As String = "A database needs to be opened", designed As String = opened & " and a questionnaire designed first.", entered As String = opened & ", a questionnaire designed and data entered first."
        Assert.Equal({opened & ".", opened & ".", designed, designed, entered, entered,
                      opened & ", a nutrient set in Advanced Find and the nutrient needs to be present in the database.",
                      "You must set nutrient 1 from Advanced find first.", entered.TrimEnd("."c) & " or there is a file problem.",
                      "You can not use the same name as the workspace.", "You must have a worksheet open."}, Ui.Said.Where(Function(m) Not m.Contains("File name:")))
    End Sub
End Class
