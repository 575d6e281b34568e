' Menu handlers that build HTML pages for the embedded browser, plus a password change and a
' settings save on close. Each page handler puts its markup in the shared string an and a mode
' name in dowhat before it navigates WebBrowser2 to blank.htm, because navigation finishes later.
' The handlers share the arrays tot, nn, uni, dec and nun, the counter n and the recordsets rs,
' rs2, rs3 and rs6, so each one reopens or rewinds a recordset before it reads from it. Most
' failures are caught and turned into a message box or ignored.
Option Compare Text
Imports ADODB
Imports System
Imports System.Drawing.Printing
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Averages the current diet's nutrient totals over the days that have entries and compares
    ''' each displayed nutrient with the chosen RDA set.
    ''' </summary>
    Private Sub mnuRdaweek_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRdaweek.Click
        Dim tmp, d As Single
        Dim daytot(7) As Integer
        ' tot is shared with other handlers and is only added to below, so it must start at zero.
        For a = 1 To 63
            tot(a) = 0
        Next a
        If diet = -1 Then
            MsgBox("You can not analyse days when constructing a recipe.")
            Exit Sub
        End If
        Try
            rs2.MoveFirst()
            While Not rs2.EOF
                If rs2.Fields("diet").Value = diet Then
                    For a = 1 To 63
                        tmp = nutan(rs2.Fields("anum").Value, a).nutr * rs2.Fields("amt").Value / 100
                        ' This runs 63 times per eaten row, so the count is inflated, but only
                        ' whether it is above zero is used.
                        daytot(rs2.Fields("day").Value) += 1
                        tot(a) += tmp
                    Next a
                End If
                rs2.MoveNext()
            End While
        Catch
        End Try
        n = 0
        For a = 1 To 7
            If daytot(a) > 0 Then
                n += 1
            End If
        Next a
        ' With no eaten rows n is 0 and the totals stay 0.
        For a = 1 To 63
            ' For example, rows on days 1 and 3 give n = 2, so a total of 90 becomes a daily
            ' average of 45.
            If n > 0 Then tot(a) = tot(a) / n
        Next a

        an = "<TABLE ALIGN=left width=50% CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk'><TR STYLE='background-color:GreenYellow;font-size:16'><td align=center colspan=6><b>Analysis of " & n & " days</b></td></tr>"
        an = an & "<TR STYLE='background-color:GreenYellow'><TD>Nutrient</td><td>Unit</td><td>Amt</td><td>RDA</td><td>%RDA</td><td></TD></TR>"
        Try
            ' nun maps each display position to a nutrient index. The rdanums column n counts from
            ' zero, so nutrient a is looked up as n = a - 1.
            For b = 1 To numtab * 7
                a = nun(b)
                cmd3.CommandText = "select * from rdanums where id=" & rda & " and n=" & a - 1
                Try
                    rs3.Close()
                Catch
                End Try
                rs3 = cmd3.Execute()
                d = Math.Round(tot(a), dec(a))
                ' Only nutrients with a positive RDA are listed, which also keeps the percentage
                ' from dividing by zero. For example, d = 45 against an RDA of 60 shows Int(4500 /
                ' 60) = 75.
                If rs3.Fields("amt").Value > 0 Then
                    an = an & "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(a) & "</td><td>" & uni(a) & "</td><td>" & d & "</td><td>" & rs3.Fields("amt").Value & "</td><td>" & Int((d * 100) / rs3.Fields("amt").Value) & "</td></tr>"
                End If

                rs3.MoveNext()
            Next b
            an = an & "</TABLE>"
            dowhat = "analysis"
            WebBrowser2.Navigate(GetPath() & "\blank.htm")
        Catch
            ' A missing rdanums row makes the field read on an empty recordset raise an error,
            ' which lands here.
            MsgBox("Please set the RDA first from the Settings menu.")
        End Try

    End Sub

    Private Sub mnuRdaedit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRdaedit.Click
        ' Lists every RDA set by name, in the order the query returns them.
        an = "<form name='f'><select name='foodch' size=30 style='height:470;width:380;font-size:16;background-color:CornSilk'>"
        n = 0
        Try
            cmd3.CommandText = "select * from rda"
            Try
                rs3.Close()
            Catch
            End Try
            rs3 = cmd3.Execute()
            While Not rs3.EOF
                an = an & "<option>" & rs3.Fields("rdaname").Value & "</option>"
                rs3.MoveNext()
            End While
            an = an & "</select></form>"
            chosenfood = -1
            dowhat = "editrda"
            WebBrowser2.Navigate(GetPath() & "\blank.htm")
        Catch
            MsgBox("You must have a worksheet open.")
        End Try
    End Sub

    Private Sub mnuRefine_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRefine.Click
        Dim nutrient As nuttype
        nutrient.nutr = 0
        nutrient.warn = "N"
        ' With n1 = 0, or when trueversion is 4, the page maps an extra nutrient to one of the 63
        ' slots. Otherwise it lists nutrient n1's value for every food so the values can be
        ' edited.
        If n1 = 0 Or trueversion = 4 Then
            an = "<form name='f'><select name='foodch' size=30 style='height:470;width:100;font-size:16;background-color:CornSilk'>"
            cmd.CommandText = "select distinct nn from nutsextra order by nn"
            rs.Close()
            rs = cmd.Execute()
            ' The first distinct name in sort order is skipped and never listed.
            rs.MoveNext()
            While Not rs.EOF
                an = an & "<option>" & rs.Fields("nn").Value & "</option>"
                rs.MoveNext()
            End While

            an = an & "</select>"
            an = an & "<select name='moveto' size=30 style='position:absolute;left:450;height:470;width:100;font-size:16;background-color:CornSilk'>"
            For a = 1 To 63
                an = an & "<option>" & nn(a) & "</option>"
            Next a
            an = an & "</select></form>"
            an = an & "<span style='position:absolute;top:0;left:120;width:300'>Choose a nutrient on the left then the location on the right and click the 'Confirm' button. Note that for simplicity some of the differences between the US and UK databases have been ignored."
            an = an & " Note that if you want to simply replace some data or enter a new nutrient, please read the help file.</span>"
            an = an & "<span id='portion' style='visibility:hidden'>"
            chosenfood = -1
        Else
            ' The else branch runs one query and one record read per food, about eleven thousand
            ' of each, so the wait cursor is shown.
            Me.Cursor = Cursors.WaitCursor
            an = "Nutrient: <input type=text maxlength=5 id='nn' value='" & nn(n1)
            an = an & "'> Units: <input type=text maxlength=2 id='uni' value='" & uni(n1)
            an = an & "'> No after decimal point: <input type=text maxlength=1 id='dec' value='" & dec(n1) & "'>"
            an = an & "<table>"
            For a = 1 To 3423
                ' Records hold 63 nutrients per food in food order. For example, food 2 and
                ' nutrient 5 give record (2 - 1) * 63 + 5 = 68.
                d = (a - 1) * 63 + n1
                FileGet(1, nutrient, d)
                cmd.CommandText = "select fname from foods where anum=" & a
                rs.Close()
                rs = cmd.Execute()
                ' A warn value of "N" leaves the box empty instead of showing the stored amount.
                If nutrient.warn = "N" Then
                    an = an & "<tr><td><input type=text id='" & a & "' value=''></td><td>" & rs.Fields("fname").Value & "</td></tr>"
                Else
                    an = an & "<tr><td><input type=text id='" & a & "' value='" & nutrient.nutr & "'></td><td>" & rs.Fields("fname").Value & "</td></tr>"
                End If
            Next a
            ' Foods from 3424 onward take their names from the usa table rather than foods. The id
            ' of each box is the food number a.
            For a = 3424 To 10942
                d = (a - 1) * 63 + n1
                FileGet(1, nutrient, d)
                cmd.CommandText = "select english from usa where anum=" & a
                rs.Close()
                rs = cmd.Execute()
                If nutrient.warn = "N" Then
                    an = an & "<tr><td><input type=text id='" & a & "' value=''></td><td>" & rs.Fields("english").Value & "</td></tr>"
                Else
                    an = an & "<tr><td><input type=text id='" & a & "' value='" & nutrient.nutr & "'></td><td>" & rs.Fields("english").Value & "</td></tr>"
                End If
            Next a
            an = an & "</table>"
        End If
        Me.Cursor = Cursors.Default
        dowhat = "redefine"
        ' Stopped until the page is loaded, so a tick can't read the old page into an.
        Timer1.Enabled = False
        WebBrowser2.Navigate(GetPath() & "\blank.htm")
    End Sub

    Private Sub mnuLocglob_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuLocglob.Click
        Try
            rs2.MoveFirst()
            an = "<form name='f'><select name='foodch' size=30 style='height:470;width:380;font-size:12;background-color:CornSilk'>"
            n = 0
            While Not rs2.EOF
                ' Only rows with diet -2 are offered.
                If rs2.Fields("diet").Value = -2 Then
                    an = an & "<option>" & rs2.Fields("fname").Value & "</option>"
                    ' findcode is filled from index 0 in step with the options, so option i of the
                    ' list matches findcode(i).
                    findcode(n) = rs2.Fields("code").Value
                    n += 1
                End If
                rs2.MoveNext()
            End While

            an = an & "</select><span style='position:absolute;left:450;width:300;top:100'>Choose the food and then 'Confirm'.</span>"
            chosenfood = -1
            dowhat = "localglobal"
            WebBrowser2.Navigate(GetPath() & "\blank.htm")
        Catch
            MsgBox("You must have a worksheet open.")
        End Try
    End Sub

    ''' <summary>
    ''' Stores a checksum of the new password, not the text, after it has been typed twice and both
    ''' entries match. An empty first entry cancels.
    ''' </summary>
    Private Sub mnuChpass_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuChpass.Click
        Dim y As String
        Dim i As String
        y = InputBox("Enter new password and then be ready to confirm it.", "Password", "")
        If y = "" Then Exit Sub
        i = InputBox("Enter new password again.", "Password", "")
        If y = i Then
            n = 0
            For a = 1 To Len(y)
                ' Each character code is weighted by its position plus one. For example, "ab"
                ' gives 97 * 2 + 98 * 3 = 488.
                n = n + Asc(Mid(y, a, 1)) * (a + 1)
            Next a
            Try
                cn6.Close()
            Catch
            End Try
            ' cn6 is reopened on windiets.mdb to write the value and is closed again afterwards,
            ' so later users of cn6 must open it themselves.
            cn6.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & datafolder & "\windiets.mdb"
            cn6.Open()
            rs6.Open("select * from pwd", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            ' Only the first row of pwd is written.
            rs6.Fields("pass").Value = n
            rs6.Update()
            cn6.Close()
        Else
            MsgBox("Sorry they were not the same.")
        End If
    End Sub

    ''' <summary>
    ''' Writes the current settings into the first settings row. Any error is ignored, so the form
    ''' still closes.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try

            rs2.Close()
            rs2.Open("Select * from settings", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            rs2.Fields("n1").Value = n1
            rs2.Fields("n2").Value = n2
            rs2.Fields("exch").Value = exch
            rs2.Fields("fac").Value = fac
            rs2.Fields("rda").Value = rda
            rs2.Fields("order").Value = mnuOrder.Checked
            rs2.Fields("person").Value = mnuPersonadd.Checked
            rs2.Update()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds a table with one row per diet, day and meal, giving the displayed nutrients summed
    ''' over what was eaten at that meal.
    ''' </summary>
    Private Sub mnuSpmeal_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSpmeal.Click
        Me.Cursor = Cursors.WaitCursor
        'show details for a complete meal split up into days and meals.
        an = "<table>"
        an = an & "<TR><TD>diet</TD><TD>day</TD><TD>meal</TD>"
        For b = 1 To numtab * 7
            an = an & "<TD>" & nn(nun(b)) & "</TD>"
        Next b
        an = an & "</TR>"
        Dim personname As String
        Dim don As Integer
        Dim ze As Integer
        n = 1
        Try
            ' The loop has no exit condition of its own. It ends when diet n has no person row and
            ' reading the name raises, so diets are listed only while their numbers run 1, 2, 3
            ' and so on without a gap.
            Do While True
                Try
                    rs2.Close()
                Catch
                End Try
                rs2.Open("select name from person where diet=" & n, cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                personname = rs2.Fields("name").Value
                For don = 1 To 7
                    For ze = 1 To 6
                        For a = 1 To 63
                            tot(a) = 0
                        Next a
                        Try
                            rs2.Close()
                        Catch
                        End Try
                        ' Days run from 1 to 7 and meals from 1 to 6. Totals are cleared for each
                        ' meal, so every row stands alone.
                        rs2.Open("select * from eaten where diet=" & n & " and day=" & don & " and meal=" & ze, cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                        Dim nutrient As nuttype
                        Do Until rs2.EOF
                            For b = 1 To numtab * 7
                                nutrient = nutan(rs2.Fields("anum").Value, nun(b))
                                nutrient.nutr = nutrient.nutr * (rs2.Fields("amt").Value / 100)
                                tot(nun(b)) += nutrient.nutr
                            Next b
                            rs2.MoveNext()
                        Loop
                        ' A row is written even for a meal with no entries, and it shows zeros.
                        an = an & "<TR><TD>" & personname & "</TD><TD>" & don & "</TD><td>" & ze & "</td>"
                        For b = 1 To numtab * 7
                            an = an & "<TD>" & Math.Round(tot(nun(b)), dec(nun(b))) & "</TD>"
                        Next b
                        an = an & "</TR>"
                    Next ze
                Next don
                n += 1
            Loop
        Catch
        End Try
        ' n still being 1 means the lookup for diet 1 failed, so nothing was added.
        If n = 1 Then
            'oops no worksheet open (or database corrupt).
            Me.Cursor = Cursors.Default
            MsgBox("Either there is no worksheet or no data.")
        Else
            an = an & "</TABLE>"
            Try
                rs2.Close()
            Catch
            End Try
            ' rs2 is reopened on the whole eaten table so that later code reading rs2 is not left
            ' with the last meal's filter.
            rs2.Open("Select * From eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Me.Cursor = Cursors.Default
            dowhat = "analysis"
            WebBrowser2.Navigate(GetPath() & "\blank.htm")
        End If
    End Sub
End Class
