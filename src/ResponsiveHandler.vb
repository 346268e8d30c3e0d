' Drives one simulated-device browser window. It creates a CefSharp WebView inside a
' frmResponsive, sizes the form to the device's resolution and orientation, and serves as the
' view's menu, load, lifespan, request and keyboard handler. Each resource request has its
' User-Agent header set to the device's stored string. Property-change notifications from the view
' drive the page lifecycle: once the browser initializes, JavaScript objects are registered and
' the handlers are attached; each load marks polyfills as needed, and on completion polyfills and
' UI injection run before documentComplete is raised. Public entry points queue their work onto
' the UI thread with BeginInvoke.
Imports CefSharp
Imports CefSharp.WinForms
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Linq
Imports System.Windows.Forms
Imports System.Net
Imports System.Runtime.InteropServices

Public Class ResponsiveHandler
    Implements IMenuHandler, IKeyboardHandler, ILifeSpanHandler, ILoadHandler, IRequestHandler, IGenericHandler

    ''' <summary>
    ''' Zero means the device's own resolution is loaded in loadAndPositionChrome; any other value
    ''' is used as the resolution id instead.
    ''' </summary>
    Public overrideResolution As Integer = 0
    ''' <summary>
    ''' Lower-cased name of the previous property change, passed to doStdHashNavChecks so it can
    ''' compare consecutive notifications.
    ''' </summary>
    Private _prevProp As String = ""
    ''' <summary>
    ''' Set False whenever IsLoading changes and set True only at the end of doDocumentComplete.
    ''' </summary>
    Public loaded As Boolean = False
    ''' <summary>
    ''' Filled in by doDocumentComplete with the handle reached by two GetWindow calls from the
    ''' view's handle.
    ''' </summary>
    Public browserHwnd As Integer = 0
    Private _skipFocusHandling As Boolean = False
    Declare Auto Function SetCursorPos Lib "user32.dll" (ByVal x As Integer, ByVal y As Integer) As Integer


    Private _resolution As resolution
    ''' <summary>
    ''' Resolution with width and height swapped for landscape; only written on the initial-load
    ''' path of loadAndPositionChrome.
    ''' </summary>
    Private _localResolution As New resolution
    Private _showBGWindowChrome As Boolean = True
    Private _showABChrome As Boolean = True
    Private _showBottomChrome As Boolean = True
    Private _showKBChrome As Boolean = True
    Public zoom As Double = 1.0
    Public saveTop As Integer
    Public Event hideChromeTop()
    Public Event showChromeTop()
    Public Event documentComplete()
    Public Event showKB()
    Public Event hideKB()
    Private _orientation As simOrientation = simOrientation.simPortrait

    Private WithEvents _form As frmResponsive
    Public WithEvents wv As CefSharp.WinForms.WebView
    Private WithEvents _addressBox As TextBox

    Private Structure POINTAPI
        Public x As Long
        Public y As Long
    End Structure

    Private Delegate Sub safeGenericDelegate()
    Private Delegate Sub safeNavDelegate(ByVal url As String)
    Private Delegate Sub safeShow()
    Private Delegate Sub safeUpdateChrome()
    Private Delegate Sub safeloadDevice(ByVal id As Integer)
    Private Delegate Sub updateAddressBoxDelegate()

    Public Enum simulatorType As Integer
        iPhone = 1
        iPad = 2
        chromium = 3
    End Enum

    ''' <summary>
    ''' If the device's stored user-agent id no longer exists, the device is reassigned to user
    ''' agent 1 both in the data store and in memory, so getUAForSimulation never sees a stale id.
    ''' The view is created last because loadAndPositionChrome reads _device and _orientation.
    ''' </summary>
    Public Sub New(ByVal device As SimDevice, ByVal f As frmResponsive, ByVal address As TextBox)
        _device = device
        If PlumGlobals.dataAccess.userAgentExists(_device.UserAgentID) Then
            _ua = PlumGlobals.dataAccess.loadUA(_device.UserAgentID)
        Else
            PlumGlobals.dataAccess.setuserAgentForDevice(_device.ID, 1)
            _ua = PlumGlobals.dataAccess.loadUA(1)
            _device.UserAgentID = 1
            _device.UserAgentString = _ua.ua
        End If
        _form = f
        _addressBox = address
        _orientation = _device.InitialOrientation
        doNewWebViewInstance()
    End Sub

    Public Property orientation As simOrientation
        Get
            Return _orientation
        End Get
        Set(value As simOrientation)
            _orientation = value
        End Set
    End Property

    ''' <summary>
    ''' Sets _showChrome before queuing, so the queued call always finds chrome enabled.
    ''' </summary>
    Public Sub focusAddressbar()
        _showChrome = True
        Dim _safeUpdate As New safeUpdateChrome(AddressOf safeFocusAddressBar)
        _form.BeginInvoke(_safeUpdate)
    End Sub
    Private Sub safeFocusAddressBar()
        RaiseEvent showChromeTop()
        _form.TextBox1.Focus()
    End Sub
    Public Sub loadDevice(id As Integer)
        Dim _safeLoadById As New safeloadDevice(AddressOf loadDeviceByID)
        _form.BeginInvoke(_safeLoadById, id)
    End Sub
    ''' <summary>
    ''' Loading a new device record would replace the user agent, so a non-empty agent id and string
    ''' are copied from the old device onto the new one. The page is then reloaded so the request
    ''' headers reflect the new device.
    ''' </summary>
    Public Sub loadDeviceByID(id As Integer)
        _skipFocusHandling = True
        Dim id2 As Integer = 0
        Dim ua As String = ""
        If _device.UserAgentString <> "" Then
            id2 = _device.UserAgentID
            ua = _device.UserAgentString
        End If
        _device = PlumGlobals.dataAccess.loadDevice(id)
        If id2 <> 0 Then

            _device.UserAgentID = id2
            _device.UserAgentString = ua
        End If
        loadAndPositionChrome(False, True, False, True)
        hideAddressBarAndKB()
        wv.Focus()
        wv.Reload()
        _skipFocusHandling = False
    End Sub
    ''' <summary>
    ''' The delegate calls loadAndPositionChrome with all defaults, so initialLoad is False and its
    ''' branch that swaps client width and height runs.
    ''' </summary>
    Public Sub toggleFullScreen()
        If _showChrome Then
            _showChrome = False
        Else
            _showChrome = True
        End If
        Dim _safeUpdate As New safeUpdateChrome(AddressOf loadAndPositionChrome)
        _form.BeginInvoke(_safeUpdate)

    End Sub

    ''' <summary>
    ''' When the browser is not yet initialized the URL is dropped without any load.
    ''' </summary>
    Public Sub Navigate(ByVal url As String)
        If wv.IsBrowserInitialized Then
            Dim _safeNav As New safeNavDelegate(AddressOf safeNavigate)
            wv.BeginInvoke(_safeNav, url)
        End If
    End Sub
    Private Sub safeNavigate(ByVal url As String)
        hideAddressBarAndKB()
        wv.Load(url)
    End Sub

    Public Function OnBeforeMenu(ByVal browser As CefSharp.IWebBrowser) As Boolean Implements CefSharp.IMenuHandler.OnBeforeMenu
        Return True
    End Function

    Public Function OnLoadError(ByVal browser As CefSharp.IWebBrowser, ByVal url As String, ByVal errorCode As Integer, ByRef errorText As String) As Boolean Implements CefSharp.ILoadHandler.OnLoadError
        Return True
    End Function

    ''' <summary>
    ''' Devtools URLs return False; any other popup URL is loaded in this same view through
    ''' Navigate, and True is returned.
    ''' </summary>
    Public Function OnBeforePopup(ByVal browser As CefSharp.IWebBrowser, ByVal url As String, ByRef x As Integer, ByRef y As Integer, ByRef width As Integer, ByRef height As Integer) As Boolean Implements CefSharp.ILifeSpanHandler.OnBeforePopup
        If InStr(url, "chrome-devtools") Then
            Return False
        Else
            Navigate(url)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Every navigation type, including the listed cases, falls through to return False.
    ''' </summary>
    Public Function OnBeforeBrowse(ByVal browser As CefSharp.IWebBrowser, ByVal request As CefSharp.IRequest, ByVal navigationType As CefSharp.NavigationType, ByVal isRedirect As Boolean) As Boolean Implements CefSharp.IRequestHandler.OnBeforeBrowse
        Select Case navigationType
            Case CefSharp.NavigationType.LinkClicked
            Case CefSharp.NavigationType.FormSubmitted
            Case CefSharp.NavigationType.BackForward
        End Select
        Return False
    End Function
    ''' <summary>
    ''' The header dictionary is read, the User-Agent entry is overwritten or added, and the whole
    ''' dictionary is written back, because changes to the copy only reach the request through
    ''' SetHeaders.
    ''' </summary>
    Public Function OnBeforeResourceLoad(ByVal browser As CefSharp.IWebBrowser, ByVal requestResponse As CefSharp.IRequestResponse) As Boolean Implements CefSharp.IRequestHandler.OnBeforeResourceLoad
        Dim _headers As Dictionary(Of String, String) = requestResponse.Request.GetHeaders
        If _headers.ContainsKey("User-Agent") Then
            _headers("User-Agent") = getUAForSimulation()
        Else
            _headers.Add("User-Agent", getUAForSimulation)
        End If
        requestResponse.Request.SetHeaders(_headers)
        Return False
    End Function
    Public Sub OnResourceResponse(ByVal browser As CefSharp.IWebBrowser, ByVal url As String, ByVal status As Integer, ByVal statusText As String, ByVal mimeType As String, ByVal headers As WebHeaderCollection) Implements CefSharp.IRequestHandler.OnResourceResponse

    End Sub
    Public Function OnKeyEvent(ByVal browser As CefSharp.IWebBrowser, ByVal type As CefSharp.KeyType, ByVal code As Integer, ByVal modifiers As Integer, ByVal isSystemKey As Boolean, ByVal isAfterJavaScript As Boolean) As Boolean Implements CefSharp.IKeyboardHandler.OnKeyEvent
        Return plumUtils.OnKeyEvent(_form, browser, type, code, modifiers, isSystemKey, isAfterJavaScript)
    End Function

    Private Sub createWebView()
        wv = plumUtils.stdCreateWebView(_device)
    End Sub
    Private Sub _wv_ConsoleMessage(sender As Object, e As ConsoleMessageEventArgs) Handles wv.ConsoleMessage
        ' The marker is searched for in the combined source, line and message text, so a match in
        ' any part hides the entry. Source and message are HTML-encoded before being wrapped in
        ' markup for the console.
        If InStr(e.Source & "(" & CStr(e.Line) & "): " & e.Message, "<EP_PRIVATE>") = 0 Then
            Dim msg As String = "<span style='color:gray'>" & WebUtility.HtmlEncode(e.Source) & "(" & CStr(e.Line) & "): </span>" & WebUtility.HtmlEncode(e.Message)
            PlumGlobals.MainUI.addConsoleMsg(msg)
        End If
    End Sub
    ''' <summary>
    ''' Falls back to an empty string when no device is loaded.
    ''' </summary>
    Private Function getUAForSimulation() As String
        If Not _device Is Nothing Then Return _device.UserAgentString
        Return ""
    End Function
    Private Sub _wv_LocationChanged(sender As Object, e As EventArgs) Handles wv.LocationChanged

    End Sub
    ''' <summary>
    ''' Handler assignment waits for IsBrowserInitialized. Polyfills run at most once per load:
    ''' _needPolyfills is set when loading starts and cleared by whichever comes first, the first
    ''' title change or doDocumentComplete.
    ''' </summary>
    Private Sub _wv_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles wv.PropertyChanged

        If e.PropertyName.ToLowerInvariant = "isbrowserinitialized" Then
            If wv.IsBrowserInitialized Then
                doJavascriptBindings()
                wv.MenuHandler = Me
                wv.LoadHandler = Me
                wv.LifeSpanHandler = Me
                wv.RequestHandler = Me
                wv.KeyboardHandler = Me
            End If
        End If
        If e.PropertyName.ToLower = "title" Then
            If wv.IsBrowserInitialized Then
                If _needPolyfills Then doPolyFills()
                _needPolyfills = False
            End If
        End If
        If e.PropertyName.ToLowerInvariant = "isloading" Then
            loaded = False
            If wv.IsLoading = False Then
                ' PropertyChanged may arrive off the UI thread, so completion work and address
                ' updates are queued onto the view.
                Dim _safeShow As New safeShow(AddressOf doDocumentComplete)
                wv.BeginInvoke(_safeShow)
            Else
                _needPolyfills = True
            End If
        End If
        If e.PropertyName.ToLower = "address" Then
            Dim _safeAddressUpdate As New updateAddressBoxDelegate(AddressOf safeUpdateAddressBox)
            wv.BeginInvoke(_safeAddressUpdate)
        End If
        ' This must run before _prevProp is overwritten, so the helper sees the previous property
        ' name alongside the current event.
        plumUtils.doStdHashNavChecks(e, wv, _form, _prevProp)
        _prevProp = e.PropertyName.ToLower
    End Sub
    Private Sub safeUpdateAddressBox()
        ' Devtools addresses are kept out of the address box so it keeps showing the page URL.
        If InStr(wv.Address, "chrome-devtools:") = 0 Then
            _addressBox.Text = wv.Address
        End If
    End Sub
    ''' <summary>
    ''' The order matters: polyfills are applied before the UI is injected. Back/forward buttons are
    ''' refreshed from the view's history, and loaded becomes True only after documentComplete
    ''' subscribers have run.
    ''' </summary>
    Public Sub doDocumentComplete()
        Dim hwnd As Integer = CInt(PlumGlobals.GetWindow(wv.Handle, 5))
        hwnd = CInt(PlumGlobals.GetWindow(hwnd, 5))
        browserHwnd = hwnd
        If _needPolyfills Then
            doPolyFills()
            _needPolyfills = False
        End If
        injectUI()
        If Not wv Is Nothing Then
            If Not _addressBox Is Nothing Then
                _addressBox.Text = wv.Address
            End If
        End If
        _form.Button3.Enabled = wv.CanGoBack
        _form.Button4.Enabled = wv.CanGoForward
        RaiseEvent documentComplete()
        loaded = True
        plumUtils.doStdDocComplete(wv, _form)
    End Sub
    Private Sub injectUI()
        plumUtils.doStdUIInject(wv, False)
    End Sub
    Private _geo As GeoBind = Nothing
    Private _debugger As Debugger = Nothing
    ''' <summary>
    ''' Registers the objects pages reach as __plumgps and __plumDev, plus the touch bindings;
    ''' PropertyChanged calls this before attaching the handlers.
    ''' </summary>
    Private Sub doJavascriptBindings()
        _geo = New GeoBind(Me)
        wv.RegisterJsObject("__plumgps", _geo)
        _debugger = New Debugger(wv)
        wv.RegisterJsObject("__plumDev", _debugger)
        _plumUI = New PlumUI(wv, Me)
        plumUtils.doStandardTouchRegistration(wv, _plumUI)
    End Sub
    Public Sub ExecuteScriptText(ByVal s As String)
        wv.ExecuteScript(s)
    End Sub
    ''' <summary>
    ''' Tab views switched by nextTab and prevTab; _curTab is the index of the one bound to wv.
    ''' </summary>
    Private tabs As New List(Of WebView)
    Private _curTab As Integer = 0
    Private _needPolyfills As Boolean = True
    Private _drag As Boolean
    Private _mouseX As Integer
    Private _mouseY As Integer
    Private _showChrome As Boolean = True

    Private Sub _form_Activated(sender As Object, e As System.EventArgs) Handles _form.Activated

    End Sub

    Private Sub _form_Deactivate(sender As Object, e As EventArgs) Handles _form.Deactivate

    End Sub

    ''' <summary>
    ''' Records the cursor offset from the form's top-left corner, e.g. Left 100 with cursor X 130
    ''' gives _mouseX 30.
    ''' </summary>
    Private Sub _form_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles _form.MouseDown

        If e.Button = MouseButtons.Left Then
            _drag = True
            _mouseX = Cursor.Position.X - _form.Left
            _mouseY = Cursor.Position.Y - _form.Top
        End If
    End Sub

    ''' <summary>
    ''' While dragging, the stored offset is kept constant: with _mouseX 30, a cursor at X 200 puts
    ''' Left at 170. Otherwise, a pointer at or above the device's browser-window Y for the current
    ''' orientation raises showChromeTop, but only while chrome is enabled.
    ''' </summary>
    Private Sub _form_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles _form.MouseMove

        If _drag = True Then

            _form.Top = Cursor.Position.Y - _mouseY
            _form.Left = Cursor.Position.X - _mouseX

        Else
            If e.Y <= _device.BrowserWindowY(_orientation) Then
                If _showChrome Then RaiseEvent showChromeTop()
            End If

        End If
    End Sub

    Private Sub _form_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles _form.MouseUp
        _drag = False
    End Sub

    ''' <summary>
    ''' DoEvents pumps messages until the browser reports itself initialized, so the constructor
    ''' blocks until then. The view is positioned as an initial load and centred on screen.
    ''' </summary>
    Private Sub doNewWebViewInstance()
        createWebView()
        wv.TabStop = True
        wv.CreateControl()
        While wv.IsBrowserInitialized = False
            My.Application.DoEvents()
        End While
        wv.TabStop = True
        wv.TabIndex = 5

        _form.Controls.Add(wv)
        loadAndPositionChrome(False, True, True)
    End Sub

    ''' <summary>
    ''' Bounds checks keep _curTab within the list; with an empty list both nextTab and prevTab do
    ''' nothing.
    ''' </summary>
    Public Sub nextTab()
        If _curTab < tabs.Count - 1 Then
            hideAllTabs()
            _curTab = _curTab + 1
            activateCurrentTab()
        End If
    End Sub

    Public Sub prevTab()
        If _curTab > 0 Then
            hideAllTabs()
            _curTab = _curTab - 1
            activateCurrentTab()
        End If
    End Sub
    ''' <summary>
    ''' Reassigning the WithEvents field wv moves the event subscriptions to the new tab, and the
    ''' CEF handlers are attached to it again.
    ''' </summary>
    Private Sub activateCurrentTab()
        tabs(_curTab).Visible = True
        tabs(_curTab).Focus()
        wv = tabs(_curTab)
        wv.MenuHandler = Me
        wv.LoadHandler = Me
        wv.LifeSpanHandler = Me
        wv.RequestHandler = Me
        wv.KeyboardHandler = Me
    End Sub
    Private Sub hideAllTabs()
        For Each w As WebView In tabs
            w.Visible = False
        Next
    End Sub

    Private Sub doPolyFills()
        plumUtils.doStandardPolyFills(wv, Me)
    End Sub

    ''' <summary>
    ''' Tab and Enter are swallowed so the text box never receives them; Escape hands focus back to
    ''' the browser.
    ''' </summary>
    Private Sub address_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _addressBox.KeyDown
        If e.KeyCode = Keys.Tab Then
            e.SuppressKeyPress = True
            e.Handled = True
        End If
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
        End If
        If e.KeyCode = Keys.Escape Then
            doEscapeFromTextBox(e)
        End If
    End Sub
    Private Sub doEscapeFromTextBox(e As KeyEventArgs)
        e.SuppressKeyPress = True
        wv.Focus()
    End Sub
    ''' <summary>
    ''' With initialLoad, the client size comes from the resolution, with its sides swapped in
    ''' landscape, plus the address bar: 320x480 in landscape gives a client area of 480 by 320 plus
    ''' addressBar.Bottom. Otherwise the sides are swapped: client 320x530 with a 50-pixel bar
    ''' becomes 480x370, turning a 320x480 view into 480x320.
    ''' </summary>
    Public Sub loadAndPositionChrome(Optional ByVal chromeOnly As Boolean = False, Optional ByVal initialLoad As Boolean = False, Optional centerForm As Boolean = False, Optional forceCenterPointCompensation As Boolean = False)
        Dim formHeight As Integer = _form.Height
        Dim formWidth As Integer = _form.Width
        If overrideResolution = 0 Then
            _resolution = PlumGlobals.dataAccess.loadResolution(_device.Resolution)
        Else
            _resolution = PlumGlobals.dataAccess.loadResolution(overrideResolution)
        End If
        ' Only resolution id 14 makes the form sizable and maximizable; every other id gets a
        ' fixed border.
        If _resolution.id = 14 Then
            _form.FormBorderStyle = FormBorderStyle.Sizable
            _form.MaximizeBox = True
        Else
            _form.FormBorderStyle = FormBorderStyle.Fixed3D
            _form.MaximizeBox = False
        End If


        If initialLoad Then
            If _orientation = simOrientation.simPortrait Then
                _localResolution.height = _resolution.height
                _localResolution.width = _resolution.width
            Else
                _localResolution.height = _resolution.width
                _localResolution.width = _resolution.height
            End If

            _form.ClientSize = New System.Drawing.Size(_localResolution.width, _localResolution.height + _form.addressBar.Bottom)


        Else
            _form.ClientSize = New System.Drawing.Size(_form.ClientSize.Height - _form.addressBar.Height, _form.ClientSize.Width + _form.addressBar.Height)

        End If

        positionWebView()
        If centerForm Then centerFormOnScreen()
        ' Keeps the form's centre in place when its outer size changes: shrinking from 400 to 300
        ' pixels high moves Top down by 50. The halves are Doubles rounded to the nearest even
        ' integer on assignment, so 101/2 becomes 50.
        If Not initialLoad Or forceCenterPointCompensation = True Then
            If Not formHeight = _form.Height Then
                If formHeight > _form.Height Then
                    _form.Top = _form.Top + ((formHeight - _form.Height) / 2)
                Else
                    _form.Top = _form.Top - ((_form.Height - formHeight) / 2)
                End If
            End If
            If Not formWidth = _form.Width Then
                If formWidth > _form.Width Then
                    _form.Left = _form.Left + ((formWidth - _form.Width) / 2)
                Else
                    _form.Left = _form.Left - ((_form.Width - formWidth) / 2)
                End If
            End If
        End If

        ' When the group page is open and this window was not launched from it, thumbnails are
        ' saved, this simulator's id is recorded for refocusing, and the main UI is reloaded.
        If PlumGlobals.groupPageActive And Not PlumGlobals.launchedFromGroupPage Then
            plumUtils.saveAllThumbnails()
            PlumGlobals.focusAfterLoad = CType(_form, ISimulator).uniqueID
            PlumGlobals.MainUI.wv.Reload()
        End If

    End Sub
    ''' <summary>
    ''' The view fills the client area below the address bar. This also runs on every form resize,
    ''' which keeps the caption current.
    ''' </summary>
    Private Sub positionWebView()
        wv.Top = _form.addressBar.Height
        wv.Left = 0
        wv.Height = _form.ClientSize.Height - _form.addressBar.Height
        wv.Width = _form.ClientSize.Width
        wv.BringToFront()
        updateCaption()
    End Sub
    Private Sub safeShowDevTools()
        If wv.IsBrowserInitialized Then
            wv.ShowDevTools()
        End If
    End Sub
    ''' <summary>
    ''' showDevTools and reload queue onto the form, and the queued calls check initialization, so
    ''' calling them too early has no effect.
    ''' </summary>
    Public Sub showDevTools()
        Dim _safeDevTools As New safeGenericDelegate(AddressOf safeShowDevTools)
        _form.BeginInvoke(_safeDevTools)
    End Sub
    Private Sub safeReload()
        If wv.IsBrowserInitialized Then
            wv.Reload()
        End If
    End Sub
    Public Sub reload()
        Dim _safeReload As New safeGenericDelegate(AddressOf safeReload)
        _form.BeginInvoke(_safeReload)
    End Sub
    Private Sub hideAddressBarAndKB()
        ' Only records the view's current Top in saveTop.
        saveTop = wv.Top
    End Sub
    ''' <summary>
    ''' Selects the whole address on click so typing replaces it.
    ''' </summary>
    Private Sub _addressBox_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles _addressBox.MouseUp
        _addressBox.SelectAll()
    End Sub
    ''' <summary>
    ''' DoEvents lets the view start the history step before the group-page thumbnail for this form
    ''' is saved.
    ''' </summary>
    Public Sub goBack()
        If wv.CanGoBack Then
            wv.Back()
            If PlumGlobals.groupPageActive Then
                My.Application.DoEvents()
                CType(_form, ISimulator).saveThumbNail(plumUtils.getThisFormIndex(_form))
            End If
        End If
    End Sub

    Public Sub goForward()
        If wv.CanGoForward Then
            wv.Forward()
            If PlumGlobals.groupPageActive Then
                My.Application.DoEvents()
                CType(_form, ISimulator).saveThumbNail(plumUtils.getThisFormIndex(_form))
            End If
        End If
    End Sub
    Public Sub executeScript(script As String) Implements IGenericHandler.executeScript
        wv.ExecuteScript(script)
    End Sub
    Public Property lat As String

    Public Property lon As String

    Private _device As SimDevice
    Private _genericForm As Form
    Private _ua As userAgent
    Private _plumUI As PlumUI


#Region "Control Events"

    Private Sub _form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles _form.Resize
        positionWebView()
    End Sub
    ''' <summary>
    ''' Centres on the primary screen's full bounds, not its working area.
    ''' </summary>
    Private Sub centerFormOnScreen()
        _form.Left = (My.Computer.Screen.Bounds.Width - _form.Width) / 2
        _form.Top = (My.Computer.Screen.Bounds.Height - _form.Height) / 2
    End Sub
    ''' <summary>
    ''' Builds captions such as "480 x 320 Rotated 1.00" from the view size, the orientation and the
    ''' form's zoom, not this class's zoom field.
    ''' </summary>
    Public Sub updateCaption()
        _form.Text = wv.Width.ToString & " x " & wv.Height.ToString & IIf(_orientation = simOrientation.simLandscape, " Rotated", " Default") & " " & FormatNumber(_form.zoom, 2) & ""

    End Sub
    Public Sub launchAll()

    End Sub
#End Region

    ''' <summary>
    ''' The new agent is held only on the in-memory device. The reload makes every following request
    ''' carry it through OnBeforeResourceLoad.
    ''' </summary>
    Public Sub setUserAgent(id As Integer)
        _ua = PlumGlobals.dataAccess.loadUA(id)
        _device.UserAgentID = id
        _device.UserAgentString = _ua.ua
        wv.Reload()
    End Sub
    Public Function userAgent() As String Implements IGenericHandler.userAgent
        Return getUAForSimulation
    End Function
    ''' <summary>
    ''' Returns the same fixed value whatever device is loaded.
    ''' </summary>
    Public Function deviceID() As Integer Implements IGenericHandler.deviceID
        Return 6
    End Function

    ''' <summary>
    ''' Drops the form reference when the browser closes; later calls that use _form will find
    ''' Nothing.
    ''' </summary>
    Public Sub OnBeforeClose(ByVal browser As CefSharp.IWebBrowser) Implements CefSharp.ILifeSpanHandler.OnBeforeClose
        If Not _form Is Nothing Then
            _form = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the dialog is answered with OK; Cancel or closing it cancels the request.
    ''' </summary>
    Public Function GetAuthCredentials(ByVal browser As CefSharp.IWebBrowser, ByVal isProxy As Boolean, ByVal host As String, ByVal port As Integer, ByVal realm As String, ByVal scheme As String, ByRef username As String, ByRef password As String) As Boolean Implements CefSharp.IRequestHandler.GetAuthCredentials
        Dim authForm As New frmAuth
        authForm.Label3.Text = "The server " & host & " requires a username and password."
        Dim answered As Boolean = authForm.ShowDialog() = DialogResult.OK
        ' Username and password are copied out even when the dialog is cancelled; only the return
        ' value reports the answer.
        username = authForm.user
        password = authForm.password
        authForm.Dispose()
        Return answered
    End Function
    Public Function GetDownloadHandler(ByVal browser As CefSharp.IWebBrowser, ByVal mimeType As String, ByVal fileName As String, ByVal contentLength As Long, ByRef handler As CefSharp.IDownloadHandler) As Boolean Implements CefSharp.IRequestHandler.GetDownloadHandler
        Return False
    End Function

End Class
