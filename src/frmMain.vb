''' <summary>
''' Main window that, on load, sets its title, creates the MainUIHandler hosted by this form and
''' sends it to the main page. It starts minimized when commandLineLaunch is set. Each thumbnail
''' PictureBox in tblInstances holds a simulator window in its Tag. A double-click or a context-menu
''' item activates, hides, shows or closes that window. Each action is posted with BeginInvoke and a
''' typed delegate to the thread that created the window, and the call returns without waiting. A
''' hidden window keeps running but has Opacity 0, and its thumbnail turns red.
''' </summary>
Public Class frmMain
    Private Delegate Sub safeActivateFormDelegate(ByVal f As Form)
    Private Delegate Sub safeAppFocus()
    Private Delegate Sub safeCloseFormDelegate(ByVal f As Form)
    Private Delegate Sub safeHideFormDelegate(ByVal f As Form)
    Private Delegate Sub safeShowFormDelegate(ByVal f As Form)

    Private Sub frmMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If commandLineLaunch = True Then Me.WindowState = FormWindowState.Minimized
        Me.Text = getAppTitle
        MainUI = New MainUIHandler(Me)
        MainUI.Navigate("ep://main.html")
    End Sub

    ''' <summary>
    ''' Each thumbnail's Tag is the window it shows (setupGroupPage sets it), so a window closed
    ''' before the thumbnails are laid out again changes no other thumbnail's window;
    ''' Hide and Show are enabled one at a time, based on whether that window's Opacity is 0.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Dim sim As Form = ContextMenuStrip1.SourceControl.Tag
        HideToolStripMenuItem.Enabled = sim.Opacity <> 0
        ShowToolStripMenuItem.Enabled = sim.Opacity = 0
    End Sub

    Private Sub GotoThisSimulatorToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GotoThisSimulatorToolStripMenuItem.Click
        Dim sim As Form = ContextMenuStrip1.SourceControl.Tag
        ' The thumbnail is found again by name in tblInstances and turned white, because
        ' activation makes the window opaque again.
        CType(tblInstances.Controls(ContextMenuStrip1.SourceControl.Name), PictureBox).BackColor = Color.White
        Dim d As New safeActivateFormDelegate(AddressOf safeActivateForm)
        ' BeginInvoke queues safeActivateForm on the thread that owns sim, so the form is changed
        ' only from its own message loop.
        sim.BeginInvoke(d, sim)

    End Sub

    Private Sub safeActivateForm(f As Form)
        ' Opacity is restored before Activate, so a window hidden through safeHideForm becomes
        ' visible when focused.
        f.Opacity = 100
        f.Activate()
    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Dim sim As Form = ContextMenuStrip1.SourceControl.Tag
        Dim d As New safeCloseFormDelegate(AddressOf safeCloseForm)
        ' The thumbnail's colour and Tag are not changed here.
        sim.BeginInvoke(d, sim)
    End Sub

    Private Sub safeCloseForm(f As Form)
        f.Close()
    End Sub

    Private Sub picClick(sender As System.Object, e As System.EventArgs) Handles PictureBox1.DoubleClick, PictureBox2.DoubleClick,
        PictureBox3.DoubleClick, PictureBox4.DoubleClick, PictureBox5.DoubleClick, PictureBox6.DoubleClick, PictureBox7.DoubleClick,
        PictureBox8.DoubleClick, PictureBox9.DoubleClick, PictureBox10.DoubleClick, PictureBox11.DoubleClick, PictureBox12.DoubleClick,
        PictureBox13.DoubleClick, PictureBox14.DoubleClick, PictureBox15.DoubleClick
        ' Name and Tag are read late-bound because sender is typed as Object.
        If Len(sender.name) = 0 Then Exit Sub
        ' For example, "PictureBox7" becomes "7" and Val gives 7. A name without a leading number
        ' gives 0 and returns on the next line.
        Dim brID As Integer = Val(Replace(CStr(sender.Name), "PictureBox", ""))
        If brID = 0 Then Exit Sub
        CType(tblInstances.Controls.Item(sender.Name), PictureBox).BackColor = Color.White
        Dim d As New safeActivateFormDelegate(AddressOf safeActivateForm)
        Dim sim As Form = sender.Tag
        sim.BeginInvoke(d, sim)
    End Sub

    Private Sub HideToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles HideToolStripMenuItem.Click
        Dim brID As Integer = Val(Replace(ContextMenuStrip1.SourceControl.Name, "PictureBox", ""))
        If brID = 0 Then Exit Sub
        ' Red marks a hidden window. Show and activation set the colour back to white.
        CType(tblInstances.Controls("PictureBox" & CStr(brID)), PictureBox).BackColor = Color.Red
        Dim d As New safeHideFormDelegate(AddressOf safeHideForm)
        Dim sim As Form = ContextMenuStrip1.SourceControl.Tag
        sim.BeginInvoke(d, sim)
    End Sub

    Private Sub safeHideForm(f As Form)
        ' At Opacity 0 the window stays open, and ContextMenuStrip1_Opening reads this value to
        ' enable Show instead of Hide.
        f.Opacity = 0
    End Sub

    Private Sub safeShowForm(f As Form)
        f.Opacity = 100
    End Sub


    Private Sub ShowToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ShowToolStripMenuItem.Click
        Dim brID As Integer = Val(Replace(ContextMenuStrip1.SourceControl.Name, "PictureBox", ""))
        If brID = 0 Then Exit Sub
        CType(tblInstances.Controls("PictureBox" & CStr(brID)), PictureBox).BackColor = Color.White
        Dim d As New safeShowFormDelegate(AddressOf safeShowForm)
        Dim sim As Form = ContextMenuStrip1.SourceControl.Tag
        sim.BeginInvoke(d, sim)
    End Sub
End Class
