Imports System.Net
Imports System.Threading.Tasks
Imports CefSharp

''' <summary>
''' The simulator windows (J5 to J9, J18, J19): launching, browsing, hotkeys, the iPhone/iPad
''' chrome, the responsive window's menu, screenshots and GenericUI.
''' </summary>
Public Class SimulatorTests

    <Fact>
    Public Sub EachDeviceLaunchesFromTheHomePageAtTheDefaultPage()
        OnUI(Sub()
                 StartApp()
                 CloseSimulators()
                 For Each id As Integer In {4, 5, 6}
                     Dim f As Form = Launch(id)
                     Assert.Equal(id, DirectCast(f, ISimulator).deviceID())
                     Assert.Equal(dataAccess.defaultPage, ViewOf(f).Address)
                 Next
                 Assert.IsType(Of iPhone)(Simulators()(0))
                 Assert.IsType(Of iPhone)(Simulators()(1))
                 Assert.IsType(Of frmResponsive)(Simulators()(2))
                 CloseSimulators()
             End Sub)
    End Sub

    <Fact>
    Public Sub SimulatorBrowsesWithTheDeviceAgentLogsInAndKeepsHistory()
        ' A local HttpListener records each request's user agent and each Basic login, so the test
        ' can check what the simulator actually sends rather than what it claims to send.
        Dim server As New HttpListener
        ' Random.Next(20000) returns 0 to 19999, so the port falls between 20000 and 39999, which
        ' lowers the chance of clashing with another listener.
        Dim port As Integer = 20000 + New Random().Next(20000)
        server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        server.Start()
        Dim agents As New List(Of String)
        Dim logins As New List(Of String)
        ' Serves requests in a loop on a pool thread; the loop has no exit of its own and ends
        ' only when GetContext throws after server.Stop in the Finally.
        Task.Run(Sub()
                     Do
                         Dim c As HttpListenerContext = server.GetContext()
                         agents.Add(c.Request.UserAgent)
                         ' Each page's title is its own request path, so wv.Title shows which URL
                         ' has finished loading.
                         Dim page As String = "<html><head><title>" & c.Request.Url.AbsolutePath & "</title></head><body></body></html>"
                         ' A request for /secret without an Authorization header gets a 401 with a
                         ' Basic challenge, which makes the browser ask for credentials. With the
                         ' header, the "user:password" text is recorded; Substring(6) drops the
                         ' six characters of "Basic ".
                         If c.Request.Url.AbsolutePath = "/secret" AndAlso c.Request.Headers("Authorization") Is Nothing Then
                             c.Response.StatusCode = 401
                             c.Response.AddHeader("WWW-Authenticate", "Basic realm=""test""")
                         ElseIf c.Request.Url.AbsolutePath = "/secret" Then
                             logins.Add(Text.Encoding.ASCII.GetString(Convert.FromBase64String(c.Request.Headers("Authorization").Substring(6))))
                         End If
                         c.Response.ContentType = "text/html"
                         Dim b As Byte() = Text.Encoding.UTF8.GetBytes(page)
                         c.Response.OutputStream.Write(b, 0, b.Length)
                         c.Response.Close()
                     Loop
                 End Sub)
        Try
            OnUI(Sub()
                     StartApp()
                     CloseSimulators()
                     ' The iPhone (id 4) is launched only so it can receive the Ctrl+Enter
                     ' broadcast at the end.
                     Dim other As Form = Launch(4)
                     Dim sim As frmResponsive = DirectCast(Launch(6), frmResponsive)
                     Dim wv As WinForms.WebView = ViewOf(sim)
                     Dim base As String = "127.0.0.1:" & port

                     ' Traced returns a text log of what ran inside the block, and that log is
                     ' searched below for the scripts injected into the page.
                     Dim log As String = Traced(Sub()
                                                    sim.TextBox1.Text = base & "/one"
                                                    stdAddressBarKeyUp(sim.uniqueID, sim, sim.TextBox1, New KeyEventArgs(Keys.Enter))
                                                    Assert.True(WaitFor(Function() wv.Title = "/one"), wv.Address & " " & wv.Title)
                                                End Sub)
                     Assert.Equal("http://" & base & "/one", wv.Address)
                     ' The first request carries the user agent that the data file stores for
                     ' device 6.
                     Assert.Equal(dataAccess.loadDevice(6).UserAgentString, agents.Last())
                     ' The page is told the agent and given the geolocation polyfill and the touch emulation.
                     Assert.Contains("navigator.userAgent = """ & agents.Last() & """", log)
                     Assert.Contains("window.navigator.geolocation.getCurrentPosition = function(cb) {__pg.cb = cb;__plumgps.geo();}", log)
                     Assert.Contains("is_touch_device", log)

                     ' The menu's user agent goes with the next request.
                     Dim ua As userAgent = sim.ToolStripComboBoxUA.Items.Cast(Of userAgent).Single(Function(u) u.id = 2)
                     ' Picking user agent id 2 in the menu changes what the next navigation sends:
                     ' the server must see that entry's ua string.
                     sim.ToolStripComboBoxUA.SelectedItem = ua
                     sim.navigate("http://" & base & "/two")
                     Assert.True(WaitFor(Function() wv.Title = "/two"))
                     Assert.Equal(ua.ua, agents.Last())
                     ' History holds /one then /two, so Button3 goes back to /one and Button4 goes
                     ' forward to /two.
                     sim.Button3.PerformClick()
                     Assert.True(WaitFor(Function() wv.Title = "/one"))
                     sim.Button4.PerformClick()
                     Assert.True(WaitFor(Function() wv.Title = "/two"))

                     ' OnBeforePopup returns True, so no popup window opens; the popup URL must
                     ' load in this same view instead.
                     Assert.True(wv.LifeSpanHandler.OnBeforePopup(wv, "http://" & base & "/popup", 0, 0, 0, 0))
                     Assert.True(WaitFor(Function() wv.Title = "/popup"))

                     ' Cancel sends no login: the server is not asked again.
                     Dim asked As Integer = agents.Count
                     WhenDialog(Sub(f) Press(f, "Cancel"))
                     sim.navigate("http://" & base & "/secret")
                     Assert.True(WaitFor(Function() wv.Title = "/secret"))
                     Assert.Equal(asked + 1, agents.Count)
                     Assert.Empty(logins)

                     ' Credentials typed into frmAuth go out as Basic auth, and the server records
                     ' them as "ann:pw".
                     WhenDialog(Sub(f)
                                    Dim a As frmAuth = DirectCast(f, frmAuth)
                                    a.TextBox1.Text = "ann"
                                    a.TextBox2.Text = "pw"
                                    a.OK_Button.PerformClick()
                                End Sub)
                     sim.navigate("http://" & base & "/secret")
                     Assert.True(WaitFor(Function() wv.Title = "/secret"))
                     Assert.Equal({"ann:pw"}, logins.ToArray())

                     ' Ctrl+Enter sends the address to every simulator.
                     sim.TextBox1.Text = "ep://test.html?all"
                     ' Keys.Enter Or Keys.Control builds the Ctrl+Enter key data that the handler
                     ' treats as send to all.
                     stdAddressBarKeyUp(sim.uniqueID, sim, sim.TextBox1, New KeyEventArgs(Keys.Enter Or Keys.Control))
                     ' Both the responsive window and the iPhone launched earlier must reach the
                     ' same address.
                     Assert.True(WaitFor(Function() ViewOf(other).Address = "ep://test.html?all" AndAlso wv.Address = "ep://test.html?all"))
                     CloseSimulators()
                 End Sub)
        Finally
            ' The listener is stopped in Finally so the port is released even when an assertion
            ' fails.
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub HotkeysZoomLoadFavoritesRotateAndReloadUnlessDisabled()
        OnUI(Sub()
                 StartApp()
                 CloseSimulators()
                 Dim sim As frmResponsive = DirectCast(Launch(6), frmResponsive)
                 Dim wv As WinForms.WebView = ViewOf(sim)
                 Dim keys As IKeyboardHandler = wv.KeyboardHandler
                 ' Key codes are Windows virtual keys: 38 is Up arrow and 187 is the =/+ key. With
                 ' modifier 2, Up zooms from 1.0 to 1.01 and reports the key as handled, and 187
                 ' resets the zoom to 1.0.
                 Assert.True(keys.OnKeyEvent(wv, KeyType.RawKeyDown, 38, 2, False, False))
                 Assert.Equal(1.01, sim.zoom, 5)
                 keys.OnKeyEvent(wv, KeyType.RawKeyDown, 187, 2, False, False)
                 Assert.Equal(1.0, sim.zoom, 5)
                 ' The page gets the zoom as a script number under a comma-decimal culture too.
                 Dim log As String = Traced(Sub() InCulture("de-DE", Sub() keys.OnKeyEvent(wv, KeyType.RawKeyDown, 38, 2, False, False)))
                 Assert.Contains("document.body.style.zoom = 1.01", log)
                 keys.OnKeyEvent(wv, KeyType.RawKeyDown, 187, 2, False, False)

                 ' The new favourite is last, so its position n picks the digit key 48 + n. Only
                 ' positions 1 to 9 have a key, so this step is skipped when there are more
                 ' favourites.
                 dataAccess.addFav("hotkey", "ep://test.html?fav")
                 Dim n As Integer = dataAccess.getFavorites().Count
                 If n <= 9 Then
                     keys.OnKeyEvent(wv, KeyType.RawKeyDown, 48 + n, 2, False, False)
                     Assert.True(WaitFor(Function() wv.Address = "ep://test.html?fav"))
                 End If

                 ' Left arrow (37) on key-up rotates the responsive window to landscape.
                 keys.OnKeyEvent(wv, KeyType.KeyUp, 37, 2, False, False)
                 Assert.True(WaitFor(Function() sim.orientation = simOrientation.simLandscape))

                 ' A uniquely named temp page has its title changed between loads, so the F5 (116)
                 ' key-up is seen to fetch the file again.
                 Dim page As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".html")
                 File.WriteAllText(page, "<html><head><title>first</title></head></html>")
                 sim.navigate("file://" & page)
                 Assert.True(WaitFor(Function() wv.Title = "first"))
                 File.WriteAllText(page, "<html><head><title>second</title></head></html>")
                 keys.OnKeyEvent(wv, KeyType.KeyUp, 116, 0, False, False)
                 Assert.True(WaitFor(Function() wv.Title = "second"))

                 ' With DisableHotKeys set, the handler returns False and the zoom stays at 1.0.
                 ' The flag, the favourite and the temp file are then put back for later tests.
                 dataAccess.DisableHotKeys = True
                 Assert.False(keys.OnKeyEvent(wv, KeyType.RawKeyDown, 38, 2, False, False))
                 Assert.Equal(1.0, sim.zoom, 5)
                 dataAccess.DisableHotKeys = False
                 dataAccess.deleteFav(dataAccess.getFavorites().Last().id)
                 File.Delete(page)
                 CloseSimulators()
             End Sub)
    End Sub

    <Fact>
    Public Sub IPhoneLaysOutItsChromeRotatesSwitchesDeviceAndAddsFavorites()
        OnUI(Sub()
                 StartApp()
                 CloseSimulators()
                 Dim i As iPhone = DirectCast(Launch(4), iPhone)
                 Dim d As SimDevice = i.device
                 ' The client area equals the device's chrome size at orientation index 1, and the
                 ' browser fills the device's browser rectangle; after rotating to landscape,
                 ' index 2 applies.
                 Assert.Equal(New Size(d.ChromeWidth(1), d.ChromeHeight(1)), i.ClientSize)
                 Assert.Equal(New Rectangle(d.BrowserWindowX(1), d.BrowserWindowY(1), d.BrowserWindowWidth(1), d.BrowserWindowHeight(1)), i.wv.Bounds)

                 ' The keyboard shows over the browser while the address box has the focus.
                 Dim kb As Panel = i.Controls.OfType(Of Panel).Single()
                 ' Activating the form first lets Focus take effect and raise the focus events
                 ' that show the keyboard.
                 i.Activate()
                 i.Controls.OfType(Of TextBox).Single().Focus()
                 Assert.True(WaitFor(Function() kb.Visible))
                 Assert.Equal(i.wv.Bottom, kb.Bottom)
                 i.wv.Focus()
                 Assert.True(WaitFor(Function() Not kb.Visible))

                 i.rotate()
                 Assert.True(WaitFor(Function() i.orientation = simOrientation.simLandscape))
                 Assert.Equal(New Size(d.ChromeWidth(2), d.ChromeHeight(2)), i.ClientSize)

                 ' F2 shows the iPad, keeping the page.
                 i.wv.KeyboardHandler.OnKeyEvent(i.wv, KeyType.RawKeyDown, 113, 2, False, False)
                 ' F2 (113) switches this same window to device 5. The window resizes to that
                 ' device's initial orientation, and the current address is kept.
                 Assert.True(WaitFor(Function() i.deviceID() = 5))
                 Dim pad As SimDevice = dataAccess.loadDevice(5)
                 Assert.Equal(New Size(pad.ChromeWidth(pad.InitialOrientation), pad.ChromeHeight(pad.InitialOrientation)), i.ClientSize)
                 Assert.Equal(dataAccess.defaultPage, i.wv.Address)

                 Dim before As Integer = dataAccess.getFavorites().Count
                 ' The "+" button stores the current address as a favourite, appended last; it is
                 ' then deleted so the favourites table is left as found.
                 i.Controls.OfType(Of Button).Single(Function(b) b.Text = "+").PerformClick()
                 Dim fav As favorite = dataAccess.getFavorites().Last()
                 Assert.Equal(before + 1, dataAccess.getFavorites().Count)
                 Assert.Equal(i.wv.Address, fav.URL)
                 dataAccess.deleteFav(fav.id)
                 ' toggleChrome hides the device frame, leaving a client area the size of the
                 ' browser.
                 i.toggleChrome()
                 Assert.True(WaitFor(Function() i.ClientSize = i.wv.Size))

                 CloseSimulators()
             End Sub)
    End Sub

    <Fact>
    Public Sub ResponsiveMenuChangesResolutionAgentOpacityAndClosesOthers()
        OnUI(Sub()
                 StartApp()
                 CloseSimulators()
                 Dim other As Form = Launch(4)
                 Dim sim As frmResponsive = DirectCast(Launch(6), frmResponsive)
                 Dim wv As WinForms.WebView = ViewOf(sim)
                 Dim small As resolution = dataAccess.loadResolution(1)
                 ' Selecting resolution id 1 sizes the view to that width and height; Pump lets
                 ' the selection's events run before the size is read.
                 sim.ToolStripComboBox1.SelectedItem = sim.ToolStripComboBox1.Items.Cast(Of resolution).Single(Function(r) r.id = 1)
                 Pump()
                 Assert.Equal(New Size(small.width, small.height), wv.Size)
                 ' ToolStripMenuItem1 swaps the two dimensions, so width and height trade places.
                 sim.ToolStripMenuItem1.PerformClick()
                 Assert.Equal(New Size(small.height, small.width), wv.Size)

                 ' Save the window's size as a custom resolution (offered at the resizable default).
                 sim.ToolStripComboBox1.SelectedItem = sim.ToolStripComboBox1.Items.Cast(Of resolution).Single(Function(r) r.id = 14)
                 Pump()
                 Dim custom As Integer = dataAccess.getResolutions().Count
                 WhenDialog(Sub(f) Press(f, "Yes"))
                 sim.toolSaveRez.PerformClick()
                 Assert.Equal(custom + 1, dataAccess.getResolutions().Count)
                 Dim saved As resolution = dataAccess.getResolutions().Last()
                 Assert.Equal(New Size(saved.width, saved.height), wv.Size)
                 dataAccess.deleteRez(saved.id)

                 ' Opacity item 13 sets 0.5 and becomes checked while item 18 is unchecked.
                 sim.ToolStripMenuItem13.PerformClick()
                 Assert.Equal(0.5, sim.Opacity, 2)
                 Assert.True(sim.ToolStripMenuItem13.Checked AndAlso Not sim.ToolStripMenuItem18.Checked)

                 ' ToolStripMenuItem4 closes every other simulator, so the iPhone is disposed and
                 ' only this window remains; ToolStripMenuItem2 then closes this one too.
                 sim.ToolStripMenuItem4.PerformClick()
                 Pump()
                 Assert.Equal({CType(sim, ISimulator)}, Simulators().ToArray())
                 Assert.True(other.IsDisposed)
                 sim.ToolStripMenuItem2.PerformClick()
                 Pump()
                 Assert.Empty(Simulators())
             End Sub)
    End Sub

    <Fact>
    Public Sub QuickScreenshotsAreNumberedAndThumbnailsSaved()
        OnUI(Sub()
                 StartApp()
                 CloseSimulators()
                 dataAccess.SSEffect = True
                 Dim sim As frmResponsive = DirectCast(Launch(6), frmResponsive)
                 Dim dir As String = dataAccess.screenShotDir
                 ' Old quick shots are deleted first so the numbering starts again at 1.
                 For Each f As String In Directory.GetFiles(dir, "shot_*.png")
                     File.Delete(f)
                 Next
                 ' One shot comes from the menu and one from the P key (80) on key-up. Each takes
                 ' the next number, giving shot_1 and shot_2; sorting makes the comparison
                 ' independent of the order GetFiles returns.
                 sim.ToolStripMenuItem6.PerformClick()
                 ViewOf(sim).KeyboardHandler.OnKeyEvent(ViewOf(sim), KeyType.KeyUp, 80, 2, False, False)
                 Assert.Equal({"shot_1.png", "shot_2.png"}, Directory.GetFiles(dir, "shot_*.png").Select(AddressOf Path.GetFileName).OrderBy(Function(n) n).ToArray())
                 Using b As New Bitmap(Path.Combine(dir, "shot_1.png").Replace("\", "/"))
                     Assert.Equal(ViewOf(sim).Size, b.Size)
                 End Using
                 ' A named shot: the file dialog's name box (the empty one of its two), then Save.
                 Dim named As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".png")
                 WhenDialog(Sub(f)
                                ' Of the save dialog's combo boxes, only the file-name box is
                                ' empty. Setting it to a temp path and pressing Save writes the
                                ' shot there.
                                Descendants(f).OfType(Of ComboBox).Single(Function(c) c.Text = "").Text = named
                                Descendants(f).OfType(Of Button).Single(Function(b) b.Text = "Save").PerformClick()
                            End Sub)
                 sim.ToolStripMenuItem5.PerformClick()
                 Assert.True(File.Exists(named))
                 File.Delete(named)
                 ' The number passed becomes part of the file name: 7 gives thumb7.png in the
                 ' cache folder.
                 sim.saveThumbNail(7)
                 Assert.True(File.Exists(Path.Combine(dataAccess.getCachePath(), "thumb7.png")))
                 CloseSimulators()
             End Sub)
    End Sub

    <Fact>
    Public Sub GenericUIPutsABrowserOnAFormAndNavigates()
        OnUI(Sub()
                 StartApp()
                 Dim f As New Form
                 f.Show()
                 ' Under a culture with a dotless i the view still gets its handlers.
                 Dim ui As GenericUI = Nothing
                 ' tr-TR upper-cases "i" to a dotted capital, so a culture-sensitive comparison
                 ' made during construction would differ from an invariant one.
                 InCulture("tr-TR", Sub() ui = New GenericUI(f))
                 Assert.Same(f, ui.wv.Parent)
                 Assert.Same(ui, ui.wv.MenuHandler)
                 ui.Navigate("ep://test.html")
                 ' Waits until the address is set and loading has ended, so the title is read from
                 ' the loaded page.
                 Assert.True(WaitFor(Function() ui.wv.Address = "ep://test.html" AndAlso Not ui.wv.IsLoading))
                 Assert.False(String.IsNullOrEmpty(ui.wv.Title))
                 f.Close()
             End Sub)
    End Sub
End Class
