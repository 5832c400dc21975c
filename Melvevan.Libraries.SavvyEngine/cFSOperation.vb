''' <summary>
''' A lightweight class to represent actions to be taken on a file or folder
''' </summary>
<Serializable()> _
Public Class cFSOperation
    ''' <summary>
    ''' Pairs a path with a move/copy flag. Both are set only here and are read-only afterwards.
    ''' </summary>
    Public Sub New(ByVal bMove As Boolean, ByVal sPath As String)
        m_bMove = bMove
        m_sPath = sPath
    End Sub

    Public ReadOnly Property Move As Boolean
        Get
            Return m_bMove
        End Get
    End Property
    Private m_bMove As Boolean

    Public Overrides Function ToString() As String
        ' e.g. "Move C:\a.txt" or "Copy C:\a.txt".
        Return CStr(IIf(m_bMove, "Move ", "Copy ")) & m_sPath
    End Function

    Public ReadOnly Property Path As String
        Get
            Return m_sPath
        End Get
    End Property
    Private m_sPath As String

End Class
