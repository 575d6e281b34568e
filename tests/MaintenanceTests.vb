' Issue 13: the Password menu: password, change password, downloads, dietetic product file,
' redefine nutrient, local to global and food tables. Each test undoes its changes to bin/p.
Imports System.Net
Imports System.Reflection

Public Class MaintenanceTests
    Private Shared ReadOnly P As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Project1.frmMain).Assembly.Location), "p")
    Private Shared ReadOnly Wd As String = P & "/windiets.mdb", Dp As String = P & "/dietprod.mdb"

    Public Sub New()
        Ui.Start()
        If Not Ui.Run(Function() F.mnuChpass.Enabled) Then TypePassword("windiets")
    End Sub

    ' Types into TextBox3 key by key, as the keyboard does (WM_CHAR), after clearing it.
    Private Shared Sub TypePassword(ByVal word As String)
        Ui.Run(Sub()
                   F.TextBox3.Text = ""
                   Dim wndProc = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
                   For Each ch In word
                       wndProc.Invoke(F.TextBox3, New Object() {Message.Create(F.TextBox3.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero)})
                   Next
               End Sub)
    End Sub

    ' Runs SQL on a database file through a fresh connection; gives the first value of a select.
    Private Shared Function Db(ByVal file As String, ByVal sql As String) As Object
        Dim cn As New ADODB.Connection
        cn.Open("Data Source=" & file)
        Try
            Dim rs = cn.Execute(sql)
            Return If(sql.StartsWith("select") AndAlso Not rs.EOF, rs.Fields(0).Value, Nothing)
        Finally
            cn.Close()
        End Try
    End Function

    ' Record (anum-1)*63 + nutrient of windiets.wdn as its warn character and value.
    Private Shared Function Wdn(ByVal anum As Integer, ByVal nutrient As Integer) As String
        Using s As New IO.FileStream(P & "/windiets.wdn", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim r(4) As Byte
            s.Seek(((anum - 1) * 63 + nutrient - 1) * 5L, IO.SeekOrigin.Begin)
            s.Read(r, 0, 5)
            Return ChrW(r(0)) & BitConverter.ToSingle(r, 1)
        End Using
    End Function

    Private Shared Sub NewWorkspace()
        Ui.Click("mnuNewwsp", Ui.TempDir() & "/w")
        Ui.WaitFor(Function() CStr(Ui.Field("dowhat")) = "list" AndAlso F.WebBrowser1.Visible)
    End Sub

    Private Shared Sub AddLocalFood(ByVal name As String, ByVal energy As String)
        Ui.Click("mnuAddlocal")
        Ui.WaitFor(Function() Ui.Text("W2").Contains("Enter food name"))
        Ui.Run(Sub()
                   Ui.Page("W2").getElementById("fdname").value = name
                   Ui.Page("W2").getElementsByName("n")(0).value = energy
               End Sub)
        Ui.Click("Button2")
        Ui.WaitFor(Function() F.WebBrowser1.Visible)
    End Sub

    ' Serves the files (path -> bytes) over HTTP on a free loopback port; 404 for anything else.
    ' (HttpListener fails under Mono here once AngleSharp has registered its code pages.)
    Private Shared Function Serve(ByVal files As Dictionary(Of String, Byte())) As Sockets.TcpListener
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim th As New Threading.Thread(Sub()
                                           Try
                                               Do
                                                   Using c = l.AcceptTcpClient(), s = c.GetStream()
                                                       Dim r As New IO.StreamReader(s)
                                                       Dim body As Byte() = Nothing, path = r.ReadLine().Split(" "c)(1)
                                                       Do While r.ReadLine() <> ""
                                                       Loop
                                                       Dim found = files.TryGetValue(path, body)
                                                       If Not found Then body = New Byte() {}
                                                       Dim head = System.Text.Encoding.ASCII.GetBytes(If(found, "HTTP/1.0 200 OK", "HTTP/1.0 404 Not Found") & vbCrLf & "Content-Length: " & body.Length & vbCrLf & vbCrLf)
                                                       s.Write(head, 0, head.Length)
                                                       s.Write(body, 0, body.Length)
                                                   End Using
                                               Loop
                                           Catch
                                           End Try
                                       End Sub) With {.IsBackground = True}
        th.Start()
        Return l
    End Function

    Private Shared Function Address(ByVal l As Sockets.TcpListener) As String
        Return "127.0.0.1:" & CType(l.LocalEndpoint, IPEndPoint).Port & "/"
    End Function

    ' A copy of a data file with some SQL applied, as bytes to serve.
    Private Shared Function Changed(ByVal file As String, ByVal sql As String) As Byte()
        Dim t = Ui.TempDir() & "/" & IO.Path.GetFileName(file)
        IO.File.Copy(file, t)
        Db(t, sql)
        Return IO.File.ReadAllBytes(t)
    End Function

    <Fact>
    Public Sub PasswordTurnsOnMenuAndChangePasswordMakesNewOneWork()
        Try
            Ui.Run(Sub() F.mnuChpass.Enabled = False)
            TypePassword("windiet")
            Assert.False(Ui.Run(Function() F.mnuChpass.Enabled))
            TypePassword("windiets")
            Assert.True(Ui.Run(Function() F.mnuChpass.Enabled And F.mnuUpdiet.Enabled And F.mnuEdprods.Enabled And F.mnuRefine.Enabled And F.mnuLocglob.Enabled And F.mnuDown.Enabled And F.mnufdtables.Enabled))
            Ui.Click("mnuChpass", "secret", "secrets")
            Assert.Equal("Sorry they were not the same.", Ui.Said.Last())
            Ui.Click("mnuChpass", "secret", "secret")
            ' s 115*2 + e 101*3 + c 99*4 + r 114*5 + e 101*6 + t 116*7
            Assert.Equal(2917L, CLng(Db(Wd, "select pass from pwd")))
            Ui.Run(Sub() F.mnuChpass.Enabled = False)
            TypePassword("windiets")
            Assert.False(Ui.Run(Function() F.mnuChpass.Enabled))
            TypePassword("secret")
            Assert.True(Ui.Run(Function() F.mnuChpass.Enabled))
        Finally
            Ui.Click("mnuChpass", "windiets", "windiets")
        End Try
        Assert.Equal(4793L, CLng(Db(Wd, "select pass from pwd")))
    End Sub

    <Fact>
    Public Sub DownloadsReplaceProductFileAndGlobalTables()
        Dim l = Serve(New Dictionary(Of String, Byte()) From {
            {"/dietprod.mdb", Changed(Dp, "insert into prods values (99, 'Served oat bar', '', 1)")},
            {"/global.mdb", Changed(P & "/global.mdb", "insert into countries values ('France', 'FR')")}})
        Try
            Ui.Click("mnuUpdiet", "Yes", Address(l) & "dietprod.mdb")
            Assert.StartsWith("You now have the latest version", Ui.Said.Last())
            Assert.False(IO.File.Exists(P & "/dietprodt.mdb"))
            NewWorkspace()
            Ui.Click("mnuKind")
            Ui.WaitFor(Function() Ui.Text("W2").Contains("This data are not guaranteed"))
            Ui.Run(Sub() Ui.Page("W2").getElementById("word").value = "oat")
            Ui.WaitFor(Function() Ui.Text("W2").Contains("Served oat bar"))
            Ui.Click("mnuDown", "Yes", Address(l) & "global.mdb")
            Assert.StartsWith("You now have the latest version", Ui.Said.Last())
            Ui.Click("mnufdtables")
            Ui.WaitFor(Function() Ui.Text("W1").Contains("France"))
        Finally
            l.Stop()
            Db(Dp, "delete from prods where prod=99")
            Db(P & "/global.mdb", "delete from countries where brief='FR'")
        End Try
    End Sub

    <Fact>
    Public Sub FailedDownloadSaysSoAndKeepsProductFile()
        Dim l = Serve(New Dictionary(Of String, Byte()))
        Try
            Ui.Click("mnuUpdiet", "Yes", Address(l) & "missing.mdb")
            Assert.Contains("404", Ui.Said.Last())
            Assert.False(IO.File.Exists(P & "/dietprodt.mdb"))
            Assert.Equal(4L, CLng(Db(Dp, "select count(*) from prods")))
            Ui.Click("mnuEdprods")
            Ui.WaitFor(Function() Ui.Text("W2").Contains("Sample Medical Foods"))
        Finally
            l.Stop()
        End Try
    End Sub
End Class
