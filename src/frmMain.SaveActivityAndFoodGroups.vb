Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	Private Sub mnuActsave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuActsave.Click
		Dim res As String
		Dim i As Integer
		' A diet of -1 means a recipe is being built, which has no activity rows to save.
		If diet = -1 Then
			MsgBox("You can not save an activity file while constructing a recipe.")
			Exit Sub
		End If
		SaveFileDialog1.FileName = ""
		SaveFileDialog1.Filter = "WinDiets activity files (*.act)|*.act"
		SaveFileDialog1.Title = "Save Activity File"
		If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
			' The dot only counts as an extension if it comes after the last backslash. For
			' example, "C:\a.b\week" gets ".act" appended, while "C:\x\week.txt" becomes
			' "C:\x\week.act".
			i = InStrRev(SaveFileDialog1.FileName, ".")
			If i < InStrRev(Replace(SaveFileDialog1.FileName, "/", "\"), "\") Then i = 0
			If i = 0 Then
				SaveFileDialog1.FileName = SaveFileDialog1.FileName & ".act"
			Else
				SaveFileDialog1.FileName = Mid(SaveFileDialog1.FileName, 1, i - 1) & ".act"
			End If
			Try
				FileOpen(2, SaveFileDialog1.FileName, OpenMode.Output, OpenAccess.Write)
				' Ordering by day and then mins lets rows be consumed in sequence, twelve rows to
				' each hour line.
				cmd3.CommandText = "select * from acts where diet=" & diet & " order by day,mins"
				Try
					rs3.Close()
				Catch
				End Try
				rs3 = cmd3.Execute()
				Do While Not rs3.EOF
					For b = 1 To 7
						Try
							For a = 1 To 24
								' Str pads positive numbers with a leading space, so Mid drops it.
								' With b=3 and a=7 the line starts "3(07)", followed by twelve
								' level values.
								res = Mid(Str(a), 2, Len(Str(a)) - 1)
								If Len(res) = 1 Then res = "0" & res
								res = Mid(Str(b), 2, 1) & "(" & res & ")"
								For c = 1 To 12
									res = res & rs3.Fields("level").Value
									rs3.MoveNext()
								Next c
								PrintLine(2, res)
							Next a
						Catch When rs3.EOF
							' Only the end of the rows ends the file; any other error reaches the
							' message below.
							GoTo dun
						End Try
					Next b
				Loop
dun:
				FileClose(2)
				MsgBox("Activity file has been saved successfully.")
			Catch ex As Exception
				FileClose(2)
				MsgBox(ex.Message)
			End Try
		End If
	End Sub
	Private Sub mnuOrder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOrder.Click
		If Not mnuOrder.Checked Then
			mnuOrder.Checked = True
		Else
			mnuOrder.Checked = False
		End If
	End Sub
	Private Sub mnuPie_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPie.Click

		Dim total As Single
		If n1 = 0 Then
			MsgBox("You must set nutrient 1 from Advanced find first.")
			Exit Sub
		End If
		' There are fourteen group buckets. A food with no matching piefoods group falls into
		' bucket 13.
		For a = 0 To 13
			tot(a) = 0
		Next a
		Try
			rs2.MoveFirst()
			Do While Not rs2.EOF
				If rs2.Fields("diet").Value = diet Then
					cmd.CommandText = "select piefoods.n from foods,typfoods,groups,piefoods where foods.anum=" & CInt(rs2.Fields("anum").Value) & " and foods.group=typfoods.group and typfoods.gnam=groups.group and groups.n=piefoods.n"
					rs.Close()
					rs = cmd.Execute()
					If rs.EOF Then
						n = 13
					Else
						n = rs.Fields(0).Value
					End If
					' The nutrient value per 100 units is scaled by amt. For example, 20 per 100
					' at amt 50 adds 10.
					tot(n) = tot(n) + nutan(rs2.Fields("anum").Value, n1).nutr * rs2.Fields("amt").Value / 100
				End If
				rs2.MoveNext()
			Loop
		Catch
			MsgBox("There are no foods.")
			Exit Sub
		End Try
		For a = 0 To 13
			total = total + tot(a)
		Next a
		' Bar labels come from the piefoods rows in returned order, matched to tot by position b.
		cmd.CommandText = "select * from piefoods"
		rs.Close()
		rs = cmd.Execute()
		an = ""
		an = an & "<p style='height:20;font-size:20;text-align:center;width:760;font-face:verdana'><u>" & nn(n1) & "</u></p>"
		For b = 0 To 13
			an = an & "<table style='height:20'><tr><td style='background-color:greenyellow;width:95;font-size:12;text-align:left;font-family:ariel'>" & rs.Fields("words").Value & "</td>"
			' Each bar shares 600 pixels with its spacer. For example, tot=30 and total=120 gives
			' a bar of 150, a spacer of 450 and a label of 25%.
			an = an & "<td style='background-color:blue;width:" & 600 * tot(b) / total & ";font-size:1;border-style:none;padding:0'></td>"
			an = an & "<td style='width:" & 600 - (600 * tot(b) / total) & ";font-size:1;border-style:none;padding:0'></td>"
			an = an & "<td style='font-size:14;border-style:none;padding:0'>" & Math.Round(tot(b) * 100 / total, 1) & "%</td></tr></table>"
			rs.MoveNext()
		Next b
		' A scale row: an offset of 104, then eleven black tick cells 58 apart.
		an = an & "<table style='height:5;border-style:none;padding:0'><tr>"
		an = an & "<td style='width:104'></td>"
		For b = 0 To 10
			an = an & "<td style='background-color:black;width:0;font-size:1'></td><td style='height:5;width:0;font-size:1;width:58'>"
		Next b
		an = an & "</tr></table>"
		dowhat = "analysis"
		WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
	End Sub
	Private Sub mnuNutfoods_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuNutfoods.Click
		' Food names are kept by slot, 1 to 3423, in step with nut, findcode and ord.
		Dim fname(3423) As String
		If n1 = 0 Then
			MsgBox("You must set nutrient 1 from Advanced find first.")
			Exit Sub
		End If
		For a = 0 To 3423
			nut(a).nutr = 0
		Next a
		' n is the next free slot, so slot 0 stays unused.
		n = 1 'tot nutfoods
		Try
			rs2.MoveFirst()
			Do While Not rs2.EOF
				If rs2.Fields("diet").Value = diet Then
					d = 0
					' A linear search by name merges repeated foods. d is the slot already holding
					' that name, or 0 if it is new.
					For a = 1 To n
						If fname(a) = rs2.Fields("fname").Value Then
							d = a
							Exit For
						End If
					Next a
					If d = 0 Then
						nut(n).nutr = nut(n).nutr + nutan(rs2.Fields("anum").Value, n1).nutr * rs2.Fields("amt").Value / 100
						findcode(n) = rs2.Fields("code").Value
						fname(n) = rs2.Fields("fname").Value
						' ord starts as the identity order, so the list is unsorted unless
						' putinorder reorders it.
						ord(n) = n
						n = n + 1
					Else
						nut(d).nutr = nut(d).nutr + nutan(rs2.Fields("anum").Value, n1).nutr * rs2.Fields("amt").Value / 100
					End If
				End If
				rs2.MoveNext()
			Loop
			' n now equals the number of distinct foods.
			n = n - 1
			If mnuOrder.Checked Then putinorder()
			an = "<TABLE CELLSPACING=0 WIDTH=70% ALIGN=left STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'><TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD COLSPAN=2></TD></TR>"
			an = an & "<tr style='background-color:GreenYellow'><td align=center>" & nn(n1) & " (" & uni(n1) & ")</td><td></td></tr>"
			For a = 1 To n
				' Values are rounded to the nutrient's dec places and prefixed with that food's
				' warn text.
				an = an & "<TR ALIGN=LEFT><TD align=center>" & nut(ord(a)).warn & Math.Round(nut(ord(a)).nutr, dec(n1)) & "</TD><TD>" & fname(ord(a)) & "</TD></TR>"
			Next a
			an = an & "</table>"
			dowhat = "analysis"
			WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
		Catch
			MsgBox("There are no foods.")
		End Try
	End Sub
End Class
