Option Compare Text
Imports System.Windows.Forms
Imports ADOX
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only a page last marked "label" may be saved. The file starts with the lines of blank.htm up
    ''' to and including the first line that contains "BODY ONMOUSEDOWN" at position 2 or later. The
    ''' browser's current body markup and closing tags follow.
    ''' </summary>
    Private Sub mnuSavlab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSavlab.Click
        Dim astring As String
        Dim b As Integer
        ' dowhat is "label" only after mnuLabel_Click has built the food label page.
        If dowhat <> "label" Then
            MsgBox("You do not have a food label to save.")
            GoTo Escape3
        End If
        FileOpen(2, VB6.GetPath & "\blank.htm", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        an = ""
        ' The loop runs until InStr returns more than 1. A line beginning "<BODY ONMOUSEDOWN"
        ' gives 2 and stops it, but the marker in the first column would not.
        Do
            astring = LineInput(2)
            an = an & astring & vbCrLf
        Loop Until InStr(astring, "BODY ONMOUSEDOWN") > 1
        FileClose(2)
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.Filter = "HTML files (*.htm)|*.htm"
        SaveFileDialog1.Title = "Save Analysis as HTML"
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Any extension becomes .htm. For "C:\out\lab.txt" the last dot is at 11, after the
            ' last backslash at 7, so the result is "C:\out\lab.htm". For "C:\my.dir\lab" the dot
            ' (6) lies before the backslash (10), so ".htm" is appended; a name with no dot gives
            ' 0 and is appended too.
            b = InStrRev(SaveFileDialog1.FileName, ".")
            If b <= InStrRev(Replace(SaveFileDialog1.FileName, "/", "\"), "\") Then SaveFileDialog1.FileName = SaveFileDialog1.FileName & ".htm" _
            Else SaveFileDialog1.FileName = Mid(SaveFileDialog1.FileName, 1, b - 1) & ".htm"
            FileOpen(2, SaveFileDialog1.FileName, OpenMode.Output, OpenAccess.Write, OpenShare.LockWrite)
            ' innerHTML is read from the live DOM, so changes that page scripts made after loading
            ' are saved.
            Print(2, an & WebBrowser2.Document.DomDocument.body.innerHTML & "</BODY></HTML>")
            FileClose(2)
        End If


Escape3:
    End Sub

    Private Sub mnuEasy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEasy.Click
        Dim n1 As Integer
        Dim j As Integer(), fn As String
        Dim e1 As Exception
        ' diet holds -1 while the recipe section is active.
        If diet = -1 Then
            MsgBox("You can not do this while in recipe section.")
            Exit Sub
        End If
        ' The easy data file is based in html.
        cmd.CommandText = "select * from webdiets"
        ' rs is one shared recordset reused by every menu handler, so each handler closes it
        ' before running a new query.
        rs.Close()
        rs = cmd.Execute()
        an = ""
        ' Template rows are consumed strictly by position. The first 40 form the page head that
        ' comes before the generated food data.
        For a = 1 To 40 ' Get first 40 non-brand lines
            an = an & rs.Fields("line").Value & vbCrLf
            rs.MoveNext()
        Next
        Try
            ' Ordering by meal, then id, numbers each meal's foods in the order they were entered.
            cmd3.CommandText = "select * from eaten where diet=" & diet & " and day=" & day _
            & " order by meal,id"
            Try
                rs3.Close()
            Catch
            End Try
            rs3 = cmd3.Execute()
            n = 0
            ' j(0..6) holds one running counter per meal value. A meal outside 0 to 6 raises an
            ' index error, which the outer Catch reports as the worksheet message.
            ReDim j(6)
            Do While Not rs3.EOF
                ' Rows with anum of 0 or less are skipped. n counts only the kept foods, so the
                ' script arrays stay dense from 0.
                If rs3.Fields("anum").Value > 0 Then
                    an = an & "d[" & n & "]='" & Replace(rs3.Fields("fname").Value & "", "'", "\'") & "';" & vbCrLf
                    ' Columns 1 to 5 of nutan for the food fill five parallel arrays, all indexed
                    ' by n.
                    an = an & "en[" & n & "]=" & nutan(rs3.Fields("anum").Value, 1).nutr & ";" & vbCrLf
                    an = an & "fa[" & n & "]=" & nutan(rs3.Fields("anum").Value, 2).nutr & ";" & vbCrLf
                    an = an & "sf[" & n & "]=" & nutan(rs3.Fields("anum").Value, 3).nutr & ";" & vbCrLf
                    an = an & "sg[" & n & "]=" & nutan(rs3.Fields("anum").Value, 4).nutr & ";" & vbCrLf
                    an = an & "df[" & n & "]=" & nutan(rs3.Fields("anum").Value, 5).nutr & ";" & vbCrLf
                    an = an & "por[" & n & "]=" & rs3.Fields("amt").Value & ";" & vbCrLf
                    ' meal[m][k]=n points to the flat index of the k-th food in meal m. For foods
                    ' in meals 0, 0 and 2 this gives meal[0][0]=0, meal[0][1]=1 and meal[2][0]=2.
                    an = an & "meal[" & rs3.Fields("meal").Value & "][" & j(rs3.Fields("meal").Value) & "]=" & n & ";" & vbCrLf
                    j(rs3.Fields("meal").Value) += 1
                    n = n + 1
                End If
                rs3.MoveNext()
            Loop
            ' The cursor sits on row 41 after the head loop. These 1848 moves leave it on row 1889
            ' without copying the rows in between.
            For a = 41 To 1888 ' 41-1888 current foods
                rs.MoveNext()
            Next
            For a = 1889 To 1931 'group,act,parts
                an = an & rs.Fields("line").Value & vbCrLf
                rs.MoveNext()
            Next
            ' No line break is added, so the next template row continues on the same line as these
            ' four sensitivity assignments.
            an = an & "sens=" & sens & ";satsens=" & satsens & ";nmessens=" & nmessens & ";fibsens=" & fibsens & ";"
            ' One template row is skipped; the generated sensitivity line takes its place.
            rs.MoveNext()
            Do While Not rs.EOF
                an = an & rs.Fields("line").Value & vbCrLf
                rs.MoveNext()
            Loop
            SaveFileDialog1.FileName = ""
            SaveFileDialog1.Filter = "HTML files (*.htm)|*.htm"
            SaveFileDialog1.Title = "Easy Screen File"
            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                n1 = InStrRev(SaveFileDialog1.FileName, ".")
                If n1 <= InStrRev(Replace(SaveFileDialog1.FileName, "/", "\"), "\") Then SaveFileDialog1.FileName = SaveFileDialog1.FileName & ".htm" _
                Else SaveFileDialog1.FileName = Mid(SaveFileDialog1.FileName, 1, n1 - 1) & ".htm"
                Try
                    FileOpen(2, SaveFileDialog1.FileName, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
                    Print(2, an)
                    FileClose(2)
                    fn = SaveFileDialog1.FileName
                    ' fn is cut back to the folder, keeping its trailing separator (a file dialog
                    ' under Mono gives "/").
                    For a = Len(fn) To 1 Step -1
                        If Mid(fn, a, 1) = "\" Or Mid(fn, a, 1) = "/" Then
                            fn = Mid(fn, 1, a)
                            Exit For
                        End If
                    Next
                    ' The face images are copied into the folder of the saved page.
                    FileCopy(VB6.GetPath & "\face-0.gif", fn & "\face-0.gif") ' used in mon
                    FileCopy(VB6.GetPath & "\face-1.gif", fn & "\face-1.gif") ' used in mon
                    FileCopy(VB6.GetPath & "\face-2.gif", fn & "\face-2.gif")
                    FileCopy(VB6.GetPath & "\face-3.gif", fn & "\face-3.gif")
                    FileCopy(VB6.GetPath & "\face-4.gif", fn & "\face-4.gif")
                    FileCopy(VB6.GetPath & "\face-5.gif", fn & "\face-5.gif")
                    FileCopy(VB6.GetPath & "\face-6.gif", fn & "\face-6.gif")
                Catch e1
                    MsgBox(e1.Message)
                End Try
                dowhat = "easy"
                WebBrowser2.Navigate(SaveFileDialog1.FileName)
            End If
        Catch
            ' It's possible to get here with a form open that is not
            ' a worksheet.
            MsgBox("You must have a worksheet open.")
        End Try
    End Sub

    ''' <summary>
    ''' The page text is built into the shared field an from the first 12 template rows, generated
    ''' image sources and the rows from 26 onward. The browser then loads blank.htm; this handler
    ''' writes an nowhere itself.
    ''' </summary>
    Private Sub mnuSteasy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSteasy.Click
        ' The easy data file is based in html.
        Dim astring As String, temp As String, pat As String
        cmd.CommandText = "select * from webdiets"
        rs.Close()
        rs = cmd.Execute()
        an = ""
        For a = 1 To 12 ' Get first 12 non-brand lines
            an = an & rs.Fields("line").Value & vbCrLf
            rs.MoveNext()
        Next
        ' Add path for pictures
        pat = VB6.GetPath
        temp = ""
        ' Backslashes become forward slashes so the path works inside script image URLs; for
        ' example "C:\Diet" becomes "C:/Diet".
        For a = 1 To Len(pat)
            astring = Mid(pat, a, 1)
            If astring = "\" Then astring = "/"
            temp = temp & astring
        Next

        ' face[k] gets face-(k+1).gif for k from 0 to 5, and face[6] gets face-0.gif. face[0]
        ' itself is never created here, and all these statements run together with no line breaks.
        an = an & "face[0].src=" & Chr(34) & temp & "/face-1.gif" & Chr(34) & ";"
        an = an & "face[1]=new Image();"
        an = an & "face[1].src=" & Chr(34) & temp & "/face-2.gif" & Chr(34) & ";"
        an = an & "face[2]=new Image();"
        an = an & "face[2].src=" & Chr(34) & temp & "/face-3.gif" & Chr(34) & ";"
        an = an & "face[3]=new Image();"
        an = an & "face[3].src=" & Chr(34) & temp & "/face-4.gif" & Chr(34) & ";"
        an = an & "face[4]=new Image();"
        an = an & "face[4].src=" & Chr(34) & temp & "/face-5.gif" & Chr(34) & ";"
        an = an & "face[5]=new Image();"
        an = an & "face[5].src=" & Chr(34) & temp & "/face-6.gif" & Chr(34) & ";"
        an = an & "face[6]=new Image();"
        an = an & "face[6].src=" & Chr(34) & temp & "/face-0.gif" & Chr(34) & ";"
        ' These 13 moves take the cursor from row 13 to row 26.
        For a = 13 To 25 	' sub 1-13
            rs.MoveNext()
        Next
        Do While Not rs.EOF
            an = an & rs.Fields("line").Value & vbCrLf
            rs.MoveNext()
        Loop
        dowhat = "standard"
        WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
    End Sub

    ''' <summary>
    ''' One handler colours whichever of the two text boxes raised the event.
    ''' </summary>
    Private Sub TextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus, TextBox2.GotFocus
        sender.BackColor = Color.GreenYellow
    End Sub
    Private Sub TextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus, TextBox2.LostFocus
        sender.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' The quiz page covers only the current meal. Each food's 14 nutrient values are written as
    ''' percentages of drv.
    ''' </summary>
    Private Sub mnuCrQuiz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCrQuiz.Click
        Dim i As Integer
        ' drv(2) being 0 is the condition this check takes to mean the DRVs are not for
        ' over-7-year-olds.
        If drv(2) = 0 Then
            MsgBox("You can only create a quiz based on DRVs for over 7-year-olds.")
            Exit Sub
        End If
        cmd.CommandText = "select * from quiz"
        rs.Close()
        rs = cmd.Execute()
        an = ""
        ' The first 27 quiz rows form the page head.
        For a = 1 To 27
            an = an & rs.Fields("line").Value & vbCrLf
            rs.MoveNext()
        Next
        Try

            cmd3.CommandText = "select * from eaten where diet=" & diet & " and day=" & day _
            & " and meal=" & meal
            Try
                rs3.Close()
            Catch
            End Try
            rs3 = cmd3.Execute()
            n = 0
            Do While Not rs3.EOF
                If rs3.Fields("anum").Value > 0 Then
                    an = an & "food[" & n & "]='" & Replace(RTrim(rs3.Fields("fname").Value), "'", "\'") & "';" & vbCrLf
                    For a = 1 To 14
                        ' Each value is nutr*100/drv(a). For example, nutr 15 against a drv of 50
                        ' gives 30 in nut[a-1][n].
                        an = an & "nut[" & (a - 1) & "][" & n & "]=" & nutan(rs3.Fields("anum").Value, a).nutr * 100 / drv(a) & ";" & vbCrLf
                    Next
                    n = n + 1
                End If
                rs3.MoveNext()
            Loop
            ' The generated script asks 10 questions, so at least 10 kept foods are needed. Exit
            ' Sub here leaves the page unsaved and unshown.
            If n < 10 Then
                MsgBox("You need at least 10 foods in the meal to make a quiz.")
                Exit Sub
            End If
            ' These 1210 moves take the cursor from row 28 to row 1238.
            For a = 28 To 1237
                rs.MoveNext()
            Next
            ' The generated script opens a 10-pass loop, and each pass draws an index from 0 to
            ' n-1. With n=12 and a draw of 0.99, num becomes 11.88 and parseInt gives 11. The loop
            ' body and closing braces come from rows 1238 to 1346; any later rows are left out.
            an = an & "cor=0;tot=0;function start(){quiz();}"
            an = an & "function quiz(){document.getElementById('nbut').style.visibility='hidden';"
            an = an & "for(nf=0;nf<10;nf++){num=Math.random();num=num*" & n & ";num=parseInt(num);"
            For a = 1238 To 1346 	' sub 1-15
                an = an & rs.Fields("line").Value & vbCrLf
                rs.MoveNext()
            Next
            SaveFileDialog1.FileName = ""
            SaveFileDialog1.Filter = "HTML files (*.htm)|*.htm"
            SaveFileDialog1.Title = "Quiz File"
            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                i = InStrRev(SaveFileDialog1.FileName, ".")
                If i <= InStrRev(Replace(SaveFileDialog1.FileName, "/", "\"), "\") Then SaveFileDialog1.FileName = SaveFileDialog1.FileName & ".htm" _
                Else SaveFileDialog1.FileName = Mid(SaveFileDialog1.FileName, 1, i - 1) & ".htm"
                Try
                    FileOpen(2, SaveFileDialog1.FileName, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
                    Print(2, an)
                    FileClose(2)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                ' As for the easy screen, the saved page is shown only when the dialog was accepted.
                dowhat = "quiz"
                WebBrowser2.Navigate(SaveFileDialog1.FileName)
            End If
        Catch
            MsgBox("Problem accessing workspace.")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' The whole quiz table is copied unchanged into an, with no foods inserted, and blank.htm is
    ''' loaded.
    ''' </summary>
    Private Sub mnuQuiz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuQuiz.Click
        cmd.CommandText = "select * from quiz"
        rs.Close()
        rs = cmd.Execute()
        an = ""
        Do While Not rs.EOF
            an = an & rs.Fields("line").Value & vbCrLf
            rs.MoveNext()
        Loop
        dowhat = "standard"
        WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
    End Sub

End Class
