' Reads and writes fixed 1024-byte records, with record pos starting at byte 1024 * pos, and
' converts text with the Windows-1252 code page. Open, seek and short-read problems come back as
' integer codes rather than exceptions, and GetLastPos turns the file length into the index of the
' last record.
Imports System.Text
Imports System.IO

Public NotInheritable Class GetPutStrings
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Returns 0 after a full read, 1 when fewer than 1024 bytes remain from the record start, 2
    ''' when the seek falls short and 3 when the file cannot be opened. On every code except 0
    ''' ioString keeps its input, so GetLabel's padded blanks then read as an empty record.
    ''' </summary>
    Public Shared Function GetString(ByVal fileName As String, ByRef ioString As String, ByRef pos As Integer) As Integer

        Dim fs As System.IO.FileStream
        Try
            fs = System.IO.File.Open(fileName, FileMode.Open, FileAccess.Read)
        Catch ex As Exception
            Return 3
        End Try

        Using fs
            Try
                If fs.Seek(CLng(1024 * pos), SeekOrigin.Begin) < (1024 * pos) Then
                    Return 2
                End If
            Catch ex As Exception
                Throw
            End Try

            If ioString Is Nothing Then
                Throw New ArgumentNullException("ioString")
            End If
            ' The buffer is sized from ioString, so the caller must pass at least 1024 characters,
            ' as gf_str_pad ensures, or Read throws.
            Dim array = New Byte(ioString.Length - 1) {}
            Dim offset As Integer = 0
            Try
                If fs.Read(array, offset, 1024) < 1024 Then
                    Return 1
                End If
            Catch ex As Exception
                Throw
            End Try

            Dim enc1252 As Encoding = Encoding.GetEncoding(1252)
            ioString = enc1252.GetString(array)

        End Using
        Return 0
    End Function

    Public Shared Function PutString(ByVal fileName As String, ByRef ioString As String, ByRef pos As Integer) As Integer

        Dim fs As System.IO.FileStream
        Try
            fs = System.IO.File.Open(fileName, FileMode.OpenOrCreate, FileAccess.Write)
        Catch ex As Exception
            Return 3
        End Try

        Using fs
            Try
                If fs.Seek(CLng(1024 * pos), SeekOrigin.Begin) < (1024 * pos) Then
                    Return 2
                End If
            Catch ex As Exception
                Throw
            End Try

            If ioString Is Nothing Then
                Throw New ArgumentNullException("ioString")
            End If
            Dim array As Byte() = Encoding.GetEncoding(1252).GetBytes(ioString)
            Try
                ' Exactly 1024 bytes are written, so the encoded text must be at least that long
                ' or Write throws.
                fs.Write(array, 0, 1024)
                Return 1
            Catch ex As Exception
                Throw
            End Try

        End Using

    End Function

    Public Shared Function GetLastPos(ByVal fileName As String) As Integer

        Dim fs As System.IO.FileStream
        Try
            fs = System.IO.File.Open(fileName, FileMode.Open, FileAccess.Read)
        Catch ex As Exception
            Return -2
        End Try

        Using fs
            Dim filesize As Integer = CInt(fs.Seek(0, SeekOrigin.End))
            If filesize < 0 Then
                Return -1
            End If
            If filesize = 0 Then
                Return 0
            End If
            ' The division is floating-point and CInt rounds half to even: 3072 bytes give 2, and
            ' 1536 bytes give CInt(0.5) = 0.
            Return CInt(filesize / 1024 - 1)
        End Using

    End Function

End Class
