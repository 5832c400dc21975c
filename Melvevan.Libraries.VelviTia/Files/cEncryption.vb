Imports System.IO

Namespace Files

    Public Class cEncryption : Inherits ApplicationFeedback.cEventEnabler

        Enum CryptoAction
            ActionEncrypt = 1
            ActionDecrypt = 2
        End Enum

        Private m_sPassword As String

        Sub New(ByVal oEventHandler As Melvevan.Libraries.VelviTia.ApplicationFeedback.cApplicationEvents)
            MyBase.New(oEventHandler)
        End Sub

        Sub New(ByVal sPassword As String, ByVal oEventHandler As Melvevan.Libraries.VelviTia.ApplicationFeedback.cApplicationEvents)
            MyBase.New(oEventHandler)
            m_sPassword = sPassword
        End Sub

        Public Property Password() As String
            Get
                Return m_sPassword
            End Get
            Set(ByVal value As String)
                m_sPassword = value
            End Set
        End Property

        Private Function CreateKey(ByVal strPassword As String) As Byte()
            Dim chrData() As Char = strPassword.ToCharArray
            ' Create a byte array of the same size as the password Then create a byte array of the same size.
            ' The KEY will be stored in this byte Array
            Dim bytDataToHash() As Byte = New Byte(chrData.GetUpperBound(0)) {}
            Dim bytResult() As Byte
            Dim bytKey() As Byte = New Byte(31) {}
            Dim i, j As Integer
            For i = 0 To chrData.GetUpperBound(0)
                bytDataToHash(i) = CByte(Asc(chrData(i)))
            Next
            ' result will store 64 bytes
            Dim SHA512 As New System.Security.Cryptography.SHA512Managed()
            bytResult = SHA512.ComputeHash(bytDataToHash)
            ' As the SHA512Managed will generate, as output, 64 bytes we will just use the first
            ' 32 bytes as the KEY
            For j = 0 To 31
                bytKey(j) = bytResult(j)
            Next
            Return bytKey
        End Function

        Private Function CreateIV(ByVal strPassword As String) As Byte()

            Dim chrData() As Char = strPassword.ToCharArray
            ' Create a byte array of the same size as the password Then create a byte array of the same size.
            ' The IV will be stored in this byte Array
            Dim bytDataToHash() As Byte = New Byte(chrData.GetUpperBound(0)) {}
            Dim bytResult() As Byte
            Dim bytIV() As Byte = New Byte(15) {}
            Dim i, j As Integer
            For i = 0 To chrData.GetUpperBound(0)
                bytDataToHash(i) = CByte(Asc(chrData(i)))
            Next
            ' result will store 64 bytes
            Dim SHA512 As New System.Security.Cryptography.SHA512Managed()
            bytResult = SHA512.ComputeHash(bytDataToHash)
            ' As the SHA512Managed will generate, as output, 64 bytes we will take 16 bytes
            ' starting at byte 32 and use them as the IV
            For j = 32 To 47
                bytIV(j - 32) = bytResult(j)
            Next j
            Return bytIV
        End Function

        Public Sub EncryptFile(ByVal strInputFile As String, ByVal strOutputFile As String)
            Dim bytKey() As Byte = CreateKey(m_sPassword)
            Dim bytIV() As Byte = CreateIV(m_sPassword)
            EncryptOrDecryptFile(strInputFile, strOutputFile, bytKey, bytIV, CryptoAction.ActionEncrypt)
        End Sub

        Public Sub DecryptFile(ByVal strInputFile As String, ByVal strOutputFile As String)
            Dim bytKey() As Byte = CreateKey(m_sPassword)
            Dim bytIV() As Byte = CreateIV(m_sPassword)
            EncryptOrDecryptFile(strInputFile, strOutputFile, bytKey, bytIV, CryptoAction.ActionDecrypt)
        End Sub

        Private Sub EncryptOrDecryptFile(ByVal strInputFile As String, ByVal strOutputFile As String, ByVal bytKey() As Byte, ByVal bytIV() As Byte, ByVal Direction As CryptoAction)
            ' Try to open the file to encrypt
            Dim iLength, iBytesRead As Integer
            Dim bytBuffer() As Byte = New Byte(4096) {}
            Dim strResult As String = ""
            Dim fsInput, fsOutput As FileStream

            Dim oCryptoTransform As System.Security.Cryptography.ICryptoTransform
            Dim lFileLen, iSoFar As Long
            lFileLen = 0
            iSoFar = 0
            oCryptoTransform = Nothing

            Try

                ' Get the Input File
                fsInput = New FileStream(strInputFile, FileMode.Open, FileAccess.Read)
                Using fsInput

                    ' Get the File Length and if Output File exists delete it
                    lFileLen = fsInput.Length
                    If File.Exists(strOutputFile) Then
                        File.Delete(strOutputFile)
                    End If
                    ' Try to create the Output file
                    fsOutput = New FileStream(strOutputFile, FileMode.OpenOrCreate, FileAccess.Write)
                    Using (fsOutput)
                        fsOutput.SetLength(0)
                        m_oEventHandler.StartProgress("", 100, ApplicationFeedback.ProgressLevel.epl_SubTask, Nothing)
                        Dim RMCrypto As New System.Security.Cryptography.RijndaelManaged()

                        Select Case Direction
                            Case CryptoAction.ActionEncrypt
                                oCryptoTransform = RMCrypto.CreateEncryptor(bytKey, bytIV)
                                strResult = "Encryption Complete"
                            Case CryptoAction.ActionDecrypt
                                oCryptoTransform = RMCrypto.CreateDecryptor(bytKey, bytIV)
                                strResult = "Decryption Complete"
                        End Select
                        ' Start a crypto stream on top of our already open file 
                        ' share handle. We will encrypt the designated file as 
                        ' it is written to disk.
                        Dim csCryptoStream As New System.Security.Cryptography.CryptoStream(fsOutput, oCryptoTransform, System.Security.Cryptography.CryptoStreamMode.Write)

                        Using csCryptoStream
                            ' Read in each 4096 byte chunk of the file, passing the block to the proper function.
                            Do While (iSoFar < lFileLen)

                                iBytesRead = fsInput.Read(bytBuffer, 0, 4096)
                                csCryptoStream.Write(bytBuffer, 0, iBytesRead)
                                iSoFar += iBytesRead
                                m_oEventHandler.UpdateProgress("", CLng((iSoFar / lFileLen) * 100), ApplicationFeedback.ProgressLevel.epl_SubTask, Nothing, False)
                            Loop

                        End Using

                    End Using
                End Using

                strResult &= vbCrLf & vbCrLf & "Total bytes processed = " & General.ReduceBytes(iSoFar)
                m_oEventHandler.CompleteProgress(strResult, 0, ApplicationFeedback.ProgressLevel.epl_SubTask, strOutputFile, True)

            Catch ex As Exception When Err.Number = 5
                If File.Exists(strOutputFile) Then
                    ' Remove the incomplete file
                    File.Delete(strOutputFile)
                End If
                m_oEventHandler.CompleteProgress("The file did not decrypt correctly. Check the Password before trying again", 0, ApplicationFeedback.ProgressLevel.epl_SubTask, strOutputFile, False)
            Catch ex As Exception
                If File.Exists(strOutputFile) Then
                    ' Remove the incomplete file
                    File.Delete(strOutputFile)
                End If
                m_oEventHandler.CompleteProgress(ex.Message, 0, ApplicationFeedback.ProgressLevel.epl_SubTask, strOutputFile, False)
            End Try

        End Sub

    End Class

End Namespace
