Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' Reads the decrypted zip that Main left in Main.TempZip: lists its files, shows the text note
''' (temp.txt) and opens a chosen file from the temp folder, kept in Main.tempfile.
''' </summary>
Public Class View

    Private Sub View_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Disposing the zip stream when the Using block ends releases the file opened on
        ' Main.TempZip.
        Using zipinput As New ZipInputStream(File.OpenRead(Main.TempZip))
            Dim entry As ZipEntry = zipinput.GetNextEntry()
            While entry IsNot Nothing
                ' The note is shown in the text box and kept out of the list, so FilesList names
                ' only the attached files.
                If entry.Name = "temp.txt" Then
                    ' The reader reads from the zip stream, which delivers only the current
                    ' entry's bytes, so ReadToEnd stops at that entry's end.
                    TextNote.Text = New StreamReader(zipinput).ReadToEnd()
                Else
                    FilesList.Items.Add(entry.Name)
                End If
                entry = zipinput.GetNextEntry()
            End While
        End Using
    End Sub

    Private Sub OpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenFile.Click
        If FilesList.SelectedIndex < 0 Then Exit Sub
        Dim name As String = FilesList.SelectedItem
        Try
            ' The zip is read again from its start because entries can only be reached in order.
            ' The loop skips ahead until the selected name matches.
            Using zipinput As New ZipInputStream(File.OpenRead(Main.TempZip))
                Dim entry As ZipEntry = zipinput.GetNextEntry()
                While entry IsNot Nothing AndAlso entry.Name <> name
                    entry = zipinput.GetNextEntry()
                End While
                ' GetFileName drops any folder part of the entry name, so the entry "docs/a.pdf"
                ' is written to Tempfolder & "a.pdf".
                Main.tempfile = Main.Tempfolder & Path.GetFileName(name)
                Using output As FileStream = File.Create(Main.tempfile)
                    zipinput.CopyTo(output)
                End Using
            End Using
            ' The extracted file is opened with the program associated with its type. Any failure,
            ' from the zip or from starting that program, ends up in the message box.
            Process.Start(Main.tempfile)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
