Imports System.Collections.Concurrent
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs each test's body on one UI thread, as the program runs on one, starts the program once
''' behind its licence gate the way My.Application does, and answers the dialogs a job opens.
''' </summary>
Public Module Harness
    Private ReadOnly _work As New BlockingCollection(Of Action)
    Private _ui As Thread
    Private _started As Boolean

    Public Sub OnUI(ByVal body As Action)
        SyncLock _work
            If _ui Is Nothing Then
                _ui = New Thread(AddressOf uiLoop) With {.IsBackground = True}
                _ui.SetApartmentState(ApartmentState.STA)
                _ui.Start()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim
        _work.Add(Sub()
                      Try
                          body()
                      Catch ex As Exception
                          failure = ex
                      End Try
                      done.Set()
                  End Sub)
        If Not done.Wait(180000) Then Throw New TimeoutException("the UI thread did not finish")
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Private _bodyStart As Integer = 0

    Private Sub uiLoop()
        ' A dialog that nobody answers would hold the thread for good: after a minute it is closed,
        ' so that one test fails alone.
        Dim watchdog As New Windows.Forms.Timer With {.Interval = 1000}
        AddHandler watchdog.Tick, Sub()
                                      If _bodyStart <> 0 AndAlso Environment.TickCount - _bodyStart > 60000 Then
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                              If f.Modal Then f.Close()
                                          Next
                                      End If
                                  End Sub
        watchdog.Start()
        Do
            Dim a As Action = Nothing
            If _work.TryTake(a, 10) Then
                _bodyStart = Environment.TickCount
                a()
                _bodyStart = 0
            End If
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>Lets queued BeginInvoke calls, timers and paints run until cond holds.</summary>
    Public Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal ms As Integer = 5000) As Boolean
        Dim t As Integer = Environment.TickCount
        Do
            Application.DoEvents()
            If cond() Then Return True
            Thread.Sleep(5)
        Loop While Environment.TickCount - t < ms
        Return cond()
    End Function

    Public Sub Pump(Optional ByVal ms As Integer = 300)
        WaitFor(Function() False, ms)
    End Sub

    ''' <summary>
    ''' The program up to its main window: the start before the gate, then the routine behind it,
    ''' then frmMain (the default instance, as My.Application's OnCreateMainForm uses).
    ''' </summary>
    Public Function StartApp() As frmMain
        If Not _started Then
            _started = True
            startBeforeGate(New String() {})
            startBehindGate()
            Global.GalbeVik.My.MyProject.Forms.frmMain.Show()
        End If
        WaitFor(Function() MainUI IsNot Nothing AndAlso MainUI.wv.Address = "ep://main.html" AndAlso Not MainUI.wv.IsLoading)
        Return Global.GalbeVik.My.MyProject.Forms.frmMain
    End Function

    ''' <summary>Shows a main-window page and waits for its domReady work.</summary>
    Public Sub ShowPage(ByVal url As String)
        MainUI.Navigate(url)
        WaitFor(Function() MainUI.wv.Address = url AndAlso Not MainUI.wv.IsLoading)
        Pump(100)
    End Sub

    Public Function Eval(ByVal script As String) As Object
        Return MainUI.wv.EvaluateScript(script)
    End Function

    Public Sub Run(ByVal script As String)
        MainUI.wv.ExecuteScript(script)
        Pump(100)
    End Sub

    ''' <summary>Answers the next modal window (a dialog or a message box) with act.</summary>
    Public Function WhenDialog(ByVal act As Action(Of Form)) As Windows.Forms.Timer
        Dim before As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim t As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.Modal AndAlso Not before.Contains(f) AndAlso f.Visible Then
                                       t.Stop()
                                       act(f)
                                       Return
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>Runs act under the named culture on this thread, then puts the thread's culture back.</summary>
    Public Sub InCulture(ByVal name As String, ByVal act As Action)
        Dim before As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(name)
        Try
            act()
        Finally
            Thread.CurrentThread.CurrentCulture = before
        End Try
    End Sub

    ''' <summary>What the trace log is given while act runs (the browser stand-in writes there each statement it skips).</summary>
    Public Function Traced(ByVal act As Action) As String
        Dim log As New StringWriter
        Dim listener As New TextWriterTraceListener(log)
        Trace.Listeners.Add(listener)
        Try
            act()
        Finally
            Trace.Listeners.Remove(listener)
        End Try
        Return log.ToString()
    End Function

    ''' <summary>The simulators open now, newest last.</summary>
    Public Function Simulators() As List(Of ISimulator)
        Return Application.OpenForms.OfType(Of ISimulator).ToList()
    End Function

    Public Sub CloseSimulators()
        closeAllSimulators("")
        Pump(100)
    End Sub

    ''' <summary>
    ''' Launches a device from the home page as its button does, past the one-second guard
    ''' safeLoadDevice keeps against repeated calls, and waits for its page.
    ''' </summary>
    Public Function Launch(ByVal id As Integer) As Form
        ShowPage("ep://main.html")
        Pump(1100)
        Dim before As Integer = Simulators().Count
        Run("__plumui.loadDevice(" & id & ", 0, 1);")
        WaitFor(Function() Simulators().Count > before AndAlso Simulators().Last().loaded())
        Return Simulators().Last().frm
    End Function

    ''' <summary>The web view inside a window.</summary>
    Public Function ViewOf(ByVal c As Control) As CefSharp.WinForms.WebView
        For Each child As Control In c.Controls
            If TypeOf child Is CefSharp.WinForms.WebView Then Return DirectCast(child, CefSharp.WinForms.WebView)
            Dim inner As CefSharp.WinForms.WebView = ViewOf(child)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>Runs the licence-server stand-in on a free loopback port.</summary>
    Public Function StartLicenceServer(ByRef port As Integer) As Process
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        port = DirectCast(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Dim p As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenseServer.exe") & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        p.StandardOutput.ReadLine()
        Return p
    End Function

    ''' <summary>Presses the button of a dialog or message box whose caption is text.</summary>
    Public Sub Press(ByVal f As Form, ByVal text As String)
        For Each b As Button In f.Controls.OfType(Of Button)()
            If b.Text.Replace("&", "") = text Then
                b.PerformClick()
                Return
            End If
        Next
        f.Close()
    End Sub

    ''' <summary>
    ''' Opens a control's menu as a right click does: Mono's ContextMenuStrip takes the control it
    ''' opens over through an internal call, which Show alone does not make.
    ''' </summary>
    Public Sub OpenMenu(ByVal menu As ContextMenuStrip, ByVal over As Control)
        Dim setSource As Reflection.MethodInfo = GetType(ContextMenuStrip).GetMethod("SetSourceControl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If setSource IsNot Nothing Then setSource.Invoke(menu, New Object() {over})
        menu.Show(over, New Point(1, 1))
    End Sub

    ''' <summary>Every control inside c, at any depth.</summary>
    Public Function Descendants(ByVal c As Control) As List(Of Control)
        Dim all As New List(Of Control)
        For Each child As Control In c.Controls
            all.Add(child)
            all.AddRange(Descendants(child))
        Next
        Return all
    End Function
End Module

''' <summary>A request for SchemeHandler, as the browser hands it one.</summary>
Public Class PageRequest
    Implements CefSharp.IRequest

    Public Sub New(ByVal url As String)
        Me.Url = url
    End Sub

    Public ReadOnly Property Url As String Implements CefSharp.IRequest.Url

    Public Function GetHeaders() As Dictionary(Of String, String) Implements CefSharp.IRequest.GetHeaders
        Return New Dictionary(Of String, String)
    End Function

    Public Sub SetHeaders(ByVal headers As Dictionary(Of String, String)) Implements CefSharp.IRequest.SetHeaders
    End Sub
End Class
