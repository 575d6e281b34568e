Option Compare Text
Option Explicit On
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        Dim f As System.Exception

        If dowhat = "report" Then
            Try
                WebBrowser2.ShowSaveAsDialog()
            Catch f
                MsgBox(f.Message)
            End Try
        Else
            SaveFileDialog1.FileName = ""
            SaveFileDialog1.Filter = "HTML files (*.htm)|*.htm"
            SaveFileDialog1.Title = "Save Analysis as HTML"
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' InStr finds the first dot after the last folder separator, and everything
                ' from it onward is replaced: "C:\my.data\diet.txt" becomes "C:\my.data\diet.htm".
                ' A name with no dot simply gets ".htm" added.
                Dim x As Integer = InStr(InStrRev(Replace(SaveFileDialog1.FileName, "/", "\"), "\") + 1, SaveFileDialog1.FileName, ".", CompareMethod.Text)
                If x = 0 Then
                    SaveFileDialog1.FileName = SaveFileDialog1.FileName + ".htm"
                Else
                    SaveFileDialog1.FileName = Mid(SaveFileDialog1.FileName, 1, x - 1) + ".htm"
                End If
                ' Output mode replaces any existing file with the same name. A failed write still
                ' releases file number 2.
                Try
                    FileOpen(2, SaveFileDialog1.FileName, OpenMode.Output, OpenAccess.Write, OpenShare.LockWrite)
                    Print(2, "<HTML><HEAD><TITLE>WinDiets Analysis</TITLE></HEAD><BODY>" & WebBrowser2.Document.DomDocument.body.innerHTML & "</BODY></HTML>")
                    FileClose(2)
                Catch f
                    FileClose(2)
                    MsgBox(f.Message)
                End Try
            End If
        End If

    End Sub

    Private Sub mnuSelrcpfi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSelrcpfi.Click

        ' A diet of -1 means a recipe is under construction, so switching recipe files is refused.
        If diet = -1 Then
            MsgBox("You can not do this when constructing a recipe.")
        Else
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Filter = "WinDiets recipe files (*.wr8)|*.wr8"
            OpenFileDialog1.Title = "Open Recipe File"
            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    ' Close throws if the connection is already closed; the error is ignored so
                    ' that a new file can always be opened.
                    cn4.Close()
                Catch
                End Try
                ' The .wr8 file is opened as a Jet 4.0 database.
                cn4.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + OpenFileDialog1.FileName
                cn4.Open()
                ' Reached only when Open succeeds; an Open failure leaves the recipe menu as it
                ' was.
                mnuRecipe.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks for a recipe file name and forces the .wr8 extension. When no file of that name exists,
    ''' it copies the recipes.rce template from the program folder to that name; an existing file is
    ''' kept. Finally it closes cn4, so the previously attached file is released.
    ''' </summary>
    Private Sub newrecipe()

        Dim f As System.Exception

        SaveFileDialog1.FileName = ""
        SaveFileDialog1.Filter = "WinDiets recipe files (*.wr8)|*.wr8"
        SaveFileDialog1.Title = "Open Recipe File"
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Uses the same first-dot rule as mnuSave_Click.
            Dim x As Integer = InStr(InStrRev(Replace(SaveFileDialog1.FileName, "/", "\"), "\") + 1, SaveFileDialog1.FileName, ".", CompareMethod.Text)
            If x = 0 Then
                SaveFileDialog1.FileName = SaveFileDialog1.FileName + ".wr8"
            Else
                SaveFileDialog1.FileName = Mid(SaveFileDialog1.FileName, 1, x - 1) + ".wr8"
            End If
            If Not IO.File.Exists(SaveFileDialog1.FileName) Then
                Try
                    ' Copy errors are shown to the user and do not stop the method.
                    FileCopy(GetPath() + "\recipes.rce", SaveFileDialog1.FileName)
                Catch f
                    MsgBox(f.Message)
                End Try
            End If
            Try
                cn4.Close()
            Catch
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Lists every recipe in the open file as a 30-row select box. Any query failure, including cn4
    ''' not being open, ends in the message box.
    ''' </summary>
    Private Sub mnuFindrec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFindrec.Click

        Dim f As System.Exception

        Timer1.Enabled = False
        Try
            rs4.Close()
        Catch
        End Try
        Try
            rs4.Open("Select * From recipes", cn4, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            ' The select is named foodch inside form f.
            an = "<form name='f'><select name='foodch' size=30 style='height:470;width:380;font-size:12;background-color:CornSilk'>"
            n = 0
            While rs4.EOF = False
                an &= "<option>" & rs4.Fields("recname").Value & "</option>"
                findcode(n) = rs4.Fields("r").Value
                n = n + 1
                rs4.MoveNext()
            End While
            rs4.Close()
            an = an + "</select></form>"
            ' -1 means no entry has been picked yet.
            chosenfood = -1
            dowhat = "findrecipe"
            WebBrowser2.Navigate(GetPath() & "\blank.htm")
        Catch f
            MsgBox(f.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Starts an empty recipe. Rows left over from an earlier unfinished recipe (diet -1) are
    ''' deleted, and the diet-only controls stay disabled until mnuUserec_Click turns them back on.
    ''' </summary>
    Private Sub mnuNewrec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNewrec.Click

        If diet > 0 Then previousdiet = diet
        diet = -1
        recipeno = 0
        recipename = ""
        ' rs2 is closed before the delete and reopened after it, so it does not keep the removed
        ' rows.
        rs2.Close()
        cn2.Execute("delete * from eaten where diet=-1")
        rs2.Open("Select * From eaten", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        ComboBox3.Enabled = False
        ComboBox4.Enabled = False
        Button3.Enabled = False
        Button5.Enabled = False
        mnuDay.Enabled = False
        mnuWeek.Enabled = False
        mnuActanal.Enabled = False
        doinfo()

    End Sub

    Private Sub mnuCook_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCook.Click

        ' MoveFirst on an empty recordset raises an error. That is tolerated only when a saved
        ' recipe exists, so it can still be removed or edited.
        Try
            rs2.MoveFirst()
        Catch
            If recipeno > 0 Then
            Else
                MsgBox("There is no data to save.")
                Exit Sub
            End If
        End Try
        ' Counts the ingredient rows that belong to the recipe under construction (diet -1).
        n = 0
        While rs2.EOF = False
            If rs2.Fields("diet").Value = -1 Then n = n + 1
            rs2.MoveNext()
        End While
        ' An existing recipe with no ingredients left is treated as a request to delete it from
        ' all three tables, after confirmation.
        If n = 0 And Not (recipeno = 0) Then
            If MsgBox("Are you sure you want to remove this recipe?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                cn4.Execute("delete * from recipes where r=" & recipeno)
                cn4.Execute("delete * from recs where r=" & recipeno)
                cn4.Execute("delete * from alters where r=" & recipeno)
            End If
        Else
            Try
                rs4.Close()
            Catch
            End Try
            Dim instructions As String
            ' Loads any saved cooking instructions; a missing row or field leaves the text area
            ' blank.
            Try
                rs4.Open("Select * From recipes where r=" & recipeno, cn4, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                instructions = rs4.Fields("cook").Value
            Catch
                instructions = ""
            Finally
                ' rs4 is not open when the query failed.
                Try
                    rs4.Close()
                Catch
                End Try
            End Try
            ' Builds the cooking page: name box, instructions area, a cookspan placeholder and a
            ' list of every cooking type in the watloss table.
            an = "<form name='f'><TABLE CELLSPACING=0 WIDTH=87% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:16;background-color:CornSilk;padding:2'><TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD COLSPAN=2><U>Cooking</U></TD></TR>"
            an = an + "<TR><TD ALIGN=CENTER colspan=2>Recipe Name: <input type=text ID='recipename' maxlength=255 size=54 value='" + Replace(recipename, "'", "&#39;") + "'></TD></TR>"
            an = an + "<TR><TD ALIGN=CENTER colspan=2><TEXTAREA ID='instr' COLS=80 ROWS=5 WRAP=VIRTUAL>" + instructions + "</TEXTAREA></TD></TR>"
            an = an + "<TR ALIGN=LEFT><TD VALIGN=MIDDLE>Type instructions for cooking above and select the nearest cooking method on the right. Major cooking losses appear; you can alter them if you wish then click the 'Confirm' button.<BR><SPAN ID='cookspan'></SPAN>"
            an = an + "</TD><TD ALIGN=CENTER>"
            cmd.CommandText = "select type from watloss"
            rs.Close()
            rs = cmd.Execute()
            an = an + "<SELECT ID='typecook' SIZE=20>"
            While rs.EOF = False
                an = an & "<OPTION>" & rs.Fields("type").Value & "</OPTION>"
                rs.MoveNext()
            End While
            an = an + "</SELECT>"
            an = an + "</TD>"
            an = an + "</TR></TABLE></form>"
            chosenfood = -1
            dowhat = "cook"
            WebBrowser2.Navigate(GetPath() & "\blank.htm")
        End If

    End Sub

    ''' <summary>
    ''' Turns the saved recipe into a local food. It adds a diet -2 header row in eaten, sums each
    ''' ingredient's nutrients weighted by its w, scales them to per 100 g, adjusts them by the
    ''' recipe's water value and the alters percentages, then writes 63 nutrient rows.
    ''' </summary>
    Private Sub mnuUserec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUserec.Click

        Dim f As Integer
        Dim m As nuttype
        Dim w As Single

        If recipeno = 0 Then
            MsgBox("You must find a recipe or create a new one and save it first.")
        Else
            Try
                rs3.Close()
            Catch
            End Try
            Try
                ' The new code is one above the highest diet -2 code. With no such rows the max is
                ' null, the addition fails and f starts at 1.
                cmd3.CommandText = "select max(code) from eaten where diet=-2"
                rs3 = cmd3.Execute()
                f = rs3.Fields(0).Value + 1
            Catch
                f = 1
            End Try
            ' Apostrophes are doubled so the name fits in the SQL literal.
            cmd3.CommandText = "select fname from eaten where diet=-2 and fname='" & Replace(recipename, "'", "''") & "'"
            Try
                rs3.Close()
            Catch
            End Try
            rs3 = cmd3.Execute()
            If rs3.EOF = False Then
                MsgBox("You already have food stored locally with this name.")
            Else
                ' Header row of the new local food in eaten.
                rs2.AddNew()
                rs2.Fields("diet").Value = -2
                rs2.Fields("code").Value = f
                rs2.Fields("fname").Value = recipename
                rs2.Update()
                rs2.MoveFirst()
                For a = 1 To 63
                    tot(a) = 0
                Next a
                rs2.MoveFirst()
                w = 0
                rs2.Close()
                ' rs2 now points at the nut table, which receives the nutrient rows below.
                rs2.Open("Select * from nut", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                Try
                    rs4.Close()
                Catch
                End Try
                rs4.Open("Select * From recs where r=" & recipeno, cn4, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                ' w becomes the combined weight of all ingredients in the recipe.
                While rs4.EOF = False
                    If rs4.Fields("r").Value = recipeno Then
                        w = w + rs4.Fields("w").Value
                    End If
                    rs4.MoveNext()
                End While
                rs4.MoveFirst()
                While rs4.EOF = False
                    If rs4.Fields("r").Value = recipeno Then
                        ' The code chooses the source table: above 20000 glob, from 1 to 20000
                        ' foods, 0 or below usa.
                        If rs4.Fields("c").Value > 0 Then
                            If rs4.Fields("c").Value > 20000 Then
                                cmd.CommandText = "Select * from glob where code=" & rs4.Fields("c").Value
                            Else
                                cmd.CommandText = "Select * from foods where code=" & rs4.Fields("c").Value
                            End If
                        Else
                            cmd.CommandText = "select * from usa where code=" & rs4.Fields("c").Value
                        End If
                        rs.Close()
                        rs = cmd.Execute()
                        For a = 1 To 63
                            m = nutan(rs.Fields("anum").Value, a)
                            ' nutan values are per 100 units of weight, so a 150 g ingredient with
                            ' 4 per 100 adds 6.
                            m.nutr = m.nutr * rs4.Fields("w").Value / 100
                            tot(a) = tot(a) + m.nutr
                        Next a
                    End If
                    rs4.MoveNext()
                End While
                rs4.Close()
                rs4.Open("Select * From recipes where r=" & recipeno, cn4, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                Dim watcont As Integer
                watcont = rs4.Fields("water").Value
                ' Converts totals to per 100 of the combined weight: a total of 30 over a w of 600
                ' gives 5.
                For a = 1 To 63
                    tot(a) = tot(a) / w * 100
                Next a
                ' Each value is divided by watcont percent: with watcont 90, a value of 5 becomes
                ' 5.56. Index 22 first has 100 - watcont taken off, so 80 becomes (80 - 10) * 100
                ' / 90 = 77.8.
                For a = 1 To 21
                    tot(a) = tot(a) * 100 / watcont
                Next a
                tot(22) = (tot(22) - (100 - watcont)) * 100 / watcont
                For a = 23 To 63
                    tot(a) = tot(a) * 100 / watcont
                Next a
                rs4.Close()
                rs4.Open("Select * From alters where r=" & recipeno, cn4, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                While rs4.EOF = False
                    ' Each alters row gives a nutrient index m and a percent p to keep: p = 75
                    ' turns 5.56 into 4.17.
                    tot(rs4.Fields("m").Value) = tot(rs4.Fields("m").Value) * rs4.Fields("p").Value / 100
                    rs4.MoveNext()
                End While
                rs4.Close()
                ' One row per nutrient under code f, with its nn name and a warn flag of "R".
                For a = 1 To 63
                    rs2.AddNew()
                    rs2.Fields("code").Value = f
                    rs2.Fields("nn").Value = nn(a)
                    rs2.Fields("nutr").Value = tot(a)
                    rs2.Fields("warn").Value = "R"
                    rs2.Update()
                Next a
                rs2.Close()
                ' rs2 goes back to eaten, and the diet and controls that mnuNewrec_Click changed
                ' are restored.
                rs2.Open("Select * from eaten", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                diet = previousdiet
                ComboBox3.Enabled = True
                ComboBox4.Enabled = True
                Button3.Enabled = True
                Button5.Enabled = True
                mnuDay.Enabled = True
                mnuWeek.Enabled = True
                mnuActanal.Enabled = True
                TextBox1.Text = f
                ' The new code is shown padded to four digits, so 7 becomes "0007".
                Do While Len(TextBox1.Text) < 4
                    TextBox1.Text = "0" + TextBox1.Text
                Loop
                TextBox1.SelectAll()
                TextBox1.Focus()
                doinfo()
            End If
        End If

    End Sub

End Class
