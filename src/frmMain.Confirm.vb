Option Compare Text
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the work from the string dowhat, so one button saves whatever the current screen
    ''' holds. Values are read through late-bound DOM calls on the page in WebBrowser2, or in
    ''' WebBrowser1 for the sql and fdtables screens. A branch that points rs2 at another table
    ''' reopens it on "Select * From eaten" before leaving. The cook, fried, kinds, addlocal,
    ''' editlocal and fdtables branches rely on rs2 being that eaten recordset: they add rows with
    ''' diet, code and fname, or scan it from MoveFirst. The counters a, b, c, d and n are declared
    ''' outside this method and are shared across branches.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Select Case dowhat
            ' While WebBrowser1 is showing, a click only swaps to WebBrowser2 and starts Timer1. A
            ' click made once WebBrowser2 is showing calls doeditprods instead.
            Case "editprods"
                If WebBrowser1.Visible Then
                    WebBrowser1.Visible = False
                    WebBrowser2.Visible = True
                    Timer1.Enabled = True
                Else
                    doeditprods()
                End If


            ' Writes 96 rows (24 outer passes of 4) for the current diet and day. bit is set only
            ' when no row exists yet; then every row is added. Otherwise the existing rows are
            ' overwritten in recordset order.
            Case "cusact"
                Dim bit As Boolean
                Try
                    ' Closing first lets the Open below work whether or not rs2 was already open.
                    ' A failed close is ignored.
                    Try
                        rs2.Close()
                    Catch
                    End Try
                    rs2.Open("Select * From acts where diet=" & diet & " and day=" & day, cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    If rs2.EOF Then
                        bit = True

                    End If
                    ' n is both the span index and the stored mins value. It also steps once after
                    ' each inner loop, so hour a uses spans a*5 to a*5+3 and one span per hour is
                    ' passed over. For a=2 and b=3, n is 13.
                    n = 0
                    For a = 0 To 23
                        For b = 0 To 3
                            If bit Then
                                rs2.AddNew()
                            End If
                            rs2.Fields("diet").Value = diet
                            rs2.Fields("day").Value = day
                            rs2.Fields("mins").Value = n
                            ' level is the number at the start of the span's CSS height. Val turns
                            ' a height of "40px" into 40.
                            rs2.Fields("level").Value = Val(WebBrowser2.Document.DomDocument.getElementsByTagName("span")(n).style.height)
                            rs2.Update()
                            ' When overwriting, MoveNext steps to the next existing row. A new row
                            ' needs no move.
                            If Not bit Then
                                rs2.MoveNext()
                            End If
                            n = n + 1


                        Next
                        n = n + 1

                    Next

                    ' Reopening on eaten restores the recordset other branches expect. The
                    ' enclosing Try swallows every error, so a failure part way keeps the rows
                    ' already written and skips doinfo.
                    rs2.Close()
                    rs2.Open("Select * From eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    doinfo()
                Catch
                End Try

            ' Each of the 100 questions has three consecutive radio inputs, and the position of
            ' the checked one (0, 1 or 2) goes into calc. Question a+1 uses inputs a*3 to a*3+2,
            ' so question 5 reads inputs 12, 13 and 14. If none is checked, calc keeps its stored
            ' value.
            Case "typequest"
                For a = 0 To 99
                    ' rs6 is reopened on every pass, so each pass edits only the quests row whose
                    ' numbq equals a+1.
                    rs6.Close()
                    rs6.Open("Select * From quests where numbq=" + CStr(a + 1), cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    If WebBrowser2.Document.DomDocument.getElementsByTagName("input")(a * 3).checked = True Then
                        rs6.Fields("calc").Value = 0

                    End If
                    If WebBrowser2.Document.DomDocument.getElementsByTagName("input")(a * 3 + 1).checked = True Then
                        rs6.Fields("calc").Value = 1

                    End If
                    If WebBrowser2.Document.DomDocument.getElementsByTagName("input")(a * 3 + 2).checked = True Then
                        rs6.Fields("calc").Value = 2

                    End If

                    rs6.Update()
                Next
                doinfo()

            ' Pass c=0 handles only the first select. For c from 1 to 100, the text for question c
            ' comes from input c+3, so question 1 reads input 4. Every food listed in select c
            ' gets q set to c, which links list membership to a question number.
            Case "putquest"
                Me.Cursor = Cursors.WaitCursor
                For c = 0 To 100
                    If c > 0 Then
                        rs6.Close()
                        rs6.Open("Select * From quests where numbq=" + CStr(c), cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                        rs6.Fields("quest").Value = apostrophe(WebBrowser2.Document.DomDocument.getElementsByTagName("input")(c + 3).value)
                        rs6.Update()
                    End If
                    ' Each option's text is matched against foods.food, with single quotes doubled
                    ' for the SQL literal.
                    For b = 0 To WebBrowser2.Document.DomDocument.getElementsByTagName("select")(c).options.length - 1
                        rs6.Close()
                        rs6.Open("Select * From foods where food='" & Replace(WebBrowser2.Document.DomDocument.getElementsByTagName("select")(c).options(b).text, "'", "''") & "'", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                        rs6.Fields("q").Value = c
                        rs6.Update()
                    Next
                Next
                Me.Cursor = Cursors.Default
                doinfo()


            Case "createdb"
                Button2.Visible = False
                createdb()

            ' Runs the text of the page element with id sql through cmd6. The result is built into
            ' an as an HTML table: a header row of field names, then one row per record.
            Case "sql"
                cmd6.CommandText = WebBrowser1.Document.DomDocument.getElementById("sql").value
                Try
                    rs6 = cmd6.Execute

                    an = "<table>"
                    an = an + "<tr>"
                    For a = 0 To rs6.Fields.Count - 1
                        an = an + "<td>" + rs6.Fields(a).Name + "</td>"
                    Next
                    an = an + "</tr>"


                    Do While Not rs6.EOF
                        an = an + "<tr>"
                        For a = 0 To rs6.Fields.Count - 1
                            an = an & ("<td>" & rs6.Fields(a).Value & "</td>")
                        Next
                        an = an + "</tr>"
                        rs6.MoveNext()
                    Loop
                    an = an + "</table>"
                    ' Setting dowhat to sql2 makes the next click of this button take the sql2
                    ' branch, which returns to the query page.
                    dowhat = "sql2"
                    WebBrowser2.Navigate(Support.GetPath() + "\blank.htm")

                Catch ex As Exception
                    ' The error is classified only by its message text. A message containing
                    ' "connection" is reported as no open database; every other failure is
                    ' reported as bad syntax.
                    If InStr(ex.Message, "connection") > 0 Then
                        MsgBox("A database needs to be opened.")
                    Else
                        MsgBox("There is something wrong with the syntax of the SQL.")
                    End If

                End Try


            ' Leaves the result view: copy, print and save are disabled, WebBrowser1 is shown
            ' again and dowhat goes back to sql.
            Case "sql2"
                mnuCopy.Enabled = False
                mnuPrint.Enabled = False
                mnuSave.Enabled = False
                dowhat = "sql"
                WebBrowser2.Visible = False
                WebBrowser1.Visible = True


            ' Stores two selected indexes in n1 and n2, and the exch and fac numbers. Val makes
            ' non-numeric text 0, and a fac of 0 forces n2 to 0.
            Case "adfindset"
                n1 = WebBrowser2.Document.DomDocument.getElementById("n1").selectedIndex
                n2 = WebBrowser2.Document.DomDocument.getElementById("n2").selectedIndex
                exch = Val(WebBrowser2.Document.DomDocument.getElementById("exch").value)
                fac = Val(WebBrowser2.Document.DomDocument.getElementById("fac").value)
                If fac = 0 Then
                    n2 = 0
                End If
                doinfo()

            ' Returns to WebBrowser1, hides this button, sets dowhat to abbs and starts Timer2.
            Case "notesplus"
                WebBrowser2.Visible = False
                Button2.Visible = False

                WebBrowser1.Visible = True
                dowhat = "abbs"
                Timer2.Enabled = True


            ' Updates the existing person row of the current diet; no row is added here. n counts
            ' how many of age, weight, height and name were supplied. The row is saved either way,
            ' and a count under 4 then triggers the warning.
            Case "person"
                Dim st As String
                Dim stout As String
                Dim ch As String
                n = 0
                rs2.Close()
                rs2.Open("Select * From person where diet=" & diet, cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                ' A selectedIndex of -1 means nothing is chosen, and then neither agesex nor
                ' getdrvs is touched.
                If WebBrowser2.Document.DomDocument.getElementById("agesex").selectedIndex <> -1 Then
                    rs2.Fields("agesex").Value = WebBrowser2.Document.DomDocument.getElementById("agesex").selectedIndex()
                    getdrvs(WebBrowser2.Document.DomDocument.getElementById("agesex").selectedIndex)
                End If
                ' Age is written only when Val gives a nonzero number, and weight and height only
                ' when it is positive. Blank or non-numeric text therefore keeps the stored value.
                If Val(WebBrowser2.Document.DomDocument.getElementById("age").value) <> 0 Then
                    rs2.Fields("age").Value = WebBrowser2.Document.DomDocument.getElementById("age").value
                    n = n + 1
                End If
                ' sex is taken from the element's innerHTML rather than a value property, and it
                ' is always written.
                rs2.Fields("sex").Value = WebBrowser2.Document.DomDocument.getElementById("sex").innerHTML
                If Val(WebBrowser2.Document.DomDocument.getElementById("wt").value) > 0 Then
                    rs2.Fields("wt").Value = WebBrowser2.Document.DomDocument.getElementById("wt").value
                    n = n + 1
                End If
                If Val(WebBrowser2.Document.DomDocument.getElementById("ht").value) > 0 Then
                    rs2.Fields("ht").Value = WebBrowser2.Document.DomDocument.getElementById("ht").value
                    n = n + 1
                End If
                If WebBrowser2.Document.DomDocument.getElementById("name").value <> "" Then
                    rs2.Fields("name").Value = WebBrowser2.Document.DomDocument.getElementById("name").value
                    n = n + 1
                End If

                st = WebBrowser2.Document.DomDocument.getElementById("address").value

                ' Flattens multi-line text to one line: CR becomes a space and LF is dropped. So
                ' "a", CR, LF, "b" is stored as "a b", and empty text stores an empty string.
                stout = ""
                For a = 1 To Len(st)
                    ch = Mid(st, a, 1)
                    If Asc(ch) = 13 Then
                        ch = " "
                    End If
                    If Asc(ch) = 10 Then
                        ch = ""
                    End If
                    stout = stout + ch
                Next
                rs2.Fields("address").Value = stout

                ' The comments box goes through the same flattening as the address.
                st = WebBrowser2.Document.DomDocument.getElementById("comments").value

                stout = ""
                For a = 1 To Len(st)
                    ch = Mid(st, a, 1)
                    If Asc(ch) = 13 Then
                        ch = " "
                    End If
                    If Asc(ch) = 10 Then
                        ch = ""
                    End If
                    stout = stout + ch
                Next
                rs2.Fields("comments").Value = stout


                rs2.Update()
                rs2.Close()
                rs2.Open("Select * from eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                ' n is at most 4. Supplying only name and age gives 2, so the message appears.
                If n < 4 Then
                    MsgBox("There was some data missing so you may wish to check this again.")
                End If
                doinfo()

            ' Deletes all acts rows for the current diet and day, then adds 288 rows with mins 0
            ' to 287. Each level is the numeric content of the SPAN at the same index. After a
            ' successful run there are exactly 288 rows, whatever existed before.
            Case "activity"

                rs2.Close()
                cn2.Execute("delete * From acts where diet=" & diet & " and day=" & day)
                rs2.Open("Select * from acts", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                For a = 0 To 287
                    rs2.AddNew()
                    rs2.Fields("diet").Value = diet
                    rs2.Fields("day").Value = day
                    rs2.Fields("mins").Value = a


                    rs2.Fields("level").Value = Val(WebBrowser2.Document.DomDocument.getElementsByTagName("SPAN")(a).innerHTML)


                    rs2.Update()
                Next
                rs2.Close()
                rs2.Open("Select * from eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                doinfo()

            ' Saves the recipe header, its ingredient rows and its altered values through cn4. The
            ' whole body is one Try, so any failure shows the no-ingredients message. The
            ' confirmation page is then loaded either way.
            Case "cook"
                Try
                    If WebBrowser2.Document.DomDocument.f.recipename.value = "" Then
                        MsgBox("Please name the recipe.")
                        Exit Sub
                    End If
                    Try
                        rs4.Close()
                    Catch
                    End Try
                    ' recipeno 0 means a new recipe. It takes one more than the highest r, or 1
                    ' when that query fails, for example on an empty table.
                    If recipeno = 0 Then
                        Try
                            rs4.Open("Select max(r) From recipes", cn4, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                            recipeno = rs4.Fields(0).Value + 1
                        Catch
                            recipeno = 1
                        End Try
                        rs4.Close()
                    End If
                    rs4.Open("Select * From recipes where r=" & recipeno, cn4, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    ' An existing recipe saved under a different name gets a fresh number, so the
                    ' old recipe stays as it was. If recipes reach r=12 and recipe 5 is renamed,
                    ' recipeno becomes 13 and the select below finds no row, which leads to
                    ' AddNew.
                    If Not rs4.EOF Then
                        If WebBrowser2.Document.DomDocument.f.recipename.value <> rs4.Fields("recname").Value Then

                            Try
                                rs4.Close()
                                rs4.Open("Select max(r) From recipes", cn4, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                                recipeno = rs4.Fields(0).Value + 1
                            Catch
                                recipeno = 1
                            End Try
                            rs4.Close()
                            rs4.Open("Select * From recipes where r=" & recipeno, cn4, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                        End If
                    End If
                    ' For an existing row only water and the instructions change; recname stays.
                    ' For a new row, r, name, instructions and water are all filled. In both cases
                    ' water falls back to 100 when reading INPUT(1) fails.
                    If Not rs4.EOF Then
                        Try
                            rs4.Fields("water").Value = Val(WebBrowser2.Document.DomDocument.getElementsByTagName("INPUT")(1).value)
                        Catch
                            rs4.Fields("water").Value = 100
                        End Try
                        rs4.Fields("cook").Value = apostrophe(WebBrowser2.Document.DomDocument.f.instr.value)
                        rs4.Update()
                    Else
                        rs4.AddNew()
                        rs4.Fields("r").Value = recipeno
                        ' recipename is set only on this new-row path.
                        recipename = apostrophe(WebBrowser2.Document.DomDocument.f.recipename.value)
                        rs4.Fields("recname").Value = recipename
                        rs4.Fields("cook").Value = apostrophe(WebBrowser2.Document.DomDocument.f.instr.value)
                        Try
                            rs4.Fields("water").Value = Val(WebBrowser2.Document.DomDocument.getElementsByTagName("INPUT")(1).value)
                        Catch
                            rs4.Fields("water").Value = 100
                        End Try

                        rs4.Update()
                    End If
                    ' The ingredient list is rebuilt from scratch. The old recs rows for this
                    ' recipe are deleted, then each eaten row with diet -1 is copied as code,
                    ' amount and name. This needs rs2 open on eaten.
                    rs4.Close()
                    cn4.Execute("delete * From recs where r=" & recipeno)
                    rs4.Open("Select * From recs", cn4, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    rs2.MoveFirst()
                    Do While Not rs2.EOF
                        If rs2.Fields("diet").Value = -1 Then
                            rs4.AddNew()
                            rs4.Fields("r").Value = recipeno
                            rs4.Fields("c").Value = rs2.Fields("code").Value
                            rs4.Fields("w").Value = rs2.Fields("amt").Value
                            rs4.Fields("cn").Value = rs2.Fields("fname").Value
                            rs4.Update()
                        End If
                        rs2.MoveNext()
                    Loop
                    rs4.Close()
                    ' alters is rebuilt the same way. Inputs from index 2 onward whose id equals
                    ' one of nn(1) to nn(46) store m as that position b and p as the input's
                    ' value.
                    cn4.Execute("delete * From alters where r=" & recipeno)
                    rs4.Open("Select * From alters", cn4, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                    If WebBrowser2.Document.DomDocument.getElementsByTagName("INPUT").length > 1 Then
                        For a = 2 To WebBrowser2.Document.DomDocument.getElementsByTagName("INPUT").length - 1
                            For b = 1 To 46
                                If WebBrowser2.Document.DomDocument.getElementsByTagName("INPUT")(a).id = nn(b) Then
                                    rs4.AddNew()
                                    rs4.Fields("r").Value = recipeno
                                    rs4.Fields("m").Value = b
                                    rs4.Fields("p").Value = WebBrowser2.Document.DomDocument.getElementsByTagName("INPUT")(a).value
                                    rs4.Update()
                                    ' Setting b to 46 ends the inner For after this pass, so each
                                    ' input adds at most one row.
                                    b = 46
                                End If
                            Next
                        Next
                    End If
                    rs4.Close()
                Catch

                    MsgBox("There are no ingredients.")
                End Try
                ' an and dowhat are set before the blank page is loaded, the same pattern the sql
                ' and label branches use.
                an = "You can now use the recipe from the View, Recipes menu."

                dowhat = "infonextstep"
                WebBrowser2.Navigate(Support.GetPath() + "\blank.htm")


            ' Keeps the inner HTML of tableout in an and switches dowhat to analysis before the
            ' blank page is loaded.
            Case "label"
                an = WebBrowser2.Document.DomDocument.getElementById("tableout").innerHTML
                dowhat = "analysis"
                WebBrowser2.Navigate(Support.GetPath() + "\blank.htm")


            ' The checked radio among the nine named r sets numtab from 1 to 9. If several are
            ' checked the last wins; if none is, numtab keeps its earlier value. Each of the
            ' numtab groups has seven selects, with ids 1 to numtab*7.
            Case "setup"

                For a = 0 To 8
                    If WebBrowser2.Document.DomDocument.getElementsByName("r")(a).checked = True Then
                        numtab = a + 1
                    End If
                Next
                For a = 1 To numtab
                    For b = 1 To 7
                        ' Entry (a-1)*7+b stores the select's choice counted from 1. For a=2 and
                        ' b=3 this fills nun(10) from element id 10, and a selectedIndex of 4
                        ' stores 5.
                        nun(((a - 1) * 7) + b) = WebBrowser2.Document.DomDocument.getElementById(((a - 1) * 7) + b).selectedIndex + 1
                    Next
                Next
                rs2.Close()
                ' nutorder is emptied and refilled with numtab*7 rows in nun order. Entries of nun
                ' beyond that count are not written.
                cn2.Execute("delete * from nutorder")
                rs2.Open("Select * From nutorder", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                For a = 1 To numtab * 7
                    rs2.AddNew()
                    rs2.Fields("field1").Value = nun(a)
                    rs2.Update()

                Next
                rs2.Close()
                rs2.Open("Select * From eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                doinfo()

            ' Creates a local food (diet -2) whose values come from nutan for the fried item
            ' picked in the list. The three fat figures read from the page replace slots 3, 25 and
            ' 20, and every value is flagged "R".
            Case "fried"
                Dim satFat As Single
                Dim monoFat As Single
                Dim polyFat As Single
                Dim foodName As String
                Dim friedNum As Integer
                Dim newCode As Integer
                ' Any failure reading these four elements is reported as no fried food having been
                ' created, and the branch stops.
                Try
                    satFat = Val(WebBrowser2.Document.DomDocument.getElementById("sat").innerHTML)
                    monoFat = Val(WebBrowser2.Document.DomDocument.getElementById("mono").innerHTML)
                    polyFat = Val(WebBrowser2.Document.DomDocument.getElementById("pufa").innerHTML)
                    foodName = apostrophe(WebBrowser2.Document.DomDocument.getElementById("name").value)
                Catch
                    MsgBox("You must create a fried food first.")
                    Exit Sub
                End Try

                ' Row ids are the list position plus one, so the first option reads id 1. The
                ' anum0 field of that row supplies friedNum.
                cmd.CommandText = "select * from fried where id=" & (WebBrowser2.Document.DomDocument.getElementById("fried").selectedIndex + 1)
                rs.Close()
                rs = cmd.Execute
                friedNum = rs.Fields("anum0").Value

                Try
                    rs3.Close()
                Catch
                End Try
                ' A new local code is one more than the highest diet -2 code, or 1 when the query
                ' fails, for example when no local foods exist yet.
                Try
                    cmd3.CommandText = "select max(code) from eaten where diet=-2"
                    rs3 = cmd3.Execute
                    newCode = rs3.Fields(0).Value + 1
                Catch
                    newCode = 1
                End Try

                ' The name is checked after apostrophe has processed it. An existing local food
                ' with the same name stops the save before anything is written.
                cmd3.CommandText = ("select fname from eaten where diet=-2 and fname='" + foodName + "'")

                Try
                    rs3.Close()
                Catch
                End Try
                rs3 = cmd3.Execute
                If Not rs3.EOF Then
                    MsgBox("You already have food stored locally with this name.")
                    Exit Sub
                End If
                ' The eaten row is written first. Then rs2 moves to nut for the 63 value rows,
                ' which are keyed by the same code.
                rs2.AddNew()
                rs2.Fields("diet").Value = -2
                rs2.Fields("code").Value = newCode
                rs2.Fields("fname").Value = foodName
                rs2.Update()
                rs2.MoveFirst()
                rs2.Close()
                rs2.Open("Select * from nut", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                ' tot is cleared first so each slot ends up equal to its nutan value, not added to
                ' whatever an earlier branch left there.
                For a = 1 To 63
                    tot(a) = 0
                Next

                For a = 1 To 63

                    tot(a) = tot(a) + nutan(friedNum, a).nutr
                Next
                tot(3) = satFat
                tot(25) = monoFat
                tot(20) = polyFat
                For a = 1 To 63
                    rs2.AddNew()
                    rs2.Fields("code").Value = newCode
                    rs2.Fields("nn").Value = nn(a)
                    rs2.Fields("nutr").Value = tot(a)
                    rs2.Fields("warn").Value = "R"
                    rs2.Update()
                Next
                rs2.Close()
                rs2.Open("Select * from eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                ' The new code is shown padded with zeros to four characters and selected, so code
                ' 7 appears as 0007. The same padding follows every branch that adds a local food.
                TextBox1.Text = newCode
                Do While Len(TextBox1.Text) < 4
                    TextBox1.Text = "0" + TextBox1.Text
                Loop
                TextBox1.SelectAll()
                TextBox1.Focus()

                doinfo()


            ' As with editprods, a click while WebBrowser1 is showing only swaps browsers and
            ' starts Timer1. The save runs on a later click, once WebBrowser2 is visible.
            Case "kinds"
                Dim warnFlags(63) As String
                Dim newCode As Integer
                If WebBrowser2.Visible Then
                    For a = 1 To 63
                        tot(a) = 0
                    Next
                    n = 0
                    ' Slot a is read from the element whose id is nn(a) without trailing spaces. A
                    ' missing element throws, leaving 0 flagged N. A found element is flagged P
                    ' and counts toward n. Index 0 of warnFlags is never used.
                    For a = 1 To 63
                        warnFlags(a) = "N"
                        Try
                            tot(a) = Val(WebBrowser2.Document.DomDocument.getElementById(RTrim(nn(a))).innerHTML)
                            warnFlags(a) = "P"
                            n = n + 1
                        Catch
                        End Try

                    Next
                    ' n = 0 means not one element matched, so nothing is stored.
                    If n = 0 Then
                        MsgBox("You either have not chosen a product or the product has no nutrient analyses.")
                        Exit Sub
                    End If
                    Try
                        rs3.Close()

                    Catch
                    End Try
                    Try
                        cmd3.CommandText = "select max(code) from eaten where diet=-2"
                        rs3 = cmd3.Execute
                        newCode = rs3.Fields(0).Value + 1
                    Catch
                        newCode = 1
                    End Try

                    ' The name comes from innerHTML and has its single quotes doubled only for
                    ' this query. fname later stores the raw text.
                    cmd3.CommandText = ("select fname from eaten where diet=-2 and fname='" & Replace(WebBrowser2.Document.DomDocument.getElementById("name").innerHTML, "'", "''") & "'")

                    Try
                        rs3.Close()
                    Catch
                    End Try
                    rs3 = cmd3.Execute
                    If Not rs3.EOF Then
                        MsgBox("You already have food stored locally with this name.")
                        Exit Sub
                    End If
                    rs2.AddNew()
                    rs2.Fields("diet").Value = -2
                    rs2.Fields("code").Value = newCode
                    rs2.Fields("fname").Value = WebBrowser2.Document.DomDocument.getElementById("name").innerHTML
                    rs2.Update()
                    rs2.MoveFirst()
                    rs2.Close()
                    rs2.Open("Select * from nut", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    For a = 1 To 63
                        rs2.AddNew()
                        rs2.Fields("code").Value = newCode
                        rs2.Fields("nn").Value = nn(a)
                        rs2.Fields("nutr").Value = tot(a)
                        rs2.Fields("warn").Value = warnFlags(a)
                        rs2.Update()
                    Next
                    rs2.Close()
                    rs2.Open("Select * from eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    TextBox1.Text = newCode
                    Do While Len(TextBox1.Text) < 4
                        TextBox1.Text = "0" + TextBox1.Text
                    Loop
                    TextBox1.SelectAll()
                    TextBox1.Focus()

                    doinfo()
                Else
                    WebBrowser1.Visible = False
                    WebBrowser2.Visible = True
                    Timer1.Enabled = True
                End If

            ' Overwrites the first 14 report rows in recordset order, with page index a matched to
            ' the a-th row. Both checkbox groups store 1 or 0. The two selects map positions 0 to
            ' 3 onto 60, 70, 80, 90 and onto 110, 120, 130, 140, so position 2 stores 80 and 130.
            Case "reportset"
                rs2.Close()
                rs2.Open("Select * From report", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                For a = 0 To 13
                    If WebBrowser2.Document.DomDocument.getElementsByName("ch1")(a).checked = "true" Then
                        rs2.Fields("l").Value = 1
                    Else
                        rs2.Fields("l").Value = 0
                    End If
                    If WebBrowser2.Document.DomDocument.getElementsByName("ch2")(a).checked = "true" Then
                        rs2.Fields("r").Value = 1
                    Else
                        rs2.Fields("r").Value = 0
                    End If
                    ' A selectedIndex outside 0 to 3 matches no case and leaves lp, or rp below,
                    ' unchanged.
                    Select Case WebBrowser2.Document.DomDocument.getElementsByName("op1")(a).selectedIndex
                        Case 0
                            rs2.Fields("lp").Value = 60
                        Case 1
                            rs2.Fields("lp").Value = 70
                        Case 2
                            rs2.Fields("lp").Value = 80
                        Case 3
                            rs2.Fields("lp").Value = 90
                    End Select
                    Select Case WebBrowser2.Document.DomDocument.getElementsByName("op2")(a).selectedIndex
                        Case 0
                            rs2.Fields("rp").Value = 110
                        Case 1
                            rs2.Fields("rp").Value = 120
                        Case 2
                            rs2.Fields("rp").Value = 130
                        Case 3
                            rs2.Fields("rp").Value = 140
                    End Select
                    rs2.Fields("t").Value = WebBrowser2.Document.DomDocument.getElementsByName("tx1")(a).value
                    rs2.Fields("t2").Value = WebBrowser2.Document.DomDocument.getElementsByName("tx2")(a).value
                    ' ord goes through Val, so blank or non-numeric text stores 0.
                    rs2.Fields("ord").Value = Val(WebBrowser2.Document.DomDocument.getElementsByName("tx3")(a).value)
                    rs2.Update()
                    rs2.MoveNext()
                Next
                rs2.Close()
                rs2.Open("Select * From eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                doinfo()


            ' Creates a local food (diet -2) from the page's name box and its 63 value boxes named
            ' n, each paired with a flag box named w.
            Case "addlocal"
                Dim newCode As Integer
                Dim foodName As String

                Try
                    rs3.Close()
                Catch
                End Try
                Try
                    cmd3.CommandText = "select max(code) from eaten where diet=-2"
                    rs3 = cmd3.Execute
                    newCode = rs3.Fields(0).Value + 1
                Catch ex As Exception
                    newCode = 1
                    ' An error message containing "closed" means no worksheet is open, and the
                    ' save stops. Any other failure just starts the code at 1.
                    If InStr(ex.Message, "closed") > 0 Then
                        MsgBox("You must have a worksheet open.")
                        Exit Sub
                    End If
                End Try


                foodName = apostrophe(WebBrowser2.Document.DomDocument.getElementById("fdname").value)
                If foodName = "" Then
                    MsgBox("The food must have a name.")

                    Exit Sub
                End If
                cmd3.CommandText = ("select fname from eaten where diet=-2 and fname='" + foodName + "'")
                Try
                    rs3.Close()
                Catch
                End Try
                rs3 = cmd3.Execute
                If Not rs3.EOF Then
                    MsgBox("You already have food stored locally with this name.")

                    Exit Sub
                End If
                rs2.AddNew()
                rs2.Fields("diet").Value = -2
                rs2.Fields("code").Value = newCode
                rs2.Fields("fname").Value = foodName
                rs2.Update()
                rs2.MoveFirst()
                rs2.Close()
                rs2.Open("Select * from nut", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                For a = 1 To 63
                    rs2.AddNew()
                    rs2.Fields("code").Value = newCode
                    rs2.Fields("nn").Value = nn(a)
                    ' A blank value box stores 0 flagged N. A filled box stores Val of its text,
                    ' and a blank flag box beside it stores a single space rather than an empty
                    ' string.
                    If WebBrowser2.Document.DomDocument.getElementsByName("n")(a - 1).value = "" Then
                        rs2.Fields("nutr").Value = 0
                        rs2.Fields("warn").Value = "N"
                    Else

                        rs2.Fields("nutr").Value = Val(WebBrowser2.Document.DomDocument.getElementsByName("n")(a - 1).value)
                        If WebBrowser2.Document.DomDocument.getElementsByName("w")(a - 1).value = "" Then
                            rs2.Fields("warn").Value = " "
                        Else
                            rs2.Fields("warn").Value = WebBrowser2.Document.DomDocument.getElementsByName("w")(a - 1).value
                        End If
                    End If
                    rs2.Update()
                Next
                rs2.Close()
                rs2.Open("Select * from eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                TextBox1.Text = newCode
                Do While Len(TextBox1.Text) < 4
                    TextBox1.Text = "0" + TextBox1.Text
                Loop
                TextBox1.SelectAll()
                TextBox1.Focus()

                doinfo()

            ' Timer1 is stopped first. If the name box differs from the food picked in foodch, the
            ' entry is saved as a new local food exactly as addlocal does. Otherwise the picked
            ' food's existing values are overwritten.
            Case "editlocal"
                Dim newCode As Integer
                Dim foodName As String
                Timer1.Enabled = False
                ' Option Compare Text makes this comparison ignore case, so changing only letter
                ' case counts as the same name and updates in place.
                If WebBrowser2.Document.DomDocument.getElementById("foodch").options(WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex).text <> WebBrowser2.Document.DomDocument.getElementById("fdname").value Then

                    Try
                        rs3.Close()
                    Catch
                    End Try
                    Try
                        cmd3.CommandText = "select max(code) from eaten where diet=-2"
                        rs3 = cmd3.Execute
                        newCode = rs3.Fields(0).Value + 1
                    Catch ex As Exception
                        newCode = 1
                        If InStr(ex.Message, "closed") > 0 Then
                            MsgBox("You must have a worksheet open.")
                            Exit Sub
                        End If
                    End Try


                    foodName = apostrophe(WebBrowser2.Document.DomDocument.getElementById("fdname").value)
                    If foodName = "" Then
                        MsgBox("The food must have a name.")

                        Exit Sub
                    End If
                    cmd3.CommandText = ("select fname from eaten where diet=-2 and fname='" + foodName + "'")
                    Try
                        rs3.Close()
                    Catch
                    End Try
                    rs3 = cmd3.Execute
                    If Not rs3.EOF Then
                        MsgBox("You already have food stored locally with this name.")

                        Exit Sub
                    End If
                    rs2.AddNew()
                    rs2.Fields("diet").Value = -2
                    rs2.Fields("code").Value = newCode
                    rs2.Fields("fname").Value = foodName
                    rs2.Update()
                    rs2.MoveFirst()
                    rs2.Close()
                    rs2.Open("Select * from nut", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    For a = 1 To 63
                        rs2.AddNew()
                        rs2.Fields("code").Value = newCode
                        rs2.Fields("nn").Value = nn(a)
                        If WebBrowser2.Document.DomDocument.getElementsByName("n")(a - 1).value = "" Then
                            rs2.Fields("nutr").Value = 0
                            rs2.Fields("warn").Value = "N"
                        Else

                            rs2.Fields("nutr").Value = Val(WebBrowser2.Document.DomDocument.getElementsByName("n")(a - 1).value)
                            If WebBrowser2.Document.DomDocument.getElementsByName("w")(a - 1).value = "" Then
                                rs2.Fields("warn").Value = " "
                            Else
                                rs2.Fields("warn").Value = WebBrowser2.Document.DomDocument.getElementsByName("w")(a - 1).value
                            End If
                        End If
                        rs2.Update()
                    Next
                    rs2.Close()
                    rs2.Open("Select * from eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    TextBox1.Text = newCode
                    Do While Len(TextBox1.Text) < 4
                        TextBox1.Text = "0" + TextBox1.Text
                    Loop
                    TextBox1.SelectAll()
                    TextBox1.Focus()

                    doinfo()
                Else
                    rs2.Close()
                    ' findcode turns the list position into the food's code. Its nut rows are
                    ' overwritten in recordset order: the a-th row read receives nn(a) and the
                    ' a-th page value.
                    rs2.Open("Select * from nut where code=" + CStr(findcode(WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex)), cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    For a = 1 To 63
                        rs2.Fields("nn").Value = nn(a)
                        If WebBrowser2.Document.DomDocument.getElementsByName("n")(a - 1).value = "" Then
                            rs2.Fields("nutr").Value = 0
                            rs2.Fields("warn").Value = "N"
                        Else

                            rs2.Fields("nutr").Value = Val(WebBrowser2.Document.DomDocument.getElementsByName("n")(a - 1).value)
                            If WebBrowser2.Document.DomDocument.getElementsByName("w")(a - 1).value = "" Then
                                rs2.Fields("warn").Value = " "
                            Else
                                rs2.Fields("warn").Value = WebBrowser2.Document.DomDocument.getElementsByName("w")(a - 1).value
                            End If
                        End If
                        rs2.Update()
                        rs2.MoveNext()
                    Next
                    rs2.Close()
                    rs2.Open("Select * from eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                    doinfo()
                End If
            ' Writes each of the 63 checkbox, min and max triples into the ficomp rows in
            ' recordset order. fibycomp is then set True when at least one checkbox is ticked.
            Case "findcomp"
                rs2.Close()
                rs2.Open("Select * from ficomp", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                For a = 1 To 63
                    rs2.Fields("sel").Value = WebBrowser2.Document.DomDocument.getElementsByName("sel")(a - 1).checked
                    ' Val turns blank bounds into 0.
                    rs2.Fields("min").Value = Val(WebBrowser2.Document.DomDocument.getElementsByName("min")(a - 1).value)
                    rs2.Fields("max").Value = Val(WebBrowser2.Document.DomDocument.getElementsByName("max")(a - 1).value)

                    rs2.Update()
                    rs2.MoveNext()
                Next
                rs2.Close()
                rs2.Open("Select * from eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                n = 0

                For a = 1 To 63
                    If WebBrowser2.Document.DomDocument.getElementsByName("sel")(a - 1).checked = True Then
                        n = n + 1
                    End If
                Next
                If n > 0 Then
                    fibycomp = True
                Else
                    fibycomp = False
                End If
                doinfo()

            ' Creates a named set of 63 amounts: one rda row with the next id, and rdanums rows
            ' keyed by that id with n from 0 to 62 in page order.
            Case "addrda"
                Dim rdaId As Integer
                Try
                    rs3.Close()
                Catch
                End Try
                Try
                    cmd3.CommandText = "select max(id) from rda"
                    rs3 = cmd3.Execute
                    rdaId = rs3.Fields(0).Value + 1
                Catch ex As Exception
                    rdaId = 0
                    If InStr(ex.Message, "closed") > 0 Then
                        MsgBox("You must have a worksheet open.")
                        Exit Sub
                    End If
                End Try

                If WebBrowser2.Document.DomDocument.getElementById("name").value = "" Then
                    MsgBox("Please enter a name for this RDA.")
                    Exit Sub
                End If

                rs2.Close()
                rs2.Open("Select * from rda", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                rs2.AddNew()
                rs2.Fields("id").Value = rdaId
                rs2.Fields("rdaname").Value = WebBrowser2.Document.DomDocument.getElementById("name").value
                rs2.Update()
                rs2.Close()
                rs2.Open("Select * from rdanums", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                For a = 1 To 63
                    rs2.AddNew()
                    rs2.Fields("id").Value = rdaId
                    rs2.Fields("amt").Value = Val(WebBrowser2.Document.DomDocument.getElementsByName("rda")(a - 1).value)
                    rs2.Fields("n").Value = a - 1
                    rs2.Update()
                Next
                rs2.Close()
                rs2.Open("Select * from eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                doinfo()
            ' Here chosenfood holds the rda id. Ordering by n lines the rows up with the page
            ' boxes, so box a-1 updates the row with n = a-1 that addrda wrote.
            Case "editrda2"
                rs2.Close()
                rs2.Open("Select * from rdanums where id=" & chosenfood & " order by n", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                For a = 1 To 63
                    rs2.Fields("amt").Value = Val(WebBrowser2.Document.DomDocument.getElementsByName("rda")(a - 1).value)
                    rs2.Update()
                    rs2.MoveNext()
                Next
                rs2.Close()
                rs2.Open("Select * from eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                doinfo()
            ' With n1 = 0 this fills a chosen column of windiets.wdn from the nutsextra data.
            ' Otherwise it renames entry n1 and rewrites its column from per-food boxes on the
            ' page. Every path except the refusals and the missing-selection checks ends the
            ' program with End.
            Case "redefine"
                Dim bit As Boolean
                Dim rec1 As nuttype

                bit = False
                rec1.nutr = 0
                rec1.warn = "N"
                If n1 = 0 Then
                    Try
                        ' A selectedIndex of -1 gives b = 0, meaning no target was chosen.
                        ' Otherwise b is the target column's position counted from 1.
                        b = 1 + WebBrowser2.Document.DomDocument.getElementById("moveto").selectedIndex
                        If b = 0 Then
                            MsgBox("You need to indicate where the data are to go.")
                            Exit Sub
                        End If
                        If WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex = -1 Then
                            MsgBox("You need to indicate what nutrient you want.")
                            Exit Sub
                        End If


                        ' Targets before position 31 are refused when chosenfood is not -1, and
                        ' doinfo is called before leaving.
                        If b < 31 And Not chosenfood = -1 Then
                            MsgBox("You can not replace this nutrient, but you could adjust its nutrient content. Please read the help file.")
                            doinfo()
                            Exit Sub

                        End If


                        Me.Cursor = Cursors.WaitCursor

                        Try
                            cn6.Close()
                        Catch
                        End Try
                        ' When datafolder equals the program path, the database is opened from
                        ' its p subfolder; otherwise it is opened from datafolder. The
                        ' localglobal branch makes the same choice.
                        If Support.GetPath = datafolder Then
                            cn6.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Support.GetPath() + "\p\windiets.mdb"

                        Else
                            cn6.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + datafolder + "\windiets.mdb"
                        End If
                        cn6.Open()


                        ' The nuts row of the target slot (past the rows of the same name before
                        ' it) takes the name and unit of the entry chosen in foodch, with dec fixed
                        ' at 2. This happens before the data file is touched.
                        rs6.Open("Select * from nuts where nutname='" & Replace(WebBrowser2.Document.DomDocument.getElementById("moveto").options(WebBrowser2.Document.DomDocument.getElementById("moveto").selectedIndex).text, "'", "''") & "'", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                        For a = 1 To b - 1
                            If nn(a) = nn(b) Then rs6.MoveNext()
                        Next
                        cmd.CommandText = "select * from nutsextra where nn='" & Replace(WebBrowser2.Document.DomDocument.getElementById("foodch").options(WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex).text, "'", "''") & "'"
                        rs.Close()
                        rs = cmd.Execute
                        rs6.Fields("nutname").Value = rs.Fields("nn").Value
                        rs6.Fields("unit").Value = rs.Fields("uni").Value
                        rs6.Fields("dec").Value = 2
                        rs6.Update()
                        cn6.Close()


                        b = 1 + WebBrowser2.Document.DomDocument.getElementById("moveto").selectedIndex

                        FileClose(1)

                        ' windiets.wdn is opened for random access with a record length of 5. Each
                        ' food a owns 63 consecutive records, and slot b of food a is record
                        ' (a-1)*63+b, so food 2, slot 35 is record 98.
                        FileOpen(1, datafolder + "\windiets.wdn", OpenMode.Random, OpenAccess.Write, OpenShare.Shared, 5)
                        ' bit was set False above and is not changed on this path, so this pass
                        ' always runs. It sets the whole column to 0 flagged N before values are
                        ' copied in.
                        If Not bit Then
                            For a = 1 To 10942
                                rec1.nutr = 0
                                rec1.warn = "N"
                                d = ((a - 1) * 63) + b
                                FilePut(1, rec1, d)
                            Next
                        End If


                        For a = 1 To 10942
                            ' Food numbers below 3424 are looked up through foods, the rest
                            ' through usa. Each query matches anum to a and nn to the entry picked
                            ' in foodch. A food with no matching row throws on the field read and
                            ' gets 0 flagged N.
                            If a < 3424 Then
                                cmd.CommandText = "select amt,warn from nutsextra,extra,foods where nn='" & Replace(WebBrowser2.Document.DomDocument.getElementById("foodch").options(WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex).text, "'", "''") & "' and extra.n=nutsextra.n and foods.code=extra.code and anum=" & a
                            Else
                                cmd.CommandText = "select amt,warn from nutsextra,extra,usa where nn='" & Replace(WebBrowser2.Document.DomDocument.getElementById("foodch").options(WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex).text, "'", "''") & "' and extra.n=nutsextra.n and usa.code=extra.code and anum=" & a
                            End If

                            rs.Close()
                            rs = cmd.Execute
                            Try
                                rec1.nutr = rs.Fields("amt").Value
                                rec1.warn = rs.Fields("warn").Value
                            Catch
                                rec1.nutr = 0
                                rec1.warn = "N"

                            End Try
                            d = ((a - 1) * 63) + b

                            FilePut(1, rec1, d)

                        Next

                        FileClose(1)
                        Me.Cursor = Cursors.Default
                        MsgBox("This has been done but you must restart the program to see the effect.")

                        End
                    Catch ex As Exception
                        ' After an exception the flow continues to the FileClose, restart message
                        ' and End below.
                        MsgBox(ex.Message)
                    End Try
                Else
                    ' For slots below 31 the page fields are reset to the current nn, uni and dec
                    ' values, and the save is refused without touching the database or the file.
                    If n1 < 31 Then

                        WebBrowser2.Document.DomDocument.getElementById("nn").value = nn(n1)
                        WebBrowser2.Document.DomDocument.getElementById("uni").value = uni(n1)
                        WebBrowser2.Document.DomDocument.getElementById("dec").value = dec(n1)

                        MsgBox("You can not replace nutrient before " + nn(31) + " in the list, but you can adjust its nutrient content. If this is what you intend then click this button again.")
                        Exit Sub
                    End If
                    ' cn6 may still be open from a research database or an earlier screen.
                    Try
                        cn6.Close()
                    Catch
                    End Try
                    If Support.GetPath = datafolder Then
                        cn6.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Support.GetPath() + "\p\windiets.mdb"

                    Else
                        cn6.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + datafolder + "\windiets.mdb"
                    End If
                    cn6.Open()

                    ' The nuts row of slot n1 (past the rows named nn(n1) before it) takes the
                    ' page's name, unit and dec before the data file is rewritten.
                    rs6.Open("Select * from nuts where nutname='" + Replace(nn(n1), "'", "''") + "'", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    For a = 1 To n1 - 1
                        If nn(a) = nn(n1) Then rs6.MoveNext()
                    Next
                    rs6.Fields("nutname").Value = WebBrowser2.Document.DomDocument.getElementById("nn").value
                    rs6.Fields("unit").Value = WebBrowser2.Document.DomDocument.getElementById("uni").value
                    rs6.Fields("dec").Value = WebBrowser2.Document.DomDocument.getElementById("dec").value
                    rs6.Update()
                    cn6.Close()
                    Me.Cursor = Cursors.WaitCursor

                    FileClose(1)
                    ' The file is opened read-write here because existing flags are read back.
                    ' Food a's box has the id a, and record (a-1)*63+n1 holds its value for this
                    ' slot.
                    FileOpen(1, datafolder + "\windiets.wdn", OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Shared, 5)
                    For a = 1 To 10942
                        d = ((a - 1) * 63) + n1
                        If WebBrowser2.Document.DomDocument.getElementById(a).value = "" Then
                            rec1.warn = "N"
                            rec1.nutr = 0
                            FilePut(1, rec1, d)
                        Else
                            ' The flag becomes C when the stored value differs from the box, or
                            ' when it was anything but a single space. Only an unchanged value
                            ' with a blank flag keeps the blank: stored 1.5 with " " and a box of
                            ' 1.5 stays " ", while a box of 2 gives C.
                            FileGet(1, rec1, d)
                            If rec1.nutr <> CSng(WebBrowser2.Document.DomDocument.getElementById(a).value) Then
                                rec1.warn = "C"
                            End If
                            If rec1.warn <> " " Then
                                rec1.warn = "C"
                            End If
                            rec1.nutr = WebBrowser2.Document.DomDocument.getElementById(a).value
                            FilePut(1, rec1, d)
                        End If
                    Next
                End If
                FileClose(1)
                Me.Cursor = Cursors.Default
                MsgBox("This has been done but you must restart the program to see the effect.")
                End

            ' Copies the local food picked in foodch into the global list: one glob row in
            ' windiets.mdb and a block of 63 records in windiets.wdn.
            Case "localglobal"
                Dim foodName As String
                Dim rec2 As nuttype
                Try
                    If WebBrowser2.Document.DomDocument.f.foodch.selectedIndex = -1 Then
                        MsgBox("Please select a food to copy to the global store.")
                        Exit Sub
                    End If
                    foodName = WebBrowser2.Document.DomDocument.f.foodch.options(WebBrowser2.Document.DomDocument.f.foodch.selectedIndex).text
                    Try
                        cn6.Close()
                    Catch
                    End Try
                    If Support.GetPath = datafolder Then
                        cn6.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Support.GetPath() + "\p\windiets.mdb"

                    Else
                        cn6.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + datafolder + "\windiets.mdb"
                    End If
                    cn6.Open()

                    rs6.Open("select * from glob", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    ' n ends as the glob row count plus 1, and it sets both new numbers. With 4
                    ' rows n is 5, giving anum 10947, code 20005 and records 689599 to 689661.
                    n = 1

                    Do While Not rs6.EOF
                        ' Under Option Compare Text this duplicate check ignores case.
                        If rs6.Fields("fname").Value = foodName Then
                            MsgBox("You already have a global food with that name.")

                            Exit Sub
                        End If
                        n = n + 1
                        rs6.MoveNext()
                    Loop
                    rs6.AddNew()
                    rs6.Fields("anum").Value = 10942 + n
                    rs6.Fields("code").Value = 20000 + n
                    rs6.Fields("fname").Value = foodName
                    rs6.Update()
                    cn6.Close()
                    FileClose(1)
                    FileOpen(1, datafolder + "\windiets.wdn", OpenMode.Random, OpenAccess.Write, OpenShare.Shared, 5)
                    For b = 1 To 63
                        ' Each slot is fetched by the food's code together with nn(b). A missing
                        ' row throws on the field read and stores 0 flagged N.
                        cmd3.CommandText = "select * from nut where code=" + CStr(findcode(WebBrowser2.Document.DomDocument.f.foodch.selectedIndex)) + " and nn='" + Replace(nn(b), "'", "''") + "'"
                        Try
                            rs3.Close()
                        Catch
                        End Try
                        rs3 = cmd3.Execute
                        Try
                            rec2.nutr = rs3.Fields("nutr").Value
                            rec2.warn = rs3.Fields("warn").Value
                        Catch
                            rec2.nutr = 0
                            rec2.warn = "N"

                        End Try
                        d = ((10942 + n - 1) * 63) + b
                        FilePut(1, rec2, d)

                    Next
                    ' After writing, file number 1 is reopened read-only, so it is left open for
                    ' reading when the branch ends.
                    FileClose(1)
                    FileOpen(1, datafolder + "\windiets.wdn", OpenMode.Random, OpenAccess.Read, OpenShare.Shared, 5)
                    MsgBox("Saved as code " + CStr(20000 + n) + ".")

                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            ' Reads the answers to up to 100 questions from the page, taking one quests row per
            ' question in recordset order. They are saved only when the page's person box matches
            ' chosenfood.
            Case "questdata"
                Dim an3(100) As String
                Dim an4(100) As Integer
                Dim st As String
                Dim bit As Boolean

                Try
                    rs6.Close()
                Catch
                End Try
                rs6.Open("select * from quests", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                For a = 1 To 100
                    ' Str puts a leading space before a positive number, which Mid removes: 7
                    ' gives " 7" and then "7", the name of question 7's radio group.
                    st = Str(a)
                    st = Mid(st, 2, Len(st) - 1)
                    ' The page holds one question per quests row, or fewer when a reviewed
                    ' questionnaire has fewer answer rows, so the loop ends with the page.
                    If WebBrowser2.Document.DomDocument.getElementsByName(st).length = 0 Then Exit For
                    ' The sixth column of the quests row sets how the answer is read. Type 0 reads
                    ' ten radios mapped to N, M, F and 1 to 7. Type 1 reads seven radios mapped to
                    ' N and 1 to 6. Type 2 takes the value of the element whose id is st. When
                    ' several radios are checked the last one wins.
                    Select Case rs6.Fields(5).Value
                        Case 0
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(0).checked = True Then
                                an3(a) = "N"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(1).checked = True Then
                                an3(a) = "M"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(2).checked = True Then
                                an3(a) = "F"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(3).checked = True Then
                                an3(a) = "1"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(4).checked = True Then
                                an3(a) = "2"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(5).checked = True Then
                                an3(a) = "3"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(6).checked = True Then
                                an3(a) = "4"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(7).checked = True Then
                                an3(a) = "5"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(8).checked = True Then
                                an3(a) = "6"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(9).checked = True Then
                                an3(a) = "7"
                            End If
                        Case 1
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(0).checked = True Then
                                an3(a) = "N"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(1).checked = True Then
                                an3(a) = "1"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(2).checked = True Then
                                an3(a) = "2"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(3).checked = True Then
                                an3(a) = "3"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(4).checked = True Then
                                an3(a) = "4"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(5).checked = True Then
                                an3(a) = "5"
                            End If
                            If WebBrowser2.Document.DomDocument.getElementsByName(st)(6).checked = True Then
                                an3(a) = "6"
                            End If

                        Case 2
                            an3(a) = WebBrowser2.Document.DomDocument.getElementById(st).value
                    End Select

                    ' A second group, named with an S prefix, gives 0, 1 or 2 for bors. If that
                    ' group is missing the lookup throws and 1 is used; if it exists but nothing
                    ' is checked, the entry stays 0.
                    st = "S" + st
                    Try
                        If WebBrowser2.Document.DomDocument.getElementsByName(st)(0).checked = True Then
                            an4(a) = 0
                        End If
                        If WebBrowser2.Document.DomDocument.getElementsByName(st)(1).checked = True Then
                            an4(a) = 1
                        End If
                        If WebBrowser2.Document.DomDocument.getElementsByName(st)(2).checked = True Then
                            an4(a) = 2
                        End If
                    Catch
                        an4(a) = 1
                    End Try

                    rs6.MoveNext()
                Next
                ' If the page's person number differs from chosenfood, nothing is saved and
                ' enterQuestion2 is called with the page's number.
                If Val(WebBrowser2.Document.DomDocument.getElementById("person").value) = chosenfood Then
                    rs6.Close()
                    rs6.Open("select * from people where person=" + CStr(chosenfood), cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    ' bit is True when the person has no rows yet, and then 100 rows are added.
                    ' Otherwise the existing rows are overwritten in recordset order, one per
                    ' question number, and any missing past the last row are added.
                    If rs6.EOF Then
                        bit = True
                        rs6.Close()
                        rs6.Open("select * from people", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

                    End If
                    For a = 1 To 100
                        If bit Or rs6.EOF Then rs6.AddNew()
                        rs6.Fields("person").Value = chosenfood
                        rs6.Fields("qn").Value = a
                        rs6.Fields("freq").Value = an3(a)
                        rs6.Fields("bors").Value = an4(a)

                        rs6.Update()
                        rs6.MoveNext()
                    Next
                    If MsgBox("Do you want to enter another questionnaire?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        enterQuestion()
                    Else
                        doinfo()
                    End If
                Else
                    enterQuestion2(CInt(Val(WebBrowser2.Document.DomDocument.getElementById("person").value)))
                End If

            ' Only the first checked sel box on WebBrowser1 is handled, because of the Exit For at
            ' the end, and chosenfood sets how many boxes are scanned. The value LOC copies every
            ' local food into the global list. Any other value is a name prefix searched in
            ' global.mdb, and every match is appended to the global list.
            Case "fdtables"
                Dim an5(10000) As String
                Dim findcode2(10000) As Integer
                Dim firstNum As Integer
                Dim rec3 As nuttype

                For a = 0 To chosenfood - 1
                    If WebBrowser1.Document.DomDocument.getElementsByName("sel")(a).checked = True Then
                        ' Counting the glob rows gives the next n, as in localglobal. Any error
                        ' here is ignored, which leaves n at its earlier value.
                        If WebBrowser1.Document.DomDocument.getElementsByName("sel")(a).value = "LOC" Then
                            Try
                                cn6.Close()
                            Catch
                            End Try
                            Try
                                cn6.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + datafolder + "\windiets.mdb"
                                cn6.Open()
                                rs6.Open("select * from glob", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                                n = 1
                                Do While Not rs6.EOF
                                    n = n + 1
                                    rs6.MoveNext()
                                Loop


                            Catch

                            End Try
                            Try

                                rs2.MoveFirst()
                                FileClose(1)
                                FileOpen(1, datafolder + "\windiets.wdn", OpenMode.Random, OpenAccess.Write, OpenShare.Shared, 5)
                                Do While Not rs2.EOF
                                    ' Each local food (diet -2) becomes a global entry whose name
                                    ' gets a "+ " prefix. It takes the next anum, code and record
                                    ' block, and n steps once per food.
                                    If rs2.Fields("diet").Value = -2 Then
                                        rs6.AddNew()
                                        rs6.Fields("anum").Value = 10942 + n
                                        rs6.Fields("code").Value = 20000 + n
                                        rs6.Fields("fname").Value = "+ " & rs2.Fields("fname").Value

                                        rs6.Update()
                                        For b = 1 To 63
                                            cmd3.CommandText = "select * from nut where code=" & rs2.Fields("code").Value & " and nn='" & Replace(nn(b), "'", "''") & "'"
                                            Try
                                                rs3.Close()
                                            Catch
                                            End Try
                                            rs3 = cmd3.Execute
                                            Try
                                                rec3.nutr = rs3.Fields("nutr").Value
                                                rec3.warn = rs3.Fields("warn").Value

                                            Catch
                                                rec3.nutr = 0
                                                rec3.warn = "N"
                                            End Try
                                            d = ((10942 + n - 1) * 63) + b
                                            FilePut(1, rec3, d)

                                        Next
                                        n = n + 1
                                    End If
                                    rs2.MoveNext()
                                Loop
                                FileClose(1)
                                FileOpen(1, datafolder + "\windiets.wdn", OpenMode.Random, OpenAccess.Read, OpenShare.Shared, 5)
                                cn6.Close()


                            Catch
                                ' Any failure during the copy shows this message and leaves the
                                ' loop, so doinfo is skipped.
                                MsgBox("You must have a worksheet open.")
                                Exit For
                            End Try

                            doinfo()

                        Else

                            Me.Cursor = Cursors.WaitCursor
                            Try
                                cn5.Close()
                                ' cn5 points at global.mdb only for this search and is switched
                                ' back to dietprod.mdb further down.
                                cn5.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + datafolder + "\global.mdb;Persist Security Info=False"
                                cn5.Open()
                                cmd5.ActiveConnection = cn5

                                cmd5.CommandText = "select * from foods where food like '" & Replace(WebBrowser1.Document.DomDocument.getElementsByName("sel")(a).value, "'", "''") & "%'"
                                rs5 = cmd5.Execute
                                ' The loop counter a is reused as the match count. Afterwards it
                                ' equals the number of foods whose name starts with the box value,
                                ' and the outer For is then ended by Exit For.
                                a = 0
                                Do While Not rs5.EOF

                                    findcode2(a) = rs5.Fields("id").Value

                                    an5(a) = rs5.Fields("food").Value
                                    rs5.MoveNext()
                                    a = a + 1

                                Loop

                            Catch ex As Exception
                                ' No food is added when the search fails; a still held the
                                ' outer index here.
                                a = 0
                                MsgBox(ex.Message)
                            End Try
                            Try
                                cn6.Close()
                            Catch
                            End Try
                            Try
                                cn6.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + datafolder + "\windiets.mdb"
                                cn6.Open()
                                rs6.Open("select * from glob", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                                n = 1
                                Do While Not rs6.EOF
                                    n = n + 1
                                    rs6.MoveNext()
                                Loop
                                ' firstNum keeps the first new n, so the file pass below gives
                                ' each food the same n its glob row received.
                                firstNum = n
                                For b = 0 To a - 1
                                    rs6.AddNew()
                                    rs6.Fields("anum").Value = 10942 + n
                                    rs6.Fields("code").Value = 20000 + n
                                    rs6.Fields("fname").Value = an5(b)

                                    rs6.Update()
                                    n = n + 1
                                Next
                                cn6.Close()

                            Catch
                            End Try

                            FileClose(1)
                            FileOpen(1, datafolder + "\windiets.wdn", OpenMode.Random, OpenAccess.Write, OpenShare.Shared, 5)
                            n = firstNum
                            For b = 0 To a - 1
                                rs5.Close()

                                cmd5.CommandText = "select * from analysis where code=" + CStr(findcode2(b))
                                rs5 = cmd5.Execute
                                ' Each block is first cleared to 0 flagged N. Then every analysis
                                ' row whose nut equals nn(c) overwrites slot c, and slots with no
                                ' matching row keep the cleared value.
                                For c = 1 To 63
                                    rec3.nutr = 0
                                    rec3.warn = "N"
                                    d = ((10942 + n - 1) * 63) + c
                                    FilePut(1, rec3, d)
                                Next
                                Do While Not rs5.EOF
                                    For c = 1 To 63
                                        If rs5.Fields("nut").Value = nn(c) Then
                                            rec3.nutr = rs5.Fields("amt").Value
                                            rec3.warn = rs5.Fields("warn").Value

                                            d = ((10942 + n - 1) * 63) + c

                                            FilePut(1, rec3, d)

                                        End If
                                    Next
                                    rs5.MoveNext()
                                Loop
                                n = n + 1

                            Next

                            FileClose(1)
                            FileOpen(1, datafolder + "\windiets.wdn", OpenMode.Random, OpenAccess.Read, OpenShare.Shared, 5)

                            ' Reconnects cn5 and cmd5 to dietprod.mdb, even when global.mdb
                            ' could not be opened. An error here is ignored.
                            Try
                                cn5.Close()
                            Catch
                            End Try
                            Try
                                cn5.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + datafolder + "\dietprod.mdb;Persist Security Info=False"
                                cn5.Open()
                                cmd5.ActiveConnection = cn5
                            Catch
                            End Try
                            Me.Cursor = Cursors.Default
                            doinfo()
                        End If
                        Exit For

                    End If
                Next

        End Select
    End Sub

End Class
