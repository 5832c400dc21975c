Namespace Files

    Public Class FileHelpers

        ''' <summary>
        ''' Returns an empty string if the file does not exist; otherwise returns the
        ''' eight-hex-digit CRC from CRC32. Errors when opening an existing file propagate.
        ''' </summary>
        Public Shared Function GetFileCRC(ByVal sFileName As String) As String
            Dim oCRC As CRC32
            Dim strCRC As String = ""

            If IO.File.Exists(sFileName) Then
                oCRC = New CRC32()
                strCRC = oCRC.GetCrc32(sFileName)
            End If
            Return strCRC
        End Function

        ''' <summary>
        ''' Any exception while opening for read with read sharing, such as a lock, missing file or
        ''' denied access, gives False. The stream is closed at once.
        ''' </summary>
        Public Shared Function CanOpenFileNormaly(ByVal sFileName As String) As Boolean
            Dim objTextReader As IO.FileStream
            Try
                objTextReader = New IO.FileStream(sFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                objTextReader.Close()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
