' Recipes, food labels and local foods. The figures are worked by hand from
' data/composition.txt: per 100 g, white bread (anum 2) En 931 kJ, Fat 1.6, SFA 0.4, NSP 1.5,
' Prot 7.9, Thia 0.20, Na 460, Water 37.3, CHO 46.1, Sugrs 2.6; Cheddar (anum 4) En 1708,
' Fat 34.4, SFA 21.7, NSP 0, Prot 25.5, Thia 0.03, Na 670, Water 36.0, CHO 0.1, Sugrs 0.1.
' The test recipe is 100 g of each (200 g), baked: 85 % of the weight is left, Thia 75 % kept.
' Per 100 g cooked: En (931+1708)/2/0.85 = 1552.35, Fat 18/0.85 = 21.18, Prot 16.7/0.85 = 19.65,
' Water (36.65-15)/0.85 = 25.47, Thia 0.115/0.85*0.75 = 0.1015, CHO 23.1/0.85 = 27.18,
' Sugrs 1.35/0.85 = 1.59, SFA 11.05/0.85 = 13.0, NSP 0.75/0.85 = 0.88, Na 565/0.85 = 664.7.
Public Class RecipeTests
    Implements IDisposable

    Public Sub New()
        Ui.Start()
    End Sub

    ' Each test leaves the recipe it built, as a user does by Exit recipe, so that workspaces can
    ' be opened again.
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Click("mnuExrecip")
    End Sub

    ' Blanks both pages, so that a wait sees only the page that the next step loads.
    Private Shared Sub Clear()
        Ui.Run(Sub()
                   For Each b In {F.WebBrowser1, F.WebBrowser2}
                       If b.Document IsNot Nothing Then b.Document.DomDocument.body.innerHTML = ""
                   Next
               End Sub)
    End Sub

    ' A new workspace and recipe file in a fresh folder; the person's rows written into the
    ' workspace file come in by New recipe (which reopens eaten) and Exit recipe.
    Private Shared Function Workspace(ByVal ParamArray rows() As String) As String
        Dim d = Ui.TempDir()
        Ui.Click("mnuNewwsp", d & "/w")
        Ui.Click("mnuNewrcpfi", d & "/r")
        For Each r In rows
            Db(d & "/w.wd8", "insert into eaten (diet,day,meal,code,anum,amt,fname) values (" & r & ")")
        Next
        Ui.Click("mnuNewrec")
        Clear()
        Ui.Click("mnuExrecip")
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Day 1") AndAlso rows.Length = Ui.Run(Function() Ui.Page("W1").getElementsByTagName("tr").length - 1))
        Return d
    End Function

    ' The person ate 100 g of white bread and of Cheddar; each is copied to the food box by its
    ' Weight command ("#") and from there into a new recipe.
    Private Shared Function NewRecipe() As String
        Dim d = Workspace("1,1,1,11102,2,100,'Bread, white'", "1,1,1,12201,4,100,'Cheese, Cheddar'")
        Dim first As Integer = Ui.Run(Function() F.ListBox1.Items.Count)
        For Each id In {1, 2}
            Ui.Replies.Enqueue("#")
            Ui.Run(Sub() Ui.Page("W1").getElementById("chg").innerHTML = "w" & id)
            Ui.WaitFor(Function() F.ListBox1.Items.Count = first + id)
        Next
        Clear()
        Ui.Click("mnuNewrec")
        For Each k In {0, 1}
            Ui.Run(Sub() F.ListBox1.SelectedIndex = first + k)
        Next
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Recipe:") AndAlso Ui.Text("W1").Contains("Cheese, Cheddar100 g"))
        Return d
    End Function

    ' Save recipe: names it, picks a cooking method (0 No cooking, 3 Baking) and confirms.
    Private Shared Sub SaveRecipe(ByVal name As String, ByVal method As Integer)
        Clear()
        Ui.Click("mnuCook")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Recipe Name"))
        Ui.Run(Sub() Ui.Page("W2").getElementById("typecook").selectedIndex = method)
        Ui.WaitFor(Function() Ui.Text("W2").Contains("after cooking"))
        Ui.Run(Sub()
                   Ui.Page("W2").getElementById("recipename").value = name
                   Ui.Page("W2").getElementById("instr").value = "Bake for 10 minutes."
               End Sub)
        Ui.Click("Button2")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("You can now use the recipe"))
    End Sub

    <Fact>
    Public Sub NewRecipeFileAndOpenRecipeFile()
        Dim d = Ui.TempDir()
        Ui.Click("mnuNewrcpfi", d & "/r1")
        Assert.True(Ui.Run(Function() F.mnuRecipe.Enabled))
        Assert.Equal("Cheese on toast", Db(d & "/r1.wr8", "select recname from recipes"))
        Db(d & "/r1.wr8", "insert into recipes (r,recname,cook,water) values (2,'Leek soup','',100)")
        Ui.Click("mnuNewrcpfi", d & "/r2")
        Ui.Click("mnuSelrcpfi", d & "/r1.wr8")
        Ui.Click("mnuFindrec")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Leek soup"))
        ' New recipe file on an existing file keeps its recipes; a dot in a folder's name is no
        ' extension.
        Ui.Click("mnuNewrcpfi", d & "/r1.wr8", "Yes")
        Assert.Equal("Leek soup", Db(d & "/r1.wr8", "select recname from recipes where r=2"))
        IO.Directory.CreateDirectory(d & "/my.recipes")
        Ui.Click("mnuNewrcpfi", d & "/my.recipes/r3")
        Assert.Equal("Cheese on toast", Db(d & "/my.recipes/r3.wr8", "select recname from recipes"))
    End Sub

    <Fact>
    Public Sub SaveRecipeWritesIngredientsAndCookingLosses()
        Dim d = NewRecipe()
        SaveRecipe("Cheese bake", 3)
        Dim r = d & "/r.wr8"
        Assert.Equal(2L, Db(r, "select r from recipes where recname='Cheese bake'"))
        Assert.Equal(85.0, Db(r, "select water from recipes where r=2"))
        Assert.Equal("Bake for 10 minutes.", Db(r, "select cook from recipes where r=2"))
        Assert.Equal(200.0, Db(r, "select sum(w) from recs where r=2 and c in (11102,12201)"))
        Assert.Equal(5L, Db(r, "select count(*) from alters where r=2"))
        Assert.Equal(75.0, Db(r, "select p from alters where r=2 and m=7"))
    End Sub

    <Fact>
    Public Sub FindRecipeLoadsItForEditing()
        Dim d = Workspace()
        ' A recipe file's name with an apostrophe (the program's own entry turns it into `).
        Db(d & "/r.wr8", "update recipes set recname='Nan''s cheese on toast'")
        Clear()
        ' From a find list, whose Timer1 runs: Timer1 waits for the recipe list.
        Ui.Click("Fi4")
        Ui.WaitFor(Function() F.Timer1.Enabled AndAlso Ui.Text("W2").Contains("DRV"))
        Assert.False(Ui.ClickAndRead("mnuFindrec", Function() F.Timer1.Enabled))
        Ui.WaitFor(Function() Ui.Text("W2").Contains("cheese on toast"))
        Ui.Run(Sub() Ui.Page("W2").getElementById("foodch").selectedIndex = 0)
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Recipe: Nan's cheese on toast"))
        Assert.Contains("Bread, white72 g", Ui.Text("W1"))
        Assert.Contains("Cheese, Cheddar40 g", Ui.Text("W1"))
        Assert.Equal(2L, Db(d & "/w.wd8", "select count(*) from eaten where diet=-1"))
        Assert.False(Ui.Run(Function() F.ComboBox3.Enabled OrElse F.mnuDay.Enabled))
        ' Save recipe shows the whole name.
        Clear()
        Ui.Click("mnuCook")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Recipe Name"))
        Assert.Equal("Nan's cheese on toast", Ui.Run(Function() CStr(Ui.Page("W2").getElementById("recipename").value)))
    End Sub

    <Fact>
    Public Sub UseRecipeMakesLocalFoodPer100gCooked()
        Dim d = NewRecipe()
        SaveRecipe("Cheese bake", 3)
        Ui.Click("mnuUserec")
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Day 1"))
        Dim w = d & "/w.wd8"
        Assert.Equal("Cheese bake", Db(w, "select fname from eaten where diet=-2 and code=1"))
        Assert.Equal(1552.35, CDbl(Db(w, "select nutr from nut where code=1 and nn='En'")), 1)
        Assert.Equal(19.65, CDbl(Db(w, "select nutr from nut where code=1 and nn='Prot'")), 2)
        Assert.Equal(25.47, CDbl(Db(w, "select nutr from nut where code=1 and nn='Water'")), 2)
        Assert.Equal(0.1015, CDbl(Db(w, "select nutr from nut where code=1 and nn='Thia'")), 4)
        Assert.Equal("0001", Ui.Run(Function() F.TextBox1.Text))
        Assert.True(Ui.Run(Function() F.ComboBox3.Enabled))
    End Sub

    <Fact>
    Public Sub ListRecipeAndExitRecipe()
        NewRecipe()
        Ui.Click("mnuCook")
        Ui.WaitFor(Function() Ui.Run(Function() F.WebBrowser2.Visible))
        Ui.Click("mnuListrec")
        Ui.WaitFor(Function() Ui.Run(Function() F.WebBrowser1.Visible))
        Assert.Contains("Bread, white100 g", Ui.Text("W1"))
        Ui.Click("mnuExrecip")
        Ui.WaitFor(Function() Ui.Text("W1").StartsWith("Day 1 - Breakfast"))
        Assert.Contains("Cheese, Cheddar100 g", Ui.Text("W1"))
        Assert.Equal(1, Ui.Field("diet"))
        Assert.True(Ui.Run(Function() F.ComboBox3.Enabled AndAlso F.ComboBox4.Enabled AndAlso F.Button3.Enabled AndAlso F.Button5.Enabled AndAlso F.mnuDay.Enabled AndAlso F.mnuWeek.Enabled AndAlso F.mnuActanal.Enabled))
    End Sub

    <Fact>
    Public Sub RecipeBookPer100gAndPerServing()
        NewRecipe()
        SaveRecipe("Cheese bake", 3)
        Ui.Click("mnuRecbook", "150")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("per Serving"))
        Dim t = Ui.Text("W2")
        Assert.Contains("Total cooked weight170", t)
        Assert.Contains("Analysis of Recipe per 100g", t)
        ' Table rows En Prot Fat ...: per 100 g 1552, 19.6, 21.2; per 150 g 2329, 29.5, 31.8.
        Assert.Contains("155219.621.2", t)
        Assert.Contains("232929.531.8", t)
    End Sub

    <Fact>
    Public Sub MakeLabelSaveItAndConfirm()
        Dim d = NewRecipe()
        SaveRecipe("Cheese bake", 3)
        Ui.Click("mnuLabel")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Nutrition information"))
        Dim label As String = Ui.Run(Function() CStr(Ui.Page("W2").getElementById("tableout").innerText))
        For Each s In {"Cheese bake", "Energy1552 kJ / 371 kcal", "Protein19.6 g", "Carbohydrate27.2 g", "of which sugars1.6 g", "Fat21.2 g", "of which saturates13 g", "Fibre0.9 g", "Sodium665 mg"}
            Assert.Contains(s, label)
        Next
        Ui.Click("mnuSavlab", d & "/label")
        Dim saved = IO.File.ReadAllText(d & "/label.htm")
        Assert.Contains("function chn", saved)
        Assert.Contains("Energy</td><td align=""right"">1552 kJ", saved, StringComparison.OrdinalIgnoreCase)
        Ui.Click("Button2")
        Ui.WaitFor(Function() Ui.Field("dowhat") = "analysis" AndAlso Not Ui.Text("W2").Contains("Confirm"))
        Assert.Contains("Energy1552 kJ", Ui.Text("W2"))
        Assert.True(Ui.Run(Function() F.mnuSave.Enabled))
    End Sub

    ' Add local food: En 150 (estimated) and Prot 4.5 per 100 g, the rest blank; then 200 g of it
    ' eaten analyses to En 300 and Prot 9 g, 9 * 17 / 300 = 51 % of energy.
    <Fact>
    Public Sub AddLocalFoodThenEatItAndAnalyse()
        Dim d = Workspace()
        AddLocal("Lentil soup", "n", "0", "150", "w", "0", "E", "n", "5", "4.5")
        Dim w = d & "/w.wd8"
        Assert.Equal("Lentil soup", Db(w, "select fname from eaten where diet=-2 and code=1"))
        Assert.Equal("E", Db(w, "select warn from nut where code=1 and nn='En'"))
        Assert.Equal("N", Db(w, "select warn from nut where code=1 and nn='Fat'"))
        Assert.Equal("0001", Ui.Run(Function() F.TextBox1.Text))
        Db(w, "insert into eaten (diet,day,meal,code,anum,amt,fname) values (1,1,1,1,0,200,'Lentil soup')")
        Ui.Click("mnuNewrec")
        Ui.Click("mnuExrecip")
        Ui.WaitFor(Function() Ui.Text("W1").Contains("Lentil soup200 g"))
        Clear()
        Ui.Click("mnuTotmeal")
        Ui.WaitFor(Function() Ui.Field("dowhat") = "analysis" AndAlso Ui.Text("W2").Contains("NUTRIENT"))
        Dim t = Ui.Text("W2")
        Assert.Contains("EnkJ300", t)
        Assert.Contains("Protg951 % energy", t)
    End Sub

    ' Add local food, as a user fills its page and confirms.
    Private Shared Sub AddLocal(ByVal name As String, ByVal ParamArray values() As String)
        Clear()
        Ui.Click("mnuAddlocal")
        Ui.WaitFor(Function() Ui.Run(Function() Ui.Page("W2").getElementById("fdname") IsNot Nothing))
        Ui.Run(Sub()
                   Ui.Page("W2").getElementById("fdname").value = name
                   For k = 0 To values.Length - 1 Step 3
                       Ui.Page("W2").getElementsByName(values(k))(CInt(values(k + 1))).value = values(k + 2)
                   Next
               End Sub)
        Ui.Click("Button2")
    End Sub

    <Fact>
    Public Sub EditLocalFoodInPlace()
        Dim w = Workspace() & "/w.wd8"
        AddLocal("Pea soup", "n", "0", "100", "n", "1", "10")
        ' A name with an apostrophe, as a workspace made elsewhere may hold (the program's own
        ' entry turns it into `), comes back whole; New recipe and Exit recipe reload the rows.
        Db(w, "update eaten set fname='Nan''s pea soup' where diet=-2")
        Ui.Click("mnuNewrec")
        Ui.Click("mnuExrecip")
        Clear()
        Ui.Click("mnuEditlocal")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("pea soup"))
        Ui.Run(Sub() Ui.Page("W2").getElementById("foodch").selectedIndex = 0)
        Ui.WaitFor(Function() Ui.Run(Function() Ui.Page("W2").getElementById("fdname") IsNot Nothing))
        Assert.Equal("Nan's pea soup", Ui.Run(Function() CStr(Ui.Page("W2").getElementById("fdname").value)))
        Assert.Equal("100", Ui.Run(Function() CStr(Ui.Page("W2").getElementsByName("n")(0).value)))
        Ui.Run(Sub() Ui.Page("W2").getElementsByName("n")(0).value = "120")
        Ui.Click("Button2")
        Assert.Equal(120.0, Db(w, "select nutr from nut where code=1 and nn='En'"))
        Assert.Equal(10.0, Db(w, "select nutr from nut where code=1 and nn='Fat'"))
        Assert.Equal(1L, Db(w, "select count(*) from eaten where diet=-2"))
    End Sub

    ' The harmless mistakes: no recipe found or saved, recipe files changed while a recipe is
    ' being built, a recipe with no name, a local food's name used twice.
    <Fact>
    Public Sub RecipeAndLocalFoodMistakesGiveTheirMessages()
        NewRecipe()
        Ui.Said.Clear()
        Ui.Click("mnuUserec")
        Ui.Click("mnuRecbook", "150")
        Ui.Click("mnuLabel")
        Assert.Equal(3, Ui.Said.FindAll(Function(s) s = "You must find a recipe or create a new one and save it first.").Count)
        Ui.Click("mnuNewrcpfi")
        Assert.Contains("You can not do this when constructing a recipe.", Ui.Said)
        Clear()
        Ui.Click("mnuCook")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Recipe Name"))
        Ui.Click("Button2")
        Assert.Contains("Please name the recipe.", Ui.Said)
        Ui.Run(Sub() Ui.Page("W2").getElementById("recipename").value = "Cheese bake")
        Ui.Click("Button2")
        Ui.Click("mnuUserec")
        Ui.Click("mnuUserec")
        Assert.Equal("You already have food stored locally with this name.", Ui.Said(Ui.Said.Count - 1))
        AddLocal("")
        Assert.Equal("The food must have a name.", Ui.Said(Ui.Said.Count - 1))
        AddLocal("Cheese bake")
        Assert.Equal(2, Ui.Said.FindAll(Function(s) s = "You already have food stored locally with this name.").Count)
    End Sub
End Class
