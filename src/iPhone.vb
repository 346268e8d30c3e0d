Imports CefSharp
Imports CefSharp.WinForms
Imports System.Net

''' <summary>
''' The iPhone and iPad simulator window (devices 4 and 5). Its chrome, address bar, buttons and
''' keyboard are laid out from the SimDevice fields for the current orientation (1 portrait, 2
''' landscape), and it serves as the browser's menu, key, popup, load and request handler.
''' device must be set before Show.
''' </summary>
Public Class iPhone
    Inherits Form
    Implements ISimulator, IGenericHandler, IMenuHandler, IKeyboardHandler, ILifeSpanHandler, ILoadHandler, IRequestHandler

    ''' <summary>
    ''' Replaced by safeLoadDev when another device is chosen; every per-orientation size, position
    ''' and image in the layout, and the user agent, are read from it, and userAgent returns an
    ''' empty string while it is Nothing.
    ''' </summary>
    Public device As SimDevice
    ''' <summary>
    ''' When True the keyboard slides up from the bottom of the browser instead of appearing at once.
    ''' </summary>
    Public animateKB As Boolean = False
    ''' <summary>
    ''' The CSS zoom factor that zoomIn, zoomOut and resetZoom change; doDocumentComplete writes it
    ''' again after each load, and the caption shows it with two decimals.
    ''' </summary>
    Public zoom As Double = 1.0
    ''' <summary>
    ''' Is Nothing until Load creates it from device, so members that touch it depend on Load having
    ''' run.
    ''' </summary>
    Public WithEvents wv As WebView

    ''' <summary>
    ''' A fresh GUID per window, made at Load; it is returned as uniqueID, passed to the address bar
    ''' key handler and stored in focusAfterLoad after a layout change while the group page is
    ''' active.
    ''' </summary>
    Private _guid As String = ""
    ''' <summary>
    ''' False from any change of IsLoading until doDocumentComplete has finished its steps; loaded()
    ''' reports it.
    ''' </summary>
    Private _loaded As Boolean = False
    Private _orientation As simOrientation = simOrientation.simPortrait
    Private _showChrome As Boolean = True
    ''' <summary>
    ''' Set True when a load starts and False once polyfills run, so whichever of the title change
    ''' or document complete comes first injects them and the other skips.
    ''' </summary>
    Private _needPolyfills As Boolean = True
    ''' <summary>
    ''' The lower-cased name of the previous property change, passed to doStdHashNavChecks alongside
    ''' the current event.
    ''' </summary>
    Private _prevProp As String = ""
    ''' <summary>
    ''' The three objects bound into the page once the browser is initialized are held here for the
    ''' window's lifetime.
    ''' </summary>
    Private _geo As GeoBind = Nothing
    Private _debugger As Debugger = Nothing
    Private _plumUI As PlumUI = Nothing

    ''' <summary>
    ''' The chrome controls are positioned and shown only while _showChrome is True.
    ''' </summary>
    Private _addressBar As New PictureBox
    Private _bottom As New PictureBox
    ''' <summary>
    ''' WithEvents so focus entering and leaving the address box shows and hides the keyboard.
    ''' </summary>
    Private WithEvents _addressBox As New TextBox
    Private WithEvents _back As New Button
    Private WithEvents _forward As New Button
    Private WithEvents _favs As New Button
    Private WithEvents _addFav As New Button
    Private _favsMenu As New ContextMenuStrip
    ''' <summary>
    ''' The keyboard image moves inside this panel, so while it slides only the part already above
    ''' the browser's bottom edge shows.
    ''' </summary>
    Private _kbArea As New Panel
    Private _kb As New PictureBox
    Private WithEvents _kbTimer As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Calls arriving from outside the window's thread are queued onto it through these delegates
    ''' with BeginInvoke or Invoke.
    ''' </summary>
    Private Delegate Sub safeGenericDelegate()
    Private Delegate Sub safeNavDelegate(ByVal url As String)
    Private Delegate Sub safeIntDelegate(ByVal n As Integer)

    ''' <summary>
    ''' Only the chrome controls are built here; the web view needs device, which is set after
    ''' construction, so it is made in Load.
    ''' </summary>
    Public Sub New()
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.StartPosition = FormStartPosition.Manual
        Me.BackgroundImageLayout = ImageLayout.Stretch
        _addressBar.SizeMode = PictureBoxSizeMode.StretchImage
        _bottom.SizeMode = PictureBoxSizeMode.StretchImage
        _kb.SizeMode = PictureBoxSizeMode.StretchImage
        _back.Text = "<"
        _forward.Text = ">"
        _favs.Text = "*"
        _addFav.Text = "+"
        _kbArea.Controls.Add(_kb)
        _kbArea.Visible = False
        ' 15 ms per tick; a keyboard 216 px tall moves 27 px per tick and is fully up after 8
        ' ticks, about 120 ms.
        _kbTimer.Interval = 15
        ' The first control is on top: the keyboard, then the address box and buttons over their
        ' images. The web view is added last, under all of them.
        Me.Controls.AddRange(New Control() {_kbArea, _addressBox, _back, _forward, _favs, _addFav, _addressBar, _bottom})
    End Sub

    ''' <summary>
    ''' Order matters: orientation comes from device before the view is created and laid out, and
    ''' layout runs only after the browser is initialized.
    ''' </summary>
    Private Sub iPhone_Load(sender As Object, e As EventArgs) Handles Me.Load
        _guid = Guid.NewGuid.ToString
        animateKB = PlumGlobals.dataAccess.animateKB
        _orientation = device.InitialOrientation
        wv = plumUtils.stdCreateWebView(device)
        wv.TabStop = True
        Me.Controls.Add(wv)
        ' Forces the control's handle to exist now so the browser can start initializing while the
        ' loop below waits.
        wv.CreateControl()
        ' Load does not return until the browser reports itself initialized, so navigate works
        ' right after Show.
        While wv.IsBrowserInitialized = False
            ' Pumping messages lets wv_PropertyChanged run for the initialization change, so the
            ' JS objects and handlers are in place before layout.
            My.Application.DoEvents()
        End While
        ' centerForm is True here, so a new window opens in the middle of the screen.
        loadAndPositionChrome(False, True, True)
    End Sub

    Private Sub iPhone_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Thumbnails are written before the main window's view reloads.
        If PlumGlobals.groupPageActive Then
            plumUtils.saveAllThumbnails()
            PlumGlobals.MainUI.wv.Reload()
        End If
    End Sub

#Region "Layout"

    ''' <summary>
    ''' With the chrome shown the client area is the device image, ChromeWidth x ChromeHeight, with
    ''' everything at its place for the orientation; without it the client area is the browser
    ''' alone. Off initial load the window keeps its centre.
    ''' </summary>
    Public Sub loadAndPositionChrome(Optional ByVal chromeOnly As Boolean = False, Optional ByVal initialLoad As Boolean = False, Optional ByVal centerForm As Boolean = False) Implements ISimulator.loadAndPositionChrome
        ' The orientation as an Integer indexes every per-orientation member of device below.
        Dim o As Integer = _orientation
        ' Taken before any resize; e.g. Left 100 and Width 400 give a centre of 300, and a new
        ' width of 600 then puts Left at 0.
        Dim center As New Point(Me.Left + Me.Width \ 2, Me.Top + Me.Height \ 2)

        ' The keyboard panel is not in this list; its visibility follows the address box focus
        ' instead.
        For Each c As Control In New Control() {_addressBar, _addressBox, _bottom, _back, _forward, _favs, _addFav}
            c.Visible = _showChrome
        Next
        If _showChrome Then
            ' With chrome, all bounds below are client coordinates inside the device image.
            Me.ClientSize = New Size(device.ChromeWidth(o), device.ChromeHeight(o))
            Me.BackgroundImage = plumUtils.LoadResourceBitmap(device.ChromeImage(o))
            wv.SetBounds(device.BrowserWindowX(o), device.BrowserWindowY(o), device.BrowserWindowWidth(o), device.BrowserWindowHeight(o))
            _addressBar.SetBounds(device.AddressBarX(o), device.AddressBarY(o), device.AddressBarWidth(o), device.AddressBarHeight(o))
            _addressBar.Image = plumUtils.LoadResourceBitmap(device.BackgroundImageAddressBar(o))
            ' The text box keeps its own height; only its position and width come from the device.
            _addressBox.SetBounds(device.AddressBarTextFieldX(o), device.AddressBarTextFieldY(o), device.AddressBarTextFieldWidth(o), _addressBox.Height)
            _back.SetBounds(device.BackButtonX(o), device.BackButtonY(o), device.BackButtonWidth(o), device.BackButtonHeight(o))
            _forward.SetBounds(device.ForwardButtonX(o), device.ForwardButtonY(o), device.ForwardButtonWidth(o), device.ForwardButtonHeight(o))
            _favs.SetBounds(device.FavButtonX(o), device.FavButtonY(o), device.FavButtonWidth(o), device.FavButtonHeight(o))
            _addFav.SetBounds(device.AddFavButtonX(o), device.AddFavButtonY(o), device.AddFavButtonWidth(o), device.AddFavButtonHeight(o))
            ' The bottom image is the area the four buttons span.
            _bottom.Bounds = Rectangle.Union(Rectangle.Union(_back.Bounds, _forward.Bounds), Rectangle.Union(_favs.Bounds, _addFav.Bounds))
            _bottom.Image = plumUtils.LoadResourceBitmap(device.BackgroundImageBottom(o))
            ' The panel's bottom edge sits on the browser's bottom edge; e.g. browser bottom 500
            ' and keyboard height 216 put its top at 284.
            _kbArea.SetBounds(wv.Left, wv.Bottom - device.KeyboardHeight(o), device.KeyboardWidth(o), device.KeyboardHeight(o))
            ' The image is the panel's size, so starting it at Top equal to the panel height hides
            ' it fully.
            _kb.Size = _kbArea.Size
            _kb.Image = plumUtils.LoadResourceBitmap(device.BackgroundImageKeyboard(o))
        Else
            Me.BackgroundImage = Nothing
            ' The client area becomes the browser alone, with the view filling it from 0,0.
            Me.ClientSize = New Size(device.BrowserWindowWidth(o), device.BrowserWindowHeight(o))
            wv.SetBounds(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
        End If

        ' centerForm takes precedence; an initial load without it leaves the position as it is.
        If centerForm Then
            Me.Left = (My.Computer.Screen.Bounds.Width - Me.Width) \ 2
            Me.Top = (My.Computer.Screen.Bounds.Height - Me.Height) \ 2
        ElseIf Not initialLoad Then
            Me.Left = center.X - Me.Width \ 2
            Me.Top = center.Y - Me.Height \ 2
        End If
        updateCaption()

        ' A layout change of a window not launched from the group page refreshes thumbnails,
        ' records this window's GUID in focusAfterLoad and reloads the main window's view.
        If PlumGlobals.groupPageActive And Not PlumGlobals.launchedFromGroupPage Then
            plumUtils.saveAllThumbnails()
            PlumGlobals.focusAfterLoad = _guid
            PlumGlobals.MainUI.wv.Reload()
        End If
    End Sub

    ''' <summary>
    ''' Uses the browser's size, not the window's, so it must run after layout; each layout and zoom
    ''' step calls it.
    ''' </summary>
    Public Sub updateCaption() Implements ISimulator.updateCaption
        ' Example caption: "320 x 356 Default 1.00".
        Me.Text = wv.Width.ToString & " x " & wv.Height.ToString & IIf(_orientation = simOrientation.simLandscape, " Rotated", " Default") & " " & FormatNumber(zoom, 2) & ""
    End Sub

    ''' <summary>
    ''' Turns to landscape only when the device allows it, and tells the page as frmResponsive does.
    ''' </summary>
    Public Sub rotate() Implements ISimulator.rotate
        ' The turn itself is queued onto the window's thread.
        Me.BeginInvoke(New safeGenericDelegate(AddressOf safeRotate))
    End Sub

    ''' <summary>
    ''' Portrait is always allowed back; in portrait on a device without landscape nothing changes
    ''' and the page is not told.
    ''' </summary>
    Private Sub safeRotate()
        Dim deg As Integer = 0
        If _orientation = simOrientation.simLandscape Then
            _orientation = simOrientation.simPortrait
        ElseIf device.EnableLandscape Then
            _orientation = simOrientation.simLandscape
            deg = 90
        Else
            Exit Sub
        End If
        ' window.orientation is set before the handler runs, so the handler reads 0 or 90.
        executeScript("window.orientation = " & deg & ";")
        executeScript("if (window.onorientationchange != undefined) { window.onorientationchange();}")
        ' Called without arguments, so the window keeps its centre.
        loadAndPositionChrome()
    End Sub

    ''' <summary>
    ''' Shows this window as device id at that device's initial orientation. The page stays and is
    ''' reloaded, so it is fetched again with the new device's user agent.
    ''' </summary>
    Public Sub loadDev(ByVal id As Integer) Implements ISimulator.loadDev
        ' Queued onto the window's thread with the id as its argument.
        Me.BeginInvoke(New safeIntDelegate(AddressOf safeLoadDev), id)
    End Sub

    Private Sub safeLoadDev(ByVal id As Integer)
        ' The device comes from the data store, and the orientation resets to that device's
        ' initial one.
        device = PlumGlobals.dataAccess.loadDevice(id)
        _orientation = device.InitialOrientation
        loadAndPositionChrome()
        ' The reload goes through OnBeforeResourceLoad, which now sends the new device's user
        ' agent.
        wv.Reload()
    End Sub

    Public Sub toggleChrome() Implements ISimulator.toggleChrome
        ' The flag flips at once; the layout is queued with all options False, so the window keeps
        ' its centre.
        _showChrome = Not _showChrome
        Me.BeginInvoke(New safeGenericDelegate(AddressOf loadAndPositionChrome))
    End Sub

    Public Sub toggleFullScreen() Implements ISimulator.toggleFullScreen

    End Sub

    ''' <summary>
    ''' Setting it changes no layout and tells the page nothing; the next loadAndPositionChrome uses
    ''' the new value.
    ''' </summary>
    Public Property orientation() As Integer Implements ISimulator.orientation
        Get
            Return _orientation
        End Get
        Set(value As Integer)
            _orientation = value
        End Set
    End Property

#End Region

#Region "Keyboard"

    Private Sub _addressBox_Enter(sender As Object, e As EventArgs) Handles _addressBox.Enter
        _kbArea.Visible = True
        ' Animated, the image starts just below the panel, Top equal to its height, and the timer
        ' raises it; otherwise it appears at Top 0.
        If animateKB Then
            _kb.Top = _kbArea.Height
            _kbTimer.Start()
        Else
            _kb.Top = 0
        End If
    End Sub

    Private Sub _addressBox_Leave(sender As Object, e As EventArgs) Handles _addressBox.Leave
        ' Stops a slide still running, so the next Enter starts again from the bottom.
        _kbTimer.Stop()
        _kbArea.Visible = False
    End Sub

    Private Sub _kbTimer_Tick(sender As Object, e As EventArgs) Handles _kbTimer.Tick
        ' Slides up an eighth of the keyboard's height per tick.
        _kb.Top = Math.Max(0, _kb.Top - Math.Max(1, _kbArea.Height \ 8))
        ' Math.Max(1, ...) keeps the step at one pixel or more, so Top always reaches 0 and the
        ' timer stops.
        If _kb.Top = 0 Then _kbTimer.Stop()
    End Sub

    Private Sub _addressBox_KeyUp(sender As Object, e As KeyEventArgs) Handles _addressBox.KeyUp
        ' Handled by plumUtils with this window's GUID and form.
        plumUtils.stdAddressBarKeyUp(_guid, Me, _addressBox, e)
    End Sub

#End Region

#Region "Buttons"

    Private Sub _back_Click(sender As Object, e As EventArgs) Handles _back.Click
        wv.Back()
    End Sub

    Private Sub _forward_Click(sender As Object, e As EventArgs) Handles _forward.Click
        wv.Forward()
    End Sub

    Private Sub _favs_Click(sender As Object, e As EventArgs) Handles _favs.Click
        ' Rebuilt on each click, so newly added favourites appear.
        _favsMenu.Items.Clear()
        plumUtils.doStdChromeFavsMenu(_favsMenu, AddressOf favsMenuItemHandler)
        ' Shown just below the button.
        _favsMenu.Show(_favs, 0, _favs.Height)
    End Sub

    Private Sub favsMenuItemHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The URL to load is read from the clicked item's Tag.
        navigate(CStr(CType(sender, ToolStripMenuItem).Tag))
    End Sub

    Private Sub _addFav_Click(sender As Object, e As EventArgs) Handles _addFav.Click
        ' Stores the current page's title and address.
        PlumGlobals.dataAccess.addFav(wv.Title, wv.Address)
    End Sub

#End Region

#Region "Browser"

    Public Sub navigate(ByVal url As String) Implements ISimulator.navigate
        ' A call made before the browser is initialized is dropped, not queued.
        If wv.IsBrowserInitialized Then
            wv.BeginInvoke(New safeNavDelegate(AddressOf safeNavigate), url)
        End If
    End Sub

    Private Sub safeNavigate(ByVal url As String)
        ' Moving the focus off the address box hides the keyboard.
        wv.Focus()
        wv.Load(url)
    End Sub

    Public Sub loadFavorite(ByVal idx As Integer) Implements ISimulator.loadFavorite
        Dim str As String = PlumGlobals.dataAccess.getFavAddress(idx)
        ' An empty or missing address for the index is ignored.
        If Len(str) <> 0 Then
            navigate(str)
        End If
    End Sub

    Public Sub reload() Implements ISimulator.reload
        ' Not marshalled itself; the file watcher handler queues it with BeginInvoke.
        wv.Reload()
    End Sub

    Public Sub focusWebView() Implements ISimulator.focusWebView
        Me.BeginInvoke(New safeGenericDelegate(AddressOf safeFocus))
    End Sub

    Private Sub safeFocus()
        wv.Focus()
    End Sub

    Public Sub showDeveloperTools() Implements ISimulator.showDeveloperTools
        wv.ShowDevTools()
    End Sub

    Public Sub zoomIn(ByVal inc As Double) Implements ISimulator.zoomIn
        If wv.IsBrowserInitialized Then
            ' E.g. zoom 1.0 with increment 0.1 gives 1.1; invariant culture writes a dot as the
            ' decimal separator whatever the locale.
            zoom += inc
            wv.ExecuteScript("document.body.style.zoom = " & zoom.ToString(Globalization.CultureInfo.InvariantCulture) & ";")
        End If
        ' The caption is updated even when the browser is not yet initialized.
        updateCaption()
    End Sub

    Public Sub zoomOut(ByVal inc As Double) Implements ISimulator.zoomOut
        ' Only steps down while zoom is above the increment, so zoom never reaches zero.
        If wv.IsBrowserInitialized AndAlso zoom > inc Then
            zoom -= inc
            wv.ExecuteScript("document.body.style.zoom = " & zoom.ToString(Globalization.CultureInfo.InvariantCulture) & ";")
        End If
        updateCaption()
    End Sub

    Public Sub resetZoom() Implements ISimulator.resetZoom
        ' The script runs only when zoom differs from 1.0.
        If wv.IsBrowserInitialized AndAlso zoom <> 1.0 Then
            zoom = 1.0
            wv.ExecuteScript("document.body.style.zoom = " & zoom.ToString(Globalization.CultureInfo.InvariantCulture) & ";")
        End If
        updateCaption()
    End Sub

    Private Sub wv_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles wv.PropertyChanged
        ' On initialization the page gets its three bound objects, then this form becomes the
        ' view's menu, load, life span, request and keyboard handler.
        If e.PropertyName.ToLowerInvariant = "isbrowserinitialized" Then
            If wv.IsBrowserInitialized Then
                _geo = New GeoBind(Me)
                wv.RegisterJsObject("__plumgps", _geo)
                _debugger = New Debugger(wv)
                wv.RegisterJsObject("__plumDev", _debugger)
                _plumUI = New PlumUI(wv, Me)
                plumUtils.doStandardTouchRegistration(wv, _plumUI)
                wv.MenuHandler = Me
                wv.LoadHandler = Me
                wv.LifeSpanHandler = Me
                wv.RequestHandler = Me
                wv.KeyboardHandler = Me
            End If
        End If
        If e.PropertyName.ToLower = "title" Then
            ' Polyfills run once per load, at the first title change or at document complete.
            If wv.IsBrowserInitialized And _needPolyfills Then
                plumUtils.doStandardPolyFills(wv, Me)
                _needPolyfills = False
            End If
        End If
        If e.PropertyName.ToLowerInvariant = "isloading" Then
            ' Any loading change clears _loaded; an end of loading queues doDocumentComplete, and
            ' a start re-arms the polyfills.
            _loaded = False
            If wv.IsLoading = False Then
                wv.BeginInvoke(New safeGenericDelegate(AddressOf doDocumentComplete))
            Else
                _needPolyfills = True
            End If
        End If
        If e.PropertyName.ToLower = "address" Then
            ' The address box is updated on the view's thread.
            wv.BeginInvoke(New safeGenericDelegate(AddressOf updateAddressBox))
        End If
        ' The hash checks see the previous property name before it is replaced by the current one.
        plumUtils.doStdHashNavChecks(e, wv, Me, _prevProp)
        _prevProp = e.PropertyName.ToLower
    End Sub

    Private Sub updateAddressBox()
        _addressBox.Text = wv.Address
    End Sub

    ''' <summary>
    ''' Steps run in order, so doStdDocComplete runs after the page is injected, the buttons are
    ''' updated and _loaded is True.
    ''' </summary>
    Private Sub doDocumentComplete()
        If _needPolyfills Then
            plumUtils.doStandardPolyFills(wv, Me)
            _needPolyfills = False
        End If
        plumUtils.doStdUIInject(wv, True)
        updateAddressBox()
        ' Back and forward are enabled only when the view's history allows them.
        _back.Enabled = wv.CanGoBack
        _forward.Enabled = wv.CanGoForward
        ' A new document drops the body style, so a non-default zoom is written again.
        If zoom <> 1.0 Then
            wv.ExecuteScript("document.body.style.zoom = " & zoom.ToString(Globalization.CultureInfo.InvariantCulture) & ";")
        End If
        _loaded = True
        plumUtils.doStdDocComplete(wv, Me)
    End Sub

    Private Sub wv_ConsoleMessage(sender As Object, e As ConsoleMessageEventArgs) Handles wv.ConsoleMessage
        ' Messages whose source, line or text contain the marker are kept out of the console.
        If InStr(e.Source & "(" & CStr(e.Line) & "): " & e.Message, "<EP_PRIVATE>") = 0 Then
            ' Source and message are HTML-encoded before being wrapped in markup, so page text
            ' shows as text in the main window's console.
            Dim msg As String = "<span style='color:gray'>" & WebUtility.HtmlEncode(e.Source) & "(" & CStr(e.Line) & "): </span>" & WebUtility.HtmlEncode(e.Message)
            PlumGlobals.MainUI.addConsoleMsg(msg)
        End If
    End Sub

#End Region

#Region "Screenshots"

    Private Sub saveScreenShot(ByVal fileName As String, Optional ByVal saveAsThumbNail As Boolean = False)
        plumUtils.saveScreenShot(wv, fileName, saveAsThumbNail)
    End Sub

    Public Sub saveQuickScreenShot() Implements ISimulator.saveQuickScreenShot
        plumUtils.saveQuickScreenShot(wv)
    End Sub

    Public Sub saveThumbNail(ByVal c As Integer) Implements ISimulator.saveThumbNail
        ' Invoke is synchronous, so the caller waits until the thumbnail file has been written.
        Me.Invoke(New safeIntDelegate(AddressOf safeSaveThumbnail), New Object() {c})
    End Sub

    Private Sub safeSaveThumbnail(ByVal c As Integer)
        ' Nothing is saved while closingAllInProgress is set.
        If PlumGlobals.closingAllInProgress = True Then
            Exit Sub
        End If
        ' threadBusy is set for the duration and cleared in Finally even if saving throws.
        PlumGlobals.threadBusy = True
        Try
            ' E.g. c = 3 writes thumb3.png in the cache folder.
            saveScreenShot(PlumGlobals.dataAccess.getCachePath() & "\" & "thumb" & CStr(c) & ".png", True)
        Finally
            PlumGlobals.threadBusy = False
        End Try
    End Sub

#End Region

#Region "ISimulator and IGenericHandler"

    ''' <summary>
    ''' Shadows Form.Close under the lower-case name so ISimulator.close maps onto the form's close.
    ''' </summary>
    Public Shadows Sub close() Implements ISimulator.close
        MyBase.Close()
    End Sub

    Public ReadOnly Property uniqueID() As String Implements ISimulator.uniqueID
        Get
            Return _guid
        End Get
    End Property

    Public ReadOnly Property frm() As Form Implements ISimulator.frm
        Get
            Return Me
        End Get
    End Property

    Public Function loaded() As Boolean Implements ISimulator.loaded
        Return _loaded
    End Function

    ''' <summary>
    ''' One method serves deviceID for both interfaces.
    ''' </summary>
    Public Function deviceID() As Integer Implements ISimulator.deviceID, IGenericHandler.deviceID
        Return device.ID
    End Function

    Public Sub executeScript(ByVal script As String) Implements IGenericHandler.executeScript
        wv.ExecuteScript(script)
    End Sub

    Public Function userAgent() As String Implements IGenericHandler.userAgent
        If Not device Is Nothing Then Return device.UserAgentString
        Return ""
    End Function

#End Region

#Region "CefSharp handlers"

    Public Function OnBeforeMenu(ByVal browser As CefSharp.IWebBrowser) As Boolean Implements CefSharp.IMenuHandler.OnBeforeMenu
        ' Returning True suppresses the browser's own context menu.
        Return True
    End Function

    Public Function OnLoadError(ByVal browser As CefSharp.IWebBrowser, ByVal url As String, ByVal errorCode As Integer, ByRef errorText As String) As Boolean Implements CefSharp.ILoadHandler.OnLoadError
        Return True
    End Function

    Public Function OnBeforePopup(ByVal browser As CefSharp.IWebBrowser, ByVal url As String, ByRef x As Integer, ByRef y As Integer, ByRef width As Integer, ByRef height As Integer) As Boolean Implements CefSharp.ILifeSpanHandler.OnBeforePopup
        ' Devtools open as their own window; any other popup is loaded into this view.
        If InStr(url, "chrome-devtools") Then
            Return False
        End If
        ' The popup's URL is loaded here and True is returned; the size and position arguments are
        ' left as they are.
        navigate(url)
        Return True
    End Function

    Public Sub OnBeforeClose(ByVal browser As CefSharp.IWebBrowser) Implements CefSharp.ILifeSpanHandler.OnBeforeClose

    End Sub

    Public Function OnBeforeBrowse(ByVal browser As CefSharp.IWebBrowser, ByVal request As CefSharp.IRequest, ByVal navigationType As CefSharp.NavigationType, ByVal isRedirect As Boolean) As Boolean Implements CefSharp.IRequestHandler.OnBeforeBrowse
        Return False
    End Function

    Public Function OnBeforeResourceLoad(ByVal browser As CefSharp.IWebBrowser, ByVal requestResponse As CefSharp.IRequestResponse) As Boolean Implements CefSharp.IRequestHandler.OnBeforeResourceLoad
        ' Every request gets the simulated device's user agent.
        Dim _headers As Dictionary(Of String, String) = requestResponse.Request.GetHeaders
        _headers("User-Agent") = userAgent()
        requestResponse.Request.SetHeaders(_headers)
        Return False
    End Function

    Public Sub OnResourceResponse(ByVal browser As CefSharp.IWebBrowser, ByVal url As String, ByVal status As Integer, ByVal statusText As String, ByVal mimeType As String, ByVal headers As WebHeaderCollection) Implements CefSharp.IRequestHandler.OnResourceResponse

    End Sub

    Public Function GetAuthCredentials(ByVal browser As CefSharp.IWebBrowser, ByVal isProxy As Boolean, ByVal host As String, ByVal port As Integer, ByVal realm As String, ByVal scheme As String, ByRef username As String, ByRef password As String) As Boolean Implements CefSharp.IRequestHandler.GetAuthCredentials
        ' The prompt names the host; the dialog is modal, so the browser waits for the answer.
        Dim authForm As New frmAuth
        authForm.Label3.Text = "The server " & host & " requires a username and password."
        Dim answered As Boolean = authForm.ShowDialog() = DialogResult.OK
        ' Read whatever the result; frmAuth fills them only on OK, so after Cancel they stay
        ' empty.
        username = authForm.user
        password = authForm.password
        authForm.Dispose()
        ' True only when OK was pressed; the form is disposed once its fields are read.
        Return answered
    End Function

    Public Function GetDownloadHandler(ByVal browser As CefSharp.IWebBrowser, ByVal mimeType As String, ByVal fileName As String, ByVal contentLength As Long, ByRef handler As CefSharp.IDownloadHandler) As Boolean Implements CefSharp.IRequestHandler.GetDownloadHandler
        Return False
    End Function

    Public Function OnKeyEvent(ByVal browser As CefSharp.IWebBrowser, ByVal type As CefSharp.KeyType, ByVal code As Integer, ByVal modifiers As Integer, ByVal isSystemKey As Boolean, ByVal isAfterJavaScript As Boolean) As Boolean Implements CefSharp.IKeyboardHandler.OnKeyEvent
        ' Key events go to plumUtils together with this window.
        Return plumUtils.OnKeyEvent(Me, browser, type, code, modifiers, isSystemKey, isAfterJavaScript)
    End Function

#End Region

End Class
