Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Builds a fixed page of text and one picture; it reads no workspace data.
	''' </summary>
	Private Sub mnuVispor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVispor.Click
		an = "<TABLE CELLSPACING=0 WIDTH=100% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;padding:2'><TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD><U>Visualise Portions</U></TD></TR>"
		an = an & "<tr><td>Eight different foods have been photographed with 5 different portion sizes; these foods provide a range of textures and colours and will help you to visualise what different weights look like. The weights (in grams) are indicated in the pictures for each food. The dinner plates were 10 inch and the dessert plates 7 inch in diameter.</td></tr>"
        ' The picture is taken from the application folder returned by VB6.GetPath, so
        ' portions.jpg must sit beside the program.
        an = an & "<tr><td align=center><img src='" & VB6.GetPath & "\portions.jpg'></td></tr>"
		dowhat = "portions"
        ' Navigation comes last, so an and dowhat already hold this page's values when the browser
        ' loads blank.htm.
        WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
	End Sub

	''' <summary>
	''' Builds one row per food in the current diet, day and meal, with 14 nutrient cells shaded by
	''' that food's share of each DRV, then draws a colour key beside the table.
	''' </summary>
	Private Sub mnuColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuColour.Click
        Dim per As Single
        Dim rec As Integer
        Dim hexs As String
        Dim nutrient As nuttype
        n = 0
        ' The heading indexes nmeal with meal, so meal must be a valid index into nmeal.
        an = "<TABLE CELLSPACING=1 WIDTH=93% ALIGN=left STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'><TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><TD COLSPAN=16><U>Day " & day & " - " & nmeal(meal) & "</U></TD></TR>"
        an = an & "<TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:12'><TD></TD><TD>Wt</TD><TD>En</TD><TD>Fa</TD><TD>SF</TD><TD>Sg</TD><TD>DF</TD><TD>Pr</TD><TD>Th</TD><TD>Ri</TD><TD>Ni</TD><TD>Fo</TD><TD>C</TD><TD>A</TD><TD>Ca</TD><TD>Fe</TD></TR>"
        Try
            rs2.MoveFirst()
            Do Until rs2.EOF
                ' Every row of rs2 is scanned, and only rows matching the form's diet, day and
                ' meal are shown, so rs2 may hold many meals.
                If rs2.Fields("diet").Value = diet And rs2.Fields("day").Value = day And rs2.Fields("meal").Value = meal Then
                    an = an & "<tr><td>" & rs2.Fields("fname").Value & "</td><td>" & rs2.Fields("amt").Value & "</td>"
                    'for every food and every nutrient
                    For b = 1 To 14
                        ' b runs 1 to 14 in the same order as the En…Fe header columns, and drv is
                        ' indexed by the same b.
                        nutrient = nutan(rs2.Fields("anum").Value, b)
                        ' nutr is multiplied by amt / 100; an amount of 150 gives 1.5 times the
                        ' value returned by nutan.
                        nutrient.nutr = nutrient.nutr * (rs2.Fields("amt").Value / 100)
                        ' A warn value of "N" gives a solid red cell and skips the shading.
                        If nutrient.warn = "N" Then
                            an = an & "<td style='width:14;background-color:#FF0000'></td>"
                        ElseIf drv(b) > 0 Then
                            ' per maps the DRV onto a 0–255 scale, as the key does. With 50% of
                            ' the DRV, per = 127.5 and rec = 128, so the cell colour is #8080FF.
                            ' From 100% of the DRV, rec reaches 0 and the cell is pure blue.
                            per = (nutrient.nutr * 255) / drv(b)
                            rec = 255 - Int(per)
                            If rec < 0 Then rec = 0
                            hexs = Hex(rec)
                            ' Hex drops leading zeros, so values below 16 are padded to keep six
                            ' hex digits in the colour.
                            If Len(hexs) = 1 Then hexs = "0" & hexs
                            an = an & "<td style='width:14;background-color:#" & hexs & hexs & "FF'></td>"
                        Else
                            an = an & "<td style='width:14'></td>"
                        End If
                    Next
                    an = an & "</TR>"
                    ' n counts the foods shown, which decides whether the "no foods" row is added.
                    n = n + 1
                End If
                rs2.MoveNext()
            Loop
            ' If any step in the Try throws, the rest of the loop and this key row are skipped,
            ' and the table is closed with whatever was built so far.
            an = an & "<tr><td colspan=16 style='font-size:12'>En-  energy,  Fa- fat,  SF-  saturated fatty acids, Sg- estimated  non-milk extrinsic sugars (mostly refined sucrose), DF- dietary  fibre  as non-starch polysaccharides, Pr- protein, Th- thiamin, Ri- riboflavin, Ni- nicotinic acid equivalents (niacin),  Fo- total folate (folacin), C- vitamin  C, A- retinol equivalents (vitamin A), Ca- calcium, Fe- iron</td></tr>"
        Catch
        End Try
        ' n stays 0 both when no row matches and when rs2 fails before the first match.
        If n = 0 Then
            an = an & "<tr><TD ALIGN=CENTER colspan=16>There are no foods in this meal</TD></TR>"
        End If
        an = an & "</TABLE>"

        'draw a colour bar
        For a = 0 To 46
            ' There are 47 key cells from pure blue at a = 0 to white at a = 46. For example, a =
            ' 23 gives Int(127.5) = 127, which is #7F7FFF.
            rec = Int(255 * a / 46)
            hexs = Hex(rec)
            If Len(hexs) = 1 Then hexs = "0" & hexs
            an = an & "<span style='position:absolute;left:720;top:" & 10 + a * 10 & ";width:20;font-size:10;height:10;background-color:#" & hexs & hexs & "FF'></span>"
        Next
        ' The labels are placed at top = 10 + a × 10, so "50%" at top 240 sits beside cell a = 23
        ' and "0%" at top 470 beside the white cell a = 46.
        an = an & "<span style='position:absolute;left:740;top:0;font-size:10'>DRV</SPAN>"
        an = an & "<span style='position:absolute;left:740;top:10;font-size:10'>100%</SPAN>"
        an = an & "<span style='position:absolute;left:740;top:125;font-size:10'>75%</SPAN>"
        an = an & "<span style='position:absolute;left:740;top:240;font-size:10'>50%</SPAN>"
        an = an & "<span style='position:absolute;left:740;top:355;font-size:10'>25%</SPAN>"
        an = an & "<span style='position:absolute;left:740;top:470;font-size:10'>0%</SPAN>"

        dowhat = "analysis"
        WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")
    End Sub

	''' <summary>
	''' Builds an interactive diary page: a list of eight activity levels and a 24 × 12 grid of
	''' 5-minute slots for the day.
	''' </summary>
	Private Sub mnuAct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAct.Click
        Dim ch As Boolean
        ' A food-list workspace hands the whole task to cusactivity.
        If custom Then
            cusactivity()
            Exit Sub
        End If

        With cmd3
            .CommandText = "select age from person where diet=" & diet
            Try
                ' rs3 may not be open yet, so a failing Close is ignored.
                rs3.Close()
            Catch
            End Try
            Try
                rs3 = .Execute
                ' Subjects under 19 get the second set of level descriptions, which leave out the
                ' occupational examples.
                If rs3.Fields("age").Value < 19 Then ch = True
            Catch
                ' Any failure in the query or in reading age ends the handler with only this
                ' message.
                MsgBox("Can not access workspace.")
                Exit Sub
            End Try
        End With


        ' The script keeps the selected slot index in minute. h marks a slot light green, and cb
        ' restores the colour of every slot except the selected one. pal writes level n into the
        ' selected slot and moves to the next, stopping at 287. Key codes 49–56 call pal(1) to
        ' pal(8).
        an = "<html><head><script>" & _
        "var minute;function h(n){minute=n;document.getElementsByTagName('SPAN')[n].style.backgroundColor='lightgreen'}" & _
       "function cb(n){if(n==minute)return;else document.getElementsByTagName('SPAN')[n].style.backgroundColor='#80FFFF'}" & _
        "function pal(n){document.getElementsByTagName('SPAN')[minute].innerHTML=n;if(minute<287)minute++;h(minute);}" & _
        "function whatkey(x){switch(x){case 49:pal(1);break;case 50:pal(2);break;case 51:pal(3);break;case 52:pal(4);break;case 53:pal(5);break;case 54:pal(6);break;case 55:pal(7);break;case 56:pal(8);}}" & _
       "</script></head><body <BODY ONMOUSEDOWN='if(event.button==2)alert(" & Chr(34) & "Right Mouse is Disabled." & Chr(34) & ")' onkeydown='whatkey(event.keyCode)'>"
        ' Levels 1 and 2 have the same wording for every age; only rows 3–8 depend on ch.
        an = an & "<FORM NAME=m1><TABLE CELLSPACING=0 width=70% STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>" & _
        "<TR ALIGN=CENTER STYLE='background-color:GreenYellow;font-size:20'><td colspan=2>Activity Diary Day " & day & "</TD></TR>" & _
        "<TR><TD><INPUT TYPE=button VALUE=1 ONCLICK='pal(1)' STYLE='height:20;width:20'></TD><TD><FONT SIZE=2>(PAR=1) sleeping</TD></TR>" & _
        "<TR><TD><INPUT TYPE=button VALUE=2 ONCLICK='pal(2)' STYLE='height:20;width:20'></TD><TD>(PAR=1.2; 1.0-1.4) lying, sitting, or standing at rest whilst reading, watching TV or listening to the radio, writing, calculating, playing cards, or eating</TD></TR>"
        If ch Then
            an = an & "<TR><TD><INPUT TYPE=button VALUE=3 ONCLICK='pal(3)' STYLE='height:20;width:20'></TD><TD>(PAR=1.6; 1.5-1.8) sitting whilst sewing, knitting, playing an instrument, standing whilst preparing food, washing dishes, ironing</TD></TR>" & _
        "<TR><TD><INPUT TYPE=button VALUE=4 ONCLICK='pal(4)' STYLE='height:20;width:20'></TD><TD>(PAR=2.1; 1.9-2.4) standing whilst doing mixed household chores (dusting and cleaning), washing small clothes, cooking, hairdressing, playing snooker or ten-pin bowling, singing</TD></TR>" & _
        "<TR><TD><INPUT TYPE=button VALUE=5 ONCLICK='pal(5)' STYLE='height:20;width:20'></TD><TD>(PAR=2.8; 2.5-3.3) standing whilst dressing and undressing, showering, vacuuming, or making beds, walking slowly, playing cricket, acting</TD></TR>" & _
        "<TR><TD><INPUT TYPE=button VALUE=6 ONCLICK='pal(6)' STYLE='height:20;width:20'></TD><TD>(PAR=3.7; 3.4-4.4) standing whilst mopping the floor, gardening, cleaning windows, playing table tennis or sailing, walking at a medium pace or playing golf</TD></TR>" & _
               "<TR><TD><INPUT TYPE=button VALUE=7 ONCLICK='pal(7)' STYLE='height:20;width:20'></TD><TD>(PAR=4.8; 4.5-5.9) standing whilst polishing furniture, doing heavy gardening work or playing volley ball, walking fast, most forms of recreational exercise like dancing, horseriding, moderate swimming, gentle cycling and slow jogging, trampolining</TD></TR>" & _
            "<TR><TD><INPUT TYPE=button VALUE=8 ONCLICK='pal(8)' STYLE='height:20;width:20'></TD><TD>(PAR=6.9; 6.0-7.9) walking uphill with a load, cross-country, or up stairs, heavy exercise and sports like jogging, cycling, football, competitive swimming, tennis, skiing, basketball, netball, hockey, gymnastics, rollerblading, skateboarding, ice-skating</TD></TR></TABLE>"
        Else
            an = an & "<TR><TD><INPUT TYPE=button VALUE=3 ONCLICK='pal(3)' STYLE='height:20;width:20'></TD><TD>(PAR=1.6; 1.5-1.8) sitting whilst sewing, knitting, playing piano or driving, standing whilst preparing vegetables, washing dishes, ironing, or doing general office and laboratory work</TD></TR>" & _
        "<TR><TD><INPUT TYPE=button VALUE=4 ONCLICK='pal(4)' STYLE='height:20;width:20'></TD><TD>(PAR=2.1; 1.9-2.4) standing whilst doing mixed household chores (dusting and cleaning), washing small clothes, cooking, hairdressing, playing snooker or bowling</TD></TR>" & _
        "<TR><TD><INPUT TYPE=button VALUE=5 ONCLICK='pal(5)' STYLE='height:20;width:20'></TD><TD>(PAR=2.8; 2.5-3.3) standing whilst dressing and undressing, showering, vacuuming, or making beds, walking slowly (3-4 km/hr) or playing cricket, working in a factory making clothes or shoes, doing electrical work, operating machine tools, painting or decorating</TD></TR>" & _
        "<TR><TD><INPUT TYPE=button VALUE=6 ONCLICK='pal(6)' STYLE='height:20;width:20'></TD><TD>(PAR=3.7; 3.4-4.4) standing whilst mopping the floor, gardening, cleaning windows, playing table tennis or sailing, walking at a medium pace (4-6 km/hr) or playing golf, working as a motor vehicle repairer, carpenter, joiner, bricklayer, or in the chemical industry</TD></TR>" & _
               "<TR><TD><INPUT TYPE=button VALUE=7 ONCLICK='pal(7)' STYLE='height:20;width:20'></TD><TD>(PAR=4.8; 4.5-5.9) standing whilst polishing furniture, chopping wood, doing heavy gardening work or playing volley ball, walking fast (6-7 km/hr), most forms of recreational exercise like dancing, moderate swimming, gentle cycling and slow jogging, working as a labourer in a market garden, hoeing, digging and shovelling, or in road construction or felling trees</TD></TR>" & _
            "<TR><TD><INPUT TYPE=button VALUE=8 ONCLICK='pal(8)' STYLE='height:20;width:20'></TD><TD>(PAR=6.9; 6.0-7.9) walking uphill with a load, cross-country, or up stairs, heavy exercise and sports like jogging, cycling, football, competitive swimming, tennis, or skiing</TD></TR></TABLE>"
        End If
        ' The grid is 24 rows of 12 slots, 288 in all; at 5 minutes each, they cover 1440 minutes.
        ' n numbers the slots from 0.
        n = 0
        For a = 0 To 23
            For b = 0 To 11
                ' The grid spans are the first SPAN elements in the page, so slot n is
                ' getElementsByTagName('SPAN')[n], as the script assumes. Each slot starts at
                ' level 1.
                an = an & "<SPAN ONCLICK='h(" & n & ")' ONMOUSEOVER='document.getElementsByTagName(" & Chr(34) & "SPAN" & Chr(34) & ")[" & n & "].style.backgroundColor=" & Chr(34) & "lightgreen" & Chr(34) & "' ONMOUSEOUT='cb(" & n & _
                ")' STYLE='position:absolute;top:" & a * 15 + 100 & ";left:" & 555 + b * 15 & ";height:15;width:15;background-color:#80FFFF'>1</SPAN>"
                n = n + 1
            Next
        Next
        ' The hour labels 1–24 are added after the grid, at left 745 just right of it, so they
        ' take SPAN indexes from 288 and do not shift the slots.
        For a = 0 To 23
            an = an & "<SPAN STYLE='position:absolute;top:" & a * 15 + 100 & ";left:745;height:15;width:15'>" & a + 1 & "</SPAN>"
        Next
        ' The instruction box is the last SPAN, so it too stays outside indexes 0–287.
        an = an & "<span style='position:absolute;top:20;left:555;font-size:14;width:200;border:2 solid GreenYellow;background-color:CornSilk'>Click start time on right (default=1), then buttons on left or keys (levels 1-8). When complete click 'Confirm' button.</span>"
        an = an & "</body></html>"

        dowhat = "activity"
        WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")


    End Sub

	''' <summary>
	''' Reads the saved diary rows, reports the time and energy share of each level per day and over
	''' all days, and multiplies a weight-based BMR by the average activity factor.
	''' </summary>
	Private Sub mnuActanal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuActanal.Click
        Dim energy As Single
        ' These local day and d hide the form fields of the same name, so the form's day is not
        ' changed here.
        Dim d, g, day As Integer
        Dim tot, tper As Single
        'variables from actnos
        Dim mets(8) As Single
        'variables from acts
        Dim manda(1, 4, 1) As Single

        Dim nominutes(8), sex As Integer
        Dim nod As Integer
        Dim ntotnod(8) As Integer
        ' line holds the 288 slot levels of the day being processed.
        Dim line(287) As Integer

        ' A food-list workspace hands the whole task to cusanalactivity.
        If custom Then
            cusanalactivity()
            Exit Sub
        End If
        an = ""


        With cmd
            'full scale version
            g = 0
            'get mets from actnos table in local workspace
            .CommandText = "select * from actnos"
            rs.Close()
            rs = .Execute
            ' The first eight rows of actnos give the factor for each level, 1 to 8.
            For a = 1 To 8
                mets(a) = rs.Fields("actno").Value
                rs.MoveNext()
            Next
            'get mandas from same table
            'for male and female
            For a = 0 To 1
                'for <20, <30, <60, <75, >75
                For b = 0 To 4
                    'for and const
                    For c = 0 To 1
                        ' The next 20 rows are read in order by sex, age band, then c. c = 0 is
                        ' the multiplier for weight and c = 1 the constant, so actnos must hold 28
                        ' rows in this order.
                        manda(a, b, c) = rs.Fields("actno").Value
                        rs.MoveNext()
                    Next
                Next
            Next
        End With
        'get details of subject
        With cmd3
            .CommandText = "select * from person where diet=" & diet
            Try
                rs3.Close()
            Catch
            End Try
            rs3 = .Execute
            ' sex 0 is "M" and 1 is anything else. d stays 0 up to age 17, is 1 for ages 18–29, 2
            ' for 30–59, 3 for 60–74 and 4 from 75. The pair it selects gives energy =
            ' manda(sex,d,0) × wt + manda(sex,d,1).
            If rs3.Fields("sex").Value = "M" Then sex = 0 Else sex = 1
            If rs3.Fields("age").Value > 17 Then d = 1
            If rs3.Fields("age").Value > 29 Then d = 2
            If rs3.Fields("age").Value > 59 Then d = 3
            If rs3.Fields("age").Value > 74 Then d = 4
            'check age is 10 or over
            If rs3.Fields("age").Value < 10 Then
                MsgBox("BMR can not be calculated for ages below 10 and hence the analysis is impossible.")
                Exit Sub
            End If
            'calculate bmr using diet data
            energy = (manda(sex, d, 0) * rs3.Fields("wt").Value) + manda(sex, d, 1)
            'get acts for this diet
            .CommandText = "select * from acts where diet=" & diet & " order by day,mins"
            Try
                rs3.Close()
            Catch
            End Try
            ' Rows come ordered by day and mins, so each run of 288 consecutive rows is read as
            ' one day.
            rs3 = .Execute
            For a = 1 To 8
                ntotnod(a) = 0
            Next
            tot = 0

            Try
                ' This loop never ends by itself. It ends when a Fields read past the last row
                ' throws, and the Catch then writes the totals.
                Do While True
                    tper = 0
                    ' When the rows end exactly on a day boundary, this read throws before g is
                    ' increased, so g equals the number of days.
                    day = rs3.Fields("day").Value
                    'reset counts per min for this day and total levels ever
                    g = g + 1
                    For a = 1 To 8
                        nominutes(a) = 0
                    Next
                    'for every min' in this day get a level and update the relevant counts
                    For a = 0 To 287
                        ' Each row is one 5-minute slot, and its level indexes mets, nominutes and
                        ' ntotnod.
                        line(a) = rs3.Fields("level").Value
                        nominutes(line(a)) += 1
                        ntotnod(line(a)) += 1
                        ' tper and tot sum factor × minutes. A day of 96 slots at factor 1 and 192
                        ' at factor 2 gives 480 + 1920 = 2400.
                        tper += mets(line(a)) * 5
                        tot += mets(line(a)) * 5
                        ' After the last row, MoveNext makes EOF true, so the next Fields read
                        ' throws.
                        If Not rs3.EOF Then rs3.MoveNext()
                    Next


                    an = an & "<TABLE CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>" & _
                        "<TR ALIGN=CENTER STYLE='background-color:GreenYellow;height:20'><TD width=100><b>Day " & day & ":</b></TD>" & _
                        "<TD width=60>level</TD><TD width=60>mins</TD><TD width=60>time %</TD><TD width=60>energy %</TD><td rowspan=9 style='background-color:CornSilk;width:400'>"

                    For b = 0 To 287
                        ' Each slot becomes a bar 1 pixel wide and mets × 20 pixels high, rounded
                        ' to an Integer; a factor of 1.2 gives 24.
                        nod = mets(line(b)) * 20
                        ' Subtracting the height keeps every bar of a day on one baseline at 160 +
                        ' (g − 1) × 184, so each day's chart sits 184 pixels below the previous
                        ' one.
                        an = an & "<span style='position:absolute;left:" & b + 420 & ";top:" & 160 + ((g - 1) * 184) - nod & ";height:" & nod & ";background-color:blue;width:1;font-size:1'></span>"
                    Next
                    an = an & "</td></tr>"
                    For b = 1 To 8
                        ' Time % is slots / 288 × 100, and energy % is slots × factor × 5 / tper ×
                        ' 100. For 96 slots at factor 1 with tper = 2400, that gives 33.3 and 20.
                        an = an & "<TR ALIGN=CENTER style='height:20'><TD></TD><TD>" & b & "</TD><TD>" & nominutes(b) * 5 & "</TD><TD>" & Math.Round(nominutes(b) / 288 * 100, 1) & "</TD><TD>" & Math.Round(nominutes(b) * mets(b) * 500 / tper, 1) & "</TD></TR>"
                    Next
                    an = an & "</TABLE>"
                Loop
            Catch
                ' With no activity recorded, only the message is shown and no page is loaded.
                If tot = 0 Then MsgBox("There are no activities.") : Exit Sub
                an = an & "<TABLE CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>" & _
                    "<TR ALIGN=CENTER STYLE='background-color:GreenYellow'><TD width=100><b>For " & g & " days:</b></TD>" & _
                    "<TD width=60>level</TD><TD width=60>mins</TD><TD width=60>time %</TD><TD width=60>energy %</TD></TR>"
                For b = 1 To 8
                    ' The totals use 288 × g slots and tot in place of the per-day figures.
                    an = an & "<TR ALIGN=CENTER><TD></TD><TD>" & b & "</TD><TD>" & ntotnod(b) * 5 & "</TD><TD>" & Math.Round(ntotnod(b) / (288 * g) * 100, 1) & "</TD><TD>" & Math.Round(ntotnod(b) * mets(b) * 500 / tot, 1) & "</TD></TR>"
                Next
                ' tot / (1440 × g) is the average activity factor, shown truncated to two
                ' decimals. A single day with tot = 2400 gives 1.66, and a BMR of 6000 then gives
                ' Int(6000 × 2400 / 1440) = 10000 kJ.
                an = an & "</TABLE><P style='font-size:14'><B>Energy requirement: " & energy & " X " & Int(tot / (1440 * g) * 100) / 100 & " = " & Int(energy * tot / (1440 * g)) & " kJ</B></p>"
                an = an & "<p align=center style='font-size:12'>Activities are analysed to show the amount of time each day spent at each activity level. This is also expressed as a % and its contribution to daily energy requirement is given as %. The charts indicate the distribution of activities during the day.</p>"
            End Try

            ' The page loads only when at least one activity was read, so the totals block has run
            ' by then.
            dowhat = "analysis"
            WebBrowser2.Navigate(VB6.GetPath & "\blank.htm")

        End With
    End Sub

	''' <summary>
	''' The three ExecWB commands run in this order on the page currently shown in WebBrowser2, and
	''' the message reports the result as a copy on the clipboard.
	''' </summary>
	Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
		WebBrowser2.ActiveXInstance.ExecWB(17, 1)
		WebBrowser2.ActiveXInstance.ExecWB(12, 1)
		WebBrowser2.ActiveXInstance.ExecWB(18, 1)
		MsgBox("Analysis has been copied to the clipboard so you can paste it into another program.")
	End Sub

	''' <summary>
	''' Opens a print preview of whichever page WebBrowser2 is currently showing.
	''' </summary>
	Private Sub mnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
		WebBrowser2.ShowPrintPreviewDialog()
	End Sub
End Class
