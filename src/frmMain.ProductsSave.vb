Option Compare Text

Imports ADODB

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
	
	
    ''' <summary>
    ''' Applies whichever actions are ticked in the "what" radio group of the form shown in
    ''' WebBrowser2 to the comps, prods, nuts and kinds tables through cn5: add, change or delete a
    ''' company, or add, change or delete a product. Each of the six options is tested on its own,
    ''' and every branch reuses the shared recordset rs5, closing it first in case an earlier call
    ''' left it open. Products point to their company through co, while nutrient and kind rows point
    ''' to their product through prod, so deletes also remove the dependent rows. New keys are one
    ''' more than the current maximum. Each branch that succeeds calls doedprods; most failures only
    ''' show a generic message box.
    ''' </summary>
    Private Sub doeditprods()
        Dim co, prod As Integer
        Dim prodids() As Integer
        If WebBrowser2.Document.DomDocument.getElementsByName("what")(0).checked = True Then 'add comp
            Try
                rs5.Close()
            Catch
            End Try
            rs5.Open("select max(co) from comps", cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Try
                ' On an empty table max returns null, so adding 1 fails and the Catch starts
                ' numbering at 1; for example, a maximum of 7 gives co = 8.
                co = rs5.Fields(0).Value + 1
            Catch
                co = 1
            End Try
            rs5.Close()
            rs5.Open("select * from comps", cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            rs5.AddNew()
            rs5.Fields("co").Value = co
            rs5.Fields("comp").Value = apostrophe(WebBrowser2.Document.DomDocument.getElementById("conam").value)
            rs5.Fields("address").Value = apostrophe(WebBrowser2.Document.DomDocument.getElementById("addr").value)
            ' The update date is optional here. A blank or invalid value is dropped silently and
            ' the row is still saved.
            Try
                rs5.Fields("datup").Value = WebBrowser2.Document.DomDocument.getElementById("dat").value
            Catch

            End Try
            rs5.Update()
            doedprods()
        End If
        If WebBrowser2.Document.DomDocument.getElementsByName("what")(1).checked = True Then 'change comp
            Try
                rs5.Close()
            Catch
            End Try
            ' The company is matched by the visible text of the selected option, with single
            ' quotes doubled so they fit the SQL literal. If nothing matches, rs5 is at EOF, the
            ' field writes below throw, and the user sees the error message.
            rs5.Open("select * from comps where comp='" & Replace(WebBrowser2.Document.DomDocument.getElementById("comp").options(WebBrowser2.Document.DomDocument.getElementById("comp").selectedIndex).text, "'", "''") & "'", cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Try
                rs5.Fields("address").Value = apostrophe(WebBrowser2.Document.DomDocument.getElementById("addr").value)
                rs5.Fields("datup").Value = WebBrowser2.Document.DomDocument.getElementById("dat").value
                rs5.Update()
                doedprods()
            Catch
                MsgBox("There was an error.")
            End Try
        End If
        If WebBrowser2.Document.DomDocument.getElementsByName("what")(2).checked = True Then 'delete comp
            Try
                rs5.Close()
            Catch
            End Try
            rs5.Open("select * from comps where comp='" & Replace(WebBrowser2.Document.DomDocument.getElementById("comp").options(WebBrowser2.Document.DomDocument.getElementById("comp").selectedIndex).text, "'", "''") & "'", cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Try
                ' The key is read before Delete, because the row and its co are gone once it has
                ' been deleted.
                co = rs5.Fields("co").Value
                rs5.Delete()
                rs5.Close()
                ' The product ids must be collected before the prods rows are deleted, because
                ' nuts and kinds rows are keyed by prod and not by co.
                rs5.Open("select * from prods where co=" & co, cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Try
                    ' If the company has no products, MoveLast raises an error and the inner Catch
                    ' skips the cleanup, which has nothing to remove; the company delete has
                    ' already happened.
                    rs5.MoveLast()
                    ' The array is filled from index 1, so slot 0 is never used. The UBound test
                    ' keeps the loop from writing past the array if more rows are read than were
                    ' counted.
                    ReDim prodids(rs5.RecordCount)
                    rs5.MoveFirst()
                    n = 1
                    Do While Not rs5.EOF And n <= UBound(prodids)
                        prodids(n) = rs5.Fields("prod").Value
                        n += 1
                        rs5.MoveNext()
                    Loop
                    rs5.Close()
                    cn5.Execute("delete * from prods where co=" & co)
                    ' After the loop, n is one past the last filled slot, so n - 1 is the number
                    ' of product ids stored.
                    For a = 1 To n - 1
                        cn5.Execute("delete * from nuts where prod=" & prodids(a))
                        cn5.Execute("delete * from kinds where prod=" & prodids(a))
                    Next
                Catch
                End Try
                doedprods()
            Catch
                MsgBox("There was an error.")
            End Try
        End If
        If WebBrowser2.Document.DomDocument.getElementsByName("what")(3).checked = True Then 'add prod
            Try
                rs5.Close()
            Catch
            End Try
            rs5.Open("select * from comps where comp='" & Replace(WebBrowser2.Document.DomDocument.getElementById("comp").options(WebBrowser2.Document.DomDocument.getElementById("comp").selectedIndex).text, "'", "''") & "'", cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
            Try
                ' The new product takes the co of the company chosen in the dropdown. An unmatched
                ' name throws here, and no product row is written.
                co = rs5.Fields("co").Value
                rs5.Close()
                rs5.Open("select max(prod) from prods", cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                Try
                    prod = rs5.Fields(0).Value + 1
                Catch
                    prod = 1
                End Try
                rs5.Close()
                rs5.Open("select * from prods", cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                rs5.AddNew()
                rs5.Fields("prod").Value = prod
                rs5.Fields("name").Value = apostrophe(WebBrowser2.Document.DomDocument.getElementById("prodname").value)
                rs5.Fields("url").Value = apostrophe(WebBrowser2.Document.DomDocument.getElementById("url").value)
                rs5.Fields("co").Value = co
                rs5.Update()
                rs5.Close()
                rs5.Open("select * from nuts", cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                ' The form must hold 42 inputs named "n" in a fixed order. Input a-1 is stored
                ' under the nutrient name from nn(nun(a)), and blank inputs add no row.
                For a = 1 To 42
                    If WebBrowser2.Document.DomDocument.getElementsByName("n")(a - 1).value <> "" Then
                        rs5.AddNew()
                        rs5.Fields("prod").Value = prod
                        rs5.Fields("nut").Value = RTrim(nn(nun(a)))
                        ' Val reads the leading number in the text, so "12.5g" is stored as 12.5
                        ' and text that does not start with a number is stored as 0.
                        rs5.Fields("amt").Value = Val(WebBrowser2.Document.DomDocument.getElementsByName("n")(a - 1).value)
                        rs5.Update()
                    End If
                Next
                rs5.Close()
                rs5.Open("select * from kinds", cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                ' The loop walks the "k" checkboxes by index until indexing past the last one
                ' throws, and that exception is the only way out. The kind's name is taken from
                ' the span at the same index, so the page must list its spans in the same order as
                ' its checkboxes, with no other spans before them.
                n = 0
                Do
                    Try
                        If WebBrowser2.Document.DomDocument.getElementsByName("k")(n).checked = True Then
                            rs5.AddNew()
                            rs5.Fields("kind").Value = WebBrowser2.Document.DomDocument.getElementsByTagName("span")(n).innerHTML
                            rs5.Fields("prod").Value = prod
                            rs5.Update()
                        End If
                        n += 1
                    Catch
                        Exit Do
                    End Try
                Loop
                doedprods()
            Catch
                MsgBox("There was an error.")
            End Try
        End If
        If WebBrowser2.Document.DomDocument.getElementsByName("what")(4).checked = True Then 'change prod
            Try
                rs5.Close()
            Catch
            End Try
            Try
                ' The product is found by its current name in the "name" dropdown, and then
                ' renamed from the "prodname" box. Only the first product with that name is
                ' changed.
                rs5.Open("select * from prods where name='" & Replace(WebBrowser2.Document.DomDocument.getElementById("name").options(WebBrowser2.Document.DomDocument.getElementById("name").selectedIndex).text, "'", "''") & "'", cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                prod = rs5.Fields("prod").Value
                rs5.Fields("name").Value = apostrophe(WebBrowser2.Document.DomDocument.getElementById("prodname").value)
                rs5.Fields("url").Value = apostrophe(WebBrowser2.Document.DomDocument.getElementById("url").value)
                rs5.Update()
                rs5.Close()
                ' Nutrient amounts are replaced as a whole: the old rows are deleted and rebuilt
                ' from the form, so clearing an input removes that amount.
                cn5.Execute("delete * from nuts where prod=" & prod)
                rs5.Open("select * from nuts", cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                For a = 1 To 42
                    If WebBrowser2.Document.DomDocument.getElementsByName("n")(a - 1).value <> "" Then
                        rs5.AddNew()
                        rs5.Fields("prod").Value = prod
                        rs5.Fields("nut").Value = RTrim(nn(nun(a)))
                        rs5.Fields("amt").Value = Val(WebBrowser2.Document.DomDocument.getElementsByName("n")(a - 1).value)
                        rs5.Update()
                    End If
                Next
                rs5.Close()
                ' Kinds are replaced the same way, so unticking a box removes that kind from the
                ' product.
                cn5.Execute("delete * from kinds where prod=" & prod)
                rs5.Open("select * from kinds", cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                n = 0
                Do
                    Try
                        If WebBrowser2.Document.DomDocument.getElementsByName("k")(n).checked = True Then
                            rs5.AddNew()
                            rs5.Fields("kind").Value = WebBrowser2.Document.DomDocument.getElementsByTagName("span")(n).innerHTML
                            rs5.Fields("prod").Value = prod
                            rs5.Update()
                        End If
                        n += 1
                    Catch
                        Exit Do
                    End Try
                Loop
                doedprods()
            Catch
                MsgBox("There was an error.")
            End Try
        End If
        If WebBrowser2.Document.DomDocument.getElementsByName("what")(5).checked = True Then 'delete prod
            Try
                rs5.Close()
            Catch
            End Try
            Try
                rs5.Open("select * from prods where name='" & Replace(WebBrowser2.Document.DomDocument.getElementById("name").options(WebBrowser2.Document.DomDocument.getElementById("name").selectedIndex).text, "'", "''") & "'", cn5, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                ' The prod key is read before Delete so the matching nuts and kinds rows can be
                ' removed afterward.
                prod = rs5.Fields("prod").Value
                rs5.Delete()
                rs5.Close()
                cn5.Execute("delete * from nuts where prod=" & prod)
                cn5.Execute("delete * from kinds where prod=" & prod)
                doedprods()
            Catch
                MsgBox("There was an error.")
            End Try
        End If
    End Sub

End Class
