' Drives the main form's HTML screens by polling. On each Timer1 tick the handler reads form
' controls inside the WebBrowser2 document and compares them with the last values it saw. When
' something has changed, it runs ADO queries or random-file reads and writes new HTML back into
' the page, or sends WebBrowser1 to a URL. The dowhat string picks which screen is being watched.
' Many branches store the last seen selection in chosenfood, chosenfood2 or partword, so a change
' is acted on when it first appears. Other branches switch Timer1 off and hand over to doinfo or a
' navigation. The page signals back by filling hidden elements such as hide, hid or url. Option
' Compare Text makes every string comparison here case-insensitive, including the dowhat cases.
Option Compare Text
Option Explicit On
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One pass of the polling loop. Each Case reads the WebBrowser2 DOM through late binding, so a
    ''' missing element or a page that is still loading raises an exception. Most cases swallow that
    ''' exception in an empty Catch, and the same check simply runs again on the next tick. The
    ''' values written into chosenfood, chosenfood2, partword, diet, meal, day and rda are shared
    ''' with the rest of the form.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim t As Single
        Dim j As Integer
        Dim s As String
        ' Filled by FileGet and nutan, and read through its nutr (amount) and warn (flag) members.
        Dim nutrient As nuttype
        Select Case dowhat
            Case "editprods"
                ' The outer Try makes a half-loaded page or an absent element a silent no-op for
                ' this tick.
                Try
                    ' Only acts when the selected product differs from the one already shown, so
                    ' editing the other fields is not overwritten on every tick.
                    If WebBrowser2.Document.DomDocument.getElementById("name").selectedIndex <> chosenfood Then
                        chosenfood = WebBrowser2.Document.DomDocument.getElementById("name").selectedIndex
                        ' rs5 may already be closed or never opened, so the close is attempted and
                        ' any failure ignored.
                        Try
                            rs5.Close()
                        Catch
                        End Try
                        ' The product is found by its visible option text, not by a code. Single
                        ' quotes are doubled so names containing an apostrophe still form a valid
                        ' SQL literal.
                        cmd5.CommandText = "select * from prods where name='" & Replace(WebBrowser2.Document.DomDocument.getElementById("name").options(WebBrowser2.Document.DomDocument.getElementById("name").selectedIndex).text, "'", "''") & "'"
                        rs5 = cmd5.Execute
                        WebBrowser2.Document.DomDocument.getElementById("url").value = rs5.Fields("url").Value
                        WebBrowser2.Document.DomDocument.getElementById("prodname").value = rs5.Fields("name").Value
                        ' The prod key is kept before rs5 is reused for the nutrient and kind
                        ' queries.
                        Dim findnum As Integer = rs5.Fields("prod").Value
                        rs5.Close()
                        cmd5.CommandText = "select * from nuts where prod=" & findnum
                        rs5 = cmd5.Execute
                        ' Clears all 42 inputs named n first, so nutrients this product lacks show
                        ' blank instead of keeping the previous product's values.
                        For a = 1 To 42
                            WebBrowser2.Document.DomDocument.getElementsByName("n")(a - 1).value = ""
                        Next a
                        ' For each nuts row, the position a whose nn(nun(a)) matches the row's nut
                        ' (trailing spaces trimmed, case ignored) receives the amount. Rows with
                        ' no match are dropped.
                        Do While rs5.EOF = False
                            For a = 1 To 42
                                If RTrim(rs5.Fields("nut").Value) = RTrim(nn(nun(a))) Then
                                    WebBrowser2.Document.DomDocument.getElementsByName("n")(a - 1).value = rs5.Fields("amt").Value
                                End If
                            Next a
                            rs5.MoveNext()
                        Loop
                        rs5.Close()
                        cmd5.CommandText = "select * from kinds where prod=" & findnum
                        rs5 = cmd5.Execute
                        ' Unchecks every checkbox named k. The loop walks indexes until one fails,
                        ' which ends it at the end of the collection without needing a count.
                        n = 0
                        Do
                            Try
                                WebBrowser2.Document.DomDocument.getElementsByName("k")(n).checked = False
                                n = n + 1
                            Catch
                                Exit Do
                            End Try
                        Loop
                        ' For each kind of this product, the checkbox at position n is ticked when
                        ' the nth span's text equals the kind. This relies on the spans and the k
                        ' checkboxes appearing in the same order.
                        Do While rs5.EOF = False
                            n = 0
                            Do
                                Try
                                    If WebBrowser2.Document.DomDocument.getElementsByTagName("span")(n).innerHTML = rs5.Fields("kind").Value Then
                                        WebBrowser2.Document.DomDocument.getElementsByName("k")(n).checked = True
                                    End If
                                    n = n + 1
                                Catch
                                    Exit Do
                                End Try
                            Loop
                            rs5.MoveNext()
                        Loop
                    End If
                    ' The page puts text into the hide element to ask for the product's web page.
                    ' Clearing it first stops the request from repeating.
                    If WebBrowser2.Document.DomDocument.getElementById("hide").innerHTML <> "" Then
                        WebBrowser2.Document.DomDocument.getElementById("hide").innerHTML = ""
                        ' The timer is stopped before navigating, so no further ticks touch a page
                        ' that is being replaced.
                        Timer1.Enabled = False
                        WebBrowser1.Navigate(WebBrowser2.Document.DomDocument.getElementById("url").value)
                    End If
                Catch
                End Try

            Case "custommeal"
                ' No Try here, so a missing foodch control raises out of the handler.
                If WebBrowser2.Document.DomDocument.f.foodch.selectedIndex <> chosenfood Then
                    ' chosenfood is not updated in this branch. Turning Timer1 off is what keeps
                    ' the next tick from acting again.
                    Timer1.Enabled = False
                    meal = findcode(WebBrowser2.Document.DomDocument.f.foodch.selectedIndex)
                    ' Str puts a leading space before a non-negative number, and Mid drops it. The
                    ' loop then left-pads with zeros to four characters, e.g. meal 37 gives " 37",
                    ' then "37", then "0037".
                    TextBox5.Text = Mid(Str(meal), 2, Len(Str(meal)) - 1)
                    While Len(TextBox5.Text) < 4
                        TextBox5.Text = "0" & TextBox5.Text
                    End While

                    doinfo()
                End If

            Case "customday"
                If WebBrowser2.Document.DomDocument.f.foodch.selectedIndex <> chosenfood Then
                    Timer1.Enabled = False
                    ' Same pattern as custommeal, but day is shown without zero padding.
                    day = findcode(WebBrowser2.Document.DomDocument.f.foodch.selectedIndex)
                    TextBox4.Text = day

                    doinfo()
                End If

            Case "find"
                Try
                    If WebBrowser2.Document.DomDocument.f.foodch.selectedIndex <> chosenfood Then
                        chosenfood = WebBrowser2.Document.DomDocument.f.foodch.selectedIndex
                        ' For ComboBox1 index 2 no tables are built; only TextBox1 is refreshed
                        ' further down.
                        If ComboBox1.SelectedIndex <> 2 Then
                            Select Case ComboBox1.SelectedIndex
                                Case 0
                                    ' Index 0 reads the foods table, which also carries portion
                                    ' text. Indexes 1, 2 and any others read usa.
                                    cmd.CommandText = "Select anum,portion,fname from foods where code=" & findcode(chosenfood)
                                Case 3
                                    ' Index 3 builds a table with no portion section from glob,
                                    ' fills TextBox1 and leaves the Sub early. This skips the
                                    ' abbreviations legend and the zero padding used for the other
                                    ' sources.
                                    cmd.CommandText = "Select anum,fname from glob where code=" & findcode(WebBrowser2.Document.DomDocument.f.foodch.selectedIndex)
                                    rs.Close()
                                    rs = cmd.Execute
                                    an = "<TABLE CELLSPACING=0 WIDTH=100% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;padding:2'>"
                                    an = an & "<TR ALIGN=LEFT style='background-color:GreenYellow'><TD COLSPAN=3>Unfortunately there is no portion information for:<br>" & rs.Fields("fname").Value & "</TD></TR>"
                                    an = an & "<TR ALIGN=LEFT style='background-color:GreenYellow'><TD width=150>Nutrient</TD><TD width=80>Amount</TD><TD width=40>Unit</TD></TR>"
                                    nutrient.nutr = 0
                                    nutrient.warn = "N"
                                    For b = 1 To 21
                                        ' Each food occupies 63 consecutive records in
                                        ' random-access file 1, starting after (anum-1)*63
                                        ' records. For example, anum 3 and b 5 give record 2*63+5
                                        ' = 131. File 1 must already be open for FileGet to
                                        ' succeed.
                                        d = (rs.Fields("anum").Value - 1) * 63
                                        d = d + b
                                        FileGet(1, nutrient, d)
                                        ' A zero reference value in drv(b) gives an unstyled row,
                                        ' which also avoids dividing by zero.
                                        If drv(b) = 0 Then
                                            an = an & "<TR ALIGN=LEFT>"
                                        Else
                                            ' Shades the row by how close the amount is to drv(b).
                                            ' For example, nutr 50 with drv 100 gives t 127.5, Int
                                            ' 127, j 128, hex 80, and a background of #8080FF. At
                                            ' or above the reference value j clamps to 0, giving
                                            ' #0000FF. A zero amount gives #FFFFFF.
                                            t = nutrient.nutr * 255 / drv(b)
                                            j = 255 - Int(t)
                                            If j < 0 Then j = 0
                                            s = Hex(j)
                                            ' Hex drops leading zeros, so single digits are padded
                                            ' to keep a six-digit colour.
                                            If Len(s) = 1 Then s = "0" & s
                                            ' A warn flag of N overrides the shading with a red
                                            ' row.
                                            If nutrient.warn = "N" Then

                                                an = an & "<TR ALIGN=LEFT style=" & Chr(34) & "background-color:red" & Chr(34) & ">"
                                            Else
                                                an = an & "<TR ALIGN=LEFT style=" & Chr(34) & "background-color:#" & s & s & "FF" & Chr(34) & ">"
                                            End If
                                        End If
                                        ' The amount is rounded to dec(b) decimal places for that
                                        ' nutrient position.
                                        an = an & "<TD width=150>" & nn(b) & "</TD><TD width=80>" & Math.Round(nutrient.nutr, dec(b)) & "</TD><TD width=40>" & uni(b) & "</TD></TR>"

                                    Next b
                                    an = an & "</TABLE>"
                                    WebBrowser2.Document.DomDocument.getElementById("portion").innerHTML = an
                                    TextBox1.Text = findcode(WebBrowser2.Document.DomDocument.f.foodch.selectedIndex)
                                    TextBox1.SelectAll()
                                    TextBox1.Focus()
                                    Exit Sub
                                Case 1, 2
                                    cmd.CommandText = "Select * from usa where code=" & findcode(chosenfood)
                                Case Else
                                    cmd.CommandText = "Select * from usa where code=" & findcode(chosenfood)
                            End Select
                            rs.Close()
                            rs = cmd.Execute
                            an = "<TABLE CELLSPACING=0 WIDTH=100% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;padding:2'>"

                            ' For the index 1 source the food name comes from the column named by
                            ' lan. When lan is not english, the English name is added in
                            ' parentheses.
                            If ComboBox1.SelectedIndex = 1 Then
                                If lan = "english" Then
                                    an = an & "<TR ALIGN=LEFT style='background-color:GreenYellow'><TD COLSPAN=3>Portion Information for '" & rs.Fields(lan).Value & "'</TD></TR><tr ALIGN=LEFT style='background-color:CornSilk'><td colspan=3>"
                                Else
                                    an = an & "<TR ALIGN=LEFT style='background-color:GreenYellow'><TD COLSPAN=3>Portion Information for '" & rs.Fields(lan).Value & " (" & rs.Fields("english").Value & ")'</TD></TR><tr ALIGN=LEFT style='background-color:CornSilk'><td colspan=3>"
                                End If
                            Else
                                an = an & "<TR ALIGN=LEFT style='background-color:GreenYellow'><TD COLSPAN=3>Portion Information for '" & rs.Fields("fname").Value & "'</TD></TR><tr ALIGN=LEFT style='background-color:CornSilk'><td colspan=3>"
                            End If

                            Dim portions As String = ""
                            ' Reading portion throws when the column is absent from the result or
                            ' holds a null. The Catch leaves portions empty, and the line below
                            ' turns that into the fallback message.
                            Try
                                portions = rs.Fields("portion").Value
                            Catch
                            End Try
                            If portions = "" Then portions = "Unfortunately there is no portion information."
                            ' The image's onclick calls the page script adn(); it is only offered
                            ' for the foods source when trueversion is positive.
                            If trueversion > 0 And ComboBox1.SelectedIndex = 0 Then
                                portions = portions & " <IMAGE SRC='more.gif' onclick='adn()'>"
                            End If
                            an = an & portions & "</TD></tr>"

                            an = an & "<TR ALIGN=LEFT style='background-color:GreenYellow'><TD width=150>Nutrient</TD><TD width=80>Amount</TD><TD width=40>Unit</TD></TR>"
                            nutrient.nutr = 0
                            nutrient.warn = "N"
                            ' Same 21-row shaded table as the index 3 path, but read from the
                            ' record set chosen above.
                            For b = 1 To 21
                                d = (rs.Fields("anum").Value - 1) * 63
                                d = d + b
                                FileGet(1, nutrient, d)
                                If drv(b) = 0 Then
                                    an = an & "<TR ALIGN=LEFT>"
                                Else
                                    t = nutrient.nutr * 255 / drv(b)
                                    j = 255 - Int(t)
                                    If j < 0 Then j = 0
                                    s = Hex(j)
                                    If Len(s) = 1 Then s = "0" & s
                                    If nutrient.warn = "N" Then

                                        an = an & "<TR ALIGN=LEFT style=" & Chr(34) & "background-color:red" & Chr(34) & ">"
                                    Else
                                        an = an & "<TR ALIGN=LEFT style=" & Chr(34) & "background-color:#" & s & s & "FF" & Chr(34) & ">"
                                    End If
                                End If
                                an = an & "<TD width=150>" & nn(b) & "</TD><TD width=80>" & Math.Round(nutrient.nutr, dec(b)) & "</TD><TD width=40>" & uni(b) & "</TD></TR>"

                            Next b
                            cmd.CommandText = "select * from abrevs"
                            rs.Close()
                            rs = cmd.Execute
                            ' The empty Then skips the legend whenever the text contains the
                            ' fallback "Unfortunately" message, matched without regard to case.
                            If InStr(portions, "unfortunately", CompareMethod.Text) > 0 Then
                            Else
                                an = an & "<tr><td colspan=3 style='font-size:10'>N.B. Abbreviations: "
                                ' Lists every abbreviation whose abr text occurs anywhere inside
                                ' portions, in the order abrevs returns them.
                                Do Until rs.EOF
                                    If InStr(portions, rs.Fields("abr").Value, CompareMethod.Text) > 0 Then
                                        an = an & rs.Fields("abr").Value & " = " & rs.Fields("full").Value & "; "
                                    End If
                                    rs.MoveNext()
                                Loop
                                an = an & "</td></tr>"
                            End If
                            an = an & "</TABLE>"
                            WebBrowser2.Document.DomDocument.getElementById("portion").innerHTML = an
                            ' Only the foods source gets the second panel, written into the adn
                            ' element. It lists all 63 nutrient positions in one line.
                            If ComboBox1.SelectedIndex = 0 Then
                                cmd.CommandText = "Select * from foods where code=" & findcode(chosenfood)
                                rs.Close()
                                rs = cmd.Execute
                                an = "<TABLE CELLSPACING=0 WIDTH=100% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;padding:2'>"
                                an = an & "<TR><TD><b>Nutritional Information for '" & rs.Fields("fname").Value & "':</b><BR>"
                                For a = 1 To 63
                                    ' nutan supplies amount and flag per position. The warn
                                    ' character is printed directly before the rounded amount, and
                                    ' positions whose nn entry is "Empty" are left out.
                                    nutrient = nutan(rs.Fields("anum").Value, a)
                                    If nn(a) <> "Empty" Then
                                        an = an & nn(a) & ": " & nutrient.warn & Math.Round(nutrient.nutr, dec(a)) & "; "
                                    End If
                                Next a
                                an = an & "<br><b>More information about food:</b><br>"
                                an = an & rs.Fields("more").Value & "; "
                                ' At trueversion 2, also lists distinct extra nutrient names
                                ' recorded for this code with a warn other than N. Names already
                                ' present in nuts.nutname are excluded.
                                If trueversion = 2 Then
                                    cmd.CommandText = "select distinct nn from extra,nutsextra where code=" & findcode(chosenfood) & " and extra.warn<>'N' and nutsextra.n=extra.n and nn not in (select nutname from nuts) order by nn"
                                    rs.Close()
                                    rs = cmd.Execute
                                    an = an & "<br><b>Additional nutrients in database:</b><br>"
                                    Do Until rs.EOF
                                        an = an & rs.Fields("nn").Value & "; "
                                        rs.MoveNext()
                                    Loop
                                End If
                                an = an & "<br><IMAGE SRC='more.gif' onclick='exc()'>"

                                an = an & "</TD></TR>"
                                an = an & "</table>"

                                WebBrowser2.Document.DomDocument.getElementById("adn").innerHTML = an

                            End If
                        End If
                        ' Runs after every source except index 3. The code is padded to four
                        ' digits, then selected and focused so typing replaces it.
                        TextBox1.Text = findcode(WebBrowser2.Document.DomDocument.f.foodch.selectedIndex)

                        While Len(TextBox1.Text) < 4
                            TextBox1.Text = "0" & TextBox1.Text
                        End While
                        TextBox1.SelectAll()
                        TextBox1.Focus()
                    End If
                Catch
                End Try
            Case "findrecipe"
                Try
                    ' Selecting a recipe rebuilds a temporary diet from the recipe's ingredients.
                    If WebBrowser2.Document.DomDocument.f.foodch.selectedIndex <> chosenfood Then
                        chosenfood = WebBrowser2.Document.DomDocument.f.foodch.selectedIndex
                        recipename = WebBrowser2.Document.DomDocument.f.foodch.options(chosenfood).text
                        ' recipename and recipeno keep the choice for use outside this tick.
                        recipeno = findcode(chosenfood)
                        Try
                            rs4.Close()
                        Catch
                        End Try
                        ' The dynamic, optimistic cursor lets rs4 be walked while rs2 is appended.
                        rs4.Open("Select * From recs where r=" & recipeno, cn4, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                        ' rs2 is closed without a guard, so if no worksheet connection is open
                        ' this throws and the Catch below shows the worksheet message.
                        rs2.Close()
                        ' Rows for diet -1 are removed first, so each recipe choice starts from an
                        ' empty scratch diet instead of adding to the previous one.
                        cn2.Execute("delete * from eaten where diet=-1")
                        rs2.Open("Select * From eaten", cn2, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                        ' A real positive diet is saved in previousdiet before diet is switched to
                        ' the scratch value -1. Selecting a second recipe keeps the earlier saved
                        ' diet, because -1 is not copied over it.
                        If diet > 0 Then previousdiet = diet
                        diet = -1
                        Do While rs4.EOF = False
                            rs2.AddNew()
                            rs2.Fields("diet").Value = diet
                            rs2.Fields("day").Value = day
                            rs2.Fields("meal").Value = meal

                            ' The ingredient code decides the source table. For example, 25000
                            ' reads glob, 150 reads foods, and 0 or any negative code reads usa.
                            ' Only anum is taken from that row.
                            If rs4.Fields("c").Value > 0 Then
                                If rs4.Fields("c").Value > 20000 Then
                                    cmd.CommandText = "Select * from glob where code=" & rs4.Fields("c").Value
                                Else
                                    cmd.CommandText = "Select * from foods where code=" & rs4.Fields("c").Value
                                End If
                            Else
                                cmd.CommandText = "Select * from usa where code=" & rs4.Fields("c").Value
                            End If
                            rs.Close()
                            rs = cmd.Execute
                            rs2.Fields("anum").Value = rs.Fields("anum").Value
                            ' Code, weight and name are copied from the recipe row. day and meal
                            ' come from the form's current values.
                            rs2.Fields("code").Value = rs4.Fields("c").Value
                            rs2.Fields("amt").Value = rs4.Fields("w").Value
                            rs2.Fields("fname").Value = rs4.Fields("cn").Value
                            rs2.Update()
                            rs4.MoveNext()


                        Loop
                        rs4.Close()
                        ' Controls and menus tied to a real diet are disabled while the scratch
                        ' recipe diet is active. The text boxes are cleared and doinfo redraws the
                        ' display.
                        ComboBox3.Enabled = False
                        ComboBox4.Enabled = False
                        Button3.Enabled = False
                        Button5.Enabled = False
                        mnuDay.Enabled = False
                        mnuWeek.Enabled = False
                        mnuActanal.Enabled = False

                        TextBox1.Text = ""
                        TextBox2.Text = ""
                        TextBox1.Focus()
                        doinfo()

                    End If
                Catch
                    MsgBox("You need to open a worksheet first.")
                End Try
            Case "cook"
                Try
                    If WebBrowser2.Document.DomDocument.f.typecook.selectedIndex <> chosenfood Then
                        chosenfood = WebBrowser2.Document.DomDocument.f.typecook.selectedIndex
                        ' watloss ids start at 1, so the zero-based selection is shifted by one.
                        ' For example, the first option reads id 1.
                        cmd.CommandText = "select water from watloss where id=" & chosenfood + 1
                        rs.Close()
                        rs = cmd.Execute
                        ' Pre-fills an editable percentage for the recipe's weight after cooking,
                        ' taken from the water column.
                        s = "Weight of recipe after cooking = <INPUT TYPE=TEXT SIZE=4 ID='water' VALUE=" & rs.Fields("water").Value & " STYLE='text-align:center'>%<BR>"
                        ' Joins through mno to list, in nutrient order, how much of each nutrient
                        ' remains for this cooking method.
                        cmd.CommandText = "select nut,perc from vitloss,watloss where id=" & chosenfood + 1 & " and watloss.mno=vitloss.mno order by nut"
                        rs.Close()
                        rs = cmd.Execute
                        Do Until rs.EOF
                            ' Each input's ID is the nutrient name, so the page and later code can
                            ' find a value by nutrient.
                            s = s & "Amount of " & rs.Fields("nut").Value & " left = <INPUT TYPE=TEXT SIZE=4 ID='" & rs.Fields("nut").Value & "' VALUE='" & rs.Fields("perc").Value & "' STYLE='text-align:center'>%<BR>"
                            rs.MoveNext()
                        Loop
                        ' Fills cookspan, then makes the cook block visible once its content is in
                        ' place.
                        WebBrowser2.Document.DomDocument.All("cookspan").innerHTML = s
                        WebBrowser2.Document.DomDocument.All("cook").Style.visibility = "visible"
                    End If
                Catch
                End Try
            Case "findperson"
                Try
                    If WebBrowser2.Document.DomDocument.f.foodch.selectedIndex <> chosenfood Then
                        ' Diets are numbered from 1, so the zero-based selection is shifted by
                        ' one. chosenfood is not updated here.
                        diet = WebBrowser2.Document.DomDocument.f.foodch.selectedIndex + 1

                        cmd3.CommandText = "Select * from person where diet=" & diet
                        Try
                            rs3.Close()
                        Catch
                        End Try
                        rs3 = cmd3.Execute
                        ' The person's agesex value is passed to getdrvs before doinfo redraws
                        ' with the new diet.
                        getdrvs(rs3.Fields("agesex").Value)
                        doinfo()


                    End If


                Catch
                End Try
            Case "fried"
                Try
                    ' Recomputes when either the oil or the fried-food selection changes. Both
                    ' selections are then stored.
                    If WebBrowser2.Document.DomDocument.getElementById("oil").selectedIndex <> chosenfood Or WebBrowser2.Document.DomDocument.getElementById("fried").selectedIndex <> chosenfood2 Then
                        chosenfood = WebBrowser2.Document.DomDocument.getElementById("oil").selectedIndex
                        chosenfood2 = WebBrowser2.Document.DomDocument.getElementById("fried").selectedIndex
                        s = "<TABLE CELLSPACING=0 WIDTH=100% ALIGN=CENTER STYLE='border:2 solid GreenYellow;padding:2'><TR ALIGN=center style='background-color:GreenYellow;font-size:16'>"
                        s = s & "<td colspan=2><b>Fatty Acid Analysis</b></td></tr><tr><td colspan=2><input type=text id='name' value='"
                        ' Single quotes become &#39; so the combined name fits inside the
                        ' single-quoted value attribute.
                        s = s & Replace(WebBrowser2.Document.DomDocument.getElementById("fried").item(WebBrowser2.Document.DomDocument.getElementById("fried").selectedIndex).text, "'", "&#39;")
                        s = s & " with " & Replace(WebBrowser2.Document.DomDocument.getElementById("oil").item(WebBrowser2.Document.DomDocument.getElementById("oil").selectedIndex).text, "'", "&#39;")
                        s = s & "' style='width:460;font-family:" & Chr(34) & "courier new" & Chr(34) & ";font-size:12'></td></tr>"

                        ' oils and fried ids start at 1, matching the zero-based selections plus
                        ' one.
                        cmd.CommandText = "select * from oils where id=" & WebBrowser2.Document.DomDocument.getElementById("oil").selectedIndex + 1
                        rs.Close()
                        rs = cmd.Execute
                        Dim oil As Integer = rs.Fields("anum").Value
                        cmd.CommandText = "select * from fried where id=" & WebBrowser2.Document.DomDocument.getElementById("fried").selectedIndex + 1
                        rs.Close()
                        rs = cmd.Execute
                        ' anum0 is the food as listed (w0 below), and anum1 the second entry whose
                        ' profile supplies the food's own fat (w1).
                        Dim food0 As Integer = rs.Fields("anum0").Value
                        Dim food1 As Integer = rs.Fields("anum1").Value

                        Dim w0Fat As Single = nutan(food0, 2).nutr
                        Dim w0Prot As Single = nutan(food0, 6).nutr
                        Dim w0SFA As Single = nutan(food0, 3).nutr
                        Dim w0Monos As Single = nutan(food0, 25).nutr
                        Dim w0PUFA As Single = nutan(food0, 20).nutr

                        Dim w1Fat As Single = nutan(food1, 2).nutr
                        Dim w1Prot As Single = nutan(food1, 6).nutr
                        Dim w1SFA As Single = nutan(food1, 3).nutr
                        Dim w1Monos As Single = nutan(food1, 25).nutr
                        Dim w1PUFA As Single = nutan(food1, 20).nutr

                        ' Scales the second entry's fat and fatty acids by the protein ratio, so
                        ' they match the first entry's protein. For example, w0Prot 20 and w1Prot
                        ' 25 give a factor of 0.8, so a w1Fat of 5 becomes an ownFat of 4.
                        Dim ownFat As Single = w1Fat * (w0Prot / w1Prot)
                        Dim ownSFA As Single = w1SFA * (w0Prot / w1Prot)
                        Dim ownMonos As Single = w1Monos * (w0Prot / w1Prot)
                        Dim ownPUFA As Single = w1PUFA * (w0Prot / w1Prot)
                        ' Fat in the first entry beyond what the food itself explains is counted
                        ' as taken up from the oil. With w0Fat 10 and ownFat 4, takenFat is 6.
                        Dim takenFat As Single = w0Fat - ownFat

                        Dim oilSFA As Single = nutan(oil, 3).nutr
                        Dim oilMonos As Single = nutan(oil, 25).nutr
                        Dim oilPUFA As Single = nutan(oil, 20).nutr
                        ' The oil's three fatty-acid amounts, used as shares when dividing up the
                        ' taken fat.
                        Dim totaloil As Single = oilSFA + oilMonos + oilPUFA

                        Dim takenSFA As Single
                        Dim takenMonos As Single
                        Dim takenPUFA As Single

                        Dim finalsaturate As Single
                        Dim finalmonounsaturate As Single
                        Dim finalpolyunsaturated As Single
                        ' Splits the taken fat in the oil's proportions. With oil values 10, 60
                        ' and 30 and takenFat 6, the splits are 0.6, 3.6 and 1.8, each added to
                        ' the food's own scaled amounts.
                        If takenFat > 0 Then
                            takenSFA = (takenFat * oilSFA) / totaloil
                            takenMonos = (takenFat * oilMonos) / totaloil
                            takenPUFA = (takenFat * oilPUFA) / totaloil
                            finalsaturate = ownSFA + takenSFA
                            finalmonounsaturate = ownMonos + takenMonos
                            finalpolyunsaturated = ownPUFA + takenPUFA
                        Else
                            ' When no fat was taken up, the first entry's values are used as they
                            ' are. Dividing by 0.95 here cancels the multiplication by 0.95 that
                            ' follows.
                            finalsaturate = w0SFA / 0.95
                            finalmonounsaturate = w0Monos / 0.95
                            finalpolyunsaturated = w0PUFA / 0.95
                        End If
                        ' The factor 0.95 is applied to every result. For example, an own SFA of 1
                        ' plus 0.6 gives 1.6, which becomes 1.52.
                        finalsaturate = finalsaturate * 0.95
                        finalmonounsaturate = finalmonounsaturate * 0.95
                        finalpolyunsaturated = finalpolyunsaturated * 0.95
                        s = s & "<tr style='font-weight:bold'><td>Fatty acids</td><td align=center>g / 100 g</td></tr>"
                        ' Math.Round(x*100)/100 shows two decimals. For example, 1.523 becomes
                        ' 152.3, then 152, then 1.52.
                        s = s & "<tr><td>Saturated fatty acids</td><td id='sat' align=center>" & Math.Round(finalsaturate * 100) / 100 & "</td></tr>"
                        s = s & "<tr><td>Monounsaturated fatty acids</td><td id='mono' align=center>" & Math.Round(finalmonounsaturate * 100) / 100 & "</td></tr>"
                        s = s & "<tr><td>Polyunsaturated fatty acids</td><td id='pufa' align=center>" & Math.Round(finalpolyunsaturated * 100) / 100 & "</td></tr></table>"
                        s = s & "<p>Please note that you can select combinations of fat and food as much as you like without altering the database. In order to use a food click 'Confirm'."
                        s = s & " When foods lose fat on frying, as some high-fat ones do, there will be no differences in analyses for fatty acid content even though in reality there may be some exchange of fats between the food and the frying fat.</p>"
                        WebBrowser2.Document.DomDocument.getElementById("tab").innerHTML = s

                    End If
                Catch
                End Try
            Case "kinds"
                Try
                    ' First block: a change in the search word rebuilds the product list.
                    ' chosenfood2 is reset to -1, which equals the selectedIndex of the new,
                    ' unselected list, so the next click on any item counts as a change.
                    If WebBrowser2.Document.DomDocument.getElementById("word").value <> partword Then
                        chosenfood2 = -1
                        partword = WebBrowser2.Document.DomDocument.getElementById("word").value
                        WebBrowser2.Document.DomDocument.getElementById("sp").InnerHtml = ""
                        ' An empty word leaves the list cleared and ends the tick, which also
                        ' skips the three blocks below.
                        If Len(partword) < 1 Then Exit Sub
                        cmd5.CommandText = "select name from prods order by name"
                        Try
                            rs5.Close()
                        Catch
                        End Try
                        rs5 = cmd5.Execute
                        n = 0
                        an = "<select id='prod' size=26 style='height:360;width:280;font-size:12;background-color:CornSilk'>"
                        Do Until rs5.EOF = True
                            ' Keeps product names containing the typed word anywhere, ignoring
                            ' case.
                            If InStr(rs5.Fields("name").Value, WebBrowser2.Document.DomDocument.getElementById("word").value, CompareMethod.Text) > 0 Then
                                an = an & "<option>" & rs5.Fields(0).Value & "</option>"
                            End If
                            rs5.MoveNext()
                        Loop

                        an = an & "</select>"
                        WebBrowser2.Document.DomDocument.getElementById("sp").InnerHtml = an
                        ' Clears both kind selectors and the hid flag, so a word search and a kind
                        ' search do not act together.
                        WebBrowser2.Document.DomDocument.getElementById("kind1").selectedIndex = -1
                        WebBrowser2.Document.DomDocument.getElementById("kind2").selectedIndex = -1
                        WebBrowser2.Document.DomDocument.getElementById("hid").value = ""
                    End If
                Catch
                End Try

                Try
                    ' Second block: the page sets hid to findbykinds to request a search. The
                    ' self-join on kinds keeps only products classed under both selected kinds.
                    If WebBrowser2.Document.DomDocument.getElementById("hid").value = "findbykinds" Then
                        chosenfood2 = -1
                        cmd5.CommandText = "select name from prods,kinds,kinds as kind2 where kinds.kind='" & Replace(WebBrowser2.Document.DomDocument.getElementById("kind1").options(WebBrowser2.Document.DomDocument.getElementById("kind1").selectedIndex).text, "'", "''") & "' and kind2.kind='" & Replace(WebBrowser2.Document.DomDocument.getElementById("kind2").options(WebBrowser2.Document.DomDocument.getElementById("kind2").selectedIndex).text, "'", "''") & "' and prods.prod=kinds.prod and prods.prod=kind2.prod order by name"
                        Try
                            rs5.Close()
                        Catch
                        End Try
                        rs5 = cmd5.Execute
                        WebBrowser2.Document.DomDocument.getElementById("sp").InnerHtml = ""
                        an = "<select id='prod' size=26 style='height:360;width:280;font-size:12;background-color:CornSilk'>"
                        Do Until rs5.EOF = True
                            an = an & "<option>" & rs5.Fields(0).Value & "</option>"
                            rs5.MoveNext()
                        Loop
                        an = an & "</select>"
                        WebBrowser2.Document.DomDocument.getElementById("sp").InnerHtml = an
                        ' Clears the word and partword together, so the first block does not see a
                        ' change and rebuild the list.
                        partword = ""
                        WebBrowser2.Document.DomDocument.getElementById("word").value = partword
                    End If

                    ' hid is cleared on every tick that gets this far, so a request is served at
                    ' most once.
                    WebBrowser2.Document.DomDocument.getElementById("hid").value = ""

                Catch
                End Try

                Try
                    ' Third block: a new product selection writes its details table into tab.
                    If WebBrowser2.Document.DomDocument.getElementById("prod").selectedIndex <> chosenfood2 Then
                        chosenfood2 = WebBrowser2.Document.DomDocument.getElementById("prod").selectedIndex
                        cmd5.CommandText = "select * from prods where name='" & Replace(WebBrowser2.Document.DomDocument.getElementById("prod").options(WebBrowser2.Document.DomDocument.getElementById("prod").selectedIndex).text, "'", "''") & "'"
                        Try
                            rs5.Close()
                        Catch
                        End Try
                        rs5 = cmd5.Execute
                        ' The manufacturer URL is kept in the url element's text for the fourth
                        ' block to read.
                        WebBrowser2.Document.DomDocument.getElementById("url").innerHTML = rs5.Fields("url").Value
                        Dim findnum As Integer = rs5.Fields("prod").Value
                        s = "<TABLE CELLSPACING=0 WIDTH=100% ALIGN=CENTER STYLE='border:2 solid GreenYellow;padding:2'><TR ALIGN=center style='background-color:GreenYellow;font-size:16'>"
                        s = s & "<td colspan=2 style='font-weight:bold' id='name'>" & rs5.Fields("name").Value & "</td></tr>"

                        cmd5.CommandText = "select * from kinds where prod=" & findnum
                        Try
                            rs5.Close()
                        Catch
                        End Try
                        rs5 = cmd5.Execute
                        s = s & "<tr><td colspan=2>Classified as: "
                        Do Until rs5.EOF
                            s = s & rs5.Fields("kind").Value & ";"
                            rs5.MoveNext()
                        Loop
                        s = s & "</td></tr>"
                        cmd5.CommandText = "select * from nuts where prod=" & findnum
                        Try
                            rs5.Close()
                        Catch
                        End Try
                        rs5 = cmd5.Execute
                        Do Until rs5.EOF
                            ' Each nutrient amount cell gets the trimmed nutrient name as its id.
                            s = s & "<td width=100>" & rs5.Fields("nut").Value & "</td><td id='" & RTrim(rs5.Fields("nut").Value) & "' width=200>" & rs5.Fields("amt").Value & "</td></tr>"
                            rs5.MoveNext()
                        Loop
                        ' The image path is built from GetPath(), because the markup is injected
                        ' into a page rather than loaded from the application folder.
                        s = s & "</table><p>If you want to use the product in a diet, click the 'Confirm' button now. If you want to visit the manufacturer's website, click <img src='" & GetPath() & "\more.gif'"
                        ' Clicking the image only makes url visible; the block below sees this and
                        ' performs the navigation.
                        s = s & " onclick='document.getElementById(" & Chr(34) & "url" & Chr(34) & ").style.visibility=" & Chr(34) & "visible" & Chr(34) & "'> and to return to this screen click the 'Confirm' button. Once you have returned, you can continue and use the 'Confirm' button to use the product if you wish.</p>"
                        WebBrowser2.Document.DomDocument.getElementById("tab").innerHTML = s
                    End If
                Catch
                End Try

                Try
                    ' Fourth block: a visible url element is the page's request to open the site.
                    ' It is hidden again first, so the request fires once.
                    If WebBrowser2.Document.DomDocument.getElementById("url").style.visibility = "visible" Then
                        WebBrowser2.Document.DomDocument.getElementById("url").style.visibility = "hidden"
                        ' Copy, print and save are enabled for the external page. WebBrowser1's
                        ' body is emptied before it is sent to the stored URL.
                        mnuCopy.Enabled = True
                        mnuPrint.Enabled = True
                        mnuSave.Enabled = True
                        WebBrowser1.Document.DomDocument.body.innerHTML = ""
                        WebBrowser1.Navigate(WebBrowser2.Document.DomDocument.getElementById("url").innerHTML)
                    End If
                Catch

                End Try
            Case "editlocal"
                Try
                    If WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex <> chosenfood Then
                        chosenfood = WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex
                        Dim name As String = WebBrowser2.Document.DomDocument.getElementById("foodch").options(WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex).text
                        ' The food name goes into an editable field. Single quotes are turned into
                        ' &#39; for the single-quoted attribute.
                        an = "<INPUT TYPE='TEXT' SIZE=54 MAXLENGTH=255 ID='fdname' value='" & Replace(name, "'", "&#39;") & "'>"
                        cmd3.CommandText = "select * from nut where code=" & findcode(chosenfood)
                        Try
                            rs3.Close()
                        Catch
                        End Try
                        rs3 = cmd3.Execute
                        an = an & "<TABLE CELLSPACING=0 ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>"
                        ' Builds 21 groups of three columns, covering positions 1 to 63. For
                        ' example, c 2 covers b 4 to 6. Each group has a name row, a unit row and
                        ' an input row.
                        For c = 1 To 21
                            an = an & "<TR ALIGN=CENTER STYLE='background-color:GreenYellow'>"
                            For b = 1 + (c - 1) * 3 To c * 3
                                an = an & "<TD>" & nn(b) & "</TD>"
                            Next b
                            an = an & "</TR><TR ALIGN=CENTER>"
                            For b = 1 + (c - 1) * 3 To c * 3
                                an = an & "<TD>" & uni(b) & "</TD>"
                            Next b
                            an = an & "</TR>"
                            an = an & "<TR ALIGN=CENTER>"
                            For b = 1 + (c - 1) * 3 To c * 3
                                ' rs3 advances once per cell, so the nut rows for this code are
                                ' consumed strictly in query order across all 63 cells. The warn
                                ' value is in a one-character pink box and the amount in a green
                                ' box.
                                an = an & "<TD><INPUT TYPE='TEXT' MAXLENGTH=1 name='w' STYLE='width:16;background-color:pink' value='" & rs3.Fields("warn").Value & "'><INPUT TYPE='TEXT' MAXLENGTH=7 name='n' STYLE='width:72;background-color:lightgreen;text-align:center' value='" & rs3.Fields("nutr").Value & "'></TD>"
                                rs3.MoveNext()
                            Next b
                            an = an & "</TR>"
                        Next c
                        an = an & "</TABLE>"
                        WebBrowser2.Document.DomDocument.getElementById("portion").innerHTML = an
                        ' Button2 is shown so the edited values can be confirmed.
                        Button2.Visible = True
                    End If

                Catch
                End Try
            Case "chooserda"
                Try
                    If WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex <> chosenfood Then
                        ' rda stores the zero-based choice, and both RDA menu items take its label
                        ' as their caption.
                        rda = WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex
                        mnuRdaday.Text = "RDA - " & WebBrowser2.Document.DomDocument.getElementById("foodch").options(WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex).text
                        mnuRdaweek.Text = "RDA - " & WebBrowser2.Document.DomDocument.getElementById("foodch").options(WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex).text
                        mnuRdaday.Visible = True
                        mnuRdaweek.Visible = True
                        Button2.Visible = False
                        ' chosenfood is left unchanged here, so turning off Timer1 is what stops
                        ' this branch from repeating on the next tick.
                        Timer1.Enabled = False
                        doinfo()
                    End If
                Catch
                End Try
            Case "editrda"
                Try
                    If WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex <> chosenfood Then
                        chosenfood = WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex
                        Try
                            ' Unlike the cook and fried lookups, the zero-based selection is used
                            ' directly as the rdanums id, ordered by n.
                            cmd3.CommandText = "select * from rdanums where id=" & chosenfood & " order by n"
                            Try
                                rs3.Close()
                            Catch
                            End Try
                            rs3 = cmd3.Execute
                            an = "<p align=center>Edit the amount for the RDA for any nutrient you wish WinDiets to use then click the 'Confirm' button.</p>"
                            an = an & "<TABLE CELLSPACING=0 WIDTH=87% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>"
                            ' 9 rows of 7 inputs give 63 editable values named rda, filled in the
                            ' order rs3 returns them.
                            For c = 1 To 9
                                an = an & "<TR ALIGN=CENTER STYLE='background-color:GreenYellow'>"
                                For b = 1 + (c - 1) * 7 To c * 7
                                    an = an & "<TD>" & nn(b) & "</TD>"
                                Next b
                                an = an & "</TR>"
                                an = an & "<TR ALIGN=CENTER>"
                                For b = 1 + (c - 1) * 7 To c * 7
                                    an = an & "<TD><INPUT TYPE='TEXT' MAXLENGTH=5 name='rda' STYLE='width:40;background-color:lightgreen;text-align:center' value='" & rs3.Fields("amt").Value & "'></TD>"
                                    rs3.MoveNext()
                                Next b
                                an = an & "</TR>"
                            Next c
                            an = an & "</TABLE>"
                            ' The markup is left in an and dowhat is switched before blank.htm
                            ' loads, so later ticks no longer run this branch.
                            dowhat = "editrda2"
                            WebBrowser2.Navigate(GetPath() & "\blank.htm")
                        Catch
                            ' Any failure while querying or building, not only a missing
                            ' worksheet, ends in this message.
                            MsgBox("You must have a worksheet open.")
                        End Try
                    End If
                Catch
                End Try
            Case "redefine"
                Try
                    If WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex <> chosenfood Then
                        chosenfood = WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex

                        ' The selected nutrient name is matched against nutsextra.nn, with quotes
                        ' doubled for the SQL literal. All matching rows are listed with their
                        ' unit and description.
                        cmd.CommandText = "select * from nutsextra where nn='" & Replace(WebBrowser2.Document.DomDocument.getElementById("foodch").options(WebBrowser2.Document.DomDocument.getElementById("foodch").selectedIndex).text, "'", "''") & "'"

                        rs.Close()
                        rs = cmd.Execute
                        an = "<table>"
                        Do Until rs.EOF
                            an = an & "<tr><td>" & rs.Fields("nn").Value & "</td><td style='background-color:lightgreen'>" & rs.Fields("uni").Value & "</td><td>" & rs.Fields("desc").Value & "</td></tr>"
                            rs.MoveNext()
                        Loop
                        an = an & "</table>"
                        WebBrowser2.Document.DomDocument.getElementById("portion").innerHTML = an
                    End If


                Catch
                End Try
            Case "videos"
                Try
                    ' A change in the hid text asks for a program to be run.
                    If WebBrowser2.Document.DomDocument.getElementById("hid").innerHTML <> partword Then
                        ' IO.Path.GetFileName keeps only the last segment of the requested text,
                        ' so the executable is always looked up in the GetPath() folder. Waiting
                        ' on Shell blocks this handler until that program exits.
                        Shell(Chr(34) & GetPath() & "\" & IO.Path.GetFileName(CStr(WebBrowser2.Document.DomDocument.getElementById("hid").innerHTML)) & ".exe" & Chr(34), vbNormalFocus, True)
                        ' Clearing hid afterwards stops the same program from being started again
                        ' on the next tick.
                        WebBrowser2.Document.DomDocument.getElementById("hid").innerHTML = ""
                    End If
                Catch ex As Exception
                    ' If the program cannot be started, polling stops, the message is shown, and
                    ' doinfo redraws the display.
                    Timer1.Enabled = False
                    MsgBox(ex.Message)
                    doinfo()

                End Try

        End Select
    End Sub

End Class
