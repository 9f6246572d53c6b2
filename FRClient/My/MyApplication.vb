Namespace My
    ' The start: Client is the main form.
    Partial Friend Class MyApplication
        Public Sub New()
            MyBase.New(ApplicationServices.AuthenticationMode.Windows)
            ' The framework's single-instance check is off, so each launch starts its own process.
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            ' The program exits when the main form closes, even if other forms remain open.
            Me.ShutdownStyle = ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.FRClient.Client
        End Sub
    End Class
End Namespace
