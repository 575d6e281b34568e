Option Compare Text
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
    Private Sub mnuNutabb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuNutabb.Click
        ' Maps display position 1 to 42 to a field number; index 0 is unused, and nutorder needs
        ' at least 42 rows.
        Dim i(42) As Integer 'order of nutrients by field nums
        cmd.CommandText = "Select * from nutorder"
        rs.Close()
        rs = cmd.Execute
        For a = 1 To 42
            i(a) = rs.Fields("field1").Value
            rs.MoveNext()
        Next
        cmd.CommandText = "Select * from notes"
        rs.Close()
        rs = cmd.Execute
        Dim abb() As String
        ReDim abb(46)
        ' Notes are read by field number, so notes needs at least 46 rows and every value in i
        ' must lie between 1 and 46.
        For a = 1 To 46
            abb(a) = rs.Fields("Field1").Value
            rs.MoveNext()
        Next
        an = "<TABLE ALIGN=CENTER WIDTH=65% CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;'>"
        an = an & "<tr ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:18'><td colspan=2><b>For more information about the nutrients, click the 'More' button and use the 'Confirm' button to return to this page.</B></td></tr>"
        For c = 1 To 6
            ' Six groups of seven cover positions 1 to 42; for c = 2, B runs from 8 to 14.
            For B = 1 + (c - 1) * 7 To c * 7
                ' nn must already hold a name for each field number used here.
                an = an & "<TR><TD WIDTH=15%>" & nn(i(B)) & "</TD><TD>" & abb(i(B)) & " <IMAGE SRC='more.gif' onclick='chn(" & i(B) & ")'></TD></TR>"
            Next B
        Next c
        an = an & "</TABLE>"
        'Show Daily warnings from Warns table
        cmd.CommandText = "Select * from warns"
        rs.Close()
        rs = cmd.Execute
        an = an & "<BR><TABLE ALIGN=CENTER WIDTH=65% CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;'>"
        Do While Not rs.EOF
            an = an & "<TR><TD WIDTH=15%>" & rs.Fields("let").Value & "</TD><TD>" & rs.Fields("warn").Value & "</TD></TR>"
            rs.MoveNext()
        Loop
        an = an & "</TABLE><span id='chg' style='visibility:hidden'></span>"
        partword = ""
        dowhat = "abbs"
		WebBrowser1.Navigate(VB6.GetPath & "\blank.htm")
    End Sub
End Class
