''' <summary>
''' Flow node that asks a yes/no question in a modal message box. It sets success on Yes and failure
''' otherwise, so OnSuccess and OnFailure links branch on the answer. The message is first passed
''' through cVariableManager.ReplaceVariableStrings with the node input, and the input is passed on
''' unchanged as the output.
''' </summary>
<Serializable()> _
Public Class cQuestion
    Inherits cBaseNode

#Region "Member Vars"
    Private m_sTitle As String = "User Interaction"
    Private m_sMessage As String = "Would you like to continue?"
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
#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New("Question", 19)
    End Sub
#End Region

#Region "Template Methods"
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        Dim oResponse As MsgBoxResult
        Dim sMsg As String

        sMsg = cVariableManager.ReplaceVariableStrings(m_sMessage, oInput, Nothing)
        oResponse = MsgBox(sMsg, vbQuestion + vbYesNo, m_sTitle)
        If oResponse = MsgBoxResult.Yes Then
            ' The name of the answer, Yes or No, is recorded as the detail.
            SetTaskSuccess(sMsg, oResponse.ToString)
        Else
            SetTaskError(sMsg, oResponse.ToString)
        End If
        oOutput = oInput

    End Sub
#End Region

End Class
