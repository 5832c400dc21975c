' Stand-in for Melvevan.Libraries.MelvevanVSS, which wraps Windows' Volume Shadow Copy service:
' copies a file that another program holds open by reading it with full sharing.
Namespace Melvevan.Libraries.MelvevanVSS

    Public Class cVSSHelper
        Implements IDisposable

        Private ReadOnly m_sVolume As String

        Public Sub New(ByVal sVolumeRoot As String)
            m_sVolume = sVolumeRoot
        End Sub

        Public Function CopyFile(ByVal sSource As String, ByVal sDestination As String) As Boolean
            Try
                Using oIn As New IO.FileStream(sSource, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite Or IO.FileShare.Delete),
                      oOut As New IO.FileStream(sDestination, IO.FileMode.Create, IO.FileAccess.Write)
                    oIn.CopyTo(oOut)
                End Using
                Return True
            Catch ex As IO.IOException
                Return False
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
