' Stand-in for CefSharp (a renderer that runs only on Windows), written from the program's callers.
' A Page is one loaded document read into a plain tree of elements and text. It is the store the
' scripts work on: elements are found by id and keep their content, value, checked and shown state
' (each starts from the page's HTML: its text, value attribute, checked or selected attribute, and
' whether its style has display:none, or it has a class the pages' Bootstrap stylesheet hides until
' shown: "hide" or "modal"). No CSS is applied and nothing is laid out; VisibleText gives the text
' that is shown, one block per line, for painting.
Namespace CefSharp

    Friend Class Node
        ''' <summary>Lower-case tag name of an element; Nothing for a run of text.</summary>
        Public Tag As String
        ''' <summary>The text of a text node, as written in HTML (entities not decoded).</summary>
        Public Text As String
        ''' <summary>Attribute values as written in HTML (entities not decoded).</summary>
        Public ReadOnly Attributes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Children As New List(Of Node)
        Public Parent As Node
        Public Hidden As Boolean
        Public Checked As Boolean
        Public Selected As Boolean
        ''' <summary>A select whose value was set to one no option has.</summary>
        Public NoneSelected As Boolean
        ''' <summary>The value set by a script; Nothing until then.</summary>
        Public Value As String

        Public Function Attr(name As String) As String
            Dim v As String = Nothing
            If Attributes.TryGetValue(name, v) Then Return WebUtility.HtmlDecode(v)
            Return Nothing
        End Function
    End Class

    Friend Class Page
        Private Shared ReadOnly VoidTags As New HashSet(Of String) From {"area", "base", "br", "col", "embed", "hr", "img", "input", "link", "meta", "param", "source", "track", "wbr"}
        Private Shared ReadOnly RawTags As New HashSet(Of String) From {"script", "style", "textarea", "title"}
        Private Shared ReadOnly SelfClosingOnRepeat As New HashSet(Of String) From {"p", "li", "option", "tr", "td", "th"}
        Private Shared ReadOnly BlockTags As New HashSet(Of String) From {"address", "article", "aside", "blockquote", "div", "dl", "dt", "dd", "fieldset", "footer", "form", "h1", "h2", "h3", "h4", "h5", "h6", "header", "hr", "label", "legend", "li", "nav", "ol", "p", "pre", "section", "table", "tr", "ul"}
        Private Shared ReadOnly TagPattern As New Regex("\G<(/?)([A-Za-z][A-Za-z0-9:-]*)((?:[^>""']|""[^""]*""|'[^']*')*)>")
        Private Shared ReadOnly AttrPattern As New Regex("([^\s=/>""']+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+)))?")
        Private Shared ReadOnly HiddenStyle As New Regex("display\s*:\s*none", RegexOptions.IgnoreCase)
        Private Shared ReadOnly Spaces As New Regex("\s+")
        Private Shared ReadOnly HiddenClass As New Regex("(^|\s)(hide|modal)(\s|$)")

        Public ReadOnly Root As New Node With {.Tag = "#document"}

        Public Sub New(html As String)
            Parse(html, Root)
        End Sub

        Public ReadOnly Property Title As String
            Get
                Dim t As Node = FindFirst(Root, Function(n) n.Tag = "title")
                Return If(t Is Nothing, "", Spaces.Replace(TextOf(t), " ").Trim())
            End Get
        End Property

        Public ReadOnly Property OnLoad As String
            Get
                Dim body As Node = FindFirst(Root, Function(n) n.Tag = "body")
                Return If(body Is Nothing, Nothing, body.Attr("onload"))
            End Get
        End Property

        Public Function Find(id As String) As Node
            Return FindFirst(Root, Function(n) n.Tag IsNot Nothing AndAlso n.Attr("id") = id)
        End Function

        Private Shared Function FindFirst(n As Node, test As Func(Of Node, Boolean)) As Node
            If test(n) Then Return n
            For Each c As Node In n.Children
                Dim found As Node = FindFirst(c, test)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads html into new children of parent, after those it has. Unclosed elements close at
        ''' the end; a closing tag with no open element of its name is skipped.
        ''' </summary>
        Public Shared Sub Parse(html As String, parent As Node)
            Dim stack As New List(Of Node) From {parent}
            Dim i As Integer = 0
            Do While i < html.Length
                Dim top As Node = stack(stack.Count - 1)
                Dim lt As Integer = html.IndexOf("<"c, i)
                If lt < 0 Then lt = html.Length
                If lt > i Then AddText(top, html.Substring(i, lt - i))
                i = lt
                If i >= html.Length Then Exit Do
                If String.CompareOrdinal(html, i, "<!--", 0, 4) = 0 Then
                    Dim e As Integer = html.IndexOf("-->", i + 4, StringComparison.Ordinal)
                    i = If(e < 0, html.Length, e + 3)
                    Continue Do
                End If
                Dim m As Match = TagPattern.Match(html, i)
                If Not m.Success Then
                    If i + 1 < html.Length AndAlso (html(i + 1) = "!"c OrElse html(i + 1) = "?"c) Then
                        Dim e As Integer = html.IndexOf(">"c, i)
                        i = If(e < 0, html.Length, e + 1)
                    Else
                        AddText(top, "<")
                        i += 1
                    End If
                    Continue Do
                End If
                i = m.Index + m.Length
                Dim tag As String = m.Groups(2).Value.ToLowerInvariant()
                If m.Groups(1).Value = "/" Then
                    Dim k As Integer = stack.FindLastIndex(Function(x) x.Tag = tag)
                    If k > 0 Then stack.RemoveRange(k, stack.Count - k)
                    Continue Do
                End If
                If SelfClosingOnRepeat.Contains(tag) AndAlso stack.Count > 1 AndAlso top.Tag = tag Then
                    stack.RemoveAt(stack.Count - 1)
                    top = stack(stack.Count - 1)
                End If
                Dim el As New Node With {.Tag = tag, .Parent = top}
                For Each a As Match In AttrPattern.Matches(m.Groups(3).Value)
                    Dim name As String = a.Groups(1).Value.ToLowerInvariant()
                    If Not el.Attributes.ContainsKey(name) Then
                        el.Attributes.Add(name, a.Groups(2).Value & a.Groups(3).Value & a.Groups(4).Value)
                    End If
                Next
                el.Checked = el.Attributes.ContainsKey("checked")
                el.Selected = el.Attributes.ContainsKey("selected")
                el.Hidden = HiddenStyle.IsMatch(If(el.Attr("style"), "")) OrElse HiddenClass.IsMatch(If(el.Attr("class"), ""))
                top.Children.Add(el)
                If RawTags.Contains(tag) Then
                    Dim e As Integer = html.IndexOf("</" & tag, i, StringComparison.OrdinalIgnoreCase)
                    If e < 0 Then e = html.Length
                    If e > i Then AddText(el, html.Substring(i, e - i))
                    Dim gt As Integer = If(e < html.Length, html.IndexOf(">"c, e), -1)
                    i = If(gt < 0, html.Length, gt + 1)
                ElseIf Not VoidTags.Contains(tag) AndAlso Not m.Groups(3).Value.EndsWith("/") Then
                    stack.Add(el)
                End If
            Loop
        End Sub

        Private Shared Sub AddText(parent As Node, text As String)
            parent.Children.Add(New Node With {.Text = text, .Parent = parent})
        End Sub

        Public Shared Function InnerHtml(n As Node) As String
            Dim sb As New StringBuilder
            For Each c As Node In n.Children
                Serialize(c, sb)
            Next
            Return sb.ToString()
        End Function

        Private Shared Sub Serialize(n As Node, sb As StringBuilder)
            If n.Tag Is Nothing Then
                sb.Append(n.Text)
                Return
            End If
            sb.Append("<"c).Append(n.Tag)
            For Each a As KeyValuePair(Of String, String) In n.Attributes
                sb.Append(" "c).Append(a.Key).Append("=""").Append(a.Value.Replace("""", "&quot;")).Append(""""c)
            Next
            sb.Append(">"c)
            If VoidTags.Contains(n.Tag) Then Return
            For Each c As Node In n.Children
                Serialize(c, sb)
            Next
            sb.Append("</").Append(n.Tag).Append(">"c)
        End Sub

        Public Shared Function TextOf(n As Node) As String
            Dim sb As New StringBuilder
            CollectText(n, sb)
            Return WebUtility.HtmlDecode(sb.ToString())
        End Function

        Private Shared Sub CollectText(n As Node, sb As StringBuilder)
            If n.Tag Is Nothing Then
                sb.Append(n.Text)
            Else
                For Each c As Node In n.Children
                    CollectText(c, sb)
                Next
            End If
        End Sub

        Public Shared Sub SetHtml(n As Node, html As String)
            n.Children.Clear()
            n.NoneSelected = False
            Parse(html, n)
        End Sub

        Public Shared Sub SetText(n As Node, text As String)
            n.Children.Clear()
            AddText(n, WebUtility.HtmlEncode(text))
        End Sub

        Private Shared Function Options(n As Node) As List(Of Node)
            Dim list As New List(Of Node)
            For Each c As Node In n.Children
                If c.Tag = "option" Then
                    list.Add(c)
                ElseIf c.Tag IsNot Nothing Then
                    list.AddRange(Options(c))
                End If
            Next
            Return list
        End Function

        Private Shared Function OptionValue(o As Node) As String
            Return If(o.Attr("value"), Spaces.Replace(TextOf(o), " ").Trim())
        End Function

        Private Shared Function SelectedOption(n As Node) As Node
            Dim opts As List(Of Node) = Options(n)
            Dim sel As Node = opts.LastOrDefault(Function(o) o.Selected)
            If sel Is Nothing AndAlso Not n.NoneSelected Then sel = opts.FirstOrDefault()
            Return sel
        End Function

        ''' <summary>
        ''' A select gives its selected option's value (Nothing when none is); other elements give
        ''' the value a script set, else their value attribute (a textarea its text), else "".
        ''' </summary>
        Public Shared Function GetValue(n As Node) As String
            Select Case n.Tag
                Case "select"
                    Dim sel As Node = SelectedOption(n)
                    Return If(sel Is Nothing, Nothing, OptionValue(sel))
                Case "textarea"
                    Return If(n.Value, TextOf(n))
                Case Else
                    Return If(n.Value, If(n.Attr("value"), ""))
            End Select
        End Function

        Public Shared Sub SetValue(n As Node, value As String)
            If n.Tag = "select" Then
                Dim found As Boolean = False
                For Each o As Node In Options(n)
                    o.Selected = Not found AndAlso OptionValue(o) = value
                    found = found OrElse o.Selected
                Next
                n.NoneSelected = Not found
            Else
                n.Value = value
            End If
        End Sub

        ''' <summary>
        ''' Adds an option as new Option(text, value, defaultSelected, selected) does; a selected
        ''' one becomes the select's only selected option.
        ''' </summary>
        Public Shared Sub AppendOption(n As Node, text As String, value As String, defaultSelected As Boolean, selected As Boolean)
            Dim o As New Node With {.Tag = "option", .Parent = n, .Selected = defaultSelected OrElse selected}
            If value IsNot Nothing Then o.Attributes("value") = WebUtility.HtmlEncode(value)
            If defaultSelected Then o.Attributes("selected") = ""
            AddText(o, WebUtility.HtmlEncode(text))
            If o.Selected Then
                For Each other As Node In Options(n)
                    other.Selected = False
                Next
            End If
            n.Children.Add(o)
            n.NoneSelected = False
        End Sub

        ''' <summary>
        ''' Shown when neither it nor any element around it is hidden, and it is still in the page.
        ''' </summary>
        Public Shared Function IsVisible(n As Node) As Boolean
            Do While n IsNot Nothing
                If n.Hidden Then Return False
                If n.Tag = "#document" Then Return True
                n = n.Parent
            Loop
            Return False
        End Function

        ''' <summary>
        ''' The body's shown text; fields appear as [value] and check boxes as [x] or [ ].
        ''' </summary>
        Public Function VisibleText() As String
            Dim sb As New StringBuilder
            Dim body As Node = FindFirst(Root, Function(n) n.Tag = "body")
            Render(If(body, Root), sb)
            Return String.Join(vbCrLf, sb.ToString().Split(ChrW(10)).Select(Function(l) l.Trim()).Where(Function(l) l <> ""))
        End Function

        Private Shared Sub Render(n As Node, sb As StringBuilder)
            If n.Tag Is Nothing Then
                sb.Append(Spaces.Replace(WebUtility.HtmlDecode(n.Text), " "))
                Return
            End If
            If n.Hidden Then Return
            Select Case n.Tag
                Case "head", "script", "style", "title", "template", "noscript"
                    Return
                Case "br"
                    sb.Append(ChrW(10))
                    Return
                Case "input"
                    Select Case If(n.Attr("type"), "text").ToLowerInvariant()
                        Case "hidden"
                        Case "checkbox", "radio"
                            sb.Append(If(n.Checked, "[x] ", "[ ] "))
                        Case Else
                            sb.Append("[" & GetValue(n) & "] ")
                    End Select
                    Return
                Case "textarea"
                    sb.Append("[" & GetValue(n) & "] ")
                    Return
                Case "select"
                    Dim sel As Node = SelectedOption(n)
                    sb.Append("[" & If(sel Is Nothing, "", Spaces.Replace(TextOf(sel), " ").Trim()) & "] ")
                    Return
            End Select
            Dim block As Boolean = BlockTags.Contains(n.Tag)
            If block Then sb.Append(ChrW(10))
            For Each c As Node In n.Children
                Render(c, sb)
            Next
            If block Then sb.Append(ChrW(10))
        End Sub
    End Class

End Namespace
