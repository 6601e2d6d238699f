Imports System.Xml.XPath
Imports System.Windows.Forms
Imports System.IO


''' <summary>
''' A dialog that checks a name and a ten-digit code against a code derived from the name and saves
''' both, encrypted, to a file in the common files folder. On later runs checkrego reads that file
''' and reports one of four states: registered, trial, expired or error.
''' </summary>
Public Class Registration

''' <summary>
''' Status text set by checkrego: the registered name, a trial message with days left, "Expired" or
''' "Error".
''' </summary>
Public Shared regname As String
Private regfile As String = My.Computer.FileSystem.SpecialDirectories.ProgramFiles.ToString & _
                                   "\Common Files\" & Fname
''' <summary>
''' The name must be longer than 5 characters and the code exactly 10. The code is then compared
''' with getcode of the padded name. On a match, the encrypted name and code are written with a CrLf
''' between them, which gives the two-line layout checkrego splits on. Every failure shows a
''' message, sets No and closes the form.
''' </summary>
Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        If TextName.Text.Length > 5 Then
            If TextBox1.Text.Length = 10 Then
                fillname()
                If getcode(Aname) = TextBox1.Text Then
                    My.Computer.FileSystem.WriteAllText(regfile, encryptinfo(TextName.Text) _
                                                            + ControlChars.CrLf + encryptinfo(TextBox1.Text), False)
                    Me.DialogResult = System.Windows.Forms.DialogResult.Yes
                Else
                    MsgBox("Wrong registration code!")
                    Me.DialogResult = System.Windows.Forms.DialogResult.No
                    Me.Close()
                End If
            Else
                MsgBox("Please enter valid registration code!")
                Me.DialogResult = System.Windows.Forms.DialogResult.No
                Me.Close()
            End If
        Else
            MsgBox("For extra security enter more characters to your name")
            Me.DialogResult = System.Windows.Forms.DialogResult.No
            Me.Close()
        End If
End Sub

    ''' <summary>
    ''' Builds the 10-character array getcode needs, by truncating the name or by padding each
    ''' remaining position i with Chr(65 + i). For example, "Johnny" (6 chars) becomes "JohnnyGHIJ".
    ''' Padding depends only on position, so checkrego reproduces the same array.
    ''' </summary>
    Private Sub fillname()
        If TextName.Text.Length > 10 Then
            Aname = TextName.Text.Substring(0, 10).ToCharArray
        Else
            Aname = TextName.Text.ToCharArray
            ReDim Preserve Aname(9)
            i = CType(TextName.Text.Length, Byte)
            While i <= 9
                Aname(i) = Chr(65 + i)
                i = i + 1
            End While
        End If

    End Sub

    ''' <summary>
    ''' Derives ten digits from the first ten characters in three passes. The passes change the
    ''' array passed in, so the caller's Aname is altered.
    ''' </summary>
    Private Function getcode(ByVal namearray() As Char) As String
        Dim tempchar As Char
        Dim regcode As String
        Dim tempstr As String
        Dim MixArray(9) As Byte
        MixArray(0) = 9
        MixArray(1) = 3
        MixArray(2) = 7
        MixArray(3) = 2
        MixArray(4) = 5
        MixArray(5) = 10
        MixArray(6) = 4
        MixArray(7) = 1
        MixArray(8) = 8
        MixArray(9) = 6
        i = 0
        Do
            j = i + 1
            Do While j <= 9
                ' When two positions hold equal characters, the earlier one is shifted by the sum
                ' of both indexes. For example, 'A' at 0 and 'A' at 3 makes position 0 Chr(65 + 0
                ' + 3) = 'D'.
                If namearray(i) = namearray(j) Then
                    namearray(i) = Chr(Asc(namearray(j)) + i + j)
                End If
                j = j + 1
            Loop
            i = i + 1
        Loop While i <= 8
        i = 0
        ' Swaps each position i with position MixArray(i) - 1, in order. Later swaps can move
        ' characters placed by earlier ones, so the order of this table matters.
        Do
            tempchar = namearray(i)
            namearray(i) = namearray(MixArray(i) - 1)
            namearray(MixArray(i) - 1) = tempchar
            i = i + 1
        Loop While i <= 9
        regcode = ""
        i = 0
        ' Keeps only the last decimal digit of each character code, for example 'J' = 74 gives
        ' "4". The result is always ten digits.
        Do
            j = Asc(namearray(i))
            tempstr = CStr(j)
            j = Byte.Parse(tempstr.Substring(tempstr.Length - 1, 1))
            regcode = regcode + CStr(j)
            i = i + 1
        Loop While i <= 9
        Return regcode
    End Function

#Region "Checking Registration"
    ''' <summary>
    ''' Returns True for a registered or in-trial state and sets regname to match. Any exception,
    ''' including a failed decryption, gives "Error" and False.
    ''' </summary>
    Public Function checkrego() As Boolean
        Try

            Dim realinfo As String
            If My.Computer.FileSystem.FileExists(regfile) Then
                realinfo = My.Computer.FileSystem.ReadAllText(regfile)
                Dim infoarr() As String = Split(realinfo, ControlChars.CrLf)
                ' Any content that does not split into exactly two lines counts as trial data. The
                ' content written at 138 has no CrLf, so it takes this path.
                If infoarr.Length <> 2 Then
                    Dim dfinfo As IO.FileInfo
                    dfinfo = My.Computer.FileSystem.GetFileInfo(regfile)
                    Dim createtime As DateTime = dfinfo.CreationTime
                    Dim fileage As Long = DateDiff(DateInterval.Day, _
                                             createtime, DateTime.Now)
                    ' The age is measured in whole days since file creation. With daysgood 7, a
                    ' file 3 days old reports "expires in 4 days", day 7 still passes, and day 8
                    ' is "Expired".
                    If fileage > daysgood Then
                        regname = "Expired"
                        Return False
                    Else
                        regname = "Trial period expires in " & daysgood - fileage & " days"
                        Return True
                    End If
                Else
                    Aname = decryptinfo(infoarr(0)).ToCharArray
                    ' Pads the name the same way fillname does. Longer names are not truncated
                    ' here, but getcode reads only positions 0 to 9, so the result matches
                    ' fillname's truncation.
                    If Aname.Length < 10 Then
                        i = CType(Aname.Length, Byte)
                        ReDim Preserve Aname(9)
                        While i <= 9
                            Aname(i) = Chr(65 + i)
                            i = i + 1
                        End While
                    End If
                    If getcode(Aname) = decryptinfo(infoarr(1)) Then
                        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
                        regname = decryptinfo(infoarr(0))
                        Return True
                    Else
                        regname = "Expired"
                        Return False
                    End If
                End If
            Else
                ' On the first run the file is created, which starts the trial clock from its
                ' creation time.
                My.Computer.FileSystem.WriteAllText(regfile, _
                                 "10218821", False)
                regname = "Trial period expires in " & daysgood & " days"
                Return True
            End If
        Catch ex As Exception
            regname = "Error"
            Return False
        End Try
    End Function
#End Region

    Private Const Fname As String = "setobj126drv568.dat"
    ''' <summary>
    ''' Buffer shared by fillname, getcode and checkrego.
    ''' </summary>
    Private Aname(10) As Char
    Private Acode(10) As Char
    ''' <summary>
    ''' Byte loop counters shared across methods. Each loop resets them before use.
    ''' </summary>
    Private i, j As Byte
    Private Const daysgood As Byte = 7
    Private Sub Registration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
