Option Compare Text
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens an existing workspace (.wd8) as New workspace does after its copy: both connections,
    ''' the settings, the title, day and meal, and the worksheet of person 1.
    ''' </summary>
    Private Sub mnuOpwsp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpwsp.Click
        If diet = -1 Then
            MsgBox("You can not open a workspace when constructing a recipe.")
            Exit Sub
        End If
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "WinDiets workspace files (*.wd8)|*.wd8"
        OpenFileDialog1.Title = "Open Workspace"
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            diet = 1
            openworkspace(OpenFileDialog1.FileName, 1)
        End If
    End Sub

    ''' <summary>
    ''' List meal: shows the worksheet of the current diet, day and meal.
    ''' </summary>
    Private Sub mnuFlist_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFlist.Click
        If cn3.State = ObjectStateEnum.adStateClosed Then MsgBox("You must have a worksheet open.") : Exit Sub
        Try
            doinfo()
        Catch
            MsgBox("You must have a worksheet open.")
        End Try
    End Sub

    ''' <summary>
    ''' Enter in the code box or the weight box. A search word in TextBox1 lists the matching foods
    ''' of the source chosen in ComboBox1; a code with a weight in TextBox2 (ounces when CheckBox1
    ''' is ticked) adds the food to the current diet, day and meal. Codes 1-4999 are local foods,
    ''' 0 or below US foods, above 20000 global foods, the rest UK foods.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Dim code As Integer
        Dim amt As Single
        Dim found As ADODB.Recordset
        If e.KeyChar <> ControlChars.Cr Then Exit Sub
        e.Handled = True
        If Not IsNumeric(TextBox1.Text) Then
            Select Case ComboBox1.SelectedIndex
                Case 1 : cmd.CommandText = "select * from usa order by " & lan
                Case 3 : cmd.CommandText = "select * from glob order by fname"
                Case Else : cmd.CommandText = "select * from foods order by fname"
            End Select
            Timer1.Enabled = False
            putfindonscreen(0)
            Exit Sub
        End If
        If Val(TextBox2.Text) <= 0 Then
            TextBox2.Focus()
            Exit Sub
        End If
        code = CInt(Val(TextBox1.Text))
        amt = Val(TextBox2.Text)
        If CheckBox1.Checked Then amt = amt * 28.35
        Try
            If code > 0 And code < 5000 Then
                cmd3.CommandText = "select anum,fname from eaten where diet=-2 and code=?"
                Try
                    rs3.Close()
                Catch
                End Try
                rs3 = cmd3.Execute(, New Object() {code})
                found = rs3
            Else
                If code <= 0 Then
                    cmd.CommandText = "select anum,fname from usa where code=?"
                ElseIf code > 20000 Then
                    cmd.CommandText = "select anum,fname from glob where code=?"
                Else
                    cmd.CommandText = "select anum,fname from foods where code=?"
                End If
                rs.Close()
                rs = cmd.Execute(, New Object() {code})
                found = rs
            End If
            If found.EOF Then
                MsgBox("There is no food with the code " & TextBox1.Text & ".")
                Exit Sub
            End If
            rs2.AddNew()
            rs2.Fields("diet").Value = diet
            rs2.Fields("day").Value = day
            rs2.Fields("meal").Value = meal
            rs2.Fields("code").Value = code
            rs2.Fields("anum").Value = found.Fields("anum").Value
            rs2.Fields("amt").Value = amt
            rs2.Fields("fname").Value = found.Fields("fname").Value
            rs2.Update()
            doinfo()
            TextBox1.Text = ""
            TextBox2.Text = ""
            TextBox1.Focus()
        Catch
            MsgBox("You must have a worksheet open.")
        End Try
    End Sub

    ''' <summary>
    ''' The day chosen in ComboBox3; the worksheet follows it when it is showing.
    ''' </summary>
    Private Sub ComboBox3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboBox3.TextChanged
        If ComboBox3.SelectedIndex < 0 Then Exit Sub
        day = ComboBox3.SelectedIndex + 1
        If dowhat = "list" Then doinfo()
    End Sub

    ''' <summary>
    ''' The meal chosen in ComboBox4; the worksheet follows it when it is showing.
    ''' </summary>
    Private Sub ComboBox4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboBox4.TextChanged
        If ComboBox4.SelectedIndex < 0 Then Exit Sub
        meal = ComboBox4.SelectedIndex + 1
        If dowhat = "list" Then doinfo()
    End Sub

    ''' <summary>
    ''' Previous meal: the last meal of the day before after the first meal of a day.
    ''' </summary>
    Private Sub Button3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button3.Click
        If meal > 1 Then
            ComboBox4.SelectedIndex = meal - 2
        ElseIf day > 1 Then
            ComboBox3.SelectedIndex = day - 2
            ComboBox4.SelectedIndex = ComboBox4.Items.Count - 1
        End If
    End Sub

    ''' <summary>
    ''' Next meal: the first meal of the next day after the last meal of a day.
    ''' </summary>
    Private Sub Button5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button5.Click
        If meal < ComboBox4.Items.Count Then
            ComboBox4.SelectedIndex = meal
        ElseIf day < ComboBox3.Items.Count Then
            ComboBox3.SelectedIndex = day
            ComboBox4.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The person page of the current diet, which Confirm ("person") saves: the age/sex group of
    ''' the DRVs in agesex order, age, sex (the span's text, set by the Male and Female buttons),
    ''' weight, height, name, address and comments.
    ''' </summary>
    Private Sub mnuEditPerson_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEditPerson.Click
        If diet = -1 Then
            MsgBox("You can not edit a person when constructing a recipe.")
            Exit Sub
        End If
        Try
            cmd3.CommandText = "select * from person where diet=?"
            Try
                rs3.Close()
            Catch
            End Try
            rs3 = cmd3.Execute(, New Object() {diet})
            an = "<TABLE CELLSPACING=0 WIDTH=80% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'><TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD COLSPAN=2><U>Person data</U></TD></TR>"
            an = an & "<TR><TD>Age/sex group (DRVs)</TD><TD><select id='agesex'>"
            cmd.CommandText = "select * from drvs order by agesex"
            rs.Close()
            rs = cmd.Execute()
            Do While Not rs.EOF
                an = an & "<option" & IIf(rs.Fields("agesex").Value = rs3.Fields("agesex").Value, " selected", "") & ">" & rs.Fields("name").Value & "</option>"
                rs.MoveNext()
            Loop
            an = an & "</select></TD></TR>"
            an = an & "<TR><TD>Age (years)</TD><TD><input type=text id='age' value=""" & rs3.Fields("age").Value & """></TD></TR>"
            an = an & "<TR><TD>Sex</TD><TD><span id='sex'>" & rs3.Fields("sex").Value & "</span> <input type=button value='Male' onclick='document.getElementById(""sex"").innerHTML=""M""'>"
            an = an & "<input type=button value='Female' onclick='document.getElementById(""sex"").innerHTML=""F""'></TD></TR>"
            an = an & "<TR><TD>Weight (kg)</TD><TD><input type=text id='wt' value=""" & rs3.Fields("wt").Value & """></TD></TR>"
            an = an & "<TR><TD>Height (m)</TD><TD><input type=text id='ht' value=""" & rs3.Fields("ht").Value & """></TD></TR>"
            an = an & "<TR><TD>Name</TD><TD><input type=text id='name' style='width:300' value=""" & Replace(rs3.Fields("name").Value & "", """", "&quot;") & """></TD></TR>"
            an = an & "<TR><TD>Address</TD><TD><textarea id='address' rows=3 cols=40>" & rs3.Fields("address").Value & "</textarea></TD></TR>"
            an = an & "<TR><TD>Comments</TD><TD><textarea id='comments' rows=5 cols=40>" & rs3.Fields("comments").Value & "</textarea></TD></TR></TABLE>"
            dowhat = "person"
            WebBrowser2.Navigate(GetPath() & "\blank.htm")
        Catch
            MsgBox("You must have a worksheet open.")
        End Try
    End Sub

    ''' <summary>
    ''' Reads a diet file (.di8) as Save diet file writes it into the current person: the day and
    ''' meal, the foods of each day and meal, the local foods (found by their name, added when the
    ''' workspace lacks them) and the person's data.
    ''' </summary>
    Private Sub mnuOpendiet_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpendiet.Click
        Dim foods As New List(Of Object())
        Dim newcodes As New Dictionary(Of Integer, Integer)
        Dim values(,) As Single
        Dim warns(,) As String
        Dim person(8) As String
        Dim i, j, m, fileday, filemeal, k, count, nlocal, newcode As Integer
        Dim fcode, fanum As Integer, fname As String = "", famt As Single
        Dim lname As String
        If diet = -1 Then MsgBox("You can not open a diet file while constructing a recipe.") : Exit Sub
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "WinDiets diet files (*.di8)|*.di8"
        OpenFileDialog1.Title = "Open Diet File"
        If OpenFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        Try
            FileOpen(2, OpenFileDialog1.FileName, OpenMode.Input, OpenAccess.Read, OpenShare.Default)
            LineInput(2)
            fileday = Val(LineInput(2))
            filemeal = Val(LineInput(2))
            For i = 0 To 7
                For j = 0 To 6
                    count = Val(LineInput(2))
                    For m = 1 To count
                        Input(2, fcode)
                        Input(2, fanum)
                        Input(2, fname)
                        Input(2, famt)
                        foods.Add(New Object() {i, j, fcode, fanum, fname, famt})
                    Next
                Next
            Next
            nlocal = Val(LineInput(2)) + 1
            ReDim values(nlocal, 63), warns(nlocal, 63)
            For k = 1 To nlocal
                For i = 1 To 63
                    Input(2, warns(k, i))
                    values(k, i) = Val(LineInput(2))
                Next
            Next
            For k = 1 To nlocal
                lname = RTrim(LineInput(2) & LineInput(2))
                ' A local food of the same name in this workspace is used; otherwise it is added.
                cmd3.CommandText = "select code from eaten where diet=-2 and fname=?"
                Try
                    rs3.Close()
                Catch
                End Try
                rs3 = cmd3.Execute(, New Object() {lname})
                If Not rs3.EOF Then
                    newcode = rs3.Fields("code").Value
                Else
                    cmd3.CommandText = "select max(code) from eaten where diet=-2"
                    rs3.Close()
                    rs3 = cmd3.Execute
                    If IsDBNull(rs3.Fields(0).Value) Then newcode = 1 Else newcode = rs3.Fields(0).Value + 1
                    rs2.AddNew()
                    rs2.Fields("diet").Value = -2
                    rs2.Fields("code").Value = newcode
                    rs2.Fields("fname").Value = lname
                    rs2.Update()
                    cmd3.CommandText = "insert into nut (code, nn, nutr, warn) values (?, ?, ?, ?)"
                    For i = 1 To 63
                        cmd3.Execute(, New Object() {newcode, nn(i), values(k, i), warns(k, i)})
                    Next
                End If
                ' The file keeps no codes for its local foods: each goes with the diet's local
                ' foods that carry the name written for it (at most 52 characters).
                For Each food As Object() In foods
                    If food(3) = 0 And RTrim(Mid(food(4), 1, 52)) = lname Then newcodes(food(2)) = newcode
                Next
            Next
            For i = 1 To 8
                person(i) = LineInput(2)
            Next
            FileClose(2)
            For Each food As Object() In foods
                rs2.AddNew()
                rs2.Fields("diet").Value = diet
                rs2.Fields("day").Value = food(0)
                rs2.Fields("meal").Value = food(1)
                If food(3) = 0 Then rs2.Fields("code").Value = newcodes(food(2)) Else rs2.Fields("code").Value = food(2)
                rs2.Fields("anum").Value = food(3)
                rs2.Fields("fname").Value = food(4)
                rs2.Fields("amt").Value = food(5)
                rs2.Update()
            Next
            cmd3.CommandText = "update person set agesex=?, age=?, sex=?, wt=?, ht=?, name=?, address=?, comments=? where diet=?"
            cmd3.Execute(, New Object() {Val(person(1)), Val(person(2)), Trim(person(3)), Val(person(4)), Val(person(5)), Trim(person(6)), Trim(person(7)), Trim(person(8)), diet})
            getdrvs(Val(person(1)))
            day = fileday
            meal = filemeal
            If custom = False Then
                ComboBox3.SelectedIndex = day - 1
                ComboBox4.SelectedIndex = meal - 1
            End If
            doinfo()
        Catch ex As Exception
            FileClose(2)
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
