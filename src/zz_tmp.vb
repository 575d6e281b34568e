Partial Friend Class frmMain
    Private Function calcface() As Integer
        Return 0
    End Function
End Class
