Imports System.IO
Imports System.IO.Compression


Module compressData

    Private pb As Single
    Private stp As Single

    ''' <summary>
    ''' Compress a byte array
    ''' </summary>
    ''' <param name="data">Byte array to be compressed.</param>
    ''' <returns>Compressed byte array.</returns>
    Public Function Compress(data As Byte()) As Byte()
        Dim deflateStream As Compression.DeflateStream
        Dim memory As MemoryStream = New MemoryStream
        deflateStream = New DeflateStream(memory, _
            Compression.CompressionMode.Compress, True)
        deflateStream.Write(data, 0, data.Length)
        deflateStream.Close()
        Return memory.ToArray()
    End Function

    ''' <summary>
    ''' Decompress a byte array
    ''' </summary>
    ''' <param name="data">Byte array to be decompressed.</param>
    ''' <returns>Decompressed byte array.</returns>
    Public Function Decompress(data As Byte()) As Byte()
        Dim memory As MemoryStream = New MemoryStream(data)
        Dim deflateStream As Compression.DeflateStream = _
            New DeflateStream(memory, Compression.CompressionMode.Decompress)
        Dim temp(data.Length + 200) As Byte
        Dim numberOfBytesRead As Integer = 0
        Dim totalNumberOfBytesRead As Integer = 0
        Dim bytesRead As Integer

        Do While (True)
            System.Windows.Forms.Application.DoEvents()
            bytesRead = deflateStream.Read(temp, numberOfBytesRead, 100)
            If bytesRead = 0 Then
                Exit Do
            End If
            numberOfBytesRead += bytesRead
            totalNumberOfBytesRead += bytesRead
            If totalNumberOfBytesRead > temp.Length - 110 Then
                ReDim Preserve temp((totalNumberOfBytesRead * 2))
            End If
        Loop

        deflateStream.Close()
        ReDim Preserve temp(totalNumberOfBytesRead - 1)
        Return temp
    End Function


    ''' <summary>
    ''' FUnction that creates Zip file
    ''' </summary>
    ''' <param name="astrFileNames">Array of full path files to be zipped</param>
    ''' <param name="Myzipfile">Output zipfile with full path and file name</param>
    Public Sub ZIP(ByVal astrFileNames() As String, ByVal Myzipfile As String)
        Dim i As Integer
        Dim myCRC32 As New ICSharpCode.SharpZipLib.Checksum.Crc32
        Dim intCounter As Integer
        Dim strFile As String
        Dim strmFile As FileStream
        Dim abyBuffer() As Byte
        Dim objZipEntry As ICSharpCode.SharpZipLib.Zip.ZipEntry
        Dim strEntryParts() As String
        Dim strmZipOutputStream As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(File.Create(Myzipfile))


        ' Compression Level: 0-9
        ' 0: no(Compression)
        ' 9: maximum compression
        strmZipOutputStream.SetLevel(9)

        pb = 0
        stp = 100 / (astrFileNames.Length)
        ZIPProgress.ProgressBar1.Value = Int(pb)
        ZIPProgress.Show()
        System.Windows.Forms.Application.DoEvents()

        For Each strFile In astrFileNames
            System.Windows.Forms.Application.DoEvents()

            If Not (strFile Is Nothing) Then

                ' Parse the file name from the path and
                ' add to the array.
                ' Everything after the last "\" or "/"
                strEntryParts = Split(Replace(strFile, "/", "\"), "\")
                astrFileNames(i) = strEntryParts(strEntryParts.Length - 1)
                ZIPProgress.Label1.Text = "Compressing file: " & astrFileNames(i)
                pb = pb + stp
                ZIPProgress.ProgressBar1.Value = Int(pb)
                For intCounter = 1 To 20
                    System.Windows.Forms.Application.DoEvents()
                    ZIPProgress.BringToFront()
                    ZIPProgress.Refresh()
                Next intCounter


                Try
                    ' Open file for reading, read file.
                    strmFile = System.IO.File.OpenRead(strFile)


                    ReDim abyBuffer(strmFile.Length - 1)
                    strmFile.Read(abyBuffer, 0, abyBuffer.Length)
                    ' Create the ZipEntry object of the current file.
                    objZipEntry = New ICSharpCode.SharpZipLib.Zip.ZipEntry(astrFileNames(i))
                    objZipEntry.DateTime = Date.Now
                    objZipEntry.Size = strmFile.Length

                    strmFile.Close()

                    ' Set the Crc property value of the ZipEntry object
                    ' required by ZipOutputStream.
                    myCRC32.Reset()
                    myCRC32.Update(abyBuffer)
                    objZipEntry.Crc = myCRC32.Value

                    ' Add the new ZipEntry.
                    strmZipOutputStream.PutNextEntry(objZipEntry)

                    ' Write the file.
                    strmZipOutputStream.Write(abyBuffer, 0, abyBuffer.Length)
                Catch ex As Exception
                    If strmFile IsNot Nothing Then strmFile.Close()
                    MsgBox(ex.Message)
                End Try


            End If
            i += 1

        Next

        strmZipOutputStream.Finish()
        strmZipOutputStream.Close()
        ZIPProgress.Close()
    End Sub
End Module
