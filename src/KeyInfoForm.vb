''' <summary>
''' The layout that NeedKey, Exchange, WrongMes and WrongMess2 share: a title, the key's name,
''' company, e-mail, city, state, country and thumbprint, and OK / Cancel.
''' </summary>
Public Class KeyInfoForm
End Class
