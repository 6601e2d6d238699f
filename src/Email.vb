''' <summary>
''' One e-mail as the program sends, saves and reads it: the attachment body holds the
''' encrypted (or, once read, the decrypted) attachment.
''' </summary>
Public Structure Email
    Public _From As String
    Public _To As String
    Public _CC As String
    Public _Subject As String
    Public _Date As String
    Public _Received As String
    Public _AttachmentName As String
    Public _AttachmentBody As Byte()
End Structure

''' <summary>
''' The header fields of a saved e-mail file, as POP3.TranslateHeader reads them.
''' </summary>
Public Structure EmailHeader
    Public _Error As String
    Public _From As String
    Public _To As String
    Public _CC As String
    Public _Subject As String
    Public _Date As String
    Public _type As String
    Public _Size As String
End Structure
