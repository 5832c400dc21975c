Imports System.IO

Namespace General

Public Module mGLobals

    'Define some enums to use for HRESULT throwing and checking
    Public Enum HRESULT
        Failed
        ExpectedNegative
        ExpectedPositive
    End Enum

#Region "Email"
    ''' <summary>
    ''' Sends one message and returns True, or throws; a failure never returns False. An empty
    ''' sAttachments, strCCAddress or sUserName skips that step.
    ''' </summary>
    Function SendEmail(ByVal strMessage As String, ByVal sAttachments As String, ByVal strToAddress As String, _
        ByVal strCCAddress As String, ByVal strFromAddress As String, ByVal strSubject As String, _
        ByVal sSMTPServer As String, ByVal iPort As Integer, _
        ByVal sUserName As String, ByVal sPassword As String) As Boolean
        'Specify the Mail Server and user credentails if required.
        'RESULT : Sent ok or threw an exception
        Dim mailClient As System.Net.Mail.SmtpClient = New System.Net.Mail.SmtpClient
        Dim M As System.Net.Mail.MailMessage = Nothing
        Try
            Dim Result As String
            ' This is set inside the Try so the Finally block always resets the cursor, even when
            ' building or sending the message throws.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.AppStarting
            'Create the message
            M = New System.Net.Mail.MailMessage(strFromAddress, strToAddress)
            With M
                'Add attachments
                If Not sAttachments = "" Then
                    Dim sFiles As String()
                    ' Paths are split on commas only and are not trimmed, so "a.txt, b.txt" passes
                    ' " b.txt" as the second path. A path that itself contains a comma cannot be
                    ' given.
                    sFiles = sAttachments.Split(",".ToCharArray)
                    For Each sFile As String In sFiles
                        .Attachments.Add(New System.Net.Mail.Attachment(sFile))
                    Next
                End If
                If Not strCCAddress = "" Then .CC.Add(strCCAddress)
                .Body = strMessage
                .Subject = strSubject
            End With
            mailClient.Port = iPort
            'Set the Login details if required / applicable
            If Not sUserName = "" Then
                ' Without a user name the client keeps its own default credential settings.
                mailClient.UseDefaultCredentials = False
                mailClient.Credentials = New System.Net.NetworkCredential(sUserName, sPassword)
            End If
            'Set the Mail Server
            mailClient.Host = sSMTPServer
            'Send the message
            mailClient.Send(M)
            'All is done
            SendEmail = True
            Result = "Mail sent"
        Catch ex As Exception
            Dim Result As String
            Result = "An error occured when trying to send the Email to : " & strToAddress & " via " & sSMTPServer & vbCrLf & vbCrLf & _
                "The following is known about the error : " & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & _
                "See the Log Files for more details."
            'Loop through any inner exceptions and add them to the result
            Result &= "-Inner Exceptions---------------------------------------------"
            ' Every inner message is appended with no separator. The thrown exception carries only
            ' this text, not the caught exception as its InnerException.
            Do While Not ex.InnerException Is Nothing
                Result &= ex.InnerException.Message
                ex = ex.InnerException
            Loop
            'Throw a new exception with a nice message
            Throw New Exception(Result)
        Finally
            ' This resets to Default, not to whatever cursor was showing before the call.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' The attachments are disposed as well, since Mono's MailMessage.Dispose leaves their
            ' files open.
            If M IsNot Nothing Then
                M.Attachments.Dispose()
                M.Dispose()
            End If
            mailClient.Dispose()
        End Try
    End Function
#End Region

    ''' <summary>
    ''' The thresholds are powers of 1024: 1536 gives "1.50 Kb" and 3221225472 gives "3.00 Gb".
    ''' Below 1024, including zero and negative values, there is no unit: 512 gives "512.00".
    ''' </summary>
    Function ReduceBytes(ByRef bytes As Long) As String
        If bytes >= 1073741824 Then
            ReduceBytes = Format(bytes / 1073741824, "0.00 Gb")
        ElseIf bytes < 1073741824 And bytes >= 1048576 Then
            ReduceBytes = Format(bytes / 1048576, "0.00 Mb")
        ElseIf bytes < 1048576 And bytes >= 1024 Then
            ReduceBytes = Format(bytes / 1024, "0.00 Kb")
        Else
            ReduceBytes = Format(bytes, "0.00")
        End If
    End Function

    ''' <summary>
    ''' Whole hours count the days too, so 25 hours gives "25h 00m 00s ". Each part is at least
    ''' two digits followed by a space, so 90 seconds gives "01m 30s " with a trailing space.
    ''' </summary>
    Function ReduceTime(ByRef ts As TimeSpan) As String
        ReduceTime = ""
        ' Once there is an hour, zero minutes are still shown: 1h 0m 5s gives "01h 00m 05s ".
        If ts.TotalHours >= 1 Then
            ReduceTime &= Format(Int(ts.TotalHours), "00") & "h "
            ReduceTime &= Format(ts.Minutes, "00") & "m "
            ReduceTime &= Format(ts.Seconds, "00") & "s "
        ElseIf ts.Minutes > 0 Then
            ReduceTime &= Format(ts.Minutes, "00") & "m "
            ReduceTime &= Format(ts.Seconds, "00") & "s "
        Else
            ReduceTime &= Format(ts.Seconds, "00") & "s "
        End If
    End Function

    ''' <summary>
    ''' Names appear in the order of the checks below, separated by commas with no spaces. Hidden
    ''' plus ReadOnly gives "Hidden,ReadOnly", and no flags gives "".
    ''' </summary>
    Function AttributesString(ByVal eAttr As FileAttributes) As String
        'Gets a string representation of the file attributes
        AttributesString = ""
        If (eAttr And FileAttributes.Archive) = FileAttributes.Archive Then
            AttributesString &= FileAttributes.Archive.ToString() & ","
        End If
        If (eAttr And FileAttributes.Compressed) = FileAttributes.Compressed Then
            AttributesString &= FileAttributes.Compressed.ToString() & ","
        End If
        If (eAttr And FileAttributes.Device) = FileAttributes.Device Then
            AttributesString &= FileAttributes.Device.ToString() & ","
        End If
        If (eAttr And FileAttributes.Directory) = FileAttributes.Directory Then
            AttributesString &= FileAttributes.Directory.ToString() & ","
        End If
        If (eAttr And FileAttributes.Encrypted) = FileAttributes.Encrypted Then
            AttributesString &= FileAttributes.Encrypted.ToString() & ","
        End If
        If (eAttr And FileAttributes.Hidden) = FileAttributes.Hidden Then
            AttributesString &= FileAttributes.Hidden.ToString() & ","
        End If
        If (eAttr And FileAttributes.Normal) = FileAttributes.Normal Then
            AttributesString &= FileAttributes.Normal.ToString() & ","
        End If
        If (eAttr And FileAttributes.NotContentIndexed) = FileAttributes.NotContentIndexed Then
            AttributesString &= FileAttributes.NotContentIndexed.ToString() & ","
        End If
        If (eAttr And FileAttributes.Offline) = FileAttributes.Offline Then
            AttributesString &= FileAttributes.Offline.ToString() & ","
        End If
        If (eAttr And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
            AttributesString &= FileAttributes.ReadOnly.ToString() & ","
        End If
        If (eAttr And FileAttributes.ReparsePoint) = FileAttributes.ReparsePoint Then
            AttributesString &= FileAttributes.ReparsePoint.ToString() & ","
        End If
        If (eAttr And FileAttributes.SparseFile) = FileAttributes.SparseFile Then
            AttributesString &= FileAttributes.SparseFile.ToString() & ","
        End If
        If (eAttr And FileAttributes.System) = FileAttributes.System Then
            AttributesString &= FileAttributes.System.ToString() & ","
        End If
        If (eAttr And FileAttributes.Temporary) = FileAttributes.Temporary Then
            AttributesString &= FileAttributes.Temporary.ToString() & ","
        End If
        'Strip the last comma:
        If Not AttributesString Is Nothing AndAlso AttributesString.Length > 0 Then
            AttributesString = AttributesString.Remove(AttributesString.Length - 1, 1)
        End If
    End Function

    ''' <summary>
    ''' Nothing and "" come back unchanged. Despite ByRef, sPath itself is not modified.
    ''' </summary>
    Function QualifyPath(ByRef sPath As String) As String
        'Appends a '\' to the end of the path if it does not already end with one
        '
        'Check that sPath is not an empty string:
        QualifyPath = sPath
        If QualifyPath <> "" Then
            If Not QualifyPath.EndsWith("\") Then
                QualifyPath &= "\"
            End If
        End If
    End Function

    Function TruncatePath(ByRef sPath As String, ByRef iMaxSize As Integer) As String
        'Truncates the path if it is too long
        If Len(sPath) > iMaxSize Then
            Dim iLeftLen As Integer 'The length of the left of the string
            ' CInt rounds halves to even, so 21 / 2 = 10.5 becomes 10.
            iLeftLen = CInt(iMaxSize / 2)
            ' The result is exactly iMaxSize characters. For 20 it is the first 6 characters,
            ' "....", then the last 10. iMaxSize must be at least 7, or Left receives a negative
            ' length and throws.
            Return Left(sPath, iLeftLen - 4) & "...." & Right(sPath, iMaxSize - iLeftLen)
        End If 'Otherwise return the original string
        Return sPath
    End Function

End Module

End Namespace
