Imports CefSharp.WinForms
Imports CefSharp

''' <summary>
''' Serves as the controller behind the main window's embedded browser. Page scripts call its public
''' members through the "__plumui" object. It answers by running jQuery snippets in the page,
''' opening simulator forms and saving settings through the shared dataAccess object. It also takes
''' the CefSharp menu, life-span and request callbacks for the same web view once the browser
''' reports that it is initialized.
''' </summary>
Public Class MainUIHandler
    Implements CefSharp.IMenuHandler, ILifeSpanHandler, IRequestHandler

    ''' <summary>
    ''' Each page names itself with one of these strings when it calls domReady. The same strings
    ''' select the per-page setup in safeDOMReady and the highlighted tab in injectNav, so a page
    ''' that passes any other string gets only the navigation bar.
    ''' </summary>
    Private Const PAGE_MAIN As String = "main"
    Private Const PAGE_CONSOLE As String = "console"
    Private Const PAGE_FAVS As String = "favs"
    Private Const PAGE_SETTINGS As String = "settings"
    Private Const PAGE_IPHONE_SETTINGS As String = "iphone_settings"
    Private Const PAGE_IPAD_SETTINGS As String = "ipad_settings"
    Private Const PAGE_RESPONSIVE_SETTINGS As String = "responsive_settings"
    Private Const PAGE_GROUP As String = "group-control"
    Private Const PAGE_GPS As String = "gps"
    Private Const PAGE_HELP As String = "help"
    Private Const PAGE_ABOUT As String = "about"

    ''' <summary>
    ''' Maps an "id,forceRez" key to the Environment.TickCount of the last accepted launch for that
    ''' key. safeLoadDevice reads it to drop repeats that arrive within a second of each other.
    ''' </summary>
    Private _lastLoadDeviceCall As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' These two flags make each notice appear on the first main-page load that sees its condition.
    ''' They are never reset, so later visits to the main page skip the notice for as long as this
    ''' handler exists.
    ''' </summary>
    Private _showedCacheWasClearedMsg As Boolean = False
    Private _showedSSDirResetMsg As Boolean = False

    ''' <summary>
    ''' Filled in doDocumentComplete from plumUtils.getBrowserHWND after every finished load.
    ''' </summary>
    Private _browserHwnd As Integer = 0
    ''' <summary>
    ''' True only while the console page is the current page. addConsoleMsg checks it to decide
    ''' whether to push new output into the page straight away.
    ''' </summary>
    Private _consoleVisible As Boolean = False
    ''' <summary>
    ''' Holds HTML fragments in arrival order. The list keeps growing until clearConsole replaces it
    ''' with a fresh list that holds only the three banner lines.
    ''' </summary>
    Private _consoleContents As ArrayList
    ''' <summary>
    ''' These fields hold the id picked in a confirm prompt until the matching answer method uses
    ''' it. The answer method then resets it to 0, so each prompt/answer pair works on a single
    ''' selection.
    ''' </summary>
    Private _selectedRefreshDir As Integer
    Public WithEvents wv As CefSharp.WinForms.WebView
    Private _frmMain As frmMain
    Private _didInitialNavInject As Boolean = False
    Private _selectedUA As Integer = 0
    Private _selectedFav As Integer = 0

    ' ===============================================
    ' ==
    ' ==          Instantiation / Initializers
    ' ==
    ' ===============================================

    Sub New(ByVal f As frmMain)
        ' The form has to be stored before doNewWebViewInstance runs, because that method adds the
        ' web view to _frmMain.Controls.
        _frmMain = f

        ' Blocks until the browser is initialized. initializeConsole calls wv.ExecuteScript next,
        ' so the web view must exist before that call.
        doNewWebViewInstance()

        initializeConsole()

    End Sub

    Private Sub initializeConsole()
        ' Replaces the list rather than emptying it, then seeds the three banner lines. Any page
        ' script that rebuilds from getConsoleContents therefore starts with just the banner.
        _consoleContents = Nothing
        _consoleContents = New ArrayList
        _consoleContents.Add("<span style='color:gray;font-weight:bold'>BelreRio - Javascript Output Console.</span>")
        _consoleContents.Add("<span style='color:gray'>console.log() statements will be echoed here from all simulator instances.</span>")
        _consoleContents.Add("<span style='color:gray'>Note: Full developer tools can be invoked from simulators using F12 when a simulator has focus.</span>")
        ' Asks the current page to redraw its console. Pages without a refreshConsole function
        ' just raise a script error inside the browser.
        wv.ExecuteScript("refreshConsole();")
    End Sub

    ' ===============================================
    ' ==
    ' ==      Functions/Methods Available to JS
    ' ==
    ' ===============================================

    '  Call this from a J/S context to clear the console
    Public Sub clearConsole()
        ' Besides resetting the list, this also re-runs refreshConsole in the page, so the visible
        ' console shows the banner lines again.
        initializeConsole()
    End Sub

    ' Launches a new ISimulator
    Private Delegate Sub loadDeviceDelegate(ByVal id As Integer, ByVal forceRez As Integer, ByVal source As Integer)
    Private Delegate Sub safeLoadDeviceDelegate(ByVal id As Integer, ByVal forceRez As Integer)
    Private Delegate Sub safeNavDelegate(ByVal url As String)
    Private Delegate Sub safeShow()

    ''' <summary>
    ''' Runs on the UI thread, either marshalled by loadDevice or called directly in command-line
    ''' mode. It decides between an iPhone form and a responsive form from the device id, and it
    ''' owns the command-line launch flags.
    ''' </summary>
    Private Sub safeLoadDevice(ByVal id As Integer, ByVal forceRez As Integer, ByVal source As Integer)


        ' CefSharp invokes whatever function this method is bound to many times in different threads for an unknown reason
        ' this is a hack to try to prevent this

        ' A call for another device or resolution (as launchAll makes) is no repeat.
        Dim key As String = id & "," & forceRez
        ' Example: two calls for device 6 at rez 0 at ticks 5000 and 5600 give 600 ≤ 1000, so the
        ' second is dropped. A call at tick 6200 measures against 5000 and goes through, and then
        ' stores 6200.
        If _lastLoadDeviceCall.ContainsKey(key) AndAlso System.Environment.TickCount - _lastLoadDeviceCall(key) <= 1000 Then
            Exit Sub
        Else
            ' The time is stored only for accepted calls, so a burst of repeats is measured
            ' against the first accepted call and not against the latest rejected one.
            _lastLoadDeviceCall(key) = System.Environment.TickCount
        End If

        ' Swaps the shared dataAccess instance for a new one before reading the device. Every
        ' other member of this class that touches dataAccess then works on this new instance.
        dataAccess = Nothing
        dataAccess = New DataAccess()
        ' When loadDevice returns Nothing for the id, the whole If below is skipped and no window
        ' opens.
        Dim d As SimDevice = dataAccess.loadDevice(id)

        Dim i As iPhone = Nothing

        If Not (d Is Nothing) Then

            ' source 2 is from group page
            If source = 2 Then launchedFromGroupPage = True

            ' Devices 4 and 5 share the iPhone form, and the device object decides how it behaves.
            ' Any other id, such as 6, falls through to frmResponsive.
            If d.ID = 5 Or d.ID = 4 Then

                i = New iPhone
                ' The launch source goes in Tag, where other code can read which caller opened the
                ' window. Here, 2 marks the group page, as noted above, and doDocumentComplete
                ' passes 3.
                i.Tag = source
                i.device = d
                i.Show()

                ' A command-line launch opens its URL only once, because the flag and URL are
                ' cleared straight after. Later launches then fall into the Else branch and open
                ' the default page.
                If commandLineLaunch Then
                    CType(i, ISimulator).navigate(commandLineURL)
                    commandLineLaunch = False
                    commandLineURL = ""
                    If launchCmdLineHidden Then
                        ' In command-line mode the main window either disappears or is minimized,
                        ' depending on launchCmdLineHidden. The responsive branch below only ever
                        ' minimizes.
                        _frmMain.Visible = False
                    Else
                        _frmMain.WindowState = FormWindowState.Minimized
                    End If
                    ' userLaunchedNewInstances records whether this window came from the user
                    ' (True) or from the command line (False).
                    userLaunchedNewInstances = False
                Else

                    userLaunchedNewInstances = True

                    CType(i, ISimulator).navigate(dataAccess.defaultPage)

                End If


            Else

                Dim r As frmResponsive = New frmResponsive
                r.device = d
                r.Tag = source
                ' A forceRez of 0 keeps the resolution stored on the device. Any other value, such
                ' as a resolution id passed by launchAll, overrides it for this window only.
                If forceRez <> 0 Then r.overrideResolution = forceRez

                r.Show()

                If commandLineLaunch Then
                    CType(r, ISimulator).navigate(commandLineURL)
                    commandLineLaunch = False
                    commandLineURL = ""
                    _frmMain.WindowState = FormWindowState.Minimized
                    userLaunchedNewInstances = False
                Else

                    userLaunchedNewInstances = True

                    CType(r, ISimulator).navigate(dataAccess.defaultPage)

                End If


            End If

        End If

    End Sub

    ''' <summary>
    ''' This is the entry point from page script and from doDocumentComplete. Outside command-line
    ''' mode it queues safeLoadDevice on the main form's thread and returns before the window
    ''' exists.
    ''' </summary>
    Public Sub loadDevice(ByVal id As Integer, ByVal forceRez As Integer, ByVal source As Integer)

        ' Only need to listen for command line launch jobs here, the rest are invoked from the UI thread
        If commandLineLaunch Then
            ' In command-line mode the launch runs directly on the calling thread, with no
            ' marshalling.
            safeLoadDevice(id, forceRez, source)
            Exit Sub
        End If

        Dim s As loadDeviceDelegate = New loadDeviceDelegate(AddressOf safeLoadDevice)
        ' BeginInvoke does not wait, so the caller cannot see whether safeLoadDevice launched a
        ' window or dropped the call as a repeat.
        _frmMain.BeginInvoke(s, id, forceRez, source)

    End Sub

    ' Loads a URL in the main webview
    Public Sub Navigate(ByVal url As String)

        ' Added this to prevent errors occuring when user hits back button 
        ' monkey coded a fix ;)
        If Not wv.IsBrowserInitialized Then
            ' Calls made before CefSharp reports the browser as initialized are dropped quietly,
            ' without queuing.
            Return
        End If

        Dim s As safeNavDelegate = New safeNavDelegate(AddressOf safeNavigate)
        ' The Load is queued onto the web view's own thread, so Navigate returns before navigation
        ' starts.
        wv.BeginInvoke(s, url)

    End Sub

    ' This function is called from CefWrapper for console.log() calls on all pages/frames.
    '  Any calls to console.log() will appear in this output console
    Public Sub addConsoleMsg(ByVal s As String)

        ' Every message is kept, whether or not the console page is showing. A later visit to the
        ' console page shows the whole backlog through updateConsoleContents.
        _consoleContents.Add(s)
        If _consoleVisible Then
            updateConsoleContents()
        End If

    End Sub

    ''' <summary>
    ''' Returns the same text that updateConsoleContents pushes, but raw rather than
    ''' JavaScript-encoded, for page script that pulls the contents itself.
    ''' </summary>
    Public Function getConsoleContents() As String

        Dim c As String = ""
        Dim s As String
        For Each s In _consoleContents
            ' Double quotes become single quotes and each entry ends with a line break. Example:
            ' the entry say "hi" becomes say 'hi'<br>.
            c += Replace(s, Chr(34), "'") & "<br>"
        Next

        Return c

    End Function

    Private Sub updateConsoleContents()
        Dim c As String = ""
        Dim s As String
        For Each s In _consoleContents
            c += Replace(s, Chr(34), "'") & "<br>"
        Next
        ' The joined HTML is JavaScript-string-encoded and wrapped in double quotes, so it arrives
        ' in updateConsole as one string literal whatever the log text holds.
        wv.ExecuteScript("updateConsole(" & Chr(34) & System.Web.HttpUtility.JavaScriptStringEncode(c) & Chr(34) & ");")

    End Sub


    ' ===============================================
    ' ==
    ' ==          Methods Called Internally
    ' ==
    ' ===============================================

    Private Sub safeNavigate(ByVal url As String)
        ' This is reached only through the BeginInvoke in Navigate, after Navigate has checked
        ' that the browser is initialized.
        wv.Load(url)
    End Sub


    ' ===============================================
    ' ==
    ' ==          IMenuHandler Interface
    ' ==
    ' ===============================================
    Public Function OnBeforeMenu(ByVal browser As IWebBrowser) As Boolean Implements IMenuHandler.OnBeforeMenu
        ' Returns True for every request, so every context-menu request in the main web view is
        ' reported to CefSharp as handled.
        Return True
    End Function

    Public Function OnBeforePopup(ByVal browser As CefSharp.IWebBrowser, ByVal url As System.String, ByRef x As System.Int32, ByRef y As System.Int32, ByRef width As System.Int32, ByRef height As System.Int32) As System.Boolean Implements CefSharp.ILifeSpanHandler.OnBeforePopup
        ' Returns False for every popup, and the ByRef size and position values are left as
        ' CefSharp passed them.
        Return False
    End Function


    ' ===============================================
    ' ==
    ' ==          UI Building Subs
    ' ==
    ' ===============================================

    Private Sub createWebView()

        ' These settings apply only to the main UI browser created here, not to simulator windows.
        Dim b = New CefSharp.BrowserSettings

        ' Basically think of this as an initializer, this syntax is allowed in VB
        With b
            .AcceleratedCompositingEnabled = False
            .FileAccessFromFileUrlsAllowed = True
            .JavaScriptDisabled = False
            .WebSecurityDisabled = True
            .UserStyleSheetEnabled = True
            .UniversalAccessFromFileUrlsAllowed = True
            .XssAuditorEnabled = False
            .DefaultFontSize = 16

            .HyperlinkAuditingDisabled = True
            .DeveloperToolsDisabled = True
            .SiteSpecificQuirksDisabled = False

            Dim css As String
            ' The stylesheet blocks dragging and text selection across the UI pages and gives them
            ' a slim rounded scrollbar. The final rule fixes the scrollbar end buttons at a 3px
            ' transparent block.
            css = "img {-webkit-user-drag: none;} a {-webkit-user-drag: none;} body {-webkit-user-select: none; -webkit-user-drag: none; cursor: default} "

            css += "::-webkit-scrollbar {width: 10px;} ::-webkit-scrollbar-track {-webkit-box-shadow: inset 0 0 6px rgba(0,0,0,0.3); -webkit-border-radius: 10px; border-radius: 10px;} ::-webkit-scrollbar-thumb {-webkit-border-radius: 10px;border-radius: 10px;background: rgba(0,0,0,.25); -webkit-box-shadow: inset 0 0 6px rgba(0,0,0,0.5); } ::-webkit-scrollbar-thumb:window-inactive {background: rgba(0,0,0,0.4); } "

            css += "::-webkit-scrollbar-button:start:decrement,"
            css += "::-webkit-scrollbar-button:end:increment {"
            css += "    height: 3px;"
            css += "    display: block;"
            css += "    background-color: transparent;"
            css += "}"
            ' The CSS is given as a base64 data URI rather than a file, so the stylesheet needs no
            ' file on disk.
            .UserStyleSheetLocation = "data:text/css;charset=utf-8;base64," & plumUtils.EncodeTo64(css)
        End With

        ' The browser starts with an empty address. Pages load later through Navigate or through
        ' links.
        wv = New CefSharp.WinForms.WebView("", b)

    End Sub

    Private Sub _wv_ConsoleMessage(ByVal sender As Object, ByVal e As CefSharp.ConsoleMessageEventArgs) Handles wv.ConsoleMessage
        ' Handled in cefwrapper, callback is addConsoleMsg()
    End Sub

    Private Sub _wv_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles wv.LocationChanged

    End Sub

    Private Sub _wv_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles wv.PropertyChanged

        ' This runs each time the initialized flag changes. The JS object and the three handlers
        ' are attached only when the new value is True, so page script cannot reach __plumui
        ' before then.
        If e.PropertyName.ToLowerInvariant = "isbrowserinitialized" Then
            If wv.IsBrowserInitialized Then
                doJavascriptBindings()
                ' These assignments make this instance the menu, life-span and request handler,
                ' which is why the Implements clause lists those interfaces.
                wv.MenuHandler = Me
                wv.LifeSpanHandler = Me
                wv.RequestHandler = Me
            End If
        End If

        If e.PropertyName.ToLowerInvariant = "isloading" Then

            ' When loading ends, the document-complete work is queued onto the web view's thread
            ' and is not run inside the property-changed callback.
            If Not wv.IsLoading Then
                Dim z As safeShow = New safeShow(AddressOf doDocumentComplete)
                wv.BeginInvoke(z)
            Else

                ' When a load of the group-control page starts, thumb1 to thumb12 are deleted from
                ' the cache folder. setupGroupPage then finds them missing and asks each simulator
                ' for a fresh thumbnail.
                If InStr(wv.Address, "ep://group-control") <> 0 Then

                    ' ensure group control page thumbs are live by flushing the cache

                    Dim i As Integer = 0

                    Try
                        For i = 1 To 12
                            If My.Computer.FileSystem.FileExists(dataAccess.getCachePath() & "\thumb" & i & ".png") Then
                                Try
                                    ' A file that cannot be deleted is skipped, and the loop moves
                                    ' on to the next number.
                                    My.Computer.FileSystem.DeleteFile(dataAccess.getCachePath() & "\thumb" & i & ".png")
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                    Catch ex As Exception
                        ' Continue
                    End Try

                    ' This runs after the deletions. The Exit Sub that follows only ends the
                    ' load-start branch.
                    plumUtils.saveAllThumbnails()

                End If

                Exit Sub

            End If

        End If

    End Sub

    Private Delegate Sub safeActivateDelegate(ByVal f As Form)

    Public Sub doDocumentComplete()

        Static didReadCondition As Boolean = False

        ' The browser window handle is refreshed after each finished load.
        _browserHwnd = plumUtils.getBrowserHWND(wv)

        ' Load a specific device if in commandline mode, from group control
        If commandLineLaunch Then
            ' Source 3 tags the window as a command-line launch from this method. safeLoadDevice
            ' clears commandLineLaunch, so this branch fires on one finished load only.
            loadDevice(commandLineType, 0, 3)
            _frmMain.WindowState = FormWindowState.Minimized
        End If

    End Sub

    Private Sub doJavascriptBindings()

        ' JS Objects/Functions bound to objects in global space
        wv.RegisterJsObject("__plumui", Me)

    End Sub

    Private Sub doNewWebViewInstance()

        Me.createWebView()
        ' CreateControl makes the control build its window without being shown, which lets the
        ' browser begin initializing before the control is placed on the form.
        Me.wv.CreateControl()
        Me.wv.Dock = DockStyle.Fill
        ' Pumps Windows messages until CefSharp reports the browser as initialized. The
        ' constructor does not return until then, and it has no timeout.
        Do While Not wv.IsBrowserInitialized
            My.Application.DoEvents()
        Loop

        ' The control joins the form only after initialization, filling the form's client area
        ' because of the Dock setting above.
        _frmMain.Controls.Add(Me.wv)

    End Sub

    ' ===============================================
    ' ==
    ' ==          Respond to DOM Ready
    ' ==
    ' ===============================================

    Private Delegate Sub safeDOMReadyDelegate(ByVal page As String)

    ''' <summary>
    ''' Pages call this with their page-name constant once their DOM is ready. The real work is
    ''' queued onto the web view's thread.
    ''' </summary>
    Public Sub domReady(ByVal page As String)
        Dim s As safeDOMReadyDelegate = New safeDOMReadyDelegate(AddressOf safeDOMReady)
        wv.BeginInvoke(s, page)
    End Sub

    Private Sub safeDOMReady(ByVal page As String)

        ' These resets run for every page. groupPageActive and the instances table come back only
        ' when the page is group-control.
        groupPageActive = False
        frmMain.tblInstances.Visible = False

        _consoleVisible = False

        ' The navigation bar is rebuilt on every page load, and the tab matching page is marked
        ' active.
        injectNav(page)

        Select Case page
            Case PAGE_MAIN

                If Not dataAccess.purchasedFullProduct Then
                    ' Example: daysLeft 3 shows "You have 3 days remaining" and daysLeft 1 shows
                    ' "1 day". The escaped quotes \' keep the inline style inside the
                    ' single-quoted JavaScript string.
                    Dim i As String = "$('#trialDetails').html('<strong style=\'font-size:12pt\'>You have " & daysLeft & IIf(daysLeft > 1, " days", " day") & " remaining</strong> in the free trial period.');"
                    wv.ExecuteScript(i)
                    wv.ExecuteScript("$('#trialDays').show();")
                End If

                If Not _showedCacheWasClearedMsg Then
                    If cacheWasJustCleared Then
                        _showedCacheWasClearedMsg = True
                        wv.ExecuteScript("$('#cacheMsg').show();")
                    End If
                End If

                If Not _showedSSDirResetMsg Then
                    If ssDirWasJustReset Then
                        _showedSSDirResetMsg = True
                        ' The folder path is JavaScript-encoded because it is placed inside a
                        ' single-quoted script string, where a backslash or quote would otherwise
                        ' change the string.
                        wv.ExecuteScript("$('#ssDirDetails').text('Quick screen shot directory set to " & System.Web.HttpUtility.JavaScriptStringEncode(dataAccess.screenShotDir) & "');")
                        wv.ExecuteScript("$('#ssDirMsg').show();")
                    End If
                End If

            Case PAGE_CONSOLE

                _consoleVisible = True
                ' Marks the console as visible before pushing, so messages that arrive while this
                ' page is open are pushed at once by addConsoleMsg.
                updateConsoleContents()

            Case PAGE_GROUP

                groupPageActive = True
                ' groupPageActive is set before setupGroupPage fills the thumbnails.
                setupGroupPage()

            Case PAGE_SETTINGS

                setupSettingsPage()

            Case PAGE_IPHONE_SETTINGS

                ' The number passed is the device id: 4 for the iPhone page, 5 for the iPad page
                ' and 6 for the responsive page.
                setupIOSSettingsPage(4)

            Case PAGE_IPAD_SETTINGS

                setupIOSSettingsPage(5)

            Case PAGE_RESPONSIVE_SETTINGS

                setupIOSSettingsPage(6)
                setupResponsivePage()

            Case PAGE_GPS

                setupGPSPage()

            Case PAGE_FAVS

                setupFavsPage()

            Case PAGE_ABOUT

                setupAboutPage()

        End Select

    End Sub

    ''' <summary>
    ''' On a purchased copy the page shows the licence email and serial fields. Otherwise it builds
    ''' a trial notice with a purchase button that calls back into purchaseNow. The version line and
    ''' release-notes button are added in both cases.
    ''' </summary>
    Private Sub setupAboutPage()

        If dataAccess.purchasedFullProduct Then
            wv.ExecuteScript("$('#deactivateLic').show();")
            wv.ExecuteScript("$('#licInfo').show();")
            wv.ExecuteScript("$('#licName').html('<b>" & dataAccess.email & "</b>');")
            wv.ExecuteScript("$('#sn').html(' Serial Number: <b>" & dataAccess.aWebKitVersion & "</b>');")
        Else
            Dim purchaseBtn As String = "<br><br><a href='#' style='font-size:11pt' class='btn btn-success' onclick='__plumui.purchaseNow();'>Purchase or Activate Now</a>"
            Dim plumLogo As String = "<a style='position:relative;top:-1px' href='ep://PLUM_HOME.html'><img src='ep://logo_tiny.png' /></a>"
            ' The whole notice is one double-quoted JavaScript literal, so every attribute inside
            ' purchaseBtn and plumLogo uses single quotes. Here daysLeft = 1 reads "1 day" and any
            ' other count reads "days".
            wv.ExecuteScript("$('#trial').html(" & Chr(34) & "This is a trial version.  You have <strong>" & daysLeft & IIf(daysLeft = 1, " day", " days") & "</strong> remaining in the trial period." & purchaseBtn & "<br><br>Thanks for trying the product.<br><div style='position:relative;left:22px'>- The " & plumLogo & "  team</div>" & Chr(34) & ");")
            wv.ExecuteScript("$('#trial').show();")
        End If

        ' The release-notes button calls __plumui.showReleaseNotes, which opens a URL built from
        ' APP_VERSION.
        Dim relNotesBtn As String = " <br><br><a id='relNotes' style='font-size:9pt;position:relative;left:5px' onclick='__plumui.showReleaseNotes();' class='btn btn-success'>View Release Notes</a>"
        wv.ExecuteScript("$('#aboutVer').html(" & Chr(34) & "<strong>Installed Version:</strong> BelreRio 2012 v" & dataAccess.APP_VERSION & relNotesBtn & Chr(34) & ");")

    End Sub

    ' ===============================================
    ' ==
    ' ==          Setup UI Routines
    ' ==
    ' ===============================================

    Public Sub setupGroupPage()

        ' Get the active simulators
        Dim p As PictureBox = Nothing
        ' Every error in building the thumbnail grid is swallowed by the empty Catch, and the
        ' focus step after the Try still runs.
        Try

            Dim i As Integer = 0
            Dim x As Integer

            ' First all fifteen picture boxes are blanked, hidden and reset to white, so boxes
            ' left over from a simulator that has since closed do not linger.
            For x = 1 To 15
                p = frmMain.tblInstances.Controls.Item("PictureBox" & x)
                p.Image = Nothing
                p.Visible = False
                p.BackColor = Color.White
            Next

            ' Simulators fill the boxes in OpenForms order. Example: if the second and fourth open
            ' forms are simulators, they take PictureBox1 and PictureBox2 and read thumb1.png and
            ' thumb2.png.
            For Each f As Form In My.Application.OpenForms
                If TypeOf (f) Is ISimulator Then
                    i += 1

                    p = frmMain.tblInstances.Controls.Item("PictureBox" & i)

                    ' clear.
                    p.Image = Nothing

                    ' If a thumbnail has not been saved for this instance
                    If Not My.Computer.FileSystem.FileExists(dataAccess.getCachePath() & "\thumb" & i & ".png") Then
                        ' The simulator is asked to write thumb<i>.png under the same index its
                        ' box uses, so the file read below matches this box.
                        CType(f, ISimulator).saveThumbNail(i)
                    End If

                    Dim ms As System.IO.MemoryStream
                    ' The file is read fully into memory first, so the Bitmap is built from the
                    ' stream and not from the file on disk.
                    ms = New System.IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(dataAccess.getCachePath() & "\thumb" & i & ".png"))
                    Dim bm As System.Drawing.Bitmap
                    bm = New Bitmap(ms)
                    Dim thumbCopy As Object
                    ' The image shown is a clone. That lets the original bitmap and its stream be
                    ' disposed a few lines later while the box keeps its picture.
                    thumbCopy = bm.Clone()
                    p.Image = thumbCopy
                    ' Tag holds the simulator form, so the box can be tied back to its window.
                    p.Tag = f
                    p.Visible = True

                    ' A fully transparent simulator gets a red border colour, which marks it apart
                    ' from visible ones.
                    If f.Opacity = 0.0 Then
                        p.BackColor = Color.Red
                    Else
                        p.BackColor = Color.White
                    End If

                    bm.Dispose()
                    ms.Dispose()
                    ms = Nothing

                    ' Ensures the progress bar moves when update takes longer and may prevent a bug in the UI animation for the group control window
                    My.Application.DoEvents()

                End If
            Next

            frmMain.tblInstances.Visible = True

            ' The label's wording follows the count: 0 gives "No Active Simulator Instances", 1
            ' the singular and 3 gives "3 Active Simulator Instances".
            If i > 0 Then
                If i = 1 Then
                    wv.ExecuteScript("$('#activeMsg').text('1 Active Simulator Instance');")
                Else
                    wv.ExecuteScript("$('#activeMsg').text('" & i & " Active Simulator Instances');")
                End If
            Else
                wv.ExecuteScript("$('#activeMsg').text('No Active Simulator Instances');")
            End If
        Catch ex As Exception

        End Try

        ' If focusAfterLoad holds an id, the simulator with that uniqueID is activated through its
        ' own BeginInvoke. The id is cleared first, so focus moves once, and the loop stops at the
        ' first match.
        If Len(focusAfterLoad) Then
            For Each f As Form In My.Application.OpenForms
                If TypeOf (f) Is ISimulator Then
                    If CType(f, ISimulator).uniqueID = focusAfterLoad Then
                        focusAfterLoad = ""
                        Dim s As safeActivateDelegate = New safeActivateDelegate(AddressOf safeFormActivate)
                        f.BeginInvoke(s, f)
                        Exit Sub
                    End If
                End If
            Next
        End If

    End Sub

    Private Sub safeFormActivate(ByVal f As Form)
        f.Activate()
    End Sub

    Private Sub setupGPSPage()

    End Sub

    Private Sub updateCacheFlagUI()
        ' The yes/no markers on the settings page follow dataAccess.needToClearCache, so exactly
        ' one of them is visible.
        If dataAccess.needToClearCache() Then
            wv.ExecuteScript("$('#yesClear').show();")
            wv.ExecuteScript("$('#noClear').hide();")
        Else
            wv.ExecuteScript("$('#noClear').show();")
            wv.ExecuteScript("$('#yesClear').hide();")
        End If
    End Sub

    Public Sub defaultsPrompt()
        ' This only opens the confirm dialog. The page's answer comes back through resetDefaults.
        wv.ExecuteScript("$('#dialogResetDefaults').modal({backdrop: true, keyboard:true});")
    End Sub

    ' ===============================================
    ' ==
    ' ==          Clear Cache Dialog Box
    ' ==
    ' ===============================================

    Public Sub clearCache()
        wv.ExecuteScript("$('#dialogClearCache').modal({backdrop: true, keyboard:true});")
    End Sub

    ''' <summary>
    ''' Yes schedules the cache reset for the next restart and no clears that schedule. Either way
    ''' the dialog closes and the markers are refreshed from the stored flag.
    ''' </summary>
    Public Sub clearCacheAnswer(ByVal answer As Boolean)

        If answer Then
            dataAccess.resetCacheOnNextRestart()
        Else
            dataAccess.clearCacheResetFlag()
        End If

        wv.ExecuteScript("$('#dialogClearCache').modal('hide');")

        updateCacheFlagUI()

    End Sub

    ' ===============================================
    ' ==
    ' ==          Navigation Sub
    ' ==
    ' ===============================================

    Private Sub injectNav(ByVal page As String)

        Dim html As String = ""

        ' Example: with page "favs", only the Favorites item gets class='active', and every other
        ' item gets an empty class attribute.
        html += "<li class='" & IIf(page = PAGE_MAIN, "active", "") & "'>"
        html += "<a href='ep://main.html'>Home</a>"
        html += "</li>"

        html += "<li class='" & IIf(page = PAGE_IPHONE_SETTINGS, "active", "") & "'>"
        html += "<a href='ep://iphonesettings.html'>iPhone</a>"
        html += "</li>"
        html += "<li class='" & IIf(page = PAGE_IPAD_SETTINGS, "active", "") & "'>"
        html += "<a href='ep://ipadsettings.html'>iPad</a>"
        html += "</li>"

        html += "<li class='" & IIf(page = PAGE_RESPONSIVE_SETTINGS, "active", "") & "'>"
        html += "<a href='ep://responsivesettings.html'>Responsive</a>"
        html += "</li>"

        html += "<li class='" & IIf(page = PAGE_GROUP, "active", "") & "'>"
        html += "<a href='ep://group-control.html'>GroupControl</a>"
        html += "</li>"

        html += "<li class='" & IIf(page = PAGE_GPS, "active", "") & "'>"
        html += "<a href='https://www.vendor.example/ems2012a/map2.html'>GPS</a>"
        html += "</li>"

        html += "<li class='" & IIf(page = PAGE_CONSOLE, "active", "") & "'>"
        html += "<a href='ep://console.html'>Console</a>"
        html += "</li>"

        html += "<li class='" & IIf(page = PAGE_FAVS, "active", "") & "'>"
        html += "<a href='ep://favs.html'>Favorites</a>"
        html += "</li>"

        html += "<li class='" & IIf(page = PAGE_SETTINGS, "active", "") & "'>"
        html += "<a href='ep://settings.html'>Settings</a>"
        html += "</li>"

        html += "<li class='" & IIf(page = PAGE_HELP, "active", "") & "'>"
        html += "<a href='ep://help.html'>Help</a>"
        html += "</li>"

        html += "<li class='" & IIf(page = PAGE_ABOUT, "active", "") & "'>"
        html += "<a href='ep://about.html'>License</a>"
        html += "</li>"

        html += "<li>"
        ' The logo item is the last one and is never marked active.
        html += "<a class='brand pull-right' href='main.html'><img style='position:relative;left:18px;top:-2px;display:inline' src='ep://logo_head.png' /></a>"
        html += "</li>"

        ' All attributes in the list use single quotes, so wrapping the whole string in double
        ' quotes makes it a valid JavaScript string literal for $('#nav').html.
        html = ChrW(34) & html & ChrW(34)

        wv.ExecuteScript("$('#nav').html(" & html & ");")

    End Sub


    ' ===============================================
    ' ==
    ' ==          iOS Page on_load
    ' ==
    ' ===============================================

    Private Sub setupIOSSettingsPage(ByVal deviceID As Integer)

        ' The user-agent options are rebuilt first, so the select's .val() call below has the
        ' device's option to choose.
        refreshUACombo(deviceID)

        Dim d As SimDevice = dataAccess.loadDevice(deviceID)

        ' The number is written into the script as a bare value for the user-agent select, and
        ' orientation follows the same way on the next step.
        wv.ExecuteScript("$('#ua').val(" & d.UserAgentID & ");")

        wv.ExecuteScript("$('#orient').val(" & d.InitialOrientation & ");")

        ' CHECK CACHE
        If d.EnablePageCache Then
            wv.ExecuteScript("$('#chkCache').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkCache').prop('checked', false);")
        End If

        ' WebGL
        If d.EnableWebGL Then
            wv.ExecuteScript("$('#chkWebGL').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkWebGL').prop('checked', false);")
        End If

        ' Hardware Graphics Acceleration
        If d.EnableGraphicsAcceleration Then
            wv.ExecuteScript("$('#chkGraphics').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkGraphics').prop('checked', false);")
        End If

        ' JavaScript
        If d.EnableJavaScript Then
            wv.ExecuteScript("$('#chkJS').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkJS').prop('checked', false);")
        End If

        ' Same Origin Policy
        If d.DisableSameOriginPolicy Then
            wv.ExecuteScript("$('#chkSameOrigin').prop('checked', false);")
        Else
            wv.ExecuteScript("$('#chkSameOrigin').prop('checked', true);")
        End If

        ' GeoLocation
        If d.EnableGeoLocation Then
            wv.ExecuteScript("$('#chkGeo').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkGeo').prop('checked', false);")
        End If

        ' SQL DBs
        If d.EnableHTML5Databases Then
            wv.ExecuteScript("$('#chkSQL').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkSQL').prop('checked', false);")
        End If

        ' Local
        If d.EnableLocalStorage Then
            wv.ExecuteScript("$('#chkLocal').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkLocal').prop('checked', false);")
        End If

        ' session
        If d.EnableSessionStorage Then
            wv.ExecuteScript("$('#chkSession').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkSession').prop('checked', false);")
        End If

        ' developer tools
        If d.EnableDeveloperTools Then
            wv.ExecuteScript("$('#chkDevTools').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkDevTools').prop('checked', false);")
        End If


        ' Responsive settings-only fields
        If d.ID = 6 Then

            ' ShowScrollBars is kept as a number, and any non-zero value ticks the box.
            ' iOSSettingsChanged stores -1 for ticked, which this reads as checked.
            If dataAccess.ShowScrollBars <> 0 Then
                wv.ExecuteScript("$('#chkScrollBars').prop('checked', true);")
            Else
                wv.ExecuteScript("$('#chkScrollBars').prop('checked', false);")
            End If

            ' Plugins - Depricated, Not fully supported
            If d.EnableFlash Then
                wv.ExecuteScript("$('#chkPlugins').prop('checked', true);")
            Else
                wv.ExecuteScript("$('#chkPlugins').prop('checked', false);")
            End If

            ' Responsive Settings / Resolution
            setupResponsivePage()

        End If

    End Sub

    ''' <summary>
    ''' The list is filtered by device: 5 asks getUserAgents for "iPad" agents, 4 for "iPhone", and
    ''' every other id passes an empty string.
    ''' </summary>
    Private Sub refreshUACombo(ByVal deviceID As Integer)

        Dim html As String = ""

        Dim v As List(Of userAgent)
        Dim tmp As String = ""

        If deviceID = 5 Then
            tmp = "iPad"
        ElseIf deviceID = 4 Then
            tmp = "iPhone"
        Else
            tmp = ""
        End If

        v = dataAccess.getUserAgents(False, tmp)

        For Each ua As userAgent In v

            ' The description and raw agent string are HTML-encoded. The raw string rides along in
            ' a data-ua attribute, and the option value is the agent id.
            html &= "<option data-ua='" & System.Net.WebUtility.HtmlEncode(ua.ua) & "' value='" & ua.id & "'>" & System.Net.WebUtility.HtmlEncode(ua.desc) & "</option>"

        Next

        ' The options contain only single-quoted attributes, so they fit in one double-quoted
        ' script literal.
        wv.ExecuteScript("$('#ua').html(" & Chr(34) & html & Chr(34) & ");")

        Dim d As SimDevice = dataAccess.loadDevice(deviceID)
        ' The device's stored agent is reselected, so rebuilding the list does not change what the
        ' page shows as chosen.
        wv.ExecuteScript("$('#ua').val(" & d.UserAgentID & ");")

    End Sub

    ' ===============================================
    ' ==
    ' ==          Global Settings Page
    ' ==
    ' ===============================================

    Private Sub setupSettingsPage()

        updateCacheFlagUI()

        ' auto_proxy_detect is read with a default of 0, so the box is ticked only when the stored
        ' value is exactly 1.
        If dataAccess.getGlobalPref("auto_proxy_detect", 0) = 1 Then
            wv.ExecuteScript("$('#chkAutoProxy').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkAutoProxy').prop('checked', false);")
        End If


        If dataAccess.animateKB Then
            wv.ExecuteScript("$('#chkKB').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkKB').prop('checked', false);")
        End If

        If dataAccess.SSEffect Then
            wv.ExecuteScript("$('#chkScreenShotSound').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkScreenShotSound').prop('checked', false);")
        End If

        If dataAccess.DisableHotKeys Then
            wv.ExecuteScript("$('#chkDisableHotKeys').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkDisableHotKeys').prop('checked', false);")
        End If

        If dataAccess.AllowTextSelection Then
            wv.ExecuteScript("$('#chkAllowTextSelection').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkAllowTextSelection').prop('checked', false);")
        End If

        If dataAccess.showFingertipCursors Then
            wv.ExecuteScript("$('#chkFingers').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkFingers').prop('checked', false);")
        End If

        If dataAccess.simTouchEvents() Then
            wv.ExecuteScript("$('#chkTouchEvents').prop('checked', true);")
        Else
            wv.ExecuteScript("$('#chkTouchEvents').prop('checked', false);")
        End If

        ' The default page URL is JavaScript-encoded because it sits inside a single-quoted script
        ' string.
        wv.ExecuteScript("$('#defaultPage').val('" & System.Web.HttpUtility.JavaScriptStringEncode(dataAccess.defaultPage) & "');")

        updateRefreshDirsList()
        updateSSDirList()

    End Sub

    Private Sub updateRefreshDirsList()

        Dim html As String = ""
        Dim i As Integer = 0
        ' The header row is added on the first pass of the loop only. With no directories, html
        ' stays empty and the table is hidden.
        For Each d In dataAccess.getRefreshDirs()

            If i = 0 Then
                html &= "<tr style='font-weight:bold'><td width='90%' style='text-align:center'>Directory</td><td width='10%'>&nbsp;</td></tr>"
            End If
            ' Backslashes are doubled because the row ends up inside a double-quoted script
            ' literal. Example: C:\sites becomes C:\\sites in the script and shows as C:\sites on
            ' the page.
            html &= "<tr><td style='text-overflow: ellipsis;font-weight:normal'>" & Replace(d.dir, "\", "\\") & "</td><td><button style='width:100%' onclick='__plumui.deleteRefreshDirPrompt(" & d.id & ");' class='btn btn-danger'>Delete</button></td></tr>"

            i += 1
        Next

        If Len(html) Then
            wv.ExecuteScript("$('#autoList').show();")
        Else
            wv.ExecuteScript("$('#autoList').hide();")
        End If

        wv.ExecuteScript("$('#autoList').html(" & Chr(34) & html & Chr(34) & ");")

    End Sub


    Private Sub updateSSDirList()

        Dim html As String = ""
        ' html always holds the header and one row, so Len(html) is never zero and the #ssDir
        ' table is always shown.
        html &= "<tr style='font-weight:bold'><td width='95%' style='text-align:center'>Directory</td></tr>"
        html &= "<tr><td style='text-overflow: ellipsis;font-weight:normal'>" & Replace(dataAccess.screenShotDir, "\", "\\") & "</td></tr>"

        If Len(html) Then
            wv.ExecuteScript("$('#ssDir').show();")
        Else
            wv.ExecuteScript("$('#ssDir').hide();")
        End If

        wv.ExecuteScript("$('#ssDir').html(" & Chr(34) & html & Chr(34) & ");")

    End Sub


    ' delete autorefresh dir dialog box
    Public Sub deleteRefreshDirPrompt(ByVal id As Integer)
        wv.ExecuteScript("$('#dialogDeleteDir').modal({backdrop: true, keyboard:true});")
        _selectedRefreshDir = id
    End Sub

    Public Sub deleteRefreshDir(ByVal del As Boolean)

        If del Then
            ' The row is removed only on a yes answer. The file-system watchers are refreshed on
            ' both answers.
            dataAccess.deleteRefreshDir(_selectedRefreshDir)
            updateRefreshDirsList()
        End If

        wv.ExecuteScript("$('#dialogDeleteDir').modal('hide');")

        _selectedRefreshDir = 0

        updateFileSystemWatchers()


    End Sub

    ' ===============================================
    ' ==
    ' ==          Favorites Page
    ' ==
    ' ===============================================

    Private Sub setupFavsPage()
        updateFavsList()
    End Sub

    Private Sub updateCustomUAList()

        Dim html As String = ""
        Dim i As Integer = 0
        ' Passing True asks getUserAgents for custom agents, and the empty filter means no device
        ' filter.
        Dim l As List(Of userAgent) = dataAccess.getUserAgents(True, "")
        For Each u In l

            If i = 0 Then
                html &= "<tr style='font-weight:bold'><td style='text-align:center'>Description</td><td style='text-align:center'>User-Agent String</td><td width='8%'>&nbsp;</td></tr>"
            End If
            ' Description and agent text are HTML-encoded, and each Delete button passes the agent
            ' id back to deleteUAPrompt.
            html &= "<tr><td style='text-overflow: ellipsis;font-weight:normal'>" & System.Net.WebUtility.HtmlEncode(u.desc) & "</td><td style='text-overflow: ellipsis;width:70%'>" & System.Net.WebUtility.HtmlEncode(u.ua) & "</td><td width='8%'><button onclick='__plumui.deleteUAPrompt(" & u.id & ");' class='btn btn-danger'>Delete</button></td></tr>"

            i += 1
        Next

        If Len(html) Then
            wv.ExecuteScript("$('#CustomUserAgents').show();")
        Else
            wv.ExecuteScript("$('#CustomUserAgents').hide();")
        End If

        wv.ExecuteScript("$('#CustomUserAgents').html(" & Chr(34) & html & Chr(34) & ");")

        ' The responsive page's user-agent select is rebuilt afterwards, so it matches the custom
        ' list as it now stands.
        refreshUACombo(6)

    End Sub

    Public Sub deleteUAPrompt(ByVal id As Integer)

        ' The id is remembered for deleteUA. The dialog text is fixed and does not show which
        ' agent was picked.
        _selectedUA = id

        Dim ua As userAgent = dataAccess.loadUA(id)

        wv.ExecuteScript("$('#uaPromptText').html(" & Chr(34) & "Are you sure you want to delete this user-agent?" & Chr(34) & ");")
        wv.ExecuteScript("$('#dialogDeleteUA').modal({backdrop: true, keyboard:true});")

    End Sub

    Public Sub deleteUA(ByVal b As Boolean)

        If b Then
            ' Device 6 is loaded before the delete so its stored agent id can be compared with the
            ' one being removed.
            Dim d As SimDevice = dataAccess.loadDevice(6)
            dataAccess.deleteUA(_selectedUA)

            If d.UserAgentID = _selectedUA Then
                ' Only the responsive device is checked. If it was using the deleted agent, it is
                ' moved to agent id 13.
                dataAccess.setuserAgentForDevice(6, 13)
            End If
            updateCustomUAList()
        End If

        wv.ExecuteScript("$('#dialogDeleteUA').modal('hide');")

        ' The selection is cleared whether or not the delete went ahead.
        _selectedUA = 0

    End Sub

    Public Sub showAddUA()

        wv.ExecuteScript("$('#requiredFieldMissingUA').hide();")
        wv.ExecuteScript("$('#dialogAddUA').modal({backdrop: true, keyboard:true});")

    End Sub

    Public Sub addUA(ByVal add As Boolean)

        If add Then

            Dim fav As String
            Dim u As String

            ' The values are read back from the page with EvaluateScript and cast to String.
            fav = CType(wv.EvaluateScript("$('#UADesc').val();"), String)
            u = CType(wv.EvaluateScript("$('#UAStr').val();"), String)

            ' Both description and agent string must be non-empty. If either is empty, the warning
            ' shows and the dialog stays open.
            If Len(fav) > 0 AndAlso Len(u) > 0 Then

                wv.ExecuteScript("$('#UADesc').val('');")
                wv.ExecuteScript("$('#UAStr').val('');")

                wv.ExecuteScript("$('#requiredFieldMissingUA').hide();")
                wv.ExecuteScript("$('#dialogAddUA').modal('hide');")

                ' The list is rebuilt only when dataAccess.addUA reports success.
                If dataAccess.addUA(fav, u) Then updateCustomUAList()

            Else

                wv.ExecuteScript("$('#requiredFieldMissingUA').show();")

            End If

        Else

            wv.ExecuteScript("$('#requiredFieldMissingUA').hide();")

        End If

        ' The inputs are cleared on every path, including when the warning is shown.
        wv.ExecuteScript("$('#UADesc').val('');")
        wv.ExecuteScript("$('#UAStr').val('');")


    End Sub


    Private Sub updateFavsList()

        Dim html As String = ""
        ' i starts at 1 so it doubles as the shortcut number. After the loop, i > 1 means at least
        ' one favourite was listed.
        Dim i As Integer = 1
        Dim shortCut As String = ""

        For Each f In dataAccess.getFavorites()

            If i = 1 Then
                html &= "<tr style='font-weight:bold'><td style='text-align:center'>Favorite Name</td><td style='text-align:center;width:70px'>Shortcut</td><td style='text-align:center;width:40%'>URL</td><td width='15%'>&nbsp;</td></tr>"
            End If

            ' Only the first nine favourites show a shortcut label. Example: with eleven
            ' favourites, rows 1–9 show (ctrl-1) to (ctrl-9) and rows 10 and 11 show n/a.
            If i <= 9 Then
                shortCut = " (ctrl-" & i & ")"
            Else
                shortCut = "n/a"
            End If

            ' Name and URL are HTML-encoded. The Edit and Del buttons send the favourite id to
            ' showEditFav and deleteFavPrompt.
            html &= "<tr><td><span style='text-overflow: ellipsis;font-weight:normal'>" & System.Net.WebUtility.HtmlEncode(f.favName) & "</span></td><td style='text-align:center' nowrap>" & shortCut & "</td><td style='text-overflow: ellipsis;'>" & System.Net.WebUtility.HtmlEncode(f.URL) & "</td><td width='15%'><button style='text-align:center;width:47%' onclick='__plumui.showEditFav(" & f.id & ");' class='btn btn-success'>Edit</button>&nbsp;&nbsp;<button style='width:47%' onclick='__plumui.deleteFavPrompt(" & f.id & ");' class='btn btn-danger'>Del</button></td></tr>"

            i = i + 1

        Next

        wv.ExecuteScript("$('#favsList').html(" & Chr(34) & html & Chr(34) & ");")

        If i > 1 Then
            wv.ExecuteScript("$('#favsList').show();")
        Else
            wv.ExecuteScript("$('#favsList').hide();")
        End If

    End Sub

    Public Sub showEditFav(ByVal id As Integer)

        ' The id is kept for editFavComplete, which saves against it.
        _selectedFav = id

        wv.ExecuteScript("$('#requiredFieldMissingFavEdit').hide();")

        Dim f As favorite = dataAccess.loadFav(id)

        ' The name and URL are JavaScript-encoded because each goes inside a double-quoted script
        ' literal for .val().
        wv.ExecuteScript("$('#editFavName').val(" & Chr(34) & System.Web.HttpUtility.JavaScriptStringEncode(f.favName) & Chr(34) & ");")
        wv.ExecuteScript("$('#editFavURL').val(" & Chr(34) & System.Web.HttpUtility.JavaScriptStringEncode(f.URL) & Chr(34) & ");")

        wv.ExecuteScript("$('#dialogEditFav').modal({backdrop: true, keyboard:true});")

    End Sub


    ''' <summary>
    ''' Empty fields on save show the warning and keep the dialog open. A cancel hides both the
    ''' warning and the dialog.
    ''' </summary>
    Public Sub editFavComplete(ByVal saveIT As Boolean)

        If saveIT Then

            Dim fav As String
            Dim u As String

            fav = CType(wv.EvaluateScript("$('#editFavName').val();"), String)
            u = CType(wv.EvaluateScript("$('#editFavURL').val();"), String)

            If Len(fav) > 0 AndAlso Len(u) > 0 Then

                wv.ExecuteScript("$('#requiredFieldMissingFavEdit').hide();")
                wv.ExecuteScript("$('#dialogEditFav').modal('hide');")

                ' The list is rebuilt only when editFav reports success.
                If dataAccess.editFav(_selectedFav, fav, u) Then updateFavsList()

            Else

                wv.ExecuteScript("$('#requiredFieldMissingFavEdit').show();")

            End If

        Else

            wv.ExecuteScript("$('#requiredFieldMissingFavEdit').hide();")
            wv.ExecuteScript("$('#dialogEditFav').modal('hide');")

        End If

        wv.ExecuteScript("$('#editFavName').html('');")
        wv.ExecuteScript("$('#editFavURL').html('');")

    End Sub


    Public Sub addFav(ByVal add As Boolean)

        If add Then

            Dim fav As String
            Dim u As String

            fav = CType(wv.EvaluateScript("$('#favName').val();"), String)
            u = CType(wv.EvaluateScript("$('#favURL').val();"), String)

            ' The same rule as addUA applies: both name and URL must be non-empty before the
            ' favourite is saved.
            If Len(fav) > 0 AndAlso Len(u) > 0 Then

                wv.ExecuteScript("$('#requiredFieldMissingFav').hide();")
                wv.ExecuteScript("$('#dialogAddFav').modal('hide');")

                If dataAccess.addFav(fav, u) Then updateFavsList()

            Else

                wv.ExecuteScript("$('#requiredFieldMissingFav').show();")

            End If

        Else

            wv.ExecuteScript("$('#requiredFieldMissingFav').hide();")

        End If

        ' The add dialog's inputs are cleared on every path.
        wv.ExecuteScript("$('#favName').val('');")
        wv.ExecuteScript("$('#favURL').val('');")

    End Sub

    Public Sub showAddFav()

        wv.ExecuteScript("$('#requiredFieldMissingFav').hide();")
        wv.ExecuteScript("$('#dialogAddFav').modal({backdrop: true, keyboard:true});")

    End Sub

    Public Sub deleteFavPrompt(ByVal id As Integer)

        _selectedFav = id

        Dim f As favorite = dataAccess.loadFav(id)

        wv.ExecuteScript("$('#favPromptText').html(" & Chr(34) & "Are you sure you want to delete this favorite?" & Chr(34) & ");")
        wv.ExecuteScript("$('#dialogDeleteFav').modal({backdrop: true, keyboard:true});")

    End Sub

    Public Sub deleteFav(ByVal b As Boolean)

        ' In a single-line If the statement after the colon belongs to Then as well, so
        ' updateFavsList runs only when b is True.
        If b Then dataAccess.deleteFav(_selectedFav) : updateFavsList()

        wv.ExecuteScript("$('#dialogDeleteFav').modal('hide');")

        _selectedFav = 0

    End Sub

    ' ===============================================
    ' ==
    ' ==          Responsive Page
    ' ==
    ' ===============================================

    Private Sub setupResponsivePage()

        updateRezCombo()
        updateCustomUAList()

        ' Calculate initial hidden state of delete button and button caption
        Dim r As resolution = dataAccess.loadResolution(dataAccess.ResponsiveRez)

        If r.system Then
            wv.ExecuteScript("$('#deleteRez').hide();")
        Else
            wv.ExecuteScript("$('#deleteRez').show();")
        End If

        updateLaunchButtonCaption(r)

    End Sub

    Private Sub updateLaunchButtonCaption(ByVal r As resolution)
        Dim tmp As String
        ' A Nothing resolution leaves the caption as it was. Example: width 320 and height 480
        ' gives "Launch 320 x 480".
        If Not (r Is Nothing) Then
            tmp = "Launch " & r.width & " x " & r.height
            wv.ExecuteScript("$('#launchResponsive').text('" & tmp & "');")
        End If
    End Sub


    Public Sub rezChange()

        ' The selected option's value is cast to Integer and becomes the new stored ResponsiveRez.
        Dim rID As Integer = CType(wv.EvaluateScript("$('#responsiveRez').val();"), Integer)
        Dim r As resolution = dataAccess.loadResolution(rID)
        dataAccess.ResponsiveRez = r.id

        If r.system Then
            wv.ExecuteScript("$('#deleteRez').hide();")
        Else
            wv.ExecuteScript("$('#deleteRez').show();")
        End If

        updateLaunchButtonCaption(r)

    End Sub


    Public Sub promptDeleteRez()
        wv.ExecuteScript("$('#dialogDeleteRez').modal('show');")
    End Sub

    Public Sub deleteRez(ByVal del As Boolean)
        If del Then
            ' The resolution removed is the one currently selected in the page, not necessarily
            ' the stored ResponsiveRez.
            Dim rID As Integer = CType(wv.EvaluateScript("$('#responsiveRez').val();"), Integer)
            dataAccess.deleteRez(rID)
            ' After a delete, the stored choice falls back to resolution id 14 and the combo is
            ' rebuilt around it.
            dataAccess.ResponsiveRez = 14
            updateRezCombo()
            wv.ExecuteScript("$('#deleteRez').hide();")
        End If
        wv.ExecuteScript("$('#dialogDeleteRez').modal('hide');")
    End Sub


    Public Sub showAddRez()

        wv.ExecuteScript("$('#requiredFieldMissingRez').hide();")
        wv.ExecuteScript("$('#dialogAddRez').modal({backdrop: true, keyboard:true});")

    End Sub

    Public Sub addRezComplete(ByVal add As Boolean)

        Dim w As Integer = 0
        Dim h As Integer = 0
        Dim tmpw As Object
        Dim tmph As Object
        Dim notes As String = ""

        If add Then

            tmpw = wv.EvaluateScript("$('#rezWidth').val();")
            tmph = wv.EvaluateScript("$('#rezHeight').val();")

            ' Width and height must both be numeric. If not, the invalid-data warning shows and
            ' the method exits, leaving the inputs and dialog as they are.
            If IsNumeric(tmpw) AndAlso IsNumeric(tmph) Then
                w = CType(tmpw, Integer)
                h = CType(tmph, Integer)
                notes = wv.EvaluateScript("$('#rezNotes').val();")
            Else
                wv.ExecuteScript("$('#invalidDataRez').show();")
                Exit Sub
            End If

            ' Both must be above zero. Example: 768 and 1024 pass, while 0 or -5 shows the
            ' required-field warning and exits without clearing.
            If w > 0 AndAlso h > 0 Then


                wv.ExecuteScript("$('#requiredFieldMissingRez').hide();")
                wv.ExecuteScript("$('#invalidDataRez').hide();")
                wv.ExecuteScript("$('#dialogAddRez').modal('hide');")

                ' Add the Resolution to the repository

                Dim id As Integer = dataAccess.addRez(w, h, notes)
                ' addRez returns the new id, and 0 means nothing was added. On success the new
                ' resolution becomes the stored choice before the combo is rebuilt.
                If id <> 0 Then
                    ' Set the resolution to the newly created resolution
                    wv.ExecuteScript("$('#responsiveRez').val('" & id & "');")
                    dataAccess.ResponsiveRez = id
                    updateRezCombo()
                    wv.ExecuteScript("$('#deleteRez').show();")
                End If

            Else

                wv.ExecuteScript("$('#requiredFieldMissingRez').show();")
                Exit Sub

            End If

        Else

            wv.ExecuteScript("$('#requiredFieldMissingRez').hide();")
            wv.ExecuteScript("$('#invalidDataRez').hide();")

        End If

        ' The inputs are cleared after a successful add or a cancel. Both failure paths exit
        ' above, so they never reach this.
        wv.ExecuteScript("$('#rezWidth').val('');")
        wv.ExecuteScript("$('#rezHeight').val('');")
        wv.ExecuteScript("$('#rezNotes').val('');")

    End Sub

    Private Sub updateRezCombo()

        Dim l As List(Of resolution) = dataAccess.getResolutions()
        Dim html As String = ""
        Dim i As Integer = 0
        Dim customFound As Boolean = False

        ' The select is emptied, then filled one option per script call.
        wv.ExecuteScript("$('#responsiveRez').html('');")
        For Each r In l
            Dim o As String = ""
            If Not r.system Then
                customFound = True
                o = " (custom)"
            End If
            ' The label is built as "W x H", then " (custom)" for non-system entries, then " -
            ' notes" when notes exist. Example: "400 x 800 (custom) - tablet test".
            If Len(r.notes) Then o = o & " - " & r.notes

            Dim df As String = ""
            If i = 0 Then
                df = "true"
            Else
                df = "false"
            End If

            wv.ExecuteScript("$('#responsiveRez').append(new Option(" & Chr(34) & r.width & " x " & r.height & System.Web.HttpUtility.JavaScriptStringEncode(o) & Chr(34) & "," & Chr(34) & r.id & Chr(34) & "," & Chr(34) & df & Chr(34) & "));")

            i += 1
        Next

        ' Launch All is shown only when at least one custom resolution exists, because launchAll
        ' opens only custom resolutions.
        If customFound Then
            wv.ExecuteScript("$('#launchAll').show();")
        Else
            wv.ExecuteScript("$('#launchAll').hide();")
        End If

        ' The stored choice is reselected last, so the rebuilt list keeps the saved resolution
        ' selected.
        wv.ExecuteScript("$('#responsiveRez').val('" & dataAccess.ResponsiveRez & "');")

        Dim r1 As resolution = dataAccess.loadResolution(dataAccess.ResponsiveRez)
        updateLaunchButtonCaption(r1)

    End Sub

    '  ===============================================
    '  ==
    '  ==          Console Commands (iOS)
    '  ==
    '  ===============================================

    Public Sub iOSSettingsChanged(ByVal deviceID As Integer)

        ' All three pages

        wv.ExecuteScript("$('#changesMsg').show();")

        ' Every control on the page is read back and saved for deviceID, whatever changed. The
        ' #changesMsg notice is shown first.
        Dim uaID As Integer = CType(wv.EvaluateScript("$('#ua').val();"), Integer)
        dataAccess.setuserAgentForDevice(deviceID, uaID)

        Dim initOrient As Integer = CType(wv.EvaluateScript("$('#orient').val();"), Integer)
        dataAccess.setOrientationForDevice(deviceID, initOrient)

        Dim chkJS As Boolean = CType(wv.EvaluateScript("$('#chkJS').is(':checked');"), Boolean)
        Dim chkSameOrigin As Boolean = CType(wv.EvaluateScript("$('#chkSameOrigin').is(':checked');"), Boolean)
        Dim chkGeolocation As Boolean = CType(wv.EvaluateScript("$('#chkGeo').is(':checked');"), Boolean)
        Dim chkSQL As Boolean = CType(wv.EvaluateScript("$('#chkSQL').is(':checked');"), Boolean)
        Dim chkLocal As Boolean = CType(wv.EvaluateScript("$('#chkLocal').is(':checked');"), Boolean)
        Dim chkSession As Boolean = CType(wv.EvaluateScript("$('#chkSession').is(':checked');"), Boolean)
        Dim chkDevTools As Boolean = CType(wv.EvaluateScript("$('#chkDevTools').is(':checked');"), Boolean)
        Dim chkPageCache As Boolean = CType(wv.EvaluateScript("$('#chkCache').is(':checked');"), Boolean)
        Dim chkWebGL As Boolean = CType(wv.EvaluateScript("$('#chkWebGL').is(':checked');"), Boolean)
        Dim chkGraphicsAcceleration As Boolean = CType(wv.EvaluateScript("$('#chkGraphics').is(':checked');"), Boolean)

        Dim chkPlugins As Boolean = False

        If deviceID = 6 Then
            Dim showScrolls As Boolean = CType(wv.EvaluateScript("$('#chkScrollBars').is(':checked');"), Boolean)
            ' CInt(True) is -1 and CInt(False) is 0 in Visual Basic, so a ticked box is stored as
            ' -1. setupIOSSettingsPage treats any non-zero value as ticked.
            dataAccess.ShowScrollBars = CInt(showScrolls)
            ' Plugins are read only on the responsive page. For devices 4 and 5, False is always
            ' saved.
            chkPlugins = CType(wv.EvaluateScript("$('#chkPlugins').is(':checked');"), Boolean)
        End If

        dataAccess.setBooleanOptionsForDevice(deviceID, chkJS, chkSameOrigin, chkGeolocation, chkSQL, chkLocal, chkSession, chkDevTools, chkPageCache, chkWebGL, chkGraphicsAcceleration, chkPlugins)


    End Sub

    Public Sub resetDefaults(ByVal deviceID As Integer, ByVal reset As Boolean)

        Dim uaID As Integer = 0
        Dim initOrient As Integer = 0

        If reset Then

            ' Each device has its own default agent id and orientation. Device 6 also resets
            ' scroll bars to 0 and the resolution to id 14. Any other id keeps 0 for both agent
            ' and orientation.
            Select Case deviceID
                Case 4
                    uaID = 3
                    initOrient = simOrientation.simPortrait

                Case 5
                    uaID = 2
                    initOrient = simOrientation.simLandscape

                Case 6
                    uaID = 13
                    initOrient = simOrientation.simPortrait
                    dataAccess.ShowScrollBars = 0
                    dataAccess.ResponsiveRez = 14
            End Select

            dataAccess.setuserAgentForDevice(deviceID, uaID)
            dataAccess.setOrientationForDevice(deviceID, initOrient)

            ' All boolean options are switched on except the last (plugins), which is switched
            ' off.
            dataAccess.setBooleanOptionsForDevice(deviceID, True, True, True, True, True, True, True, True, True, True, False)

            ' The page is re-rendered from the stored values, so the controls show the defaults
            ' just saved.
            setupIOSSettingsPage(deviceID)


            wv.ExecuteScript("$('#defaultsMsg').show();")
            wv.ExecuteScript("$('#changesMsg').hide();")

        End If

        ' The reset dialog is closed whether the answer was yes or no.
        wv.ExecuteScript("$('#dialogResetDefaults').modal('hide');")

    End Sub

    '  ===============================================
    '  ==
    '  ==          Console Commands (Global)
    '  ==
    '  ===============================================

    Public Sub globalSettingsChanged()

        Dim val As Object

        val = wv.EvaluateScript("$('#chkKB').is(':checked');")
        dataAccess.animateKB = CType(val, Boolean)

        val = wv.EvaluateScript("$('#chkAutoProxy').is(':checked');")
        ' IIf turns the checkbox into 1 or 0, which matches the check against 1 in
        ' setupSettingsPage.
        dataAccess.setGlobalPref("auto_proxy_detect", IIf(CType(val, Boolean), 1, 0))

        val = wv.EvaluateScript("$('#chkFingers').is(':checked');")
        dataAccess.setShowFingertipCursors(CType(val, Boolean))

        val = wv.EvaluateScript("$('#chkTouchEvents').is(':checked');")
        dataAccess.setSimTouchEvents(CType(val, Boolean))

        val = wv.EvaluateScript("$('#chkDisableHotKeys').is(':checked');")
        dataAccess.DisableHotKeys = CType(val, Boolean)

        val = wv.EvaluateScript("$('#chkScreenShotSound').is(':checked');")
        dataAccess.SSEffect = CType(val, Boolean)

        val = wv.EvaluateScript("$('#chkAllowTextSelection').is(':checked');")
        dataAccess.AllowTextSelection = CType(val, Boolean)

        val = wv.EvaluateScript("$('#defaultPage').val();")
        dataAccess.defaultPage = CType(val, String)

        ' The settings page is redrawn from what was just saved, so it shows the stored state and
        ' not the raw control state.
        setupSettingsPage()

        ' Notify open simulators of the change
        For Each f As Form In My.Application.OpenForms
            ' Only iPhone forms are told about the keyboard-animation change. Responsive windows
            ' are skipped by this type test.
            If TypeOf (f) Is iPhone Then
                Dim i As iPhone = CType(f, iPhone)
                i.animateKB = dataAccess.animateKB
            End If
        Next

    End Sub

    ' Handles internal links
    Public Function OnBeforeBrowse(browser As IWebBrowser, request As IRequest, navigationType As NavigationType, isRedirect As Boolean) As Boolean Implements IRequestHandler.OnBeforeBrowse

        ' Back/forward navigations return True and every other type returns False, so the main
        ' browser's history moves are the only ones treated as handled here.
        Select Case navigationType
            Case NavigationType.BackForward
                Return True
            Case NavigationType.LinkClicked
                Return False
            Case NavigationType.FormSubmitted
                Return False
        End Select

        Return False

    End Function


    ' Handles external links and bots sent to external web pages

    Public Function OnBeforeResourceLoad(browser As IWebBrowser, requestResponse As IRequestResponse) As Boolean Implements IRequestHandler.OnBeforeResourceLoad

        ' Returns False for every request, so resource loads go ahead unchanged.
        Return False

    End Function

    ' Respond to response from a user request to an external web page
    Public Sub OnResourceResponse(browser As IWebBrowser, url As String, status As Integer, statusText As String, mimeType As String, headers As System.Net.WebHeaderCollection) Implements IRequestHandler.OnResourceResponse
    End Sub


    ' Launches all resolutions
    Public Sub launchAll()
        Dim l As List(Of resolution) = dataAccess.getResolutions()
        ' Only custom resolutions are launched. Each loadDevice call has its own "6,id" key, so
        ' the one-second repeat guard does not block them, and source 2 tags them as group-page
        ' launches.
        For Each r As resolution In l
            If Not r.system Then
                loadDevice(6, r.id, 2)
            End If
        Next
    End Sub

    Public Sub promptForDir()

        Dim ofd As New FolderBrowserDialog
        With ofd
            .RootFolder = Environment.SpecialFolder.Desktop
            ' The folder picker opens at the application folder. Cancelling leaves the list and
            ' the watchers untouched.
            .SelectedPath = My.Application.Info.DirectoryPath
            .Description = "Select Directory"
            If (.ShowDialog() = DialogResult.OK) Then
                dataAccess.addDir(.SelectedPath)
                updateRefreshDirsList()
                ' The watchers are refreshed after the new directory is saved, so watching starts
                ' for it at once.
                updateFileSystemWatchers()
            End If
        End With

    End Sub

    Public Sub promptForDirSS()

        Dim ofd As New FolderBrowserDialog
        With ofd
            .RootFolder = Environment.SpecialFolder.Desktop
            .SelectedPath = My.Application.Info.DirectoryPath
            .Description = "Select Screen Shot Directory"
            If (.ShowDialog() = DialogResult.OK) Then
                ' The chosen folder replaces the single screenshot directory, and the one-row
                ' table is redrawn.
                dataAccess.screenShotDir = .SelectedPath
                updateSSDirList()
            End If
        End With

    End Sub

    ' Sets the current user location to the new lat/long
    ' Called from google-maps.js
    Public Sub setLocation(ByVal lat As Double, ByVal lon As Double)
        dataAccess.setLatLon(lat, lon)
    End Sub

    ' Gets the user's current lat/long from the db
    ' Called from google-maps.js
    Public Function getUserLat() As Double
        Dim lat As Double = 0
        Dim lon As Double = 0
        ' getLatLon is given both variables, and each getter returns one of them, so reading a
        ' position takes two calls.
        dataAccess.getLatLon(lat, lon)
        Return lat
    End Function

    Public Function getUserLon() As Double
        Dim lat As Double = 0
        Dim lon As Double = 0
        dataAccess.getLatLon(lat, lon)
        Return lon
    End Function

    ' Call this to reset the user lat/long and force a reload of the GPS page
    ' Called from google-maps.js
    ' selects user location

    Public Sub resetLatLon()

        ' Thompson Coliseum 
        dataAccess.setLatLon(32.802152850685715, -79.85470952963828)
        ' The page is reloaded after saving, so the map script reads the new position again
        ' through getUserLat and getUserLon.
        wv.Reload()

    End Sub


    ' Show the main page
    Private Delegate Sub safeShowHomePageDelegate()
    Public Sub showHomePage()
        Dim s As safeShowHomePageDelegate = New safeShowHomePageDelegate(AddressOf safeShowMain)
        ' The navigation and window changes are queued onto the main form's thread, so page script
        ' can call this from any thread.
        _frmMain.BeginInvoke(s)
    End Sub

    Private Sub safeShowMain()

        ' The form is only restored from minimized here. It is not shown again.
        If _frmMain.WindowState = FormWindowState.Minimized Then
            _frmMain.WindowState = FormWindowState.Normal
            'don't re-show form, causes "flash"
        End If

        MainUI.Navigate("ep://main.html")

        _frmMain.Activate()

    End Sub

    ' Show the group page
    Private Delegate Sub safeShowGroupPageDelegate()
    Public Sub showGroupPage()
        Dim s As safeShowGroupPageDelegate = New safeShowGroupPageDelegate(AddressOf safeShowGroup)
        _frmMain.BeginInvoke(s)
    End Sub

    Private Sub safeShowGroup()

        If _frmMain.WindowState = FormWindowState.Minimized Then
            _frmMain.WindowState = FormWindowState.Normal
        End If

        ' This follows the same steps as safeShowMain but opens the group-control page, which
        ' triggers the thumbnail refresh in _wv_PropertyChanged.
        MainUI.Navigate("ep://group-control.html")

        _frmMain.Activate()

    End Sub

    Private Delegate Sub safeHideTableDelegate()

    Public Sub closeAll()

        Dim s As safeHideTableDelegate = New safeHideTableDelegate(AddressOf hideInstancesTable)
        ' Invoke waits until the table is hidden before the close-all dialog is opened.
        wv.Invoke(s)

        wv.ExecuteScript("$('#dialogCloseAll').modal({backdrop: true, keyboard:true});")

    End Sub

    Private Sub hideInstancesTable()
        _frmMain.tblInstances.Visible = False
        ' DoEvents lets the form repaint with its new visibility before the caller goes on.
        My.Application.DoEvents()
    End Sub

    Private Sub showInstancesTable()
        _frmMain.tblInstances.Visible = True
        My.Application.DoEvents()
    End Sub

    Private Delegate Sub safeShowTableDelegate()

    Public Sub closeAllSims(ByVal b As Boolean)

        wv.ExecuteScript("$('#dialogCloseAll').modal('hide');")

        If b Then
            ' pass a blank to close all, sneaky little code hack ;0
            plumUtils.closeAllSimulators("")

            Dim s As safeHideTableDelegate = New safeHideTableDelegate(AddressOf hideInstancesTable)
            wv.Invoke(s)

        Else
            Dim s As safeShowTableDelegate = New safeShowTableDelegate(AddressOf showInstancesTable)
            ' On a no answer the instances table is shown again, undoing the hide done in
            ' closeAll.
            wv.Invoke(s)
        End If

    End Sub


    Private Delegate Sub safeShowPurchaseDelegate()
    Public Sub purchaseNow()

        Dim s As safeShowPurchaseDelegate = New safeShowPurchaseDelegate(AddressOf safeShowPurchase)
        _frmMain.BeginInvoke(s)

    End Sub

    Private Sub safeShowPurchase()

        ' This method can handle both trial expiration purchase time AND regular/free trial! 
        Dim t As frmTrialExpiredUI = New frmTrialExpiredUI
        t.titleMsg = "BelreRio 2012 - Activation"
        ' The dialog is modal. Only an ok result moves the main window back to the home page
        ' through showHomePage.
        t.ShowDialog()
        If t.ok Then
            showHomePage()
        End If

    End Sub

    Private Delegate Sub safeDeactivateLicDelegate()
    Public Sub deactivateLic()

        Dim s As safeDeactivateLicDelegate = New safeDeactivateLicDelegate(AddressOf safeDeactivateLic)
        _frmMain.BeginInvoke(s)

    End Sub

    Private Sub safeDeactivateLic()

        Dim ww As webkitwrapper = New webkitwrapper
        ' On a successful deactivation the first open form's cursor is reset, a notice is shown,
        ' and Application.Exit is called.
        If ww.unCheckWebKit Then

            Try
                If My.Application.OpenForms.Count > 0 Then
                    My.Application.OpenForms(0).Cursor = Cursors.Default
                End If
            Catch ex As Exception
                ' Not fatal
            End Try

            ' The title comes from getAppTitle, the same for the message text and the caption.
            MsgBox("Deactivate succeeded.  " & getAppTitle & " will now exit to complete the license deactivation process.", MsgBoxStyle.Information, getAppTitle)

            ' Quit if license invalidated.  We do this so we absolutely insure the registry is flushed
            Application.Exit()
        End If

        Try

            If My.Application.OpenForms.Count > 0 Then
                My.Application.OpenForms(0).Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ' Not fatal
        End Try

    End Sub

    ' launches the settings page or account page
    Public Sub settings(ByVal deviceID As Integer)
        ' Only ids 4, 5 and 6 have a settings page, and any other id does nothing.
        Select Case deviceID
            Case 4
                Navigate("ep://iphonesettings.html")
            Case 5
                Navigate("ep://ipadsettings.html")
            Case 6
                Navigate("ep://responsivesettings.html")
        End Select

    End Sub

    Public Sub showSupportForums()
        ' With On Error Resume Next, a failure to open the browser is ignored without notice.
        On Error Resume Next
        Dim u As String = "http://support.vendor.example/discussions"
        System.Diagnostics.Process.Start(u)
    End Sub

    Public Sub showReleaseNotes()
        On Error Resume Next
        ' The release-notes address is built from APP_VERSION, so each version opens its own notes
        ' page.
        Dim u As String = "http://www.vendor.example/ems_preview/docs/rel_notes_" & dataAccess.APP_VERSION & ".html"
        System.Diagnostics.Process.Start(u)
    End Sub

    Public Sub OnBeforeClose(browser As IWebBrowser) Implements ILifeSpanHandler.OnBeforeClose

    End Sub

    Public Function GetAuthCredentials(browser As CefSharp.IWebBrowser, isProxy As System.Boolean, host As System.String, port As System.Int32, realm As System.String, scheme As System.String, ByRef username As System.String, ByRef password As System.String) As System.Boolean Implements CefSharp.IRequestHandler.GetAuthCredentials
        ' Returns False for every request, so no proxy or site credentials are supplied from here.
        Return False
    End Function

    Public Function GetDownloadHandler(browser As CefSharp.IWebBrowser, mimeType As System.String, fileName As System.String, contentLength As System.Int64, ByRef handler As CefSharp.IDownloadHandler) As System.Boolean Implements CefSharp.IRequestHandler.GetDownloadHandler
        ' Returns False for every download, so no download handler is supplied.
        Return False
    End Function

End Class
