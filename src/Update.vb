''' <summary>
''' Updates this copy's registration: shows Registration.regname and opens the Registration
''' dialog for a name and code.
''' </summary>
Public Class Update

    Private Sub Update_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "Registration: " & Registration.regname
    End Sub

    Private Sub Register_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Register.Click
        Dim dlg As New Registration
        dlg.ShowDialog()
        dlg.checkrego()
        Label1.Text = "Registration: " & Registration.regname
    End Sub
End Class
