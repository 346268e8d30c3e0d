' Stand-in for CefSharp (a renderer that runs only on Windows), written from the program's callers.
' WebView is a plain control. Load fetches a page (a registered scheme such as ep through its
' factory, file:/// from disk, http and https through HttpWebRequest), keeps the history, reads the
' HTML into a Page, runs the statements of its inline scripts (keeping their function
' declarations) and then the body's onload. It lays out no HTML or CSS and runs no general
' JavaScript: scripts run only the statements the program and its pages use (see RunStatement);
' any other statement is written to the trace log and skipped. It paints
' the address, the title and the page's visible text. ShowDevTools shows nothing: there are no
' developer tools.
Namespace CefSharp.WinForms

    Public Class WebView
        Inherits Control
        Implements IWebBrowser, INotifyPropertyChanged

        Private Const LoadFailed As Integer = -2
        Private Shared ReadOnly JQueryCall As New Regex("^\$\(\s*(['""])#([^'""]+)\1\s*\)\s*\.\s*([A-Za-z_]\w*)\s*\((.*)\)$", RegexOptions.Singleline)
        Private Shared ReadOnly ObjectCall As New Regex("^([A-Za-z_$][\w$]*)\s*\.\s*([A-Za-z_$][\w$]*)\s*\((.*)\)$", RegexOptions.Singleline)
        Private Shared ReadOnly FunctionCall As New Regex("^([A-Za-z_$][\w$]*)\s*\((.*)\)$", RegexOptions.Singleline)
        Private Shared ReadOnly InlineScript As New Regex("<script\b(?![^>]*\bsrc\s*=)[^>]*>(.*?)</script", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        Private Shared ReadOnly NewOption As New Regex("^\s*new\s+Option\s*\((.*)\)\s*$", RegexOptions.Singleline)

        Private ReadOnly _startAddress As String
        Private _address As String = ""
        Private _title As String = ""
        Private _isLoading As Boolean
        Private _isBrowserInitialized As Boolean
        Private _page As New Page("")
        Private ReadOnly _history As New List(Of String)
        Private _historyIndex As Integer = -1
        Private ReadOnly _objects As New Dictionary(Of String, Object)
        Private ReadOnly _functions As New Dictionary(Of String, Tuple(Of String(), String))

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Public Event ConsoleMessage As EventHandler(Of ConsoleMessageEventArgs)

        Public Property MenuHandler As IMenuHandler
        Public Property LifeSpanHandler As ILifeSpanHandler
        Public Property LoadHandler As ILoadHandler
        Public Property RequestHandler As IRequestHandler
        Public Property KeyboardHandler As IKeyboardHandler

        ''' <summary>
        ''' A non-empty address is loaded once the browser is initialized. The settings change
        ''' nothing in the stand-in.
        ''' </summary>
        Public Sub New(address As String, settings As BrowserSettings)
            _startAddress = address
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = Color.White
        End Sub

        Public ReadOnly Property Address As String Implements IWebBrowser.Address
            Get
                Return _address
            End Get
        End Property

        Public ReadOnly Property Title As String Implements IWebBrowser.Title
            Get
                Return _title
            End Get
        End Property

        Public ReadOnly Property IsLoading As Boolean Implements IWebBrowser.IsLoading
            Get
                Return _isLoading
            End Get
        End Property

        Public ReadOnly Property IsBrowserInitialized As Boolean
            Get
                Return _isBrowserInitialized
            End Get
        End Property

        Public ReadOnly Property CanGoBack As Boolean
            Get
                Return _historyIndex > 0
            End Get
        End Property

        Public ReadOnly Property CanGoForward As Boolean
            Get
                Return _historyIndex < _history.Count - 1
            End Get
        End Property

        Private Sub Notify(name As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
        End Sub

        ''' <summary>
        ''' The browser is ready once the control has a window. Handlers attach after New returns,
        ''' so this is raised here and not in New.
        ''' </summary>
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If _isBrowserInitialized Then Return
            _isBrowserInitialized = True
            Notify("IsBrowserInitialized")
            If Not String.IsNullOrEmpty(_startAddress) Then Load(_startAddress)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso LifeSpanHandler IsNot Nothing Then LifeSpanHandler.OnBeforeClose(Me)
            MyBase.Dispose(disposing)
        End Sub

        ' ---- Navigation -------------------------------------------------------------------

        Public Sub Load(url As String) Implements IWebBrowser.Load
            Navigate(url, NavigationType.Other, -1)
        End Sub

        Public Sub Back()
            If CanGoBack Then Navigate(_history(_historyIndex - 1), NavigationType.BackForward, _historyIndex - 1)
        End Sub

        Public Sub Forward()
            If CanGoForward Then Navigate(_history(_historyIndex + 1), NavigationType.BackForward, _historyIndex + 1)
        End Sub

        Public Sub Reload()
            If _historyIndex >= 0 Then Navigate(_history(_historyIndex), NavigationType.Reload, _historyIndex)
        End Sub

        ''' <summary>
        ''' Loads url at once, on the calling thread. historyIndex is the history entry it is
        ''' (-1 for a new one). PropertyChanged comes as IsLoading (True), Address, Title,
        ''' IsLoading (False); Address already holds url when the first is raised, and the inline
        ''' scripts, then the body's onload, run before the last.
        ''' </summary>
        Private Sub Navigate(url As String, type As NavigationType, historyIndex As Integer)
            Dim request As New Request(url)
            If RequestHandler IsNot Nothing AndAlso RequestHandler.OnBeforeBrowse(Me, request, type, False) Then Return
            If historyIndex < 0 Then
                _history.RemoveRange(_historyIndex + 1, _history.Count - _historyIndex - 1)
                _history.Add(url)
                _historyIndex = _history.Count - 1
            Else
                _historyIndex = historyIndex
            End If
            _address = url
            _isLoading = True
            Notify("IsLoading")
            Notify("Address")

            Dim html As String
            Try
                If RequestHandler IsNot Nothing AndAlso RequestHandler.OnBeforeResourceLoad(Me, New RequestResponse(request)) Then
                    Throw New WebException("The request was cancelled.")
                End If
                Dim mimeType As String = "text/html"
                html = Fetch(request, mimeType)
                If Not If(mimeType, "").ToLowerInvariant().Contains("html") Then html = "<pre>" & WebUtility.HtmlEncode(html) & "</pre>"
            Catch ex As Exception When TypeOf ex Is WebException OrElse TypeOf ex Is IOException OrElse TypeOf ex Is UriFormatException OrElse
                                       TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is NotSupportedException
                Dim errorText As String = ex.Message
                If LoadHandler IsNot Nothing Then LoadHandler.OnLoadError(Me, url, LoadFailed, errorText)
                html = "<body>" & WebUtility.HtmlEncode(errorText) & "</body>"
            End Try

            _page = New Page(html)
            _title = _page.Title
            Notify("Title")
            _functions.Clear()
            For Each script As Match In InlineScript.Matches(html)
                Dim lineBefore As Integer = html.Take(script.Groups(1).Index).Count(Function(c) c = ChrW(10))
                For Each statement As Tuple(Of String, Integer) In Js.SplitStatements(Js.TakeFunctions(script.Groups(1).Value, _functions))
                    RunStatement(statement.Item1, lineBefore + statement.Item2)
                Next
            Next
            Dim onload As String = _page.OnLoad
            If Not String.IsNullOrEmpty(onload) Then ExecuteScript(onload)
            _isLoading = False
            Notify("IsLoading")
            Changed()
        End Sub

        Private Function Fetch(request As Request, ByRef mimeType As String) As String
            Dim uri As New Uri(request.Url)
            Dim factory As ISchemeHandlerFactory = CEF.GetSchemeFactory(uri.Scheme)
            If factory IsNot Nothing Then
                Dim stream As Stream = Nothing
                If Not factory.Create().ProcessRequest(request, mimeType, stream) OrElse stream Is Nothing Then
                    Throw New WebException(request.Url & " was not found.")
                End If
                Using reader As New StreamReader(stream, Encoding.UTF8, True)
                    Return reader.ReadToEnd()
                End Using
            End If
            Select Case uri.Scheme.ToLowerInvariant()
                Case "file"
                    mimeType = If(Regex.IsMatch(uri.LocalPath, "\.x?html?$", RegexOptions.IgnoreCase), "text/html", "text/plain")
                    Return File.ReadAllText(uri.LocalPath)
                Case "http", "https"
                    Return FetchHttp(request, uri, mimeType)
            End Select
            Throw New WebException("Unknown URL scheme " & uri.Scheme & ".")
        End Function

        ''' <summary>
        ''' Sends the request's headers (as RequestHandler.OnBeforeResourceLoad left them). A 401
        ''' asks RequestHandler.GetAuthCredentials and, given an answer, is tried once more with it.
        ''' Error statuses still show the page the server sent.
        ''' </summary>
        Private Function FetchHttp(request As Request, uri As Uri, ByRef mimeType As String) As String
            Dim credentials As NetworkCredential = Nothing
            Do
                Dim http As HttpWebRequest = CType(WebRequest.Create(uri), HttpWebRequest)
                For Each h As KeyValuePair(Of String, String) In request.Headers
                    Select Case h.Key.ToLowerInvariant()
                        Case "user-agent" : http.UserAgent = h.Value
                        Case "accept" : http.Accept = h.Value
                        Case "referer" : http.Referer = h.Value
                        Case Else : http.Headers(h.Key) = h.Value
                    End Select
                Next
                If credentials IsNot Nothing Then http.Credentials = credentials
                Dim response As HttpWebResponse
                Try
                    response = CType(http.GetResponse(), HttpWebResponse)
                Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse
                    response = CType(ex.Response, HttpWebResponse)
                End Try
                Using response
                    If response.StatusCode = HttpStatusCode.Unauthorized AndAlso credentials Is Nothing AndAlso RequestHandler IsNot Nothing Then
                        Dim challenge As String = If(response.Headers("WWW-Authenticate"), "")
                        Dim scheme As String = challenge.Split(" "c)(0)
                        Dim realm As String = Regex.Match(challenge, "realm=""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value
                        Dim username As String = ""
                        Dim password As String = ""
                        If RequestHandler.GetAuthCredentials(Me, False, uri.Host, uri.Port, realm, scheme, username, password) Then
                            credentials = New NetworkCredential(username, password)
                            Continue Do
                        End If
                    End If
                    mimeType = If(response.ContentType, "").Split(";"c)(0).Trim()
                    If RequestHandler IsNot Nothing Then
                        RequestHandler.OnResourceResponse(Me, request.Url, CInt(response.StatusCode), response.StatusDescription, mimeType, response.Headers)
                    End If
                    Using reader As New StreamReader(response.GetResponseStream(), Encoding.UTF8, True)
                        Return reader.ReadToEnd()
                    End Using
                End Using
            Loop
        End Function

        ' ---- Scripts ----------------------------------------------------------------------

        ''' <summary>
        ''' Objects the page's statements reach as name.method(...).
        ''' </summary>
        Public Sub RegisterJsObject(name As String, objectToBind As Object)
            _objects(name) = objectToBind
        End Sub

        Public Sub ExecuteScript(script As String) Implements IWebBrowser.ExecuteScript
            For Each statement As Tuple(Of String, Integer) In Js.SplitStatements(If(script, ""))
                RunStatement(statement.Item1, statement.Item2)
            Next
        End Sub

        ''' <summary>
        ''' Runs the script as ExecuteScript does and answers the value of its last statement:
        ''' $('#id').val(), .is(':checked'), .is(':visible'), .html(), .text(), or what a registered
        ''' object's method returns; Nothing otherwise.
        ''' </summary>
        Public Function EvaluateScript(script As String) As Object Implements IWebBrowser.EvaluateScript
            Dim result As Object = Nothing
            For Each statement As Tuple(Of String, Integer) In Js.SplitStatements(If(script, ""))
                result = RunStatement(statement.Item1, statement.Item2)
            Next
            Return result
        End Function

        ''' <summary>
        ''' The statements understood: $('#id').method(...) on the page (see RunJQuery);
        ''' console.log(...), raised as ConsoleMessage; name.method(literals) on an object given
        ''' to RegisterJsObject, its public method found by name without regard to case; and
        ''' name(arguments) of a function the page's inline scripts declare, whose body's statements
        ''' run with the arguments' values (see ReadArgs) in place of its parameters.
        ''' </summary>
        Private Function RunStatement(statement As String, line As Integer) As Object
            Dim m As Match = JQueryCall.Match(statement)
            If m.Success Then Return RunJQuery(m.Groups(2).Value, m.Groups(3).Value, m.Groups(4).Value, statement)
            m = ObjectCall.Match(statement)
            Dim args As List(Of Object) = Nothing
            Dim target As Object = Nothing
            If m.Success AndAlso Js.ParseArgs(m.Groups(3).Value, args) Then
                If m.Groups(1).Value = "console" AndAlso m.Groups(2).Value = "log" Then
                    RaiseEvent ConsoleMessage(Me, New ConsoleMessageEventArgs(String.Join(" ", args.Select(AddressOf Js.ToJsString)), _address, line))
                    Return Nothing
                End If
                If _objects.TryGetValue(m.Groups(1).Value, target) Then Return CallObject(target, m.Groups(2).Value, args, statement)
            End If
            m = FunctionCall.Match(statement)
            Dim declared As Tuple(Of String(), String) = Nothing
            If m.Success AndAlso _functions.TryGetValue(m.Groups(1).Value, declared) AndAlso ReadArgs(m.Groups(2).Value, args) Then
                For Each inner As Tuple(Of String, Integer) In Js.SplitStatements(Js.Substitute(declared.Item2, declared.Item1, args))
                    RunStatement(inner.Item1, line)
                Next
                Return Nothing
            End If
            Skipped(statement)
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads a comma-separated list of arguments: literals, and name.method(literals) on an
        ''' object given to RegisterJsObject, which is called for the value it returns. False when
        ''' anything else is there.
        ''' </summary>
        Private Function ReadArgs(text As String, ByRef args As List(Of Object)) As Boolean
            If Js.ParseArgs(text, args) Then Return True
            args = New List(Of Object)
            For Each piece As Tuple(Of String, Integer) In Js.SplitStatements(text, ","c)
                Dim one As List(Of Object) = Nothing
                Dim m As Match = ObjectCall.Match(piece.Item1)
                Dim target As Object = Nothing
                If Js.ParseArgs(piece.Item1, one) AndAlso one.Count = 1 Then
                    args.Add(one(0))
                ElseIf m.Success AndAlso _objects.TryGetValue(m.Groups(1).Value, target) AndAlso Js.ParseArgs(m.Groups(3).Value, one) Then
                    args.Add(CallObject(target, m.Groups(2).Value, one, piece.Item1))
                Else
                    Return False
                End If
            Next
            Return True
        End Function

        Private Function CallObject(target As Object, name As String, args As List(Of Object), statement As String) As Object
            Dim methods As List(Of MethodInfo) = target.GetType().GetMethods(BindingFlags.Public Or BindingFlags.Instance).
                Where(Function(mi) String.Equals(mi.Name, name, StringComparison.OrdinalIgnoreCase)).ToList()
            If methods.Count = 0 Then
                Skipped(statement)
                Return Nothing
            End If
            Dim method As MethodInfo = If(methods.FirstOrDefault(Function(mi) mi.GetParameters().Length = args.Count), methods(0))
            Dim parameters As ParameterInfo() = method.GetParameters()
            Dim values(parameters.Length - 1) As Object
            Try
                For k As Integer = 0 To parameters.Length - 1
                    If k >= args.Count AndAlso parameters(k).IsOptional Then
                        values(k) = parameters(k).DefaultValue
                    Else
                        values(k) = Js.ConvertTo(If(k < args.Count, args(k), Nothing), parameters(k).ParameterType)
                    End If
                Next
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                Skipped(statement & " (" & ex.Message & ")")
                Return Nothing
            End Try
            Try
                Return method.Invoke(target, values)
            Catch ex As TargetInvocationException
                ' As in the browser, an error in the called method stops only this statement.
                Trace.WriteLine("CefSharp stand-in: " & statement & " failed: " & ex.InnerException.ToString())
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' $('#id') with html, text, val (set, or get with no argument), prop('checked', b),
        ''' is(':checked'), is(':visible'), show, hide, modal (any argument but 'hide' shows it)
        ''' and append (an HTML string, or new Option(text, value, defaultSelected, selected)).
        ''' An id the page lacks changes nothing, as with jQuery.
        ''' </summary>
        Private Function RunJQuery(id As String, method As String, argText As String, statement As String) As Object
            Dim n As Node = _page.Find(id)
            Dim args As List(Of Object) = Nothing
            Dim literal As Boolean = Js.ParseArgs(argText, args)
            Dim result As Object = Nothing
            Select Case method
                Case "modal"
                    Dim how As String = If(literal AndAlso args.Count > 0, TryCast(args(0), String), Nothing)
                    If n IsNot Nothing Then n.Hidden = (how = "hide") OrElse (how = "toggle" AndAlso Not n.Hidden)
                Case "append"
                    Dim o As Match = NewOption.Match(argText)
                    Dim optionArgs As List(Of Object) = Nothing
                    If o.Success AndAlso Js.ParseArgs(o.Groups(1).Value, optionArgs) Then
                        Do While optionArgs.Count < 4
                            optionArgs.Add(Nothing)
                        Loop
                        If n IsNot Nothing Then
                            Page.AppendOption(n, If(optionArgs(0) Is Nothing, "", Js.ToJsString(optionArgs(0))),
                                              If(optionArgs(1) Is Nothing, Nothing, Js.ToJsString(optionArgs(1))),
                                              Js.Truthy(optionArgs(2)), Js.Truthy(optionArgs(3)))
                        End If
                    ElseIf literal AndAlso args.Count = 1 Then
                        If n IsNot Nothing Then Page.Parse(Js.ToJsString(args(0)), n)
                    Else
                        Skipped(statement)
                    End If
                Case "html", "text", "val", "prop", "is", "show", "hide"
                    If Not literal Then
                        Skipped(statement)
                        Return Nothing
                    End If
                    Return RunJQueryLiteral(n, method, args, statement)
                Case Else
                    Skipped(statement)
            End Select
            Changed()
            Return Nothing
        End Function

        Private Function RunJQueryLiteral(n As Node, method As String, args As List(Of Object), statement As String) As Object
            Dim arg As Object = If(args.Count > 0, args(0), Nothing)
            Select Case method
                Case "html"
                    If args.Count = 0 Then Return If(n Is Nothing, Nothing, Page.InnerHtml(n))
                    If n IsNot Nothing Then Page.SetHtml(n, If(arg Is Nothing, "", Js.ToJsString(arg)))
                Case "text"
                    If args.Count = 0 Then Return If(n Is Nothing, "", Page.TextOf(n))
                    If n IsNot Nothing Then Page.SetText(n, If(arg Is Nothing, "", Js.ToJsString(arg)))
                Case "val"
                    If args.Count = 0 Then Return If(n Is Nothing, Nothing, Page.GetValue(n))
                    If n IsNot Nothing Then Page.SetValue(n, If(arg Is Nothing, "", Js.ToJsString(arg)))
                Case "prop"
                    If args.Count <> 2 OrElse Not "checked".Equals(arg) Then
                        Skipped(statement)
                        Return Nothing
                    End If
                    If n IsNot Nothing Then n.Checked = Js.Truthy(args(1))
                Case "is"
                    If ":checked".Equals(arg) Then Return n IsNot Nothing AndAlso n.Checked
                    If ":visible".Equals(arg) Then Return n IsNot Nothing AndAlso Page.IsVisible(n)
                    Skipped(statement)
                    Return Nothing
                Case "show", "hide"
                    If n IsNot Nothing Then n.Hidden = (method = "hide")
            End Select
            Changed()
            Return Nothing
        End Function

        Private Sub Skipped(statement As String)
            Trace.WriteLine("CefSharp stand-in: skipped script statement: " & statement)
        End Sub

        ''' <summary>
        ''' There are no developer tools in the stand-in, so nothing is shown.
        ''' </summary>
        Public Sub ShowDevTools()
        End Sub

        ' ---- Input and painting -----------------------------------------------------------

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Return True
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If SendKey(KeyType.RawKeyDown, e) Then
                e.Handled = True
                e.SuppressKeyPress = True
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            If SendKey(KeyType.KeyUp, e) Then e.Handled = True
            MyBase.OnKeyUp(e)
        End Sub

        ''' <summary>
        ''' The modifiers are 3 with Ctrl and 2 with Alt, as the program's key handling reads them.
        ''' </summary>
        Private Function SendKey(type As KeyType, e As KeyEventArgs) As Boolean
            If KeyboardHandler Is Nothing Then Return False
            Dim modifiers As Integer = If(e.Control, 3, If(e.Alt, 2, 0))
            Return KeyboardHandler.OnKeyEvent(Me, type, CInt(e.KeyCode), modifiers, e.Alt, False)
        End Function

        ''' <summary>
        ''' A click gives the view focus. A right click asks MenuHandler.OnBeforeMenu; the stand-in
        ''' has no menu of its own to show either way.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Focus()
            If e.Button = MouseButtons.Right AndAlso MenuHandler IsNot Nothing Then MenuHandler.OnBeforeMenu(Me)
            MyBase.OnMouseDown(e)
        End Sub

        Private Sub Changed()
            If IsHandleCreated Then Invalidate()
        End Sub

        ''' <summary>
        ''' Plain text: the address, the title, a rule, then the text of what is shown on the page.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim text As String = _address & vbCrLf & _title & vbCrLf & New String("-"c, 40) & vbCrLf & _page.VisibleText()
            Using brush As New SolidBrush(ForeColor)
                e.Graphics.DrawString(text, Font, brush, New RectangleF(4, 4, Math.Max(1, ClientSize.Width - 8), Math.Max(1, ClientSize.Height - 8)))
            End Using
        End Sub
    End Class

End Namespace
