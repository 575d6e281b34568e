' Stand-in for the WebBrowser control, which has no browser engine under Mono. A type declared
' in source wins over the framework's, so the designer's New System.Windows.Forms.WebBrowser and
' the WithEvents fields bind to this class. AngleSharp parses the page and keeps its DOM; this
' file adds the IE-style surface that the form calls late-bound (Document.DomDocument...).
' Page scripts are not run. The control paints the page's text, so a person sees each screen.
Option Strict On

Imports System.Dynamic
Imports System.Drawing.Printing
Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Text.RegularExpressions
Imports AngleSharp.Dom
Imports AngleSharp.Html.Dom
Imports AngleSharp.Html.Parser

Namespace Global.System.Windows.Forms

    Public Class WebBrowser
        Inherits Control

        Public Event Navigating As WebBrowserNavigatingEventHandler
        Public Event DocumentCompleted As WebBrowserDocumentCompletedEventHandler

        Private _document As PageDocument
        Private _pendingHtml As String
        Private _pendingUrl As Uri
        Private WithEvents _complete As New Timer With {.Interval = 1}
        Private _scroll As Integer
        Private ReadOnly _activeX As New ActiveXBrowser(Me)

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = SystemColors.Window
            _document = New PageDocument(Me, "<html><body></body></html>", New Uri("about:blank"))
        End Sub

        Public ReadOnly Property Document As PageDocument
            Get
                Return _document
            End Get
        End Property

        ''' <summary>
        ''' Url is read-only here and reports the page from the last completed navigation, whereas
        ''' the real control's Url can also be set, and setting it starts a navigation.
        ''' </summary>
        Public ReadOnly Property Url As Uri
            Get
                Return _document.Url
            End Get
        End Property

        ' Late-bound as in IE: ActiveXInstance.ExecWB(17/12/18, ...).
        Public ReadOnly Property ActiveXInstance As Object
            Get
                Return _activeX
            End Get
        End Property

        ' A rooted path (backslashes and a ?query allowed) or file: URL loads that file; any other
        ' address gives an empty page naming it. DocumentCompleted follows from the message loop.
        Public Sub Navigate(ByVal urlString As String)
            Dim address As String = If(urlString, "").Trim()
            Dim q As Integer = address.IndexOf("?"c)
            Dim query As String = If(q >= 0, address.Substring(q), "")
            Dim path As String = If(q >= 0, address.Substring(0, q), address)
            Dim file As String = Nothing
            Dim u As Uri = Nothing
            If path.StartsWith("file:", StringComparison.OrdinalIgnoreCase) AndAlso Uri.TryCreate(path, UriKind.Absolute, u) Then
                path = u.LocalPath
            End If
            If path.StartsWith("/") OrElse path.StartsWith("\") OrElse (path.Length > 1 AndAlso path(1) = ":"c) Then
                file = path.Replace("\"c, IO.Path.DirectorySeparatorChar).Replace("/"c, IO.Path.DirectorySeparatorChar)
                Try
                    u = New Uri(New Uri(file).AbsoluteUri & query)
                Catch ex As UriFormatException
                    u = Nothing
                End Try
            ElseIf Not Uri.TryCreate(address, UriKind.Absolute, u) Then
                Uri.TryCreate("http://" & address, UriKind.Absolute, u)
            End If
            Dim e As New WebBrowserNavigatingEventArgs(u, "")
            RaiseEvent Navigating(Me, e)
            If e.Cancel Then Return
            If file Is Nothing Then
                _pendingHtml = "<html><body><p>" & Net.WebUtility.HtmlEncode(address) & "</p></body></html>"
            ElseIf IO.File.Exists(file) Then
                _pendingHtml = Decode(IO.File.ReadAllBytes(file))
            Else
                _pendingHtml = "<html><body><p>The page cannot be found: " & Net.WebUtility.HtmlEncode(file) & "</p></body></html>"
            End If
            _pendingUrl = u
            _complete.Stop()
            _complete.Start()
        End Sub

        ''' <summary>
        ''' IE takes the page's encoding from its byte-order mark or meta charset; this stub ignores
        ''' any meta charset and only tries strict UTF-8, then falls back to code page 1252.
        ''' </summary>
        Private Shared Function Decode(ByVal bytes As Byte()) As String
            Try
                Return New UTF8Encoding(False, True).GetString(bytes).TrimStart(ChrW(&HFEFF))
            Catch ex As DecoderFallbackException
                Return Encoding.GetEncoding(1252).GetString(bytes)
            End Try
        End Function

        Private Sub Complete(ByVal sender As Object, ByVal e As EventArgs) Handles _complete.Tick
            _complete.Stop()
            _document = New PageDocument(Me, _pendingHtml, _pendingUrl)
            _scroll = 0
            Invalidate()
            RaiseEvent DocumentCompleted(Me, New WebBrowserDocumentCompletedEventArgs(_pendingUrl))
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then _complete.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Only the parsed page markup is written to the chosen file, whereas IE's own Save As
        ''' dialog can also save the page together with its linked files.
        ''' </summary>
        Public Sub ShowSaveAsDialog()
            Using dlg As New SaveFileDialog With {.Filter = "Web page (*.htm;*.html)|*.htm;*.html|All files (*.*)|*.*", .DefaultExt = "htm"}
                If dlg.ShowDialog(Me) = DialogResult.OK Then
                    IO.File.WriteAllText(dlg.FileName, _document.Dom.Html)
                End If
            End Using
        End Sub

        ''' <summary>
        ''' The preview shows the page's plain text in the control's font, split into pages by
        ''' measuring it, rather than IE's rendered page with its layout, images and headers.
        ''' </summary>
        Public Sub ShowPrintPreviewDialog()
            Dim rest As String = ""
            Using doc As New PrintDocument, dlg As New PrintPreviewDialog
                AddHandler doc.BeginPrint, Sub(s, e) rest = _document.Dom.Text
                AddHandler doc.PrintPage,
                    Sub(s, e)
                        Dim chars, lines As Integer
                        e.Graphics.MeasureString(rest, Font, e.MarginBounds.Size, StringFormat.GenericDefault, chars, lines)
                        e.Graphics.DrawString(rest.Substring(0, chars), Font, Brushes.Black, e.MarginBounds, StringFormat.GenericDefault)
                        rest = rest.Substring(chars)
                        e.HasMorePages = chars > 0 AndAlso rest.Length > 0
                    End Sub
                dlg.Document = doc
                dlg.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>
        ''' Only the page text is drawn, with no layout, images or links, and no scroll bar appears
        ''' (the real control shows scroll bars by default); scrolling happens only through the
        ''' mouse wheel.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using brush As New SolidBrush(ForeColor)
                e.Graphics.DrawString(_document.Dom.Text, Font, brush, New RectangleF(4, 4 - _scroll, Math.Max(1, ClientSize.Width - 8), 100000))
            End Using
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Focus()
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            _scroll = Math.Max(0, _scroll - (e.Delta \ 120) * 3 * Font.Height)
            Invalidate()
            MyBase.OnMouseWheel(e)
        End Sub

        ' What Document returns: DomDocument is the IE-style document, used late-bound.
        Public Class PageDocument
            Friend ReadOnly Dom As IeDocument
            Private ReadOnly _url As Uri

            Friend Sub New(ByVal owner As WebBrowser, ByVal html As String, ByVal url As Uri)
                Dom = New IeDocument(owner, html)
                _url = url
            End Sub

            Public ReadOnly Property DomDocument As Object
                Get
                    Return Dom
                End Get
            End Property

            Public ReadOnly Property Url As Uri
                Get
                    Return _url
                End Get
            End Property
        End Class

        ' ExecWB: 17 selects all, 12 copies the selected page text, 18 clears the selection.
        Public Class ActiveXBrowser
            Private ReadOnly _owner As WebBrowser
            Private _all As Boolean

            Friend Sub New(ByVal owner As WebBrowser)
                _owner = owner
            End Sub

            ''' <summary>
            ''' The cmdexecopt, pvaIn and pvaOut arguments are ignored here, although in IE they
            ''' control prompting and carry the command's input and output. Command IDs other than
            ''' 12, 17 and 18 do nothing, and select-all only sets a flag, so no highlighted
            ''' selection is drawn.
            ''' </summary>
            Public Sub ExecWB(ByVal cmdID As Integer, ByVal cmdexecopt As Integer, Optional ByRef pvaIn As Object = Nothing, Optional ByRef pvaOut As Object = Nothing)
                Select Case cmdID
                    Case 17 : _all = True
                    Case 18 : _all = False
                    Case 12
                        Dim text As String = _owner._document.Dom.Text
                        If _all AndAlso text <> "" Then Clipboard.SetText(text)
                End Select
            End Sub
        End Class

        ' The IE-style document. Unknown member names resolve to the first element of that name
        ' or id (document.f is the form named f).
        Public Class IeDocument
            Inherits DynamicObject

            Friend ReadOnly Owner As WebBrowser
            Friend Doc As IHtmlDocument
            Private _written As StringBuilder
            ' The first element of each id and name, in document order; built when first asked
            ' for and dropped when the page changes (a page with 10942 boxes is read box by box).
            Private _named As Dictionary(Of String, IElement)

            Friend Sub New(ByVal owner As WebBrowser, ByVal html As String)
                Me.Owner = owner
                Load(html)
            End Sub

            ' A drop-down list with no option marked selected shows its first option, as in IE.
            Private Sub Load(ByVal html As String)
                Doc = New HtmlParser().ParseDocument(html)
                Forget()
                SelectFirst(Doc.DocumentElement)
            End Sub

            Friend Shared Sub SelectFirst(ByVal root As IElement)
                For Each sel As IHtmlSelectElement In root.QuerySelectorAll("select").OfType(Of IHtmlSelectElement)()
                    If Not sel.IsMultiple AndAlso sel.Size <= 1 AndAlso sel.Options.Length > 0 AndAlso sel.SelectedIndex < 0 Then
                        sel.Options(0).IsSelected = True
                    End If
                Next
            End Sub

            Friend Function Wrap(ByVal e As IElement) As IeElement
                Return If(e Is Nothing, Nothing, New IeElement(Me, e))
            End Function

            Friend Function Find(ByVal e As IElement, ByVal name As String) As IElement
                For Each el As IElement In e.QuerySelectorAll("*")
                    If IsNamed(el, name) Then Return el
                Next
                Return Nothing
            End Function

            Private Shared Function IsNamed(ByVal el As IElement, ByVal name As String) As Boolean
                Return String.Equals(el.Id, name, StringComparison.OrdinalIgnoreCase) OrElse
                       String.Equals(el.GetAttribute("name"), name, StringComparison.OrdinalIgnoreCase)
            End Function

            Friend Sub Forget()
                _named = Nothing
            End Sub

            ' As in IE, an element whose name matches counts as well as one whose id matches.
            Public Function getElementById(ByVal id As Object) As IeElement
                If _named Is Nothing Then
                    _named = New Dictionary(Of String, IElement)(StringComparer.OrdinalIgnoreCase)
                    For Each el As IElement In Doc.DocumentElement.QuerySelectorAll("*")
                        For Each key As String In {el.Id, el.GetAttribute("name")}
                            If key IsNot Nothing AndAlso Not _named.ContainsKey(key) Then _named(key) = el
                        Next
                    Next
                End If
                Dim found As IElement = Nothing
                _named.TryGetValue(If(CStr(id), ""), found)
                Return Wrap(found)
            End Function

            Public Function All(ByVal name As Object) As IeElement
                Return getElementById(name)
            End Function

            Public Function getElementsByName(ByVal name As String) As IeList
                Return New IeList(Me, Doc.All.Where(Function(el) IsNamed(el, name)))
            End Function

            ''' <summary>
            ''' The list is a snapshot taken at the call, whereas IE returns a live collection. A
            ''' tag of "*" matches no element here, whereas in IE it returns every element.
            ''' </summary>
            Public Function getElementsByTagName(ByVal tag As String) As IeList
                Return New IeList(Me, Doc.All.Where(Function(el) String.Equals(el.LocalName, tag, StringComparison.OrdinalIgnoreCase)))
            End Function

            Public ReadOnly Property body As IeElement
                Get
                    Return Wrap(Doc.Body)
                End Get
            End Property

            Public Sub open()
                _written = New StringBuilder
                Load("")
                Owner.Invalidate()
            End Sub

            Public Sub write(ByVal text As Object)
                If _written Is Nothing Then open()
                _written.Append(CStr(text))
            End Sub

            Public Sub close()
                If _written Is Nothing Then Return
                Load(_written.ToString())
                _written = Nothing
                Owner.Invalidate()
            End Sub

            Public Overrides Function TryGetMember(ByVal binder As GetMemberBinder, ByRef result As Object) As Boolean
                result = Wrap(Find(Doc.DocumentElement, binder.Name))
                Return result IsNot Nothing
            End Function

            Friend ReadOnly Property Html As String
                Get
                    Return Doc.DocumentElement.OuterHtml
                End Get
            End Property

            ' The page as plain text: blocks and rows on their own lines, controls as [value].
            Friend ReadOnly Property Text As String
                Get
                    Dim sb As New StringBuilder
                    If Doc.Body IsNot Nothing Then AppendText(Doc.Body, sb)
                    ' Chr(1) and Chr(2) mark line and paragraph breaks; a run of them makes one break.
                    Dim s As String = Regex.Replace(sb.ToString(), "[ \t\n\x01\x02]*[\x01\x02][ \t\n\x01\x02]*",
                        Function(m) If(m.Value.Contains(ChrW(2)), vbLf & vbLf, New String(ChrW(10), Math.Max(1, m.Value.Count(Function(ch) ch = ChrW(10))))))
                    Return Regex.Replace(s, "[ \t]*\n[ \t]*", vbLf).Trim()
                End Get
            End Property

            Private Shared Sub AppendText(ByVal node As INode, ByVal sb As StringBuilder)
                For Each child As INode In node.ChildNodes
                    If child.NodeType = NodeType.Text Then
                        sb.Append(Regex.Replace(child.TextContent, "\s+", " "))
                        Continue For
                    End If
                    Dim el As IElement = TryCast(child, IElement)
                    If el Is Nothing Then Continue For
                    Dim style As String = If(el.GetAttribute("style"), "").Replace(" ", "").ToLowerInvariant()
                    If style.Contains("visibility:hidden") OrElse style.Contains("display:none") Then Continue For
                    Select Case el.LocalName
                        Case "script", "style", "head", "title"
                        Case "br" : sb.Append(vbLf)
                        Case "input"
                            Dim input As IHtmlInputElement = DirectCast(el, IHtmlInputElement)
                            Select Case input.Type
                                Case "hidden"
                                Case "checkbox", "radio" : sb.Append(If(input.IsChecked, "[x] ", "[ ] "))
                                Case Else : sb.Append("[" & input.Value & "] ")
                            End Select
                        Case "select"
                            Dim sel As IHtmlSelectElement = DirectCast(el, IHtmlSelectElement)
                            sb.Append("[" & If(sel.SelectedIndex >= 0, sel.Options(sel.SelectedIndex).Text, "") & "] ")
                        Case "textarea" : sb.Append("[" & DirectCast(el, IHtmlTextAreaElement).Value & "] ")
                        Case "td", "th"
                            AppendText(el, sb)
                            sb.Append("   ")
                        Case "div", "tr", "li", "form", "center", "dt", "dd", "caption"
                            sb.Append(ChrW(1))
                            AppendText(el, sb)
                            sb.Append(ChrW(1))
                        Case "p", "table", "ul", "ol", "h1", "h2", "h3", "h4", "h5", "h6", "hr", "blockquote", "pre"
                            sb.Append(ChrW(2))
                            AppendText(el, sb)
                            sb.Append(ChrW(2))
                        Case Else : AppendText(el, sb)
                    End Select
                Next
            End Sub
        End Class

        ' IE's element collection: item(i), the default index (i) and length.
        Public Class IeList
            Private ReadOnly _items As List(Of IElement)
            Private ReadOnly _doc As IeDocument

            Friend Sub New(ByVal doc As IeDocument, ByVal items As IEnumerable(Of IElement))
                _doc = doc
                _items = items.ToList()
            End Sub

            Default Public ReadOnly Property item(ByVal index As Object) As IeElement
                Get
                    ' IE's item also accepts an element name as a string, but here a non-numeric
                    ' string fails at the CInt conversion.
                    Dim i As Integer = CInt(index)
                    Return If(i >= 0 AndAlso i < _items.Count, _doc.Wrap(_items(i)), Nothing)
                End Get
            End Property

            Public ReadOnly Property length As Integer
                Get
                    Return _items.Count
                End Get
            End Property
        End Class

        ' An IE-style element. On a form, unknown member names resolve to its controls by name or id.
        Public Class IeElement
            Inherits DynamicObject

            Private ReadOnly _doc As IeDocument
            Private ReadOnly _el As IElement

            Friend Sub New(ByVal doc As IeDocument, ByVal el As IElement)
                _doc = doc
                _el = el
            End Sub

            Private Sub Changed()
                _doc.Owner.Invalidate()
            End Sub

            Public Property value As Object
                Get
                    If TypeOf _el Is IHtmlInputElement Then Return DirectCast(_el, IHtmlInputElement).Value
                    If TypeOf _el Is IHtmlTextAreaElement Then Return DirectCast(_el, IHtmlTextAreaElement).Value
                    If TypeOf _el Is IHtmlSelectElement Then Return DirectCast(_el, IHtmlSelectElement).Value
                    If TypeOf _el Is IHtmlOptionElement Then Return DirectCast(_el, IHtmlOptionElement).Value
                    Return If(_el.GetAttribute("value"), "")
                End Get
                Set(ByVal v As Object)
                    Dim s As String = If(v Is Nothing, "", CStr(v))
                    If TypeOf _el Is IHtmlInputElement Then
                        DirectCast(_el, IHtmlInputElement).Value = s
                    ElseIf TypeOf _el Is IHtmlTextAreaElement Then
                        DirectCast(_el, IHtmlTextAreaElement).Value = s
                    Else
                        ' On a select element this only writes a value attribute and leaves the
                        ' selected option unchanged, whereas in IE setting a select's value
                        ' selects the option with that value.
                        _el.SetAttribute("value", s)
                    End If
                    Changed()
                End Set
            End Property

            Public Property checked As Boolean
                Get
                    Dim input As IHtmlInputElement = TryCast(_el, IHtmlInputElement)
                    Return input IsNot Nothing AndAlso input.IsChecked
                End Get
                Set(ByVal v As Boolean)
                    Dim input As IHtmlInputElement = TryCast(_el, IHtmlInputElement)
                    If input IsNot Nothing Then input.IsChecked = v
                    Changed()
                End Set
            End Property

            Public Property selected As Boolean
                Get
                    Dim opt As IHtmlOptionElement = TryCast(_el, IHtmlOptionElement)
                    Return opt IsNot Nothing AndAlso opt.IsSelected
                End Get
                Set(ByVal v As Boolean)
                    Dim opt As IHtmlOptionElement = TryCast(_el, IHtmlOptionElement)
                    If opt IsNot Nothing Then opt.IsSelected = v
                    Changed()
                End Set
            End Property

            ' -1 (or an index out of range) leaves no option selected.
            Public Property selectedIndex As Integer
                Get
                    Dim sel As IHtmlSelectElement = TryCast(_el, IHtmlSelectElement)
                    Return If(sel Is Nothing, -1, sel.SelectedIndex)
                End Get
                Set(ByVal v As Integer)
                    Dim sel As IHtmlSelectElement = TryCast(_el, IHtmlSelectElement)
                    If sel Is Nothing Then Return
                    For i As Integer = 0 To sel.Options.Length - 1
                        sel.Options(i).IsSelected = (i = v)
                    Next
                    Changed()
                End Set
            End Property

            Public ReadOnly Property options As IeList
                Get
                    Dim sel As IHtmlSelectElement = TryCast(_el, IHtmlSelectElement)
                    Return New IeList(_doc, If(sel Is Nothing, New List(Of IElement), sel.Options.Cast(Of IElement)()))
                End Get
            End Property

            Public Function item(ByVal index As Object) As IeElement
                Return options(index)
            End Function

            ''' <summary>
            ''' length and item go through options, so on a form they give 0 and Nothing, whereas in
            ''' IE a form's length and item count and return its controls.
            ''' </summary>
            Public ReadOnly Property length As Integer
                Get
                    Return options.length
                End Get
            End Property

            Public ReadOnly Property text As String
                Get
                    Dim opt As IHtmlOptionElement = TryCast(_el, IHtmlOptionElement)
                    Return If(opt Is Nothing, _el.TextContent, opt.Text)
                End Get
            End Property

            Public Property innerHTML As Object
                Get
                    Return _el.InnerHtml
                End Get
                Set(ByVal v As Object)
                    _el.InnerHtml = If(v Is Nothing, "", CStr(v))
                    _doc.Forget()
                    IeDocument.SelectFirst(_el)
                    Changed()
                End Set
            End Property

            ''' <summary>
            ''' TextContent also includes script and style text and adds no line breaks for br or
            ''' block elements, unlike IE's innerText; IE also lets innerText be set, but here it is
            ''' read-only.
            ''' </summary>
            Public ReadOnly Property innerText As String
                Get
                    Return _el.TextContent
                End Get
            End Property

            ''' <summary>
            ''' In IE an element's id can be set; here it is read-only, and a missing id reads as an
            ''' empty string.
            ''' </summary>
            Public ReadOnly Property id As String
                Get
                    Return If(_el.Id, "")
                End Get
            End Property

            Public ReadOnly Property style As IeStyle
                Get
                    Return New IeStyle(Me)
                End Get
            End Property

            Public Overrides Function TryGetMember(ByVal binder As GetMemberBinder, ByRef result As Object) As Boolean
                result = If(_el.LocalName = "form", _doc.Wrap(_doc.Find(_el, binder.Name)), Nothing)
                Return result IsNot Nothing
            End Function

            ' Reads and writes one property of the style attribute.
            Friend Property StyleOf(ByVal name As String) As String
                Get
                    For Each part As String In If(_el.GetAttribute("style"), "").Split(";"c)
                        Dim colon As Integer = part.IndexOf(":"c)
                        If colon > 0 AndAlso String.Equals(part.Substring(0, colon).Trim(), name, StringComparison.OrdinalIgnoreCase) Then
                            Return part.Substring(colon + 1).Trim()
                        End If
                    Next
                    Return ""
                End Get
                Set(ByVal v As String)
                    Dim parts As New List(Of String)
                    For Each part As String In If(_el.GetAttribute("style"), "").Split(";"c)
                        Dim colon As Integer = part.IndexOf(":"c)
                        If part.Trim() <> "" AndAlso Not (colon > 0 AndAlso String.Equals(part.Substring(0, colon).Trim(), name, StringComparison.OrdinalIgnoreCase)) Then parts.Add(part.Trim())
                    Next
                    If v <> "" Then parts.Add(name & ": " & v)
                    _el.SetAttribute("style", String.Join("; ", parts))
                    Changed()
                End Set
            End Property
        End Class

        Public Class IeStyle
            Private ReadOnly _el As IeElement

            Friend Sub New(ByVal el As IeElement)
                _el = el
            End Sub

            Public Property height As Object
                Get
                    Return _el.StyleOf("height")
                End Get
                Set(ByVal v As Object)
                    _el.StyleOf("height") = CStr(v)
                End Set
            End Property

            Public Property visibility As Object
                Get
                    Return _el.StyleOf("visibility")
                End Get
                Set(ByVal v As Object)
                    _el.StyleOf("visibility") = CStr(v)
                End Set
            End Property

            Public Property backgroundColor As Object
                Get
                    Return _el.StyleOf("background-color")
                End Get
                Set(ByVal v As Object)
                    _el.StyleOf("background-color") = CStr(v)
                End Set
            End Property
        End Class

    End Class

End Namespace
