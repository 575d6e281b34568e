' Workspaces, entering foods, day and meal, persons, the food box, combining and diet
' files. Foods (windiets.sql): 11101 Bread, wholemeal (anum 1); 11102 Bread, white (anum 2);
' 12201 Cheese, Cheddar (anum 4). DRV energy (drvs.d1): group 8 Males 19-50 10600 kJ, group 12
' Females 19-50 8100 kJ. 2 oz = 2 x 28.35 = 56.7 g.
Imports System.Reflection

''' <summary>
''' xUnit builds a new instance of the class for each Fact, so Ui.Start runs before every test; each
''' test then makes its own workspace through NewWs in a fresh folder.
''' </summary>
Public Class WorkspaceTests
    Public Sub New()
        Ui.Start()
    End Sub

    ' A new (or new custom) workspace in a fresh folder, its empty worksheet shown. Timer1 is
    ' stopped first: left on by an earlier test's list page in WebBrowser2, it would read that
    ' page's selection as the pick of the next list (customday, findperson) before it loads.
    Private Shared Function NewWs(Optional ByVal custom As Boolean = False) As String
        Dim d = Ui.TempDir()
        Ui.Run(Sub() F.Timer1.Enabled = False)
        ' The name passed with the click carries no extension; the returned path adds ".wd8", and
        ' later tests open and query the workspace under that full path.
        Ui.Click(If(custom, "mnuCusnew", "mnuNewwsp"), d & "/w")
        ' Rows gives -1 while WebBrowser1 has no document, so a page that has not loaded yet
        ' cannot pass for an empty worksheet here.
        Ui.WaitFor(Function() F.Text.Contains(d) AndAlso Ui.Text("W1").StartsWith("Day 1") AndAlso Rows() = 0)
        Return d & "/w.wd8"
    End Function

    ' The food rows on the worksheet.
    Private Shared Function Rows() As Integer
        ' One tr is subtracted, so a worksheet with no foods gives 0. When no document is loaded
        ' the result is -1, which never equals any count the tests wait for (0, 1 or 2).
        Return Ui.Run(Function() If(F.WebBrowser1.Document Is Nothing, -1, Ui.Page("W1").getElementsByTagName("tr").length - 1))
    End Function

    ' The user types a code (or search word) and a weight and presses Enter in the weight box.
    ' Gives whether Timer1 runs at once after the key, before any page of it has loaded.
    Private Shared Function Eat(ByVal code As String, ByVal weight As String, Optional ByVal ounces As Boolean = False) As Boolean
        Return Ui.Run(Function()
                          F.TextBox1.Text = code
                          F.TextBox2.Text = weight
                          ' With ounces set, the weight is taken in ounces: "2" is stored as 56.7
                          ' g, as EnterFoodByCodeInGramsAndOunces checks.
                          F.CheckBox1.Checked = ounces
                          ' OnKeyPress is protected on Control, so reflection calls it on TextBox2
                          ' with ChrW(13). This raises KeyPress as an Enter keystroke would,
                          ' without focus or a real key message.
                          GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F.TextBox2, New Object() {New KeyPressEventArgs(ChrW(13))})
                          ' Read inside the same Run call as the key press, so it shows Timer1's
                          ' state right after the handler returns.
                          Return F.Timer1.Enabled
                      End Function)
    End Function

    Private Shared Sub Chg(ByVal command As String)
        ' The command is a letter plus an eaten row id. In WorksheetCommandsAndListMeal, "w"
        ' changes the weight, "n" the name and "d" deletes, with any reply queued beforehand.
        Ui.Run(Sub() Ui.Page("W1").getElementById("chg").innerHTML = command)
    End Sub

    <Fact>
    Public Sub NewAndCustomWorkspace()
        Dim w = NewWs()
        ' A new workspace holds one person, diet 1, named "Person 1", plus 14 report rows and 63
        ' ficomp rows.
        Assert.Equal("1", CStr(Db(w, "select count(*) from person where diet=1 and name='Person 1'")))
        Assert.Equal("14", CStr(Db(w, "select count(*) from report")))
        Assert.Equal("63", CStr(Db(w, "select count(*) from ficomp")))
        ' Compared with the Boolean False, not "0", so the custom column must come back as a
        ' Boolean.
        Assert.Equal(False, Db(w, "select custom from settings"))
        Assert.StartsWith("Day 1 - Breakfast", Ui.Text("W1"))
        Assert.True(Ui.Run(Function() F.mnuStandard.Visible))
        ' A custom workspace numbers its meals ("Meal 1") instead of naming them. It shows Button1
        ' and TextBox4 for typed day numbers and hides ComboBox3 and mnuStandard.
        Dim c = NewWs(True)
        Assert.Equal(True, Db(c, "select custom from settings"))
        Assert.StartsWith("Day 1 - Meal 1", Ui.Text("W1"))
        Assert.True(Ui.Run(Function() F.Button1.Visible AndAlso F.TextBox4.Visible AndAlso Not F.ComboBox3.Visible AndAlso Not F.mnuStandard.Visible))
        ' A dot in a folder's name is no extension.
        Dim dotted = Ui.TempDir() & "/my.diets"
        IO.Directory.CreateDirectory(dotted)
        Ui.Click("mnuNewwsp", dotted & "/w")
        ' Waiting for the title to end in "my.diets/w.wd8" shows ".wd8" is still appended when the
        ' folder name holds a dot.
        Ui.WaitFor(Function() F.Text.EndsWith(dotted & "/w.wd8"))
        Assert.True(IO.File.Exists(dotted & "/w.wd8"))
    End Sub

    <Fact>
    Public Sub OpenWorkspaceShowsItsFoodsAndKind()
        Dim c = NewWs(True)
        ' The row is written straight into the custom workspace. A second workspace is then made
        ' so that mnuOpwsp has to load c again, and Rows() = 1 can only come from this inserted
        ' row.
        Db(c, "insert into eaten (diet,day,meal,code,anum,amt,fname) values (1,1,1,11102,2,80,'Bread, white')")
        NewWs()
        Ui.Click("mnuOpwsp", c)
        Ui.WaitFor(Function() F.Text.EndsWith(c) AndAlso Rows() = 1)
        Assert.StartsWith("Day 1 - Meal 1", Ui.Text("W1"))
        Assert.Contains("Bread, white", Ui.Text("W1"))
        Assert.True(Ui.Run(Function() F.Button1.Visible))
    End Sub

    <Fact>
    Public Sub EnterFoodByCodeInGramsAndOunces()
        Dim w = NewWs()
        Eat("11102", "2", True)
        Ui.WaitFor(Function() Rows() = 1)
        Eat("12201", "40")
        Ui.WaitFor(Function() Rows() = 2)
        ' 2 oz gives 2 x 28.35 = 56.7 g, checked to three decimal places.
        Assert.Equal(56.7, CDbl(Db(w, "select amt from eaten where code=11102 and diet=1 and day=1 and meal=1")), 3)
        Assert.Equal("Cheese, Cheddar", Db(w, "select fname from eaten where code=12201 and anum=4 and amt=40"))
        ' Both entry boxes are emptied after a food is accepted.
        Assert.Equal("", Ui.Run(Function() F.TextBox1.Text & F.TextBox2.Text))
        Ui.Said.Clear()
        ' Said is cleared first, so the message check cannot match text from an earlier step. The
        ' count of 2 shows the unknown code added no row.
        Eat("99999", "10")
        Assert.Contains("There is no food with the code 99999.", Ui.Said)
        Assert.Equal("2", CStr(Db(w, "select count(*) from eaten")))
    End Sub

    <Fact>
    Public Sub SearchWordListsMatchingFoods()
        NewWs()
        Ui.Run(Sub() F.ComboBox1.SelectedIndex = 0)
        Eat("bread", "")
        ' The list is read only once exactly one "foodch" element is on the W2 page.
        Ui.WaitFor(Function() Ui.Run(Function() F.WebBrowser2.Visible AndAlso Ui.Page("W2").getElementsByName("foodch").length = 1))
        ' Both breads match "bread" and are listed white before wholemeal. The third field, the
        ' option count, shows Cheddar is not listed.
        Dim found As String = Ui.Run(Function() Ui.Page("W2").f.foodch.options(0).text & "|" & Ui.Page("W2").f.foodch.options(1).text & "|" & Ui.Page("W2").f.foodch.length)
        Assert.Equal("Bread, white|Bread, wholemeal|2", found)
        ' A food picked from the list, then a new word: Timer1 waits for the new list.
        Ui.Run(Sub() Ui.Page("W2").f.foodch.selectedIndex = 1)
        ' Picking index 1 (wholemeal) shows that food's nutritional information in W2.
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Nutritional Information for 'Bread, wholemeal'"))
        Assert.False(Eat("cheddar", ""))
        ' Here the list must have exactly one option, so a leftover two-bread list cannot satisfy
        ' the wait.
        Ui.WaitFor(Function() Ui.Run(Function() Ui.Page("W2").getElementsByName("foodch").length = 1 AndAlso Ui.Page("W2").f.foodch.length = 1))
        Assert.Equal("Cheese, Cheddar", Ui.Run(Function() CStr(Ui.Page("W2").f.foodch.options(0).text)))
    End Sub

    <Fact>
    Public Sub WorksheetCommandsAndListMeal()
        Dim w = NewWs()
        Eat("11101", "36")
        Ui.WaitFor(Function() Rows() = 1)
        Eat("12201", "10")
        Ui.WaitFor(Function() Rows() = 2)
        ' The row ids are read back so the commands can name their rows.
        Dim bread = CInt(Db(w, "select id from eaten where code=11101"))
        Dim cheese = CInt(Db(w, "select id from eaten where code=12201"))
        ' The reply is queued before the command, so the prompt the command raises receives "150"
        ' as the new weight.
        Ui.Replies.Enqueue("150")
        Chg("w" & bread)
        Ui.WaitFor(Function() Ui.Text("W1").Contains("150 g"))
        Ui.Replies.Enqueue("Toast")
        Chg("n" & bread)
        Ui.WaitFor(Function() Ui.Text("W1").Contains("Toast"))
        ' Deleting needs no queued reply.
        Chg("d" & cheese)
        Ui.WaitFor(Function() Rows() = 1)
        Assert.Equal("Toast", Db(w, "select fname from eaten where id=" & bread & " and amt=150"))
        ' No row is left, so the query gives Nothing.
        Assert.Null(Db(w, "select id from eaten where id=" & cheese))
        Ui.Click("mnuAddpers")
        ' Adding a person moves the worksheet to the new person's empty sheet.
        Ui.WaitFor(Function() Rows() = 0)
        Ui.FindPerson()
        Ui.Click("mnuFlist")
        ' The wait needs the row that was renamed to Toast and reweighed to 150 g.
        Ui.WaitFor(Function() Rows() = 1 AndAlso Ui.Text("W1").Contains("Toast"))
    End Sub

    <Fact>
    Public Sub DayAndMealMoveTheWorksheet()
        Dim w = NewWs()
        ' Index 2 is Day 3. Stepping back from Day 3 Breakfast gives Day 2 Late evening, so
        ' Button3 crosses into the previous day's last meal.
        Ui.Run(Sub() F.ComboBox3.SelectedIndex = 2)
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Day 3 - Breakfast"))
        Ui.Click("Button3")
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Day 2 - Late evening"))
        Eat("11102", "30")
        Ui.WaitFor(Function() Rows() = 1)
        ' Late evening is stored as meal 6. With Lunch stored as meal 3 elsewhere, a standard day
        ' runs Breakfast = 1 to Late evening = 6.
        Assert.Equal("1", CStr(Db(w, "select count(*) from eaten where day=2 and meal=6")))
        ' Forward from Day 2 Late evening, Button5 goes to the next day's Breakfast, which has no
        ' foods, and then to Mid-morning.
        Ui.Click("Button5")
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Day 3 - Breakfast") AndAlso Rows() = 0)
        Ui.Click("Button5")
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Day 3 - Mid-morning"))
    End Sub

    <Fact>
    Public Sub CustomDayAndMealByNumberAndLists()
        Dim c = NewWs(True)
        Ui.Run(Sub()
                   F.TextBox4.Text = "2"
                   F.TextBox5.Text = "1230"
               End Sub)
        Ui.Click("Button1")
        ' The typed meal is a 24-hour time: "1230" shows as "Meal 1230" and is stored as
        ' meal=1230.
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Day 2 - Meal 1230"))
        Eat("12201", "25")
        Ui.WaitFor(Function() Rows() = 1)
        Assert.Equal("1", CStr(Db(c, "select count(*) from eaten where day=2 and meal=1230")))
        ' "915" has only three digits and gets the 24-hour format message.
        Ui.Run(Sub() F.TextBox5.Text = "915")
        Ui.Click("Button1")
        Assert.Contains("Meals must be in 24 hour format: e.g. 1240 with no punctuation.", Ui.Said)
        Ui.Run(Sub() F.TextBox4.Text = "1")
        Ui.Click("Button1")
        ' TextBox5 is not set again, yet the wait expects Meal 1230, the meal in use before the
        ' rejected "915".
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Day 1 - Meal 1230") AndAlso Rows() = 0)
        Ui.Click("mnuCusdays")
        ' Only day 2 holds food, so the custom days list has one option.
        Ui.WaitFor(Function() Ui.Run(Function() F.WebBrowser2.Visible AndAlso Ui.Page("W2").getElementsByName("foodch").length = 1 AndAlso Ui.Page("W2").f.foodch.length = 1))
        Ui.Run(Sub() Ui.Page("W2").f.foodch.selectedIndex = 0)
        ' Picking that day returns to Day 2 - Meal 1230 with its one row and shows WebBrowser1
        ' again.
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Day 2 - Meal 1230") AndAlso Rows() = 1 AndAlso F.WebBrowser1.Visible)
        Ui.Click("mnuCusmeals")
        Ui.WaitFor(Function() Ui.Run(Function() F.WebBrowser2.Visible AndAlso Ui.Page("W2").getElementsByName("foodch").length = 1 AndAlso Ui.Page("W2").f.foodch.options(0).text = "1230"))
    End Sub

    <Fact>
    Public Sub PersonsAddEditFindDelete()
        Dim w = NewWs()
        Ui.Said.Clear()
        ' Said is cleared so that only this delete's message is checked.
        Ui.Click("mnuDel")
        Assert.Contains("You can not delete the only person in the workspace.", Ui.Said)
        Ui.Click("mnuAddpers")
        ' The new person is described as a 30-year-old man and becomes diet 2.
        Assert.Contains("30-year-old man", Ui.Said.Last())
        Assert.Equal(2, Ui.Field("diet"))
        Ui.Click("mnuEditPerson")
        Ui.WaitFor(Function() Ui.Run(Function() F.WebBrowser2.Visible AndAlso Ui.Page("W2").getElementById("agesex") IsNot Nothing))
        Ui.Run(Sub()
                   Dim p = Ui.Page("W2")
                   ' A new person starts at agesex index 8, Males 19-50. Index 12 is Females
                   ' 19-50.
                   Assert.Equal(8, p.getElementById("agesex").selectedIndex)
                   Assert.Equal("Females 19-50 years", p.getElementById("agesex").options(12).text)
                   ' sex is held in innerHTML, not a value, so it is changed the same way below.
                   Assert.Equal("M", p.getElementById("sex").innerHTML)
                   p.getElementById("agesex").selectedIndex = 12
                   p.getElementById("age").value = "34"
                   p.getElementById("sex").innerHTML = "F"
                   p.getElementById("wt").value = "60"
                   p.getElementById("ht").value = "1.65"
                   p.getElementById("name").value = "Ann O'Hara"
                   p.getElementById("address").value = "1 High St, Town"
                   p.getElementById("comments").value = "vegetarian"
               End Sub)
        Ui.Click("Button2")
        Ui.WaitFor(Function() F.WebBrowser1.Visible AndAlso Ui.Text("W1").StartsWith("Day 1"))
        ' The stored weight reads back as "60.0". The apostrophe in the name and the comma in the
        ' address survive the save.
        Assert.Equal("12|34|F|60.0|1.65|Ann O'Hara|1 High St, Town|vegetarian", CStr(Db(w, "select agesex||'|'||age||'|'||sex||'|'||wt||'|'||ht||'|'||name||'|'||address||'|'||comments from person where diet=2")))
        ' drv(1) follows agesex: group 12 gives 8100 kJ.
        Assert.Equal(8100.0F, Ui.Field("drv")(1))
        Ui.Click("mnuFindpers")
        ' Two persons are listed. Picking index 0 loads diet 1, whose group 8 gives 10600 kJ.
        Ui.WaitFor(Function() Ui.Run(Function() F.WebBrowser2.Visible AndAlso Ui.Page("W2").getElementsByName("foodch").length = 1 AndAlso Ui.Page("W2").f.foodch.length = 2))
        Ui.Run(Sub() Ui.Page("W2").f.foodch.selectedIndex = 0)
        Ui.WaitFor(Function() F.WebBrowser1.Visible AndAlso CInt(Ui.Field("diet")) = 1)
        Assert.Equal(10600.0F, Ui.Field("drv")(1))
        ' The "Yes" answers the confirmation that names the person being removed.
        Ui.Click("mnuDel", "Yes")
        Assert.Contains("Are you sure you want to remove Person 1?", Ui.Said)
        Ui.WaitFor(Function() Db(w, "select count(*) from person").ToString() = "1")
        ' After diet 1 is removed, the remaining person is diet 1, so the diets are renumbered.
        Assert.Equal("Ann O'Hara", Db(w, "select name from person where diet=1"))
        ' A row that fails part way through (an activity with no person) is reported.
        Ui.Click("mnuAddpers")
        ' A diet-null activity row is added after the new person, before the delete.
        Db(w, "insert into acts (diet, day, mins, level) values (null, 1, 0, 1)")
        Ui.Click("mnuDel", "Yes")
        Assert.StartsWith("The person could not be removed completely", Ui.Said.Last())
    End Sub

    <Fact>
    Public Sub FoodBoxCopiesIntoCurrentMeal()
        Dim w = NewWs()
        Ui.Click("mnuBox")
        ' mnuBox shows ListBox1.
        Assert.True(Ui.Run(Function() F.ListBox1.Visible))
        Eat("11101", "44")
        Ui.WaitFor(Function() Rows() = 1)
        ' The box count before the copy is kept, so the new item is at index first.
        Dim first As Integer = Ui.Run(Function() F.ListBox1.Items.Count)
        ' Answering the weight prompt with "#" adds the row to the box. The row keeps its 44 g, as
        ' the later query shows.
        Ui.Replies.Enqueue("#")
        Chg("w" & Db(w, "select id from eaten"))
        Ui.WaitFor(Function() F.ListBox1.Items.Count = first + 1)
        ' Timer2 waits for the new worksheet: the old one's span still holds the command.
        Dim said = Ui.Said.Count
        ' Index 2 is Lunch, meal 3. Timer2 must not be running right after the change.
        Assert.False(Ui.Run(Function()
                                F.ComboBox4.SelectedIndex = 2
                                Return F.Timer2.Enabled
                            End Function))
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Day 1 - Lunch") AndAlso Rows() = 0)
        ' An unchanged Said count shows no message came from the stale command.
        Assert.Equal(said, Ui.Said.Count)
        ' Selecting the new box item copies the food into the current meal, Day 1 Lunch, with
        ' anum, amount and name unchanged.
        Ui.Run(Sub() F.ListBox1.SelectedIndex = first)
        Ui.WaitFor(Function() Rows() = 1)
        Assert.Equal("Bread, wholemeal", Db(w, "select fname from eaten where day=1 and meal=3 and amt=44 and anum=1"))
        Assert.Equal(said, Ui.Said.Count)
        Ui.Click("mnuBox")
    End Sub

    <Fact>
    Public Sub CombineWorkspaces()
        Dim b = NewWs()
        Db(b, "update person set name='Bee' where diet=1")
        ' A diet -2 row with day, meal and amount 0 holds a local food. Its nutrients go in nut
        ' under the same code, as SaveAndOpenDietFile reads them back.
        Db(b, "insert into eaten (diet,day,meal,code,anum,amt,fname) values (-2,0,0,1,0,0,'Cake')")
        Db(b, "insert into eaten (diet,day,meal,code,anum,amt,fname) values (1,1,1,1,0,70,'Cake')")
        Dim c = NewWs(True)
        Dim a = NewWs()
        Eat("-9003", "20")
        ' Workspace a gets one row of its own before the combine.
        Ui.WaitFor(Function() Rows() = 1)
        Ui.Said.Clear()
        Ui.Click("mnuCombine", c)
        ' A standard workspace cannot be combined with a custom one.
        Assert.Contains("The workspaces are not compatible; one is custom and the other is not.", Ui.Said)
        Ui.Click("mnuCombine", b)
        Ui.WaitFor(Function() CStr(Db(a, "select count(*) from person")) = "2")
        ' b's only person becomes diet 2 in a, and b's eaten row follows it to diet 2.
        Assert.Equal("Bee", Db(a, "select name from person where diet=2"))
        Assert.Equal("Cake", Db(a, "select fname from eaten where diet=2 and code=1 and amt=70"))
        ' The local food is copied once.
        Assert.Equal("1", CStr(Db(a, "select count(*) from eaten where diet=-2")))
        ' A local food's nutrient with no code stops the copy, which says so; the worksheet goes on.
        Db(b, "insert into nut (code, nn, nutr, warn) values (null, 'En', 100, '')")
        Ui.Click("mnuCombine", b)
        Assert.StartsWith("The workspaces were only partly combined", Ui.Said.Last())
        Eat("11102", "20")
        ' A food can still be entered after the partial combine.
        Ui.WaitFor(Function() Rows() = 2)
    End Sub

    <Fact>
    Public Sub SaveAndOpenDietFile()
        Dim w = NewWs()
        Db(w, "update person set agesex=12, age=41, sex='F', wt=62.5, ht=1.6, name='Dot', address='2 Low Rd, Town', comments='none' where diet=1")
        Db(w, "insert into eaten (diet,day,meal,code,anum,amt,fname) values (-2,0,0,1,0,0,'My cake')")
        Db(w, "insert into nut (code,nn,nutr,warn) values (1,'En',1500,''), (1,'Prot',8.5,'')")
        Db(w, "insert into eaten (diet,day,meal,code,anum,amt,fname) values (1,1,1,11102,2,50,'Bread, white'), (1,2,3,1,0,80,'My cake'), (1,2,3,12201,4,40,'Cheese, Cheddar')")
        ' A local food entered later but eaten in an earlier meal.
        Db(w, "insert into eaten (diet,day,meal,code,anum,amt,fname) values (-2,0,0,2,0,0,'Lentil stew'), (1,1,1,2,0,30,'Lentil stew')")
        Db(w, "insert into nut (code,nn,nutr,warn) values (2,'En',500,'')")
        ' Opening w again loads the rows written straight into it. Day 1 meal 1 shows two rows:
        ' the bread and the lentil stew.
        Ui.Click("mnuOpwsp", w)
        Ui.WaitFor(Function() F.Text.EndsWith(w) AndAlso Rows() = 2)
        Ui.Run(Sub() F.ComboBox3.SelectedIndex = 1)
        Ui.Run(Sub() F.ComboBox4.SelectedIndex = 2)
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Day 2 - Lunch") AndAlso Rows() = 2)
        Dim file = IO.Path.GetDirectoryName(w) & "/d"
        Ui.Click("mnuSavediet", file)
        Ui.WaitFor(Function() IO.File.Exists(file & ".di8"))
        Dim v = NewWs()
        ' Opened into a fresh workspace, the diet comes back at Day 2 - Lunch, where it was when
        ' saved.
        Ui.Click("mnuOpendiet", file & ".di8")
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Day 2 - Lunch") AndAlso Rows() = 2)
        ' All four diet-1 rows return: the bread, the stew, the cake and the Cheddar.
        Assert.Equal("4", CStr(Db(v, "select count(*) from eaten where diet=1")))
        Assert.Equal("1", CStr(Db(v, "select count(*) from eaten where diet=1 and day=1 and meal=1 and code=11102 and amt=50")))
        ' The local food's code is read back, not assumed to be 1, because the checks below go by
        ' the code in v.
        Dim code = Db(v, "select code from eaten where diet=-2 and fname='My cake'")
        Assert.Equal("1", CStr(Db(v, "select count(*) from eaten where diet=1 and day=2 and meal=3 and anum=0 and amt=80 and code=" & code)))
        ' Only En and Prot were written for this food, yet 63 nut rows come back, the same count
        ' as ficomp in a new workspace.
        Assert.Equal("63", CStr(Db(v, "select count(*) from nut where code=" & code)))
        Assert.Equal(1500.0, CDbl(Db(v, "select nutr from nut where nn='En' and code=" & code)))
        Assert.Equal(8.5, CDbl(Db(v, "select nutr from nut where nn='Prot' and code=" & code)))
        code = Db(v, "select code from eaten where diet=-2 and fname='Lentil stew'")
        Assert.Equal("1", CStr(Db(v, "select count(*) from eaten where diet=1 and day=1 and meal=1 and amt=30 and code=" & code)))
        Assert.Equal(500.0, CDbl(Db(v, "select nutr from nut where nn='En' and code=" & code)))
        ' Every person field survives the file, and drv follows agesex 12.
        Assert.Equal("12|41|F|62.5|1.6|Dot|2 Low Rd, Town|none", CStr(Db(v, "select agesex||'|'||age||'|'||sex||'|'||wt||'|'||ht||'|'||name||'|'||address||'|'||comments from person where diet=1")))
        Assert.Equal(8100.0F, Ui.Field("drv")(1))
        ' 21 foods in a meal can't be written; the file is let go, so the next save works.
        For i = 1 To 21
            Db(v, "insert into eaten (diet,day,meal,code,anum,amt,fname) values (1,3,1,11102,2,10,'Bread, white')")
        Next
        ' Opening again loads the 21 inserted rows before the save.
        Ui.Click("mnuOpwsp", v)
        Ui.Click("mnuSavediet", file & "2")
        Assert.StartsWith("One or more meals has exceeded the limit", Ui.Said.Last())
        Db(v, "delete from eaten where day=3")
        ' The deleted day-3 rows are reloaded the same way before the next save.
        Ui.Click("mnuOpwsp", v)
        Ui.Click("mnuSavediet", file & "3")
        ' A file that exists and is not empty shows the failed save did not block this one.
        Ui.WaitFor(Function() IO.File.Exists(file & "3.di8") AndAlso New IO.FileInfo(file & "3.di8").Length > 0)
    End Sub

    <Fact>
    Public Sub RecipeBeingBuiltAndNoWorkspaceGiveTheirMessages()
        Dim w = NewWs()
        ' A recipe file is made in the workspace folder so that mnuNewrec can start a recipe.
        Ui.Click("mnuNewrcpfi", IO.Path.GetDirectoryName(w) & "/r")
        Ui.Said.Clear()
        Ui.Click("mnuNewrec")
        ' Finally runs mnuExrecip even if a click throws, so later steps do not run with a recipe
        ' still being built.
        Try
            Ui.Click("mnuNewwsp")
            Ui.Click("mnuOpwsp")
            Ui.Click("mnuEditPerson")
            Ui.Click("mnuOpendiet")
            Ui.Click("mnuAddpers")
        Finally
            Ui.Click("mnuExrecip")
        End Try
        ' Five messages in click order; mnuNewwsp and mnuOpwsp give the same text.
        Assert.Equal({"You can not open a workspace when constructing a recipe.",
                      "You can not open a workspace when constructing a recipe.",
                      "You can not edit a person when constructing a recipe.",
                      "You can not open a diet file while constructing a recipe.",
                      "You can not add a person when constructing a recipe."}, Ui.Said.ToArray())
        Ui.CloseWorkspace()
        Ui.Said.Clear()
        Ui.Click("mnuFlist")
        Ui.Click("mnuEditPerson")
        Eat("11102", "10")
        ' With no workspace open, the list, the person edit and food entry each get the same
        ' message.
        Assert.Equal({"You must have a worksheet open.", "You must have a worksheet open.", "You must have a worksheet open."}, Ui.Said.ToArray())
    End Sub
End Class
