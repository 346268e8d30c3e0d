''' <summary>
''' Checkbox dialog that stores whether Visual Studio integration is skipped. Set vsVersion before
''' showing it, because both the load handler and each checkbox change read it.
''' </summary>
Public Class VSPrompt
    Property vsVersion As String = ""
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Only "2012" picks the 2012 flags; any other value, including the empty default, writes
        ' the 2013 ones.
        If (vsVersion = "2012") Then
            If (CheckBox1.Checked = True) Then
                PlumGlobals.dataAccess.setVSIntegrationSkipFlag()
            Else
                PlumGlobals.dataAccess.clearVSIntegrationSkipFlag()
            End If
        Else
            If (CheckBox1.Checked = True) Then
                PlumGlobals.dataAccess.setVSIntegration2013SkipFlag()
            Else
                PlumGlobals.dataAccess.clearVSIntegration2013SkipFlag()
            End If

        End If
    End Sub
    Private Sub VSPrompt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Label1.Text = "Visual Studio " & vsVersion & " Integration Options"
        Me.Text = PlumGlobals.getAppTitle
    End Sub
End Class
