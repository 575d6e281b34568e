' Stand-in for the help videos (easy.exe ... research.exe), which are not available. Help > Videos
' runs <program folder>\<name>.exe through Shell and waits; this program, copied under each name,
' says which video it stands for (from its own file name) and ends when the message is closed,
' or by itself after a few seconds, as a short video would.
Imports System.Windows.Forms

Namespace Videos
    Module StandIn
        Sub Main()
            ' Shell may pass "<folder>\<name>.exe" even on Linux, so both separators count.
            Dim name As String = Environment.GetCommandLineArgs()(0).Replace("\"c, "/"c)
            name = IO.Path.GetFileNameWithoutExtension(name.Substring(name.LastIndexOf("/"c) + 1))
            Dim title As String
            Select Case name.ToLowerInvariant()
                Case "easy" : title = "Simple healthy and unhealthy foods"
                Case "enter" : title = "How to find foods and enter weights"
                Case "reciplab" : title = "Create a recipe and food label"
                Case "personact" : title = "Personal details, analysis and activities"
                Case "extrafoods" : title = "Local, fried and dietetic foods"
                Case "advfind" : title = "Advanced menu settings"
                Case "peopcus" : title = "Adding people and custom workspaces"
                Case "research" : title = "Introduction to research functions"
                Case Else : title = "unknown video"
            End Select
            Dim text As String = "Stand-in for the video " & name & " (" & title & "). The video itself is not included."
            Console.WriteLine(text)
            Try
                Dim ends As New Timer With {.Interval = 3000}
                AddHandler ends.Tick, Sub() Application.OpenForms(0).Close()
                ends.Start()
                MessageBox.Show(text, "WinDiets video")
            Catch
                ' No display: the printed line is all.
            End Try
        End Sub
    End Module
End Namespace
