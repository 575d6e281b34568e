' Issue 9: the activity diary, its custom-workspace bars, activity files and the analysis.
Public Class ActivityTests
    Public Sub New()
        Ui.Start()
    End Sub

    ' Runs SQL on a workspace file through its own connection; a select gives its first value.
    Private Shared Function Sql(ByVal ws As String, ByVal text As String) As Object
        Dim c As New ADODB.Connection
        c.Open("Data Source=" & ws & ".wd8")
        Try
            Dim rs = c.Execute(text)
            If text.StartsWith("select") Then Return rs.Fields(0).Value
            Return Nothing
        Finally
            c.Close()
        End Try
    End Function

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
        Assert.Equal(288L, CLng(Sql(ws, "select count(*) from acts where diet=1 and day=1")))
        Assert.Equal(96L * 8 + 192, CLng(Sql(ws, "select sum(level) from acts where diet=1 and day=1")))
        Assert.Equal(8L, CLng(Sql(ws, "select level from acts where mins=192")))
        Show("mnuAct", "Activity Diary Day 1")
        Assert.Equal("1", Ui.Run(Function() CStr(Ui.Page("W2").getElementsByTagName("SPAN")(191).innerHTML)))
        Assert.Equal("8", Ui.Run(Function() CStr(Ui.Page("W2").getElementsByTagName("SPAN")(192).innerHTML)))
    End Sub
End Class
