' Drives a file step in a node chain. When the input is a cFSOperation, the source file is copied
' or moved to FileName after variable substitution, using a Volume Shadow Copy helper when the
' source cannot be opened normally. Any other input is treated as a value that FileName is
' resolved against, and the resolved path is passed on as output. InitializeNode seeds FileName
' and the display text, and DefineActions adds two user actions.
Imports System.ComponentModel
Imports System.IO
Imports Melvevan.Libraries.MelvevanVSS
Imports Melvevan.Libraries.VelviTia.Files

<Serializable()> _
Public Class cFileNode
    Inherits cBaseNode

    Public Sub New()
        MyBase.New("File", Melvevan.Libraries.SavvyEngine.cBaseNode.eImageKeys.File)
        m_bAcceptsFSO = True
        m_bCreatesFSO = True
    End Sub

#Region "Node Actions"

    Protected Overrides Sub DefineActions()

        '   add the specific actions for this class
        m_lstActions.Add(New cNodeAction("Open File", AddressOf OpenFile))
        m_lstActions.Add(New cNodeAction("Browse containing Folder", AddressOf OpenContainingFolder))

    End Sub

    Private Sub OpenFile(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Process.Start(FileName)

        Catch ex As Exception

            ' Launch failures are shown to the user and swallowed rather than rethrown, so the
            ' action never propagates an exception.
            MsgBox("The follow error occured : " & vbCrLf & vbCrLf & ex.Message, vbExclamation, "Error")

        End Try


    End Sub

    Private Sub OpenContainingFolder(ByVal sender As Object, ByVal e As EventArgs)
        ' The /select switch opens Explorer with the file highlighted. The quotes keep paths
        ' containing spaces as one argument.
        Dim str As String = String.Format("/select, ""{0}""", Me.FileName)
        System.Diagnostics.Process.Start("explorer.exe", str)
    End Sub

#End Region 'Node Actions

    Public Overrides Sub InitializeNode(ByVal sDefaultValue As String, ByVal iNodeCount As Integer)

        FileName = sDefaultValue

        ' An empty default gives a numbered name, e.g. iNodeCount 3 gives "File 3"; otherwise only
        ' the file name part of the path is shown.
        If sDefaultValue = "" Then
            DisplayText = "File " & iNodeCount
        Else
            DisplayText = IO.Path.GetFileName(sDefaultValue)
        End If

    End Sub

#Region "Process"
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        If TypeOf oInput Is cFSOperation Then
            Dim clsOp As cFSOperation = oInput
            Dim sSrc As String = clsOp.Path
            ' When the resolved destination equals the source, the whole block is skipped: nothing
            ' is copied, no success or error is reported, and oOutput is left unset.
            Dim sDest As String = cVariableManager.ReplaceVariableStrings(FileName, clsOp.Path)
            If IO.File.Exists(clsOp.Path) Then
                If sDest <> sSrc Then
                    ' The destination folder is created first; CreateDirectory does nothing if it
                    ' already exists.
                    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sDest))
                    If clsOp.Move Then
                        ' File.Move throws when the target exists, so an existing destination is
                        ' removed only when OverwriteExisting is on; otherwise the move fails with
                        ' an exception.
                        If (OverwriteExisting AndAlso IO.File.Exists(sDest)) Then
                            IO.File.Delete(sDest)
                        End If
                        IO.File.Move(sSrc, sDest)
                    Else

                        ' Files that cannot be opened normally are copied from a shadow copy of
                        ' the source's volume. A False result is raised as an exception instead of
                        ' being reported as a task error.
                        If FileHelpers.CanOpenFileNormaly(sSrc) = False Then
                            Using objVSS As New cVSSHelper(Path.GetPathRoot(sSrc))
                                SetTaskStatus(eNodeStatus.ensProcessing, "Using Volume Shadow Copy to copy : " & sSrc)
                                If objVSS.CopyFile(sSrc, sDest) = False Then
                                    Throw New ApplicationException("Could not initialize VSS")
                                End If
                            End Using
                        Else
                            ' With OverwriteExisting off, Copy throws if the destination already
                            ' exists.
                            IO.File.Copy(sSrc, sDest, OverwriteExisting)
                        End If

                    End If

                    oOutput = sDest

                    ' Success is judged only by the destination existing after the operation.
                    If IO.File.Exists(sDest) Then
                        SetTaskSuccess(sSrc, sDest)
                    Else
                        SetTaskError(sSrc, sDest)
                    End If
                End If
            Else
                SetTaskError("The Source file [" & sSrc & "] does not exist.")
            End If

        Else

            '   we have a straight map to a file path.  If it does apply the file override, then check to be sure the file
            '   is in fact there.
            Dim sFile As String = cVariableManager.ReplaceVariableStrings(FileName, oInput)

            oOutput = sFile
            ' The non-short-circuit And evaluates both sides. The error is raised only when
            ' FileMustExist is set and the file is missing, and oOutput is already set either way.
            If FileMustExist And IO.File.Exists(sFile) = False Then
                SetTaskError("Expecting File to exist, but it did not.", sFile)
            Else
                SetTaskSuccess(sFile)
            End If
        End If
    End Sub

#End Region 'Process

#Region "Properties"

    <DisplayName("File Name")>
    <Editor(GetType(System.Windows.Forms.Design.FileNameEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property FileName As String = "%1"

    <DisplayName("Overwrite Existing")>
    Public Property OverwriteExisting As Boolean = True

    <DisplayName("File Must Exist")>
    Public Property FileMustExist As Boolean = False

#End Region 'Properties

End Class
