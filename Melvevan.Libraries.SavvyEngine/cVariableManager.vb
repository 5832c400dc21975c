''' <summary>
''' Resolves the placeholders in a step's settings: %1 is the input, %2 the second value (when one is given) and
''' %Name% the value a variable step stored under Name during the current run.
''' </summary>
Public Class cVariableManager

    Private Shared ReadOnly m_dicVariables As New Dictionary(Of String, String)

    Public Shared Sub ClearVariables()
        SyncLock m_dicVariables
            m_dicVariables.Clear()
        End SyncLock
    End Sub

    Public Shared Sub SetVariable(ByVal sName As String, ByVal sValue As String)
        SyncLock m_dicVariables
            m_dicVariables(sName) = sValue
        End SyncLock
    End Sub

    Public Shared Function ReplaceVariableStrings(ByVal sText As String, Optional ByVal oInput As Object = Nothing, Optional ByVal oSecond As Object = Nothing) As String
        If sText Is Nothing Then Return ""
        SyncLock m_dicVariables
            For Each oVariable As KeyValuePair(Of String, String) In m_dicVariables
                sText = sText.Replace("%" & oVariable.Key & "%", oVariable.Value)
            Next
        End SyncLock
        sText = sText.Replace("%1", ValueText(oInput))
        If oSecond IsNot Nothing Then sText = sText.Replace("%2", ValueText(oSecond))
        Return sText
    End Function

    Private Shared Function ValueText(ByVal oValue As Object) As String
        If oValue Is Nothing Then Return ""
        If TypeOf oValue Is cFSOperation Then Return CType(oValue, cFSOperation).Path
        Return oValue.ToString
    End Function

End Class
