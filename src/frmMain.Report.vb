Option Compare Text

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support
Imports ADODB
Imports System.IO
Imports Microsoft.Win32

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	Private Sub mnuReport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReport.Click
		
		Dim ageband As Integer
		Dim bmr, eit As Single
		Dim nutr As nuttype
		Dim tottime As Single
		Dim butt, epc As Single
		
		Dim act(8), bmrcoef(1, 4, 1) As Single
		Dim minutes(8), sex As Integer
		Dim totact(8) As Integer
		Dim level(287) As Integer
		Dim req(14) As Single
		Dim disp(6, 14) As Single
		Dim j, nday, thisday As Integer
		Dim dayx() As Integer
		
		' req keeps drv values for nutrients 5 to 14, because only entries 1 to 4 are replaced in
		' the activity branch.
		For a = 1 To 14
			req(a) = drv(a)
		Next 
		
		Try
			an = "<html><head><title>WinDiets Report</title></head><body>"
			
			nday = 0
			cmd.CommandText = "select * from actnos"
			' Unlike the rs3 closes below, this close has no guard, so an error here goes straight
			' to the outer handler.
			rs.Close()
			rs = cmd.Execute
			For a = 1 To 8
				act(a) = rs.Fields.Item("actno").Value
				rs.MoveNext()
			Next 
			' The 20 rows after the eight activity factors are BMR coefficients, ordered by sex,
			' then age band, then slope and intercept.
			For a = 0 To 1
				For b = 0 To 4
					For c = 0 To 1
						bmrcoef(a, b, c) = rs.Fields.Item("actno").Value
						rs.MoveNext()
					Next 
				Next 
			Next 
			
			cmd3.CommandText = "select * from person where diet=" & diet
			Try
				rs3.Close()
			Catch e As Exception
			End Try
			rs3 = cmd3.Execute
			If rs3.Fields.Item("sex").Value = "M" Then
				sex = 0
			Else
				sex = 1
			End If
			
			' Ages 10 to 17 leave ageband at 0, the first age band.
			If rs3.Fields.Item("age").Value > 17 Then ageband = 1
			If rs3.Fields.Item("age").Value > 29 Then ageband = 2
			If rs3.Fields.Item("age").Value > 59 Then ageband = 3
			If rs3.Fields.Item("age").Value > 74 Then ageband = 4
			If rs3.Fields.Item("age").Value < 10 Then
				MsgBox("BMR can not be calculated for ages below 10 and hence the analysis of the activity diary is impossible.")
				GoTo noact
			End If
			
			' BMR is linear in weight; a slope of 0.06 and an intercept of 2.9 give 0.06*70+2.9 =
			' 7.1 for 70 kg.
			bmr = bmrcoef(sex, ageband, 0) * rs3.Fields.Item("wt").Value + bmrcoef(sex, ageband, 1)
			
			cmd3.CommandText = "select * from acts where diet=" & diet & " order by day,mins"
			Try
				rs3.Close()
			Catch e As Exception
			End Try
			rs3 = cmd3.Execute
			
			For a = 1 To 8
				totact(a) = 0
			Next 
			tottime = 0
			Try
				' The loop has no exit condition of its own: once rs3 reaches EOF, the next field
				' read throws, and the Catch ends it. Each pass takes up to 288 rows as one day.
				Do While 1
					butt = 0
					thisday = rs3.Fields.Item("day").Value
					nday = nday + 1
					For a = 1 To 8
						minutes(a) = 0
					Next 
					For a = 0 To 287
						level(a) = rs3.Fields.Item("level").Value
						' A level above 8 or below 0 throws here and also ends reading.
						minutes(level(a)) = minutes(level(a)) + 1
						totact(level(a)) = totact(level(a)) + 1
						
						butt = butt + act(level(a)) * 5
						' tottime adds act*5 for every row, so dividing it by nday*288*5 gives the
						' mean activity factor across all rows.
						tottime = tottime + act(level(a)) * 5
						
						If Not rs3.EOF Then rs3.MoveNext()
					Next 
				Loop 
			Catch e As Exception
				' An empty acts result throws on the first field read, leaving tottime at 0.
				If tottime = 0 Then
					MsgBox("There are no activities.")
					GoTo noact
				End If
			End Try
			
			an = an & "<H3 align=center>Report on Activity Diary</H5>"
			an = an & "<TABLE WIDTH=40% ALIGN=CENTER CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk'><TR ALIGN=CENTER STYLE='background-color:GreenYellow'><td>Energy level (PAR)</td><td>% Time</td><td>% Energy</td></tr>"
			For a = 1 To 8
				' This is the share of energy for each level: 144 rows at factor 1.0 with tottime
				' 1440 give 144*1*500/1440 = 50%.
				epc = totact(a) * act(a) * 500 / tottime
				an = an & "<tr ALIGN=CENTER><td>" & act(a) & "</td><td>" & Math.Round(totact(a) / (nday * 288) * 100, 1) & "</td><td>" & Math.Round(epc, 1) & "</td></tr>"
			Next 
			an = an & "</table>"
			an = an & "<p>Energy requirement is calculated based on your basal metabolic rate of " & bmr & " kJ, which can be applied to the time you spent sleeping."
			an = an & " The rest of the time, at each activity level, the BMR is multiplied by an appropriate factor, depending on the activity."
			eit = eit & Math.Round(bmr * (tottime / (nday * 288 * 5)), 0)
			an = an & " Your daily energy requirement is " & eit & " kJ. The average physical activity level over the time was " & Math.Round(tottime / (nday * 288 * 5), 2) & " (1.4 is considered sedentary and 2.0 would be very active)."
' The diet analysis runs whether or not the activity section succeeded; tottime stays 0 when it
' was skipped.
noact: 
			ReDim dayx(7)
			For a = 1 To 14
				tot(a) = 0
			Next 
			rs2.MoveFirst()
			' Each food row adds nutrient-per-100 times amount/100; for example 250 per 100 with
			' amt 40 adds 100.
			Do While Not rs2.EOF
				If rs2.Fields.Item("diet").Value = diet Then
					For b = 1 To 14
						nutr.nutr = (nutan(rs2.Fields.Item("anum").Value, b).nutr * rs2.Fields.Item("amt").Value) / 100
						tot(b) = tot(b) + nutr.nutr
						disp(rs2.Fields.Item("meal").Value, b) = disp(rs2.Fields.Item("meal").Value, b) + nutr.nutr
					Next 
					' dayx counts food rows for each day number from 0 to 7.
					dayx(rs2.Fields.Item("day").Value) = dayx(rs2.Fields.Item("day").Value) + 1
				End If
				rs2.MoveNext()
			Loop 
			
			n = 0
			For a = 1 To 7
				If dayx(a) > 0 Then n = n + 1
			Next 
			' Totals become daily averages only when more than one of days 1 to 7 has food rows.
			If n > 1 Then
				For a = 1 To 63
					tot(a) = tot(a) / n
				Next 
			End If
			
			an = an & "<H3 align=center>Report on Diet</H5>"
			
			' calcface gives the face number to highlight. A value outside 1 to 6 highlights none.
			j = calcface()
			
			an = an & "<TR><TD>"
			For a = 1 To 6
				an = an & "<IMAGE "
				If a = j Then
					an = an & "STYLE='border:2 solid black' "
				Else
					an = an & "STYLE='border:2 solid CornSilk' "
				End If
				' Str puts a leading space before a positive number, so Mid from position 2 takes
				' the digit.
				an = an & "ALIGN=LEFT SRC='" & Path.GetTempPath() & "face-" & Mid(Str(a), 2, 1) & ".gif'>"
			Next 
			an = an & " The 'healthiness' of the diet is expressed simply in terms of the face, which can smile or frown, depending on the balance of these nutrients and the type of fatty acids in the fat component. The possible faces are shown here with the relevant one for this diet indicated. No face is highlighted when the diet is low in energy."
			
			an = an & " The decision about which face is appropriate depends on cut-off values and nutritional decisions depending on the relative importance of food components to health."
			an = an & " The happiest faces require low saturated fat and sugar and the presence of a reasonable amount of dietary fibre. The face does not indicate whether there is enough or too much energy or micronutrients in the diet, so further analsysis is needed as shown below."
			
			an = an & "</TD></TR></TABLE>"
			
			' tottime > 0 means activity rows were read, so eit holds an energy need.
			If tottime > 0 Then
				an = an & "<p>Because you filled in an activity diary, we can adjust your requirements (Req) and targets for fats and sugars and use the Dietary Reference Values for the other nutrients:</p>"
				an = an & "<TABLE WIDTH=40% ALIGN=CENTER CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk'><TR ALIGN=CENTER STYLE='background-color:GreenYellow'>"
				an = an & "<TD ALIGN=LEFT>NUTRIENT</td><td></td><td>Amt</td><td>Req (DRV)</td><td>%Req (DRV)</td><td></TD></TR>"
				req(1) = eit
				' Fat, saturates and sugars scale with the energy ratio: drv(2)=80, drv(1)=8000
				' and eit=10000 give 100.
				req(2) = Math.Round(drv(2) * eit / drv(1), 1)
				req(3) = Math.Round(drv(3) * eit / drv(1), 1)
				req(4) = Math.Round(drv(4) * eit / drv(1), 1)
				' The req > 0 tests keep zero targets out of the rows and their percentage
				' divisions.
				If req(1) > 0 Then an = an & "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(1) & "</td><td>" & uni(1) & "</td><td>" & Math.Round(tot(1), 0) & "</td><td>" & req(1) & "</td><td>" & Math.Round(tot(1) * 100 / req(1), 1) & "</TD></TR>"
				If req(2) > 0 Then an = an & "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(2) & "</td><td>" & uni(2) & "</td><td>" & Math.Round(tot(2), 1) & "</td><td>" & req(2) & "</td><td>" & Math.Round(tot(2) * 100 / req(2), 1) & "</TD></TR>"
				If req(3) > 0 Then an = an & "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(3) & "</td><td>" & uni(3) & "</td><td>" & Math.Round(tot(3), 1) & "</td><td>" & req(3) & "</td><td>" & Math.Round(tot(3) * 100 / req(3), 1) & "</TD></TR>"
				If req(4) > 0 Then an = an & "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(4) & "</td><td>" & uni(4) & "</td><td>" & Math.Round(tot(4), 1) & "</td><td>" & req(4) & "</td><td>" & Math.Round(tot(4) * 100 / req(4), 1) & "</TD></TR>"
				For a = 5 To 14
					If drv(a) > 0 Then an = an & "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(a) & "</td><td>" & uni(a) & "</td><td>" & Math.Round(tot(a), 0) & "</td><td>" & req(a) & "</td><td>" & Math.Round(tot(a) * 100 / req(a), 1) & "</TD></TR>"
				Next 
				an = an & "</TABLE>"
			Else
				an = an & "<p>Because you did not fill in an activity diary, we can only use the Dietary Reference Values for groups of people of your sex and age:</p>"
				an = an & "<TABLE WIDTH=40% ALIGN=CENTER CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk'><TR ALIGN=CENTER STYLE='background-color:GreenYellow'>"
				an = an & "<TD ALIGN=LEFT>NUTRIENT</td><td></td><td>Amt</td><td>DRV</td><td>%DRV</td><td></TD></TR>"
				
				For a = 1 To 14
					If drv(a) > 0 Then an = an & "<TR ALIGN=CENTER><TD ALIGN=LEFT>" & nn(a) & "</td><td>" & uni(a) & "</td><td>" & Math.Round(tot(a), 0) & "</td><td>" & req(a) & "</td><td>" & Math.Round(tot(a) * 100 / req(a), 1) & "</TD></TR>"
				Next 
				an = an & "</TABLE>"
			End If
			
			an = an & "<ul>"
			Dim per(14) As Single
			Dim x(13) As String
			For a = 1 To 14
				' per holds intake as a percentage of req for each nutrient; x(b) names nutrient
				' b+1.
				per(a) = tot(a) * 100 / req(a)
			Next 
			x(0) = "energy"
			x(1) = "fat"
			x(2) = "saturated fatty acids"
			x(3) = "non-milk extrinsic sugars"
			x(4) = "non-starch polysaccharide"
			x(5) = "protein"
			x(6) = "thiamin"
			x(7) = "riboflavin"
			x(8) = "nicotinic acid equivalents"
			x(9) = "folacin"
			x(10) = "vitamin C"
			x(11) = "vitamin A"
			x(12) = "calcium"
			x(13) = "iron"
			cmd3.CommandText = "select * from report"
			Try
				rs3.Close()
			Catch e As Exception
			End Try
			rs3 = cmd3.Execute
			' For each a, rs3 is rewound and its first 14 rows are walked with b as the row
			' position. Only rows whose field 7 equals a add text, and b picks the nutrient
			' wording.
			For a = 1 To 14
				rs3.MoveFirst()
				For b = 0 To 13
					If rs3.Fields.Item(7).Value = a Then
						Select Case b
							Case 0
								an = an & "<LI>This diet has " & Math.Round(per(1), 1) & "% of your energy needs. "
								' For energy, d from place picks field 5, fixed text or field 6.
								' The flag rules below can add text as well.
								d = place(b, per(1))
								Select Case d
									Case 1
										an = an & rs3.Fields.Item(5).Value
									Case 2
										an = an & " There is no problem with this value; no 7-day intake can be precise enough to determine exactly how much energy you consume on average. "
									Case 3
										an = an & rs3.Fields.Item(6).Value
								End Select
							Case 1
								' A share of energy relative to its target: fat at 90% with energy
								' at 75% gives 120%.
								d = place(b, Math.Round(per(2) * 100 / per(1), 1))
								an = an & "<LI>The provision of " & x(b) & " as a proportion of energy is " & Math.Round(per(2) * 100 / per(1), 1) & "% of that suggested. "
							Case 2
								d = place(b, Math.Round(per(3) * 100 / per(1), 1))
								an = an & "<LI>The provision of " & x(b) & " as a proportion of energy is " & Math.Round(per(3) * 100 / per(1), 1) & "% of that suggested. "
							Case 3
								d = place(b, Math.Round(per(4) * 100 / per(1), 1))
								an = an & "<LI>The provision of " & x(b) & " as a proportion of energy is " & Math.Round(per(4) * 100 / per(1), 1) & "% of that suggested. "
							Case Else
								d = place(b, Math.Round(per(b + 1), 1))
								an = an & "<LI>The provision of " & x(b) & " is " & Math.Round(per(b + 1), 1) & "% of the "
								' Only b = 4 is worded against the dietary reference value; the
								' rest use reference nutrient intake.
								If b = 4 Then
									an = an & " dietary reference value. "
								Else
									an = an & " reference nutrient intake. "
								End If
						End Select
						' Fields 1 and 3 choose the advice. With both set, only d of 1 or 3 adds
						' text. Field 1 alone gives field 5 when d is 1 and field 6 otherwise.
						' Field 3 alone gives field 6 when d is 3 and field 5 otherwise. With
						' neither set, nothing is added.
						If rs3.Fields.Item(1).Value = 1 And rs3.Fields.Item(3).Value = 1 Then
							Select Case d
								Case 1
									an = an & rs3.Fields.Item(5).Value & " "
								Case 3
									an = an & rs3.Fields.Item(6).Value & " "
							End Select
						ElseIf rs3.Fields.Item(1).Value = 1 And rs3.Fields.Item(3).Value = 0 Then 
							If d = 1 Then
								an = an & rs3.Fields.Item(5).Value & " "
							Else
								an = an & rs3.Fields.Item(6).Value & " "
							End If
						ElseIf rs3.Fields.Item(1).Value = 0 And rs3.Fields.Item(3).Value = 1 Then 
							If d = 3 Then
								an = an & rs3.Fields.Item(6).Value & " "
							Else
								an = an & rs3.Fields.Item(5).Value & " "
							End If
						End If
					End If
					rs3.MoveNext()
				Next 
			Next 
			an = an & "</UL></TD></TR></TABLE>"
			an = an & "</body></html>"
			
			
			' LockWrite stops other writers while the report is written on file number 2.
			FileOpen(2, Path.GetTempPath() & "report.htm", OpenMode.Output, OpenAccess.Write, OpenShare.LockWrite)
			Print(2, an)
			FileClose(2)
			' The face images are copied next to report.htm because the IMAGE tags point to the
			' temp folder. This must happen before Navigate.
			FileCopy(VB6.GetPath & "\face-0.gif", Path.GetTempPath() & "face-0.gif")
			FileCopy(VB6.GetPath & "\face-1.gif", Path.GetTempPath() & "face-1.gif")
			FileCopy(VB6.GetPath & "\face-2.gif", Path.GetTempPath() & "face-2.gif")
			FileCopy(VB6.GetPath & "\face-3.gif", Path.GetTempPath() & "face-3.gif")
			FileCopy(VB6.GetPath & "\face-4.gif", Path.GetTempPath() & "face-4.gif")
			FileCopy(VB6.GetPath & "\face-5.gif", Path.GetTempPath() & "face-5.gif")
			FileCopy(VB6.GetPath & "\face-6.gif", Path.GetTempPath() & "face-6.gif")
		Catch ex As Exception
			' Any failure above lands here, so no report is shown.
			MsgBox("There is no dietary data to analyse or there was a file problem.")
			Exit Sub
		End Try
		
		' dowhat is set just before navigation, once the report file exists.
		dowhat = "report"
		WebBrowser2.Navigate(Path.GetTempPath() & "report.htm")
		
		
	End Sub
End Class
