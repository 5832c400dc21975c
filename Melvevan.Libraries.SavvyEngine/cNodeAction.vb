''' <summary>
''' Defines an Action that can be performed on a Node from the Node Action State.
''' This will appear in the Context Menu
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class cNodeAction

#Region "Member Vars"
    ''' <summary>
    ''' Excluded from serialization, so a restored instance has no handler; the handler can only be
    ''' supplied through the two-argument constructor.
    ''' </summary>
    <NonSerialized()> _
    Private m_ehActionEvent As EventHandler
#End Region

#Region "Properties"
    Public Property DisplayName As String
    Public ReadOnly Property ActionEvent() As EventHandler
        Get
            Return m_ehActionEvent
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Parameterless constructor for serialization; leaves DisplayName and the handler unset.
    ''' </summary>
    Public Sub New()
        'Serialization
    End Sub
    Public Sub New(ByVal sDisplayName As String, ByVal ehActionEvent As EventHandler)
        DisplayName = sDisplayName
        m_ehActionEvent = ehActionEvent
    End Sub

End Class
