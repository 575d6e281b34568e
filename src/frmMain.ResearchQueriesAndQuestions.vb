Option Compare Text
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the query page: 20 buttons, each calling sql(index 0–19), followed by 20 hidden spans
    ''' holding the SQL in the same order, so button a pairs with the a-th span.
    ''' </summary>
    Private Sub mnuSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSQL.Click
        Try
            ' Releases the questionnaire recordset if it is open. The error raised when it is not
            ' open is ignored.
            rs6.Close()
        Catch
        End Try
        Try
            cmd.CommandText = "select * from sqlinfo"
            rs.Close()
            rs = cmd.Execute
            an = "<TABLE CELLSPACING=0 WIDTH=50% ALIGN=left STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:0'>" & _
                "<TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD><U>Structured Query Language</u></td></tr>"
            ' This expects at least 20 rows in sqlinfo. Fewer rows make a field read at EOF throw,
            ' and the user then sees the "database needs to be opened" message.
            For a = 0 To 19
                an = an & "<TR ALIGN=LEFT><TD align=center><input type=button value='" & _
                rs.Fields("want").Value & "' onclick='sql(" & _
                a & ")' style='border:0;width:400;background-color:aliceblue;text-align:left'></TD></TR>"
                rs.MoveNext()
            Next
            an = an & "</table>"
            ' Rewinds so the second pass emits the SQL texts in the same row order as the buttons.
            rs.MoveFirst()
            For a = 0 To 19
                an = an & "<span style='visibility:hidden'>" & rs.Fields("sql").Value & "</span>"
                rs.MoveNext()
            Next
            an = an & "<span style='position:absolute;top:40;left:450;width:300'>Choose from the examples on the left to see the SQL for the query and alter as needed.</span>"
            ' The textarea id 'sql' is the element that mnuSavesql_Click reads and
            ' mnuOpensql_Click fills.
            an = an & "<textarea id='sql' wrap=virtual style='position:absolute;top:100;left:450;width:300;height:300'></textarea>"
            dowhat = "sql"
            WebBrowser1.Navigate(VB6.GetPath & "\blank.htm")
        Catch
            MsgBox("A database needs to be opened.")
        End Try
    End Sub

    Private Sub mnuCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCreate.Click
        Dim f As Integer, g As Integer
        ' Duplicate check across all slots 1..numtab*7. For example, numtab=2 compares slots 1–14
        ' pairwise, and any two different slots whose nun entries give the same nutrient name
        ' abort the build.
        For c = 1 To numtab
            For b = 1 + (c - 1) * 7 To c * 7
                For f = 1 To numtab
                    For g = 1 + (f - 1) * 7 To f * 7
                        If g <> b Then
                            If nn(nun(b)) = nn(nun(g)) Then
                                MsgBox("You can not have columns with the same name; all nutrients must be different")
                                Exit Sub
                            End If
                        End If
                    Next
                Next
            Next
        Next

        an = "<TABLE CELLSPACING=0 WIDTH=70% ALIGN=left STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>" & _
            "<TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD colspan=7><U>Create Database</u></td></tr>"
        an = an & "<tr><td colspan=7>The database will contain all the data from the people in this workspace. "
        an = an & "Nutrients added to it depend on the Setup-Analysis Tables in the Settings menu and are shown on the left. You can add any of the nutrients on the right by using the Ctl key while you click on them. Then use the 'Confirm' button.</td></tr>"
        ' Lays out the chosen nutrients seven per table row, one row per group of slots.
        For c = 1 To numtab
            an = an & "<tr>"
            For b = 1 + (c - 1) * 7 To c * 7
                an = an & "<td>" & nn(nun(b)) & "</td>"
            Next
            an = an & "</tr>"
        Next
        an = an & "</table>" & _
            "<select id='foodch' multiple  size=30 style='position:absolute;left:600;height:470;width:100;font-size:16;background-color:CornSilk'>"
        cmd.CommandText = "select distinct nn from nutsextra order by nn"
        rs.Close()
        rs = cmd.Execute
        ' Skips the first row of the sorted list, so the lowest-sorting nutrient name is never
        ' offered.
        rs.MoveNext()
        While Not rs.EOF
            an = an & "<option>" & rs.Fields("nn").Value & "</option>"
            rs.MoveNext()
        End While
        an = an & "</select>"
        dowhat = "createdb"
        WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
    End Sub

    ''' <summary>
    ''' Builds the questionnaire editor. The left list holds foods not yet assigned (q=0). Then 100
    ''' stacked lists follow, one per question 1..100, with only the first visible. The buttons and
    ''' the 'now' counter drive which list is shown.
    ''' </summary>
    Private Sub mnuQopen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuQopen.Click
        Try
            rs6.Close()
        Catch
        End Try
        Try
            rs6.Open("Select * From foods order by code", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            an = "<select name='foodch' size=30 style='height:470;width:340;font-size:12;background-color:CornSilk'>"
            While Not rs6.EOF
                If rs6.Fields("q").Value = 0 Then
                    an = an & "<option>" & rs6.Fields("food").Value & "</option>"
                End If
                rs6.movenext()
            End While
            an = an & "</select>"
            an = an & "<input type=button style='position:absolute;left:360;width:20;top:200' value='>>' onclick='qforward()'>"
            an = an & "<input type=button style='position:absolute;left:360;width:20;top:240' value='<<' onclick='qback()'>"
            an = an & "<input type=button style='position:absolute;left:710;width:20;top:0' value='>>' onclick='qnext()'>"
            an = an & "<input type=button style='position:absolute;left:390;width:20;top:0' value='<<' onclick='qprevious()'>"
            an = an & "<span id='now' style='position:absolute;left:360;width:20;top:150;text-align:right'>1</span>"

            ' The foods recordset is rescanned from the start for each of the 100 questions, and
            ' each food goes into the list whose number equals its q.
            For a = 1 To 100
                If a = 1 Then
                    an = an & "<select size=30 style='position:absolute;left:390;top:20;height:450;width:340;font-size:12;background-color:CornSilk'>"
                Else
                    an = an & "<select size=30 style='position:absolute;left:390;top:20;height:450;width:340;font-size:12;background-color:CornSilk;visibility:hidden'>"
                End If
                rs6.MoveFirst()
                While Not rs6.EOF
                    If rs6.Fields("q").Value = a Then
                        an = an & "<option>" & rs6.Fields("food").Value & "</option>"
                    End If
                    rs6.movenext()
                End While
                an = an & "</select>"
            Next
            rs6.Close()
            rs6.Open("Select * From quests", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            ' Question texts are taken in stored row order, so row a of quests is assumed to be
            ' question a. Fewer than 100 rows throws into the catch.
            For a = 1 To 100
                If a = 1 Then
                    an = an & "<input type=text maxlength=54 style='position:absolute;left:410;width:300;top:0' value='" & _
                    Replace(rs6.Fields("quest").Value & "", "'", "&#39;") & "'>"
                Else
                    an = an & "<input type=text maxlength=54 style='position:absolute;left:410;width:300;top:0;visibility:hidden' value='" & _
                    Replace(rs6.Fields("quest").Value & "", "'", "&#39;") & "'>"
                End If
                rs6.movenext()
            Next
            dowhat = "putquest"
            WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
        Catch
            MsgBox("A database needs to be opened.")
        End Try
    End Sub

    Private Sub mnuSavesql_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSavesql.Click
        Dim f As Integer
        Try
            ' Frees file number 2 in case an earlier save or open left it in use.
            FileClose(2)
        Catch
        End Try
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.Filter = "SQL files (*.sql)|*.sql"
        SaveFileDialog1.Title = "Save Query"
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' A dot before the last backslash belongs to a folder name, so it counts as no
            ' extension. "C:\my.data\query" has its dot at 6 and backslash at 11, so .sql is
            ' appended. "C:\q.txt" becomes "C:\q.sql".
            f = InStrRev(SaveFileDialog1.FileName, ".")
            If f < InStrRev(Replace(SaveFileDialog1.FileName, "/", "\"), "\") Then f = 0
            If f = 0 Then
                SaveFileDialog1.FileName = SaveFileDialog1.FileName & ".sql"
            Else
                SaveFileDialog1.FileName = Mid(SaveFileDialog1.FileName, 1, f - 1) & ".sql"
            End If
            Try
                FileOpen(2, SaveFileDialog1.FileName, OpenMode.Output, OpenAccess.Write)
                Print(2, WebBrowser1.Document.DomDocument.getElementById("sql").value)
                FileClose(2)
            Catch ex As Exception
                ' The file opened before the failing read is closed, so later saves can use number 2.
                FileClose(2)
                ' An error text containing "variable" is reported as a missing database, because
                ' the 'sql' textarea only exists once the query page has loaded.
                If InStr(ex.Message, "variable") > 0 Then
                    MsgBox("You must open a database first.")
                Else
                    MsgBox(ex.Message)
                End If
            End Try
        End If
    End Sub

    Private Sub mnuOpensql_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpensql.Click
        Try
            FileClose(2)
        Catch
        End Try
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "SQL files (*.sql)|*.sql"
        OpenFileDialog1.Title = "Open Query"
        If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Try
                an = ""
                FileOpen(2, OpenFileDialog1.FileName, OpenMode.Input, OpenAccess.Read)
                While Not EOF(2)
                    ' Each line is rejoined with vbCrLf, so the loaded text always ends with one
                    ' extra line break.
                    an = an & LineInput(2) & vbCrLf
                End While
                FileClose(2)
                WebBrowser1.Document.DomDocument.getElementById("sql").value = an
            Catch ex As Exception
                If InStr(ex.Message, "variable") > 0 Then
                    MsgBox("You must open a database first.")
                Else
                    MsgBox(ex.Message)
                End If
            End Try
        End If
    End Sub

    Private Sub mnuOpendb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpendb.Click
        Try
            ' Any previous connection is closed first, so cancelling the dialog leaves no database
            ' open.
            cn6.Close()
        Catch
        End Try
        Try
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Filter = "Access database files (*.mdb)|*.mdb"
            OpenFileDialog1.Title = "Open Database"
            If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                cn6.Provider = "Microsoft.Jet.OLEDB.4.0"
                ' Opens the chosen .mdb through the Jet 4.0 OLE DB provider and binds cmd6 to the
                ' same connection.
                cn6.Open("Data Source=" & OpenFileDialog1.FileName)
                cmd6.ActiveConnection = cn6
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub mnuQtype_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuQtype.Click
        Try
            rs6.Close()
        Catch
        End Try
        Try
            rs6.Open("Select * From quests", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            an = "<TABLE CELLSPACING=0 WIDTH=100% ALIGN=center STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:0'>" & _
                "<TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD colspan=4><U>Type of Question</u></td></tr>"
            ' Each question gets three radio buttons sharing the name a, so only one type per
            ' question can be chosen. The button whose position matches calc (0, 1 or 2) starts
            ' checked.
            For a = 1 To 100
                an = an & "<tr align=center><td>" & rs6.Fields("quest").Value & "</td><td><input name='" & _
                    a & "' type=radio "
                If rs6.Fields("calc").Value = 0 Then
                    an = an & "checked"
                End If
                an = an & "> N M F 1 2 3 4 5 6 7</td><td><input name='" & a & "' type=radio "
                If rs6.Fields("calc").Value = 1 Then
                    an = an & "checked"
                End If
                an = an & "> per day: N 1 2 3 4 5 6</td><td><input name='" & a & "' type=radio "
                If rs6.Fields("calc").Value = 2 Then
                    an = an & "checked"
                End If
                an = an & "> amount/week ______</td></tr>"
                rs6.movenext()
            Next
            an = an & "</table>"
            dowhat = "typequest"
            WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
        Catch ex As Exception
            MsgBox("A database needs to be opened.")
        End Try
    End Sub

    ''' <summary>
    ''' at(0,q) holds total recorded weight per question, at(1,q) the mean portion weight (wt/ct)
    ''' and at(2,q) the current nutrient's weight-averaged value.
    ''' </summary>
    Private Sub mnuPortions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPortions.Click
        Try
            Dim at(,) As Single, ts() As String
            ReDim at(2, 100), ts(63)
            an = "select quests.numbq,sum(diets.weight) as wt,count(diets.weight) as ct,wt/ct as pwt from diets,foods,quests where diets.numb=foods.numb and foods.q=quests.numbq group by quests.numbq"
            Try
                rs6.Close()
            Catch
            End Try
            rs6.Open(an, cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            While Not rs6.EOF
                Try
                    ' Fields(1) is wt and Fields(3) is pwt. A numbq outside 0..100 makes the index
                    ' fail, and that row is silently skipped.
                    at(0, rs6.Fields("numbq").Value) = rs6.Fields(1).Value
                    at(1, rs6.Fields("numbq").Value) = rs6.Fields(3).Value
                Catch
                End Try
                rs6.MoveNext()
            End While
            rs6.Close()
            rs6.Open("select * from quests", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            ' Every quests column from index 6 onward is treated as a nutrient column. ts holds at
            ' most 64 fields.
            n = rs6.Fields.Count - 1
            For a = 6 To n
                ts(a) = rs6.Fields(a).Name
            Next
            ' Writes positionally into the first 100 quests rows. Questions with no diet entries
            ' get 0 for both weights, and fact is reset to 1.
            For a = 1 To 100
                rs6.Fields("totwt").Value = at(0, a)
                rs6.Fields("porwt").Value = at(1, a)
                rs6.Fields("fact").Value = 1
                rs6.Update()
                rs6.MoveNext()
            Next
            ' For each nutrient, sum(weight × nutrient) divided by the question's total weight
            ' gives a weight-averaged value. For example, 100 g at 2 and 300 g at 4 give 1400/400
            ' = 3.5.
            For a = 6 To n
                For b = 1 To 100
                    ' Clears the previous nutrient's results, so questions without diet rows store
                    ' 0 instead of a stale value.
                    at(2, b) = 0
                Next
                rs6.Close()
                ' The column name comes from quests but is read from foods, so both tables must
                ' share the same nutrient column names.
                an = "select quests.numbq,sum(diets.weight*foods." & ts(a) & ") as en from diets,foods,quests where diets.numb=foods.numb and foods.q=quests.numbq group by quests.numbq"
                rs6.Open(an, cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                While Not rs6.EOF
                    Try
                        at(2, rs6.Fields("numbq").Value) = rs6.Fields(1).Value / at(0, rs6.Fields("numbq").Value)
                    Catch
                    End Try
                    rs6.MoveNext()
                End While
                rs6.Close()
                rs6.Open("select * from quests", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                For b = 1 To 100
                    ' Like the weights, the results are written by row position, with row b taken
                    ' as question b.
                    rs6.Fields(ts(a)).Value = at(2, b)
                    rs6.Update()
                    rs6.MoveNext()
                Next
            Next
            MsgBox("You can now enter data from questionnaires.")
        Catch
            ' Any failure here, such as no open connection or a missing quests or diets table,
            ' ends the whole calculation with this message.
            MsgBox("A database needs to be opened and a questionnaire designed first.")
        End Try
    End Sub
End Class
