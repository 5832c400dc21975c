' Blocks a step until a file system change matching Folder, Mask, Recurse and ChangeType is seen,
' or until TimeOut milliseconds pass. On a change, the output is the full path of the changed
' item; on timeout, the task fails. The Folder and ChangeType setters keep the display text in
' step.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.IO

<Serializable()> _
Public Class cFileSystemEvent
    Inherits cBaseNode

#Region "Constructor"


    Public Sub New()
        MyBase.New("File System Event", Melvevan.Libraries.SavvyEngine.cBaseNode.eImageKeys.File_System_Event)
    End Sub


#End Region 'Constructor

#Region "Process"

    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)

        ' A fresh watcher is made per run and disposed after the wait. WaitForChanged is
        ' synchronous, so the executing thread blocks for up to m_iTimeOut ms.
        Dim fsw As New FileSystemWatcher

        fsw.Path = m_sFolder
        fsw.Filter = m_sMask
        fsw.IncludeSubdirectories = m_bRecurse

        Dim result As WaitForChangedResult = fsw.WaitForChanged(m_eChangeType, m_iTimeOut)
        fsw.Dispose()

        If result.TimedOut Then
            SetTaskError("Time Out")
        Else
            ' result.Name is relative to the watched folder and may include a subfolder when
            ' recursing, e.g. "C:\in" and "sub\a.txt" give "C:\in\sub\a.txt".
            oOutput = Path.Combine(m_sFolder, result.Name)
            SetTaskSuccess(oOutput.ToString(), result.ChangeType.ToString())
        End If

    End Sub

#End Region 'Process

#Region "Properties"
    <Editor(GetType(FolderNameEditor), GetType(UITypeEditor))>
    Public Property Folder As String
        Get
            Return m_sFolder
        End Get
        Set(ByVal value As String)

            m_sFolder = value
            SetDisplayText()
        End Set
    End Property
    Private m_sFolder As String

    ''' <summary>
    ''' For example, "C:\data\in" with All gives "in (All)". A root such as "C:\" has an empty file
    ''' name, so the full path is shown. An empty folder leaves the text unchanged.
    ''' </summary>
    Private Sub SetDisplayText()
        If m_sFolder <> "" Then
            Dim s As String = IO.Path.GetFileName(m_sFolder)
            If s = "" Then
                s = m_sFolder
            End If
            DisplayText = s & " (" & m_eChangeType.ToString & ")"
        End If
    End Sub

    Public Property Mask As String
        Get
            Return m_sMask
        End Get
        Set(ByVal value As String)
            m_sMask = value
        End Set
    End Property
    Private m_sMask As String = "*.*"
    Public Property Recurse As Boolean
        Get
            Return m_bRecurse
        End Get
        Set(ByVal value As Boolean)
            m_bRecurse = value
        End Set
    End Property
    Private m_bRecurse As Boolean = True

    Public Property TimeOut As Integer
        Get
            Return m_iTimeOut
        End Get
        Set(ByVal value As Integer)
            m_iTimeOut = value
        End Set
    End Property
    ''' <summary>
    ''' The value is in milliseconds, so the default waits ten seconds; -1 makes WaitForChanged wait
    ''' indefinitely.
    ''' </summary>
    Private m_iTimeOut As Integer = 10000

    Public Property ChangeType As System.IO.WatcherChangeTypes
        Get
            Return m_eChangeType
        End Get
        Set(ByVal value As System.IO.WatcherChangeTypes)
            m_eChangeType = value
            SetDisplayText()
        End Set
    End Property
    Private m_eChangeType As WatcherChangeTypes = WatcherChangeTypes.All

#End Region 'Properties

End Class
