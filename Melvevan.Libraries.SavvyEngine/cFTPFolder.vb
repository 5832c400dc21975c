Imports System.ComponentModel

''' <summary>
''' Uploads a file, or a whole folder tree, to Server under DefaultPath, creating remote folders as
''' needed. Input that is not a file operation does nothing.
''' </summary>
<Serializable()> _
Public Class cFTPFolder
    Inherits cBaseNode
    Public Sub New()
        MyBase.New("FTP", Melvevan.Libraries.SavvyEngine.cBaseNode.eImageKeys.FTP)
        m_bAcceptsFSO = True
        ' Remote folders known to exist. This persists across executions of this node so later
        ' uploads skip server checks.
        m_lstValidatedFolders = New List(Of String)
    End Sub

    Private m_lstValidatedFolders As List(Of String)
    Private m_bSrcIsFolder As Boolean

    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)

        Dim iUploaded As Integer

        If TypeOf oInput Is cFSOperation Then

            Dim objOp As cFSOperation = oInput

            If IO.File.Exists(objOp.Path) Then

                ' Root is the file's own folder, so the file lands directly in DefaultPath, whatever
                ' an earlier folder upload of this node set.
                m_bSrcIsFolder = False
                OperateOnFile(objOp.Path, objOp.Move)
                oOutput = objOp.Path
                SetTaskSuccess(objOp.Path)

            ElseIf IO.Directory.Exists(objOp.Path) Then

                '   NOTE: Recursive operation is only allowed if oInput is a FOLDER
                m_bSrcIsFolder = True
                ' The source folder is the root, so each file keeps its path relative to it on the
                ' server.
                OperateOnFiles(objOp.Path, Filter, objOp.Move, objOp.Path, iUploaded)
                oOutput = objOp.Path
                SetTaskSuccess(objOp.Path, iUploaded & " files Uploaded")

            Else
                SetTaskError("The Source [" & objOp.Path & "] does not exist as a file or a folder.")
            End If
        End If

    End Sub

    Private Sub OperateOnFile(ByVal sSrcFileName As String, ByVal bMove As Boolean)

        Try
            SetTaskProgress(sSrcFileName, 0)
            '   now which way are we going with this?  try regular FTP method
            PerformStreamedUpload(sSrcFileName, IO.Path.GetDirectoryName(sSrcFileName), bMove)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub OperateOnFiles(ByVal sPath As String,
                                            ByVal sMask As String, ByVal bMove As Boolean, ByVal sRoot As String, ByRef iFilesUploaded As Integer)

        Dim fi As IO.FileInfo
        Dim lstFilesToCopy As New List(Of String)
        ' e.g. "Uploading a.txt [3 of 10]".
        Dim sTaskMsg As String = "Uploading {0} [{1} of {2}]"

        ' The full list is gathered first so the total count is known for progress.
        GatherFiles(sPath, sMask, lstFilesToCopy)

        '   Iterate through the files we found and upload them one by one.
        For i As Integer = 0 To lstFilesToCopy.Count - 1

            ' Abort is checked between files. Files already uploaded, or moved, stay that way.
            If Aborted Then
                Return
            End If

            fi = New IO.FileInfo(lstFilesToCopy(i))
            SetTaskProgress(String.Format(sTaskMsg, fi.Name, i + 1, lstFilesToCopy.Count), 0)

            '   if the copy/move op worked, then increment our file counter.
            If PerformStreamedUpload(fi.FullName, sRoot, bMove) Then
                ' Only uploads where Upload returned True are counted.
                iFilesUploaded = iFilesUploaded + 1
            End If

        Next

    End Sub

    ''' <summary>
    ''' Depth-first: files in subfolders are added before those of sPath itself.
    ''' </summary>
    Private Sub GatherFiles(sPath As String, sMask As String, lstFiles As List(Of String))

        For Each sDir As String In IO.Directory.GetDirectories(sPath)
            GatherFiles(sDir, sMask, lstFiles)
        Next

        lstFiles.AddRange(IO.Directory.GetFiles(sPath, sMask))

    End Sub

    ''' <summary>
    ''' Unpacks a (source file, root, move) tuple passed as a single object.
    ''' </summary>
    Private Function PerformStreamedUpload(ByVal oData As Object) As Boolean
        Dim tpl As Tuple(Of String, String, Boolean)

        tpl = oData

        Return PerformStreamedUpload(tpl.Item1, tpl.Item2, tpl.Item3)

    End Function

    Private Function PerformStreamedUpload(sSourceFile As String, sRoot As String, bMove As Boolean) As Boolean

        Dim buffer(BUFFERSIZE - 1) As Byte
        Dim lstPieces As New List(Of String)

        '   1) build the file name for the destination FTP procesing
        Dim client As New Utilities.FTP.FTPclient(_Server & ":" & Port, _UserName, _Password)
        ' DefaultPath gets a leading slash and loses trailing ones, e.g. "out/" becomes "/out".
        ' TrimEnd turns "/" into "", so files then go under the server root.
        Dim sFolderName As String = _DefaultPath

        '   all path names start and end in forward slashes.
        If sFolderName.StartsWith("/") = False Then
            sFolderName = "/" & _DefaultPath
        End If

        If sFolderName.EndsWith("/") Then
            sFolderName = sFolderName.TrimEnd("/")
        End If

        ' Trimming the root makes the relative folder start with "\".
        If sRoot.EndsWith("\") Then
            sRoot = sRoot.TrimEnd("\")
        End If

        '   build up the full path name
        Dim sTargetFile As String = System.IO.Path.GetFileName(sSourceFile)
        Dim sFolder As String = System.IO.Path.GetDirectoryName(sSourceFile)
        ' e.g. source "C:\data\sub\a.txt" and root "C:\data" give "\sub".
        sFolder = sFolder.Replace(sRoot, "")

        '   IF we are doing a dir upload, then check to see if we are including the root
        '   folder in our path
        If m_bSrcIsFolder AndAlso KeepSourceFolderName Then
            ' Prefixes the source folder's own name, e.g. "\sub" becomes "/data\sub".
            sFolder = "/" & System.IO.Path.GetFileName(sRoot) & sFolder
        End If

        '   remove the full folder path from the root and append the default path.
        sFolder = sFolderName & sFolder

        '   For the FTP server we need forward slashes
        sFolder = sFolder.Replace("\", "/")

        If sFolder.StartsWith("/") = False Then
            sFolder = "/" & sFolder
        End If

        ' Final form, e.g. DefaultPath "out" gives "/out/data/sub/".
        If sFolder.EndsWith("/") = False Then
            sFolder = sFolder & "/"
        End If


        '   Validate the target folder structure.  If it does not exist, it is created.
        '   if the folder structure already exists, this step does nothing.
        ValidateFolder(client, sFolder)


        Try

            '   The client gets real now.  Let's do an upload!

            If client.Upload(sSourceFile, OverwriteExisting, sFolder & sTargetFile, AddressOf progressHandler) Then

                ' The local file is deleted only after Upload reports success.
                If bMove Then
                    IO.File.Delete(sSourceFile)
                End If

                Return True

            End If

        Catch ex As Exception

            '   If we failed for whatever reason, then throw an exception.  Our super
            '   smart cFSNode will handle processing the downline nodes according to their
            '   flags.
            Throw New Exception("Unable to upload " & sTargetFile & " to " & sFolder, ex)


        End Try


    End Function

    ''' <summary>
    ''' Checks each prefix in turn, e.g. "/out/data/" checks "/out/" then "/out/data/", creating any
    ''' that are missing. Cached prefixes end in "/", matching sDest.
    ''' </summary>
    Private Function ValidateFolder(ByVal ftp As Utilities.FTP.FTPclient, sDest As String) As Boolean

        '   First : does this folder already exist?
        If m_lstValidatedFolders.Contains(sDest) = False Then

            Dim lstComponents As String()
            Dim sPathComponent As String
            Dim sTestPath As String = ""
            Dim sErrorMessage As String = ""

            lstComponents = sDest.Split("/")

            For Each sPathComponent In lstComponents

                If sPathComponent <> "" Then

                    If sTestPath = "" Then
                        sTestPath = "/"
                    End If

                    sTestPath = sTestPath & sPathComponent & "/"

                    If m_lstValidatedFolders.Contains(sTestPath) = False Then

                        '   We didn't create the folder this thread, so it might
                        '   exist already.  Check for that
                        If ftp.FtpDirectoryExists(sTestPath) = False Then

                            If ftp.FtpCreateDirectory(sTestPath, sErrorMessage) Then
                                SetTaskStatus(eNodeStatus.ensProcessing, "Created FTP Folder", sTestPath)
                                m_lstValidatedFolders.Add(sTestPath)
                            Else
                                ' A folder that cannot be created stops this upload with an
                                ' exception.
                                Throw New ApplicationException("Unable to change to " & sTestPath & ". " & sErrorMessage)
                            End If

                        Else

                            '   add this to the validated list for future uploads
                            m_lstValidatedFolders.Add(sTestPath)

                        End If

                    End If

                End If

            Next

            '   Validated the directory.
            '   Return the client to the default path.

            ftp.CurrentDirectory = "/"
            Return True

        End If

    End Function

    Private Sub progressHandler(lBytesProcessed As Long, lTotalBytes As Long, ByRef bAbort As Boolean)

        ' Percent done, e.g. 512 of 2048 bytes gives 25.
        SetTaskProgress((lBytesProcessed / lTotalBytes) * 100)

        ' Lets the client stop mid-transfer when the task is aborted.
        bAbort = Aborted

    End Sub

#Region "Properties"

    Public Property Server As String
    <DisplayName("Default Path")>
    Public Property DefaultPath As String = "/"
    <DisplayName("User Name")>
    Public Property UserName As String
    Public Property Password As String
    Public Property Port As Integer = 21
    Public Property Filter As String = "*.*"
    <DisplayName("Keep Source Folder Name")>
    Public Property KeepSourceFolderName As Boolean
    <DisplayName("Overwrite Existing")>
    Public Property OverwriteExisting As Boolean = True

#End Region 'Properties

#Region "Constants"

    <NonSerialized()>
    Private Const BUFFERSIZE As Long = 2048

#End Region 'Constants

End Class
