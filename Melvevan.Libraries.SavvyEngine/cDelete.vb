Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Deletes the incoming file or folder (with its contents).
''' </summary>
<Serializable()> _
Public Class cDelete
    Inherits cBaseNode

    Public Sub New()
        MyBase.New("Delete", Melvevan.Libraries.SavvyEngine.cBaseNode.eImageKeys.Delete)
        m_bAcceptsFSO = True
    End Sub

#Region "Process"
    ''' <summary>
    ''' FileName defaults to "%1", the incoming path. A file is checked before a folder; a path that
    ''' is neither fails and sets no output.
    ''' </summary>
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        Dim sPath As String = cVariableManager.ReplaceVariableStrings(FileName, oInput)

        If File.Exists(sPath) Then
            ' Clearing attributes lets a read-only file be deleted, since File.Delete rejects
            ' read-only files.
            File.SetAttributes(sPath, FileAttributes.Normal)
            File.Delete(sPath)
        ElseIf Directory.Exists(sPath) Then
            ' True removes the folder together with everything in it.
            Directory.Delete(sPath, True)
        Else
            SetTaskError("The [" & sPath & "] does not exist as a file or a folder.")
            Exit Sub
        End If

        ' Output is the path just deleted, which no longer exists.
        oOutput = sPath
        SetTaskSuccess("Deleted " & sPath)
    End Sub
#End Region 'Process

#Region "Properties"
    <DisplayName("File Name")>
    <Description("The file or folder to delete; %1 is the incoming one.")>
    Public Property FileName As String = "%1"
#End Region 'Properties

End Class
