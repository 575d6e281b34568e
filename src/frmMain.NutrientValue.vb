Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
    Private Function nutan(ByVal anum As Integer, ByVal b As Integer) As nuttype
        nutan.nutr = 0
        nutan.warn = "N"
        If anum > 0 Then
            ' Each food has 63 records, so anum 2 and b 5 gives record 68.
            d = (anum - 1) * 63 + b
            FileGet(1, nutan, d)
        Else
            ' Doubling quotes keeps the nutrient name a valid SQL literal.
            cmd3.CommandText = "select * from nut where code=" & rs2.Fields("code").Value & " and nn='" & Replace(nn(b), "'", "''") & "'"
            Try
                ' Errors from closing an unopened rs3 are ignored.
                rs3.Close()
            Catch
            End Try
            rs3 = cmd3.Execute()
            Try
                ' When no row matches, reading fields throws and zero with "N" are returned.
                nutan.nutr = rs3.Fields("nutr").Value
                nutan.warn = rs3.Fields("warn").Value
            Catch
                nutan.nutr = 0
                nutan.warn = "N"
            End Try
        End If
    End Function
End Class
