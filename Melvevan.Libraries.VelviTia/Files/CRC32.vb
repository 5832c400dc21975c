Imports System.IO

Namespace Files

    ''' <summary>
    ''' Computes the standard reflected CRC-32. The constructor builds the lookup table once, and
    ''' both GetCrc32 overloads then read from it.
    ''' </summary>
    Public Class CRC32

        ''' <summary>
        ''' Lookup table indexed by one byte. The constructor fills entries 0 to 255, and
        ''' GetCrc32(stream) reads them.
        ''' </summary>
        Private crc32Table() As Integer
        Private Const BUFFER_SIZE As Integer = 1024 * 10

        ''' <summary>
        ''' Opens the file for reading while letting others read it too, then formats the CRC as
        ''' eight uppercase hex digits with zero padding; for example &amp;H1A2B becomes "00001A2B".
        ''' Errors are rethrown, and the Finally block still closes the stream.
        ''' </summary>
        Public Function GetCrc32(ByVal sFilename As String) As String
            Dim fs As System.IO.FileStream = Nothing
            Try
                fs = New FileStream(sFilename, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
                Return String.Format("{0:X8}", GetCrc32(fs))
            Catch ex As Exception
                Throw ex
            Finally
                If Not IsNothing(fs) Then fs.Close()
            End Try
        End Function

        Public Function GetCrc32(ByRef stream As Stream) As Integer
            ' &HFFFFFFFF as an Integer is -1, which has all bits set, as the CRC-32 algorithm
            ' requires at the start.
            Dim crc32Result As Integer = &HFFFFFFFF
            Dim buffer() As Byte = New Byte(BUFFER_SIZE) {}
            Dim readSize As Integer = BUFFER_SIZE
            Dim count As Integer = stream.Read(buffer, 0, readSize)
            Dim i As Integer
            Dim iLookup As Integer

            While (0 < count)
                For i = 0 To count - 1
                    ' Combines the register's low byte with the data byte to pick a table entry.
                    iLookup = (crc32Result And &HFF) Xor buffer(i)
                    ' Integer is signed, so this builds a logical shift right by 8: drop the low
                    ' byte, divide, then mask to 24 bits to clear the sign fill. For example, -256
                    ' \ 256 = -1, And &HFFFFFF gives &H00FFFFFF.
                    crc32Result = ((crc32Result And &HFFFFFF00) \ 256) And &HFFFFFF   ' nasty shr 8 with vb :-/
                    crc32Result = crc32Result Xor crc32Table(iLookup)
                Next
                count = stream.Read(buffer, 0, readSize)
            End While
            ' A final bitwise complement completes the standard CRC-32.
            Return Not crc32Result
        End Function

        Public Sub New()
            Dim i, j As Integer
            Dim crc As Integer
            Dim dwPolynomial As Integer = &HEDB88320
            crc32Table = New Integer(256) {}
            For i = 0 To 255
                crc = i
                For j = 8 To 1 Step -1
                    If crc And 1 Then
                        ' A logical shift right by 1 done in signed arithmetic. For example, -2 \
                        ' 2L = -1, and masking with &H7FFFFFFF gives &H7FFFFFFF, so the top bit is
                        ' clear.
                        crc = CInt(((crc And &HFFFFFFFE) \ 2L) And &H7FFFFFFFL)
                        ' If the bit shifted out was 1, the reflected polynomial is XORed in.
                        crc = crc Xor dwPolynomial
                    Else
                        crc = CInt(((crc And &HFFFFFFFE) \ 2L) And &H7FFFFFFFL)
                    End If
                Next

                crc32Table(i) = crc
            Next
        End Sub

    End Class

End Namespace
