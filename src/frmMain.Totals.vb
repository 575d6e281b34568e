Option Compare Text
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    Private Sub dototals(ByVal typfun As Integer)
        ' Counts the matched records for each day value, so a record's day must lie between 0 and
        ' 7.
        Dim dayt(7) As Integer
        Dim d As Single
        For a = 1 To 63
            tot(a) = 0
        Next
        an = "<TABLE WIDTH=50% CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk'>" & _
            "<TR ALIGN=CENTER STYLE='background-color:GreenYellow'><TD ALIGN=LEFT>NUTRIENT</TD><TD></TD><TD>AMT</TD>"
        an &= "</TD><TD></TD>"
        an &= "</TR>"
        'typfun
        'meal   0 total for a meal of a day
        'day    1 total for a day
        'week   2 average for days of week
        Try
            ' On an empty recordset, ADO raises an error here, and the Catch shows "There are no foods."
            rs2.MoveFirst()

            Select Case typfun
                Case 0
                    Do While Not rs2.EOF
                        If rs2.Fields("diet").Value = diet And rs2.Fields("day").Value = day And rs2.Fields("meal").Value = meal Then
                            For b = 1 To 63
                                ' Nutrients are stored per 100 of amount, so a food with 12 of a
                                ' nutrient and an amount of 150 adds 12 * 150 / 100 = 18.
                                tot(b) += nutan(rs2.Fields("anum").Value, b).nutr * rs2.Fields("amt").Value / 100

                            Next
                            dayt(rs2.Fields("day").Value) += 1
                        End If
                        rs2.MoveNext()
                    Loop
                Case 1
                    Do While Not rs2.EOF
                        If rs2.Fields("diet").Value = diet And rs2.Fields("day").Value = day Then
                            For b = 1 To 63
                                tot(b) += nutan(rs2.Fields("anum").Value, b).nutr * rs2.Fields("amt").Value / 100

                            Next
                            dayt(rs2.Fields("day").Value) += 1
                        End If
                        rs2.MoveNext()
                    Loop
                Case 2
                    Do While Not rs2.EOF
                        If rs2.Fields("diet").Value = diet Then
                            For b = 1 To 63
                                tot(b) += nutan(rs2.Fields("anum").Value, b).nutr * rs2.Fields("amt").Value / 100

                            Next
                            dayt(rs2.Fields("day").Value) += 1
                        End If
                        rs2.MoveNext()
                    Loop
            End Select
            ' n counts only the distinct days 1 to 7 that have records, so a day value of 0 never
            ' counts toward n.
            n = 0
            For a = 1 To 7
                If dayt(a) > 0 Then
                    n += 1
                End If
            Next
            If n = 0 Then
                an &= "<TD ALIGN=CENTER>There are no foods in this selection to analyse.</TD></TR></TABLE>"
            Else
                If typfun = 2 Then
                    For a = 1 To 63
                        ' In week mode this divides by the number of days that have entries, not
                        ' by seven: 9000 over 3 recorded days gives 3000.
                        tot(a) = tot(a) / n
                    Next
                End If
                For c = 1 To numtab
                    For b = 1 + (c - 1) * 7 To c * 7
                        an &= "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(nun(b)) & _
                        "</TD><TD ALIGN=CENTER>" & uni(nun(b)) & "</TD><TD>" & Math.Round(tot(nun(b)), dec(nun(b))) & "</TD>"
                        an &= "<TD ALIGN=LEFT>"
                        ' Every conversion below uses the unrounded total.
                        d = tot(nun(b))
                        Select Case nn(nun(b))
                            Case "Fat", "SFA", "PUFA", "Monos"
                                ' Shares of energy are measured against tot(1), to one decimal
                                ' place: d = 10 with tot(1) = 2000 gives Int(370000.5 / 2000) / 10
                                ' = 18.5 %. If tot(1) is zero, this line divides by zero.
                                an &= (Int((d * 37000 + 0.5) / tot(1)) / 10) & " % energy"
                            Case "NMES", "Sugrs", "Strch", "CHO"
                                an &= (Int((d * 16000 + 0.5) / tot(1)) / 10) & " % energy"
                            Case "Prot"
                                an &= (Int((d * 17000 + 0.5) / tot(1)) / 10) & " % energy"
                            Case "Alcoh"
                                an &= (Int((d * 29000 + 0.5) / tot(1)) / 10) & " % energy"
                            Case "Ca"
                                ' Molar values are rounded to two decimals: d = 400 gives Int(1000
                                ' + 0.5) / 100 = 10 mmol.
                                an &= (Int((d * 100) / 40 + 0.5) / 100) & " mmol"
                            Case "Fe"
                                an &= (Int((d * 100000.0 / 55.8) + 0.5) / 100) & " umol"
                            Case "P"
                                an &= (Int((d * 100) / 31 + 0.5) / 100) & " mmol"
                            Case "Mg"
                                an &= (Int((d * 100) / 24.3 + 0.5) / 100) & " mmol"
                            Case "Na"
                                an &= (Int((d * 100) / 23 + 0.5) / 100) & " mmol" _
                                     & vbTab & (Int(d * 0.254 + 0.5) / 100) & " g as salt"
                            Case "K"
                                an &= (Int((d * 100) / 39.1 + 0.5) / 100) & " mmol"
                            Case "Zn"
                                an &= (Int((d * 100000.0 / 65.4) + 0.5) / 100) & " umol"
                            Case "Cl"
                                an &= (Int((d * 100) / 35.5 + 0.5) / 100) & " mmol"
                            Case "Cu"
                                an &= (Int((d * 100000.0 / 63.5) + 0.5) / 100) & " umol"
                            Case "Mn"
                                an &= (Int((d * 100000.0 / 54.9) + 0.5) / 100) & " umol"
                            Case "Se"
                                an &= (Int((d * 100) / 79 + 0.5) / 100) & " umol"
                            Case "I"
                                an &= (Int((d * 100) / 126.9 + 0.5) / 100) & " umol"

                        End Select
                        an &= "</TD></TR>"
                    Next
                Next
            End If
            an &= "</TABLE>"
            dowhat = "analysis"
            ' Loads blank.htm from the application folder, with dowhat set to "analysis" before
            ' the load starts.
            WebBrowser2.Navigate(Microsoft.VisualBasic.Compatibility.VB6.Support.GetPath & "\blank.htm")
        Catch
            ' Any error in the block ends up here, including a day value outside the dayt range.
            MsgBox("There are no foods.")
        End Try

    End Sub
    ''' <summary>
    ''' Mode 0 counts only the records that match diet, day and meal together.
    ''' </summary>
    Private Sub mnuTotmeal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTotmeal.Click

        dototals(0)
    End Sub
    Private Sub mnuTotday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTotday.Click

        dototals(1)
    End Sub
    Private Sub mnuTotweek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTotweek.Click

        dototals(2)
    End Sub
End Class
