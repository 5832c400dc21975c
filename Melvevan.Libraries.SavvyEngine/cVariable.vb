''' <summary>
''' Stores the value that reaches it (through a Store link) under its Name, so that later steps
''' read it as %Name%. It is never a starting point of a map.
''' </summary>
<Serializable()> _
Public Class cVariable
    Inherits cBaseNode

    Public Sub New()
        MyBase.New("Variable", Melvevan.Libraries.SavvyEngine.cBaseNode.eImageKeys.Variable)
    End Sub

#Region "Properties"
    <System.ComponentModel.Description("Later steps read the stored value as %Name%.")>
    Public Property Name As String = "Variable"
#End Region

#Region "Template Methods"
    Public Overrides Sub InitializeNode(ByVal sDefaultValue As String, ByVal iNodeCount As Integer)
        MyBase.InitializeNode(sDefaultValue, iNodeCount)
        Name = "Variable" & iNodeCount
    End Sub

    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        Dim sValue As String = cVariableManager.ReplaceVariableStrings("%1", oInput)
        cVariableManager.SetVariable(Name, sValue)
        SetTaskSuccess("%" & Name & "% = " & sValue)
        oOutput = oInput
    End Sub
#End Region

End Class
