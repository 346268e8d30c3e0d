''' <summary>
''' The main window's pages (J4, J10 to J17), driven as their buttons' JavaScript drives them.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub SchemeHandlerServesEmbeddedFilesByExtensionAndNothingForAMissingName()
        Dim h As New SchemeHandler
        Dim mime As String = Nothing
        Dim s As Stream = Nothing
        For Each c As String() In {({"ep://main.html", "text/html"}), ({"ep://bootstrap.min.css", "text/css"}),
                                   ({"ep://jquery-1.10.2.min.js", "text/javascript"}), ({"ep://logo_tiny.png", "image/png"}),
                                   ({"ep://test", "text/html"}), ({"ep://phantomlimb.js", "text/javascript"})}
            s = Nothing
            Assert.True(h.ProcessRequest(New PageRequest(c(0)), mime, s), c(0))
            Assert.Equal(c(1), mime)
            Assert.NotNull(s)
        Next
        s = Nothing
        Assert.False(h.ProcessRequest(New PageRequest("ep://nothing.html"), mime, s))
        Assert.Null(s)
    End Sub

    <Fact>
    Public Sub HomePageNotesTrialDaysAndAScreenshotFolderReset()
        OnUI(Sub()
                 StartApp()
                 daysLeft = 5
                 dataAccess.screenShotDir = Path.Combine(Path.GetTempPath(), "gone-" & Guid.NewGuid().ToString())
                 startBeforeGate(New String() {})
                 Assert.True(ssDirWasJustReset)
                 ShowPage("ep://main.html")
                 Assert.Equal(True, Eval("$('#trialDays').is(':visible')"))
                 Assert.Contains("5 days", CStr(Eval("$('#trialDetails').html()")))
                 Assert.Equal(True, Eval("$('#ssDirMsg').is(':visible')"))
                 Assert.Contains("quick_screen_shots", CStr(Eval("$('#ssDirDetails').text()")))
             End Sub)
    End Sub

    <Fact>
    Public Sub DeviceSettingsAreShownSavedAndResetToDefaults()
        OnUI(Sub()
                 StartApp()
                 ShowPage("ep://iphonesettings.html")
                 Assert.Equal("3", CStr(Eval("$('#ua').val()")))
                 Assert.DoesNotContain("iPad", CStr(Eval("$('#ua').html()")))
                 Assert.Equal(True, Eval("$('#chkJS').is(':checked')"))
                 Run("$('#chkJS').prop('checked', false); $('#orient').val('2');")
                 Run("__plumui.iOSSettingsChanged(4);")
                 Assert.Equal(True, Eval("$('#changesMsg').is(':visible')"))
                 Dim d As SimDevice = dataAccess.loadDevice(4)
                 Assert.False(d.EnableJavaScript)
                 Assert.Equal(simOrientation.simLandscape, d.InitialOrientation)

                 Run("__plumui.defaultsPrompt();")
                 Assert.Equal(True, Eval("$('#dialogResetDefaults').is(':visible')"))
                 Run("__plumui.resetDefaults(4, true);")
                 d = dataAccess.loadDevice(4)
                 Assert.True(d.EnableJavaScript)
                 Assert.Equal(simOrientation.simPortrait, d.InitialOrientation)
                 Assert.Equal(3, d.UserAgentID)
                 Assert.Equal(True, Eval("$('#defaultsMsg').is(':visible')"))
                 Assert.Equal(False, Eval("$('#dialogResetDefaults').is(':visible')"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ResolutionsAreCheckedAddedPickedAndDeleted()
        OnUI(Sub()
                 StartApp()
                 ShowPage("ep://responsivesettings.html")
                 Run("__plumui.showAddRez();")
                 Run("$('#rezWidth').val('wide'); $('#rezHeight').val('600');")
                 Run("__plumui.addRezComplete(true);")
                 Assert.Equal(True, Eval("$('#invalidDataRez').is(':visible')"))
                 Run("$('#rezWidth').val('0');")
                 Run("__plumui.addRezComplete(true);")
                 Assert.Equal(True, Eval("$('#requiredFieldMissingRez').is(':visible')"))
                 Run("$('#rezWidth').val('500'); $('#rezNotes').val('tall');")
                 Run("__plumui.addRezComplete(true);")
                 Dim r As resolution = dataAccess.loadResolution(dataAccess.ResponsiveRez)
                 Assert.Equal("500 x 600 tall (custom)", r.ToString())
                 Assert.Contains("500 x 600 (custom) - tall", CStr(Eval("$('#responsiveRez').html()")))
                 Assert.Equal(True, Eval("$('#deleteRez').is(':visible')"))
                 Assert.Equal("Launch 500 x 600", Eval("$('#launchResponsive').text()"))

                 ' Launch all opens a window at each custom resolution.
                 Run("__plumui.showAddRez();")
                 Run("$('#rezWidth').val('333'); $('#rezHeight').val('444'); $('#rezNotes').val('second');")
                 Run("__plumui.addRezComplete(true);")
                 Dim second As Integer = dataAccess.ResponsiveRez
                 CloseSimulators()
                 Pump(1100)
                 Run("__plumui.launchAll();")
                 Assert.True(WaitFor(Function() Simulators().Count = 2 AndAlso Simulators().All(Function(s) s.loaded())))
                 Assert.Equal({New Size(500, 600), New Size(333, 444)}, Simulators().Select(Function(s) ViewOf(s.frm).Size))
                 CloseSimulators()
                 Run("$('#responsiveRez').val('" & second & "');")
                 Run("__plumui.promptDeleteRez();")
                 Run("__plumui.deleteRez(true);")

                 Run("$('#responsiveRez').val('1');")
                 Run("__plumui.rezChange();")
                 Assert.Equal(1, dataAccess.ResponsiveRez)
                 Assert.Equal(False, Eval("$('#deleteRez').is(':visible')"))

                 Run("$('#responsiveRez').val('" & r.id & "');")
                 Run("__plumui.promptDeleteRez();")
                 Run("__plumui.deleteRez(true);")
                 Assert.Equal(14, dataAccess.ResponsiveRez)
                 Assert.DoesNotContain("500 x 600", CStr(Eval("$('#responsiveRez').html()")))
             End Sub)
    End Sub

    <Fact>
    Public Sub CustomUserAgentsNeedBothFieldsAndCanBeDeleted()
        OnUI(Sub()
                 StartApp()
                 ShowPage("ep://responsivesettings.html")
                 Run("__plumui.showAddUA();")
                 Run("$('#UADesc').val('Mine');")
                 Run("__plumui.addUA(true);")
                 Assert.Equal(True, Eval("$('#requiredFieldMissingUA').is(':visible')"))
                 Run("$('#UADesc').val('Mine'); $('#UAStr').val('Agent/1.0');")
                 Run("__plumui.addUA(true);")
                 Assert.Contains("Agent/1.0", CStr(Eval("$('#CustomUserAgents').html()")))
                 Dim ua As userAgent = dataAccess.getUserAgents(True, "").Single()
                 Run("__plumui.deleteUAPrompt(" & ua.id & ");")
                 Run("__plumui.deleteUA(true);")
                 Assert.Empty(dataAccess.getUserAgents(True, ""))
                 Assert.DoesNotContain("Agent/1.0", CStr(Eval("$('#CustomUserAgents').html()")))
             End Sub)
    End Sub

    <Fact>
    Public Sub FavoritesNeedBothFieldsAndAreListedEditedAndDeleted()
        OnUI(Sub()
                 StartApp()
                 ShowPage("ep://favs.html")
                 Dim before As Integer = dataAccess.getFavorites().Count
                 Run("__plumui.showAddFav();")
                 Run("$('#favName').val('Home');")
                 Run("__plumui.addFav(true);")
                 Assert.Equal(True, Eval("$('#requiredFieldMissingFav').is(':visible')"))
                 Run("$('#favName').val('Home'); $('#favURL').val('ep://test.html');")
                 Run("__plumui.addFav(true);")
                 Assert.Equal(before + 1, dataAccess.getFavorites().Count)
                 Assert.Contains("(ctrl-" & (before + 1) & ")", CStr(Eval("$('#favsList').html()")))

                 Dim id As Integer = dataAccess.getFavorites().Last().id
                 Run("__plumui.showEditFav(" & id & ");")
                 Assert.Equal("Home", Eval("$('#editFavName').val()"))
                 Run("$('#editFavName').val('Start');")
                 Run("__plumui.editFavComplete(true);")
                 Assert.Equal("Start", dataAccess.loadFav(id).favName)
                 Assert.Contains("Start", CStr(Eval("$('#favsList').html()")))

                 Run("__plumui.deleteFavPrompt(" & id & ");")
                 Run("__plumui.deleteFav(true);")
                 Assert.Null(dataAccess.loadFav(id))
             End Sub)
    End Sub

    <Fact>
    Public Sub GlobalSettingsAreSavedAndTheCacheIsFlaggedForClearing()
        OnUI(Sub()
                 StartApp()
                 ShowPage("ep://settings.html")
                 Run("$('#chkDisableHotKeys').prop('checked', true); $('#defaultPage').val('ep://test.html?home');")
                 Run("__plumui.globalSettingsChanged();")
                 Assert.True(dataAccess.DisableHotKeys)
                 Assert.Equal("ep://test.html?home", dataAccess.defaultPage)
                 Run("$('#chkDisableHotKeys').prop('checked', false); $('#defaultPage').val('ep://test.html');")
                 Run("__plumui.globalSettingsChanged();")
                 Assert.False(dataAccess.DisableHotKeys)

                 Run("__plumui.clearCache();")
                 Assert.Equal(True, Eval("$('#dialogClearCache').is(':visible')"))
                 Run("__plumui.clearCacheAnswer(true);")
                 Assert.True(dataAccess.needToClearCache())
                 Assert.Equal(True, Eval("$('#yesClear').is(':visible')"))
                 Run("__plumui.clearCacheAnswer(false);")
                 Assert.False(dataAccess.needToClearCache())
                 Assert.Equal(True, Eval("$('#noClear').is(':visible')"))
             End Sub)
    End Sub

    <Fact>
    Public Sub AChangeInAnAutoRefreshFolderReloadsOpenSimulators()
        OnUI(Sub()
                 StartApp()
                 Dim sim As Form = Launch(6)
                 ShowPage("ep://settings.html")
                 ' The folder dialog opens at the program's folder; OK takes it.
                 WhenDialog(Sub(f) Press(f, "OK"))
                 Run("__plumui.promptForDir();")
                 Dim dir As refreshDir = dataAccess.getRefreshDirs().Single()
                 Assert.Contains(Path.GetFileName(dir.dir.TrimEnd("/"c)), CStr(Eval("$('#autoList').html()")))

                 Dim page As String = Path.Combine(dir.dir, "watched", "page.html")
                 Directory.CreateDirectory(Path.GetDirectoryName(page))
                 File.WriteAllText(page, "<html><head><title>before</title></head><body></body></html>")
                 DirectCast(sim, ISimulator).navigate("file://" & page)
                 Assert.True(WaitFor(Function() ViewOf(sim).Title = "before"))
                 File.WriteAllText(page, "<html><head><title>after</title></head><body></body></html>")
                 Assert.True(WaitFor(Function() ViewOf(sim).Title = "after"))

                 ' The screenshot folder is picked the same way.
                 WhenDialog(Sub(f) Press(f, "OK"))
                 Run("__plumui.promptForDirSS();")
                 Assert.Equal(dir.dir, dataAccess.screenShotDir)
                 Assert.Contains(Path.GetFileName(dir.dir.TrimEnd("/"c)), CStr(Eval("$('#ssDir').html()")))

                 Run("__plumui.deleteRefreshDirPrompt(" & dir.id & ");")
                 Run("__plumui.deleteRefreshDir(true);")
                 Assert.Empty(dataAccess.getRefreshDirs())
                 Directory.Delete(Path.GetDirectoryName(page), True)
                 CloseSimulators()
             End Sub)
    End Sub

    <Fact>
    Public Sub ConsoleShowsSimulatorLogsEncodedWithoutPrivateLinesAndClears()
        OnUI(Sub()
                 StartApp()
                 Dim sim As Form = Launch(6)
                 ViewOf(sim).ExecuteScript("console.log('<b>hello</b>'); console.log('<EP_PRIVATE> secret'); console.log('C:\\dir\\new');")
                 ShowPage("ep://console.html")
                 ' The console page shows the gray span as markup and the message's own markup as text.
                 Dim c As String = CStr(Eval("$('#consoleOutput').html()"))
                 Assert.Contains("<span style=""color:gray"">ep://test.html(1): </span>&lt;b&gt;hello&lt;/b&gt;", c)
                 Assert.DoesNotContain("&amp;lt;", c)
                 Assert.DoesNotContain("secret", c)
                 Assert.Contains("C:\dir\new", c)

                 ' A page's inline script logs too, with its line in the page.
                 Dim page As String = Path.Combine(Path.GetTempPath(), "console-page.html")
                 File.WriteAllText(page, "<html><body>" & vbLf & "<script>console.log(""from the page""); console.log('<EP_PRIVATE> hidden')</script></body></html>")
                 DirectCast(sim, ISimulator).navigate("file://" & page)
                 Assert.True(WaitFor(Function() CStr(Eval("$('#consoleOutput').html()")).Contains("console-page.html(2): </span>from the page")))
                 Assert.DoesNotContain("hidden", CStr(Eval("$('#consoleOutput').html()")))
                 File.Delete(page)
                 Run("__plumui.clearConsole();")
                 Assert.DoesNotContain("hello", MainUI.getConsoleContents())
                 ' The open page is redrawn with the header alone.
                 c = CStr(Eval("$('#consoleOutput').html()"))
                 Assert.Contains("color:gray;font-weight:bold"">BelreRio - Javascript Output Console.</span>", c)
                 Assert.DoesNotContain("hello", c)
                 CloseSimulators()
             End Sub)
    End Sub

    <Fact>
    Public Sub GroupControlShowsThumbnailsAndHidesShowsAndClosesSimulators()
        OnUI(Sub()
                 Dim main As frmMain = StartApp()
                 CloseSimulators()
                 Launch(6)
                 Launch(4)
                 Launch(6)
                 ShowPage("ep://group-control.html")
                 Assert.Equal("3 Active Simulator Instances", Eval("$('#activeMsg').text()"))
                 Assert.True(main.PictureBox3.Visible AndAlso main.PictureBox3.Image IsNot Nothing)
                 Assert.False(main.PictureBox4.Visible)

                 OpenMenu(main.ContextMenuStrip1, main.PictureBox1)
                 main.HideToolStripMenuItem.PerformClick()
                 Pump()
                 Assert.Equal(0.0, Application.OpenForms(1).Opacity)
                 Assert.Equal(Color.Red, main.PictureBox1.BackColor)
                 OpenMenu(main.ContextMenuStrip1, main.PictureBox1)
                 main.ShowToolStripMenuItem.PerformClick()
                 Pump()
                 Assert.Equal(1.0, Application.OpenForms(1).Opacity)
                 ' Hide on the third thumbnail, before the page lays them out again after the second
                 ' window closes, still hides the third window.
                 Dim third As Form = Simulators()(2).frm
                 OpenMenu(main.ContextMenuStrip1, main.PictureBox2)
                 main.CloseToolStripMenuItem.PerformClick()
                 OpenMenu(main.ContextMenuStrip1, main.PictureBox3)
                 main.HideToolStripMenuItem.PerformClick()
                 Pump()
                 Assert.Equal(2, Simulators().Count)
                 Assert.Equal(0.0, third.Opacity)

                 Run("__plumui.closeAll();")
                 Assert.Equal(True, Eval("$('#dialogCloseAll').is(':visible')"))
                 Run("__plumui.closeAllSims(true);")
                 Assert.Empty(Simulators())
                 ShowPage("ep://main.html")
             End Sub)
    End Sub

    <Fact>
    Public Sub GpsLocationIsStoredResetAndAnsweredToASimulator()
        OnUI(Sub()
                 StartApp()
                 ShowPage("ep://main.html")
                 Assert.Contains("https://www.vendor.example/ems2012a/map2.html", CStr(Eval("$('#nav').html()")))
                 ' The position is stored and read back under a comma-decimal culture too.
                 InCulture("de-DE", Sub()
                                        Run("__plumui.setLocation(10.5, -20.25);")
                                        Assert.Equal(10.5, CDbl(Eval("__plumui.getUserLat();")))
                                        Assert.Equal(-20.25, CDbl(Eval("__plumui.getUserLon();")))
                                        Dim page As New ScriptSink
                                        Call New GeoBind(page).geo()
                                        Assert.Contains("__p.coords.latitude = 10.5;__p.coords.longitude = -20.25;__pg.cb(__p);", page.script)
                                        Run("__plumui.resetLatLon();")
                                        Assert.Equal(32.802152850685715, CDbl(Eval("__plumui.getUserLat();")), 9)
                                    End Sub)
             End Sub)
    End Sub

    <Fact>
    Public Sub LicensePageShowsTheTrialOpensPurchaseAndDeactivationIsRefused()
        OnUI(Sub()
                 StartApp()
                 daysLeft = 7
                 ShowPage("ep://about.html")
                 Assert.Contains("7 days", CStr(Eval("$('#trial').html()")))
                 Assert.Equal(False, Eval("$('#licInfo').is(':visible')"))
                 Assert.Contains("v1.1.3", CStr(Eval("$('#aboutVer').html()")))

                 Dim title As String = Nothing
                 WhenDialog(Sub(f)
                                title = DirectCast(f, frmTrialExpiredUI).Label1.Text
                                f.Close()
                            End Sub)
                 Run("__plumui.purchaseNow();")
                 Assert.True(WaitFor(Function() title IsNot Nothing))
                 Assert.Equal("BelreRio 2012 - Activation", title)

                 Dim serial As String = "ES" & New String("Y"c, 25)
                 dataAccess.aWebKitVersion = serial
                 Dim failed As Boolean = False
                 WhenDialog(Sub(f)
                                WhenDialog(Sub(m)
                                               failed = True
                                               m.Close()
                                           End Sub)
                                Press(f, "Yes")
                            End Sub)
                 Run("__plumui.deactivateLic();")
                 Assert.True(WaitFor(Function() failed))
                 Assert.Equal(serial, dataAccess.aWebKitVersion)
                 dataAccess.aWebKitVersion = ""
                 My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\com.aldebex.ems2012", "SerialNumber", "")
             End Sub)
    End Sub
End Class

''' <summary>Takes the script a simulator is told to run.</summary>
Public Class ScriptSink
    Implements IGenericHandler
    Public script As String = ""

    Public Sub executeScript(ByVal s As String) Implements IGenericHandler.executeScript
        script &= s
    End Sub

    Public Function userAgent() As String Implements IGenericHandler.userAgent
        Return ""
    End Function

    Public Function deviceID() As Integer Implements IGenericHandler.deviceID
        Return 6
    End Function
End Class
