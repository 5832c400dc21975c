' Flow node that starts an external program and reports how the run ended. InternalExecute builds
' the argument string from Parameters and the node input, starts the program through the shell in
' WorkingFolder, optionally waits for it to exit, and maps the exit code to success or failure.
' Setting Application also resets WorkingFolder and the display text, so the order in which these
' are assigned matters. DefineActions adds two context-menu actions: one opens the program and one
' shows it in Explorer.
Imports System.IO

<Serializable()> _
Public Class cLaunch
    Inherits cBaseNode

#Region "Member Vars"
    Private m_sApplication As String
    Private m_sWorkingFolder As String
    Private m_sParams As String = "%1"
    Private m_bWait As Boolean = True
#End Region

#Region "Properties"
    <System.ComponentModel.Editor(GetType(System.Windows.Forms.Design.FileNameEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Application() As String
        Get
            Return m_sApplication
        End Get
        Set(ByVal Value As String)
            m_sApplication = Value
            ' Overwrites any WorkingFolder already set with the program's own directory, so
            ' WorkingFolder must be assigned after Application to keep a different folder.
            m_sWorkingFolder = Path.GetDirectoryName(m_sApplication)
            DisplayText = Path.GetFileName(m_sApplication)
        End Set
    End Property
    <System.ComponentModel.Editor(GetType(System.Windows.Forms.Design.FolderNameEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property WorkingFolder() As String
        Get
            Return m_sWorkingFolder
        End Get
        Set(ByVal Value As String)
            m_sWorkingFolder = Value
        End Set
    End Property
    Public Property Parameters() As String
        Get
            Return m_sParams
        End Get
        Set(ByVal Value As String)
            m_sParams = Value
        End Set
    End Property
    Public Property WaitForExit() As Boolean
        Get
            Return m_bWait
        End Get
        Set(ByVal Value As Boolean)
            m_bWait = Value
        End Set
    End Property
#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New("Launch Application", 22)
    End Sub
#End Region

#Region "Public Methods"
    Protected Overrides Sub DefineActions()
        m_lstActions.Add(New cNodeAction("Launch Application", New EventHandler(AddressOf LaunchFile)))
        m_lstActions.Add(New cNodeAction("Browse containing Folder", New EventHandler(AddressOf OpenContainingFolder)))
    End Sub
#End Region

#Region "Private Methods"
    Private Sub LaunchFile(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Starts the program without Parameters or WorkingFolder, and shows any error in a
            ' message box instead of raising it.
            Process.Start(m_sApplication)
        Catch ex As Exception
            MsgBox("The follow error occured : " & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub
    Private Sub OpenContainingFolder(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Explorer's /select switch opens the containing folder with the file highlighted. The
        ' quotes keep a path with spaces together as one argument.
        Dim sArgs As String = String.Format("/select, ""{0}""", m_sApplication)
        Process.Start("explorer.exe", sArgs)
    End Sub
#End Region

#Region "Template Methods"
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        Dim oProcess As Process
        Dim oInfo As ProcessStartInfo
        Dim sParams As String = ""

        oInfo = New ProcessStartInfo()
        sParams = cVariableManager.ReplaceVariableStrings(m_sParams, oInput, Nothing)

        oInfo.FileName = m_sApplication
        ' Shell execute lets Application be a document as well as an executable. In that mode
        ' Process.Start may return Nothing when no new process is created, and the checks below
        ' handle that case.
        oInfo.UseShellExecute = True
        oInfo.WorkingDirectory = m_sWorkingFolder
        oInfo.Arguments = sParams

        oProcess = Process.Start(oInfo)

        ' Polls every 100 ms with no timeout, so the processing thread stays blocked until the
        ' program exits.
        If m_bWait = True AndAlso IsNothing(oProcess) = False Then
            Do Until oProcess.HasExited = True
                System.Threading.Thread.Sleep(100)
            Loop
        End If

        If IsNothing(oProcess) = True Then
            SetTaskError(sParams, "Process was Nothing")
            Exit Sub
        End If

        ' A process that has exited succeeds only with exit code 0; code 3, for example, reports
        ' "Process exited with Code : 3". A process still running when WaitForExit is False counts
        ' as success.
        If oProcess.HasExited = True Then
            If oProcess.ExitCode = 0 Then
                SetTaskSuccess(sParams, "")
            Else
                SetTaskError(sParams, "Process exited with Code : " & oProcess.ExitCode)
            End If
        Else
            SetTaskSuccess(sParams, "")
        End If
        oProcess.Dispose()

    End Sub
#End Region

End Class
