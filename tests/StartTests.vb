' The program starts through its own Main to the welcome page; language menus; Exit.
Public Class StartTests
    ''' <summary>
    ''' Ui.Start returns at once when the form already runs, so every test shares one form and
    ''' whatever state earlier tests left on it.
    ''' </summary>
    Public Sub New()
        Ui.Start()
    End Sub

    <Fact>
    Public Sub StartsToWelcomePageWithMenusAndNutrients()
        Assert.True(Ui.Run(Function() F.Visible AndAlso F.Menu.MenuItems.Count = 10))
        Assert.Contains("Welcome to Windiets", Ui.StartPage)
        Assert.Equal("En", Ui.Run(Function() CStr(F.ComboBox2.Items(0))))
        Assert.False(Ui.Run(Function() F.mnuChpass.Enabled))
    End Sub

    <Fact>
    Public Sub LanguageMenuChangesUsFoodNames()
        ' The Settings menu opens with a workspace.
        Ui.Click("mnuNewwsp", Ui.TempDir() & "/w")
        ' The language is chosen first, then the US food list is loaded again so that WebBrowser2
        ' shows its names in that language.
        Ui.Click("fr")
        Ui.Click("us1")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Beurre salé"))
        Ui.Click("en")
        Ui.Click("us1")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Butter, salted"))
    End Sub

    <Fact>
    Public Sub ExitClosesAndSavesTheSettings()
        Dim file As String = Ui.TempDir() & "/exit.wd8"
        Ui.Click("mnuNewwsp", file)
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "list")
        Dim closing As Integer = 0
        ' Counts each close and cancels it, so that Exit does not end the shared form the later
        ' tests still use.
        Dim keep As FormClosingEventHandler = Sub(s, e)
                                                  closing += 1
                                                  e.Cancel = True
                                              End Sub
        Ui.Run(Sub()
                   F.mnuOrder.Checked = True
                   AddHandler F.FormClosing, keep
               End Sub)
        Ui.Click("mnuExit")
        Ui.Run(Sub() RemoveHandler F.FormClosing, keep)
        Assert.Equal(1, closing)
        Dim cn As New ADODB.Connection
        cn.Open("Data Source=" & file)
        ' Exit wrote the checked order menu into the workspace's settings table before its close
        ' was cancelled.
        Assert.True(cn.Execute("select * from settings").Fields("order").Value)
        cn.Close()
    End Sub
End Class
