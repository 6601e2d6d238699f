<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewMail
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToAddress = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MailSubject = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelKey = New System.Windows.Forms.Label()
        Me.CreateDocument = New System.Windows.Forms.Button()
        Me.AddFiles = New System.Windows.Forms.Button()
        Me.RemoveFile = New System.Windows.Forms.Button()
        Me.FilesList = New System.Windows.Forms.ListBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 20)
        Me.Label1.Text = "To:"
        '
        'ToAddress
        '
        Me.ToAddress.Location = New System.Drawing.Point(75, 12)
        Me.ToAddress.Name = "ToAddress"
        Me.ToAddress.Size = New System.Drawing.Size(360, 20)
        Me.ToAddress.ReadOnly = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 20)
        Me.Label2.Text = "Subject:"
        '
        'MailSubject
        '
        Me.MailSubject.Location = New System.Drawing.Point(75, 38)
        Me.MailSubject.Name = "MailSubject"
        Me.MailSubject.Size = New System.Drawing.Size(360, 20)
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 20)
        Me.Label3.Text = "Key:"
        '
        'LabelKey
        '
        Me.LabelKey.Location = New System.Drawing.Point(75, 67)
        Me.LabelKey.Name = "LabelKey"
        Me.LabelKey.Size = New System.Drawing.Size(360, 20)
        '
        'CreateDocument
        '
        Me.CreateDocument.Location = New System.Drawing.Point(12, 95)
        Me.CreateDocument.Name = "CreateDocument"
        Me.CreateDocument.Size = New System.Drawing.Size(120, 25)
        Me.CreateDocument.Text = "TEXT NOTE"
        '
        'AddFiles
        '
        Me.AddFiles.Location = New System.Drawing.Point(138, 95)
        Me.AddFiles.Name = "AddFiles"
        Me.AddFiles.Size = New System.Drawing.Size(120, 25)
        Me.AddFiles.Text = "ATTACH FILES"
        '
        'RemoveFile
        '
        Me.RemoveFile.Location = New System.Drawing.Point(264, 95)
        Me.RemoveFile.Name = "RemoveFile"
        Me.RemoveFile.Size = New System.Drawing.Size(120, 25)
        Me.RemoveFile.Text = "REMOVE FILE"
        '
        'FilesList
        '
        Me.FilesList.Location = New System.Drawing.Point(12, 128)
        Me.FilesList.Name = "FilesList"
        Me.FilesList.Size = New System.Drawing.Size(423, 120)
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(279, 260)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Text = "SEND"
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Location = New System.Drawing.Point(360, 260)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OpenFileDialog1.Multiselect = True
        '
        'NewMail
        '
        Me.CancelButton = Me.Cancel_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(447, 295)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToAddress)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.MailSubject)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LabelKey)
        Me.Controls.Add(Me.CreateDocument)
        Me.Controls.Add(Me.AddFiles)
        Me.Controls.Add(Me.RemoveFile)
        Me.Controls.Add(Me.FilesList)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewMail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "New Secure E-mail"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MailSubject As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelKey As System.Windows.Forms.Label
    Friend WithEvents CreateDocument As System.Windows.Forms.Button
    Friend WithEvents AddFiles As System.Windows.Forms.Button
    Friend WithEvents RemoveFile As System.Windows.Forms.Button
    Friend WithEvents FilesList As System.Windows.Forms.ListBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
