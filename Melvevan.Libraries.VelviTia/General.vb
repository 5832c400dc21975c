Imports System.Text
Imports System.Windows.Forms

' Common procedures
Public Class General

    ''' <summary>
    ''' Stand-alone shared helpers with no shared state: sending one SMTP message, turning byte
    ''' counts, time spans and file attribute flags into display text, shaping paths, and packing a
    ''' string into Base64 GZip text and back. CompressString and DeCompressString are a pair, as
    ''' both work on UTF-16 bytes, so only text produced by the first is fit for the second. The
    ''' ByRef parameters are never assigned, so callers' variables are left as they were.
    ''' </summary>
    Public Enum HRESULT
        Failed = 0
        ExpectedNegative
        ExpectedPositive
    End Enum

    ''' <summary>
    ''' Returns True on success and otherwise throws, so a caller never sees False. An empty
    ''' sAttachments, strCCAddress or sUserName skips that step.
    ''' </summary>
    Public Shared Function SendEmail(ByVal strMessage As String, ByVal sAttachments As String, ByVal strToAddress As String, ByVal strCCAddress As String, ByVal strFromAddress As String, ByVal strSubject As String, ByVal sSMTPServer As String, ByVal iPort As Integer, ByVal sUserName As String, ByVal sPassword As String) As Boolean
        Dim Mail As Net.Mail.MailMessage
        Dim MailClient As New System.Net.Mail.SmtpClient
        Dim strErr As String

        Try
            ' This is set inside the Try so the Finally block resets the cursor even when building
            ' the message throws.
            Cursor.Current = Cursors.AppStarting

            Mail = New Net.Mail.MailMessage(strFromAddress, strToAddress)

            With Mail
                If Not sAttachments = "" Then
                    ' Paths are split on commas and not trimmed, so "a.txt, b.txt" passes " b.txt"
                    ' as the second file.
                    For Each oWord As String In sAttachments.Split(",".ToCharArray)
                        .Attachments.Add(New System.Net.Mail.Attachment(oWord))
                    Next
                End If
                If strCCAddress <> "" Then .CC.Add(strCCAddress)
                .Body = strMessage
                .Subject = strSubject
            End With

            MailClient.Port = iPort
            ' Without a user name the client keeps its default credential settings.
            If sUserName <> "" Then
                MailClient.UseDefaultCredentials() = False
                MailClient.Credentials = New System.Net.NetworkCredential(sUserName, sPassword)
            End If

            MailClient.Host = sSMTPServer
            MailClient.Send(Mail)

            SendEmail = True
            strErr = "Mail sent"

        Catch Ex As Exception

            strErr = "An error occured when trying to send the Email to : " & strToAddress & " via " & sSMTPServer & vbCrLf & vbCrLf
            strErr &= "The following is known about the error : " & vbCrLf & vbCrLf & Ex.Message
            strErr &= vbCrLf & vbCrLf & "See the Log Files for more details."

            ' flatten all errors into the string
            strErr &= "-Inner Exceptions---------------------------------------------"

            ' Each inner message is appended with no separator, and the new exception keeps only
            ' this text, not the caught exception.
            While Not Ex.InnerException Is Nothing
                strErr &= Ex.InnerException.Message
                Ex = Ex.InnerException
            End While

            Throw New Exception(strErr)

        Finally

            ' This resets to Default rather than to whatever cursor showed before the call.
            Cursor.Current = Cursors.Default
            ' The attachments are disposed as well, since Mono's MailMessage.Dispose leaves their
            ' files open.
            If Mail IsNot Nothing Then
                Mail.Attachments.Dispose()
                Mail.Dispose()
            End If
            MailClient.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Thresholds are powers of 1024: 1536 gives "1.50 Kb" and 5242880 gives "5.00 Mb". Below 1024,
    ''' zero and negatives included, no unit is added, so 512 gives "512.00".
    ''' </summary>
    Public Shared Function ReduceBytes(ByRef bytes As Long) As String
        If bytes >= 1073741824 Then
            Return Format(bytes / 1073741824, "0.00 Gb")
        ElseIf bytes < 1073741824 And bytes >= 1048576 Then
            Return Format(bytes / 1048576, "0.00 Mb")
        ElseIf bytes < 1048576 And bytes >= 1024 Then
            Return Format(bytes / 1024, "0.00 Kb")
        Else
            Return Format(bytes, "0.00")
        End If
    End Function

    Public Shared Function ReduceTime(ByRef ts As TimeSpan) As String
        Dim strTime As String = ""

        ' TotalHours counts whole days as hours, so 1 day 1 hour gives "25h 00m 00s ". Every part
        ' ends in a space, and under a minute only seconds show: 45 seconds gives "45s ".
        If ts.TotalHours >= 1 Then
            strTime &= Format(Int(ts.TotalHours), "00") & "h "
            strTime &= Format(ts.Minutes, "00") & "m "
            strTime &= Format(ts.Seconds, "00") & "s "
        ElseIf ts.Minutes > 0 Then
            strTime &= Format(ts.Minutes, "00") & "m "
            strTime &= Format(ts.Seconds, "00") & "s "
        Else
            strTime &= Format(ts.Seconds, "00") & "s "
        End If

        Return strTime

    End Function

    Public Shared Function AttributesString(ByVal eAttr As IO.FileAttributes) As String
        Dim strOutcome As String = ""

        ' Names follow the order of these checks, comma-separated with no spaces: Hidden plus
        ' ReadOnly gives "Hidden,ReadOnly".
        If (eAttr And IO.FileAttributes.Archive) = IO.FileAttributes.Archive Then
            strOutcome &= IO.FileAttributes.Archive.ToString & ","
        End If

        If (eAttr And IO.FileAttributes.Compressed) = IO.FileAttributes.Compressed Then
            strOutcome &= IO.FileAttributes.Compressed.ToString & ","
        End If

        If (eAttr And IO.FileAttributes.Device) = IO.FileAttributes.Device Then
            strOutcome &= IO.FileAttributes.Device.ToString & ","
        End If

        If (eAttr And IO.FileAttributes.Directory) = IO.FileAttributes.Directory Then
            strOutcome &= IO.FileAttributes.Directory.ToString & ","
        End If

        If (eAttr And IO.FileAttributes.Encrypted) = IO.FileAttributes.Encrypted Then
            strOutcome &= IO.FileAttributes.Encrypted.ToString & ","
        End If

        If (eAttr And IO.FileAttributes.Hidden) = IO.FileAttributes.Hidden Then
            strOutcome &= IO.FileAttributes.Hidden.ToString & ","
        End If

        If (eAttr And IO.FileAttributes.Normal) = IO.FileAttributes.Normal Then
            strOutcome &= IO.FileAttributes.Normal.ToString & ","
        End If

        If (eAttr And IO.FileAttributes.NotContentIndexed) = IO.FileAttributes.NotContentIndexed Then
            strOutcome &= IO.FileAttributes.NotContentIndexed.ToString & ","
        End If

        If (eAttr And IO.FileAttributes.Offline) = IO.FileAttributes.Offline Then
            strOutcome &= IO.FileAttributes.Offline.ToString & ","
        End If

        If (eAttr And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
            strOutcome &= IO.FileAttributes.ReadOnly.ToString & ","
        End If

        If (eAttr And IO.FileAttributes.ReparsePoint) = IO.FileAttributes.ReparsePoint Then
            strOutcome &= IO.FileAttributes.ReparsePoint.ToString & ","
        End If

        If (eAttr And IO.FileAttributes.SparseFile) = IO.FileAttributes.SparseFile Then
            strOutcome &= IO.FileAttributes.SparseFile.ToString & ","
        End If

        If (eAttr And IO.FileAttributes.System) = IO.FileAttributes.System Then
            strOutcome &= IO.FileAttributes.System.ToString & ","
        End If

        If (eAttr And IO.FileAttributes.Temporary) = IO.FileAttributes.Temporary Then
            strOutcome &= IO.FileAttributes.Temporary.ToString & ","
        End If

        ' Only the trailing comma is removed; with no flags set the result stays empty.
        If strOutcome <> "" Then
            strOutcome = strOutcome.Remove(strOutcome.Length - 1, 1)
        End If

        Return strOutcome

    End Function

    ''' <summary>
    ''' Adds a trailing backslash when missing; "" and Nothing come back as given, and a path ending
    ''' in "/" still gets "\" added.
    ''' </summary>
    Public Shared Function QualifyPath(ByRef sPath As String) As String
        Dim strPath As String = sPath

        If Not strPath = "" Then
            If Not strPath.EndsWith("\") Then strPath &= "\"
        End If

        Return strPath

    End Function

    Public Shared Function TruncatePath(ByRef sPath As String, ByRef iMaxSize As Integer) As String
        If Len(sPath) > iMaxSize Then
            ' CInt rounds halves to even, so an iMaxSize of 11 gives 6. The result is then exactly
            ' iMaxSize characters: the first 2, "....", then the last 5. Below 7, L - 4 turns
            ' negative and Left throws.
            Dim L As Integer = CInt(iMaxSize / 2)
            Return Left(sPath, L - 4) & "...." & Right(sPath, iMaxSize - L)
        Else
            Return sPath
        End If
    End Function

    Public Shared Function CompressString(ByVal sInput As String) As String
        ' 64Base encode the string
        Dim buffer As Byte()

        Try
            Dim mStream As New IO.MemoryStream
            ' The Using must close the GZip stream before ToArray, since the compressed data is
            ' only complete once the stream is disposed; ToArray still works on the closed
            ' MemoryStream.
            Using gStream As New IO.Compression.GZipStream(mStream, IO.Compression.CompressionMode.Compress)
                ' Unicode here is UTF-16, two bytes per character, which DeCompressString must
                ' match.
                buffer = System.Text.Encoding.Unicode.GetBytes(sInput)
                gStream.Write(buffer, 0, buffer.Length)
            End Using
            ' Return a string of the compressed stream
            Return Convert.ToBase64String(mStream.ToArray)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function DeCompressString(ByVal sCompressedInput As String) As String
        Dim buffer As Byte() = New Byte(1023) {}
        Dim iRetVal As Integer

        Try
            ' Text that is not valid Base64 throws at FromBase64String, and valid Base64 that is
            ' not GZip data throws on the first Read.
            Dim mStream As New IO.MemoryStream(Convert.FromBase64String(sCompressedInput))
            Using oOutputMemory As New System.IO.MemoryStream
                Using gStream As New IO.Compression.GZipStream(mStream, IO.Compression.CompressionMode.Decompress)

                    ' Reads 1024-byte chunks until Read returns 0, so any output length is
                    ' handled.
                    While True
                        iRetVal = gStream.Read(buffer, 0, buffer.Length)
                        ' Read from the compression stream from previous step
                        If iRetVal = 0 Then
                            Exit While
                        End If
                        oOutputMemory.Write(buffer, 0, iRetVal)
                    End While
                End Using
                ' Return a string
                Return System.Text.Encoding.Unicode.GetString(oOutputMemory.ToArray)
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
