Option Compare Text
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The face the report marks, from tot and drv: 0 (none) when energy is below 100 - sens % of
    ''' its DRV. Otherwise 1, plus 2 when saturates and plus 2 when sugars (NMES), as shares of
    ''' energy, pass their targets by more than satsens or nmessens quarters, plus 1 when fibre
    ''' (NSP) falls short of its DRV by more than fibsens quarters; 6 is the saddest face. A nutrient
    ''' with no DRV for the group counts as within its target.
    ''' </summary>
    Private Function calcface() As Integer
        Dim face As Integer = 1
        Dim en As Single
        If drv(1) = 0 Then Return 0
        en = tot(1) / drv(1)
        If en * 100 < 100 - sens Then Return 0
        If drv(3) > 0 AndAlso tot(3) / drv(3) / en > 1 + satsens / 4 Then face += 2
        If drv(4) > 0 AndAlso tot(4) / drv(4) / en > 1 + nmessens / 4 Then face += 2
        If drv(5) > 0 AndAlso tot(5) / drv(5) < 1 - fibsens / 4 Then face += 1
        Return face
    End Function

    Private Sub mnumealtab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnumealtab.Click
        dotable(0)
    End Sub

    Private Sub mnudaytab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnudaytab.Click
        dotable(1)
    End Sub

    ''' <summary>
    ''' The foods of the current meal (typfun 0; the recipe's when diet = -1) or day (typfun 1), one
    ''' row each with its weight and the nutrients of the set-up tables, and their total, one table
    ''' of seven nutrients after another.
    ''' </summary>
    Private Sub dotable(ByVal typfun As Integer)
        Dim names As New List(Of String), vals As New List(Of Single())
        Dim sum(63), v() As Single
        Dim i, k, t As Integer
        Dim title As String
        Try
            rs2.MoveFirst()
            Do While Not rs2.EOF
                If rs2.Fields("diet").Value = diet And rs2.Fields("day").Value = day And (typfun = 1 Or rs2.Fields("meal").Value = meal) Then
                    ' v(0) is the weight, v(k) the amount of the k-th nutrient of the tables.
                    ReDim v(numtab * 7)
                    v(0) = rs2.Fields("amt").Value
                    For k = 1 To numtab * 7
                        v(k) = nutan(rs2.Fields("anum").Value, nun(k)).nutr * v(0) / 100
                    Next
                    For k = 0 To numtab * 7
                        sum(k) += v(k)
                    Next
                    names.Add(rs2.Fields("fname").Value)
                    vals.Add(v)
                End If
                rs2.MoveNext()
            Loop
        Catch
        End Try
        If names.Count = 0 Then
            MsgBox("There are no foods.")
            Exit Sub
        End If
        If diet = -1 Then
            title = "Recipe: " & recipename
        ElseIf typfun = 1 Then
            title = "Day " & day
        ElseIf custom Then
            title = "Day " & day & " - Meal " & meal
        Else
            title = "Day " & day & " - " & nmeal(meal)
        End If
        an = "<TABLE CELLSPACING=0 WIDTH=100% STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk'><TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD COLSPAN=9><U>" & title & "</U></TD></TR>"
        For t = 1 To numtab
            an &= "<TR ALIGN=CENTER STYLE='background-color:GreenYellow'><TD ALIGN=LEFT>Food</TD><TD>g</TD>"
            For k = (t - 1) * 7 + 1 To t * 7
                an &= "<TD>" & nn(nun(k)) & " " & uni(nun(k)) & "</TD>"
            Next
            an &= "</TR>"
            For i = 0 To names.Count
                ' The last row is the total.
                If i < names.Count Then
                    v = vals(i)
                    an &= "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & names(i) & "</TD>"
                Else
                    v = sum
                    an &= "<TR ALIGN=CENTER STYLE='font-weight:bold'><TD ALIGN=LEFT>Total</TD>"
                End If
                an &= "<TD>" & v(0) & "</TD>"
                For k = (t - 1) * 7 + 1 To t * 7
                    an &= "<TD>" & Math.Round(v(k), dec(nun(k))) & "</TD>"
                Next
                an &= "</TR>"
            Next
        Next
        an &= "</TABLE>"
        dowhat = "analysis"
        WebBrowser2.Navigate(GetPath() & "\blank.htm")
    End Sub

    Private Sub mnuDaydrv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDaydrv.Click
        dodrv(1)
    End Sub

    Private Sub mnuWeekdrv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWeekdrv.Click
        dodrv(2)
    End Sub

    ''' <summary>
    ''' The nutrients of the set-up tables for the current day (typfun 1), or averaged over the days
    ''' that have foods (typfun 2), against drv() of the person's group, as the Per RDA screens do
    ''' against an RDA: only nutrients with a DRV get a row, and %DRV is truncated.
    ''' </summary>
    Private Sub dodrv(ByVal typfun As Integer)
        Dim days(7) As Integer
        Dim k, nd, x As Integer
        Dim amt As Single
        For k = 1 To 63
            tot(k) = 0
        Next
        Try
            rs2.MoveFirst()
            Do While Not rs2.EOF
                If rs2.Fields("diet").Value = diet And (typfun = 2 Or rs2.Fields("day").Value = day) Then
                    For k = 1 To 63
                        tot(k) += nutan(rs2.Fields("anum").Value, k).nutr * rs2.Fields("amt").Value / 100
                    Next
                    days(rs2.Fields("day").Value) += 1
                End If
                rs2.MoveNext()
            Loop
        Catch
        End Try
        For k = 1 To 7
            If days(k) > 0 Then nd += 1
        Next
        If nd = 0 Then
            MsgBox("There are no foods.")
            Exit Sub
        End If
        an = "<TABLE ALIGN=left width=50% CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk'><TR STYLE='background-color:GreenYellow;font-size:16'><td align=center colspan=5><b>"
        If typfun = 1 Then an &= "Analysis of day " & day Else an &= "Analysis of " & nd & " days"
        an &= "</b></td></tr><TR STYLE='background-color:GreenYellow'><TD>Nutrient</td><td>Unit</td><td>Amt</td><td>DRV</td><td>%DRV</TD></TR>"
        For k = 1 To numtab * 7
            x = nun(k)
            If x <= 21 AndAlso drv(x) > 0 Then
                amt = Math.Round(tot(x) / nd, dec(x))
                an &= "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(x) & "</td><td>" & uni(x) & "</td><td>" & amt & "</td><td>" & drv(x) & "</td><td>" & Int(amt * 100 / drv(x)) & "</TD></TR>"
            End If
        Next
        an &= "</TABLE>"
        dowhat = "analysis"
        WebBrowser2.Navigate(GetPath() & "\blank.htm")
    End Sub
End Class
