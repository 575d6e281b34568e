Option Compare Text
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the week report in an: foods and totals per day, average intake with %DRV,
    ''' per-meal averages, and per-food nutrients. It then sets dowhat and starts the browser
    ''' navigation.
    ''' </summary>
    Private Sub mnuWeekcomp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuWeekcomp.Click
        Dim dayc() As Integer
        Dim contrib, average, micro(), micrw(,) As Single
        Try
            ' MoveFirst raises an error on an empty recordset, and that error is what detects
            ' "no foods". It also rewinds a cursor left at EOF by an earlier scan.
            rs2.MoveFirst()
        Catch
            MsgBox("There are no foods.")
            Exit Sub
        End Try
        ' dayc counts foods per day 1 to 7, micro sums each nutrient over the week, and micrw
        ' sums it per meal 1 to 6.
        ReDim dayc(7)
        ReDim micro(63)
        ReDim micrw(6, 63)
        Cursor = Cursors.WaitCursor
        Try
            an = ""
            a = 1
            While a <= 7
                c = 1
                ' tot is cleared at the start of each day because it holds only that day's
                ' totals, while micro and micrw keep accumulating across the week.
                While c <= 63
                    tot(c) = 0
                    c = c + 1
                End While
                b = 1
                While b <= 6
                    an = an & "<TABLE STYLE='border:none;font-size:14;padding:2'><tr><td colspan=3>Day " & a & " - " & nmeal(b) & "</td></tr>"
                    ' Each of the 42 day/meal combinations rescans the whole recordset from
                    ' the start and keeps only rows matching the current diet, day and meal.
                    rs2.MoveFirst()
                    While rs2.EOF = False
                        If rs2.Fields("diet").Value = diet And rs2.Fields("day").Value = a And rs2.Fields("meal").Value = b Then
                            an = an & "<TR align=center><TD width=80>" & rs2.Fields("code").Value & "</td><td width=80>" & rs2.Fields("amt").Value & "</TD><TD align=left>" & rs2.Fields("fname").Value & "</TD></TR>"
                            c = 1
                            While c <= 63
                                ' nutr is taken per 100 of amt, so a food with nutr 20 eaten
                                ' at amt 150 adds 20 * 150 / 100 = 30.
                                contrib = (nutan(rs2.Fields("anum").Value, c).nutr * rs2.Fields("amt").Value) / 100
                                tot(c) = tot(c) + contrib
                                micro(c) = micro(c) + contrib
                                micrw(b, c) = micrw(b, c) + contrib
                                c = c + 1
                            End While
                            dayc(rs2.Fields("day").Value) += 1
                        End If
                        rs2.MoveNext()
                    End While
                    an = an & "</table>"
                    b += 1
                End While
                ' A day with no foods gets only its empty meal tables, with no totals table.
                If dayc(a) > 0 Then
                    an = an & "<H4>Totals for day " & a & "</H4><TABLE CELLSPACING=0 WIDTH=60% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>"
                    For c = 1 To numtab
                        an = an & "<TR ALIGN=CENTER STYLE='background-color:GreenYellow'>"
                        ' Column group c covers positions 1+(c-1)*7 to c*7. For example c = 2
                        ' gives positions 8 to 14, each mapped through nun to a nutrient.
                        For b = 1 + ((c - 1) * 7) To c * 7
                            an = an & "<TD>" & nn(nun(b)) & "</TD>"
                        Next
                        an = an & "</TR><TR ALIGN=CENTER>"
                        For b = 1 + ((c - 1) * 7) To c * 7
                            an = an & "<TD>" & uni(nun(b)) & "</TD>"
                        Next
                        an = an & "</TR><TR ALIGN=CENTER>"
                        For b = 1 + ((c - 1) * 7) To c * 7
                            an = an & "<TD>" & Math.Round(tot(nun(b)), dec(nun(b))) & "</TD>"
                        Next
                        an = an & "</TR>"
                    Next
                    an = an & "</TABLE>"
                End If
                a = a + 1
            End While
            ' n counts only days with at least one food, so the averages are per recorded day.
            ' Foods on days 1, 2 and 5 give n = 3. With no foods for this diet, n is 0 and the
            ' Single divisions yield NaN rather than an error.
            n = 0
            For a = 1 To 7
                If dayc(a) > 0 Then n = n + 1
            Next
            For a = 1 To 63
                micro(a) = micro(a) / n
            Next
            an = an & "<br><TABLE ALIGN=CENTER width=50% CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk'><TR STYLE='background-color:GreenYellow;font-size:16'><td align=center colspan=6><b>Analysis of " & n & " days</b></td></tr>"
            an = an & "<TR STYLE='background-color:GreenYellow'><TD>Nutrient</td><td>Unit</td><td>Amt</td><td>DRV</td><td>%DRV</td><td></TD></TR>"
            For b = 1 To numtab * 7
                a = nun(b)
                average = Math.Round(micro(a), dec(a))
                ' A %DRV is shown only for nutrient indexes below 22 that have a positive drv.
                ' Int truncates, so an average of 45 against a drv of 60 shows 75.
                If a < 22 Then
                    If drv(a) > 0 Then
                        an = an & "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(a) & "</td><td>" & uni(a) & "</td><td>" & average & "</td><td>" & drv(a) & "</td><td>" & Int((average * 100) / drv(a))
                        ' Index 1, the nutrient the chart labels En, is described as an
                        ' Estimated Average Requirement. Indexes 2 to 5 and 20 get no
                        ' description, and the rest are called Reference Nutrient Intake.
                        Select Case a
                            Case 1
                                an = an & "</TD><TD ALIGN=LEFT>Estimated Average Requirement</TD></TR>"
                            Case 2, 3, 4, 5, 20
                                an = an & "</td><td></TD></TR>"
                            Case Else
                                an = an & "</TD><TD ALIGN=LEFT>Reference Nutrient Intake</TD></TR>"
                        End Select
                    Else
                        an = an & "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(a) & "</td><td>" & uni(a) & "</td><td>" & average & "</td><td></td><td></td><td></TD></TR>"
                    End If
                Else
                    an = an & "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(a) & "</td><td>" & uni(a) & "</td><td>" & average & "</td><td></td><td></td><td></TD></TR>"
                End If
            Next
            an = an & "</TABLE>"
            an = an & "<H5>Averages for meals:</H5><TABLE CELLSPACING=0 WIDTH=80% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'><TR STYLE='background-color:GreenYellow'><TD></td><td>"
            For a = 1 To 6
                an = an & "<TD>" & nmeal(a) & "</TD>"
            Next
            an = an & "</TR>"
            For c = 1 To numtab * 7
                an = an & "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(nun(c)) & "</td><td>" & uni(nun(c))
                For b = 1 To 6
                    ' Each meal total is divided by n, the number of recorded days, not by the
                    ' number of times that meal occurred. A breakfast total of 700 over n = 7
                    ' shows 100.
                    an = an & "<TD>" & Math.Round(micrw(b, nun(c)) / n, dec(nun(c))) & "</TD>"
                Next
                an = an & "</TR>"
            Next
            an = an & "</TABLE>"
            rs2.Close()
            Try
                ' The grouped query sums amt per food across the whole diet. Its fields are
                ' then read by position: 2 is fname and 3 is the summed amount.
                rs2.Open("Select code,anum,fname,sum(amt) From eaten where diet=" & diet & " group by code,anum,fname order by code", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                an = an & "<H5>Nutrients for each food in order of nutrients in table above:</H5><TABLE WIDTH=70% CELLSPACING=0 ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>"
                While rs2.EOF = False
                    an = an & "<TR STYLE='background-color:GreenYellow'><TD>" & rs2.Fields(3).Value & " g</td><td colspan=6>" & rs2.Fields(2).Value & "</TD></tr>"
                    For c = 1 To numtab
                        an = an & "<TR ALIGN=CENTER><TD width=60>"
                        For b = 1 + ((c - 1) * 7) To c * 7
                            Dim nute As nuttype = nutan(rs2.Fields("anum").Value, nun(b))
                            ' The warn text of the looked-up entry is written immediately
                            ' before the rounded value in the same cell.
                            an = an & nute.warn & Math.Round(nute.nutr * rs2.Fields(3).Value / 100, dec(nun(b)))
                            If b < c * 7 Then
                                an = an & "</td><td>"
                            End If
                        Next
                        an = an & "</TD></TR>"
                    Next
                    rs2.MoveNext()
                End While
            Catch e As Exception
                ' A failure in the per-food section is reported and the report continues, so
                ' the table is still closed and rs2 reopened.
                MsgBox(e.Message)
            End Try
            an = an & "</TABLE>"
            ' rs2 is already closed when the grouped query failed to open.
            Try
                rs2.Close()
            Catch
            End Try
            ' rs2 is reopened on the full eaten table, the state the other handlers expect
            ' when they call MoveFirst.
            rs2.Open("Select * From eaten", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Catch
        Finally
            ' The cursor is restored even when the empty Catch above has swallowed an error.
            Cursor = Cursors.Default
        End Try
        ' This runs after any swallowed error too, so a partial report in an can be navigated
        ' to.
        dowhat = "analysis"
        WebBrowser2.Navigate(GetPath & "\blank.htm")
    End Sub

    ''' <summary>
    ''' Draws 14 horizontal bars of nutrient totals as a share of drv. typfun 0 covers the
    ''' current meal, 1 the current day, and 2 the whole diet.
    ''' </summary>
    Private Sub dographs(ByVal typfun As Integer)
        Dim barwidth As Single
        Try
            rs2.MoveFirst()
        Catch
            MsgBox("There are no foods.")
            Exit Sub
        End Try
        Dim dayc(7) As Integer
        ' grn holds the bar labels for nutrient indexes 1 to 14, matching the legend written
        ' after the bars.
        Dim grn(14) As String
        Dim mtitle As String = ""
        grn(1) = "En"
        grn(2) = "Fa"
        grn(3) = "SF"
        grn(4) = "Sg"
        grn(5) = "DF"
        grn(6) = "Pr"
        grn(7) = "Th"
        grn(8) = "Ri"
        grn(9) = "Ni"
        grn(10) = "Fo"
        grn(11) = "C"
        grn(12) = "A"
        grn(13) = "Ca"
        grn(14) = "Fe"
        For a = 1 To 46
            tot(a) = 0
        Next
        Try
            Select Case typfun
                Case 0
                    While rs2.EOF = False
                        If rs2.Fields("diet").Value = diet And rs2.Fields("day").Value = day And rs2.Fields("meal").Value = meal Then
                            For b = 1 To 63
                                tot(b) += (nutan(rs2.Fields("anum").Value, b).nutr * rs2.Fields("amt").Value) / 100
                            Next
                            ' dayc has bounds 0 to 7, so a stored day above 7 raises an error.
                            ' The Catch shows it, and no chart is shown.
                            dayc(rs2.Fields("day").Value) += 1
                        End If
                        rs2.MoveNext()
                    End While
                    ' For a recipe (diet -1) the title is the recipe name, otherwise the day
                    ' and meal name.
                    If diet = -1 Then mtitle = recipename Else mtitle = "Day " & day & " - " & nmeal(meal)
                Case 1
                    While rs2.EOF = False
                        If rs2.Fields("diet").Value = diet And rs2.Fields("day").Value = day Then
                            For b = 1 To 63
                                tot(b) += (nutan(rs2.Fields("anum").Value, b).nutr * rs2.Fields("amt").Value) / 100
                            Next
                            dayc(rs2.Fields("day").Value) += 1
                        End If
                        rs2.MoveNext()
                    End While
                    mtitle = "Day " & day
                ' The whole-diet case is titled "1 day", and "n days" below when n exceeds 1.
                Case 2
                    mtitle = "1 day"
                    While rs2.EOF = False
                        If rs2.Fields("diet").Value = diet Then
                            For b = 1 To 63
                                tot(b) += (nutan(rs2.Fields("anum").Value, b).nutr * rs2.Fields("amt").Value) / 100
                            Next
                            dayc(rs2.Fields("day").Value) += 1
                        End If
                        rs2.MoveNext()
                    End While
            End Select
            n = 0
            For a = 1 To 7
                If dayc(a) > 0 Then n += 1
            Next
            ' Averaging only happens across several days. The meal and day cases match one
            ' day, so their n is at most 1 and the totals stay as summed. Foods on days 1, 2
            ' and 5 give n = 3, each total divided by 3, and the title "3 days".
            If n > 1 Then
                mtitle = n & " days"
                For a = 1 To 63
                    tot(a) /= n
                Next
            End If
            an = ""
            an &= "<table><tr style='height:5;border-style:none;padding:0'><td style='width:24'></td>"
            For b = 0 To 17
                an &= "<td style='background-color:black;width:0;font-size:1;'></td><td style='width:33'></td>"
            Next
            an &= "</tr></table>"
            For b = 1 To 14
                If drv(b) <> 0 Then
                    ' The scale is 400 pixels per 100% of drv. A total of 30 against a drv of
                    ' 60 gives a 200-pixel bar, which lines up with the 50 label.
                    barwidth = tot(b) * 400 / drv(b)
                Else
                    barwidth = 0
                End If
                an &= "<table><tr style='height:20'><td style='background-color:greenyellow;width:25;font-size:14'>" & grn(b) & "</td>"
                ' Bars of 750 pixels or more, i.e. 187.5% of drv and above, are drawn at the
                ' fixed width 750 with a "+" marker instead.
                If barwidth < 750 Then
                    an &= "<td style='background-color:blue;width:" & barwidth & ";font-size:1;border-style:none;padding:0'></td>"
                Else
                    an &= "<td style='background-color:blue;width:750;font-size:20;text-align:right;color:white'>+</td>"
                End If
                an &= "</tr></table>"
            Next
            an &= "<table><tr style='height:5;border-style:none;padding:0'><td style='width:24'></td>"
            For b = 0 To 17
                an &= "<td style='background-color:black;width:0;font-size:1;'></td><td style='width:33'></td>"
            Next
            an &= "</tr></table>"
            ' The axis labels sit in 200-pixel cells, matching 50% steps on the 400-per-100%
            ' scale.
            an &= "<table><tr style='height:20;border-style:none;padding:0'><td style='width:215'></td><td style='width:200'>50</td><td style='width:200'>100</td><td style='width:60'>150</td><td>%DRV</td></tr></table>"
            an &= "<p style='text-align:center;width:760'><span style='font-size:20'><u>" & mtitle & "</u></span><br><span style='font-size:12'>En = Energy; Fa = fat; SF = Saturated fatty acids; "
            an &= "Sg = Non milk extrinsic sugars; DF = Dietary fibre (non starch polysaccharides); Pr = protein; Th = thiamin; "
            an &= "Ri = riboflavin; Ni = Nicotinic acid equivalents; Fo = Folacin; C = Vitamin C; A = Vitamin A; Ca = Calcium; Fe = Iron.</span></p>"
            dowhat = "analysis"
            WebBrowser2.Navigate(GetPath & "\blank.htm")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub mnuGrm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGrm.Click
        dographs(0)
    End Sub

    Private Sub mnuGrd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGrd.Click
        dographs(1)
    End Sub

    Private Sub mnuGrw_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuGrw.Click
        dographs(2)
    End Sub

    ''' <summary>
    ''' Replaces the current diet's activity records with those read from a chosen file. Each
    ''' input item gives 12 one-digit activity levels.
    ''' </summary>
    Private Sub mnuActopen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuActopen.Click
        If diet = -1 Then
            MsgBox("You can not save an activity file while constructing a recipe.")
            Exit Sub
        End If
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "WinDiets activity files (*.act)|*.act"
        OpenFileDialog1.Title = "Open Activity File"
        Try
            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' File number 2 is opened before anything is deleted, so a file that can't be
                ' opened leaves the diary as it was. It stays open for the whole read loop.
                FileOpen(2, OpenFileDialog1.FileName, OpenMode.Input, OpenAccess.Read)
                rs2.Close()
                ' All existing acts rows for this diet are deleted first, so importing again
                ' replaces the data rather than appending to it.
                cn2.Execute("delete * From acts where diet=" & diet)
                rs2.Open("Select * From acts", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                a = 1
                b = 0
                While EOF(2) = False
                    Input(2, an)
                    For c = 0 To 11
                        rs2.AddNew()
                        rs2.Fields("diet").Value = diet
                        rs2.Fields("day").Value = a
                        rs2.Fields("mins").Value = b
                        ' Characters 6 to 17 of the item are read one at a time as levels. Mid
                        ' returns "" past the end of a short item, and Val("") is 0, so
                        ' missing digits are stored as level 0.
                        rs2.Fields("level").Value = Val(Mid(an, 6 + c, 1))
                        rs2.Update()
                        b += 1
                    Next
                    ' A day holds 288 slots, that is 24 items of 12 levels. After 288 slots b
                    ' restarts at 0 and the day number a advances.
                    If b = 288 Then
                        b = 0
                        a += 1
                    End If
                End While
                FileClose(2)
                rs2.Close()
                rs2.Open("Select * from eaten", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Else
                Exit Sub
            End If
            ' a - 1 counts only completed days. For example, 50 items fill 600 slots: days 1
            ' and 2 complete, and the 24 slots of day 3 are stored but not counted, so the
            ' message shows 2.
            MsgBox("Number of days activity diary entered = " & a - 1)
        Catch ex As Exception
            ' The file is released and rs2 goes back to eaten, as the other handlers expect.
            FileClose(2)
            Try
                rs2.Close()
            Catch
            End Try
            Try
                rs2.Open("Select * from eaten", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            Catch
            End Try
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
