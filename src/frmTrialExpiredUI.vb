''' <summary>
''' Collects a serial number and tries to activate the product online or through a manual wizard,
''' reporting the outcome in the ok property. Callers set titleMsg, trialExpiredMode and
''' beforeConnection before showing the form, because the Load handler reads them to style the
''' heading and relabel Button3. Both activation handlers store the entry in the current user's
''' registry and in dataAccess, then disable the buttons while webkitwrapper.checkWebKit runs. A
''' result of 100 marks the customer as purchased and closes the dialog. Any other result re-enables
''' the buttons and leaves ok False.
''' </summary>
Public Class frmTrialExpiredUI
    Public Property titleMsg As String = "BelreRio Purchase and Activation"
    ''' <summary>
    ''' Read by the caller after the dialog closes. It becomes True only when a check returns 100.
    ''' </summary>
    Public Property ok As Boolean = False
    Public Property beforeConnection As Boolean = False
    Public Property trialExpiredMode As Boolean = False

    Private Sub frmTrialExpiredUI_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = titleMsg

        If trialExpiredMode Then
            Label1.ForeColor = Color.Red
        End If

        Me.Text = getAppTitle

        If beforeConnection Then
            Button3.Text = "Continue Trial >>"
        End If

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' Both activation buttons need exactly 27 characters starting with "ES". For example, "ES"
        ' followed by 25 more characters enables them, while a 26-character entry leaves them
        ' disabled.
        Button2.Enabled = (Len(TextBox1.Text) = 27 AndAlso Strings.Left(TextBox1.Text, 2) = "ES")
        Button1.Enabled = (Len(TextBox1.Text) = 27 AndAlso Strings.Left(TextBox1.Text, 2) = "ES")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The serial is saved before the check, so it stays in the registry even if activation
        ' fails.
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\com.aldebex.ems2012", "SerialNumber", TextBox1.Text)
        dataAccess.aWebKitVersion = TextBox1.Text

        Dim myUtils As New webkitwrapper

        Me.Cursor = Cursors.WaitCursor
        ' All three buttons are disabled so nothing else can be clicked while the check runs on
        ' the UI thread.
        Button2.Enabled = False
        Button3.Enabled = False
        Button1.Enabled = False
        ' False selects the normal path; Button1_Click passes True for the manual wizard.
        If myUtils.checkWebKit(False) = 100 Then
            Me.Cursor = Cursors.Default
            ok = True
            dataAccess.markCustomerAsPurchased()
            Button2.Visible = False
            MsgBox("Thank you for purchasing " & getAppTitle & "!  We hope you enjoy the product.", MsgBoxStyle.Information, getAppTitle)
            Me.Close()
        Else
            ' On failure, focus returns to the serial box and every button is re-enabled so the
            ' user can correct the entry and retry.
            TextBox1.Focus()
            Button3.Enabled = True
            Button2.Enabled = True
            Button1.Enabled = True
            Me.Cursor = Cursors.Default
            ok = False
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' Opens the store page in the default browser. Any failure is swallowed, leaving the
            ' dialog unchanged.
            System.Diagnostics.Process.Start("http://store.eSellerate.net/s.aspx?s=YOUR_STORE_ID")
        Catch ex As Exception
            'could not load the browser
        End Try
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Declining the confirmation exits before anything is written to the registry.
        If (MsgBox("Manual activation is a multi-step process and should only be used in situations where you are unable to activate the product normally, or do not have an Internet connection.  Are you sure you want to run the manual activation wizard?", vbYesNo Or vbQuestion, getAppTitle) <> MsgBoxResult.Yes) Then Exit Sub

        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\com.aldebex.ems2012", "SerialNumber", TextBox1.Text)
        dataAccess.aWebKitVersion = TextBox1.Text

        Dim myUtils As New webkitwrapper

        Me.Cursor = Cursors.WaitCursor
        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = False
        ' Same flow as Button2_Click, but the check is run with the manual-activation flag set to
        ' True.
        If myUtils.checkWebKit(True) = 100 Then
            Me.Cursor = Cursors.Default
            ok = True
            dataAccess.markCustomerAsPurchased()
            Button2.Visible = False
            MsgBox("Thank you for purchasing " & getAppTitle & "!  We hope you enjoy the product.", MsgBoxStyle.Information, getAppTitle)
            Me.Close()
        Else
            TextBox1.Focus()
            Button3.Enabled = True
            Button2.Enabled = True
            Button1.Enabled = True
            Me.Cursor = Cursors.Default
            ok = False
        End If
    End Sub
End Class
