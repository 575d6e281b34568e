' Finding foods (food groups, advanced find, by composition, fried foods, dietetic
' products) and the reference screens of the Help menu.
Public Class FindTests
    Public Sub New()
        Ui.Start()
    End Sub

    ' The options of the find list in WebBrowser2: text | background colour.
    Private Shared Function Listed() As String
        Return Ui.Run(Function()
                          Dim o As Object = Ui.Page("W2").f.foodch.options
                          Dim s As String = ""
                          ' Each option becomes text|colour; in list order, so one string checks
                          ' both order and colour. An empty list gives an empty string.
                          For i As Integer = 0 To o.length - 1
                              s &= o(i).text & "|" & CStr(o(i).style.backgroundColor) & ";"
                          Next
                          Return s
                      End Function)
    End Function

    <Fact>
    Public Sub FindFoodsListsTheGroupColouredAndShowsThePickedFood()
        Ui.Click("mnuNewwsp", Ui.TempDir() & "/w")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "list")
        ' Finding the person sets the DRVs (men 19-50: iron 8.7 mg) that colour the list.
        Ui.Click("mnuFindpers")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "findperson")
        ' Picking the first person returns the program to the list state, which the next wait
        ' checks before the nutrient box is set.
        Ui.Run(Sub() Ui.Page("W2").f.foodch.selectedIndex = 0)
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "list")
        Ui.Run(Sub() F.ComboBox2.SelectedIndex = 13)
        Ui.Click("Fi4")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "find" AndAlso Ui.Text("W2").Contains("DRV"))
        ' Fe 1.6 and 2.7 mg/100 g: 255 - Int(46.9) = 209 (D1), 255 - Int(79.1) = 176 (B0).
        Assert.Equal("Bread, white|#D1D1FF;Bread, wholemeal|#B0B0FF;", Listed())
        ' Index 1 is wholemeal in the order just asserted. Its code, 11101, appearing in TextBox1
        ' marks that the food has been shown.
        Ui.Run(Sub() Ui.Page("W2").f.foodch.selectedIndex = 1)
        Ui.WaitFor(Function() F.TextBox1.Text = "11101")
        Dim portion As String = Ui.Run(Function() CStr(Ui.Page("W2").getElementById("portion").innerText))
        Assert.Contains("Portion Information for 'Bread, wholemeal'", portion)
        Assert.Contains("1 med sl (36 g)", portion)
        Assert.Contains("Fe2.7mg", portion)
        Assert.Contains("sl = slice; med = medium; ", portion)
        Dim more As String = Ui.Run(Function() CStr(Ui.Page("W2").getElementById("adn").innerText))
        Assert.Contains("Nutritional Information for 'Bread, wholemeal'", more)
        Assert.Contains("NMES: E2.8; ", more)
        Assert.Contains("Cl: N0; ", more)
        Assert.DoesNotContain("Emp", more)
        Assert.Contains("Average of sliced loaves made with wholemeal flour", more)
        Assert.Contains("Additional nutrients in database:Malt; ", more)
        ' US foods: names in the chosen language, portion and nutrients, no further analysis.
        Ui.Click("en")
        Ui.Click("us9")
        ' Waiting on both the cleared chosenfood and the US list's first entry keeps the test from
        ' reading the previous group's list.
        Ui.WaitFor(Function() CStr(Ui.Field("chosenfood")) = "-1" AndAlso Listed().StartsWith("Apples, raw, with skin|"))
        Ui.Run(Sub() Ui.Page("W2").f.foodch.selectedIndex = 0)
        ' The US apple carries the negative code -9003, unlike the positive codes of the list
        ' above.
        Ui.WaitFor(Function() F.TextBox1.Text = "-9003")
        portion = Ui.Run(Function() CStr(Ui.Page("W2").getElementById("portion").innerText))
        Assert.Contains("Portion Information for 'Apples, raw, with skin'1 med, 3 in dia (182 g)", portion)
        Assert.Contains("VitC5mg", portion)
        ' The abbreviation key grows with the abbreviations the portion uses. Here it adds dia,
        ' which wholemeal bread's key lacked.
        Assert.Contains("sl = slice; med = medium; dia = diameter; ", portion)
        Assert.Equal("", Ui.Run(Function() CStr(Ui.Page("W2").getElementById("adn").innerText)))
    End Sub

    <Fact>
    Public Sub AdvancedFindRanksTheGroupAndShowsTheClickedFood()
        Ui.Click("mnuNewwsp", Ui.TempDir() & "/w")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "list")
        ' NSP (5) times 1000 over energy (1): apples 1.8 * 1000 / 199 = 9.05, bananas 1100 / 403 = 2.73.
        SetAdvancedFind(5, 1, "", "1000")
        Ui.Click("mnuOrder")
        Ui.Click("Fi50")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "adfind" AndAlso Ui.Text("W1").Contains("NSP*1000/En"))
        Dim page As String = Ui.Run(Function() CStr(Ui.Page("W1").body.innerHTML))
        ' Bananas at 2.73 precede apples at 9.05, so the ranking is ascending. The dots in the
        ' pattern don't cross line breaks, so these rows must share one line of the HTML.
        Assert.Matches(" 2\.73</td>.*value=""Bananas"".* 9\.05</td>.*value=""Apples, eating, raw""", page)
        ' Writing a food code into the chg element acts as the click on that food in the ranked
        ' page; 14101 is the apples.
        Ui.Run(Sub() Ui.Page("W1").getElementById("chg").innerHTML = "14101")
        Ui.WaitFor(Function() F.TextBox1.Text = "14101")
        Dim shown As String = Ui.Run(Function() CStr(Ui.Page("W1").getElementById("14101").innerText))
        Assert.Contains("NSP:  1.8; ", shown)
        Assert.Contains("SFA: T0; ", shown)
        Assert.Contains("Flesh and skin, weighed without core", shown)
        ' No nutrient again, so the other tests find as usual.
        SetAdvancedFind(0, 0, "", "")
    End Sub

    <Fact>
    Public Sub FindByCompositionStarsTheFoodsWithinTheLimits()
        Ui.Click("mnuNewwsp", Ui.TempDir() & "/w")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "list")
        Ui.Click("mnuFicomp")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "findcomp" AndAlso Ui.Text("W2").Contains("NSP"))
        ' NSP (5) from 1.5 to 10 g and sugars (27) up to 15 g: apples (1.8, 11.8) pass, bananas
        ' (1.1, 20.9) do not.
        Ui.Run(Sub()
                   Dim p As Object = Ui.Page("W2")
                   ' The sel, min and max lists are zero-based, so nutrient 5 is element 4 and
                   ' nutrient 27 is element 26. Sugars are given only a maximum.
                   p.getElementsByName("sel")(4).checked = True
                   p.getElementsByName("min")(4).value = "1.5"
                   p.getElementsByName("max")(4).value = "10"
                   p.getElementsByName("sel")(26).checked = True
                   p.getElementsByName("max")(26).value = "15"
               End Sub)
        Ui.Click("Button2")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "list")
        Ui.Click("Fi50")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "find" AndAlso Ui.Text("W2").Contains("DRV"))
        ' Apples gain a "* " prefix, while bananas, over the sugar limit at 20.9 g, get none. The
        ' anchors also pin the list to exactly these two entries.
        Assert.Matches("^\* Apples, eating, raw\|[^;]*;Bananas\|[^;]*;$", Listed())
        ' Nothing selected ends the marking.
        Ui.Click("mnuFicomp")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "findcomp" AndAlso Ui.Text("W2").Contains("NSP"))
        Ui.Run(Sub()
                   Ui.Page("W2").getElementsByName("sel")(4).checked = False
                   Ui.Page("W2").getElementsByName("sel")(26).checked = False
               End Sub)
        Ui.Click("Button2")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "list")
        Ui.Click("Fi50")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "find" AndAlso Ui.Text("W2").Contains("DRV"))
        ' StartsWith on the bare name shows the star is gone once no nutrient is selected.
        Assert.StartsWith("Apples, eating, raw|", Listed())
    End Sub

    ' A value from a workspace file, through the ADODB stand-in.
    Private Shared Function Stored(ByVal file As String, ByVal sql As String) As Object
        Dim cn As New ADODB.Connection
        cn.Open("Data Source=" & file)
        ' The connection is closed in Finally, so a failing query still releases the file. An
        ' empty result gives Nothing, which the callers' CDbl and CLng read as 0, so a missing row
        ' fails the value assertion instead of throwing.
        Try
            Dim rs As Object = cn.Execute(sql)
            Return If(rs.EOF, Nothing, rs.Fields(0).Value)
        Finally
            cn.Close()
        End Try
    End Function

    <Fact>
    Public Sub FriedFoodShowsItsFattyAcidsAndIsSavedAsALocalFood()
        Dim file As String = Ui.TempDir() & "/w.wd8"
        Ui.Click("mnuNewwsp", file)
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "list")
        Ui.Click("mnuFried")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "fried" AndAlso Ui.Text("W2").Contains("Olive oil"))
        ' Index 0 of each list is chips and sunflower oil, as the stored name below shows.
        Ui.Run(Sub() Ui.Page("W2").getElementById("fried").selectedIndex = 0)
        Ui.Run(Sub() Ui.Page("W2").getElementById("oil").selectedIndex = 0)
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Fatty Acid Analysis"))
        ' Chips 6.7 g fat, 3.9 g protein; raw potatoes 0.2 and 2.1: the fat taken up is
        ' 6.7 - 0.2 * 3.9 / 2.1 = 6.329 g, shared as sunflower oil's SFA 12.0, Monos 20.5, PUFA 63.3
        ' (of 95.8), plus the potatoes' own PUFA 0.1 * 3.9 / 2.1, all times 0.95.
        Dim tab As String = Ui.Run(Function() CStr(Ui.Page("W2").getElementById("tab").innerHTML))
        Assert.Contains("id=""sat"" align=""center"">0.75<", tab)
        Assert.Contains("id=""mono"" align=""center"">1.29<", tab)
        Assert.Contains("id=""pufa"" align=""center"">4.15<", tab)
        Ui.Click("Button2")
        ' Button2 saves the fried food. As the first local food in a new workspace it gets code
        ' 0001, kept in eaten with diet -2 and code 1.
        Ui.WaitFor(Function() F.TextBox1.Text = "0001")
        Assert.Equal("Chips, homemade, fried in sunflower oil with Sunflower oil", Stored(file, "select fname from eaten where diet=-2 and code=1"))
        Assert.Equal(0.75, CDbl(Stored(file, "select nutr from nut where code=1 and nn='SFA'")), 3)
        ' Fat stays at the chips' whole 6.7 g, not the 6.329 g taken up that the fatty acids come
        ' from.
        Assert.Equal(6.7, CDbl(Stored(file, "select nutr from nut where code=1 and nn='Fat'")), 3)
        ' The count is exact, so any change in how many nutrients are saved with warn R breaks it.
        Assert.Equal(63L, CLng(Stored(file, "select count(*) from nut where code=1 and warn='R'")))
    End Sub

    Private Shared Function Products() As String
        Return Ui.Run(Function()
                          Dim p As Object = Ui.Page("W2").getElementById("prod")
                          Dim s As String = ""
                          ' Without a prod element the result is empty, so a wait can poll before
                          ' the list is drawn.
                          If p IsNot Nothing Then
                              For i As Integer = 0 To p.length - 1
                                  s &= p.options(i).text & ";"
                              Next
                          End If
                          Return s
                      End Function)
    End Function

    <Fact>
    Public Sub DieteticProductsFoundByWordAndKindsShownVisitedAndSaved()
        Dim file As String = Ui.TempDir() & "/w.wd8"
        Ui.Click("mnuNewwsp", file)
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "list")
        Ui.Click("mnuKind")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "kinds" AndAlso Ui.Text("W2").Contains("This data are not guaranteed"))
        Ui.Run(Sub() Ui.Page("W2").getElementById("word").value = "bread")
        ' Typing bread into the word box narrows the products to names holding it. The wait holds
        ' until exactly these two are listed, in this order.
        Ui.WaitFor(Function() Products() = "Gluten-free white bread;Low-protein bread;")
        ' Opened again while Timer1 reads the Name box: it waits for the new page, with kind1 and kind2.
        Assert.False(Ui.ClickAndRead("mnuKind", Function() F.Timer1.Enabled))
        Ui.WaitFor(Function() F.Timer1.Enabled)
        Assert.True(Ui.Run(Function() Ui.Page("W2").getElementById("kind1") IsNot Nothing AndAlso Ui.Page("W2").getElementById("kind2") IsNot Nothing))
        ' Bread and Low protein (kinds 0 and 3 in order), then the Search by type button.
        Ui.Run(Sub()
                   Ui.Page("W2").getElementById("kind1").selectedIndex = 0
                   Ui.Page("W2").getElementById("kind2").selectedIndex = 3
                   ' Setting hid to findbykinds acts as the Search by type button. Only the
                   ' product classed under both kinds remains.
                   Ui.Page("W2").getElementById("hid").value = "findbykinds"
               End Sub)
        Ui.WaitFor(Function() Products() = "Low-protein bread;")
        Ui.Run(Sub() Ui.Page("W2").getElementById("prod").selectedIndex = 0)
        ' Picking the product shows its classification and fills its nutrient cells, with protein
        ' 0.4 in Prot.
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Classified as: Low protein;P-Low protein;Bread;"))
        Assert.Equal("0.4", Ui.Run(Function() CStr(Ui.Page("W2").getElementById("Prot").innerHTML)))
        ' The web address (more.gif shows the url span), and Confirm comes back.
        Ui.Run(Sub() Ui.Page("W2").getElementById("url").style.visibility = "visible")
        Ui.WaitFor(Function() F.WebBrowser1.Visible AndAlso Ui.Text("W1").Contains("http://www.example.org/products/lp-bread"))
        ' The web address takes WebBrowser1 and hides WebBrowser2. The first Button2 swaps back,
        ' and the second saves the product.
        Assert.False(Ui.Run(Function() F.WebBrowser2.Visible))
        Ui.Click("Button2")
        Assert.True(Ui.Run(Function() F.WebBrowser2.Visible AndAlso Not F.WebBrowser1.Visible))
        Ui.Click("Button2")
        Ui.WaitFor(Function() F.TextBox1.Text = "0001")
        ' The product is saved like the fried food, as local food 1 under diet -2. Its protein and
        ' energy rows carry warn P, and exactly 57 rows carry warn N.
        Assert.Equal("Low-protein bread", Stored(file, "select fname from eaten where diet=-2 and code=1"))
        Assert.Equal(0.4, CDbl(Stored(file, "select nutr from nut where code=1 and nn='Prot' and warn='P'")), 3)
        Assert.Equal(1100.0, CDbl(Stored(file, "select nutr from nut where code=1 and nn='En' and warn='P'")), 3)
        Assert.Equal(57L, CLng(Stored(file, "select count(*) from nut where code=1 and warn='N'")))
    End Sub

    <Fact>
    Public Sub VisualisePortionsShowsThePicture()
        Ui.Click("mnuVispor")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "portions" AndAlso Ui.Text("W2").Contains("Eight different foods"))
        Assert.Contains("portions.jpg", Ui.Run(Function() CStr(Ui.Page("W2").body.innerHTML)))
        ' The page refers to portions.jpg, so that image must sit in the binary folder.
        Assert.True(IO.File.Exists(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Project1.frmMain).Assembly.Location), "portions.jpg")))
    End Sub

    <Fact>
    Public Sub NutrientsAndAbbreviationsOpensTheNotesOfTheClickedNutrientAndReturns()
        Ui.Click("mnuNutabb")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "abbs" AndAlso Ui.Text("W1").Contains("Non-milk extrinsic sugars"))
        Assert.Contains("trace: present in small amounts, counted as zero", Ui.Text("W1"))
        ' chn(14), the More button of iron.
        Ui.Run(Sub() Ui.Page("W1").getElementById("chg").innerHTML = "14")
        ' Three conditions must all hold: the notes state, Button2 shown for the way back, and
        ' WebBrowser2 opened at the iron anchor ?Fe.
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "notesplus" AndAlso F.Button2.Visible AndAlso F.WebBrowser2.Url.ToString().EndsWith("index.htm?Fe"))
        Assert.Contains("Notes about the nutrients", Ui.Text("W2"))
        Assert.True(Ui.Run(Function() F.WebBrowser2.Visible AndAlso Not F.WebBrowser1.Visible))
        Ui.Click("Button2")
        ' Button2 brings back WebBrowser1 and hides itself.
        Assert.True(Ui.Run(Function() F.WebBrowser1.Visible AndAlso Not F.Button2.Visible))
        ' chn(14) again writes 014.
        Ui.Run(Sub() Ui.Page("W1").getElementById("chg").innerHTML = "014")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "notesplus" AndAlso F.WebBrowser2.Visible)
        Ui.Click("Button2")
    End Sub

    <Fact>
    Public Sub NotesQuestionsAndDietingAssistant()
        Ui.Click("mnuNotes")
        Ui.WaitFor(Function() F.WebBrowser2.Url.ToString().EndsWith("index.htm") AndAlso Ui.Text("W2").Contains("Notes about the nutrients"))
        Ui.Click("mnuFAQ")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Questions and answers"))
        Ui.Click("mnuDassist")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "assist" AndAlso F.WebBrowser1.Visible AndAlso Ui.Text("W1").Contains("Dieting Assistant"))
        ' A food name written to chg picks that food; bananas give code 14102.
        Ui.Run(Sub() Ui.Page("W1").getElementById("chg").innerHTML = "Bananas")
        Ui.WaitFor(Function() F.TextBox1.Text = "14102")
    End Sub

    <Fact>
    Public Sub HelpManualVideosAndAbout()
        Dim said As Integer = Ui.Said.Count
        Ui.Click("mnuHcontents")
        Ui.Click("mnuHdyn")
        Ui.Click("mnuHkey")
        ' said marks the count before the three help items. An empty join means none of them said
        ' anything.
        Assert.Equal("", String.Join("|", Ui.Said.GetRange(said, Ui.Said.Count - said)))
        ' The manual is opened by the system (Mono here can't open a document and says so).
        Assert.Contains("WinDiets manual", IO.File.ReadAllText(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Project1.frmMain).Assembly.Location), "windiets.doc")))
        Ui.Click("mnuManual")
        ' The baseline is taken again after mnuManual, so the manual's message isn't counted.
        said = Ui.Said.Count
        Ui.Click("mnuAbout")
        Assert.Contains("WinDiets was written by", Ui.Said(Ui.Said.Count - 1))
        ' From a find list, whose Timer1 is running, to the videos page.
        Ui.Click("Fi4")
        ' Timer1 must already be running on the find list for the next check to test anything.
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "find" AndAlso F.Timer1.Enabled AndAlso Ui.Text("W2").Contains("DRV"))
        ' Timer1 doesn't read the old page for the videos' hid before the new page is there.
        Assert.False(Ui.ClickAndRead("mnuVideos", Function() F.Timer1.Enabled))
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "videos" AndAlso F.Timer1.Enabled AndAlso Ui.Text("W2").Contains("All versions"))
        ' The stand-in's message closes itself after a few seconds; the program waits for it.
        Dim started As Date = Now
        Ui.Run(Sub() Ui.Page("W2").getElementById("hid").innerHTML = "enter")
        Ui.WaitFor(Function() CStr(Ui.Page("W2").getElementById("hid").innerHTML) = "", 30)
        Assert.True((Now - started).TotalSeconds > 2)
        Assert.Equal("videos", CStr(Ui.Field("dowhat")))
        ' Exactly one message, About's, has been said since the baseline, so the enter step adds
        ' nothing to Said.
        Assert.Equal(said + 1, Ui.Said.Count)
    End Sub

    ' Confirms the advanced find page with nutrients n1, n2 and the exchange and factor boxes.
    Friend Shared Sub SetAdvancedFind(ByVal n1 As Integer, ByVal n2 As Integer, ByVal exch As String, ByVal fac As String)
        ' Friend and Shared, so other test classes can set or reset these values. Index 0 in both
        ' boxes with empty text is the reset that leaves no nutrient chosen.
        Ui.Click("mnuAdfind")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "adfindset" AndAlso Ui.Text("W2").Contains("Nutrient 2"))
        Ui.Run(Sub()
                   Dim p As Object = Ui.Page("W2")
                   p.getElementById("n1").selectedIndex = n1
                   p.getElementById("n2").selectedIndex = n2
                   p.getElementById("exch").value = exch
                   p.getElementById("fac").value = fac
               End Sub)
        Ui.Click("Button2")
        ' The wait for the list state shows the settings were confirmed, so a caller can run a
        ' find straight after.
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "list")
    End Sub

    <Fact>
    Public Sub AdvancedFindExchangeAmountsAndRatiosByZero()
        Ui.Click("mnuNewwsp", Ui.TempDir() & "/w")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "list")
        ' A second nutrient without a factor is dropped: grams for 10 g NSP, 1000 / 1.8 and 1000 / 1.1.
        SetAdvancedFind(5, 4, "10", "")
        Ui.Click("Fi50")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "adfind" AndAlso Ui.Text("W1").Contains("g NSP"))
        ' Apples at 555.56 g come before bananas at 909.09 g, so foods needing fewer grams for the
        ' same NSP rank first.
        Assert.Matches(" 555\.56</td>.*value=""Apples, eating, raw"".* 909\.09</td>.*value=""Bananas""", Ui.Run(Function() CStr(Ui.Page("W1").body.innerHTML)))
        ' The page shows the settings again; with a factor, NSP over NMES (0 in both) is marked Z.
        SetAdvancedFind(5, 4, "10", "100")
        Ui.Click("Fi50")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "adfind" AndAlso Ui.Text("W1").Contains("NSP*100/NMES"))
        ' Both foods show Z0 instead of the ranking failing on the zero divisor.
        Assert.Matches("Z0</td>.*value=""Apples, eating, raw"".*Z0</td>.*value=""Bananas""", Ui.Run(Function() CStr(Ui.Page("W1").body.innerHTML)))
        Ui.Click("mnuAdfind")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "adfindset" AndAlso Ui.Text("W2").Contains("Nutrient 2"))
        ' The four settings come back in the boxes exactly as last confirmed.
        Assert.Equal("5 4 10 100", Ui.Run(Function()
                                              Dim p As Object = Ui.Page("W2")
                                              Return p.getElementById("n1").selectedIndex & " " & p.getElementById("n2").selectedIndex & " " & p.getElementById("exch").value & " " & p.getElementById("fac").value
                                          End Function))
        SetAdvancedFind(0, 0, "", "")
    End Sub

    <Fact>
    Public Sub MistakesGiveTheirMessages()
        Ui.Click("mnuNewwsp", Ui.TempDir() & "/w")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "list")
        ' No nutrient chosen in the advanced find.
        SetAdvancedFind(0, 0, "", "")
        ' mnuNutfoods needs nutrient 1, which the reset just cleared.
        Ui.Click("mnuNutfoods")
        Assert.Equal("You must set nutrient 1 from Advanced find first.", Ui.Said(Ui.Said.Count - 1))
        ' Confirm before a fried food or a product is chosen.
        Ui.Click("mnuFried")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "fried" AndAlso Ui.Text("W2").Contains("Olive oil"))
        Ui.Click("Button2")
        Assert.Equal("You must create a fried food first.", Ui.Said(Ui.Said.Count - 1))
        Ui.Click("mnuKind")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "kinds" AndAlso Ui.Text("W2").Contains("This data are not guaranteed"))
        Ui.Click("Button2")
        Assert.Equal("You either have not chosen a product or the product has no nutrient analyses.", Ui.Said(Ui.Said.Count - 1))
        ' No worksheet open, as before the first workspace is opened.
        Ui.Run(Sub()
                   ' Both connections are closed. Each of the next two commands must then give the
                   ' same message once and say nothing more.
                   Ui.Field("cn2").Close()
                   Ui.Field("cn3").Close()
               End Sub)
        Dim said As Integer = Ui.Said.Count
        Ui.Click("mnuFicomp")
        Ui.Click("mnuFried")
        Assert.Equal("You must have a worksheet open.|You must have a worksheet open.", String.Join("|", Ui.Said.GetRange(said, Ui.Said.Count - said)))
    End Sub
End Class
