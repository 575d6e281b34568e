' The Password menu: password, change password, downloads, dietetic product file,
' redefine nutrient, local to global and food tables. Each test undoes its changes to bin/p.
Imports System.Net
Imports System.Reflection

Public Class MaintenanceTests
    Implements IDisposable
    ''' <summary>
    ''' The data folder "p" sits beside the assembly that holds frmMain, so the tests read and
    ''' change the same files the program uses.
    ''' </summary>
    Private Shared ReadOnly P As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Project1.frmMain).Assembly.Location), "p")
    ''' <summary>
    ''' Wd holds the password hash and the nutrient names (table nuts); Dp is the dietetic product
    ''' file, with tables comps, prods, nuts and kinds.
    ''' </summary>
    Private Shared ReadOnly Wd As String = P & "/windiets.mdb", Dp As String = P & "/dietprod.mdb"

    Public Sub New()
        Ui.Start()
        ' The menu is unlocked only when mnuChpass is still disabled; Dispose disables it again
        ' after each test, so each test starts with the whole Password menu enabled by the
        ' password that PasswordTurnsOnMenuAndChangePasswordMakesNewOneWork restores.
        If Not Ui.Run(Function() F.mnuChpass.Enabled) Then TypePassword("wdiets")
    End Sub

    ' Locks the Password menu again, as the program starts.
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Run(Sub()
                   ' These are the seven items the password enables, as the assertion in the
                   ' password test lists them; disabling them all lets the next constructor see a
                   ' locked menu.
                   For Each m In {F.mnuChpass, F.mnuUpdiet, F.mnuEdprods, F.mnuRefine, F.mnuLocglob, F.mnuDown, F.mnufdtables}
                       m.Enabled = False
                   Next
                   ' Clearing the box means the next typed password is not appended to leftover
                   ' characters.
                   F.TextBox3.Text = ""
               End Sub)
    End Sub

    ' Types into TextBox3 key by key, as the keyboard does (WM_CHAR), after clearing it.
    Private Shared Sub TypePassword(ByVal word As String)
        Ui.Run(Sub()
                   F.TextBox3.Text = ""
                   ' WndProc is Protected on Control, so it is reached by reflection with the
                   ' NonPublic and Instance flags.
                   Dim wndProc = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
                   For Each ch In word
                       ' Each character becomes its own message with the character code as wParam,
                       ' so any handler that reacts to single keystrokes runs once per letter.
                       wndProc.Invoke(F.TextBox3, New Object() {Message.Create(F.TextBox3.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero)})
                   Next
               End Sub)
    End Sub

    ' Record (anum-1)*63 + nutrient of windiets.wdn as its warn character and value.
    Private Shared Function Wdn(ByVal anum As Integer, ByVal nutrient As Integer) As String
        ' FileShare.ReadWrite lets the file be read while the program still holds it open.
        Using s As New IO.FileStream(P & "/windiets.wdn", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim r(4) As Byte
            ' Each record is 5 bytes and each food has 63 records; for food 3, nutrient 53 the
            ' offset is ((3-1)*63 + 53-1)*5 = 890. The 5L makes the last multiplication Long.
            s.Seek(((anum - 1) * 63 + nutrient - 1) * 5L, IO.SeekOrigin.Begin)
            s.Read(r, 0, 5)
            ' The first byte is the warn character and the next four bytes are a Single; " 4.7"
            ' means a blank warn character with 4.7, and "N0" means warn N with 0.
            Return ChrW(r(0)) & BitConverter.ToSingle(r, 1)
        End Using
    End Function

    ' Clicks and waits for the page it loads into WebBrowser1 or 2.
    Private Shared Sub ClickAndLoad(ByVal name As String, ByVal w1 As Boolean, ParamArray replies() As String)
        ' The current Document object is captured before the click, so the wait below cannot be
        ' satisfied by the page that was already shown.
        Dim old = Ui.Run(Function() If(w1, F.WebBrowser1.Document, F.WebBrowser2.Document))
        Ui.Click(name, replies)
        ' Load completion is detected by object identity: any new Document counts, whatever it
        ' holds.
        Ui.WaitFor(Function() If(w1, F.WebBrowser1.Document, F.WebBrowser2.Document) IsNot old)
    End Sub

    Private Shared Sub NewWorkspace()
        ' The reply gives the new workspace's path in a fresh temporary folder.
        ClickAndLoad("mnuNewwsp", True, Ui.TempDir() & "/w")
    End Sub

    Private Shared Sub AddLocalFood(ByVal name As String, ByVal energy As String)
        ClickAndLoad("mnuAddlocal", False)
        Ui.Run(Sub()
                   ' The name and the first "n" box are filled before confirming; NewWorkspace
                   ' must have run first.
                   Ui.Page("W2").getElementById("fdname").value = name
                   Ui.Page("W2").getElementsByName("n")(0).value = energy
               End Sub)
        ' Confirming the local food loads WebBrowser1, so that browser is the one waited on.
        ClickAndLoad("Button2", True)
    End Sub

    ' Serves the files (path -> bytes) over HTTP on a free loopback port; 404 for anything else.
    ' (HttpListener fails under Mono here once AngleSharp has registered its code pages.)
    Private Shared Function Serve(ByVal files As Dictionary(Of String, Byte())) As Sockets.TcpListener
        ' Port 0 lets the system pick a free port; Address reads it back from LocalEndpoint.
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim th As New Threading.Thread(Sub()
                                           ' Any exception ends the loop silently, including the
                                           ' one AcceptTcpClient throws once the caller stops the
                                           ' listener.
                                           Try
                                               Do
                                                   ' One connection is handled at a time, and disposing
                                                   ' the client closes it, which ends each HTTP/1.0
                                                   ' exchange.
                                                   Using c = l.AcceptTcpClient(), s = c.GetStream()
                                                       Dim r As New IO.StreamReader(s)
                                                       ' The request line has the form "GET /name
                                                       ' HTTP/1.x", so the second token is the path with
                                                       ' its leading slash, which is why the dictionary
                                                       ' keys start with "/".
                                                       Dim body As Byte() = Nothing, path = r.ReadLine().Split(" "c)(1)
                                                       ' Headers are skipped up to the blank line. A
                                                       ' Nothing from ReadLine at end of stream also equals
                                                       ' "" in VB, so a client that closes early does not
                                                       ' stall the loop.
                                                       Do While r.ReadLine() <> ""
                                                       Loop
                                                       Dim found = files.TryGetValue(path, body)
                                                       If Not found Then body = New Byte() {}
                                                       ' Content-Length tells the client where the body
                                                       ' ends; a missing path gets a 404 with an empty
                                                       ' body.
                                                       Dim head = System.Text.Encoding.ASCII.GetBytes(If(found, "HTTP/1.0 200 OK", "HTTP/1.0 404 Not Found") & vbCrLf & "Content-Length: " & body.Length & vbCrLf & vbCrLf)
                                                       s.Write(head, 0, head.Length)
                                                       s.Write(body, 0, body.Length)
                                                   End Using
                                               Loop
                                           Catch
                                           End Try
                                       End Sub) With {.IsBackground = True}
        ' IsBackground keeps this thread from holding the test process open after the tests end.
        th.Start()
        Return l
    End Function

    Private Shared Function Address(ByVal l As Sockets.TcpListener) As String
        Return "127.0.0.1:" & CType(l.LocalEndpoint, IPEndPoint).Port & "/"
    End Function

    ' A copy of a data file with some SQL applied, as bytes to serve.
    Private Shared Function Changed(ByVal file As String, ByVal sql As String) As Byte()
        ' The SQL is applied to a copy in a temporary folder, so the real data file is unchanged
        ' until the program downloads the copy over it.
        Dim t = Ui.TempDir() & "/" & IO.Path.GetFileName(file)
        IO.File.Copy(file, t)
        Db(t, sql)
        Return IO.File.ReadAllBytes(t)
    End Function

    <Fact>
    Public Sub PasswordTurnsOnMenuAndChangePasswordMakesNewOneWork()
        Try
            ' The item is disabled first, so only a correct password can have enabled it
            ' afterwards.
            Ui.Run(Sub() F.mnuChpass.Enabled = False)
            ' "wdiet" is one letter short of the real password, so the menu must stay locked.
            TypePassword("wdiet")
            Assert.False(Ui.Run(Function() F.mnuChpass.Enabled))
            TypePassword("wdiets")
            Assert.True(Ui.Run(Function() F.mnuChpass.Enabled And F.mnuUpdiet.Enabled And F.mnuEdprods.Enabled And F.mnuRefine.Enabled And F.mnuLocglob.Enabled And F.mnuDown.Enabled And F.mnufdtables.Enabled))
            ' The two replies differ, so the change is refused and nothing is stored.
            Ui.Click("mnuChpass", "secret", "secrets")
            Assert.Equal("Sorry they were not the same.", Ui.Said.Last())
            Ui.Click("mnuChpass", "secret", "secret")
            ' s 115*2 + e 101*3 + c 99*4 + r 114*5 + e 101*6 + t 116*7
            Assert.Equal(2917L, CLng(Db(Wd, "select pass from pwd")))
            Ui.Run(Sub() F.mnuChpass.Enabled = False)
            ' The old password must now fail.
            TypePassword("wdiets")
            Assert.False(Ui.Run(Function() F.mnuChpass.Enabled))
            TypePassword("secret")
            Assert.True(Ui.Run(Function() F.mnuChpass.Enabled))
        Finally
            ' Restoring "wdiets" in Finally keeps later tests and the constructor working even if
            ' an assertion above failed.
            Ui.Click("mnuChpass", "wdiets", "wdiets")
        End Try
        ' With the same weighting as above, "wdiets" gives w 119*2 + d 100*3 + i 105*4 + e 101*5 +
        ' t 116*6 + s 115*7 = 2964.
        Assert.Equal(2964L, CLng(Db(Wd, "select pass from pwd")))
    End Sub

    <Fact>
    Public Sub DownloadsReplaceProductFileAndGlobalTables()
        ' Each served file is the real one plus one marker row, so a successful download can be
        ' recognised on screen.
        Dim l = Serve(New Dictionary(Of String, Byte()) From {
            {"/dietprod.mdb", Changed(Dp, "insert into prods values (99, 'Served oat bar', '', 1)")},
            {"/global.mdb", Changed(P & "/global.mdb", "insert into countries values ('France', 'FR')")}})
        Try
            ' The first reply answers the confirmation, and the second gives the address the file
            ' is fetched from.
            Ui.Click("mnuUpdiet", "Yes", Address(l) & "dietprod.mdb")
            Assert.StartsWith("You now have the latest version", Ui.Said.Last())
            ' A dietprodt.mdb left in the folder would mean the download did not finish cleanly.
            Assert.False(IO.File.Exists(P & "/dietprodt.mdb"))
            NewWorkspace()
            ClickAndLoad("mnuKind", False)
            Ui.Run(Sub() Ui.Page("W2").getElementById("word").value = "oat")
            ' The served product is found by a search, so the program now reads the downloaded
            ' file.
            Ui.WaitFor(Function() Ui.Text("W2").Contains("Served oat bar"))
            ' The global tables are downloaded the same way; the new country shows in the food
            ' tables page.
            Ui.Click("mnuDown", "Yes", Address(l) & "global.mdb")
            Assert.StartsWith("You now have the latest version", Ui.Said.Last())
            ClickAndLoad("mnufdtables", True)
            Ui.WaitFor(Function() Ui.Text("W1").Contains("France"))
        Finally
            ' Stopping the listener ends the server thread through the exception caught there.
            l.Stop()
            ' The downloads replaced the files in p, so the marker rows are removed from them
            ' directly.
            Db(Dp, "delete from prods where prod=99")
            Db(P & "/global.mdb", "delete from countries where brief='FR'")
        End Try
    End Sub

    <Fact>
    Public Sub FailedDownloadSaysSoAndKeepsProductFile()
        ' Only page.mdb exists on the server; its body is HTML, not a database.
        Dim l = Serve(New Dictionary(Of String, Byte()) From {{"/page.mdb", System.Text.Encoding.ASCII.GetBytes("<html>Not here</html>")}})
        Try
            ' Nothing served, then a file that is not a database.
            For Each failed In {"missing.mdb|404", "page.mdb|not a database"}
                ' Each entry is "file|expected words in the message", split on the bar.
                Ui.Click("mnuUpdiet", "Yes", Address(l) & failed.Split("|"c)(0))
                Assert.Contains(failed.Split("|"c)(1), Ui.Said.Last())
                Assert.False(IO.File.Exists(P & "/dietprodt.mdb"))
                ' The product count stays at 4 after each failure, so the existing product file
                ' was neither replaced nor emptied.
                Assert.Equal(4L, CLng(Db(Dp, "select count(*) from prods")))
            Next
            ' The editor still opens the old file and shows its company.
            ClickAndLoad("mnuEdprods", False)
            Ui.WaitFor(Function() Ui.Text("W2").Contains("Sample Medical Foods"))
        Finally
            l.Stop()
        End Try
    End Sub

    ' The edit page's script docomp (not run by the stand-in) fills the company fields and the
    ' list of its products; picking a product lets Timer1 fill the product fields.
    Private Shared Sub PickOnEditPage(ByVal company As String, Optional ByVal product As String = Nothing)
        ' The wait ensures the page and its company list exist before the page is changed.
        Ui.WaitFor(Function() Ui.Text("W2").Contains(company))
        Ui.Run(Sub()
                   Dim d = Ui.Page("W2"), comp = d.getElementById("comp")
                   For i = 0 To comp.options.length - 1
                       ' The option whose text matches is selected; with duplicates the last match
                       ' wins.
                       If comp.options(i).text = company Then comp.selectedIndex = i
                   Next
                   d.getElementById("conam").value = company
                   ' The product list is replaced with one option holding the product, which is
                   ' then selected so that Timer1 can react to it.
                   If product IsNot Nothing Then d.getElementById("name").innerHTML = "<option>" & product & "</option>" : d.getElementById("name").selectedIndex = 0
               End Sub)
        ' The wait ends only once prodname holds the product, that is, once the product fields are
        ' filled.
        If product IsNot Nothing Then Ui.WaitFor(Function() Ui.Page("W2").getElementById("prodname").value = product)
    End Sub

    Private Shared Sub Confirm(ByVal what As Integer)
        ' "what" is a radio group; in this test 0 adds a company, 1 changes its address, 3 adds a
        ' product, 4 renames it, 5 deletes it and 2 deletes the company, as the assertions after
        ' each use show.
        Ui.Run(Sub() Ui.Page("W2").getElementsByName("what")(what).checked = True)
        ClickAndLoad("Button2", False)
    End Sub

    <Fact>
    Public Sub EditProductFileAddsEditsAndDeletesCompanyAndProduct()
        NewWorkspace()
        Try
            ' Stored names with apostrophes, and an address on two lines, stay inside the page
            ' script's strings.
            Db(Dp, "insert into comps values (3, 'Quote Co', 'O''Neill''s Yard' || char(13) || char(10) || 'Town', '2011-02-03')")
            ' The apostrophe is doubled for SQL; the page must show it escaped as \' and the line
            ' break as \r\n.
            Db(Dp, "insert into prods values (5, 'Baker''s bar', '', 3)")
            ClickAndLoad("mnuEdprods", False)
            Dim script = Ui.Run(Function() CStr(Ui.Page("W2").getElementsByTagName("SCRIPT")(0).innerHTML))
            Assert.Contains("product[4]='Baker\'s bar';", script)
            Assert.Contains("]='O\'Neill\'s Yard\r\nTown';", script)
        Finally
            ' These rows are removed before the next part, so the company added there gets co 3
            ' and its product gets prod 5 again, as the assertions expect.
            Db(Dp, "delete from comps where co>2")
            Db(Dp, "delete from prods where prod>4")
        End Try
        ' The message count is taken here, so that the last check covers only what the edits below
        ' say.
        Dim said = Ui.Said.Count
        Try
            ClickAndLoad("mnuEdprods", False)
            Ui.Run(Sub()
                       Ui.Page("W2").getElementById("conam").value = "Trial Foods Ltd"
                       Ui.Page("W2").getElementById("addr").value = "3 Test Lane"
                       Ui.Page("W2").getElementById("dat").value = "2011-02-03"
                   End Sub)
            Confirm(0)
            ' Company numbering continues after the two companies in the file, giving 3.
            Assert.Equal(3L, CLng(Db(Dp, "select co from comps where comp='Trial Foods Ltd'")))
            PickOnEditPage("Trial Foods Ltd")
            Ui.Run(Sub() Ui.Page("W2").getElementById("addr").value = "4 Test Lane")
            Confirm(1)
            Assert.Equal("4 Test Lane", Db(Dp, "select address from comps where co=3"))
            PickOnEditPage("Trial Foods Ltd")
            Ui.Run(Sub()
                       Dim d = Ui.Page("W2")
                       d.getElementById("prodname").value = "Trial oat biscuit"
                       d.getElementById("url").value = "http://www.example.com/oat"
                       d.getElementsByName("n")(0).value = "1850"
                       d.getElementsByName("n")(1).value = "9.5"
                       d.getElementsByName("k")(0).checked = True
                   End Sub)
            ' Index 3 adds the product with energy 1850, protein 9.5 and the first kind ticked.
            Confirm(3)
            ' the first input is nutrient nun(1) = 1 (En), the second nun(2) = 6 (Prot); kind 0 is Bread
            Assert.Equal(3L, CLng(Db(Dp, "select co from prods where prod=5 and name='Trial oat biscuit'")))
            Assert.Equal(9.5, CDbl(Db(Dp, "select amt from nuts where prod=5 and nut='Prot'")))
            Assert.Equal("Bread", Db(Dp, "select kind from kinds where prod=5"))
            ClickAndLoad("mnuKind", False)
            Ui.Run(Sub() Ui.Page("W2").getElementById("word").value = "oat bis")
            Ui.WaitFor(Function() Ui.Text("W2").Contains("Trial oat biscuit"))
            Ui.Run(Sub() Ui.Page("W2").getElementById("prod").selectedIndex = 0)
            ' Selecting the found product shows its stored energy and its kind, so the values were
            ' saved under prod 5.
            Ui.WaitFor(Function() Ui.Text("W2").Contains("1850") AndAlso Ui.Text("W2").Contains("Bread;"))
            ClickAndLoad("mnuEdprods", False)
            PickOnEditPage("Trial Foods Ltd", "Trial oat biscuit")
            Assert.Equal("9.5", Ui.Run(Function() Ui.Page("W2").getElementsByName("n")(1).value))
            Ui.Run(Sub() Ui.Page("W2").getElementById("prodname").value = "Trial oat cracker")
            Confirm(4)
            Assert.Equal(1L, CLng(Db(Dp, "select count(*) from prods where prod=5 and name='Trial oat cracker'")))
            PickOnEditPage("Trial Foods Ltd", "Trial oat cracker")
            Confirm(5)
            ' In the cross join, a pair counts when either side is product 5, so zero means
            ' neither prods nor nuts still holds it.
            Assert.Equal(0L, CLng(Db(Dp, "select count(*) from prods, nuts where prods.prod=5 or nuts.prod=5")))
            PickOnEditPage("Trial Foods Ltd")
            Confirm(2)
            Assert.Equal(0L, CLng(Db(Dp, "select count(*) from comps where co=3")))
            Assert.DoesNotContain("Trial Foods Ltd", Ui.Text("W2"))
            ' An empty joined string means no message appeared during the whole sequence of edits.
            Assert.Equal("", String.Join("|", Ui.Said.GetRange(said, Ui.Said.Count - said)))
        Finally
            Db(Dp, "delete from comps where co>2")
            Db(Dp, "delete from prods where prod>4")
            Db(Dp, "delete from nuts where prod>4")
            Db(Dp, "delete from kinds where prod>4")
        End Try
    End Sub

    ' Redefine nutrient ends the program (End) once the files are written, so the job runs in a
    ' second run of the test, in its own process with WD_CHILD set; this run checks what it wrote
    ' and puts the nutrient file and the spare slots back.
    Private Shared Sub RunInChild(ByVal test As String, ByVal check As Action)
        ' The nutrient file is saved as bytes, because the child process rewrites it in place.
        Dim saved = IO.File.ReadAllBytes(P & "/windiets.wdn")
        Try
            ' The -method filter runs only the named test, and the working directory is the folder
            ' that contains p.
            Dim start As New Diagnostics.ProcessStartInfo("mono", "xunit.console.exe Tests.dll -noshadow -noappdomain -method " & GetType(MaintenanceTests).FullName & "." & test) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = IO.Path.GetDirectoryName(P)}
            ' The variable tells the child run to take the branch that drives the program; the
            ' parent run skips it.
            start.EnvironmentVariables("WD_CHILD") = test
            Using child = Diagnostics.Process.Start(start)
                ' The child gets up to 180000 ms (3 minutes) and is killed after that.
                If Not child.WaitForExit(180000) Then child.Kill()
                Dim out = child.StandardOutput.ReadToEnd()
                ' The run must end with exit code 0 and without the runner's "Total:" summary; a
                ' summary would mean the test reached its end instead of the program ending the
                ' process.
                Assert.True(child.HasExited AndAlso child.ExitCode = 0 AndAlso Not out.Contains("Total:"), out)
            End Using
            check()
        Finally
            ' The saved bytes and the reset slots are restored even when the child or the checks
            ' fail, so later tests see unchanged data.
            IO.File.WriteAllBytes(P & "/windiets.wdn", saved)
            ' Rows from 47 up are the spare slots, and each is set back to an unused "Empty" with
            ' no unit and no decimals.
            Db(Wd, "update nuts set nutname='Empty', unit='', dec=0 where rowid>=47")
        End Try
    End Sub

    <Fact>
    Public Sub RedefineNutrientPutsAnExtraNutrientInAFreeSlot()
        If Environment.GetEnvironmentVariable("WD_CHILD") = "RedefineNutrientPutsAnExtraNutrientInAFreeSlot" Then
            ClickAndLoad("mnuRefine", False)
            ' Index 1 of foodch picks the extra nutrient that the check below expects as Lact.
            Ui.Run(Sub() Ui.Page("W2").getElementById("foodch").selectedIndex = 1)
            Ui.WaitFor(Function() CInt(Ui.Field("chosenfood")) = 1)
            ' The list is zero-based, so index 52 is slot 53.
            Ui.Run(Sub() Ui.Page("W2").getElementById("moveto").selectedIndex = 52)
            Ui.Click("Button2")
            Assert.Fail("the program did not end")
        End If
        RunInChild("RedefineNutrientPutsAnExtraNutrientInAFreeSlot",
            Sub()
                ' Lact (nutsextra 3) into the free slot 53 (the 7th "Empty"), whose nuts row takes its
                ' name: milk 4.7 g, Cheddar 0.1 g, salted butter (anum 3424) 0.06 g from extra; no value
                ' for wholemeal bread.
                Assert.Equal("53|g", Db(Wd, "select rowid || '|' || unit from nuts where nutname='Lact'"))
                ' Slot 47, the first spare, and slot 52, the slot just before the target, stay
                ' Empty, so only slot 53 was written.
                Assert.Equal("Empty|Empty", Db(Wd, "select group_concat(nutname, '|') from nuts where rowid in (47, 52)"))
                Assert.Equal(" 4.7", Wdn(3, 53))
                Assert.Equal(" 0.1", Wdn(4, 53))
                Assert.Equal(" 0.06", Wdn(3424, 53))
                ' Food 1 has no value for this nutrient, so its record is N with 0.
                Assert.Equal("N0", Wdn(1, 53))
            End Sub)
    End Sub

    ' With an Advanced find nutrient set, the page lists every UK and US food with a box for its
    ' value in that slot; Confirm renames the slot and flags the changed values C.
    <Fact>
    Public Sub RedefineNutrientRenamesTheAdvancedFindSlotAndTakesEachFoodsValue()
        If Environment.GetEnvironmentVariable("WD_CHILD") = "RedefineNutrientRenamesTheAdvancedFindSlotAndTakesEachFoodsValue" Then
            NewWorkspace()
            ' A research database is left open, as Open database leaves it.
            Dim research = Ui.TempDir() & "/research.mdb"
            ' The research database is a copy of the product file, so opening it does not change
            ' Dp.
            IO.File.Copy(Dp, research)
            Ui.Click("mnuOpendb", research)
            ' The first argument is the slot, 55, which the checks below read.
            FindTests.SetAdvancedFind(55, 0, "", "")
            ClickAndLoad("mnuRefine", False)
            ' The page has one box per food, with the food number as the id; food 10942 is listed,
            ' along with the foods named below.
            Assert.NotNull(Ui.Run(Function() Ui.Page("W2").getElementById("10942")))
            Assert.Contains("Bread, wholemeal", Ui.Text("W2"))
            Assert.Contains("Butter, salted", Ui.Text("W2"))
            Ui.Run(Sub()
                       Dim p As Object = Ui.Page("W2")
                       p.getElementById("nn").value = "Fib"
                       p.getElementById("uni").value = "g"
                       p.getElementById("dec").value = "1"
                       p.getElementById("3").value = "7.5"
                       p.getElementById("3424").value = "2"
                   End Sub)
            Ui.Click("Button2")
            Assert.Fail("the program did not end")
        End If
        RunInChild("RedefineNutrientRenamesTheAdvancedFindSlotAndTakesEachFoodsValue",
            Sub()
                ' Slot 55 takes the typed name, unit and decimals.
                Assert.Equal("Fib|g|1", Db(Wd, "select nutname || '|' || unit || '|' || dec from nuts where rowid=55"))
                Assert.Equal("Empty", Db(Wd, "select nutname from nuts where rowid=47"))
                Assert.Equal("C7.5", Wdn(3, 55))
                Assert.Equal("C2", Wdn(3424, 55))
                Assert.Equal("N0", Wdn(1, 55))
            End Sub)
    End Sub

    <Fact>
    Public Sub RedefineAsksForAPlaceAndRefusesTheFirst30Nutrients()
        ' With no workspace open the refusal shows no worksheet (and the program goes on).
        NewWorkspace()
        ' Closing the workspace tests the refusal path without a worksheet open.
        Ui.CloseWorkspace()
        ClickAndLoad("mnuRefine", False)
        Ui.Run(Sub() Ui.Page("W2").getElementById("foodch").selectedIndex = 0)
        Ui.WaitFor(Function() CInt(Ui.Field("chosenfood")) = 0)
        ' No target slot is chosen yet, so the click must be refused.
        Ui.Click("Button2")
        Assert.Equal("You need to indicate where the data are to go.", Ui.Said.Last())
        ' Index 5 is slot 6, within the first 30, which the program refuses to replace.
        Ui.Run(Sub() Ui.Page("W2").getElementById("moveto").selectedIndex = 5)
        Ui.Click("Button2")
        Assert.StartsWith("You can not replace this nutrient", Ui.Said.Last())
        ' No row has been renamed after the chosen food, so nothing was written.
        Assert.Equal(0L, CLng(Db(Wd, "select count(*) from nuts where nutname='Galac'")))
        ' Opened again, the page has both lists to choose from, even when it loads more slowly than
        ' a Timer1 tick (100 ms), as a real browser's does.
        Dim old = Ui.Run(Function() F.WebBrowser2.Document)
        ' The 200 ms sleep in the callback is twice the 100 ms tick, so the page loads after at
        ' least one tick has passed.
        Ui.ClickAndRead("mnuRefine", Function()
                                         Threading.Thread.Sleep(200)
                                         Return True
                                     End Function)
        Ui.WaitFor(Function() F.WebBrowser2.Document IsNot old)
        Assert.NotNull(Ui.Run(Function() Ui.Page("W2").getElementById("foodch")))
        Assert.NotNull(Ui.Run(Function() Ui.Page("W2").getElementById("moveto")))
    End Sub

    <Fact>
    Public Sub LocalToGlobalCopiesALocalFoodOnce()
        NewWorkspace()
        AddLocalFood("Trial stew", "400")
        ' The new global food is expected to be number n; for example, with 5 rows already in
        ' glob, n = 6, the message says code 20006 and the food is anum 10948.
        Dim n = CInt(Db(Wd, "select count(*) from glob")) + 1
        Try
            ClickAndLoad("mnuLocglob", False)
            Ui.WaitFor(Function() Ui.Text("W2").Contains("Trial stew"))
            Ui.Run(Sub() Ui.Page("W2").getElementById("foodch").selectedIndex = 0)
            Ui.Click("Button2")
            ' The code shown to the user is 20000 + n, while the stored anum is 10942 + n.
            Assert.Equal("Saved as code " & (20000 + n) & ".", Ui.Said.Last())
            Assert.Equal(CLng(10942 + n), CLng(Db(Wd, "select anum from glob where fname='Trial stew'")))
            Assert.Equal(" 400", Wdn(10942 + n, 1))
            Assert.Equal("N0", Wdn(10942 + n, 2))
            ' Confirming the same food a second time must not add a duplicate row.
            Ui.Click("Button2")
            Assert.Equal("You already have a global food with that name.", Ui.Said.Last())
        Finally
            ' The row is removed from windiets.mdb; the nutrient records written for it are not
            ' reset here.
            Db(Wd, "delete from glob where fname='Trial stew'")
        End Try
    End Sub

    <Fact>
    Public Sub AddFoodTableCopiesACountrysFoodsOrTheLocalFoods()
        NewWorkspace()
        AddLocalFood("Trial soup", "150")
        Try
            ' A country whose global.mdb can't be opened at Confirm adds nothing, says why, and
            ' leaves the dietetic products working.
            Dim n = Db(Wd, "select count(*) from glob")
            ClickAndLoad("mnufdtables", True)
            Ui.WaitFor(Function() Ui.Text("W1").Contains("India"))
            ' Moving global.mdb aside after the page has loaded makes opening it fail at Confirm
            ' rather than earlier.
            IO.File.Move(P & "/global.mdb", P & "/global.away")
            Ui.Run(Sub()
                       ' The first choice is cleared and the second, the country, is ticked.
                       Ui.Page("W1").getElementsByName("sel")(0).checked = False
                       Ui.Page("W1").getElementsByName("sel")(1).checked = True
                   End Sub)
            Ui.Click("Button2")
            ' The file is moved back at once, so the rest of the test and the Finally find it in
            ' place.
            IO.File.Move(P & "/global.away", P & "/global.mdb")
            Assert.Contains("global.mdb", Ui.Said.Last())
            ' The row count is compared as returned, and the same count means nothing was added.
            Assert.Equal(n, Db(Wd, "select count(*) from glob"))
            ClickAndLoad("mnuKind", False)
            ' The product kinds list still loads, so the failure did not break the dietetic
            ' products.
            Assert.True(Ui.Run(Function() Ui.Page("W2").getElementById("kind1").options.length > 0))
            ClickAndLoad("mnufdtables", True)
            Ui.WaitFor(Function() Ui.Text("W1").Contains("India"))
            Ui.Run(Sub()
                       Ui.Page("W1").getElementsByName("sel")(0).checked = False
                       Ui.Page("W1").getElementsByName("sel")(1).checked = True
                   End Sub)
            ClickAndLoad("Button2", True)
            ' IN Rice, raw, milled: 1443 kJ, 6.8 g protein, no saturates (global.sql)
            Dim rice = CInt(Db(Wd, "select anum from glob where fname='IN Rice, raw, milled'"))
            Assert.Equal(" 1443", Wdn(rice, 1))
            Assert.Equal(" 6.8", Wdn(rice, 6))
            Assert.Equal("N0", Wdn(rice, 3))
            ' Three foods from the country were added, each with the "IN " prefix.
            Assert.Equal(3L, CLng(Db(Wd, "select count(*) from glob where fname like 'IN %'")))
            ClickAndLoad("mnufdtables", True)
            ' The country has been added, so the page no longer offers it.
            Assert.DoesNotContain("India", Ui.Text("W1"))
            ' Confirming with the default choice copies the local foods, stored with a "+ "
            ' prefix.
            ClickAndLoad("Button2", True)
            Dim soup = CInt(Db(Wd, "select anum from glob where fname='+ Trial soup'"))
            Assert.Equal(" 150", Wdn(soup, 1))
        Finally
            ' If an assertion failed while the file was moved away, it is put back here.
            If IO.File.Exists(P & "/global.away") Then IO.File.Move(P & "/global.away", P & "/global.mdb")
            Db(Wd, "delete from glob where fname like 'IN %' or fname like '+ %'")
        End Try
    End Sub

    <Fact>
    Public Sub AddFoodTableWithNoWorkspaceLeavesTheNutrientFileReadable()
        NewWorkspace()
        Ui.CloseWorkspace()
        ClickAndLoad("mnufdtables", True)
        ' With no worksheet open, confirming is refused.
        Ui.Click("Button2")
        Assert.Equal("You must have a worksheet open.", Ui.Said.Last())
        ' The breads' iron (nutrient 14, 1.6 and 2.7 mg) comes from the nutrient file.
        NewWorkspace()
        ' Slot 14, iron, is read from the nutrient file by the Advanced find.
        FindTests.SetAdvancedFind(14, 0, "", "")
        Try
            Ui.Click("Fi4")
            ' Both bread values appearing shows that the nutrient file can still be read after the
            ' refused table add.
            Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "adfind" AndAlso Ui.Text("W1").Contains("Fe (mg) 1.6 2.7"))
        Finally
            ' Resetting to slot 0 keeps the Advanced find setting from carrying over into other
            ' tests.
            FindTests.SetAdvancedFind(0, 0, "", "")
        End Try
    End Sub
End Class
