''' <summary>
''' A contact's mail that my key cannot open: the key the message names beside the key on file.
''' OK sends my current key, Cancel drops the mail.
''' </summary>
Public Class WrongMess2
    Inherits KeyInfoForm

    Public Sub New()
        Label1.Text = "This e-mail cannot be opened with your key. Message's key (left), key on file (right):"
        ' These seven labels form a second column for the key on file. The base form's labels show
        ' the message's key beside them.
        Label5O = New System.Windows.Forms.Label()
        Label6O = New System.Windows.Forms.Label()
        Label7O = New System.Windows.Forms.Label()
        Label10O = New System.Windows.Forms.Label()
        Label8O = New System.Windows.Forms.Label()
        Label12O = New System.Windows.Forms.Label()
        Label11O = New System.Windows.Forms.Label()
        ' Each label starts at y and y grows by 20, so the seven rows sit at y = 55, 75, 95, 115,
        ' 135, 155 and 175.
        Dim y As Integer = 55
        ' The array order sets the rows: Label5O is at y 55 and Label11O is at y 175.
        For Each lbl As System.Windows.Forms.Label In New System.Windows.Forms.Label() {Label5O, Label6O, Label7O, Label10O, Label8O, Label12O, Label11O}
            lbl.Location = New System.Drawing.Point(464, y)
            lbl.Size = New System.Drawing.Size(440, 18)
            y += 20
            Controls.Add(lbl)
        Next
        ' The subject goes at y 198, just below the last row, which spans 175 to 193.
        Subject = New System.Windows.Forms.Label()
        Subject.Location = New System.Drawing.Point(12, 198)
        Subject.Size = New System.Drawing.Size(440, 18)
        Controls.Add(Subject)
        ' The right column runs from 464 to 904 (464 + 440), so a width of 916 fits both columns
        ' with a margin.
        ClientSize = New System.Drawing.Size(916, 255)
        OK_Button.Text = "Send key"
        Text = "Key mismatch"
    End Sub

    Friend WithEvents Subject As System.Windows.Forms.Label
    Friend WithEvents Label5O As System.Windows.Forms.Label
    Friend WithEvents Label6O As System.Windows.Forms.Label
    Friend WithEvents Label7O As System.Windows.Forms.Label
    Friend WithEvents Label10O As System.Windows.Forms.Label
    Friend WithEvents Label8O As System.Windows.Forms.Label
    Friend WithEvents Label12O As System.Windows.Forms.Label
    Friend WithEvents Label11O As System.Windows.Forms.Label
End Class
