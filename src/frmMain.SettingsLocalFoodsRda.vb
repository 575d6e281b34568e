Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Classifies poin against fields 2 and 4 of rs3's current record, so rs3 must already be on a
    ''' row. Below field 2 gives 1, from field 2 through field 4 inclusive gives 2, above field 4
    ''' gives 3. With limits 60 and 110, a poin of 75 gives 2 and 110 gives 2. The limits are
    ''' converted to Integer before comparing.
    ''' </summary>
    Function place(ByVal tempb As Integer, ByVal poin As Single) As Integer
        Dim lim1, lim2, rep As Integer
        lim1 = rs3.Fields(2).Value
        lim2 = rs3.Fields(4).Value
        If poin < lim1 Then
            rep = 1
        End If
        If poin >= lim1 And poin <= lim2 Then
            rep = 2
        End If
        ' This test runs last, so it overrides rep. If lim1 exceeds lim2 the result is still 1 or
        ' 3, which means rep is always set.
        If poin > lim2 Then
            rep = 3
        End If
        place = rep
    End Function

    ''' <summary>
    ''' Only flips the menu item's check mark. Nothing here reads it.
    ''' </summary>
    Private Sub mnuPersonadd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPersonadd.Click
        If mnuPersonadd.Checked = False Then
            mnuPersonadd.Checked = True
        Else
            mnuPersonadd.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Builds a 14-row settings form from the report table. Row a pairs nn(a) with the a-th record,
    ''' in the order the table returns them. The inputs in every row share the names ch1, op1, tx1,
    ''' ch2, op2, tx2 and tx3, so each name forms a collection in row order. If the table has fewer
    ''' than 14 records, reading at EOF throws and the worksheet message appears.
    ''' </summary>
    Private Sub mnuRepupd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRepupd.Click
        an = "<TABLE WIDTH=100% CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk'><TR ALIGN=CENTER STYLE='background-color:GreenYellow'><TD colspan=8><b>Report Settings</b></TD></tr>"
        an &= "<tr align=center><td></td><td></td><td>%</td><td>message</td><td></td><td>%</td><td>message</td><td>Order</td></tr>"
        Try
            cmd3.commandtext = "select * from report"
            ' rs3 may already be closed, so any error from Close is ignored.
            Try
                rs3.Close()
            Catch
            End Try
            rs3 = cmd3.Execute
            For a = 1 To 14
                an &= "<tr><td>" & nn(a) & "</td><td><input type=checkbox"
                ' A field value of 1 pre-ticks the box. Any other value leaves it clear.
                If rs3.Fields("l").Value = 1 Then
                    an &= " checked"
                End If
                an &= " name='ch1'></td><td><select name='op1'><option>60</option><option>70</option><option>80</option><option>90</option></select></td>"
                an &= "<td><textarea cols=30 rows=10 name='tx1'>" & rs3.Fields("t").Value & "</textarea></td>"
                an &= "<td><input type=checkbox"
                If rs3.Fields("r").Value = 1 Then
                    an &= " checked"
                End If
                an &= " name='ch2'></td><td><select name='op2'><option>110</option><option>120</option><option>130</option><option>140</option></select></td>"
                an &= "<td><textarea cols=30 rows=10 name='tx2'>" & rs3.Fields("t2").Value & "</textarea></td>"
                an &= "<td><input type=text maxlength=2 name='tx3' style='width:30' value='" & rs3.Fields("ord").Value & "'></td></tr>"
                rs3.moveNext()
            Next
            an &= "</table>"
            dowhat = "reportset"
            WebBrowser2.Navigate(vb6.GetPath & "\blank.htm")
        Catch
            MsgBox("You must have a worksheet open.")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the add-food form without touching the database, so no worksheet check is made. Each
    ''' of the 63 cells holds a one-character warning box 'w' and a value box 'n'. Their document
    ''' order therefore matches nutrients 1 to 63.
    ''' </summary>
    Private Sub mnuAddlocal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddlocal.Click
        an = "<BR><TABLE CELLSPACING=0 WIDTH=87% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>"
        an &= "<TR ALIGN=LEFT><TD COLSPAN=5><INPUT TYPE='TEXT' SIZE=54 MAXLENGTH=255 ID='fdname'>"
        an &= "</TD><TD COLSPAN=2 TALIGN=MIDDLE ALIGN=CENTER><SPAN STYLE='font-size:12'>Enter food name in top line and nutrients and warnings (e.g. 'N' for not analysed), then click 'Confirm' button. If you leave one blank it will be assumed to be 'N' and zero.</SPAN>"
        an &= "</TD></TR>"

        For c = 1 To 9
            an &= "<TR ALIGN=CENTER STYLE='background-color:GreenYellow'>"
            ' For band c this covers nutrients 1+(c-1)*7 to c*7. For example, c=2 gives 8 to 14.
            For b = 1 + (c - 1) * 7 To c * 7
                an &= "<TD>" & nn(b) & "</TD>"
            Next
            an &= "</TR><TR ALIGN=CENTER>"
            For b = 1 + (c - 1) * 7 To c * 7
                an &= "<TD>" & uni(b) & "</TD>"
            Next
            an &= "</TR>"
            an &= "<TR ALIGN=CENTER>"
            For b = 1 + (c - 1) * 7 To c * 7
                an &= "<TD><INPUT TYPE='TEXT' MAXLENGTH=1 name='w' STYLE='width:16;background-color:pink'><INPUT TYPE='TEXT' MAXLENGTH=7 name='n' STYLE='width:72;background-color:lightgreen;text-align:center'></TD>"
            Next
            an &= "</TR>"
        Next
        an &= "</TABLE>"
        dowhat = "addlocal"
        WebBrowser2.Navigate(vb6.GetPath & "\blank.htm")
    End Sub

    ''' <summary>
    ''' Lists every record of rs2 whose diet is -2. Each option's position n is recorded in
    ''' findcode, so a list index turns back into a food code. findcode must be sized for the count
    ''' of such records.
    ''' </summary>
    Private Sub mnuEditlocal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditlocal.Click
        an = "<form name='f'><select name='foodch' size=30 style='height:470;width:380;font-size:12;background-color:CornSilk'>"
        n = 0
        Try
            ' MoveFirst restarts a recordset that other handlers leave at EOF. It throws when rs2
            ' isn't open, which shows the worksheet message.
            rs2.MoveFirst()
            Do While rs2.EOF = False
                If rs2.Fields("diet").Value = -2 Then
                    an &= "<option>" & rs2.Fields("fname").Value & "</option>"
                    findcode(n) = rs2.Fields("code").Value
                    n = n + 1
                End If
                rs2.moveNext()
            Loop
            an &= "</select></form><span id='portion' style='position:absolute;top:0;left:400;width:340'></span>"
            ' -1 marks that no food is chosen yet.
            chosenfood = -1
            dowhat = "editlocal"
            WebBrowser2.Navigate(vb6.GetPath & "\blank.htm")
        Catch
            MsgBox("You must have a worksheet open.")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the composition search form from ficomp. The record advances inside the inner loop,
    ''' so record k feeds nutrient k's checkbox and its min and max boxes. The table needs at least
    ''' 63 records.
    ''' </summary>
    Private Sub mnuFicomp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFicomp.Click
        Try
            cmd3.commandtext = "select * from ficomp"
            Try
                rs3.Close()
            Catch
            End Try
            rs3 = cmd3.Execute
            an = "<TABLE CELLSPACING=0 WIDTH=87% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>"
            For c = 1 To 9
                an &= "<TR ALIGN=CENTER STYLE='background-color:GreenYellow'>"
                For b = 1 + (c - 1) * 7 To c * 7
                    an &= "<TD>" & nn(b) & "</TD>"
                Next
                an &= "</TR>"
                an &= "<TR ALIGN=CENTER>"
                For b = 1 + (c - 1) * 7 To c * 7
                    an &= "<TD><INPUT TYPE=checkbox name='sel' "
                    If rs3.Fields("sel").Value = True Then
                        an &= "checked"
                    End If
                    an &= "><INPUT TYPE='TEXT' MAXLENGTH=5 name='min' STYLE='width:40;background-color:lightgreen;text-align:center' value='" & rs3.Fields("min").Value & "'><INPUT TYPE='TEXT' MAXLENGTH=5 name='max' STYLE='width:40;background-color:lightgreen;text-align:center' value='" & rs3.Fields("max").Value & "'></TD>"
                    rs3.moveNext()
                Next
                an &= "</TR>"
            Next
            an &= "</TABLE>"
            dowhat = "findcomp"
            WebBrowser2.Navigate(vb6.GetPath & "\blank.htm")
        Catch
            MsgBox("You must have a worksheet open.")
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves five menu items and tells them apart by caption. Under Option Compare
    ''' Text the match ignores case. rs2 is closed first so it can be reopened on settings, then
    ''' reopened on eaten before doinfo runs.
    ''' </summary>
    Private Sub mnuFsens_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFsens.Click, mnuFsatsens.Click, mnuFnmessens.Click, mnuffibsens.Click, mnuFdefaults.Click
        Dim answer As String
        Try
            rs2.Close()
            Select Case sender.text
                Case "energy"
                    ' The prompt shows the stored value converted back to a percentage. Val reads
                    ' non-numeric text as 0, which makes sens 100; the other prompts read theirs
                    ' the same way.
                    answer = InputBox("Please enter the sensitivity on a scale 0 to 100% for energy.", "Energy Sensitivity", 100 - sens)
                    ' Cancel returns an empty string, so the value is kept. All four values are
                    ' still written back below.
                    If answer <> "" Then
                        sens = 100 - Val(answer)
                    End If
                Case "saturates"
                    answer = InputBox("Please enter the sensitivity on a scale 0 to 100% for saturated fatty acids.", "Saturates Sensitivity", (4 - satsens) * 25)
                    If answer <> "" Then
                        ' 100 gives 0, 75 gives 1 and 0 gives 4.
                        satsens = 4 - Val(answer) / 25
                    End If
                Case "sugars"
                    answer = InputBox("Please enter the sensitivity on a scale 0 to 100% for non-milk extrinsic sugars.", "Non-Milk Extrinsic Sugars Sensitivity", (4 - nmessens) * 25)
                    If answer <> "" Then
                        nmessens = 4 - Val(answer) / 25
                    End If
                Case "fibre"
                    answer = InputBox("Please enter the sensitivity on a scale 0 to 100% for dietary fibre.", "Fibre Sensitivity", (4 - fibsens) * 25)
                    If answer <> "" Then
                        fibsens = 4 - Val(answer) / 25
                    End If
                Case "defaults"
                    sens = 10
                    satsens = 1
                    nmessens = 1
                    fibsens = 1
            End Select
            ' Only the first settings record is updated.
            rs2.open("Select * From settings", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            rs2.Fields("sens").Value = sens
            rs2.Fields("satsens").Value = satsens
            rs2.Fields("nmessens").Value = nmessens
            rs2.Fields("fibsens").Value = fibsens
            rs2.Update()
            rs2.Close()
            rs2.open("Select * From eaten", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            doinfo()
        Catch
            MsgBox("You must have a worksheet open.")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the RDA entry form: a name box plus 63 'rda' boxes in nutrient order. No database
    ''' access happens here.
    ''' </summary>
    Private Sub mnuAddrda_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAddrda.Click
        an = "<p align=center>Enter the amount for the RDA for any nutrient you wish WinDiets to use then click the 'Confirm' button.</p><p>Enter a name to identify the RDA (e.g. age-sex) here: <INPUT TYPE='TEXT' MAXLENGTH=20 id='name' STYLE='width:200;background-color:lightgreen;text-align:center'></p>"
        an &= "<TABLE CELLSPACING=0 WIDTH=87% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>"

        For c = 1 To 9
            an &= "<TR ALIGN=CENTER STYLE='background-color:GreenYellow'>"
            For b = 1 + (c - 1) * 7 To c * 7
                an &= "<TD>" & nn(b) & "</TD>"
            Next
            an &= "</TR>"
            an &= "<TR ALIGN=CENTER>"
            For b = 1 + (c - 1) * 7 To c * 7
                an &= "<TD><INPUT TYPE='TEXT' MAXLENGTH=5 name='rda' STYLE='width:40;background-color:lightgreen;text-align:center'></TD>"
            Next
            an &= "</TR>"
        Next
        an &= "</TABLE>"
        dowhat = "addrda"
        WebBrowser2.Navigate(vb6.GetPath & "\blank.htm")
    End Sub

    ''' <summary>
    ''' Lists RDA names in the order the rda table returns them. A list position therefore stands
    ''' for a record position.
    ''' </summary>
    Private Sub mnuRDAchoose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRDAchoose.Click
        an = "<form name='f'><select name='foodch' size=30 style='height:470;width:380;font-size:16;background-color:CornSilk'>"
        n = 0
        Try
            cmd3.commandtext = "select * from rda"
            Try
                rs3.Close()
            Catch
            End Try
            rs3 = cmd3.Execute
            Do While rs3.EOF = False
                an &= "<option>" & rs3.Fields("rdaname").Value & "</option>"
                rs3.moveNext()
            Loop
            an &= "</select></form>"
            chosenfood = -1
            dowhat = "chooserda"
            WebBrowser2.Navigate(vb6.GetPath & "\blank.htm")
        Catch
            MsgBox("You must have a worksheet open.")
        End Try
    End Sub

    ''' <summary>
    ''' Totals each nutrient over the rs2 records matching the current diet and day. It then reports
    ''' each displayed nutrient against the chosen RDA set.
    ''' </summary>
    Private Sub mnuRdaday_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRdaday.Click
        Dim d As Single
        ' Totals are cleared first, since tot holds the last analysis.
        For a = 1 To 63
            tot(a) = 0
        Next
        Try
            rs2.MoveFirst()
            Do While rs2.EOF = False
                If rs2.Fields("diet").value = diet And rs2.Fields("day").Value = day Then
                    For a = 1 To 63
                        Dim nutrx As nuttype = nutan(rs2.Fields("anum").Value, a)
                        ' The nutrient value is scaled by amt/100. For example, 2 with an amt of
                        ' 150 adds 3.
                        nutrx.nutr *= rs2.Fields("amt").Value / 100
                        tot(a) += nutrx.nutr
                    Next
                End If
                rs2.moveNext()
            Loop
        Catch
        End Try
        an = "<TABLE ALIGN=left width=50% CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk'><TR STYLE='background-color:GreenYellow;font-size:16'><td align=center colspan=6><b>Analysis of day " & day & "</b></td></tr>"
        an &= "<TR STYLE='background-color:GreenYellow'><TD>Nutrient</td><td>Unit</td><td>Amt</td><td>RDA</td><td>%RDA</td><td></TD></TR>"
        Try
            For b = 1 To numtab * 7
                ' b is the display position and nun(b) is the nutrient shown there.
                a = nun(b)
                ' rdanums numbers nutrients from 0, hence a - 1. A missing row makes the field
                ' read throw, which shows the RDA message.
                cmd3.commandtext = "select * from rdanums where id=" & rda & " and n=" & (a - 1)
                Try
                    rs3.Close()
                Catch
                End Try
                rs3 = cmd3.Execute
                d = Math.Round(tot(a), dec(a))
                ' Only nutrients with a positive RDA get a row, which also avoids dividing by
                ' zero. %RDA is truncated: 45 against an RDA of 60 gives 75.
                If rs3.Fields("amt").Value > 0 Then
                    an &= "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(a) & "</td><td>" & uni(a) & "</td><td>" & d & "</td><td>" & rs3.Fields("amt").Value & "</td><td>" & Int(d * 100 / rs3.Fields("amt").Value) & "</td></tr>"
                End If
                rs3.moveNext()
            Next
            an &= "</TABLE>"
            dowhat = "analysis"
            WebBrowser2.Navigate(vb6.GetPath & "\blank.htm")
        Catch
            MsgBox("Please set the RDA first from the Settings menu.")
        End Try
    End Sub

End Class
