Namespace My
    ''' <summary>
    ''' The start: what comes before the licence gate, the gate, what comes behind it, then the
    ''' main window.
    ''' </summary>
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.GalbeVik.frmMain
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            startBeforeGate(e.CommandLine)
            If Not licenceGate() Then
                e.Cancel = True
                Return
            End If
            startBehindGate()
        End Sub

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shutdown
            dataAccess.closeDB()
        End Sub
    End Class
End Namespace
