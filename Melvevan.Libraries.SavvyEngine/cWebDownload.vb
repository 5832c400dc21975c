Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Downloads a URL to a file and passes the file's path on.
''' </summary>
<Serializable()> _
Public Class cWebDownload
    Inherits cBaseNode

    Public Sub New()
        MyBase.New("Web Download", Melvevan.Libraries.SavvyEngine.cBaseNode.eImageKeys.Web_Download)
        m_bCreatesFSO = True
    End Sub

#Region "Process"
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        Dim sUrl As String = cVariableManager.ReplaceVariableStrings(Url, oInput)
        Dim sFile As String = cVariableManager.ReplaceVariableStrings(FileName, oInput)

        ' An empty File Name keeps the URL's own name, in the temporary folder.
        If sFile = "" Then sFile = Path.Combine(Path.GetTempPath, Path.GetFileName(New Uri(sUrl).LocalPath))
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))

        Using oClient As New Net.WebClient
            oClient.DownloadFile(sUrl, sFile)
        End Using

        oOutput = sFile
        SetTaskSuccess(sUrl, sFile)
    End Sub
#End Region 'Process

#Region "Properties"
    <Description("The address to download; %1 is the incoming value.")>
    Public Property Url As String = ""

    <DisplayName("File Name")>
    <Description("Where to save the download; empty keeps its name in the temporary folder.")>
    <Editor(GetType(System.Windows.Forms.Design.FileNameEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property FileName As String = ""
#End Region 'Properties

End Class
