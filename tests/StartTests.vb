' Issue 5 and 2: the program starts through its own Main to the welcome page.
Public Class StartTests
    Public Sub New()
        Ui.Start()
    End Sub

    <Fact>
    Public Sub StartsToWelcomePageWithMenusAndNutrients()
        Assert.True(Ui.Run(Function() F.Visible AndAlso F.Menu.MenuItems.Count = 10))
        Assert.Contains("Welcome to Windiets", Ui.Text("W2"))
        Assert.Equal("En", Ui.Run(Function() CStr(F.ComboBox2.Items(0))))
    End Sub
End Class
