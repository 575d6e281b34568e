Option Compare Text

Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the result one character at a time and turns each single quote into a backtick, so
    ''' "O'Brien" becomes "O`Brien"; an empty input returns "".
    ''' </summary>
    Private Function apostrophe(ByVal tocheck As String) As String
        Dim onechar As String
        apostrophe = ""
        For a = 1 To Len(tocheck)
            onechar = Mid(tocheck, a, 1)
            If onechar = "'" Then onechar = "`"
            apostrophe = apostrophe & onechar
        Next
    End Function

    ''' <summary>
    ''' F1 anywhere on the form opens the help topic for the current dowhat.
    ''' </summary>
    Private Sub frmMain_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        dohelp()
    End Sub

    ''' <summary>
    ''' Each dowhat value maps to one page of windiets.chm in the GetPath folder, and several modes
    ''' share a page; an unknown or empty dowhat opens the table of contents instead.
    ''' </summary>
    Private Sub dohelp()
        Select Case dowhat
            Case "findperson"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "findaperson.htm")
            Case "person"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "editpersondata.htm")
            Case "customday", "custommeal"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "custom.htm")
            Case "addlocal"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "addlocalfood.htm")
            Case "editlocal"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "editlocalfood.htm")
            Case "addrda"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "addrda.htm")
            Case "editrda"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "editrda.htm")
            Case "standard"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "quiz.htm")
            Case "findrecipe"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "findrecipe.htm")
            Case "cook"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "saverecipe.htm")
            Case "label"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "makelabel.htm")
            Case "portions"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "visualiseportions.htm")
            Case "activity", "cusact"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "activitydiary.htm")
            Case "fried"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "friedfoods.htm")
            Case "kinds"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "dieteticproducts.htm")
            Case "setup"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "setupanalysistables.htm")
            Case "adfindset"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "advancedfind.htm")
            Case "findcomp"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "findbycomposition.htm")
            Case "reportset"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "report.htm")
            Case "chooserda"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "chooserda.htm")
            Case "createdb"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "createdatabase.htm")
            Case "sql"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "query.htm")
            Case "putquest", "typequest", "questdata", "webquest"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "questionnaire.htm")
            Case "editprods", "redefine", "localglobal", "fdtables"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "password.htm")
            Case "analysis"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "output.htm")
            Case "assist"
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.Topic, "dietingassistant.htm")
            Case Else
                Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.TableOfContents)
        End Select
    End Sub

    ''' <summary>
    ''' Always opens the contents, whatever dowhat holds.
    ''' </summary>
    Private Sub mnuHcontents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHcontents.Click
        Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.TableOfContents)
    End Sub

    ''' <summary>
    ''' Gives the same context-sensitive topic as pressing F1.
    ''' </summary>
    Private Sub mnuHdyn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHdyn.Click
        dohelp()
    End Sub

    Private Sub mnuHkey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHkey.Click
        Help.ShowHelp(Me, GetPath() & "\windiets.chm", HelpNavigator.KeywordIndex)
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        MsgBox("WinDiets was written by Dr Jane Doe, Example University, Sampletown in 2010.")
    End Sub

    ''' <summary>
    ''' Puts the html column of the first dieting row into an and sets dowhat to "assist" before
    ''' navigating, so the page and F1 help both match the dieting assistant.
    ''' </summary>
    Private Sub mnuDassist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDassist.Click
        cmd.CommandText = "select * from dieting"
        rs.Close()
        rs = cmd.Execute()
        an = rs.Fields("html").Value
        partword = ""
        dowhat = "assist"
        WebBrowser1.Navigate(GetPath() & "\blank.htm")
    End Sub
    ''' <summary>
    ''' Any failure in the whole analysis (no saved recipe, a serving weight that is not a number, a
    ''' failed query) falls to the outer Catch and shows the "find a recipe" message.
    ''' </summary>
    Private Sub mnuRecbook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRecbook.Click
        ' lactose sums the weight-scaled amt of the 'Lact' extra for every ingredient.
        Dim lactose As Single

        Try
            Dim cook As String
            cook = ""

            ' Accepting the default of 100 produces only the per-100g table; a Cancel returns "",
            ' which fails conversion to Single and reaches the outer Catch.
            Dim servw As Single = InputBox("If you want per serving/portion as well as per 100g, enter the weight here.", "Serving Weight", 100)
            ' Clear the totals, because tot is a form field that still holds the previous
            ' analysis.
            For a = 1 To 63 'set array for analysis of ingredients
                tot(a) = 0
            Next

            Dim cwater As Integer
            Dim twt As Single

            ' rs4 may be closed or never opened yet, so any error from Close is ignored.
            Try
                rs4.Close()
            Catch : End Try

            rs4.Open("Select * From recipes where r=" & recipeno, cn4, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

            an = "<h1 STYLE='font-size:16;text-align:center'>" & rs4.Fields("recname").Value & "</h1>"
            ' The cook column can be Null; assigning Null to a String throws, which is caught, and
            ' cook stays "" so no method table is added.
            Try : cook = rs4.Fields("cook").Value : Catch : End Try
            ' cwater is the cooked weight as a percentage of the raw weight: with twt 500 and
            ' cwater 80, the cooked weight is 400.
            cwater = rs4.Fields("water").Value
            twt = 0

            rs4.Close()
            ' Ingredients come heaviest first; the first pass lists each one's name and weight and
            ' sums the raw weight in twt.
            rs4.Open("Select * From recs where r=" & recipeno & " order by w desc", cn4, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            an = an & "<table align=center STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk'>"
            Do While Not rs4.EOF
                an = an & "<tr><td>" & rs4.Fields("cn").Value & "</td><td>" & rs4.Fields("w").Value & "</td></tr>"
                twt = twt + rs4.Fields("w").Value
                rs4.MoveNext()
            Loop
            an = an & "<tr><td>Total uncooked weight</td><td>" & twt & "</td></tr>"
            an = an & "<tr><td>Total cooked weight</td><td>" & twt * cwater / 100 & "</td></tr>"
            an = an & "<tr><td>Serving weight</td><td>" & servw & "</td></tr>"
            ' Servings equal cooked weight divided by serving weight, rounded: 400 g at 150 g each
            ' is 2.67, which shows as 3.
            an = an & "<tr><td>Number of servings</td><td>" & Math.Round(twt * cwater / (100 * servw)) & "</td></tr>"
            an = an & "</table><br>"
            If cook <> "" Then
                an = an & "<table align=center width=87% STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk'><tr><td>" & cook & "</td></tr></table><br>"
            End If
            ' The second pass rewinds the same rows, which relies on the dynamic cursor the
            ' recordset was opened with.
            rs4.MoveFirst() 'Find first
            Do While Not rs4.EOF 'Find analysis of the food in a recipe
                ' The ingredient code picks the source table: above 20000 reads glob, 1 to 20000
                ' reads foods, and zero or less reads usa.
                If rs4.Fields("c").Value > 0 Then
                    If rs4.Fields("c").Value > 20000 Then
                        cmd.CommandText = "Select * from glob where code=" & rs4.Fields("c").Value()
                    Else
                        cmd.CommandText = "Select * from foods where code=" & rs4.Fields("c").Value()
                    End If
                Else : cmd.CommandText = "select * from usa where code=" & rs4.Fields("c").Value
                End If
                rs.Close()
                rs = cmd.Execute
                ' Each nutrient value from nutan is treated as per 100 g of the food and scaled by
                ' the ingredient weight: 10 per 100 g at 250 g adds 25.
                For a = 1 To 63 'find the results per 100 and add them to the array
                    Dim pp As nuttype = nutan(rs.Fields("anum").Value, a)
                    pp.nutr = pp.nutr * rs4.Fields("w").Value / 100
                    tot(a) = tot(a) + pp.nutr
                Next
                rs.Close()
                cmd.CommandText = "select amt from extra,nutsextra where extra.n=nutsextra.n and code=" & rs4.Fields("c").Value & " and nn='Lact'"
                rs = cmd.Execute
                ' If the food has no 'Lact' row, reading the field at EOF throws, and the
                ' ingredient adds nothing to lactose.
                Try
                    lactose = lactose + rs.Fields("amt").Value * rs4.Fields("w").Value / 100
                Catch
                End Try

                rs4.MoveNext()
            Loop
            ' tot(4) is replaced by tot(27) minus lactose while both are still raw recipe totals, so
            ' the normalising below treats it like the others.
            tot(4) = tot(27) - lactose
            ' Dividing by twt gives the amount per 100 g of raw mix.
            For a = 1 To 63
                tot(a) = tot(a) / twt * 100
            Next
            ' Scaling by 100/cwater gives the amount per 100 g of cooked food: 5 per 100 g raw
            ' with cwater 80 becomes 6.25.
            For a = 1 To 21 'convert analysis to units per 100g
                tot(a) = tot(a) * 100 / cwater
            Next
            ' Slot 22 first has the weight lost in cooking (100 - cwater) taken off, then is
            ' rescaled: 70 with cwater 80 becomes (70-20)*100/80 = 62.5.
            tot(22) = (tot(22) - (100 - cwater)) * 100 / cwater
            For a = 23 To 63
                tot(a) = tot(a) * 100 / cwater
            Next

            rs4.Close()
            ' Each alters row multiplies nutrient m by p percent, so p = 75 keeps three quarters;
            ' several rows for the same m compound, and all of them apply after the per-100g
            ' conversion.
            rs4.Open("Select * From alters where r=" & recipeno, cn4, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            'apply any retention adjustments
            Do While Not rs4.EOF
                tot(rs4.Fields("m").Value) = tot(rs4.Fields("m").Value) * rs4.Fields("p").Value / 100
                rs4.MoveNext()
            Loop

            ' Each block has three rows (names, units, values) covering seven positions from nun.
            an = an & "<TABLE align=center width=87% CELLSPACING=0 STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>" _
               & "<tr><td colspan=7 align=center STYLE='background-color:GreenYellow;font-size:14'><u>Analysis of Recipe per 100g</u></td></tr>"
            For c = 1 To numtab
                rs2.MoveFirst()
                an = an & "<TR ALIGN=CENTER STYLE='background-color:GreenYellow'>"
                For b = 1 + (c - 1) * 7 To c * 7
                    an = an + "<TD>" & nn(nun(b)) & "</TD>"
                Next
                an = an & "</TR><TR ALIGN=CENTER>"
                For b = 1 + (c - 1) * 7 To c * 7
                    an = an + "<TD>" & uni(nun(b)) & "</TD>"
                Next
                an = an & "</TR>"
                an = an & "<TR ALIGN=CENTER>"
                For b = 1 + (c - 1) * 7 To c * 7
                    ' Values are rounded to each nutrient's own decimal places from dec.
                    an = an + "<TD>" & Math.Round(tot(nun(b)), dec(nun(b))) & "</TD>"
                Next
                an = an & "</TR>"
            Next
            an = an & "</TABLE>"

            ' At a serving weight of 100 the per-serving figures would equal the per-100g ones, so
            ' the second table is added only for other weights.
            If servw <> 100 Then 'also do this if servings are used
                an = an & "<br><TABLE CELLSPACING=0 WIDTH=87% ALIGN=CENTER STYLE='border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2'>" _
               & "<tr><td colspan=7 align=center STYLE='background-color:GreenYellow;font-size:14'><u>Analysis of Recipe per Serving</u></td></tr>"
                For c = 1 To numtab
                    rs2.MoveFirst()
                    an = an & "<TR ALIGN=CENTER STYLE='background-color:GreenYellow'>"
                    For b = 1 + (c - 1) * 7 To c * 7
                        an = an + "<TD>" & nn(nun(b)) & "</TD>"
                    Next
                    an = an & "</TR><TR ALIGN=CENTER>"
                    For b = 1 + (c - 1) * 7 To c * 7
                        an = an + "<TD>" & uni(nun(b)) & "</TD>"
                    Next
                    an = an & "</TR>"
                    an = an & "<TR ALIGN=CENTER>"
                    For b = 1 + (c - 1) * 7 To c * 7
                        ' Per-serving value = per-100g value * servw / 100: 6.25 at a 150 g
                        ' serving is 9.375, then rounded with dec.
                        an = an + "<TD>" & Math.Round(tot(nun(b)) * servw / 100, dec(nun(b))) & "</TD>"
                    Next
                    an = an & "</TR>"
                Next
                an = an & "</TABLE>"
            End If

            ' dowhat is set before navigating, so F1 on the result opens the output help topic.
            dowhat = "analysis"
            WebBrowser2.Navigate(GetPath() & "\blank.htm")
        Catch
            MsgBox("You must find a recipe or create a new one and save it first.")
        End Try
    End Sub
    ''' <summary>
    ''' Toggles ListBox1 and the check mark together; showing the list also hides PictureBox6, but
    ''' hiding the list leaves PictureBox6 hidden.
    ''' </summary>
    Private Sub mnuBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBox.Click
        If mnuBox.Checked Then
            mnuBox.Checked = False
            ListBox1.Visible = False
        Else
            mnuBox.Checked = True
            ListBox1.Visible = True : PictureBox6.Visible = False
        End If
    End Sub

End Class
