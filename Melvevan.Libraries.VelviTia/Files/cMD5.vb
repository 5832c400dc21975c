Imports System.Text

' md5 helper functions used to verify that files are not corrupted

Namespace Files

    Public Class cMD5

        ''' <summary>
        ''' Hashes the file's raw bytes as a stream and returns 32 lowercase hex characters. Errors
        ''' propagate to the caller.
        ''' </summary>
        Public Shared Function MD5OfFile(ByVal filepath As String) As String
            Using fs As New System.IO.FileStream(filepath, IO.FileMode.Open, System.IO.FileAccess.Read)
                Using md5Obj As New System.Security.Cryptography.MD5CryptoServiceProvider
                    Dim checkSum As Byte() = md5Obj.ComputeHash(fs)
                    Return ByteArrayToString(checkSum)
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Hashes the decoded pixels re-encoded as BMP, not the file bytes, so files differing only
        ''' in metadata hash alike. Any failure, such as an unreadable image, returns an empty
        ''' string.
        ''' </summary>
        Public Shared Function MD5OfImageFile(ByVal filepath As String) As String
            Dim strTmp As String
            Try
                Using bmpImage As Drawing.Bitmap = New System.Drawing.Bitmap(filepath) ' for other image types, use that type
                    Using md5Obj As New System.Security.Cryptography.MD5CryptoServiceProvider
                        Using ms As New IO.MemoryStream
                            ' save to a bmp to block image metadata like exif data before calculating md5
                            bmpImage.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp)
                            ' Save leaves the position at the end, so without this rewind
                            ' ComputeHash would hash empty input.
                            ms.Position = 0
                            Dim checkSum As Byte() = md5Obj.ComputeHash(ms)
                            strTmp = ByteArrayToString(checkSum)
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                strTmp = ""
            End Try
            Return strTmp
        End Function

        ''' <summary>
        ''' Each byte becomes two hex digits, and the result is lowercased; for example {&amp;HAB,
        ''' &amp;H05} gives "ab05".
        ''' </summary>
        Private Shared Function ByteArrayToString(ByVal arrInput As Byte()) As String
            Dim sb As New StringBuilder(arrInput.Length * 2)
            For i As Integer = 0 To arrInput.Length - 1
                sb.Append(arrInput(i).ToString("X2"))
            Next
            Return sb.ToString().ToLower
        End Function

    End Class

End Namespace
