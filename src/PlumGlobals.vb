Imports System.IO

''' <summary>
''' Globals shared by every window: the data store, the main window's handler, the start's flags
''' and the licence state.
''' </summary>
Public Module PlumGlobals
    Public dataAccess As DataAccess
    Public MainUI As MainUIHandler

    Public WebkitValid As Boolean = False
    Public daysLeft As Integer = 0
    Public trialExpired As Boolean = False
    Public ssDirWasJustReset As Boolean = False
    Public cacheWasJustCleared As Boolean = False

    Public commandLineLaunch As Boolean = False
    Public commandLineURL As String = ""
    Public commandLineType As Integer = 0
    Public launchCmdLineHidden As Boolean = False
    Public userLaunchedNewInstances As Boolean = False

    Public groupPageActive As Boolean = False
    Public launchedFromGroupPage As Boolean = False
    Public focusAfterLoad As String = ""
    Public closingAllInProgress As Boolean = False
    Public threadBusy As Boolean = False

    Private _watchers As New List(Of FileSystemWatcher)

    Public Function getAppTitle() As String
        Return "BelreRio 2012"
    End Function

    ''' <summary>
    ''' 5 = GW_CHILD. user32 is not there under Mono, so the answer comes from the WinForms control
    ''' tree: the first child control's handle, else zero.
    ''' </summary>
    Public Function GetWindow(ByVal hwnd As IntPtr, ByVal cmd As Integer) As IntPtr
        Dim c As Control = Control.FromHandle(hwnd)
        If cmd = 5 AndAlso c IsNot Nothing AndAlso c.Controls.Count > 0 Then
            Return c.Controls(0).Handle
        End If
        Return IntPtr.Zero
    End Function

    ''' <summary>
    ''' One watcher per auto-refresh folder; a change there reloads every open simulator.
    ''' </summary>
    Public Sub updateFileSystemWatchers()
        For Each w As FileSystemWatcher In _watchers
            w.Dispose()
        Next
        _watchers.Clear()
        For Each d As refreshDir In dataAccess.getRefreshDirs()
            Try
                Dim w As New FileSystemWatcher(d.dir)
                w.IncludeSubdirectories = True
                AddHandler w.Changed, AddressOf refreshDirChanged
                AddHandler w.Created, AddressOf refreshDirChanged
                AddHandler w.Deleted, AddressOf refreshDirChanged
                AddHandler w.Renamed, AddressOf refreshDirChanged
                w.EnableRaisingEvents = True
                _watchers.Add(w)
            Catch ex As Exception
                ' A folder that is gone is skipped.
            End Try
        Next
    End Sub

    Private Delegate Sub safeReloadDelegate()
    Private Sub refreshDirChanged(ByVal sender As Object, ByVal e As FileSystemEventArgs)
        For Each f As Form In My.Application.OpenForms
            If TypeOf f Is ISimulator Then
                f.BeginInvoke(New safeReloadDelegate(AddressOf DirectCast(f, ISimulator).reload))
            End If
        Next
    End Sub

    ''' <summary>
    ''' What the start does before the licence gate: "1 <url>" opens an iPhone and "2 <url>" an
    ''' iPad (the Visual Studio browser entries); the data store; the cache emptied when flagged;
    ''' the screenshot and cache folders.
    ''' </summary>
    Public Sub startBeforeGate(ByVal commandLine As IList(Of String))
        If commandLine.Count >= 2 AndAlso (commandLine(0) = "1" Or commandLine(0) = "2") Then
            commandLineLaunch = True
            commandLineType = IIf(commandLine(0) = "1", 4, 5)
            commandLineURL = commandLine(1)
        End If

        dataAccess = New DataAccess
        If dataAccess.needToClearCache Then
            If Directory.Exists(dataAccess.getCachePath()) Then Directory.Delete(dataAccess.getCachePath(), True)
            dataAccess.clearCacheResetFlag()
            cacheWasJustCleared = True
        End If
        dataAccess.establishDefaultSSDir()
        Directory.CreateDirectory(dataAccess.screenShotDir)
        Directory.CreateDirectory(dataAccess.getCachePath())
    End Sub

    ''' <summary>
    ''' The licence gate: a purchased product passes; otherwise the trial is checked with the
    ''' licence server, and an expired trial shows the purchase dialog.
    ''' </summary>
    Public Function licenceGate() As Boolean
        If dataAccess.purchasedFullProduct Then Return True
        If Not dataAccess.checkTrial2(Security.FingerPrint.Value()) Then
            MsgBox("Unable to reach the license server. Please check your Internet connection and try again.", MsgBoxStyle.Exclamation, getAppTitle)
            Return False
        End If
        If trialExpired Then
            dataAccess.setExpiredFlag()
            Dim t As New frmTrialExpiredUI
            t.trialExpiredMode = True
            t.titleMsg = "Your trial period has ended"
            t.ShowDialog()
            Return t.ok
        End If
        Return True
    End Function

    ''' <summary>
    ''' What the start does behind the licence gate: the browser with the ep scheme, the
    ''' auto-refresh watchers and the Visual Studio prompt.
    ''' </summary>
    Public Sub startBehindGate()
        CefSharp.CEF.Initialize(New CefSharp.Settings With {.CachePath = dataAccess.getCachePath()})
        CefSharp.CEF.RegisterScheme("ep", New SchemeHandler)
        updateFileSystemWatchers()
        If VS2012Installed() AndAlso Not dataAccess.skipVS2012Check() Then
            Dim p As New VSPrompt With {.vsVersion = "2012"}
            If p.ShowDialog() = DialogResult.Yes AndAlso doVSIntegration() Then dataAccess.setVSIntegrationSkipFlag()
        End If
        If VS2013Installed() AndAlso Not dataAccess.skipVS2013Check() Then
            Dim p As New VSPrompt With {.vsVersion = "2013"}
            If p.ShowDialog() = DialogResult.Yes AndAlso doVSIntegration2013() Then dataAccess.setVSIntegration2013SkipFlag()
        End If
    End Sub
End Module
