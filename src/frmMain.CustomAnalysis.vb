Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	Private Sub cusactivity()
		'Customised activities for today
		Dim col As String
		Dim metcol As Single
		Dim getacts As Boolean
		Try
			an = "<html><head><script>" & vbCrLf
			an = an & "var metno;" & "metname=new Array();" & "met=new Array();" & "col=new Array();" & vbCrLf
			cmd.CommandText = "select * from mets"
			rs.Close()
			rs = cmd.Execute
			n = 0
			Do Until rs.EOF
				' Shades each activity by intensity: met*255/18 is subtracted from 255 and used
				' for the red and green channels. For example, MET 9 gives 127.5, then
				' 255-127=128, which is "80", giving "#8080FF". MET 0 gives white, and higher METs
				' give a deeper blue.
				metcol = rs.Fields("met").Value * 255 / 18
				metcol = 255 - Int(metcol)
				col = Hex(metcol)
				' Hex drops leading zeros, so 10 becomes "A" and is padded to "0A" to keep a
				' six-digit colour.
				If Len(col) = 1 Then col = "0" & col
				col = "#" & col & col & "FF"
				an = an & "metname[" & n & "]='" & Replace(rs.Fields("activity").Value & "", "'", "\'") & "';" & "met[" & n & "]=" & rs.Fields("met").Value & ";" & "col[" & n & "]='" & col & "';" & vbCrLf
				n = n + 1
				rs.MoveNext()
			Loop
			an = an & "function findmet(){" & vbCrLf
			an = an & "document.getElementById('shmet').innerHTML='';document.getElementById('metfound').options.length=0;" & vbCrLf
			' The filter rebuilds the list on every key press and keeps each matching option's
			' colour from col[], so the list index nz differs from the array index a.
			an = an & "nz=0;for(a=0;a<metname.length;a++){if(metname[a].indexOf(document.getElementById('findmet').value)>-1){;" & "x=new Option(metname[a])" & vbCrLf
			an = an & "document.getElementById('metfound').options.add(x);document.getElementById('metfound').options[nz].style.backgroundColor=col[a];nz++}}}" & vbCrLf
			an = an & "function chosenmet(){" & vbCrLf
			an = an & "metch = document.getElementById('metfound').options(document.getElementById('metfound').selectedIndex).text;" & vbCrLf
			an = an & "for(a=0;a<metname.length;a++){if(metname[a]==metch){metno=met[a];" & "document.getElementById('shmet').innerHTML='MET='+metno;}}}"
			an = an & "function actspanover(which){" & vbCrLf
			' Keeps the bar's bottom edge at 279 while its height grows with the chosen MET. For
			' example, metno 3 gives a height of 24 and a top of 255.
			an = an & "if(metno>0){document.getElementById(which).style.height = metno * 8;" & vbCrLf
			an = an & "document.getElementById(which).style.top = 279 - (metno * 8)}}" & vbCrLf
			an = an & "function cancelact(){metno=0;document.getElementById('metfound').selectedIndex = -1;document.getElementById('shmet').innerHTML='';}"
			an = an & "</script></head><body ONMOUSEDOWN='if(event.button==2)alert(""Right Mouse is Disabled."")'>"
			an = an & "<TABLE CELLSPACING=0 WIDTH=87% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:12;background-color:CornSilk;padding:2;height:470'>" & "<TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20;height:30'><TD><U>" & "Select Activities for Day " & day & "</U></TD></TR>"
			an = an & "<TR STYLE='height:60'><TD VALIGN=MIDDLE style='font-size:14'>Physical activity is measured in METs. Choose an activity from the table below and point with the" & _
			" mouse at the times of day for which it is to be applied (15 min intervals).</TD></TR>"
			an = an & "<TR STYLE='height:300'><TD></TD></TABLE>"
			' Saved quarter-hour levels for this diet and day. When any row exists, one row is
			' consumed per span in query order.
			cmd3.CommandText = "Select * From acts where diet=" & diet & " and day=" & day
			Try
				' Close throws when the recordset is not open, so the error is ignored.
				rs3.Close()
			Catch
			End Try

			rs3 = cmd3.Execute
			If Not rs3.EOF Then getacts = True
			For a = 0 To 23
				For b = 0 To 3
					' Quarter-hour index 0 to 95. Hour 2, quarter 3 gives 11, placed at left
					' 88+11*6=154.
					n = a * 4 + b
					' Str puts a leading space before non-negative numbers; Mid removes it, so "
					' 11" becomes "11" for the span id argument.
					col = Mid(Str(n), 2, Len(Str(n)) - 1)
					an = an & "<SPAN ID='" & n & "' STYLE='position:absolute;top:"
					If getacts Then
						' Drawn as top = 279 - level with height = level, so every bar ends at
						' 279. With no saved rows, bars default to a height of 10.
						an = an & 279 - rs3.Fields("level").Value
					Else
						an = an & "269"
					End If
					an = an & ";left:" & (88 + n * 6) & ";" & "width:5;background-color:green;" & "font-size:1;" & "height:"
					If getacts Then
						an = an & rs3.Fields("level").Value
					Else
						an = an & "10"
					End If
					an = an & "' ONMOUSEOVER='actspanover(" & col & ")'></SPAN>" & vbCrLf
					If getacts Then rs3.MoveNext()
				Next b
				' One hour label every 24 pixels, spanning the four 6-pixel quarter bars, numbered
				' 1 to 24.
				an = an & "<SPAN STYLE='position:absolute;top:280;left:" & (88 + a * 24) & ";width:23;font-size:10;height:10;text-align:right;background-color:pink'>" & a + 1 & "</SPAN>"
			Next a
			an = an & "<SPAN STYLE='position:absolute;top:302;left:80;font-size:14'>Find activity by typing here:</SPAN>" & "<INPUT TYPE='TEXT' SIZE=20 MAXLENGTH=20 ID='findmet' ONKEYUP='findmet()' STYLE='position:absolute;top:302;left:270;background-color:lightgreen;height:20;width:100'>"
			an = an & "<span id='shmet' style='position:absolute;top:302;left:400;font-size:14'></span>"
			an = an & "<input type=button ID='cancelact' VALUE='Cancel Choice' ONCLICK='cancelact()' STYLE='position:absolute;top:302;left:500;height:20;font-size:14'>"
			an = an & "<SELECT ID='metfound' SIZE=10 STYLE='position:absolute;top:324;left:80;width:596;font-size:12' ONCHANGE='chosenmet()'></SELECT>"
			an = an & "</body></html>"
			dowhat = "cusact"
			WebBrowser2.Navigate(VB6.Support.GetPath() & "\blank.htm")
		Catch ex As Exception
			' Any failure, including a database error or running out of rows while reading levels,
			' ends with this message.
			MsgBox("There is a problem with the file.")
		End Try
	End Sub
	Private Sub cusanalactivity()
		'Total energy usage by activities
		Dim spent, eaten As Single
		Dim wt As Single
		Dim balance As Single
		' Days are read from 1 upward until a day has no activity rows.
		n = 1
		an = "<TABLE CELLSPACING=0 WIDTH=60% ALIGN=left STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:0'>" & "<TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'>" & "<TD colspan=5><U>" & "Activity and Energy Intake</u></td></tr>"

		'Weight
		Try
			rs3.Close()
		Catch
		End Try

		cmd3.CommandText = "select * from person where diet=" & diet
		rs3 = cmd3.Execute
		' Body weight comes from the first person row for the diet.
		wt = rs3.Fields("wt").Value
		an = an & "<tr align=center><td>Day</td><td>Time (hr)</td><td>Requirement (kJ)</td>"
		an = an & "<td>Intake (kJ)</td><td>Balance (kJ)</td><tr>"
		Try
			cn6.Close()
		Catch
		End Try
		' cn6 is reopened with cn3's connection string so rs6 can iterate days on its own
		' connection while rs2 and rs3 are in use.
		cn6.ConnectionString = cn3.ConnectionString
		cn6.Open()
		cmd6.ActiveConnection = cn6
		Do
			cmd6.CommandText = "select * from acts where diet=" & diet & " and day=" & n
			rs6 = cmd6.Execute
			If rs6.EOF Then Exit Do
			For a = 1 To 24
				spent = 0
				For b = 1 To 4
					' Each quarter hour adds level*wt*4.184/32. Level 8 at 70 kg gives 73.2 kJ,
					' about 293 kJ for the hour. The loop assumes four rows per hour in order.
					spent = spent + ((rs6.Fields("level").Value * wt * 4.184 / 32))
					rs6.MoveNext()
				Next b
				'Eaten
				Try
					rs2.Close()
				Catch
				End Try
				' Hour a takes meals with codes above (a-1)*100 and up to a*100. For example, a=8
				' covers 701 to 800.
				rs2.Open("Select * from eaten where diet=" & diet & " and day=" & n & " and meal<=" & a * 100 & " and meal>" & (a - 1) * 100, cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				eaten = 0
				Do Until rs2.EOF
					' Nutrient 1 from nutan is scaled by amt/100. With a value of 500 and amt 150,
					' this adds 750.
					eaten = eaten + nutan(rs2.Fields("anum").Value, 1).nutr * rs2.Fields("amt").Value / 100
					rs2.MoveNext()
				Loop
				' balance is never reset, so it runs on across all hours and all days.
				balance = balance + eaten - spent
				an = an & "<tr align=center><td>" & n & "</td><td>" & a & "</td><td>" & Math.Round(spent, 0) & "</td>"
				an = an & "<td>" & Math.Round(eaten, 0) & "</td>"
				an = an & "<td>" & Math.Round(balance, 0) & "</td><tr>"
			Next a
			n = n + 1
		Loop
		cn6.Close()
		an = an & "</table>"
		rs2.Close()
		' Leaves rs2 open over the whole eaten table, as mnuAnalcus_Click also does.
		rs2.Open("Select * from eaten", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
		dowhat = "analysis"
		WebBrowser2.Navigate(VB6.Support.GetPath() & "\blank.htm")
	End Sub
	Private Sub mnuAnalcus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAnalcus.Click
		' popup menu Analysis
		Dim nu As nuttype
		If diet = -1 Then
			MsgBox("You can not analyse days when constructing a recipe.")
			Exit Sub
		End If

		Try
			n = 1
			an = ""
			Do
				For a = 1 To 63
					tot(a) = 0
				Next a
				Try
					rs2.Close()
				Catch
				End Try
				rs2.Open("Select * from eaten where diet=" & diet & " and day=" & n, cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
				' Stops at the first day with no eaten rows, so a gap in day numbers hides every
				' later day.
				If rs2.EOF Then Exit Do
				Do Until rs2.EOF
					For a = 1 To 63
						nu = nutan(rs2.Fields("anum").Value, a)
						' Scales the per-100 value by the amount eaten. For example, 12 with amt
						' 250 gives 30.
						nu.nutr = nu.nutr * (rs2.Fields("amt").Value / 100)
						tot(a) = tot(a) + nu.nutr
					Next a
					rs2.MoveNext()
				Loop
				an = an & "<H4>Totals for day " & n & "</H4>" & "<TABLE CELLSPACING=0 WIDTH=60% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;" & "background-color:CornSilk;padding:2'>"
				' Each of numtab groups prints seven nutrients as three rows: names, units, and
				' totals rounded to dec places.
				For c = 1 To numtab
					an = an & "<TR ALIGN=CENTER STYLE='background-color:GreenYellow'>"
					For b = 1 + (c - 1) * 7 To c * 7
						an = an & "<TD>" & nn(nun(b)) & "</TD>"
					Next b
					an = an & "</TR><TR ALIGN=CENTER>"
					For b = 1 + (c - 1) * 7 To c * 7
						an = an & "<TD>" & uni(nun(b)) & "</TD>"
					Next b
					an = an & "</TR><TR ALIGN=CENTER>"
					For b = 1 + (c - 1) * 7 To c * 7
						an = an & "<TD>" & Math.Round(tot(nun(b)), dec(nun(b))) & "</TD>"
					Next b
					an = an & "</TR>"
				Next c
				an = an & "</TABLE>"

				n = n + 1
			Loop

			rs2.Close()
			rs2.Open("Select * from eaten", cn2, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			' an stays empty only when day 1 has no foods.
			If an = "" Then
				MsgBox("There are no foods.")
				Exit Sub
			End If
			dowhat = "analysis"
			WebBrowser2.Navigate(VB6.Support.GetPath() & "\blank.htm")
		Catch ex As Exception
			MsgBox(ex.Message)
		End Try
	End Sub
	Private Sub mnuFinord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFinord.Click
		'popup menu - find foods ordered by high to low nutrient
		Try
			rs6.Close()
		Catch
		End Try

		Try
			' Sums weight*nutrient/100 per food across diets, truncates it with int, and sorts
			' from high to low.
			an = "select food,code,int(sum(weight*" & nn(n1) & "/100)) as tot from " & "foods,diets where foods.numb=diets.numb group by food,code " & "order by int(sum(weight*" & nn(n1) & "/100)) desc"
			' Runs on cn6, the database opened with Open database (mnuOpendb_Click). If none is
			' open or the column is missing, the catch shows the message.
			rs6.Open(an, cn6, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
			an = "<TABLE CELLSPACING=0 ALIGN=left STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>" & "<TR ALIGN=CENTER STYLE='background-color:GreenYellow'>" & "<td>Food</td>" & "<td>" & nn(n1) & " (" & uni(n1) & ")</td></tr>"
			Do Until rs6.EOF
				' Field 0 is the food name and field 2 the summed total.
				an = an & "<tr><td>" & rs6.Fields(0).Value & "</td>" & "<td align=center>" & rs6.Fields(2).Value & "</td></tr>"
				rs6.MoveNext()
			Loop
			an = an & "</table>"
			dowhat = "analysis"
			WebBrowser2.Navigate(VB6.Support.GetPath() & "\blank.htm")
		Catch
			MsgBox("A database needs to be opened, a nutrient set " & "in Advanced Find and the nutrient needs to be present in the database.")
		End Try
	End Sub
	Private Sub mnuEdprods_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdprods.Click
		' Delegates entirely to doedprods.
		doedprods()
	End Sub
End Class
