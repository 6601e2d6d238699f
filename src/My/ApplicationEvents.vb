Namespace My
    ' The start runs the trial check: unless Registration answers Yes, the program ends.
    Partial Friend Class MyApplication
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim rego As New Registration
            If Not rego.checkrego() Then
                If rego.ShowDialog() <> DialogResult.Yes Then e.Cancel = True
            End If
        End Sub
    End Class
End Namespace
