Option Compare Text
Option Explicit On

Imports System.IO
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility

Partial Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Polls the hidden element "chg" in WebBrowser1 on each tick. The page writes a command into
    ''' it, and a change from the last seen text, kept in partword, is handled once. dowhat picks
    ''' how that text is read. Its values here are "list", "abbs", "adfind" and "assist"; any other
    ''' value, such as "notesplus", makes a tick do nothing. Any exception inside a case is caught
    ''' and ignored.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Dim tnum As Integer
        Dim testword As String = ""
        Dim dietletter As String
        Dim nutrient As nuttype
        Select Case dowhat
            Case "list"

                Try
                    ' Comparing with partword means a click registers only when the text differs
                    ' from the last one handled, so clicking the same command twice in a row does
                    ' nothing.
                    If WebBrowser1.Document.DomDocument.getElementById("chg").innerHTML <> partword Then
                        partword = WebBrowser1.Document.DomDocument.getElementById("chg").innerHTML
                        ' The timer is stopped while a dialog is open so that no other tick runs
                        ' in the meantime. Only the "#" and non-positive weight paths below turn
                        ' it back on.
                        Timer2.Enabled = False
                        ' The command is one letter followed by a row id. For example, "w12" gives
                        ' the letter "w" and tnum 12, by way of Val("12").
                        dietletter = Mid(partword, 1, 1)
                        tnum = CInt(Val(Mid(partword, 2, Len(partword) - 1)))

                        ' Every action scans rs2 from the start for the row whose id equals tnum.
                        ' If no row matches, the loop simply reaches EOF.
                        rs2.MoveFirst()
                        Select Case dietletter
                            ' Deletes the matching row. doinfo is called even when no row matched.
                            Case "d"
                                Do While Not rs2.EOF
                                    If rs2.Fields("id").Value = tnum Then
                                        rs2.Delete()
                                        Exit Do
                                    End If
                                    rs2.MoveNext()
                                Loop
                                doinfo()
                            Case "n"

                                Do While Not rs2.EOF
                                    If rs2.Fields("id").Value = tnum Then
                                        testword = InputBox("Enter new name.", , CStr(rs2.Fields("fname").Value))
                                        ' An empty reply, as when the box is cancelled, leaves the
                                        ' name unchanged.
                                        If testword = "" Then
                                            Exit Do
                                        Else
                                            rs2.Fields("fname").Value = apostrophe(testword)
                                            rs2.Update()
                                        End If
                                        Exit Do
                                    End If
                                    rs2.MoveNext()
                                Loop
                                doinfo()
                            Case "w"
                                Do While Not rs2.EOF

                                    If rs2.Fields("id").Value = tnum Then


                                        testword = "Enter new weight in grams."
                                        ' The copy-to-food-box option is offered only when
                                        ' trueversion is above zero. Answering "#" is still
                                        ' handled below regardless.
                                        If trueversion > 0 Then testword = testword & " You may also enter # if you want to copy this food and weight to the food box."
                                        testword = InputBox(testword)
                                        If testword = "#" Then
                                            ' The food name is shown in ListBox1, and the row id
                                            ' tnum is stored as that item's data.
                                            ListBox1.Items.Add(rs2.Fields("fname").Value)
                                            VB6.SetItemData(ListBox1, ListBox1.Items.Count - 1, tnum)
                                            Timer2.Enabled = True
                                            Exit Do
                                        End If
                                        ' Text with no leading number, such as "abc", gives Val 0.
                                        ' Such a reply is rejected without touching the row.
                                        If Val(testword) <= 0 Then
                                            Timer2.Enabled = True
                                            Exit Do
                                        End If

                                        rs2.Fields("amt").Value = Val(testword)
                                        rs2.Update()

                                        Exit Do
                                    End If

                                    rs2.MoveNext()
                                Loop
                                ' Replies of "#" or a blank give Val 0 and skip doinfo. A reply of
                                ' "150" stores 150 grams in amt and then calls doinfo.
                                If Val(testword) <> 0 Then doinfo()
                        End Select
                    End If
                Catch
                End Try
            Case "abbs"
                Try
                    If WebBrowser1.Document.DomDocument.getElementById("chg").innerHTML <> partword Then
                        partword = WebBrowser1.Document.DomDocument.getElementById("chg").innerHTML
                        Timer2.Enabled = False
                        ' The text is read as a number, which indexes nn. That entry is appended
                        ' as a query string to index.htm in the program folder and loaded into
                        ' WebBrowser2.
                        testword = VB6.GetPath & "\index.htm?" & nn(CInt(Val(partword)))
                        ' Switching to "notesplus" stops the "abbs" handling, because the Select
                        ' has no case for that value.
                        dowhat = "notesplus"
                        WebBrowser2.Navigate(testword)
                    End If
                Catch
                End Try
            Case "adfind"
                Try
                    If WebBrowser1.Document.DomDocument.getElementById("chg").innerHTML <> partword Then
                        partword = WebBrowser1.Document.DomDocument.getElementById("chg").innerHTML

                        ' The combo index picks the table: 0 is foods, 1 is usa and 3 is glob. For
                        ' any other index, the previous CommandText is run again.
                        Select Case ComboBox1.SelectedIndex
                            ' Str(Val("-12")) gives "-12" and Str(Val("12")) gives " 12". The
                            ' leading space does not change the SQL.
                            Case 0 : cmd.CommandText = "select anum from foods where code=" & Str(Val(partword))
                            Case 1 : cmd.CommandText = "select anum from usa where code=" & Str(Val(partword))
                            Case 3 : cmd.CommandText = "select anum from glob where code=" & Str(Val(partword))
                        End Select
                        ' rs must already be open here. If it is not, Close throws, and the Catch
                        ' ends the tick.
                        rs.Close()
                        rs = cmd.Execute()
                        an = "<br>"
                        For a = 1 To 63
                            ' For each of the 63 nutrients, nutan is given the food's anum and the
                            ' nutrient index. It returns a warning prefix and a value.
                            nutrient = nutan(rs.Fields("anum").Value, a)
                            If nn(a) <> "Empty" Then
                                ' Nutrients named "Empty" are skipped. Each value is rounded to
                                ' the places held in dec. For example, a value of 3.456 with dec 1
                                ' shows as 3.5.
                                an = an & nn(a) & ": " & nutrient.warn & Math.Round(nutrient.nutr, dec(a)) & "; "
                            End If
                        Next
                        ' Only the foods table has the "more" text and the extra-nutrient lookup.
                        If ComboBox1.SelectedIndex = 0 Then
                            cmd.CommandText = "select more from foods where code=" & Str(Val(partword))
                            rs.Close()
                            rs = cmd.Execute()
                            an = an & "<br>More information about food:<br>"
                            an = an & rs.Fields("more").Value & "; "
                            If trueversion = 2 Then
                                ' Lists, in alphabetical order and without duplicates, the names
                                ' of extra nutrients recorded for this code. Entries whose warn is
                                ' 'N' and names already in the nuts table are left out.
                                cmd.CommandText = "select distinct nn from extra,nutsextra where code=" & Str(Val(partword)) & " and extra.warn<>'N' and nutsextra.n=extra.n and nn not in (select nutname from nuts) order by nn"
                                rs.Close()
                                rs = cmd.Execute()
                                an = an & "<br>Additional nutrients in database:<br>"
                                Do While Not rs.EOF
                                    an = an & rs.Fields("nn").Value & "; "
                                    rs.MoveNext()
                                Loop
                            End If
                        End If
                        ' A negative code targets the element whose id is the code without its
                        ' minus sign. So "-12" and "12" both write into the element "12".
                        If Val(partword) < 0 Then
                            WebBrowser1.Document.DomDocument.getElementById(Mid(partword, 2, Len(partword) - 1)).innerHTML = an
                        Else
                            WebBrowser1.Document.DomDocument.getElementById(partword).innerHTML = an
                        End If
                        ' The clicked text is copied into TextBox1 and selected, so it can be
                        ' copied straight away.
                        TextBox1.Text = WebBrowser1.Document.DomDocument.getElementById("chg").innerHTML
                        TextBox1.SelectAll()
                        TextBox1.Focus()
                    End If
                Catch
                End Try
            Case "assist"
                Try
                    If WebBrowser1.Document.DomDocument.getElementById("chg").innerHTML <> partword Then
                        partword = WebBrowser1.Document.DomDocument.getElementById("chg").innerHTML

                        ' Single quotes in the food name are doubled to keep the SQL string
                        ' literal intact. If no food has that name, reading the field at EOF
                        ' throws, and TextBox1 keeps its old text.
                        cmd.CommandText = "select code from foods where fname='" & Replace(partword, "'", "''") & "'"
                        rs.Close()
                        rs = cmd.Execute()
                        TextBox1.Text = CStr(rs.Fields("code").Value)
                        TextBox1.SelectAll()
                        TextBox1.Focus()
                    End If
                Catch
                End Try
        End Select
    End Sub
    ''' <summary>
    ''' Writes the foods of the current diet, its local foods and the person row to a text file.
    ''' Each meal may hold up to 20 foods, and up to 35 distinct local foods are allowed.
    ''' </summary>
    Private Sub mnuSavediet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSavediet.Click
        Dim dietfood(1, 7, 6, 20) As Integer
        Dim dietmeal(7, 6) As Integer
        Dim fped(7, 6, 20) As Single
        Dim fapd(7, 6, 20) As String
        Dim temp As String
        Dim locals(35) As Integer
        Dim nlocal As Integer
        Dim found As Integer

        ' A diet value of -1 marks recipe construction. In that state no diet file can be written.
        If diet = -1 Then MsgBox("You can not save a diet file while constructing a recipe.") : Exit Sub
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.Filter = "WinDiets diet files (*.di8)|*.di8"
        SaveFileDialog1.Title = "Save Diet File"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim dotpos As Integer = InStrRev(SaveFileDialog1.FileName, ".")
            ' If the last dot comes before the last backslash, it belongs to a folder name. For
            ' example, "C:\my.dir\week" becomes "C:\my.dir\week.di8", while "C:\d\plan.txt"
            ' becomes "C:\d\plan.di8".
            If dotpos < InStrRev(Replace(SaveFileDialog1.FileName, "/", "\"), "\") Then dotpos = 0
            If dotpos = 0 Then
                SaveFileDialog1.FileName = SaveFileDialog1.FileName & ".di8"
            Else
                SaveFileDialog1.FileName = Mid(SaveFileDialog1.FileName, 1, dotpos - 1) & ".di8"
            End If
            Try


                FileOpen(2, SaveFileDialog1.FileName, OpenMode.Output, OpenAccess.Write, OpenShare.Default)

                For a = 1 To 7
                    For b = 1 To 6
                        dietmeal(a, b) = 0
                    Next
                Next
                nlocal = 0
                rs2.MoveFirst()
                Do While Not rs2.EOF
                    If rs2.Fields("diet").Value = diet Then
                        ' dietmeal counts the foods per day and meal. That count is the slot where
                        ' the code, anum, name and grams are stored. A 21st food in one meal
                        ' throws an index error, which the Catch reports.
                        dietmeal(CInt(rs2.Fields("day").Value), CInt(rs2.Fields("meal").Value)) = dietmeal(CInt(rs2.Fields("day").Value), CInt(rs2.Fields("meal").Value)) + 1
                        dietfood(0, CInt(rs2.Fields("day").Value), CInt(rs2.Fields("meal").Value), dietmeal(CInt(rs2.Fields("day").Value), CInt(rs2.Fields("meal").Value))) = CInt(rs2.Fields("code").Value)
                        dietfood(1, CInt(rs2.Fields("day").Value), CInt(rs2.Fields("meal").Value), dietmeal(CInt(rs2.Fields("day").Value), CInt(rs2.Fields("meal").Value))) = CInt(rs2.Fields("anum").Value)
                        fapd(CInt(rs2.Fields("day").Value), CInt(rs2.Fields("meal").Value), dietmeal(CInt(rs2.Fields("day").Value), CInt(rs2.Fields("meal").Value))) = CStr(rs2.Fields("fname").Value)
                        fped(CInt(rs2.Fields("day").Value), CInt(rs2.Fields("meal").Value), dietmeal(CInt(rs2.Fields("day").Value), CInt(rs2.Fields("meal").Value))) = CSng(rs2.Fields("amt").Value)
                        ' Foods with anum 0 are local foods. Each distinct code is collected once
                        ' into locals, starting at slot 1.
                        If rs2.Fields("anum").Value = 0 Then
                            found = 0
                            For a = 1 To 35
                                If rs2.Fields("code").Value = locals(a) Then found = 1
                            Next
                            If found = 0 Then
                                nlocal = nlocal + 1
                                ' A 36th distinct local food sets nlocal to 36 and then fails on
                                ' the array bound. That failure reaches the Catch with nlocal
                                ' above 35.
                                locals(nlocal) = CInt(rs2.Fields("code").Value)
                            End If
                        End If
                    End If
                    rs2.MoveNext()
                Loop
                ' The header is a fixed first line followed by the current day and meal.
                PrintLine(2, "2008")
                PrintLine(2, day)
                PrintLine(2, meal)
                ' The loops start at zero, so the file always holds 56 count lines, one for each
                ' of 8 by 7 slots. Row 0 and column 0 always write 0 with no foods under it.
                ' WriteLine writes each food's fields comma-separated, with the name quoted.
                For a = 0 To 7
                    For b = 0 To 6
                        PrintLine(2, dietmeal(a, b))

                        For c = 1 To dietmeal(a, b)
                            WriteLine(2, dietfood(0, a, b, c), dietfood(1, a, b, c), fapd(a, b, c), fped(a, b, c))
                        Next
                    Next
                Next
                ' The count written is one less than the number of local foods.
                PrintLine(2, nlocal - 1)
                For b = 1 To nlocal
                    rs2.MoveFirst()
                    Do While Not rs2.EOF
                        If rs2.Fields("code").Value = locals(b) Then
                            ' For each local food, 63 warn and value lines are written, taken from
                            ' nutan(0, a).
                            For a = 1 To 63

                                WriteLine(2, nutan(0, a).warn)
                                PrintLine(2, nutan(0, a).nutr)
                            Next
                            Exit Do
                        End If
                        rs2.MoveNext()
                    Loop
                Next
                For b = 1 To nlocal

                    rs2.MoveFirst()
                    Do While Not rs2.EOF
                        If rs2.Fields("code").Value = locals(b) Then
                            temp = CStr(rs2.Fields("fname").Value)
                            ' Padding with 54 spaces means both Mid calls always return a full 26
                            ' characters. A 30-character name, for example, gives its first 26
                            ' characters and then 4 characters plus 22 spaces. Characters beyond
                            ' the 52nd are dropped.
                            For a = 1 To 54
                                temp = temp & " "
                            Next
                            PrintLine(2, Mid(temp, 1, 26))
                            PrintLine(2, Mid(temp, 27, 26))
                            Exit Do
                        End If
                        rs2.MoveNext()
                    Loop
                Next
                cmd3.CommandText = "Select * from person where diet=" & diet
                Try
                    ' rs3 may not be open yet, so a failure to close it is ignored.
                    rs3.Close()
                Catch
                End Try
                rs3 = cmd3.Execute()
                ' Fields 1 to 8 of the person row are written, one per line, and field 0 is
                ' skipped.
                For a = 1 To 8

                    PrintLine(2, rs3.Fields(a).Value)
                Next

                FileClose(2)
            Catch ex As Exception
                ' The file is released first, so a later save can use number 2 again. The limit
                ' checks run only after a failure. They name the likely cause before falling back
                ' to the exception's own message.
                FileClose(2)
                If nlocal > 35 Then MsgBox("You have too many local foods (>35) used in this diet to be able to write a diet file.") : Exit Sub
                For a = 1 To 7
                    For b = 1 To 6
                        If dietmeal(a, b) > 20 Then MsgBox("One or more meals has exceeded the limit for foods (20)to write a diet file.") : Exit Sub
                    Next
                Next
                MsgBox(ex.Message)
            End Try
        End If
    End Sub
End Class
