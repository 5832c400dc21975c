''' <summary>
''' Flow node that blocks the processing thread for Timeout milliseconds, 1000 by default, then
''' succeeds with the time it fired.
''' </summary>
<Serializable()> _
Public Class cTimerEvent
    Inherits cBaseNode

#Region "Member Vars"
    Private m_iTimeOut As Integer = 1000
#End Region

#Region "Properties"
    Public Property Timeout() As Integer
        Get
            Return m_iTimeOut
        End Get
        Set(ByVal Value As Integer)
            m_iTimeOut = Value
        End Set
    End Property
#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New("Timer Event", 17)
    End Sub
#End Region

#Region "Template Methods"
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        ' A value of -1 waits forever and any other negative value throws. Abort does not cut the
        ' wait short.
        Threading.Thread.Sleep(m_iTimeOut)
        SetTaskSuccess("Timer fired at " & Date.Now.ToString(), "")
    End Sub
#End Region

End Class
