<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupCert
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
        Me.CreateKey = New System.Windows.Forms.Button()
        Me.ChooseKey = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(400, 36)
        Me.Label1.Text = "Secure Messenger needs your key (a certificate with its private key). Create a new key, or choose one already on this computer."
        '
        'CreateKey
        '
        Me.CreateKey.Location = New System.Drawing.Point(12, 60)
        Me.CreateKey.Name = "CreateKey"
        Me.CreateKey.Size = New System.Drawing.Size(190, 30)
        Me.CreateKey.Text = "Create a new key"
        '
        'ChooseKey
        '
        Me.ChooseKey.Location = New System.Drawing.Point(222, 60)
        Me.ChooseKey.Name = "ChooseKey"
        Me.ChooseKey.Size = New System.Drawing.Size(190, 30)
        Me.ChooseKey.Text = "Choose an existing key"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Location = New System.Drawing.Point(337, 105)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'SetupCert
        '
        Me.CancelButton = Me.Cancel_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 140)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CreateKey)
        Me.Controls.Add(Me.ChooseKey)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetupCert"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Setup Key"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CreateKey As System.Windows.Forms.Button
    Friend WithEvents ChooseKey As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
