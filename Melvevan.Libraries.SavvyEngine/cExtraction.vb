Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Unpacks the incoming .zip into a folder and passes the folder on. A Move link removes the .zip
''' once it is unpacked.
''' </summary>
<Serializable()> _
Public Class cExtraction
    Inherits cBaseNode

    Public Sub New()
        MyBase.New("Extraction", Melvevan.Libraries.SavvyEngine.cBaseNode.eImageKeys.Extraction)
        m_bAcceptsFSO = True
        m_bCreatesFSO = True
    End Sub

#Region "Process"
    ''' <summary>
    ''' Checks the .zip exists, picks the destination, writes each entry under it, then removes the
    ''' .zip for a Move link.
    ''' </summary>
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        Dim sZip As String = cVariableManager.ReplaceVariableStrings("%1", oInput)
        ' Folder is resolved against the zip path string rather than the raw input.
        Dim sDest As String = cVariableManager.ReplaceVariableStrings(Folder, sZip)

        ' A missing .zip fails and sets no output.
        If File.Exists(sZip) = False Then
            SetTaskError("The zip file [" & sZip & "] does not exist.")
            Exit Sub
        End If

        ' An empty Folder unpacks beside the .zip, into a folder named after it.
        If sDest = "" Then sDest = Path.Combine(Path.GetDirectoryName(sZip), Path.GetFileNameWithoutExtension(sZip))

        Using oArchive As ZipArchive = ZipFile.OpenRead(sZip)
            For Each oEntry As ZipArchiveEntry In oArchive.Entries
                ' Entry names use "/" separators, e.g. dest "C:\out" and entry "a/b.txt" give
                ' "C:\out\a/b.txt", which Windows accepts.
                Dim sFile As String = Path.Combine(sDest, oEntry.FullName.Replace("\", "/"))
                ' Names ending in "/" are folder entries, so empty folders in the archive are
                ' recreated too.
                If oEntry.FullName.EndsWith("/") Then
                    Directory.CreateDirectory(sFile)
                Else
                    ' ExtractToFile needs the parent folder to exist.
                    Directory.CreateDirectory(Path.GetDirectoryName(sFile))
                    ' With OverwriteExisting off, an existing file makes this throw. Entries
                    ' already written stay on disk.
                    oEntry.ExtractToFile(sFile, OverwriteExisting)
                End If
            Next
        End Using
        ' The .zip is deleted only after Using has closed the archive, since an open handle would
        ' block the delete.
        If CameThroughMove(oInput) Then File.Delete(sZip)

        ' Output is the destination folder, not the list of extracted files.
        oOutput = sDest
        SetTaskSuccess(sZip, sDest)
    End Sub
#End Region 'Process

#Region "Properties"
    <Description("The folder to unpack into; empty unpacks beside the .zip into a folder of its name.")>
    <Editor(GetType(System.Windows.Forms.Design.FolderNameEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Folder As String = ""

    <DisplayName("Overwrite Existing")>
    Public Property OverwriteExisting As Boolean = True
#End Region 'Properties

End Class
