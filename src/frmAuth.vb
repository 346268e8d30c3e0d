''' <summary>
''' Asks for the user name and password a server requires (ResponsiveHandler.GetAuthCredentials
''' sets Label3 to the prompt). user and password are filled only when OK is pressed.
''' </summary>
Public Class frmAuth
    Public user As String = ""
    Public password As String = ""

    Private Sub frmAuth_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = PlumGlobals.getAppTitle
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        user = TextBox1.Text
        password = TextBox2.Text
    End Sub
End Class
