Option Compare Text
Option Strict Off
Option Explicit On
Imports ADOX
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	'dimension variables used

	Private Sub putfindonscreen(ByVal ftex As Integer)

        If n1 > 0 Then 'advanced find
            adfindonscreen(ftex)
        Else 'standard find

            Dim b1 As Single, b2 As Integer
            Dim hexString1, star As String
            Dim factor As nuttype
            Dim connam As String
            ' Index 1 searches the column named by lan instead of fname.
            If ComboBox1.SelectedIndex = 1 Then
                connam = lan
            Else
                connam = "fname"
            End If
            ' Running cmd again gives a fresh recordset, starting at the first row, for whatever
            ' query the caller set.
            rs.Close()
            rs = cmd.Execute
            'open the combo box
            an = "<form name='f'><select name='foodch' size=30 style='height:470;width:380;font-size:12;background-color:CornSilk'>"
            n = 0
            star = ""
            Do While Not rs.EOF
                ' Listing stops once 3424 matches (indices 0 to 3423) have been taken, which is
                ' the same bound as the local arrays in adfindonscreen and putinorder.
                If n > 3423 Then
                    MsgBox("There are more foods than shown, try to be more specific.")
                    Exit Do
                End If
                factor.nutr = 0
                factor.warn = "N"
                If trueversion = 0 Then
                    ' The nutrient file holds 63 fixed records per food, one per nutrient, so
                    ' record = (anum - 1) * 63 + nutrient number; for anum 3 and nutrient 5 that
                    ' is 131. Here nutrient 1 is read only to test its N flag.
                    d = ((rs.Fields("anum").Value - 1) * 63) + 1
                    FileGet(1, factor, d)
                    If factor.warn = "N" Then GoTo nextone
                End If
                ' With ftex = 1 every row of the query is listed without testing the typed text.
                ' Otherwise the text match ignores case.
                If InStr(CType(rs.Fields(connam).Value, String), TextBox1.Text, CompareMethod.Text) > 0 Or ftex = 1 Then
                    If fibycomp = True Then
                        star = ""
                        a = 0
                        c = 0
                        ' The ficomp criteria are re-read for each food, and row b is paired with
                        ' nutrient b by position. a counts the selected rows, and c counts those
                        ' whose value lies within min to max inclusive.
                        cmd3.CommandText = "select * from ficomp"
                        Try
                            rs3.Close()
                        Catch
                        End Try
                        rs3 = cmd3.Execute
                        For b = 1 To 63
                            If rs3.Fields("sel").Value = True Then
                                factor = nutan(rs.Fields("anum").Value, b)
                                If factor.nutr >= rs3.Fields("min").Value And factor.nutr <= rs3.Fields("max").Value Then c = c + 1
                                a = a + 1
                            End If
                            rs3.MoveNext()
                        Next b
                        ' A star marks foods that meet every selected criterion. If no row is
                        ' selected, a and c are both 0, so every food gets the star.
                        If a = c Then star = "* "
                    End If

                    If drv(ComboBox2.SelectedIndex + 1) = 0 Then 'no drv - display without factor extraction
                        an = an & "<option>" & star & rs.Fields(connam).Value & "</option>"
                    Else 'work out drv
                        ' The shade scales the chosen nutrient against its reference value: b2 =
                        ' 255 - Int(nutr * 255 / drv), floored at 0, is used for both red and
                        ' green while blue stays FF. With 5 against a reference of 20, b1 is 63.75
                        ' and b2 is 192, giving #C0C0FF; at or above the reference it gives
                        ' #0000FF, and 0 gives white.
                        d = ((rs.Fields("anum").Value - 1) * 63) + ComboBox2.SelectedIndex + 1
                        FileGet(1, factor, d)
                        b1 = factor.nutr * 255 / drv(ComboBox2.SelectedIndex + 1)
                        b2 = 255 - Int(b1)
                        If b2 < 0 Then b2 = 0
                        hexString1 = Hex(b2)
                        If Len(hexString1) = 1 Then hexString1 = "0" & hexString1
                        Select Case ComboBox1.SelectedIndex
                           Case 0, 1, 3
                              ' Foods flagged N for this nutrient are shown in red instead of
                              ' shaded.
                              If factor.warn = "N" Then
                                 an = an & "<option style=""background-color:red"">" & star & rs.Fields(connam).Value & "</option>"
                              Else
                                 an = an & "<option style=""background-color:#" & hexString1 & hexString1 & "FF"">" & star & rs.Fields(connam).Value & "</option>"
                              End If
                        End Select
                    End If
                    ' The code is stored at the same position as the option just added, so option
                    ' k maps back to findcode(k).
                    findcode(n) = rs.Fields("code").Value
                    n = n + 1
                End If
nextone:        rs.MoveNext()
            Loop
            an = an & "</select></form>" & "<span id='portion' style='position:absolute;top:0;left:445;width:335'></span>"
            an = an & "<span id='adn' style='visibility:hidden'></span>"
            'graph
            For a = 0 To 46
                b2 = Int(255 * a / 46)
                hexString1 = Hex(b2)
                If Len(hexString1) = 1 Then hexString1 = "0" & hexString1
                an = an & "<span style='position:absolute;left:400;top:" & (10 + a * 10) & ";width:20;font-size:10;height:10;background-color:#" & hexString1 & hexString1
                an = an & "FF'></span>"
            Next a
            an = an & "<span style='position:absolute;left:420;top:0;font-size:10'>DRV</SPAN>"
            an = an & "<span style='position:absolute;left:422;top:10;font-size:10'>100%</SPAN>"
            an = an & "<span style='position:absolute;left:422;top:125;font-size:10'>75%</SPAN>"
            an = an & "<span style='position:absolute;left:422;top:240;font-size:10'>50%</SPAN>"
            an = an & "<span style='position:absolute;left:422;top:355;font-size:10'>25%</SPAN>"
            an = an & "<span style='position:absolute;left:422;top:470;font-size:10'>0%</SPAN>"

            ' The markup is only held in an here, and no food is selected yet. dowhat records
            ' which kind of page it is before the blank page is loaded.
            chosenfood = -1
            dowhat = "find"
            WebBrowser2.Navigate(GetPath() & "\blank.htm")
        End If
    End Sub
	''' <summary>
	''' Fills nut with one figure per matching food from the nutrient file: the n1 amount, the n1 to
	''' n2 ratio times fac, or the grams needed to reach exch. The warn flag is Z for a zero divisor
	''' and N for missing data.
	''' </summary>
	Private Sub adfindonscreen(ByVal ftex As Integer)

		Dim code1 As String
		Dim descrip(3423) As String
		Dim factor As nuttype
		Dim con As String
        If ComboBox1.SelectedIndex = 1 Then
            con = lan
        Else
            con = "fname"
        End If
        rs.Close()
        rs = cmd.Execute
        n = 0
        factor.nutr = 0
        factor.warn = "N"
        Do While Not rs.EOF
            If n > 3423 Then
                MsgBox("There are more foods than shown, try to be more specific.")
                Exit Do
            End If
            If InStr(CType(rs.Fields(con).Value, String), TextBox1.Text, CompareMethod.Text) > 0 Or ftex = 1 Then
                d = ((rs.Fields("anum").Value - 1) * 63) + n1
                ' Reads the n1 record straight into nut(n), which then holds the amount per 100 g
                ' and its flag.
                FileGet(1, nut(n), d)
                'get n2
                If n2 > 0 Then
                    d = ((rs.Fields("anum").Value - 1) * 63) + n2
                    FileGet(1, factor, d)
                    If factor.nutr = 0 Then
                        nut(n).nutr = 0
                        nut(n).warn = "Z"
                    Else
                        ' Ratio mode: an n1 value of 12 with fac 100 and an n2 value of 4 gives
                        ' 300.
                        nut(n).nutr = (nut(n).nutr * fac) / factor.nutr
                    End If
                    ' An N flag on either nutrient overrides the ratio and shows 0.
                    If nut(n).warn = "N" Or factor.warn = "N" Then
                        nut(n).warn = "N"
                        nut(n).nutr = 0
                    End If
                ElseIf exch > 0 Then 'find out amount of food to get exch amount of n1
                    If nut(n).nutr = 0 Then
                        nut(n).nutr = 0
                        nut(n).warn = "Z"
                    Else
                        ' Values are per 100 g, so grams needed = exch * 100 / amount. Wanting 10
                        ' from a food with 2.5 per 100 g gives 400.
                        nut(n).nutr = (exch * 100) / nut(n).nutr
                    End If
                End If
                findcode(n) = rs.Fields("code").Value
                descrip(n) = rs.Fields(con).Value
                ord(n) = n
                n = n + 1
            End If
            rs.MoveNext()
        Loop
        ' n becomes the last filled index. With no matches it is -1, so both the sort and the row
        ' loop do nothing.
        n = n - 1
        'put in order if order box is checked
        If mnuOrder.Checked = True Then
            putinorder()
        End If
        'put results into table
        an = "<TABLE CELLSPACING=0 WIDTH=70% ALIGN=center STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'><TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD COLSPAN=2></TD></TR>"
        ' The header names the mode: plain amount with its unit, grams needed, or the ratio with
        ' its factor.
        If n2 = 0 And exch = 0 Then
            an = an & "<tr style='background-color:GreenYellow'><td align=center>" & nn(n1) & " (" & uni(n1) & ")</td><td></td></tr>"
        End If
        If n2 = 0 And exch > 0 Then
            an = an & "<tr style='background-color:GreenYellow'><td align=center>g " & nn(n1) & "</td><td></td></tr>"
        End If
        If n2 > 0 Then
            an = an & "<tr style='background-color:GreenYellow'><td align=center>" & nn(n1) & "*" & fac & "/" & nn(n2) & "</td><td></td></tr>"
        End If
        For a = 0 To n
            ' Str puts a leading space before a non-negative number, and Mid from position 2 drops
            ' it, so 1234 gives "1234" for the span id.
            code1 = Mid(Str(findcode(ord(a))), 2, Len(Str(findcode(ord(a)))) - 1)
            ' Rows follow ord. The value cell shows the warn flag followed by the value rounded to
            ' 2 places, and the button writes the food code into the hidden chg span.
            an = an & "<TR ALIGN=LEFT><TD align=center valign=top>" & nut(ord(a)).warn & Math.Round(nut(ord(a)).nutr, 2) & "</TD><TD align=center><input type=button value='" & Replace(descrip(ord(a)), "'", "&#39;") & "' onclick='document.getElementById(""chg"").innerHTML=""" & findcode(ord(a)) & """' style='border:0;width:480;background-color:aliceblue;text-align:left'>" & "<span id='" & code1 & "'></span></TD></TR>"
        Next
        an = an & "</table>" & "<span id='chg' style='visibility:hidden'></span>"
        an = an & "<p align=center style='font-size:12'>WinDiets, Example Nutrition Institute, Sampletown<BR>The Nutrient Databank is Crown copyright and has been reproduced<BR>under licence from the Controller of Her Majesty's Stationery Office.<br>USDA Nutrient Database for Standard Reference, Release No. 20.</p>"

        partword = ""
        ' Unlike the standard find, this result is bound for WebBrowser1, and partword is cleared
        ' first.
        dowhat = "adfind"
        WebBrowser1.Navigate(GetPath() & "\blank.htm")
    End Sub
	''' <summary>
	''' Selection sort of ord into ascending nut().nutr over indices 0 to n. Each pass finds the
	''' smallest value not yet taken, then takes the first untaken index holding it and sets a = n
	''' to end that scan. Ties keep their original order, one per pass, so values 3, 1, 3 give ord
	''' 1, 0, 2.
	''' </summary>
	Private Sub putinorder()
		Dim norder(3423) As Integer
		Dim current_small As Single

		b = 0
		Do While b <= n
			current_small = Single.MaxValue
			For a = 0 To n
				If norder(a) = 0 And nut(a).nutr < current_small Then
					current_small = nut(a).nutr
				End If
			Next a
			For a = 0 To n
				If nut(a).nutr = current_small And norder(a) = 0 Then
					norder(a) = 1
					ord(b) = a
					b = b + 1
					a = n
				End If
			Next a
		Loop
	End Sub
	''' <summary>
	''' Builds the advanced-find settings page. Each select starts with No nutrient, so the selected
	''' index equals the nutrient number with 0 meaning none, and the exch and fac boxes hold the
	''' other inputs.
	''' </summary>
	Private Sub mnuAdfind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAdfind.Click
		an = "<TABLE CELLSPACING=0 WIDTH=80% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'><TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD><U>Advanced find</U></TD></TR><tr style='height:400'><td></td></tr></table>"
		an = an & "<span style='position:absolute;top:80;left:150;font-size:16'>Nutrient 1</span><select id='n1' style='position:absolute;top:80;left:250'>"
		an = an & "<option>No nutrient</option>"
		For a = 1 To 63
			an = an & "<option>" & nn(a) & "</option>"
		Next 
		an = an & "</select><span style='position:absolute;top:80;left:370;font-size:16'>Enter exchange amount if required:</span><input type=text id='exch' style='position:absolute;top:80;left:600;width:50'>"
		an = an & "<span style='position:absolute;top:180;left:150;font-size:16'>Nutrient 2</span><select id='n2' style='position:absolute;top:180;left:250'>"
		an = an & "<option>No nutrient</option>"
		For a = 1 To 63
			an = an & "<option>" & nn(a) & "</option>"
		Next 
		an = an & "</select><span style='position:absolute;top:180;left:450;font-size:16'>Enter factor for ratio:</span><input type=text id='fac' style='position:absolute;top:180;left:600;width:50'>"
		an = an & "<span style='position:absolute;top:250;left:150;width:500'>If you select nutrient 1 alone, WinDiets will present the amount of that nutrient per 100 g when you are finding foods."
		an = an & " If you also enter a number in the exchange box, WinDiets will calculate the amount of food you require to get that amount of nutrient."
		an = an & " If you enter two nutrients, WinDiets will present you with the ratio of them multiplied by the factor you enter in the box. If you do not enter a factor, WinDiets will only present data for nutrient 1."
		dowhat = "adfindset"
		WebBrowser2.Navigate(GetPath() & "\blank.htm")
	End Sub
	''' <summary>
	''' One handler serves all the food-group menu items. The item text picks the group, with single
	''' quotes doubled so it stays a valid SQL literal, and foods come back sorted by name.
	''' </summary>
	Private Sub FindFoods(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fi1.Click, Fi2.Click, Fi3.Click, Fi4.Click, Fi5.Click, Fi6.Click, Fi7.Click, Fi8.Click, Fi9.Click, Fi10.Click, Fi11.Click, Fi12.Click, Fi13.Click, Fi14.Click, Fi15.Click, Fi16.Click, Fi17.Click, Fi18.Click, Fi19.Click, Fi20.Click, Fi21.Click, Fi22.Click, Fi23.Click, Fi24.Click, Fi25.Click, Fi26.Click, Fi27.Click, Fi28.Click, Fi29.Click, Fi30.Click, Fi31.Click, Fi32.Click, Fi33.Click, Fi34.Click, Fi35.Click, Fi36.Click, Fi37.Click, Fi38.Click, Fi39.Click, Fi40.Click, Fi41.Click, Fi42.Click, Fi43.Click, Fi44.Click, Fi45.Click, Fi46.Click, Fi47.Click, Fi48.Click, Fi49.Click, Fi50.Click, Fi51.Click, Fi52.Click, Fi53.Click, Fi54.Click, Fi55.Click, Fi56.Click, Fi57.Click, Fi58.Click, Fi59.Click, Fi60.Click, Fi61.Click, Fi62.Click, Fi63.Click, Fi64.Click, Fi65.Click, Fi66.Click, Fi67.Click, Fi68.Click, Fi70.Click, Fi71.Click, Fi72.Click, Fi73.Click, Fi74.Click, Fi75.Click, Fi76.Click, Fi77.Click, Fi78.Click, Fi79.Click, Fi80.Click, Fi81.Click, Fi82.Click, Fi83.Click, Fi84.Click, Fi85.Click, Fi86.Click, Fi87.Click, Fi88.Click, Fi89.Click, Fi90.Click, Fi91.Click, Fi92.Click, Fi93.Click, Fi94.Click, Fi95.Click, Fi96.Click, Fi97.Click, Fi98.Click, Fi99.Click, Fi100.Click, Fi101.Click, Fi102.Click, Fi103.Click, Fi104.Click, Fi105.Click, Fi106.Click, Fi107.Click
		Timer1.Enabled = False
		' Index 0 makes the search read fname, the only name column this query returns.
		ComboBox1.SelectedIndex = 0
		cmd.CommandText = "Select anum,code,fname,portion,foods.group from foods,typfoods where foods.group=typfoods.group and gnam='" & Replace(CStr(sender.text), "'", "''") & "' order by fname"
		' Passing 1 lists the whole group regardless of the search box.
		putfindonscreen(1)
	End Sub
	''' <summary>
	''' Creates a workspace by copying the workspace.mdb template to the chosen name. It then opens
	''' the file twice, cn3 for cmd3 and cn2 for the eaten recordset, and refreshes the settings and
	''' display.
	''' </summary>
	Private Sub mnuNewwsp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuNewwsp.Click, mnuCusnew.Click
		If diet = -1 Then
			MsgBox("You can not open a workspace when constructing a recipe.")
			Exit Sub
		End If
		' The custom variant is told apart only by the menu item's text.
		If eventSender.text = "New custom workspace" Then
			custom = True
		Else
			custom = False
		End If
		SaveFileDialog1.FileName = ""
		SaveFileDialog1.Filter = "WinDiets workspace files (*.wd8)|*.wd8"
		SaveFileDialog1.Title = "New Workspace"
		If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
			Dim II As Integer
			diet = 1
			' Everything from the first dot in the file name (after the last folder separator)
			' onward is replaced by .wd8, so mydiet.txt becomes mydiet.wd8. A name without a dot
			' just gets the extension added.
			II = InStr(InStrRev(Replace(SaveFileDialog1.FileName, "/", "\"), "\") + 1, SaveFileDialog1.FileName, ".", CompareMethod.Text)
			If II = 0 Then
				SaveFileDialog1.FileName = SaveFileDialog1.FileName & ".wd8"
			Else
				SaveFileDialog1.FileName = Mid(SaveFileDialog1.FileName, 1, II - 1) & ".wd8"
			End If
			Try
				' A failed copy only shows the message, and the steps below still run.
				FileCopy(GetPath() & "\workspace.mdb", SaveFileDialog1.FileName)
			Catch ex As Exception
				MsgBox(ex.Message)
			End Try
			openworkspace(SaveFileDialog1.FileName, 0)
		End If
	End Sub

	''' <summary>
	''' Opens the workspace file fullname twice, cn3 for cmd3 and cn2 for the eaten recordset, reads
	''' its settings (x = 0 for a new workspace, 1 for an opened one) and shows the worksheet.
	''' </summary>
	Private Sub openworkspace(ByVal fullname As String, ByVal x As Integer)
		' Each Close is wrapped so that an error from a connection that is not open is
		' ignored.
		Try
                cn2.Close()
		Catch
		End Try
		Try
                cn3.Close()
		Catch
		End Try
		Try
                cn3.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fullname & ";Persist Security Info=False"
                cn3.Open()
                cmd3.ActiveConnection = cn3
			'now connect
                cn2.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fullname
                cn2.Open()
                dosettings(x)
			'change the title bar
			Me.Text = Me.Tag & " - " & fullname
			'open the files
                rs2.Open("Select * From eaten", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			If custom = False Then
				' day and meal count from 1, while the combo box indexes count from 0.
				ComboBox3.SelectedIndex = day - 1
				ComboBox4.SelectedIndex = meal - 1
			End If
			doinfo()
		Catch ex As Exception
			MsgBox(ex.Message)
		End Try
	End Sub
End Class
