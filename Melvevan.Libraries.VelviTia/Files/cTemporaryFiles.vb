Namespace Files

    Public Class cTemporaryFiles

        Private m_sSubFolder As String
        Private m_sTempFolder As String
        Private m_iCacheSize As Integer = 10
        Private m_lstStagingFilesCreated As List(Of String)
        Private m_oRnd As New Random(Now.ToOADate)

        Sub New()
            m_lstStagingFilesCreated = New List(Of String)
            m_sTempFolder = My.Computer.FileSystem.SpecialDirectories.Temp
        End Sub

        ' Number of Temp files that may be tracked before a cleanup deletes them
        Public Property CacheSize() As Integer
            Get
                Return Me.m_iCacheSize
            End Get
            Set(ByVal value As Integer)
                m_iCacheSize = value
            End Set
        End Property

        ' The Temp Files Sub Folder
        Public Property SubFolder() As String
            Get
                Return Me.m_sSubFolder
            End Get
            Set(ByVal value As String)
                m_sSubFolder = value
                m_sTempFolder = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, m_sSubFolder)
                IO.Directory.CreateDirectory(m_sTempFolder)
            End Set
        End Property

        ' The class creates temp files to use in processing a current timestamp
        ' calling CleanUp removes any files that were used in this way to prevent disk becoming full
        ' when you call CleanUp :
        ' If more files than the cache size (default is 10) are tracked, they are all deleted
        Public Sub CleanUp()
            ' the same lock as GetTempFileName, so no file is added while the list is walked
            SyncLock m_lstStagingFilesCreated
                ' is the list larger than the cache size?
                If m_lstStagingFilesCreated.Count > m_iCacheSize Then
                    For Each sTempFileName As String In m_lstStagingFilesCreated
                        Try
                            IO.File.Delete(sTempFileName)
                        Catch ex As Exception
                            ' if cleanup fails continue
                        End Try
                    Next
                    ' any files locked due to being in use, will remain and be deleted as part of the temp files cleanup
                    m_lstStagingFilesCreated.Clear()
                End If
            End SyncLock
        End Sub

        Public Function GetTempFileName() As String
            Dim strTempFile As String = ""
            ' lock to ensure temp file timestamps are always unique
            SyncLock m_lstStagingFilesCreated
                strTempFile = Now.ToOADate & m_oRnd.Next()
                strTempFile = IO.Path.Combine(m_sTempFolder, strTempFile)
                ' keep track of temp files, later we're going to delete the ones that are no longer being used
                m_lstStagingFilesCreated.Add(strTempFile)
            End SyncLock
            ' file answer
            Return strTempFile
        End Function

        Public Function GetTempFileName(ByVal sName As String) As String
            Dim strTempFile As String = ""
            ' lock to ensure temp file timestamps are always unique
            SyncLock m_lstStagingFilesCreated
                strTempFile = IO.Path.Combine(m_sTempFolder, sName)
                ' keep track of temp files, later we're going to delete the ones that are no longer being used
                m_lstStagingFilesCreated.Add(strTempFile)
            End SyncLock
            ' file answer
            Return strTempFile
        End Function

    End Class

End Namespace
