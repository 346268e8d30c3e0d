''' <summary>
''' Hosts a docked CefSharp WinForms WebView inside a caller-supplied form and moves navigation and
''' page events onto the control's UI thread. The constructor builds the view with fixed browser
''' settings and an embedded user stylesheet. It then pumps window messages until the browser
''' reports it is initialized, and only then adds the view to the form. When PropertyChanged signals
''' initialization, this object registers itself as a JavaScript object and as the menu and
''' life-span handler. Each time loading finishes, it records the browser window handle.
''' </summary>
Public Class GenericUI
    Implements CefSharp.IMenuHandler
    Implements CefSharp.ILifeSpanHandler
    ''' <summary>
    ''' Set by doDocumentComplete after a load completes, so it stays 0 until the first page has
    ''' finished loading.
    ''' </summary>
    Private _browserHwnd As Int32 = 0

    Public WithEvents wv As CefSharp.WinForms.WebView

    Private _frmHost As Form

    Public Sub New(ByVal f As Form)
        ' The form must be stored before doNewWebViewInstance runs, because that method adds the
        ' view to _frmHost.
        _frmHost = f
        Me.doNewWebViewInstance()
    End Sub

    Public Sub Navigate(ByVal url As String)
        ' A call made before the browser is initialized is dropped, not queued.
        If (Me.wv.IsBrowserInitialized = True) Then
            Dim m As New safeNavDelegate(AddressOf safeNavigate)
            ' BeginInvoke posts the load to the control's thread and returns without waiting, so
            ' this can be called from any thread.
            Me.wv.BeginInvoke(m, url)
        End If
    End Sub
    Private Delegate Sub safeNavDelegate(ByVal url As String)
    Private Sub safeNavigate(ByVal url As String)
        Me.wv.Load(url)
    End Sub


    ''' <summary>
    ''' Returns True for every menu request. It only takes effect after _wv_PropertyChanged assigns
    ''' this object as MenuHandler.
    ''' </summary>
    Public Function OnBeforeMenu(ByVal browser As CefSharp.IWebBrowser) As Boolean Implements CefSharp.IMenuHandler.OnBeforeMenu
        Return True
    End Function

    Public Function OnBeforePopup(ByVal browser As CefSharp.IWebBrowser, ByVal url As String, ByRef x As Integer, ByRef y As Integer, ByRef width As Integer, ByRef height As Integer) As Boolean Implements CefSharp.ILifeSpanHandler.OnBeforePopup
        Return False
    End Function


    Private Sub createWebView()
        Dim myBrowserSettings As New CefSharp.BrowserSettings

        With myBrowserSettings
            .PageCacheDisabled = False
            .PluginsDisabled = True
            .AcceleratedCompositingEnabled = False
            .FileAccessFromFileUrlsAllowed = False
            .JavaDisabled = True
            .JavaScriptAccessClipboardDisallowed = True
            .JavaScriptDisabled = False
            .WebSecurityDisabled = False
            .UserStyleSheetEnabled = True
            .UniversalAccessFromFileUrlsAllowed = False
            .XssAuditorEnabled = True
            .DefaultFontSize = 16
            ' Disables text selection and dragging, forces the default cursor, and styles WebKit
            ' scrollbars 12px wide with rounded, semi-transparent tracks and thumbs.
            Dim styleSheet As String = "body {-webkit-user-select: none} body {-webkit-user-drag: none} body {cursor: default} ::-webkit-scrollbar {width: 12px;} ::-webkit-scrollbar-track {-webkit-box-shadow: inset 0 0 6px rgba(0,0,0,0.3); -webkit-border-radius: 10px; border-radius: 10px;} ::-webkit-scrollbar-thumb {-webkit-border-radius: 10px;border-radius: 10px;background: rgba(0,0,0,.5); -webkit-box-shadow: inset 0 0 6px rgba(0,0,0,0.5); } ::-webkit-scrollbar-thumb:window-inactive {background: rgba(0,0,0,0.4); }"
            ' The CSS is passed inline as a base64 data URI, so no stylesheet file has to exist on
            ' disk.
            .UserStyleSheetLocation = "data:text/css;charset=utf-8;base64," & EncodeTo64(styleSheet)
        End With

        ' Starts with an empty address; content arrives later through Navigate.
        Me.wv = New CefSharp.WinForms.WebView("", myBrowserSettings)

    End Sub
    Private Sub _wv_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles wv.LocationChanged

    End Sub

    Private Sub _wv_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles wv.PropertyChanged
        ' Property names are compared in lower case, so the casing of the reported name does not
        ' matter.
        If (e.PropertyName.ToLowerInvariant = "isbrowserinitialized") Then
            If (Me.wv.IsBrowserInitialized = True) Then
                ' Bindings and handlers are attached here because they need an initialized
                ' browser.
                Me.doJavascriptBindings()
                Me.wv.MenuHandler = Me
                Me.wv.LifeSpanHandler = Me
            End If
        End If

        If (e.PropertyName.ToLowerInvariant = "isloading") Then
            ' This fires whenever loading turns false, so the handle is refreshed after every
            ' finished navigation, not only the first.
            If (Me.wv.IsLoading = False) Then
                Dim m As New safeShow(AddressOf doDocumentComplete)
                Me.wv.BeginInvoke(m)
            End If
        End If
    End Sub
    Private Delegate Sub safeShow()

    Public Sub doDocumentComplete()
        '--- we need our browser Hwnd so we can set the focus to it when the window activates
        _browserHwnd = getBrowserHWND(Me.wv)
    End Sub


    Private Sub doJavascriptBindings()
        Me.wv.RegisterJsObject("__genericui", Me)
    End Sub

    Private Sub doNewWebViewInstance()
        Me.createWebView()
        Me.wv.CreateControl()
        Me.wv.Dock = DockStyle.Fill
        ' Blocks the constructor while still processing messages, so the caller receives a browser
        ' whose Navigate calls are not dropped.
        Do Until Me.wv.IsBrowserInitialized = True
            My.Application.DoEvents()
        Loop

        _frmHost.Controls.Add(Me.wv)

    End Sub

    Public Sub domReady(ByVal page As String)
        ' Marshals the page name onto the control's thread before safeDOMReady receives it.
        Dim m As New safeDOMReadyDelegate(AddressOf safeDOMReady)
        Me.wv.BeginInvoke(m, page)
    End Sub
    Private Delegate Sub safeDOMReadyDelegate(ByVal page As String)

    Private Sub safeDOMReady(ByVal page As String)

    End Sub

    Public Sub OnBeforeClose(browser As CefSharp.IWebBrowser) Implements CefSharp.ILifeSpanHandler.OnBeforeClose

    End Sub
End Class
