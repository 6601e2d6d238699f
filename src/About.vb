''' <summary>
''' The splash screen and Help > About: the program's name and version, and the licence state
''' that Registration.checkrego leaves in Registration.regname.
''' </summary>
Public Class About

    Private Sub About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = My.Application.Info.ProductName
        Label2.Text = "Version " & My.Application.Info.Version.ToString
        Label3.Text = Registration.regname
    End Sub
End Class
