Option Compare Text

Imports ADODB
Imports System.Math

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub WebBrowser2_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser2.DocumentCompleted
        ' The value of dowhat picks how the loaded page is filled.
        Select Case dowhat
            ' These pages are left exactly as loaded, and Button2 keeps whatever visibility it
            ' already had.
            Case "notes", "easy", "quiz"
            Case "notesplus"
                Button2.Visible = True
            Case "person", "cook", "label", "reportset", "addlocal", "findcomp", "addrda", _
                 "editrda2", "redefine", "localglobal", "sql2", "createdb", "putquest", _
                 "typequest", "questdata"
                Button2.Visible = True
                WebBrowser2.Document.DomDocument.body.innerHTML = an
            Case "adfindset"
                Button2.Visible = True
                WebBrowser2.Document.DomDocument.body.innerHTML = an
                WebBrowser2.Document.DomDocument.getElementById("n1").selectedIndex = n1
                WebBrowser2.Document.DomDocument.getElementById("n2").selectedIndex = n2
                ' Only positive values are written, so zero or a negative value leaves the field
                ' as the markup set it.
                If exch > 0 Then
                    WebBrowser2.Document.DomDocument.getElementById("exch").value = exch
                End If
                If fac > 0 Then
                    WebBrowser2.Document.DomDocument.getElementById("fac").value = fac
                End If
            Case "activity"
                Button2.Visible = True
                WebBrowser2.Document.DomDocument.open()
                WebBrowser2.Document.DomDocument.write(an)
                WebBrowser2.Document.DomDocument.close()
                cmd3.CommandText = "Select * From acts where " & _
                "diet=" & diet & " and day=" & day
                ' The Try discards the error ADO raises when rs3 is not open, such as on first
                ' use, so the query can always run next.
                Try
                    rs3.Close()
                Catch
                End Try
                rs3 = cmd3.Execute
                Do While Not rs3.EOF
                    ' Each row's mins value is a zero-based index into the page's SPAN elements. A
                    ' row with mins 3 writes its level into the fourth span.
                    WebBrowser2.Document.DomDocument.getElementsByTagName("SPAN")(rs3.Fields("mins").Value).innerHTML = rs3.Fields("level").Value
                    rs3.MoveNext()
                Loop
            Case "standard"
                ' Unlike the similar branches, this one leaves Button2's visibility unchanged.
                WebBrowser2.Document.DomDocument.open()
                WebBrowser2.Document.DomDocument.write(an)
                WebBrowser2.Document.DomDocument.close()
            Case "cusact", "editprods"
                Button2.Visible = True
                WebBrowser2.Document.DomDocument.open()
                WebBrowser2.Document.DomDocument.write(an)
                WebBrowser2.Document.DomDocument.close()
            Case "setup"
                Button2.Visible = True
                WebBrowser2.Document.DomDocument.body.innerHTML = an
                ' The select lists have ids 1 to 63. nun holds one-based positions and
                ' selectedIndex is zero-based, so nun(5) = 1 selects the first option of list 5.
                For a = 1 To 63
                    WebBrowser2.Document.DomDocument.getElementById(a).selectedIndex = nun(a) - 1
                Next
                ' numtab is one-based: numtab = 2 checks the second radio button named r.
                WebBrowser2.Document.DomDocument.getElementsByName("r")(numtab - 1).checked = True
            Case "fried"
                Button2.Visible = True
                WebBrowser2.Document.DomDocument.body.innerHTML = an
                WebBrowser2.Document.DomDocument.getElementById("fried").selectedIndex = -1
            Case "kinds"
                Button2.Visible = True
                WebBrowser2.Document.DomDocument.body.innerHTML = an
                WebBrowser2.Document.DomDocument.getElementById("kind1").selectedIndex = -1
                WebBrowser2.Document.DomDocument.getElementById("kind2").selectedIndex = -1
            Case Else
                WebBrowser2.Document.DomDocument.body.innerHTML = an
        End Select
        ' No query runs for reportset, so rs3 must already hold at least 14 rows from earlier;
        ' each row fills the a-th op1 and op2 lists.
        If dowhat = "reportset" Then
            rs3.MoveFirst()
            For a = 0 To 13
                ' lp values 60, 70, 80 and 90 map to options 0 to 3, so lp = 80 selects the third
                ' option. Any other value leaves that list as it is.
                Select Case rs3.Fields("lp").Value
                    Case 60
                        WebBrowser2.Document.DomDocument.getElementsByName("op1")(a).selectedIndex = 0
                    Case 70
                        WebBrowser2.Document.DomDocument.getElementsByName("op1")(a).selectedIndex = 1
                    Case 80
                        WebBrowser2.Document.DomDocument.getElementsByName("op1")(a).selectedIndex = 2
                    Case 90
                        WebBrowser2.Document.DomDocument.getElementsByName("op1")(a).selectedIndex = 3
                End Select
                ' rp is mapped the same way from 110 to 140, so rp = 130 selects index 2.
                Select Case rs3.Fields("rp").Value
                    Case 110
                        WebBrowser2.Document.DomDocument.getElementsByName("op2")(a).selectedIndex = 0
                    Case 120
                        WebBrowser2.Document.DomDocument.getElementsByName("op2")(a).selectedIndex = 1
                    Case 130
                        WebBrowser2.Document.DomDocument.getElementsByName("op2")(a).selectedIndex = 2
                    Case 140
                        WebBrowser2.Document.DomDocument.getElementsByName("op2")(a).selectedIndex = 3
                End Select
                rs3.MoveNext()
            Next
        End If
        ' Copy, print and save are turned on only for analysis. Every other page turns them off
        ' here, and the checks below turn some back on.
        If dowhat = "analysis" Then
            mnuCopy.Enabled = True
            mnuPrint.Enabled = True
            mnuSave.Enabled = True
            If mnuPersonadd.Checked And InStr(an, "CornSilk") > 0 Then
                cmd3.CommandText = "select * from person where diet=" & diet
                Try
                    rs3.Close()
                Catch
                End Try
                rs3 = cmd3.Execute
                ' With no person row for this diet, an and the page stay unchanged. Otherwise an
                ' is overwritten with the header table.
                If Not rs3.EOF Then
                    an = "<table><tr><td colspan=2>" & Now() & "</td></tr>" & _
                    "<tr><td>Name:</td><td>" & rs3.Fields("name").Value & "</td></tr>"
                    an = an & "<tr><td>Address:</td><td>" & _
                         rs3.Fields("address").Value & "</td></tr>"
                    an = an & "<tr><td>Age:</td><td>" & _
                         rs3.Fields("age").Value & "</td></tr>"
                    an = an & "<tr><td>Sex:</td><td>" & _
                         rs3.Fields("sex").Value & "</td></tr>"
                    an = an & "<tr><td>Weight:</td><td>" & _
                         rs3.Fields("wt").Value & " kg</td></tr>"
                    an = an & "<tr><td>Height:</td><td>" & _
                         rs3.Fields("ht").Value & " m</td></tr>"
                    an = an & "<tr><td>Comments:</td><td>" & _
                         rs3.Fields("comments").Value & "</td></tr></table>"
                    ' The table goes before the existing body, so the report appears below the
                    ' client details.
                    WebBrowser2.Document.DomDocument.body.innerHTML = an & WebBrowser2.Document.DomDocument.body.innerHTML
                End If
            End If
        Else
            mnuCopy.Enabled = False
            mnuPrint.Enabled = False
            mnuSave.Enabled = False
        End If
        ' Copy stays disabled for graph, since the Else branch above has already turned it off.
        If dowhat = "graph" Then
            mnuPrint.Enabled = True
            mnuSave.Enabled = True
        End If
        If dowhat = "report" Or dowhat = "sql2" Then
            mnuCopy.Enabled = True
            mnuPrint.Enabled = True
            mnuSave.Enabled = True
        End If
        ' TextBox1 takes focus after every page load, whatever the branch.
        TextBox1.Focus()
        Select Case dowhat
            Case "find", "findrecipe", "cook", "findperson", "fried", "kinds", "enterpass", _
                 "editlocal", "chooserda", "editrda", "redefine", "customday", "custommeal", _
                 "editprods", "videos"
                Timer1.Enabled = True
        End Select
    End Sub

End Class
