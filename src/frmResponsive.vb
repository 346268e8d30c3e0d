''' <summary>
''' Hosts one simulated browser device and exposes it to the rest of the program through ISimulator.
''' Load fills the resolution and user-agent menus from PlumGlobals.dataAccess, writes any
''' overrideResolution into device, and only then creates the ResponsiveHandler _core, which owns
''' the web view (wv) and the address box. Most interface members forward to _core. Zoom is kept on
''' the form and re-applied by script after each documentComplete. device, and overrideResolution if
''' wanted, must be set before the form loads, because Load reads them and _core is Nothing until
''' Load finishes.
''' </summary>
Public Class frmResponsive
    Implements ISimulator

    ''' <summary>
    ''' Declared WithEvents so that _core_documentComplete is wired. Members that touch _core before
    ''' Load throw a NullReferenceException, except the two combo-box handlers, which check for
    ''' Nothing.
    ''' </summary>
    Private WithEvents _core As ResponsiveHandler

    ''' <summary>
    ''' CSS zoom factor written to document.body.style.zoom, where 1.0 means the page is not zoomed.
    ''' </summary>
    Public zoom As Double = 1.0
    ''' <summary>
    ''' Per-form id created in Load and returned by uniqueID. It is passed to plumUtils.navAll,
    ''' closeAllSimulators and stdAddressBarKeyUp.
    ''' </summary>
    Dim _guid As String = ""

    Private _device As SimDevice
    ''' <summary>
    ''' When nonzero, this resolution id replaces device.Resolution on load and chooses the selected
    ''' entry in the resolution menu.
    ''' </summary>
    Private _overrideResolution As Integer
    Private _syncNav As Boolean = False

    ''' <summary>
    ''' When the group page is active, thumbnails are saved again and the main UI web view is
    ''' reloaded after this form closes.
    ''' </summary>
    Private Sub frmResponsive_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If PlumGlobals.groupPageActive Then
            plumUtils.saveAllThumbnails()
            PlumGlobals.MainUI.wv.Reload()
        End If
    End Sub

    Public Property device() As SimDevice
        Get
            Return _device
        End Get
        Set(value As SimDevice)
            _device = value
        End Set
    End Property

    Public Property overrideResolution() As Integer
        Get
            Return _overrideResolution
        End Get
        Set(value As Integer)
            _overrideResolution = value
        End Set
    End Property

    Private Sub frmResponsive_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Marks the 1.0 opacity entry as checked, which matches the form's starting opacity.
        ToolStripMenuItem18.Checked = True

        _guid = Guid.NewGuid.ToString

        ' Runs before _core exists, so the SelectedIndexChanged raised here is ignored by its
        ' handler.
        updateRezMenu()

        ' Defaults to the first entry; if several user agents share the device's id, the last one
        ' wins. At least one user agent must exist, or setting SelectedIndex to 0 throws.
        Dim idxUA As Integer = 0
        Dim uas As List(Of userAgent) = PlumGlobals.dataAccess.getUserAgents(False, "")
        For Each ua As userAgent In uas
            ToolStripComboBoxUA.Items.Add(ua)
            If ua.id = device.UserAgentID Then idxUA = ToolStripComboBoxUA.Items.Count - 1
        Next

        ' Written into device so that _core is built with the override already applied.
        If overrideResolution <> 0 Then
            device.Resolution = overrideResolution
        End If

        ' _core is still Nothing at this point, so this selection does not call setUserAgent.
        ToolStripComboBoxUA.SelectedIndex = idxUA
        ' Created only after both menus are filled, so that their setup selections do not reach
        ' the handler.
        _core = New ResponsiveHandler(device, Me, TextBox1)

        If device.EnableDeveloperTools Then
            DeveloperToolsToolStripMenuItem.Enabled = True
        Else
            DeveloperToolsToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the resolution list and selects the entry whose id equals overrideResolution if
    ''' that is nonzero, else device.Resolution, falling back to index 0. For example, with no
    ''' override and device.Resolution 3, the entry with id 3 is selected. Passing False leaves the
    ''' rebuilt list unselected, so no resolution change is sent to _core.
    ''' </summary>
    Private Sub updateRezMenu(Optional setIndex As Boolean = True)
        Dim idxRez As Integer = 0
        ToolStripComboBox1.Items.Clear()

        Dim rez As List(Of resolution) = PlumGlobals.dataAccess.getResolutions()
        For Each r As resolution In rez
            ' System and non-system resolutions are both listed.
            If r.system = False Then
                ToolStripComboBox1.Items.Add(r)
            Else
                ToolStripComboBox1.Items.Add(r)
            End If

            If overrideResolution <> 0 Then
                If r.id = overrideResolution Then idxRez = ToolStripComboBox1.Items.Count - 1
            Else
                If r.id = device.Resolution Then idxRez = ToolStripComboBox1.Items.Count - 1
            End If
        Next

        If setIndex Then ToolStripComboBox1.SelectedIndex = idxRez
    End Sub

    Private Sub TextBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyUp
        plumUtils.stdAddressBarKeyUp(_guid, Me, TextBox1, e)
    End Sub

    Public Sub loadFavoriteLocal(fav As Integer)
        Dim str As String = PlumGlobals.dataAccess.getFavAddress(fav)
        ' Len of an empty or Nothing address is 0, so unknown favourites do nothing.
        If Len(str) <> 0 Then
            _core.Navigate(str)
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If _core.wv.CanGoForward Then
            _core.goForward()
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If _core.wv.CanGoBack Then
            _core.goBack()
        End If
    End Sub

    Private Sub ZoomInToolStripMenuItem_Click(sender As Object, e As EventArgs)
        zoomIn(0.1)
    End Sub

    Private Sub ZoomOutToolStripMenuItem_Click(sender As Object, e As EventArgs)
        zoomOut(0.1)
    End Sub

    ''' <summary>
    ''' Does nothing until the browser is initialised, so zoom cannot change without being applied.
    ''' Invariant culture keeps a "." decimal point in the script: zoom 1.0 with inc 0.1 sends
    ''' "document.body.style.zoom = 1.1;" in every locale.
    ''' </summary>
    Public Sub zoomIn(inc As Double)
        If _core.wv.IsBrowserInitialized Then
            zoom += inc
            _core.wv.ExecuteScript("document.body.style.zoom = " & zoom.ToString(Globalization.CultureInfo.InvariantCulture) & ";")
        End If
    End Sub

    Public Sub zoomOut(inc As Double)
        If _core.wv.IsBrowserInitialized Then
            ' Keeps zoom above zero. With zoom 0.5 and inc 0.1 the result is 0.4; when zoom equals
            ' inc, nothing changes.
            If zoom > inc Then
                zoom -= inc
                _core.wv.ExecuteScript("document.body.style.zoom = " & zoom.ToString(Globalization.CultureInfo.InvariantCulture) & ";")
            End If
        End If
    End Sub

    Public Sub resetZoom()
        If _core.wv.IsBrowserInitialized Then
            ' Skips the script when the zoom is already at 1.0.
            If zoom = 1.0 Then Exit Sub
            zoom = 1.0
            _core.wv.ExecuteScript("document.body.style.zoom = " & zoom.ToString(Globalization.CultureInfo.InvariantCulture) & ";")
        End If
    End Sub

    ''' <summary>
    ''' A newly loaded document carries no CSS zoom, so any zoom other than 1.0 is set again. The
    ''' web view's Top is then restored from _core.saveTop.
    ''' </summary>
    Private Sub _core_documentComplete() Handles _core.documentComplete
        If zoom <> 1.0 Then
            _core.wv.ExecuteScript("document.body.style.zoom = " & zoom.ToString(Globalization.CultureInfo.InvariantCulture) & ";")
        End If
        _core.wv.Top = _core.saveTop
    End Sub

    ''' <summary>
    ''' Sends the chosen resolution id to _core as an override and reloads the device layout, then
    ''' closes the context menu. Any exception is swallowed.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        Try
            If _core IsNot Nothing Then
                ' During Load _core is Nothing, so this branch is skipped.
                _core.overrideResolution = CType(ToolStripComboBox1.SelectedItem, resolution).id
                _core.loadDeviceByID(6)
                ContextMenuStrip1.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolStripComboBoxUA_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBoxUA.SelectedIndexChanged
        Try
            If _core IsNot Nothing Then
                _core.setUserAgent(CType(ToolStripComboBoxUA.SelectedItem, userAgent).id)
                ContextMenuStrip1.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub navigate(url As String) Implements ISimulator.navigate
        ' With _syncNav set, the other simulators are sent the URL through plumUtils.navAll with
        ' this form's id, and this form then navigates itself.
        If _syncNav Then
            plumUtils.navAll(url, _guid)
            _core.Navigate(url)

        Else
            _core.Navigate(url)
        End If
    End Sub

    ''' <summary>
    ''' Queued on the UI thread with BeginInvoke, so callers on any thread return without waiting.
    ''' </summary>
    Public Sub rotate() Implements ISimulator.rotate
        Dim sc As New safeRotateDelegate(AddressOf safeRotate)
        Me.BeginInvoke(sc)
    End Sub

    ''' <summary>
    ''' Toggles the orientation, where landscape reports 90 and portrait reports 0. It sets
    ''' window.orientation in the page, calls the page's onorientationchange if one is defined, and
    ''' then lays out the chrome again.
    ''' </summary>
    Private Sub safeRotate()
        Dim deg As Integer = 0

        If _core.orientation = simOrientation.simLandscape Then
            _core.orientation = simOrientation.simPortrait
            deg = 0
        Else
            _core.orientation = simOrientation.simLandscape
            deg = 90
        End If

        _core.ExecuteScript("window.orientation = " & deg & ";")
        _core.ExecuteScript("if (window.onorientationchange != undefined) { window.onorientationchange();}")

        _core.loadAndPositionChrome(False, False, False, False)
    End Sub

    ''' <summary>
    ''' The interface versions add a caption refresh through _core after the local zoom change.
    ''' </summary>
    Public Sub zoomIn1(inc As Double) Implements ISimulator.zoomIn
        zoomIn(inc)
        _core.updateCaption()
    End Sub

    Public Sub zoomOut1(inc As Double) Implements ISimulator.zoomOut
        zoomOut(inc)
        _core.updateCaption()
    End Sub

    Public Sub resetZoom1() Implements ISimulator.resetZoom
        resetZoom()
        _core.updateCaption()
    End Sub

    Public Sub loadFavorite(idx As Integer) Implements ISimulator.loadFavorite
        loadFavoriteLocal(idx)
    End Sub

    ''' <summary>
    ''' Forwards to _core, so it cannot be used before Load.
    ''' </summary>
    Public Property orientation() As Integer Implements ISimulator.orientation
        Get
            Return _core.orientation
        End Get
        Set(value As Integer)
            _core.orientation = value
        End Set
    End Property

    Public Sub loadAndPositionChrome(Optional ByVal chromeOnly As Boolean = False, Optional ByVal initialLoad As Boolean = False, Optional ByVal centerForm As Boolean = False) Implements ISimulator.loadAndPositionChrome
        ' The fourth argument to _core is always False from this form.
        _core.loadAndPositionChrome(chromeOnly, initialLoad, centerForm, False)
    End Sub

    Public Sub updateCaption() Implements ISimulator.updateCaption
        _core.updateCaption()
    End Sub

    ''' <summary>
    ''' Focus is queued with BeginInvoke so that it runs on the UI thread.
    ''' </summary>
    Public Sub focusWebView() Implements ISimulator.focusWebView
        Dim sc As New safeFocusDelegate(AddressOf safeFocus)
        Me.BeginInvoke(sc)
    End Sub

    Private Sub safeFocus()
        _core.wv.Focus()
    End Sub

    Public Sub showDeveloperTools() Implements ISimulator.showDeveloperTools
        _core.wv.ShowDevTools()
    End Sub

    Public Sub loadDev(id As Integer) Implements ISimulator.loadDev

    End Sub

    Public Sub toggleChrome() Implements ISimulator.toggleChrome

    End Sub

    Public ReadOnly Property frm() As Form Implements ISimulator.frm
        Get
            Return Me
        End Get
    End Property

    Public Sub reload() Implements ISimulator.reload
        _core.wv.Reload()
    End Sub


    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        _core.wv.Reload()
    End Sub

    ''' <summary>
    ''' Shadows Form.Close so the interface call maps onto the normal close, which still raises
    ''' FormClosed.
    ''' </summary>
    Public Shadows Sub close() Implements ISimulator.close
        MyBase.Close()
    End Sub

    Public ReadOnly Property uniqueID() As String Implements ISimulator.uniqueID
        Get
            Return _guid
        End Get
    End Property

    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        Me.Close()
    End Sub

    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        plumUtils.closeAllSimulators("")
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        ' Passes this form's id, whereas ToolStripMenuItem3 passes an empty string.
        plumUtils.closeAllSimulators(_guid)
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        ' Unlike safeRotate, this neither sets window.orientation nor fires onorientationchange in
        ' the page; it only relays the chrome.
        With Me
            If .orientation = simOrientation.simLandscape Then
                .orientation = simOrientation.simPortrait
            Else
                .orientation = simOrientation.simLandscape
            End If

            .loadAndPositionChrome(False, False, False)

        End With
    End Sub

    Private Sub DeveloperToolsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeveloperToolsToolStripMenuItem.Click
        _core.wv.ShowDevTools()
    End Sub

    Public Function loaded() As Boolean Implements ISimulator.loaded
        Return _core.loaded
    End Function

    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click
        saveQuickScreenShot()
    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        Dim sfd As New SaveFileDialog With {.Filter = "PNG Image (*.png)|*.png", .DefaultExt = "png"}
        If sfd.ShowDialog() = DialogResult.OK Then saveScreenShot(sfd.FileName)
    End Sub

    Private Sub saveScreenShot(ByVal fileName As String, Optional ByVal saveAsThumbNail As Boolean = False)
        plumUtils.saveScreenShot(_core.wv, fileName, saveAsThumbNail)
    End Sub

    Public Sub saveQuickScreenShot() Implements ISimulator.saveQuickScreenShot
        plumUtils.saveQuickScreenShot(_core.wv)
    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' These items are enabled only when more than two forms are open. With three open forms
        ' they are enabled; with two they are not.
        ToolStripMenuItem3.Enabled = My.Application.OpenForms.Count > 2
        ToolStripMenuItem4.Enabled = My.Application.OpenForms.Count > 2

        toolBack.Enabled = _core.wv.CanGoBack
        toolForward.Enabled = _core.wv.CanGoForward

        ' Uses the override when one is set, else device.Resolution. Saving is enabled only when
        ' that id equals 14.
        If _core.overrideResolution = 0 Then
            toolSaveRez.Enabled = (device.Resolution = 14)
        Else
            toolSaveRez.Enabled = (_core.overrideResolution = 14)
        End If

        ToolStripMenuItem8.Enabled = True
        toolNavAll.Enabled = My.Application.OpenForms.Count > 2
        ' The favourites submenu is rebuilt each time the menu opens, and every item is routed to
        ' favsMenuItemHandler.
        plumUtils.doStdFavsMenu(toolFavs, AddressOf favsMenuItemHandler)
    End Sub

    Private Sub favsMenuItemHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The menu item's Tag holds the URL. It goes through navigate, so the _syncNav rule still
        ' applies.
        navigate(CStr(CType(sender, ToolStripMenuItem).Tag))
    End Sub

    Public Sub toggleFullScreen() Implements ISimulator.toggleFullScreen

    End Sub

    Private Sub toolBack_Click(sender As Object, e As EventArgs) Handles toolBack.Click
        _core.wv.Back()
    End Sub

    Private Sub toolForward_Click(sender As Object, e As EventArgs) Handles toolForward.Click
        _core.wv.Forward()
    End Sub

    Private Sub toolReload_Click(sender As Object, e As EventArgs) Handles toolReload.Click
        _core.wv.Reload()
        ' Resetting zoom to 1 stops documentComplete from applying the old zoom to the reloaded
        ' page.
        zoom = 1
    End Sub

    Private Sub toolSaveRez_Click(sender As Object, e As EventArgs) Handles toolSaveRez.Click
        ' Stores the web view's current width and height as a new resolution, then rebuilds the
        ' menu without changing the selection.
        If MsgBox("Are you sure you want to save " & _core.wv.Width.ToString & " x " & _core.wv.Height.ToString & " as a custom resolution?", vbQuestion + vbYesNo, PlumGlobals.getAppTitle) = MsgBoxResult.Yes Then
            PlumGlobals.dataAccess.addRez(_core.wv.Width, _core.wv.Height, "")
            updateRezMenu(False)
        End If
    End Sub

    Private Sub ToolStripMenuItem9_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem9.Click
        Me.Opacity = 0.1
        uncheckAllOpacity()
        ToolStripMenuItem9.Checked = True
    End Sub

    Private Sub ToolStripMenuItem10_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem10.Click
        Me.Opacity = 0.2
        uncheckAllOpacity()
        ToolStripMenuItem10.Checked = True
    End Sub

    Private Sub ToolStripMenuItem11_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem11.Click
        Me.Opacity = 0.3
        uncheckAllOpacity()
        ToolStripMenuItem11.Checked = True
    End Sub

    Private Sub ToolStripMenuItem12_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem12.Click
        Me.Opacity = 0.4
        uncheckAllOpacity()
        ToolStripMenuItem12.Checked = True
    End Sub

    Private Sub ToolStripMenuItem13_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem13.Click
        Me.Opacity = 0.5
        uncheckAllOpacity()
        ToolStripMenuItem13.Checked = True
    End Sub

    Private Sub ToolStripMenuItem14_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem14.Click
        Me.Opacity = 0.6
        uncheckAllOpacity()
        ToolStripMenuItem14.Checked = True
    End Sub

    Private Sub ToolStripMenuItem15_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem15.Click
        Me.Opacity = 0.7
        uncheckAllOpacity()
        ToolStripMenuItem15.Checked = True
    End Sub

    Private Sub ToolStripMenuItem16_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem16.Click
        Me.Opacity = 0.8
        uncheckAllOpacity()
        ToolStripMenuItem16.Checked = True
    End Sub

    Private Sub ToolStripMenuItem17_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem17.Click
        Me.Opacity = 0.9
        uncheckAllOpacity()
        ToolStripMenuItem17.Checked = True
    End Sub

    Private Sub ToolStripMenuItem18_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem18.Click
        Me.Opacity = 1.0
        uncheckAllOpacity()
        ToolStripMenuItem18.Checked = True
    End Sub

    ''' <summary>
    ''' Each opacity item clears every check mark and then checks itself, so exactly one stays
    ''' checked.
    ''' </summary>
    Private Sub uncheckAllOpacity()
        ToolStripMenuItem9.Checked = False
        ToolStripMenuItem10.Checked = False
        ToolStripMenuItem11.Checked = False
        ToolStripMenuItem12.Checked = False
        ToolStripMenuItem13.Checked = False
        ToolStripMenuItem14.Checked = False
        ToolStripMenuItem15.Checked = False
        ToolStripMenuItem16.Checked = False
        ToolStripMenuItem17.Checked = False
        ToolStripMenuItem18.Checked = False
    End Sub

    Private Delegate Sub safeFocusDelegate()
    Private Delegate Sub safeRotateDelegate()
    Private Delegate Sub safeSaveThumbnailDelegate(c As Integer)

    ''' <summary>
    ''' Uses Invoke rather than BeginInvoke, so the caller waits until the thumbnail has been
    ''' written. The index travels in a one-element argument array.
    ''' </summary>
    Public Sub saveThumbNail(ByVal c As Integer) Implements ISimulator.saveThumbNail
        Dim sc As New safeSaveThumbnailDelegate(AddressOf safeSaveThumbnail)
        Dim args(0) As Object
        args(0) = c
        Me.Invoke(sc, args)
    End Sub

    Private Sub safeSaveThumbnail(ByVal c As Integer)
        ' Returns at once while all simulators are being closed. threadBusy stays True for the
        ' whole save and is cleared in Finally, even if saving throws.
        If PlumGlobals.closingAllInProgress = True Then
            Exit Sub
        End If
        PlumGlobals.threadBusy = True
        Try
            ' For example, c = 3 writes "thumb3.png" inside the cache path.
            saveScreenShot(PlumGlobals.dataAccess.getCachePath() & "\" & "thumb" & CStr(c) & ".png", True)
        Finally
            PlumGlobals.threadBusy = False
        End Try
    End Sub

    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        PlumGlobals.MainUI.showGroupPage()
    End Sub

    ''' <summary>
    ''' Makes this form invisible through opacity 0, then queues activation of OpenForms(0) and a
    ''' reload of the main UI web view on that form's thread.
    ''' </summary>
    Private Sub ToolStripMenuItem19_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem19.Click
        Me.Opacity = 0
        Dim pc As New safeHideDelegate(AddressOf safeHide)
        My.Application.OpenForms(0).BeginInvoke(pc)
    End Sub

    Private Delegate Sub safeHideDelegate()
    Private Sub safeHide()
        My.Application.OpenForms(0).Activate()
        PlumGlobals.MainUI.wv.Reload()
    End Sub

    Private Sub toolNavAll_Click(sender As Object, e As EventArgs) Handles toolNavAll.Click
        ' Sends this form's current address to the other simulators, identified against this
        ' form's id.
        plumUtils.navAll(_core.wv.Address, _guid)
    End Sub

    Private Sub ToolStripMenuItem20_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem20.Click
        PlumGlobals.MainUI.showHomePage()

    End Sub

    ''' <summary>
    ''' device must be set before this is called, or it throws a NullReferenceException.
    ''' </summary>
    Public Function deviceID() As Integer Implements ISimulator.deviceID
        Return device.ID
    End Function

End Class
