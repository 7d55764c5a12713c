' Routes each later launch of this single-instance application to the main form that is already
' running.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            My.Forms.FormMain.HandleNextInstace()
        End Sub

    End Class
End Namespace
