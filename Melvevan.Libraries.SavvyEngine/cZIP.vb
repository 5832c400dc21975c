Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Zips the incoming file, or folder tree, into a .zip and passes the .zip's path on. A Move link
''' removes the source once it is zipped.
''' </summary>
<Serializable()> _
Public Class cZIP
    Inherits cBaseNode

    ''' <summary>
    ''' The incoming value becomes a path through %1, then ZipFileName is resolved with that path as
    ''' its own %1, so the default "%1.zip" turns C:\data\logs into C:\data\logs.zip. A folder is
    ''' zipped whole and a single file becomes a one-entry archive. The source is deleted afterwards
    ''' only when CameThroughMove reports true for the input. The .zip's path is the output the next
    ''' step receives.
    ''' </summary>
    Public Sub New()
        MyBase.New("Zip", Melvevan.Libraries.SavvyEngine.cBaseNode.eImageKeys.Zip)
        m_bAcceptsFSO = True
        m_bCreatesFSO = True
    End Sub

#Region "Process"
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        Dim sSrc As String = cVariableManager.ReplaceVariableStrings("%1", oInput)
        Dim sZip As String = cVariableManager.ReplaceVariableStrings(ZipFileName, sSrc)
        Dim bMove As Boolean = CameThroughMove(oInput)

        ' With OverwriteExisting off, an existing .zip is left in place and both branches below
        ' throw, since CreateFromDirectory and Create mode refuse an existing file.
        If OverwriteExisting AndAlso File.Exists(sZip) Then File.Delete(sZip)

        If Directory.Exists(sSrc) Then
            ' False keeps the folder's own name out of the entries, so they are stored relative to
            ' its contents.
            ZipFile.CreateFromDirectory(sSrc, sZip, CompressionLevel.Optimal, False)
            If bMove Then Directory.Delete(sSrc, True)
        ElseIf File.Exists(sSrc) Then
            Using oArchive As ZipArchive = ZipFile.Open(sZip, ZipArchiveMode.Create)
                oArchive.CreateEntryFromFile(sSrc, Path.GetFileName(sSrc), CompressionLevel.Optimal)
            End Using
            If bMove Then File.Delete(sSrc)
        Else
            ' The output stays unset here and no success is recorded.
            SetTaskError("The Source [" & sSrc & "] does not exist as a file or a folder.")
            Exit Sub
        End If

        oOutput = sZip
        SetTaskSuccess(sSrc, sZip)
    End Sub
#End Region 'Process

#Region "Properties"
    <DisplayName("Zip File Name")>
    <Description("The .zip to create; %1 is the incoming file or folder.")>
    <Editor(GetType(System.Windows.Forms.Design.FileNameEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property ZipFileName As String = "%1.zip"

    <DisplayName("Overwrite Existing")>
    Public Property OverwriteExisting As Boolean = True
#End Region 'Properties

End Class
