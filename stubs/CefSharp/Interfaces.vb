' Stand-in for CefSharp (a renderer that runs only on Windows), written from the program's callers.
' The handler interfaces the program implements, the request it reads and changes, and the
' console message it receives, with only the members the program uses.
Namespace CefSharp

    Public Interface IWebBrowser
        ReadOnly Property Address As String
        ReadOnly Property Title As String
        ReadOnly Property IsLoading As Boolean
        Sub Load(url As String)
        Sub ExecuteScript(script As String)
        Function EvaluateScript(script As String) As Object
    End Interface

    Public Interface IMenuHandler
        Function OnBeforeMenu(browser As IWebBrowser) As Boolean
    End Interface

    Public Interface ILifeSpanHandler
        Function OnBeforePopup(browser As IWebBrowser, url As String, ByRef x As Integer, ByRef y As Integer, ByRef width As Integer, ByRef height As Integer) As Boolean
        Sub OnBeforeClose(browser As IWebBrowser)
    End Interface

    Public Interface ILoadHandler
        Function OnLoadError(browser As IWebBrowser, url As String, errorCode As Integer, ByRef errorText As String) As Boolean
    End Interface

    Public Interface IRequestHandler
        Function OnBeforeBrowse(browser As IWebBrowser, request As IRequest, navigationType As NavigationType, isRedirect As Boolean) As Boolean
        Function OnBeforeResourceLoad(browser As IWebBrowser, requestResponse As IRequestResponse) As Boolean
        Sub OnResourceResponse(browser As IWebBrowser, url As String, status As Integer, statusText As String, mimeType As String, headers As WebHeaderCollection)
        Function GetAuthCredentials(browser As IWebBrowser, isProxy As Boolean, host As String, port As Integer, realm As String, scheme As String, ByRef username As String, ByRef password As String) As Boolean
        Function GetDownloadHandler(browser As IWebBrowser, mimeType As String, fileName As String, contentLength As Long, ByRef handler As IDownloadHandler) As Boolean
    End Interface

    ''' <summary>
    ''' The program only passes this type along; the stand-in starts no downloads.
    ''' </summary>
    Public Interface IDownloadHandler
    End Interface

    Public Interface IKeyboardHandler
        Function OnKeyEvent(browser As IWebBrowser, type As KeyType, code As Integer, modifiers As Integer, isSystemKey As Boolean, isAfterJavaScript As Boolean) As Boolean
    End Interface

    Public Interface ISchemeHandler
        Function ProcessRequest(request As IRequest, ByRef mimeType As String, ByRef stream As Stream) As Boolean
    End Interface

    Public Interface ISchemeHandlerFactory
        Function Create() As ISchemeHandler
    End Interface

    Public Interface IRequest
        ReadOnly Property Url As String
        Function GetHeaders() As Dictionary(Of String, String)
        Sub SetHeaders(headers As Dictionary(Of String, String))
    End Interface

    Public Interface IRequestResponse
        ReadOnly Property Request As IRequest
    End Interface

    Public Enum KeyType
        RawKeyDown
        KeyUp
    End Enum

    Public Enum NavigationType
        LinkClicked
        FormSubmitted
        BackForward
        Reload
        Other
    End Enum

    Public Class ConsoleMessageEventArgs
        Inherits EventArgs

        Public Sub New(message As String, source As String, line As Integer)
            Me.Message = message
            Me.Source = source
            Me.Line = line
        End Sub

        Public ReadOnly Property Message As String
        Public ReadOnly Property Source As String
        Public ReadOnly Property Line As Integer
    End Class

    ''' <summary>
    ''' The request for one page. Header names compare without regard to case.
    ''' </summary>
    Friend Class Request
        Implements IRequest

        Public Sub New(url As String)
            Me.Url = url
        End Sub

        Public ReadOnly Property Url As String Implements IRequest.Url
        Public Property Headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Function GetHeaders() As Dictionary(Of String, String) Implements IRequest.GetHeaders
            Return New Dictionary(Of String, String)(Headers, StringComparer.OrdinalIgnoreCase)
        End Function

        Public Sub SetHeaders(headers As Dictionary(Of String, String)) Implements IRequest.SetHeaders
            Me.Headers = New Dictionary(Of String, String)(headers, StringComparer.OrdinalIgnoreCase)
        End Sub
    End Class

    Friend Class RequestResponse
        Implements IRequestResponse

        Public Sub New(request As IRequest)
            Me.Request = request
        End Sub

        Public ReadOnly Property Request As IRequest Implements IRequestResponse.Request
    End Class

End Namespace
