Imports System.Net

''' <summary>
''' The start (J1), the command line (J2), the Visual Studio prompt (J3), the licence gate and the
''' data file's schema upgrade.
''' </summary>
Public Class StartTests
    ''' <summary>
    ''' This per-user folder under local application data is where the start places the ems.s3db
    ''' data file and the cache folder.
    ''' </summary>
    Private Shared ReadOnly userFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "com.aldebex.ems")

    <Fact>
    Public Sub StartCopiesTheDataFileEmptiesAFlaggedCacheAndShowsTheHomePage()
        OnUI(Sub()
                 StartApp()
                 Assert.True(File.Exists(Path.Combine(userFolder, "ems.s3db")))
                 ' A file is put in the cache and the clear flag is set. The next startBeforeGate
                 ' must delete the file, set cacheWasJustCleared and reset needToClearCache.
                 Dim old As String = Path.Combine(userFolder, "cache", "old.tmp")
                 File.WriteAllText(old, "x")
                 dataAccess.resetCacheOnNextRestart()
                 startBeforeGate(New String() {})
                 Assert.False(File.Exists(old))
                 Assert.True(cacheWasJustCleared)
                 Assert.False(dataAccess.needToClearCache)
                 ShowPage("ep://main.html")
                 ' After a clear, the home page's nav lists the about page and the cache message
                 ' is visible.
                 Assert.Contains("ep://about.html", CStr(Eval("$('#nav').html()")))
                 Assert.Equal(True, Eval("$('#cacheMsg').is(':visible')"))
             End Sub)
    End Sub

    <Fact>
    Public Sub CommandLineOpensTheIPhoneAtItsUrl()
        OnUI(Sub()
                 Dim main As frmMain = StartApp()
                 Pump(1100)
                 startBeforeGate(New String() {"1", "ep://test.html?cmd"})
                 MainUI.Navigate("ep://main.html")
                 Assert.True(WaitFor(Function() Simulators().OfType(Of iPhone).Any(Function(i) ViewOf(i).Address = "ep://test.html?cmd")))
                 Assert.False(commandLineLaunch)
                 main.WindowState = FormWindowState.Normal
                 CloseSimulators()
             End Sub)
    End Sub

    <Fact>
    Public Sub VisualStudioPromptAddsTheBrowsersOnceAndRemembersDontAskAgain()
        OnUI(Sub()
                 StartApp()
                 ' Folders for versions 11.0 and 12.0 are created, each with an empty BrowserInfo
                 ' file, for the prompt to find.
                 Dim vs As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Microsoft", "VisualStudio")
                 For Each v As String In {"11.0", "12.0"}
                     Directory.CreateDirectory(Path.Combine(vs, v))
                     File.WriteAllText(Path.Combine(vs, v, "browsers.xml"), "<BrowserInfo></BrowserInfo>")
                 Next
                 Dim flags As New List(Of Boolean)
                 ' The inner handler is armed before Button1 accepts the first prompt, so it
                 ' catches the second one. Each change to CheckBox1 writes the skip flag at once,
                 ' recorded as True then False; the box is then re-checked and Button2 closes the
                 ' prompt.
                 WhenDialog(Sub(f)
                                WhenDialog(Sub(f2)
                                               Dim p As VSPrompt = DirectCast(f2, VSPrompt)
                                               p.CheckBox1.Checked = True
                                               flags.Add(dataAccess.skipVS2013Check())
                                               p.CheckBox1.Checked = False
                                               flags.Add(dataAccess.skipVS2013Check())
                                               p.CheckBox1.Checked = True
                                               p.Button2.PerformClick()
                                           End Sub)
                                DirectCast(f, VSPrompt).Button1.PerformClick()
                            End Sub)
                 startBehindGate()
                 Assert.Equal({True, False}, flags.ToArray())
                 Dim xml2012 As String = File.ReadAllText(Path.Combine(vs, "11.0", "browsers.xml"))
                 ' Only the 11.0 file gets browser entries, with arguments 1 and 2; the 12.0 file
                 ' gets none.
                 Assert.Contains("<Arguments>1</Arguments>", xml2012)
                 Assert.Contains("<Arguments>2</Arguments>", xml2012)
                 Assert.DoesNotContain("<Browser>", File.ReadAllText(Path.Combine(vs, "12.0", "browsers.xml")))

                 Dim asked As Boolean = False
                 ' On the second start the stored don't-ask flag means no dialog appears within
                 ' the pumped time, and the 11.0 file is unchanged. The timer is stopped so the
                 ' handler cannot fire in later tests.
                 Dim t As Windows.Forms.Timer = WhenDialog(Sub(f)
                                                               asked = True
                                                               f.Close()
                                                           End Sub)
                 startBehindGate()
                 Pump(200)
                 t.Stop()
                 Assert.False(asked)
                 Assert.Equal(xml2012, File.ReadAllText(Path.Combine(vs, "11.0", "browsers.xml")))
                 Directory.Delete(vs, True)
             End Sub)
    End Sub

    <Fact>
    Public Sub GateRefusesThroughTheStandInsAndNoSerialPasses()
        OnUI(Sub()
                 StartApp()
                 Dim port As Integer
                 ' StartLicenceServer returns the process and sets port; every WebRequest then
                 ' goes through it as the default proxy.
                 Dim server As Process = StartLicenceServer(port)
                 Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
                 Try
                     WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & port)
                     Dim expiredMode As Boolean = False
                     Dim enabled As New List(Of Boolean)
                     Dim refused As Boolean = False
                     ' The purchase button is enabled only for "ES" followed by 25 characters:
                     ' "ES" plus 24 (26 long) and "XS" plus 25 stay disabled. Pressing it brings a
                     ' refusal message, which the inner handler records and closes.
                     WhenDialog(Sub(f)
                                    Dim t As frmTrialExpiredUI = DirectCast(f, frmTrialExpiredUI)
                                    expiredMode = t.trialExpiredMode
                                    t.TextBox1.Text = "ES" & New String("X"c, 24)
                                    enabled.Add(t.Button2.Enabled)
                                    t.TextBox1.Text = "XS" & New String("X"c, 25)
                                    enabled.Add(t.Button2.Enabled)
                                    t.TextBox1.Text = "ES" & New String("X"c, 25)
                                    enabled.Add(t.Button2.Enabled)
                                    WhenDialog(Sub(m)
                                                   refused = True
                                                   m.Close()
                                               End Sub)
                                    t.Button2.PerformClick()
                                    t.Close()
                                End Sub)
                     ' A refused gate returns False, sets the expired flags and records no full
                     ' purchase.
                     Assert.False(licenceGate())
                     Assert.True(expiredMode)
                     Assert.Equal({False, False, True}, enabled.ToArray())
                     Assert.True(refused)
                     Assert.True(trialExpired)
                     Assert.True(dataAccess.expiredFlagSet())
                     Assert.Equal("", dataAccess.aWebKitVersion)
                     Assert.False(dataAccess.purchasedFullProduct())

                     ' No server answering: the start says so and ends.
                     WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:1")
                     Dim told As Boolean = False
                     WhenDialog(Sub(m)
                                    told = True
                                    m.Close()
                                End Sub)
                     Assert.False(licenceGate())
                     Assert.True(told)
                 Finally
                     ' The proxy is restored and the server killed even when an assertion fails.
                     WebRequest.DefaultWebProxy = proxy
                     server.Kill()
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub SchemaUpgradeBringsAnOlderDataFileToVersion2()
        OnUI(Sub()
                 StartApp()
                 ' The data file is marked as version 1 with auto_proxy_detect 1. Building a new
                 ' DataAccess runs the upgrade, which must leave version "2" and auto_proxy_detect
                 ' "0". The defaults 0 and 1 make a missing key fail, and closeDB releases that
                 ' second connection.
                 dataAccess.setGlobalPref("schema_version", 1)
                 dataAccess.setGlobalPref("auto_proxy_detect", 1)
                 Dim upgraded As New DataAccess
                 Assert.Equal("2", CStr(upgraded.getGlobalPref("schema_version", 0)))
                 Assert.Equal("0", CStr(upgraded.getGlobalPref("auto_proxy_detect", 1)))
                 upgraded.closeDB()
             End Sub)
    End Sub
End Class
