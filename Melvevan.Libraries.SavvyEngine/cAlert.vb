''' <summary>
''' Shows a message to the user and goes on; the input is passed on unchanged.
''' </summary>
<Serializable()> _
Public Class cAlert
    Inherits cBaseNode

    Public Sub New()
        MyBase.New("Alert", Melvevan.Libraries.SavvyEngine.cBaseNode.eImageKeys.Alert)
    End Sub

#Region "Properties"
    Public Property Title As String = "Alert"
    Public Property Message As String = "%1"
#End Region

#Region "Template Methods"
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        Dim sMsg As String = cVariableManager.ReplaceVariableStrings(Message, oInput, Nothing)
        MsgBox(sMsg, vbInformation, Title)
        SetTaskSuccess(sMsg)
        oOutput = oInput
    End Sub
#End Region

End Class
