''' <summary>
''' A server on 127.0.0.1 for the steps to talk to, started for one test from Debian's python3:
''' "ftp" (pyftpdlib, anonymous writes into Root), "smtp" (the smtpd module's sink, which prints
''' each mail it gets) or "http" (http.server serving Root).
''' </summary>
Public Class TestServer
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "fsserver_" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Port As Integer
    Private ReadOnly m_oProcess As Process
    Private ReadOnly m_oOutput As New Text.StringBuilder

    Public Sub New(ByVal sKind As String)
        Dim oListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        oListener.Start()
        Port = CType(oListener.LocalEndpoint, Net.IPEndPoint).Port
        oListener.Stop()
        Directory.CreateDirectory(Root)

        Dim sArgs As String = ""
        Select Case sKind
            Case "ftp" : sArgs = String.Format("-m pyftpdlib -i 127.0.0.1 -p {0} -w -d ""{1}""", Port, Root)
            Case "smtp" : sArgs = String.Format("-W ignore -m smtpd -n -c DebuggingServer 127.0.0.1:{0}", Port)
            Case "http" : sArgs = String.Format("-m http.server {0} --bind 127.0.0.1 --directory ""{1}""", Port, Root)
        End Select
        Dim oInfo As New ProcessStartInfo("/usr/bin/python3", "-u " & sArgs) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        m_oProcess = Process.Start(oInfo)
        AddHandler m_oProcess.OutputDataReceived, AddressOf Collect
        AddHandler m_oProcess.ErrorDataReceived, AddressOf Collect
        m_oProcess.BeginOutputReadLine()
        m_oProcess.BeginErrorReadLine()

        For i As Integer = 1 To 100
            Try
                Using oClient As New Net.Sockets.TcpClient("127.0.0.1", Port)
                    Exit For
                End Using
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Private Sub Collect(ByVal sender As Object, ByVal e As DataReceivedEventArgs)
        SyncLock m_oOutput
            m_oOutput.AppendLine(e.Data)
        End SyncLock
    End Sub

    ''' <summary>What the server printed, once it holds the given text (or after 10 seconds).</summary>
    Public Function WaitForOutput(ByVal sText As String) As String
        For i As Integer = 1 To 100
            SyncLock m_oOutput
                If m_oOutput.ToString.Contains(sText) Then Exit For
            End SyncLock
            Threading.Thread.Sleep(100)
        Next
        SyncLock m_oOutput
            Return m_oOutput.ToString
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            m_oProcess.Kill()
            Directory.Delete(Root, True)
        Catch
        End Try
    End Sub
End Class
