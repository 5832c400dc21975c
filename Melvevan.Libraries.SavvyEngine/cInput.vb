''' <summary>
''' Flow node that shows a modal input box and passes the typed text on as its output. Before the
''' box opens, the default response is passed through cVariableManager.ReplaceVariableStrings with
''' the node input, and the result is prefilled in the box. Title and Message are shown as given.
''' </summary>
<Serializable()> _
Public Class cInput
    Inherits cBaseNode

#Region "Member Vars"
    Private m_sTitle As String = "User Input"
    Private m_sDefault As String = "%1"
    Private m_sMessage As String = "Please enter the value"
#End Region

#Region "Properties"
    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(ByVal Value As String)
            m_sTitle = Value
        End Set
    End Property
    Public Property Message() As String
        Get
            Return m_sMessage
        End Get
        Set(ByVal Value As String)
            m_sMessage = Value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Default Response")> _
    <System.ComponentModel.Description("This is the value that will be returned, if the user does not change it.")> _
    Public Property DefaultResponse() As String
        Get
            Return m_sDefault
        End Get
        Set(ByVal Value As String)
            m_sDefault = Value
        End Set
    End Property
#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New("User Input", 18)
    End Sub
#End Region

#Region "Template Methods"
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        Dim sDef As String = m_sDefault
        Dim sResponse As String
        sDef = cVariableManager.ReplaceVariableStrings(m_sDefault, oInput, Nothing)
        ' InputBox blocks the processing thread until it is closed. Cancel returns an empty
        ' string, which still becomes the output and is still reported as success.
        sResponse = InputBox(m_sMessage, m_sTitle, sDef)
        oOutput = sResponse
        SetTaskSuccess(sResponse, "")
    End Sub
#End Region

End Class
