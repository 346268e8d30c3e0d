Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Imports System.ComponentModel
Imports System.Xml
Imports System.Reflection
Imports CefSharp.WinForms
Imports CefSharp

''' <summary>
''' Shared helpers for the simulator windows: each ISimulator form calls into here to build its
''' CefSharp WebView, inject page scripts, handle hot keys and address-bar input, capture
''' screenshots and thumbnails, and fill favorites menus. Many routines act on every simulator at
''' once by walking My.Application.OpenForms and filtering on ISimulator, and that same walk order
''' gives the thumbnail numbers in saveAllThumbnails and the index from getThisFormIndex. Group-page
''' refreshes rely on the shared flags groupPageActive, launchedFromGroupPage, closingAllInProgress
''' and focusAfterLoad. closeAllSimulators holds closingAllInProgress up while it closes forms, so
''' doStdDocComplete skips its thumbnail-and-reload pass during that time. Other helpers add browser
''' entries to a browsers.xml settings file and read embedded resources.
''' </summary>
Module plumUtils
    ''' <summary>
    ''' GDI block copy used by getCapture to copy the control's on-screen pixels into a bitmap's
    ''' device context. It returns False rather than throwing when the copy fails, and the result is
    ''' not checked.
    ''' </summary>
    <Runtime.InteropServices.DllImport("gdi32.dll")> _
    Private Function BitBlt(ByVal hdc As IntPtr, _
    ByVal nXDest As Integer, ByVal nYDest As Integer, _
    ByVal nWidth As Integer, ByVal nHeight As Integer, _
    ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, _
    ByVal nYSrc As Integer, _
    ByVal dwRop As TernaryRasterOperations) _
    As Boolean
    End Function

    ''' <summary>
    ''' Plain concatenation onto a fixed base address: img is neither URL-encoded nor checked for a
    ''' leading slash, so callers pass a bare relative asset path.
    ''' </summary>
    Public Function getFileImageURL(ByVal img As String) As String
        Return "http://www.aldebex.com/sim2_assets/" + img
    End Function

    ''' <summary>
    ''' Shifting left by 16 and then arithmetically right by 16 keeps only the low 16 bits,
    ''' sign-extended, so the CShort can never overflow. For example, &amp;H0001FFFF gives -1 and
    ''' &amp;H00010005 gives 5.
    ''' </summary>
    Public Function LoWord(ByVal word As Integer) As Int16
        Return CShort((word << 16) >> 16)
    End Function

    ''' <summary>
    ''' The arithmetic shift keeps the sign, so the upper 16 bits come back as a signed value:
    ''' &amp;H0001FFFF gives 1, and -65536 (&amp;HFFFF0000) gives -1.
    ''' </summary>
    Public Function HiWord(ByVal word As Integer) As Int16
        Return CShort(word >> 16)
    End Function

    ''' <summary>
    ''' Busy-waits while pumping window messages, so the UI stays responsive and events can run in
    ''' the middle of the wait. The test comes after the body, so even ms &lt;= 0 processes messages
    ''' once.
    ''' </summary>
    Public Sub delay(ByVal ms As Integer)
        Dim startTick As Integer = Environment.TickCount
        Do
            My.Application.DoEvents()
        Loop While Environment.TickCount - startTick < ms
    End Sub

    ''' <summary>
    ''' Follows the first-child link twice from the WebView control's handle, so the result is its
    ''' first grandchild window, returned as an Integer.
    ''' </summary>
    Public Function getBrowserHWND(ByVal wv As CefSharp.WinForms.WebView) As Integer
        Dim hwnd As Integer = 0
        '5 = GW_CHILD
        hwnd = CInt(GetWindow(wv.Handle, 5))
        hwnd = CInt(GetWindow(CType(hwnd, IntPtr), 5))
        Return hwnd
    End Function

    ''' <summary>
    ''' Uses ASCII, so any non-ASCII character becomes '?' before encoding. The CSS built in
    ''' stdCreateWebView is plain ASCII, so it survives intact.
    ''' </summary>
    Public Function EncodeTo64(ByVal toEncode As String) As String
        Dim returnValue As String
        Dim toEncodeAsBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(toEncode)
        returnValue = System.Convert.ToBase64String(toEncodeAsBytes)
        Return returnValue
    End Function

    Public Sub executeSelfInvoking(ByVal s As String, ByVal wv As CefSharp.WinForms.WebView)
        ' Wrapping the script in an immediately invoked function keeps its var declarations local,
        ' so repeated injections do not collide with each other or with page globals.
        Dim selfInvoke As String = "(function(){ xxx })();"
        s = Replace(selfInvoke, "xxx", s)
        wv.ExecuteScript(s)
    End Sub

    ''' <summary>
    ''' Key hook for the browser: it returns True when the key was consumed by a simulator command
    ''' and False to leave it unhandled. Per the comment below, 3 and 1027 count as Ctrl and 2 and
    ''' 1026 count as Alt. Ctrl applies a command to every open simulator and then refocuses this
    ''' one; Alt applies it only to f. Commands fire on RawKeyDown, except screenshot, rotate and
    ''' reload, which fire on KeyUp.
    ''' </summary>
    Public Function OnKeyEvent(ByVal f As ISimulator,
                               ByVal browser As IWebBrowser,
                               ByVal type As KeyType,
                               ByVal code As Integer,
                               ByVal modifiers As Integer,
                               ByVal isSystemKey As Boolean,
                               ByVal isAfterJavaScript As Boolean) As Boolean

        'currently C=3, C-90=1027, A= 2, A-8=1026
        If dataAccess.DisableHotKeys Then
            ' With hot keys disabled, every key is left unhandled, including F12 and F5.
            Return (False)
        End If

        Dim ctrl As Boolean = False
        Dim alt As Boolean = False
        Dim frm As Form

        ctrl = (modifiers = 3) Or (modifiers = 1027)
        alt = (modifiers = 2) Or (modifiers = 1026)


        'trap for developer tools
        If type = KeyType.RawKeyDown Then


            ' A plain F12 opens developer tools. With Ctrl or Alt held, it falls through to the
            ' checks below, which do not handle F12.
            If (code = Keys.F12) AndAlso (Not ctrl) AndAlso (Not alt) Then
                f.showDeveloperTools()
                Return (True)
            End If
            ' Alt+B toggles the button bar. Ctrl+B is not trapped here and falls through.
            If (modifiers = 2) Or (modifiers = 1026) Then
                'going to chrome
                If (code = Keys.B) Then
                    'b for the button bar
                    f.toggleChrome()
                    Return (True)
                End If
            End If
            Select Case modifiers
                Case 2, 1026, 3, 1027
                    ' The range F1..F2 covers only those two keys. Ctrl+F1 loads device 4 in every
                    ' open form that is an iPhone, leaving other simulator types unchanged, while
                    ' Alt+F1 switches only f. F2 works the same way with device 5.
                    If (code >= Keys.F1) And (code <= Keys.F2) Then
                        'fn keys F1 - F2
                        If (ctrl) Then
                            For Each frm In My.Application.OpenForms
                                If TypeOf frm Is ISimulator Then
                                    With DirectCast(frm, ISimulator)
                                        If TypeOf frm Is iPhone Then
                                            Select Case (code)
                                                Case Keys.F1 'f1 = iphone # 1
                                                    ' The loadDev call is skipped when the form already
                                                    ' shows that device, so pressing the key again does
                                                    ' not reload it.
                                                    If .deviceID <> 4 Then
                                                        .loadDev(4)
                                                    End If
                                                Case Keys.F2 'f2 = iphone # 2
                                                    If .deviceID <> 5 Then
                                                        .loadDev(5)
                                                    End If
                                            End Select
                                        End If
                                    End With
                                End If
                            Next
                            ' f is refocused even if none of the forms changed device.
                            f.focusWebView()
                        Else
                            ' In the Alt-only branch, focus is restored only when a device load
                            ' actually happened.
                            Select Case (code)
                                Case Keys.F1 'f1 = iphone # 1
                                    If f.deviceID <> 4 Then
                                        f.loadDev(4)
                                        f.focusWebView()
                                    End If
                                Case Keys.F2 'f2 = iphone # 2
                                    If f.deviceID <> 5 Then
                                        f.loadDev(5)
                                        f.focusWebView()
                                    End If
                            End Select
                        End If
                        ' Both keys are reported as handled, even when nothing changed.
                        Return (True)
                    End If
            End Select
            If (modifiers = 2) Or (modifiers = 3) Or (modifiers = 1026) Or (modifiers = 1027) Then
                ' Each Up or Down press changes the zoom by this fixed step of 0.01. Oemplus
                ' resets the zoom instead of stepping it.
                Dim incby As Double = 0.01
                Select Case code
                    Case Keys.Up, Keys.Down, Keys.Oemplus
                        If (code = Keys.Up) Then
                            If (ctrl) Then
                                For Each frm In My.Application.OpenForms
                                    If TypeOf frm Is ISimulator Then
                                        DirectCast(frm, ISimulator).zoomIn(incby)
                                    End If
                                Next
                                f.focusWebView()
                            Else
                                ' The single-window path refreshes f's caption after zooming. The
                                ' Ctrl path over all forms does not call updateCaption.
                                f.zoomIn(incby)
                                f.updateCaption()
                            End If
                            Return (True)
                        End If
                        If (code = Keys.Down) Then
                            If (ctrl) Then
                                For Each frm In My.Application.OpenForms
                                    If TypeOf frm Is ISimulator Then
                                        DirectCast(frm, ISimulator).zoomOut(incby)
                                    End If
                                Next
                                f.focusWebView()
                            Else
                                f.zoomOut(incby)
                                f.updateCaption()
                            End If
                            Return (True)
                        End If
                        If (code = Keys.Oemplus) Then
                            If (ctrl) Then
                                For Each frm In My.Application.OpenForms
                                    If TypeOf frm Is ISimulator Then
                                        DirectCast(frm, ISimulator).resetZoom()
                                    End If
                                Next
                                f.focusWebView()
                            Else
                                f.resetZoom()
                                f.updateCaption()
                            End If
                            Return (True)
                        End If
                End Select
            End If
            'handle favorites
            If (modifiers = 2) Or (modifiers = 3) Or (modifiers = 1026) Or (modifiers = 1027) Then
                'if it is a numeric key
                If (code >= Keys.D1) And (code <= Keys.D9) Then
                    ' The favorite number is the digit itself, so D1..D9 map to 1..9, the same
                    ' numbering doStdFavsMenu shows as Ctrl+1..Ctrl+9. D0 is outside the range, so
                    ' it is not trapped.
                    If (ctrl) Then
                        For Each frm In My.Application.OpenForms
                            If TypeOf frm Is ISimulator Then
                                DirectCast(frm, ISimulator).loadFavorite(code - Keys.D0)
                            End If
                        Next
                        f.focusWebView()
                    Else
                        f.loadFavorite(code - Keys.D0)
                    End If
                    Return (True)
                End If
            End If
        ElseIf type = KeyType.KeyUp Then

            ' KeyUp handling: screenshot and rotate need Ctrl or Alt, while the ElseIf runs only
            ' when the modifiers are none of those four values.
            If (modifiers = 2) Or (modifiers = 3) Or (modifiers = 1026) Or (modifiers = 1027) Then
                Select Case code
                    ' The screenshot is taken for Alt+P only, never for Ctrl+P. There is no Return
                    ' in this case, so the method still reports False.
                    Case Keys.P   'p for a quick screenshot
                        If Not ctrl Then
                            f.saveQuickScreenShot()
                        End If
                    Case Keys.Left, Keys.Right     'left/right arrows rotate
                        If (ctrl) Then
                            For Each frm In My.Application.OpenForms
                                If TypeOf frm Is ISimulator Then
                                    DirectCast(frm, ISimulator).rotate()
                                End If
                            Next
                            f.focusWebView()
                        Else
                            f.rotate()
                        End If


                        Return (True)
                End Select

            ElseIf (code = Keys.F5) Then
                ' f reloads, but control then reaches the final Return, so the key is reported as
                ' unhandled.
                f.reload()
            End If
        End If

        Return (False)

    End Function

    ''' <summary>
    ''' Shared KeyUp logic for every simulator's address TextBox, called with the form's own ID and
    ''' ISimulator.
    ''' </summary>
    Public Sub stdAddressBarKeyUp(ByVal formID As String, ByVal f As ISimulator, ByVal t As TextBox, ByVal e As KeyEventArgs)
        'handles stuff that is common address bar functionality
        If ((e.KeyCode >= Keys.D0) And (e.KeyCode <= Keys.D9)) Then
            ' Ctrl+Shift+digit loads that favorite number in this window only. D0 passes 0 to
            ' loadFavorite, unlike OnKeyEvent, which ignores the 0 key.
            If e.Control And e.Shift Then
                f.loadFavorite(e.KeyCode - Keys.D0)
            End If
        End If

        If (e.KeyCode = Keys.Enter) Then
            ' The scheme check runs on a lower-cased copy and finds the marker anywhere in the
            ' text, not only at the start. Either branch rebuilds the address from t.Text, so the
            ' user's original casing is kept.
            Dim tmp As String = t.Text.ToLower
            'simple url check
            If (InStr(tmp, "http://") = 0) And (InStr(tmp, "https://") = 0) _
                       And (InStr(tmp, "file:///") = 0) And (InStr(tmp, "ep://") = 0) Then
                tmp = "http://" + t.Text
            Else
                tmp = t.Text
            End If
            If (e.Control) Then
                ' Ctrl+Enter sends the address to every simulator through navAll, which navigates
                ' this form last.
                navAll(tmp, formID)
            Else
                f.navigate(tmp)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Raster-operation codes for the dwRop argument of BitBlt. getCapture uses only SRCCOPY, a
    ''' straight copy of the source pixels.
    ''' </summary>
    Enum TernaryRasterOperations As UInteger
        SRCCOPY = &HCC0020
        SRCPAINT = &HEE0086
        SRCAND = &H8800C6
        SRCINVERT = &H660046
        SRCERASE = &H440328
        NOTSRCCOPY = &H330008
        NOTSRCERASE = &H1100A6
        MERGECOPY = &HC000CA
        MERGEPAINT = &HBB0226
        PATCOPY = &HF00021
        PATPAINT = &HFB0A09
        PATINVERT = &H5A0049
        DSTINVERT = &H550009
        BLACKNESS = &H42
        WHITENESS = &HFF0062
        CAPTUREBLT = &H40000000
    End Enum

    ''' <summary>
    ''' Builds a WebView whose BrowserSettings come from the SimDevice's feature flags, plus fixed
    ''' choices shared by all devices. The WebView starts with an empty address, so the caller
    ''' navigates it afterwards.
    ''' </summary>
    Public Function stdCreateWebView(ByVal device As SimDevice) As WebView
        Dim settings As New BrowserSettings

        With settings
            .PageCacheDisabled = Not device.EnablePageCache
            .DeveloperToolsDisabled = Not device.EnableDeveloperTools
            .LocalStorageDisabled = Not device.EnableLocalStorage
            .JavaScriptDisabled = Not device.EnableJavaScript
            .WebSecurityDisabled = False
            .WebGlDisabled = Not device.EnableWebGL
            .DatabasesDisabled = Not device.EnableHTML5Databases
            .PluginsDisabled = Not device.EnableFlash
            .FileAccessFromFileUrlsAllowed = True
            .JavaDisabled = True
            .JavaScriptAccessClipboardDisallowed = True
            .UserStyleSheetEnabled = True
            .UniversalAccessFromFileUrlsAllowed = True
            .TabToLinksDisabled = True
            .SiteSpecificQuirksDisabled = True
            ' All four acceleration switches follow the single EnableGraphicsAcceleration flag
            ' together, both on or both off.
            If Not device.EnableGraphicsAcceleration Then
                .AcceleratedFiltersDisabled = True
                .AcceleratedLayersDisabled = True
                .AcceleratedPaintingDisabled = True
                .Accelerated2dCanvasDisabled = True
            Else
                .AcceleratedFiltersDisabled = False
                .AcceleratedLayersDisabled = False
                .AcceleratedPaintingDisabled = False
                .Accelerated2dCanvasDisabled = False
            End If
            .ApplicationCacheDisabled = False
            .DefaultFontSize = 15


            Dim suggestedCSS As String = ""
            Dim showSB As Boolean = False
            ' Scroll bars can be shown only for device ID 6 when ShowScrollBars is set. For every
            ' other device, the style sheet always hides them.
            If device.ID = 6 Then
                showSB = dataAccess.ShowScrollBars
            End If
            If Not showSB Then
                suggestedCSS &= " ::-webkit-scrollbar {display:none;width: 0px;}"
            End If
            '  Add "-webkit-user-drag: none" to images and links to prevent dragging by the user
            suggestedCSS &= " img {-webkit-user-drag: none;} a {-webkit-user-drag: none;} "

            suggestedCSS &= " body {-webkit-user-drag: none}"

            '  Modify default body CSS to include "cursor: default", "zoom:1".  Zoom 100% is need to prevent Webkit caret offset errors
            suggestedCSS &= " body {zoom:1; cursor: default}"

            If Not dataAccess.AllowTextSelection Then
                suggestedCSS &= " body {-webkit-user-select: none} "
            End If

            ' The user style sheet is passed inline as a base64 data URI, so no file is written.
            ' The CSS must stay ASCII because of EncodeTo64.
            .UserStyleSheetLocation = "data:text/css;charset=utf-8;base64," + _
                                              EncodeTo64(suggestedCSS)

        End With

        Return (New WebView("", settings))
    End Function


    Public Function LoadResourceBitmap(ByVal resourceName As String) As Bitmap
        Try
            ' The name gets a fixed namespace prefix. Any exception, including a resource that
            ' does not exist, gives Nothing, so callers must check for it.
            Return (New Bitmap(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("GalbeVik." + resourceName)))
        Catch ex As Exception
            Return (Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Copies the control's current on-screen pixels with BitBlt, or, where gdi32 cannot be loaded,
    ''' has the control draw itself. It returns Nothing when the control has zero width or height,
    ''' and the caller owns the returned Bitmap. The saveAsThumbNail argument has no effect here.
    ''' </summary>
    Public Function getCapture(ByVal web_view As Control, Optional ByVal saveAsThumbNail As Boolean = False) As Bitmap

        If (web_view.Width > 0) AndAlso (web_view.Height > 0) Then
            Dim width As Int32 = web_view.Width
            Dim height As Int32 = web_view.Height
            Dim g As Graphics = web_view.CreateGraphics()
            Dim sizet As Size = New Size(width, height)
            ' Creating the bitmap from the control's Graphics gives it the control's resolution,
            ' so the copy matches the screen pixel for pixel.
            Dim bmp As Bitmap = New Bitmap(sizet.Width, sizet.Height, g)

            Dim memoryGraphics As Graphics = Graphics.FromImage(bmp)
            memoryGraphics.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
            memoryGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
            memoryGraphics.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            ' Both HDCs must be released before either Graphics object is disposed or drawn with
            ' again. Both paths below release them before disposing.
            Dim dc1 As IntPtr = g.GetHdc()
            Dim dc2 As IntPtr = memoryGraphics.GetHdc


            Try
                ' BitBlt copies the visible screen area of the control, so any window overlapping
                ' it at that moment appears in the capture.
                BitBlt(dc2, 0, 0, web_view.ClientRectangle.Width, web_view.ClientRectangle.Height, dc1, 0, 0, TernaryRasterOperations.SRCCOPY)
            Catch ex As DllNotFoundException
                ' No gdi32 outside Windows: the control paints itself into the bitmap instead.
                memoryGraphics.ReleaseHdc(dc2)
                memoryGraphics.Dispose()
                ' DrawToBitmap runs only after the bitmap's HDC has been released, since GDI+
                ' cannot draw into an image while its HDC is held.
                web_view.DrawToBitmap(bmp, web_view.ClientRectangle)
                g.ReleaseHdc(dc1)
                g.Dispose()
                Return (bmp)
            End Try
            g.ReleaseHdc(dc1)
            memoryGraphics.ReleaseHdc(dc2)
            g.Dispose()
            memoryGraphics.Dispose()

            Return (bmp)
        End If
        Return (Nothing)


    End Function
    ''' <summary>
    ''' Saves what web_view shows as a PNG; as a thumbnail it is scaled down first. Both simulator
    ''' windows save their screenshots and thumbnails through this.
    ''' </summary>
    Public Sub saveScreenShot(ByVal web_view As Control, ByVal fileName As String, Optional ByVal saveAsThumbNail As Boolean = False)
        ' GDI+ writes the file itself, outside Mono's path mapping, so the path uses this system's separator.
        fileName = fileName.Replace("\", IO.Path.DirectorySeparatorChar)
        ' These offset, caption and height locals are never read.
        Dim offsetX As Integer = 0
        Dim offsetY As Integer = 0
        Dim frozenCaption As String = ""
        Dim setCaption As Boolean = False
        Dim captionHeight As Integer = 0
        Dim frozenHeight As Integer = 0

        ' Pending window messages are processed first, so the capture reflects the latest paint.
        ' If the capture returns Nothing, no file is written.
        My.Application.DoEvents()
        Dim r As Bitmap = plumUtils.getCapture(web_view, False)
        If r Is Nothing Then Exit Sub

        If saveAsThumbNail Then

            Dim s As Double = 0
            ' Thumbnail scale is 0.15 for large browsers and 0.2 otherwise. For example, a
            ' 1024x768 capture becomes 154x115, and 320x480 becomes 64x96.
            If web_view.Height >= 768 Or web_view.Width > 768 Then
                s = 0.15
            Else
                s = 0.2
            End If

            ' The source capture r and the scaled copy are not disposed after saving.
            Dim r2 As Bitmap = New Bitmap(CInt(r.Width * s), CInt(r.Height * s))
            Using g As Graphics = Graphics.FromImage(r2)
                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                g.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.HighQuality
                g.DrawImage(r, New Rectangle(0, 0, CInt(r.Width * s), CInt(r.Height * s)))
            End Using
            ' Image.Save without a format argument writes PNG here, because the encoder is chosen
            ' from the image's raw format rather than from the file extension.
            r2.Save(fileName)
        Else
            r.Save(fileName)
        End If
    End Sub

    Public Sub saveQuickScreenShot(ByVal web_view As Control)
        Dim idx As Integer = 0
        Dim dir As String = ""

        ' The screenshot folder comes from the saved settings, and shot names are joined to it
        ' with a backslash.
        dir = PlumGlobals.dataAccess.screenShotDir

        ' Picks the lowest unused number starting at 1. With shot_1 and shot_3 present, the new
        ' file is shot_2.png.
        Do
            idx += 1
        Loop Until My.Computer.FileSystem.FileExists(dir & "\" & "shot_" & idx & ".png") = False

        ' A full-size capture, not a thumbnail. If getCapture returns Nothing, no file is written
        ' but the camera sound can still play.
        saveScreenShot(web_view, dir & "\" & "shot_" & idx & ".png")

        If PlumGlobals.dataAccess.SSEffect Then
            ' WaitToComplete blocks this thread until the sound has finished.
            My.Computer.Audio.Play(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("GalbeVik.camera1.wav"), AudioPlayMode.WaitToComplete)
        End If

    End Sub

    ''' <summary>
    ''' Closes every simulator form except the one whose uniqueID equals id. Forms are gathered into
    ''' a list first, because closing a form removes it from OpenForms and would break a loop
    ''' running over that collection.
    ''' </summary>
    Public Sub closeAllSimulators(Optional ByVal id As String = "")
        Dim simfrmList As New List(Of Form)
        For Each f As Form In My.Application.OpenForms
            If TypeOf f Is ISimulator Then
                Dim fsim As ISimulator = DirectCast(f, ISimulator)
                If fsim.uniqueID <> id Then
                    simfrmList.Add(f)
                End If
            End If
        Next
        Dim safeSDel As New safeCloseAllDelegate(AddressOf safeCloseAll)
        closingAllInProgress = True
        For Each ff As Form In simfrmList
            ' Invoke runs the close on the thread that owns the form and waits for it to finish,
            ' so the flag reset below happens only after every form has been closed.
            ff.Invoke(safeSDel, New Object() {ff})
        Next
        closingAllInProgress = False
    End Sub

    ''' <summary>
    ''' Sends every simulator to url, but saves the form matching idToActivate for last so it is
    ''' navigated after all the others. With forms A, B and C and idToActivate B, the order is A, C,
    ''' B.
    ''' </summary>
    Public Sub navAll(ByVal url As String, ByVal idToActivate As String)
        Dim activeForm As Form = Nothing
        For Each f As Form In My.Application.OpenForms
            If TypeOf f Is ISimulator Then
                If DirectCast(f, ISimulator).uniqueID <> idToActivate Then
                    DirectCast(f, ISimulator).navigate(url)
                Else
                    activeForm = f
                End If
            End If
        Next
        If Not activeForm Is Nothing Then
            DirectCast(activeForm, ISimulator).navigate(url)
        End If
    End Sub

    ''' <summary>
    ''' Navigates sim. It matches safeNavigateDelegate's signature, so it can be invoked on a form's
    ''' thread.
    ''' </summary>
    Private Sub safeNavigate(ByVal sim As ISimulator, ByVal url As String)
        sim.navigate(url)
    End Sub

    Private Delegate Sub safeCloseAllDelegate(ByVal f As Form)
    ''' <summary>
    ''' The target of safeCloseAllDelegate in closeAllSimulators, so it runs on the form's own UI
    ''' thread.
    ''' </summary>
    Private Sub safeCloseAll(ByVal f As Form)
        DirectCast(f, ISimulator).close()
    End Sub

    Private Delegate Sub safeActivateMainFormDelegate()
    Private Sub safeActivateMainForm()
        ' OpenForms(0) is whichever form is first in the collection, the earliest opened form that
        ' is still open.
        My.Application.OpenForms(0).Focus()
        My.Application.OpenForms(0).BringToFront()
    End Sub

    Private Delegate Sub safeNavigateDelegate(ByVal sim As ISimulator, ByVal url As String)

    ''' <summary>
    ''' Reports True only when both the 11.0 folder under the user's LocalApplicationData and the
    ''' browsers.xml file inside it exist.
    ''' </summary>
    Public Function VS2012Installed() As Boolean
        Dim userAppPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

        If Not My.Computer.FileSystem.DirectoryExists(userAppPath + "\Microsoft\VisualStudio\11.0") OrElse _
            Not My.Computer.FileSystem.FileExists(userAppPath + "\Microsoft\VisualStudio\11.0\browsers.xml") Then
            Return (False)
        End If
        Return (True)
    End Function

    ''' <summary>
    ''' The same check as VS2012Installed, against the 12.0 folder.
    ''' </summary>
    Public Function VS2013Installed() As Boolean
        Dim userAppPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

        If Not My.Computer.FileSystem.DirectoryExists(userAppPath + "\Microsoft\VisualStudio\12.0") OrElse _
            Not My.Computer.FileSystem.FileExists(userAppPath + "\Microsoft\VisualStudio\12.0\browsers.xml") Then
            Return (False)
        End If
        Return (True)
    End Function

    ''' <summary>
    ''' Returns the 11.0 folder path when VS2012Installed passes, and an empty string otherwise.
    ''' </summary>
    Public Function getVS2012Path() As String
        Dim userAppPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        If VS2012Installed() Then
            Return (userAppPath + "\Microsoft\VisualStudio\11.0")
        Else
            Return ("")
        End If
    End Function

    ''' <summary>
    ''' Returns the 12.0 folder path when VS2013Installed passes, and an empty string otherwise.
    ''' </summary>
    Public Function getVS2013Path() As String
        Dim userAppPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        If VS2013Installed() Then
            Return (userAppPath + "\Microsoft\VisualStudio\12.0")
        Else
            Return ("")
        End If
    End Function

    ''' <summary>
    ''' Adds two Browser entries, with arguments "1" and "2", under the first BrowserInfo node of
    ''' the 11.0 browsers.xml and saves it. There is no check for existing entries, so each call
    ''' appends them again. It returns True even when the file is missing, and False only on an
    ''' exception.
    ''' </summary>
    Public Function doVSIntegration() As Boolean
        Try
            Dim userAppPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim fn As String = userAppPath + "\Microsoft\VisualStudio\11.0\browsers.xml"
            If My.Computer.FileSystem.FileExists(fn) Then
                Dim x As New XmlDocument()
                x.Load(fn)

                Dim e As XmlNode = x.SelectSingleNode("//BrowserInfo")
                If e IsNot Nothing Then
                    e.AppendChild(addIntegrationOption(x, "iPhone Simulator - AldeBex", "1"))
                    e.AppendChild(addIntegrationOption(x, "iPad Simulator - AldeBex", "2"))
                End If

                x.Save(fn)
            End If
            Return (True)
        Catch ex As Exception
            Return (False)
        End Try


    End Function

    ''' <summary>
    ''' The same as doVSIntegration, applied to the 12.0 browsers.xml.
    ''' </summary>
    Public Function doVSIntegration2013() As Boolean
        Try
            Dim userAppPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Dim fn As String = userAppPath + "\Microsoft\VisualStudio\12.0\browsers.xml"
            If My.Computer.FileSystem.FileExists(fn) Then
                Dim x As New XmlDocument()
                x.Load(fn)

                Dim e As XmlNode = x.SelectSingleNode("//BrowserInfo")
                If e IsNot Nothing Then
                    e.AppendChild(addIntegrationOption(x, "iPhone Simulator - AldeBex", "1"))
                    e.AppendChild(addIntegrationOption(x, "iPad Simulator - AldeBex", "2"))
                End If

                x.Save(fn)
            End If
            Return (True)
        Catch ex As Exception
            Return (False)
        End Try


    End Function

    ''' <summary>
    ''' Builds one Browser element pointing at the executable in the application directory. The path
    ''' is wrapped in double quotes so a directory containing spaces stays one value. args is passed
    ''' to it as the command line.
    ''' </summary>
    Private Function addIntegrationOption(ByVal doc As XmlDocument, ByVal n As String, ByVal args As String) As XmlElement
        Dim b As XmlElement = doc.CreateElement("Browser")
        Dim name As XmlElement = doc.CreateElement("Name")
        Dim path As XmlElement = doc.CreateElement("Path")
        Dim args1 As XmlElement = doc.CreateElement("Arguments")
        Dim res As XmlElement = doc.CreateElement("Resolution")
        Dim def As XmlElement = doc.CreateElement("IsDefault")
        Dim userx As XmlElement = doc.CreateElement("IsUser")
        Dim pack As XmlElement = doc.CreateElement("IsPackage")

        name.AppendChild(doc.CreateTextNode(n))
        path.AppendChild(doc.CreateTextNode("""" + My.Application.Info.DirectoryPath + "\GalbeVik.exe"""))
        args1.AppendChild(doc.CreateTextNode(args))
        res.AppendChild(doc.CreateTextNode("0"))
        def.AppendChild(doc.CreateTextNode("False"))
        userx.AppendChild(doc.CreateTextNode("True"))
        pack.AppendChild(doc.CreateTextNode("False"))

        b.AppendChild(name)
        b.AppendChild(path)
        b.AppendChild(args1)
        b.AppendChild(res)
        b.AppendChild(def)
        b.AppendChild(userx)
        b.AppendChild(pack)

        Return (b)
    End Function

    ''' <summary>
    ''' Loads the touch script from the embedded resources. InStr matches the two excluded hosts
    ''' anywhere in the lower-cased address, including query strings.
    ''' </summary>
    Public Sub injectTouchCode(ByVal wv As WebView)

        'THIS code if for old simulator touch target generation from single-points only
        If (InStr(wv.Address.ToLower, "maps.google.com") = 0) And (InStr(wv.Address.ToLower, "aldebex.com") = 0) Then
            wv.ExecuteScript(readTextResource("phantomlimb.js"))
        End If

    End Sub

    ''' <summary>
    ''' Each statement runs as a separate ExecuteScript call, at page global scope, so the objects
    ''' it declares are visible to later injections.
    ''' </summary>
    Public Sub doStandardPolyFills(ByVal wv As WebView, ByVal handler As IGenericHandler)
        With wv
            .ExecuteScript("var comPlumElectricSimulator = {};")
            .ExecuteScript("comPlumElectricSimulator.hookInstalled = true;")

            'user agent override
            .ExecuteScript("delete window.navigator.userAgent;")
            .ExecuteScript("delete navigator.userAgent;")
            ' The user agent from the handler is placed between double quotes without escaping, so
            ' it must not contain a double quote or backslash.
            .ExecuteScript("navigator.userAgent = """ + handler.userAgent + """;")
            .ExecuteScript("window.navigator.userAgent = """ + handler.userAgent + """;")
            .ExecuteScript("window.navigator.standalone = false;")

            ' Numbered scratch slots, four numbers, four strings and four objects, shared between
            ' injected scripts and the host.
            .ExecuteScript("var __pg = {};")
            .ExecuteScript("__pg.n1 = 0;")
            .ExecuteScript("__pg.n2 = 0;")
            .ExecuteScript("__pg.n3 = 0;")
            .ExecuteScript("__pg.n4 = 0;")
            .ExecuteScript("__pg.s1 = '';")
            .ExecuteScript("__pg.s2 = '';")
            .ExecuteScript("__pg.s3 = '';")
            .ExecuteScript("__pg.s4 = '';")
            .ExecuteScript("__pg.o1 = {};")
            .ExecuteScript("__pg.o2 = {};")
            .ExecuteScript("__pg.o3 = {};")
            .ExecuteScript("__pg.o4 = {};")

            'geolocation polyfills
            .ExecuteScript("window.navigator.geolocation = {};")
            ' Both lookups store the page's success callback in __pg.cb and call __plumgps.geo(),
            ' which must be available in the page. watchPosition returns no watch ID and
            ' clearWatch does nothing, so a watch behaves like a single lookup.
            .ExecuteScript("window.navigator.geolocation.getCurrentPosition = function(cb) {__pg.cb = cb;__plumgps.geo();}")
            .ExecuteScript("window.navigator.geolocation.watchPosition = function(cb, a2, options) {__pg.cb = cb;__plumgps.geo();}")
            .ExecuteScript("window.navigator.geolocation.clearWatch = function(i) { }")

            .ExecuteScript("window.DeviceOrientationEvent = function() { return(true); }")

        End With


    End Sub

    ''' <summary>
    ''' The resource name is prefixed with the running assembly's name. A missing resource gives
    ''' Nothing from GetManifestResourceStream, and the StreamReader constructor then throws
    ''' ArgumentNullException.
    ''' </summary>
    Public Function readTextResource(ByVal resName As String) As String
        Using sr As StreamReader = New StreamReader(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name() + "." + resName))
            Return sr.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' The same as readTextResource, but with a fixed namespace prefix instead of the assembly
    ''' name.
    ''' </summary>
    Public Function readTextResourceOld(ByVal resName As String) As String
        Using sr As StreamReader = New StreamReader(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("GalbeVik." + resName))
            Return sr.ReadToEnd()
        End Using
    End Function

    Public Sub doStandardTouchRegistration(ByVal wv As WebView, ByVal plumui As PlumUI)

        ' Fingertip cursors are forced off whenever touch simulation is off, whatever the saved
        ' setting says.
        plumui._simTouchEvents = dataAccess.simTouchEvents
        If dataAccess.simTouchEvents Then
            plumui._showFingertipCursors = dataAccess.showFingertipCursors
        Else
            plumui._showFingertipCursors = False
        End If
        ' The settings are copied onto plumui before it is registered, so the page-side __plumui
        ' object sees them from the start.
        wv.RegisterJsObject("__plumui", plumui)

    End Sub

    ''' <summary>
    ''' Numbers simulators from 1 in OpenForms order, matching getThisFormIndex. Any exception ends
    ''' the loop silently, so forms after a failing one get no thumbnail.
    ''' </summary>
    Public Sub saveAllThumbnails()
        Try
            Dim thumbNumber As Integer = 0
            For Each frm As Form In My.Application.OpenForms
                If TypeOf frm Is ISimulator Then
                    thumbNumber += 1
                    DirectCast(frm, ISimulator).saveThumbNail(thumbNumber)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Public Sub doStdHashNavChecks(ByVal e As PropertyChangedEventArgs, ByVal wv As WebView, ByVal sim As ISimulator, ByVal prevProp As String)
        ' And evaluates both flags. The property name is compared case-insensitively, but prevProp
        ' must be exactly "address".
        If groupPageActive And Not launchedFromGroupPage Then
            If e.PropertyName.ToLower = "contentsheight" And prevProp = "address" Then
                saveAllThumbnails()
                ' focusAfterLoad records which simulator should get focus once the main page
                ' finishes reloading.
                focusAfterLoad = sim.uniqueID
                MainUI.wv.Reload()
            End If
        End If

    End Sub

    Public Sub doStdDocComplete(ByVal wv As WebView, ByVal sim As ISimulator)
        ' Skipped while closeAllSimulators is running, so closing many forms does not trigger a
        ' thumbnail pass for each one.
        If groupPageActive AndAlso Not closingAllInProgress Then
            saveAllThumbnails()
            If Not launchedFromGroupPage Then
                focusAfterLoad = sim.uniqueID
                MainUI.wv.Reload()
            Else
                ' A load started from the group page clears the flag and still refreshes the main
                ' page, but leaves focusAfterLoad unchanged.
                launchedFromGroupPage = False
                MainUI.wv.Reload()
            End If
        End If
    End Sub

    Public Sub doStdUIInject(ByVal wv As WebView, ByVal iOSSimulator As Boolean)


        ' With touch simulation on, none of the injections below run on the two excluded hosts.
        If dataAccess.simTouchEvents AndAlso (InStr(wv.Address.ToLower, "aldebex.com") <> 0) Then
            Exit Sub
        End If
        If dataAccess.simTouchEvents AndAlso (InStr(wv.Address.ToLower, "maps.google.com") <> 0) Then
            Exit Sub
        End If

        ' this code adds a dimmer overlay to the page, hidden until needed
        Dim addCode As String = "(function(){ xxx })();"

        Dim dimmer As String = ""
        ' The overlay is a fixed black layer covering the full viewport at 75% opacity, added to
        ' document.body and then hidden. It needs a body element to exist when this runs.
        dimmer &= "var __plumdimmer = document.createElement('div');"
        dimmer &= "__plumdimmer.id = '__plumDimmer';"
        dimmer &= "__plumdimmer.style.position = 'fixed';"
        dimmer &= "__plumdimmer.style.left = 0;"
        dimmer &= "__plumdimmer.style.top = 0;"
        dimmer &= "__plumdimmer.style.width = '100%';"
        dimmer &= "__plumdimmer.style.height = '100%';"
        dimmer &= "__plumdimmer.style.opacity = .75;"
        dimmer &= "__plumdimmer.style.backgroundColor = 'black';"
        dimmer &= "__plumdimmer.style.zIndex = 5000;"
        dimmer &= "document.body.appendChild(__plumdimmer);"
        dimmer &= "__plumdimmer.style.display = 'none';"
        addCode = Replace(addCode, "xxx", dimmer)
        With wv
            .ExecuteScript(addCode)
            ' injectTouchCode checks the two hosts itself, so the touch script is also kept off
            ' them when touch simulation is off.
            injectTouchCode(wv)
            wv.ExecuteScript(getDisableHTML5DropdownCode())
        End With
    End Sub

    Private Function getDisableHTML5DropdownCode() As String
        Dim addCode As String = ""
        ' Only date inputs that already carry a value attribute get the handler. Its default
        ' action is cancelled on click, and each match is logged to the console.
        addCode &= "var _epDateTest = document.querySelectorAll(""input[value][type='date']"");"
        addCode &= "for (var _epi = 0; _epi < _epDateTest.length; _epi++) {"
        addCode &= "console.log('found date ' + _epi);"
        addCode &= "_epDateTest[_epi].addEventListener('click', function(e) {e.preventDefault();console.log('date click prevent default');return(false);}, false);"
        addCode &= "}"

        Return (addCode)

    End Function

    ''' <summary>
    ''' Returns a 1-based position among open simulator forms in OpenForms order, or 0 when sim is
    ''' not found.
    ''' </summary>
    Public Function getThisFormIndex(ByVal sim As ISimulator) As Integer
        Dim i As Integer = 0
        For Each frm As Form In My.Application.OpenForms
            If TypeOf frm Is ISimulator Then
                i += 1
                If DirectCast(frm, ISimulator).uniqueID = sim.uniqueID Then
                    Return (i)
                End If
            End If
        Next
        Return (0)
    End Function

    Public Delegate Sub favsMenuItemHandlerDelegate(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Rebuilds the menu from the stored favorites. The first nine items show Ctrl+1..Ctrl+9, which
    ''' is display text only; the keys are handled by OnKeyEvent. Each item's Tag holds the URL for
    ''' favsMenuHandler.
    ''' </summary>
    Public Sub doStdFavsMenu(ByVal toolFavs As ToolStripMenuItem, ByVal favsMenuHandler As EventHandler)
        'chromes renders goofy on expansion to left
        toolFavs.DropDownDirection = ToolStripDropDownDirection.Right
        ' Clearing first stops repeated calls from duplicating items. Handlers attached to the old
        ' items are not removed.
        toolFavs.DropDownItems.Clear()
        Dim favlist As List(Of favorite) = dataAccess.loadAllFavs

        Dim i As Integer = 0
        For Each fav As favorite In favlist
            Dim tmi As ToolStripMenuItem

            i += 1
            tmi = New ToolStripMenuItem()
            tmi.Text = fav.favName
            tmi.Tag = fav.URL
            If i <= 9 Then
                tmi.ShortcutKeyDisplayString = "Ctrl+" + CStr(i)
            End If
            AddHandler tmi.Click, favsMenuHandler
            toolFavs.DropDownItems.Add(tmi)
        Next

    End Sub

    ''' <summary>
    ''' The same items as doStdFavsMenu, but the strip is not cleared first, so each call appends
    ''' the full list again after whatever items are already there.
    ''' </summary>
    Public Sub doStdChromeFavsMenu(ByVal strip As ContextMenuStrip, ByVal favsMenuHandler As EventHandler)
        Dim favlist As List(Of favorite) = dataAccess.loadAllFavs

        Dim i As Integer = 0
        For Each fav As favorite In favlist
            Dim tmi As ToolStripMenuItem

            i += 1
            tmi = New ToolStripMenuItem()
            tmi.Text = fav.favName
            tmi.Tag = fav.URL
            If i <= 9 Then
                tmi.ShortcutKeyDisplayString = "Ctrl+" + CStr(i)
            End If
            AddHandler tmi.Click, favsMenuHandler
            strip.Items.Add(tmi)
        Next

    End Sub

    ''' <summary>
    ''' Returns the digest as 32 lowercase hex characters. The text is encoded with
    ''' Encoding.Default, so the same string can hash differently on systems with different default
    ''' code pages.
    ''' </summary>
    Private Function MD5Hash(ByVal str As String) As String
        Dim md5Service As MD5 = MD5.Create()
        Dim hashBytes As Byte() = md5Service.ComputeHash(System.Text.Encoding.Default.GetBytes(str))
        Dim s As New StringBuilder
        For i As Integer = 0 To hashBytes.Length - 1
            s.AppendFormat("{0:x2}", hashBytes(i))
        Next
        Return s.ToString
    End Function

End Module
