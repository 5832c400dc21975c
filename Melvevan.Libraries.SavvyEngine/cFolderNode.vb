Imports System.ComponentModel
Imports System.IO
Imports Melvevan.Libraries.MelvevanVSS
Imports Melvevan.Libraries.VelviTia.Files

''' <summary>
''' Folder node. When fed a file operation it copies or moves that file or folder tree into Folder.
''' Otherwise it passes its own resolved path downstream.
''' </summary>
<Serializable()> _
Public Class cFolderNode
    Inherits cBaseNode

    Public Sub New()
        MyBase.New("Folder", Melvevan.Libraries.SavvyEngine.cBaseNode.eImageKeys.Folder_Closed)
        m_bAcceptsFSO = True
        m_bCreatesFSO = True
    End Sub

#Region "Initialization"
    ''' <summary>
    ''' An empty default gives a numbered label, e.g. node count 3 gives "Folder 3". Otherwise the
    ''' last path segment is used, e.g. "C:\Data\Out" gives "Out".
    ''' </summary>
    Public Overrides Sub InitializeNode(ByVal sDefaultValue As String, ByVal iNodeCount As Integer)
        Folder = sDefaultValue
        If sDefaultValue = "" Then
            DisplayText = "Folder " & iNodeCount
        Else
            DisplayText = IO.Path.GetFileName(sDefaultValue)
        End If
    End Sub

#End Region 'Initialization

#Region "Node Actions"

    Protected Overrides Sub DefineActions()

        '   add the specific actions for this class
        m_lstActions.Add(New cNodeAction("Browse Folder", AddressOf BrowseFolder))

    End Sub

    Private Sub BrowseFolder(ByVal sender As Object, ByVal e As EventArgs)
        ' Folder is used raw here, not variable-resolved, so a path still holding variable tokens
        ' will not exist and nothing opens.
        If IO.Directory.Exists(Folder) Then
            System.Diagnostics.Process.Start(Folder)
        End If
    End Sub

#End Region 'Node Actions

#Region "Operation"
    ''' <summary>
    ''' Internal execution engine.  If oInput is a file operation, the file or folder it names is
    ''' copied or moved into the folder stored in Folder.  Otherwise we return the stored path.
    ''' </summary>
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)

        If TypeOf oInput Is cFSOperation Then

            Dim clsFile As cFSOperation = oInput
            Dim sSrc As String = clsFile.Path
            ' The destination is resolved against the incoming operation, so variable tokens in
            ' Folder can depend on the input.
            Dim sDest As String = cVariableManager.ReplaceVariableStrings(Folder, oInput)

            If IO.File.Exists(clsFile.Path) Then

                '   Input is a file.  Treat this differently from input being a Folder.
                OperateOnFile(sDest, sSrc, clsFile.Move)
                ' Output is the destination folder, not the full path of the copied file.
                oOutput = sDest
                SetTaskSuccess(sSrc, sDest)

            ElseIf IO.Directory.Exists(clsFile.Path) Then

                '   NOTE: Recursive operation is only allowed if oInput is a FOLDER
                OperateOnFiles(sDest, sSrc, Filter, clsFile.Move, clsFile.Path)
                ' The source folder is passed as both start path and root, so its tree is mirrored
                ' under sDest.
                oOutput = sDest
                SetTaskSuccess(sSrc, sDest)

            Else
                SetTaskError("The Source [" & sSrc & "] does not exist as a file or a folder.")
            End If
        Else

            '   Input came from user defined source.  oInput is in fact the path to the folder
            '   in question.  Deal with it.
            Dim sSrc As String = cVariableManager.ReplaceVariableStrings(Folder, oInput)

            ' With FolderMustExist off, a missing folder still counts as success and its path is
            ' passed on.
            If m_bFolderMustExist And (IO.Directory.Exists(sSrc) = False) Then
                SetTaskError("Expecting " & sSrc & " to exist, but it does not.")
            Else
                SetTaskSuccess(sSrc)
            End If


            ' Output is set even when the existence check fails.
            oOutput = sSrc
        End If

    End Sub

    ''' <summary>
    ''' The file keeps its name in the destination folder, e.g. "C:\in\a.txt" into "D:\out" becomes
    ''' "D:\out\a.txt".
    ''' </summary>
    Private Sub OperateOnFile(ByVal sDestFolder As String, ByVal sSrcFileName As String, ByVal bMove As Boolean)

        Try

            Dim fiSrc As New FileInfo(sSrcFileName)

            Dim sFileName As String = sDestFolder & "\" & fiSrc.Name

            ' Clearing attributes first lets a read-only target be deleted; File.Delete rejects
            ' read-only files.
            If m_bOverwriteExisting AndAlso IO.File.Exists(sFileName) Then
                IO.File.SetAttributes(sFileName, FileAttributes.Normal)
                IO.File.Delete(sFileName)
            End If

            ' File.Move and File.Copy need the target folder to exist.
            If IO.Directory.Exists(sDestFolder) = False Then
                IO.Directory.CreateDirectory(sDestFolder)
            End If

            ' With OverwriteExisting off and the target present, File.Move throws.
            If bMove Then

                '   Overwriting may have been set to FALSE.
                If OverwriteExisting Then
                    If IO.File.Exists(sFileName) Then
                        IO.File.Delete(sFileName)
                    End If
                End If

                IO.File.Move(sSrcFileName, sFileName)

            Else

                '   Can we just grab the file?  Or does it need the VSS monster
                If FileHelpers.CanOpenFileNormaly(sSrcFileName) = False Then
                    ' The shadow copy is taken on the source's volume root, e.g. "C:\", and only
                    ' for files that cannot be opened normally.
                    Using objVSS As New cVSSHelper(IO.Path.GetPathRoot(sSrcFileName))
                        Try
                            SetTaskStatus(eNodeStatus.ensProcessing, "Using Volume Shadow Copy to copy : " & sSrcFileName)
                            If objVSS.CopyFile(sSrcFileName, sFileName) = False Then
                                Throw New ApplicationException("Could not initialize VSS")
                            End If
                        Catch ex As Exception
                            SetTaskStatus(eNodeStatus.ensFailure, ex.Message)
                            ' Nothing was copied, so the step fails.
                            Throw
                        End Try
                    End Using
                Else
                    ' With OverwriteExisting off, an existing target makes File.Copy throw.
                    IO.File.Copy(sSrcFileName, sFileName, OverwriteExisting)
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first: with Recursive on, subfolders are walked before the files of sPath. sMask filters file
    ''' names only, never folder names.
    ''' </summary>
    Private Sub OperateOnFiles(ByVal sDestPath As String, ByVal sPath As String,
                               ByVal sMask As String, ByVal bMove As Boolean, ByVal sRoot As String)

        '   recurse into child folders
        If m_bRecursive Then
            For Each sSub As String In Directory.GetDirectories(sPath)
                OperateOnFiles(sDestPath, sSub, sMask, bMove, sRoot)
            Next
        End If

        '   Copy/Move files in sPath to our folder

        For Each sFile As String In Directory.GetFiles(sPath, sMask)

            Dim fiSrc As New FileInfo(sFile)
            ' Maps the source folder onto the destination by swapping the root prefix. For
            ' example, root "C:\src" (or "C:\src\"), dest "D:\out" and file "C:\src\a\b.txt" give
            ' "D:\out\a\b.txt".
            Dim sFileName As String = fiSrc.DirectoryName.Replace(sRoot.TrimEnd("\"c, "/"c), sDestPath) & "\" & fiSrc.Name


            If (m_bOverwriteExisting) AndAlso (IO.File.Exists(sFileName)) Then
                IO.File.SetAttributes(sFileName, FileAttributes.Normal)
                IO.File.Delete(sFileName)
            End If

            ' Creates the mirrored subfolder before the first file lands in it.
            If IO.Directory.Exists(IO.Path.GetDirectoryName(sFileName)) = False Then
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sFileName))
            End If

            If bMove Then
                IO.File.Move(sFile, sFileName)
            Else
                ' No overwrite flag here. An existing target was already deleted above when
                ' overwriting is on; otherwise it throws.
                IO.File.Copy(sFile, sFileName)
            End If
        Next
    End Sub

#End Region 'Operation

#Region "Properties"

    ''' <summary>
    ''' Gets or sets the current folder path.
    ''' </summary>
    <Editor(GetType(System.Windows.Forms.Design.FolderNameEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Folder As String
        Get
            Return m_sFolder
        End Get
        Set(value As String)
            m_sFolder = value
            ' A trailing backslash gives an empty label, since GetFileName("C:\Data\") is "".
            SetDisplayText(IO.Path.GetFileName(m_sFolder))
        End Set
    End Property
    Private m_sFolder As String

    ''' <summary>
    ''' Gets or sets an include filter used to dertermine the files in the folder that
    ''' we are going to collect and manipulate.
    ''' </summary>
    Public Property Filter As String
        Get
            Return m_sIncludedFilter
        End Get
        Set(ByVal value As String)
            m_sIncludedFilter = value
        End Set
    End Property
    ''' <summary>
    ''' The default "*.*" matches every file.
    ''' </summary>
    Private m_sIncludedFilter As String = "*.*"

    ''' <summary>
    ''' An exclude filter used to filter out files that we do not wish to work
    ''' in the directory
    ''' </summary>
    Private m_sExcludedFilter As String = ""


    ''' <summary>
    ''' Gets or sets the value that indicates that subfolders should be checked as well for the files.
    ''' </summary>
    Public Property Recursive As Boolean
        Get
            Return m_bRecursive
        End Get
        Set(ByVal value As Boolean)
            m_bRecursive = value
        End Set
    End Property
    Private m_bRecursive As Boolean = True

    ''' <summary>
    ''' Gets or sets a flag to indicate that existing files should be overwriten when performing a copy or move.
    ''' </summary>
    Public Property OverwriteExisting As Boolean
        Get
            Return m_bOverwriteExisting
        End Get
        Set(ByVal value As Boolean)
            m_bOverwriteExisting = value
        End Set
    End Property
    Private m_bOverwriteExisting As Boolean = True
    ''' <summary>
    ''' Only checked when the node is not fed a file operation.
    ''' </summary>
    Public Property FolderMustExist As Boolean
        Get
            Return m_bFolderMustExist
        End Get
        Set(ByVal value As Boolean)
            m_bFolderMustExist = value
        End Set
    End Property
    Private m_bFolderMustExist As Boolean = False


#End Region 'Properties

End Class
