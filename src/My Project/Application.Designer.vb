Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.InitWebSale.FormMain
        End Sub

        ' Mono's Windows Forms ends the program on an error in a click, where Windows shows its
        ' error dialog (Environment.UserInteractive is False under Mono); this shows that dialog.
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, _
                ByVal e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            e.ExitApplication = New ThreadExceptionDialog(e.Exception).ShowDialog() = DialogResult.Abort
        End Sub
    End Class
End Namespace
