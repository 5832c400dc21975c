' Stand-in for Utilities.FTP.FTPclient (an FTP helper class that did not come with the project):
' real FTP through System.Net.FtpWebRequest. Hostname may carry a port, e.g. "127.0.0.1:2121".
Imports System.Net

Namespace Utilities.FTP

    Public Class FTPclient

        Public Delegate Sub ProgressCallback(ByVal lBytesProcessed As Long, ByVal lTotalBytes As Long, ByRef bAbort As Boolean)

        Private ReadOnly m_sHost As String
        Private ReadOnly m_oCredentials As NetworkCredential
        Public Property CurrentDirectory As String = "/"

        Public Sub New(ByVal sHostname As String, ByVal sUserName As String, ByVal sPassword As String)
            m_sHost = sHostname
            m_oCredentials = New NetworkCredential(sUserName, sPassword)
        End Sub

        Private Function GetRequest(ByVal sPath As String, ByVal sMethod As String) As FtpWebRequest
            If Not sPath.StartsWith("/") Then sPath = CurrentDirectory.TrimEnd("/"c) & "/" & sPath
            Dim oRequest As FtpWebRequest = CType(WebRequest.Create("ftp://" & m_sHost & sPath), FtpWebRequest)
            oRequest.Credentials = m_oCredentials
            oRequest.Method = sMethod
            oRequest.UsePassive = True
            oRequest.KeepAlive = False
            Return oRequest
        End Function

        Public Function FtpDirectoryExists(ByVal sPath As String) As Boolean
            Try
                GetRequest(sPath.TrimEnd("/"c) & "/", WebRequestMethods.Ftp.ListDirectory).GetResponse().Close()
                Return True
            Catch ex As WebException
                Return False
            End Try
        End Function

        Public Function FtpCreateDirectory(ByVal sPath As String, ByRef sMessage As String) As Boolean
            Try
                Using oResponse As FtpWebResponse = CType(GetRequest(sPath.TrimEnd("/"c), WebRequestMethods.Ftp.MakeDirectory).GetResponse(), FtpWebResponse)
                    sMessage = oResponse.StatusDescription
                End Using
                Return True
            Catch ex As WebException
                sMessage = ex.Message
                Return False
            End Try
        End Function

        Private Function FtpFileExists(ByVal sPath As String) As Boolean
            Try
                GetRequest(sPath, WebRequestMethods.Ftp.GetFileSize).GetResponse().Close()
                Return True
            Catch ex As WebException
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Sends the file in blocks, reporting each to the callback, which may ask to abort.
        ''' Returns False when the target exists and may not be overwritten, or on abort.
        ''' </summary>
        Public Function Upload(ByVal sLocalFile As String, ByVal bOverwrite As Boolean, ByVal sRemotePath As String, ByVal fProgress As ProgressCallback) As Boolean
            If Not bOverwrite AndAlso FtpFileExists(sRemotePath) Then Return False
            Dim oRequest As FtpWebRequest = GetRequest(sRemotePath, WebRequestMethods.Ftp.UploadFile)
            Dim bAbort As Boolean
            Using oIn As IO.FileStream = IO.File.OpenRead(sLocalFile)
                oRequest.ContentLength = oIn.Length
                Using oOut As IO.Stream = oRequest.GetRequestStream()
                    Dim buffer(2047) As Byte
                    Dim iRead As Integer = oIn.Read(buffer, 0, buffer.Length)
                    While iRead > 0
                        oOut.Write(buffer, 0, iRead)
                        If fProgress IsNot Nothing Then fProgress(oIn.Position, Math.Max(oIn.Length, 1), bAbort)
                        If bAbort Then
                            oRequest.Abort()
                            Return False
                        End If
                        iRead = oIn.Read(buffer, 0, buffer.Length)
                    End While
                End Using
            End Using
            oRequest.GetResponse().Close()
            Return True
        End Function

    End Class

End Namespace
