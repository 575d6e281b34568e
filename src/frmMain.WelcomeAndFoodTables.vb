' Handles a mix of main-form commands: copying a saved meal's foods into the current meal, opening
' the manual and FAQ, showing the welcome and video-choice pages, tabulating one nutrient by food
' group for every diet, listing country food tables, finding US foods by group, downloading the
' global food table, choosing the food-name language, and removing a person from the workspace.
' Most page-producing handlers follow one order: build HTML into the shared string an, set dowhat,
' then navigate a browser control. The shared recordsets rs2, rs3, rs6 and rs5 are reused, so
' handlers close them first and ignore the error when they were not open. rs2 is expected to stay
' open on the eaten table between commands.
Option Compare Text
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Copies every eaten row whose id matches the selected list item into rs2 as new rows, so a
    ''' saved meal can be reused in the current diet, day and meal.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Try
            ' Closing a recordset that is not open raises an error, which is ignored so the
            ' Execute below always gets a fresh one.
            rs3.Close()
        Catch
        End Try
        ' The selected item's data holds the id shared by the rows to copy, and it is joined
        ' straight into the SQL text.
        cmd3.CommandText = "select * from eaten where id=" & VB6.GetItemData(ListBox1, ListBox1.SelectedIndex)
        Try
            rs3 = cmd3.Execute
            Do While Not rs3.EOF
                ' Each copy keeps the food number, code, amount and name of the saved row, but
                ' takes the current diet, day and meal, so it lands in the meal being edited
                ' rather than where it was saved.
                rs2.AddNew()
                rs2.Fields("diet").Value = diet
                rs2.Fields("day").Value = day
                rs2.Fields("meal").Value = meal
                rs2.Fields("anum").Value = rs3.Fields("anum").Value
                rs2.Fields("code").Value = rs3.Fields("code").Value
                rs2.Fields("amt").Value = rs3.Fields("amt").Value
                rs2.Fields("fname").Value = rs3.Fields("fname").Value
                rs2.Update()
                rs3.MoveNext()
            Loop
            ' doinfo runs once, after all rows are added; then both text boxes are cleared and
            ' focus returns to the first one.
            doinfo()
            TextBox1.Text = ""
            TextBox2.Text = ""
            TextBox1.Focus()
            ' Clearing runs this handler again with nothing selected, which throws: no failure to show.
            Try
                ListBox1.SelectedIndex = -1
            Catch
            End Try
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the manual from the application folder with whatever program the system associates
    ''' with it; a missing file or program shows the exception text.
    ''' </summary>
    Private Sub mnuManual_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuManual.Click
        Try
            Process.Start(VB6.GetPath & "\windiets.doc")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Refused while a recipe is being built (diet = -1). Otherwise newrecipe runs first, because
    ''' the connection below opens the file named in SaveFileDialog1.
    ''' </summary>
    Private Sub mnuNewrcpfi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuNewrcpfi.Click
        If diet = -1 Then
            MsgBox("You can not do this when constructing a recipe.")
        Else
            newrecipe()
            Try
                cn4.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & SaveFileDialog1.FileName
                cn4.Open()
                ' mnuRecipe is enabled only when the open succeeds; any failure leaves it
                ' unchanged without a message.
                mnuRecipe.Enabled = True
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Shows eight buttons in two columns. Each button's only action is to write its keyword into
    ''' the hidden span hid.
    ''' </summary>
    Private Sub mnuVideos_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuVideos.Click
        Timer1.Enabled = False
        an = "<TABLE CELLSPACING=0 WIDTH=100% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;padding:2'>"
        an = an & "<TR ALIGN=center style='background-color:GreenYellow;font-size:20'><TD width=50%>All versions</TD><TD width=50%>Professional and research only</TD></TR>"
        an = an & "<tr ALIGN=center><td><br><input type=button onclick='document.getElementById(""hid"").innerHTML=""easy""' value='Simple healthy and unhealthy foods' style='width:360'><br><br>"
        an = an & "<input type=button onclick='document.getElementById(""hid"").innerHTML=""enter""' value='How to find foods and enter weights' style='width:360'><br><br>"
        an = an & "<input type=button onclick='document.getElementById(""hid"").innerHTML=""reciplab""' value='Create a recipe and food label' style='width:360'><br><br>"
        an = an & "<input type=button onclick='document.getElementById(""hid"").innerHTML=""personact""' value='Personal details, analysis and activities' style='width:360'><br><br>"
        an = an & "</td><td><br>"
        an = an & "<input type=button onclick='document.getElementById(""hid"").innerHTML=""extrafoods""' value='Local, fried and dietetic foods' style='width:360'><br><br>"
        an = an & "<input type=button onclick='document.getElementById(""hid"").innerHTML=""advfind""' value='Advanced menu settings' style='width:360'><br><br>"
        an = an & "<input type=button onclick='document.getElementById(""hid"").innerHTML=""peopcus""' value='Adding people and custom workspaces' style='width:360'><br><br>"
        an = an & "<input type=button onclick='document.getElementById(""hid"").innerHTML=""research""' value='Introduction to research functions' style='width:360'><br><br>"
        an = an & "</td></tr></table><span id='hid' style='visibility:hidden'></span>"
        ' partword is cleared before the page loads.
        partword = ""
        dowhat = "videos"
        WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
    End Sub
    ''' <summary>
    ''' Builds the welcome page. trueversion 4 selects the long text listing the screens that
    ''' version lacks, and any other value selects the short text. Both end with the same website
    ''' link, which calls website() on the page.
    ''' </summary>
    Private Sub dowelcom()
        an = "<TABLE CELLSPACING=0 WIDTH=100% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;padding:2'>"
        If trueversion = 4 Then
            an = an & "<TR ALIGN=CENTER style='background-color:GreenYellow'><TD STYLE='font-size:20'><U> Welcome to WinDiets Global</u></td></tr>"
            an = an & "<tr style='font-size:16'><td>This is a cut-down version of the research program sold in the UK. It is designed to remove all traces of cultural expectations about timing and naming of meals and the UK food tables. Freely available food tables found on the Internet "
            an = an & "are included. When you select foods, the background colour reflects the amount of nutrient as in the other versions of WinDiets; these do use the UK dietary reference values, but otherwise this is a program devoid of UK content. "
            an = an & "Many screens in WinDiets normally include features related to the UK data and are useful in education, but this version is designed to enable dietary analysis and research elsewhere and so there is a long list of screens that are not available:<br>"
            an = an & "easy screen, dieting assistant, visualise portions (UK style foods), quiz, fried foods (based on those in UK dataset), face interpreting the diet, various interactive educational screens that can normally be saved for use on the Internet, analysis by week, and all graphs. "
            an = an & "The videos show how to use the UK versions in case you wish to upgrade to have the extra facilities. The manual contains a special section of instructions for this version (Help menu and CD) andt many of the videos cover aspects that you can learn to use this version though parts of them are not relevant. Please find answers to questions in the Help menu."
            an = an & "<br>Visit the website for extra information and to contact the author (<a href='javascript: website()'>www.dietanalysis.example</a>).</td></tr></table>"
        Else
            an = an & "<TR ALIGN=CENTER style='background-color:GreenYellow'><TD STYLE='font-size:20'><U>Welcome to Windiets</u></td></tr>"
            an = an & "<tr style='font-size:16'><td>You are advised to watch the videos in the Help menu to orientate you on first use, use the manual (Help menu and CD) and look at the questions and answers section."
            an = an & "<br>Visit the website for extra information and to contact the author (<a href='javascript: website()'>www.dietanalysis.example</a>).</td></tr></table>"
        End If
        ' The dowhat value here is "formload", unlike the other pages built on blank.htm.
        dowhat = "formload"
        WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
    End Sub
    ''' <summary>
    ''' Loads faq.htm directly instead of building HTML into an.
    ''' </summary>
    Private Sub mnuFAQ_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFAQ.Click
        dowhat = "notes"
        WebBrowser2.Navigate(VB6.GetPath & "\faq.htm")
    End Sub
    ''' <summary>
    ''' Builds a table with one column per food group and one row per diet number from 1 to the
    ''' highest in diets. Each cell is the sum of nutrient n1 × weight / 100 over that diet's foods
    ''' in the group. For example, 200 g of a food with 5 per 100 g gives 10. n1 must be set
    ''' beforehand, and groupnames holds at most 151 groups (indices 0 to 150).
    ''' </summary>
    Private Sub mnuFGA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFGA.Click
        Dim i As Integer
        Dim groupnames(150) As String
        If n1 = 0 Then
            MsgBox("You must set nutrient 1 from Advanced find first.")
            Exit Sub
        End If
        ' The wait cursor is reset on both the success path and the error path.
        Cursor = Cursors.WaitCursor
        Try
            rs6.Close()
        Catch
        End Try
        Try
            an = "select distinct groups from foods order by groups"
            rs6.Open(an, cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            n = 0
            Do While Not rs6.EOF
                groupnames(n) = rs6.Fields(0).Value
                n = n + 1
                rs6.MoveNext()
            Loop
            rs6.Close()
            an = "select max(diets) from diets"
            rs6.Open(an, cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            ' i is the highest diet number, so a diet number with no rows still gets a row, filled
            ' with zeros.
            i = rs6.Fields(0).Value
            an = "<TABLE><tr>"
            For a = 0 To n - 1
                an = an & "<td>" & groupnames(a) & "</td>"
            Next
            an = an & "</tr>"
            ' rs6 is closed and reopened for every cell, so the command runs one query for each
            ' group and each diet number.
            For a = 1 To i
                an = an & "<tr>"
                For b = 0 To n - 1
                    rs6.Close()
                    ' Quotes in the group name are doubled. nn(n1) is inserted as a column name,
                    ' so the nutrient must exist as a column of foods, or the Catch shows its
                    ' message.
                    rs6.Open("select diets,sum(" & nn(n1) & "*weight/100) from foods,diets where groups='" & Replace(groupnames(b), "'", "''") & "' and diets=" & a & " and foods.numb=diets.numb group by diets", cn6, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    ' No matching rows means the diet has nothing from that group, shown as 0;
                    ' otherwise the sum is rounded to dec(n1) places.
                    If Not rs6.EOF Then
                        an = an & "<td>" & Math.Round(rs6.Fields(1).Value, dec(n1)) & "</td>"
                    Else
                        an = an & "<td>0</td>"
                    End If
                Next
                an = an & "</tr>"
            Next
            an = an & "</table>"
            Cursor = Cursors.Default
            dowhat = "analysis"
            WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
        Catch
            Cursor = Cursors.Default
            MsgBox("A database needs to be opened, a nutrient set in Advanced Find and the nutrient needs to be present in the database.")
        End Try
    End Sub
    ''' <summary>
    ''' Lists food-table choices as radio buttons named sel. The first option is always the local
    ''' foods (value LOC). Each country in global.mdb follows, but only when glob has no food whose
    ''' name starts with that country's brief code.
    ''' </summary>
    Private Sub mnufdtables_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnufdtables.Click
        an = "<p>WinDiets does not attempt to reproduce any food tables, but merely provide data that is freely available on the Internet for use in calculations."
        an = an & " There is no guarantee provided on the validity of any data and it is important that you should check how the analyses were performed since there are"
        an = an & " frequently considerable differences in method used, for example for dietary fibre it is sometimes crude fibre."
        an = an & " The data is provided as a free service and it is only the program that is provided for purchase.</p>"
        an = an & "<TABLE CELLSPACING=0 WIDTH=70% ALIGN=center STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'><TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD COLSPAN=2>Options Available:</TD></TR>"
        an = an & "<tr style='background-color:GreenYellow'><td align=center><INPUT TYPE='radio' name='sel' value='LOC' checked></td><td>Use all the local foods in a workspace</td></tr>"
        ' chosenfood starts at 1 and rises for every country row visited, including countries left
        ' off the list.
        chosenfood = 1
        Try
            cn5.Close()
            cn5.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & datafolder & "\global.mdb;Persist Security Info=False"
            cn5.Open()
            cmd5.ActiveConnection = cn5
            cmd5.CommandText = "select * from countries order by place"
            rs5 = cmd5.Execute
            Do While Not rs5.EOF
                ' like with a trailing % matches names that begin with brief. Quotes are doubled
                ' so a brief containing one stays inside the literal.
                cmd.CommandText = "select * from glob where fname like '" & Replace(rs5.Fields("brief").Value & "", "'", "''") & "%'"
                rs.Close()
                rs = cmd.Execute
                If rs.EOF Then
                    an = an & "<tr style='background-color:GreenYellow'><td align=center><INPUT TYPE='radio' name='sel' value='" & rs5.Fields("brief").Value & "'></td><td>" & rs5.Fields("place").Value & "</td></tr>"
                End If
                rs5.MoveNext()
                chosenfood = chosenfood + 1
            Loop
        Catch
        End Try
        an = an & "</table>"
        dowhat = "fdtables"
        ' This page loads in WebBrowser1, whereas the other pages here use WebBrowser2.
        WebBrowser1.Navigate(VB6.GetPath & "\blank.htm")
        Try
            cn5.Close()
        Catch
        End Try
        ' cn5 is reopened on dietprod.mdb and cmd5 is pointed back at it, so later commands on
        ' cmd5 do not run against global.mdb.
        Try
            cn5.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & datafolder & "\dietprod.mdb;Persist Security Info=False"
            cn5.Open()
            cmd5.ActiveConnection = cn5
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' When trueversion is 4, entry 0 cannot stay selected and moves to entry 1. Setting the index
    ''' raises this event again, and that second call changes nothing because the index is then 1.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.SelectedIndex = 0 And trueversion = 4 Then
            ComboBox1.SelectedIndex = 1
        End If
    End Sub
    ''' <summary>
    ''' One handler serves all 24 us menu items. The clicked item's text is matched against gnam,
    ''' and results are ordered by the column named by lan. The combo box is set to entry 1 before
    ''' putfindonscreen runs.
    ''' </summary>
    Private Sub FindUSFoods(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles us1.Click, us2.Click, us3.Click, us4.Click, us5.Click, us6.Click, us7.Click, us8.Click, us9.Click, us10.Click, us11.Click, us12.Click, us13.Click, us14.Click, us15.Click, us16.Click, us17.Click, us18.Click, us19.Click, us20.Click, us21.Click, us22.Click, us23.Click, us24.Click
        Timer1.Enabled = False
        ComboBox1.SelectedIndex = 1
        cmd.CommandText = "Select * from usa,typusfood where usa.group=typusfood.group and gnam='" & Replace(eventSender.text & "", "'", "''") & "'  order by [" & lan & "]"
        putfindonscreen(1)
    End Sub
    Private Sub mnuDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDown.Click
        If MsgBox("Are you sure you want to replace the Global Food Table Database with the latest version on the Internet?", MsgBoxStyle.YesNo, "Update") = MsgBoxResult.Yes Then
            Dim strInputUrl As String
            strInputUrl = "http://" & InputBox("Update from:", , "files.dietanalysis.example/windiets/global.mdb")
            Try
                ' A successful download replaces global.mdb in datafolder; any failure, including
                ' a bad address, shows the exception text.
                WebClient1.DownloadFile(strInputUrl, datafolder & "\global.mdb")
                MsgBox("You now have the latest version of the file downloaded but remember that the data are not guaranteed.")
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' lan becomes the lower-cased text of the clicked language item and is later used as the
    ''' column name that US food searches sort by. Every item is unchecked first, then only the
    ''' clicked one is checked, so exactly one stays ticked.
    ''' </summary>
    Private Sub SetLan(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles en.Click, fr.Click, ge.Click, da.Click, sp.Click, pr.Click, fi.Click, it.Click, pl.Click, li.Click, ma.Click
        lan = LCase(eventSender.text)
        da.Checked = False
        en.Checked = False
        fi.Checked = False
        fr.Checked = False
        ge.Checked = False
        it.Checked = False
        li.Checked = False
        ma.Checked = False
        pl.Checked = False
        pr.Checked = False
        sp.Checked = False
        eventSender.Checked = True
    End Sub
    Private Sub mnuDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDel.Click
        cmd3.CommandText = "select max(diet) from person"
        Try
            rs3.Close()
        Catch
        End Try
        rs3 = cmd3.Execute
        ' The maximum diet number is taken as the person count. This relies on diets being
        ' numbered 1 up without gaps, which the renumbering below preserves.
        If rs3.Fields(0).Value = 1 Then
            MsgBox("You can not delete the only person in the workspace.")
            Exit Sub
        End If
        cmd3.CommandText = "select name from person where diet=" & diet
        Try
            rs3.Close()
        Catch
        End Try
        rs3 = cmd3.Execute
        ' The name shown comes from the person row of the current diet.
        If MsgBox("Are you sure you want to remove " & rs3.Fields("name").Value & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Try
                rs2.Close()
                ' The same pass runs over person, acts and eaten. Rows of the removed diet are
                ' deleted, and rows of higher diets move down by one. For example, removing diet 2
                ' of 1 to 4 turns old 3 into 2 and old 4 into 3.
                rs2.Open("Select * From person", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Do While Not rs2.EOF
                    If rs2.Fields("diet").Value = diet Then
                        rs2.Delete(AffectEnum.adAffectCurrent)
                    ElseIf rs2.Fields("diet").Value > diet Then
                        rs2.Fields("diet").Value = rs2.Fields("diet").Value - 1
                    End If
                    rs2.MoveNext()
                Loop
                rs2.Close()
                rs2.Open("Select * From acts", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Do While Not rs2.EOF
                    If rs2.Fields("diet").Value = diet Then
                        rs2.Delete(AffectEnum.adAffectCurrent)
                    ElseIf rs2.Fields("diet").Value > diet Then
                        rs2.Fields("diet").Value = rs2.Fields("diet").Value - 1
                    End If
                    rs2.MoveNext()
                Loop
                rs2.Close()
                rs2.Open("Select * from eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Do While Not rs2.EOF
                    If rs2.Fields("diet").Value = diet Then
                        rs2.Delete(AffectEnum.adAffectCurrent)
                    ElseIf rs2.Fields("diet").Value > diet Then
                        rs2.Fields("diet").Value = rs2.Fields("diet").Value - 1
                    End If
                    rs2.MoveNext()
                Loop
                ' The current diet resets to 1, and rs2 is left open on eaten, the table that the
                ' other handlers read.
                diet = 1
                doinfo()
            Catch ex As Exception
                ' The tables may be left partly deleted and renumbered: the user is told, and
                ' rs2 goes back to eaten.
                Try
                    rs2.Close()
                Catch
                End Try
                rs2.Open("Select * from eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                MsgBox("The person could not be removed completely: " & ex.Message)
            End Try
        End If
    End Sub
End Class
