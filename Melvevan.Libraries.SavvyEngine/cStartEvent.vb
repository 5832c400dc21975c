''' <summary>
''' Flow node used as a starting point: Process runs it before other roots, and it always succeeds,
''' recording the current time.
''' </summary>
<Serializable()> _
Public Class cStartEvent
    Inherits cBaseNode

#Region "Constructors"
    Public Sub New()
        MyBase.New("Start Event", 13)
    End Sub
#End Region

#Region "Template Methods"
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        SetTaskSuccess(Date.Now.ToString(), "")
    End Sub
#End Region

End Class
