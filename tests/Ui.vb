' Test helper: starts the program through its own Main on a UI thread, runs a user's steps on
' that thread, and answers the modal dialogs (message, input and file boxes) from a timer.
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Ui
    Public F As Project1.frmMain
    ' What the next dialogs are answered with, in order: Yes or No for a message box, the text
    ' typed into an input box, the file name chosen in a file box. An empty queue answers OK.
    Public ReadOnly Replies As New Queue(Of String)
    ' The text of each message or input box that was answered.
    Public ReadOnly Said As New List(Of String)
    Private answering As Windows.Forms.Timer
    ' The text of the first page the program showed.
    Public StartPage As String

    Public Sub Start()
        If F IsNot Nothing Then Return
        Dim t As New Thread(Sub() Project1.frmMain.Main())
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        Dim until As Date = Now.AddSeconds(60)
        Do While F Is Nothing
            If Now > until Then Throw New TimeoutException("the form did not open")
            Thread.Sleep(100)
            For Each form As Form In Application.OpenForms
                If TypeOf form Is Project1.frmMain AndAlso form.IsHandleCreated AndAlso form.Visible Then F = form : GC.SuppressFinalize(form)
            Next
        Loop
        Run(Sub()
                answering = New Windows.Forms.Timer With {.Interval = 100}
                AddHandler answering.Tick, AddressOf Answer
                answering.Start()
            End Sub)
        WaitFor(Function() Text("W2").Contains("Welcome"))
        StartPage = Text("W2")
    End Sub

    Public Sub Run(ByVal steps As Action)
        F.Invoke(steps)
    End Sub

    Public Function Run(Of T)(ByVal steps As Func(Of T)) As T
        Return F.Invoke(steps)
    End Function

    ' A user's click on a menu item, a button or a control given by its field name.
    Public Sub Click(ByVal name As String, ParamArray answers() As String)
        ClickAndRead(name, Function() True, answers)
    End Sub

    ' Clicks as a user can: the item, each menu above it, or the control, enabled and shown. Gives
    ' what read finds at once after the click, before any page of the click has loaded.
    Public Function ClickAndRead(Of T)(ByVal name As String, ByVal read As Func(Of T), ParamArray answers() As String) As T
        For Each a In answers
            Replies.Enqueue(a)
        Next
        Return Run(Function()
                       Dim item As Object = Field(name), up As Object = item
                       Do While TypeOf up Is MenuItem OrElse TypeOf up Is Control
                           If Not up.Enabled OrElse Not up.Visible Then Throw New InvalidOperationException(name & " can't be clicked: " & up.Text & " is disabled or hidden")
                           up = If(TypeOf up Is MenuItem, up.Parent, Nothing)
                       Loop
                       item.PerformClick()
                       Return read()
                   End Function)
    End Function

    ' Waits until the condition holds on the UI thread, letting the timers and page loads run.
    Public Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 15)
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until Run(condition)
            If Now > until Then Throw New TimeoutException("waited in vain; page: " & Text("W1") & " | " & Text("W2"))
            Thread.Sleep(100)
        Loop
        Thread.Sleep(50)
    End Sub

    ' The page in WebBrowser1 (W1) or WebBrowser2 (W2), as the program's code reads it.
    Public Function Page(ByVal which As String) As Object
        Return If(which = "W1", F.WebBrowser1, F.WebBrowser2).Document.DomDocument
    End Function

    Public Function Text(ByVal which As String) As String
        Return Run(Function()
                       Dim b As Object = If(which = "W1", F.WebBrowser1, F.WebBrowser2)
                       If b.Document Is Nothing Then Return ""
                       Return CStr(b.Document.DomDocument.body.innerText)
                   End Function)
    End Function

    Public Function Field(ByVal name As String) As Object
        Dim t As Type = GetType(Project1.frmMain)
        Dim fi As FieldInfo = t.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase)
        If fi IsNot Nothing Then Return fi.GetValue(F)
        fi = t.GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.IgnoreCase)
        If fi IsNot Nothing Then Return fi.GetValue(F)
        Return t.GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase).GetValue(F)
    End Function

    ' Runs SQL on a database file through its own connection; a select gives its first value.
    Public Function Db(ByVal file As String, ByVal sql As String) As Object
        Dim cn As New ADODB.Connection
        cn.Open("Data Source=" & file)
        Try
            Dim rs = cn.Execute(sql)
            Return If(sql.StartsWith("select") AndAlso Not rs.EOF, rs.Fields(0).Value, Nothing)
        Finally
            cn.Close()
        End Try
    End Function

    ' Clicks and waits for the page the click loads into WebBrowser2; gives its text.
    Public Function Show(ByVal name As String, ParamArray answers() As String) As String
        Dim old As Object = Run(Function() F.WebBrowser2.Document)
        Click(name, answers)
        WaitFor(Function() F.WebBrowser2.Document IsNot old)
        Return Text("W2")
    End Function

    ' Find a person: choosing the first person loads the DRVs of the person's group.
    Public Sub FindPerson()
        Dim old As Object = Run(Function() F.WebBrowser2.Document)
        Click("mnuFindpers")
        WaitFor(Function() F.WebBrowser2.Document IsNot old AndAlso Page("W2").getElementById("foodch") IsNot Nothing AndAlso F.Timer1.Enabled)
        Run(Sub() Page("W2").f.foodch.selectedIndex = 0)
        WaitFor(Function() CStr(Field("dowhat")) = "list")
    End Sub

    ' No workspace open, as when the program starts (no menu closes one).
    Public Sub CloseWorkspace()
        Run(Sub()
                Field("cn2").Close()
                Field("cn3").Close()
            End Sub)
    End Sub

    ' A fresh folder for a test's files.
    Public Function TempDir() As String
        Dim d As String = IO.Path.Combine(IO.Path.GetTempPath(), "wdtest" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(d)
        Return d
    End Function

    ' The box opened last is answered first.
    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For i = Application.OpenForms.Count - 1 To 0 Step -1
            Dim form As Form = Application.OpenForms(i)
            If form Is F OrElse Not form.Visible OrElse Not form.Modal Then Continue For
            Dim reply As String = If(Replies.Count > 0, Replies.Dequeue(), Nothing)
            Dim boxes As New List(Of Control)
            Collect(form, boxes)
            Dim typed As TextBoxBase = Nothing, named As ComboBox = Nothing
            Dim words As String = ""
            For Each c In boxes
                If TypeOf c Is TextBoxBase AndAlso typed Is Nothing AndAlso c.Visible Then typed = c
                If TypeOf c Is ComboBox AndAlso form.GetType().Name = "DialogForm" AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then named = c
                If TypeOf c Is Label Then words &= c.Text & " "
            Next
            If form.GetType().Name = "MessageBoxForm" Then words = CStr(form.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form))
            Said.Add(words.Trim())
            GC.SuppressFinalize(form)
            If named IsNot Nothing Then
                named.Text = reply
                ' Clicked after this tick, so that the timer can answer the box the dialog may
                ' ask (a file to replace).
                For Each c In boxes
                    If TypeOf c Is Button AndAlso (c.Text = "Save" OrElse c.Text = "Open" OrElse c.Text = "OK") Then form.BeginInvoke(New Action(AddressOf CType(c, Button).PerformClick)) : Exit For
                Next
            ElseIf typed IsNot Nothing AndAlso form.GetType().Name <> "MessageBoxForm" Then
                If reply Is Nothing Then
                    form.DialogResult = DialogResult.Cancel
                Else
                    typed.Text = reply
                    form.DialogResult = DialogResult.OK
                End If
            ElseIf reply = "No" Then
                form.DialogResult = DialogResult.No
            ElseIf reply = "Yes" Then
                form.DialogResult = DialogResult.Yes
            Else
                form.DialogResult = DialogResult.OK
            End If
            Exit For
        Next
    End Sub

    Private Sub Collect(ByVal parent As Control, ByVal found As List(Of Control))
        For Each c As Control In parent.Controls
            found.Add(c)
            Collect(c, found)
        Next
    End Sub
End Module
