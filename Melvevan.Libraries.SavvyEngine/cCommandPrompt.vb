Imports System.ComponentModel

''' <summary>
''' Runs a command line through the command interpreter that ComSpec names. Exit code 0 is success;
''' the command's standard output is passed on.
''' </summary>
<Serializable()> _
Public Class cCommandPrompt
    Inherits cBaseNode

    Public Sub New()
        MyBase.New("Command Prompt", Melvevan.Libraries.SavvyEngine.cBaseNode.eImageKeys.Command_Prompt)
    End Sub

#Region "Process"
    ''' <summary>
    ''' Resolves Command and WorkingFolder against the input, then runs the command through the
    ''' ComSpec interpreter with "/c" so it exits after that one command. Only exit code 0 counts as
    ''' success.
    ''' </summary>
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        Dim sCommand As String = cVariableManager.ReplaceVariableStrings(Command, oInput)
        Dim oInfo As New ProcessStartInfo(Environment.GetEnvironmentVariable("ComSpec"), "/c " & sCommand)
        Dim sOutput, sErrors As String

        ' An empty WorkingFolder leaves WorkingDirectory empty, so the child starts in this
        ' process's current directory.
        oInfo.WorkingDirectory = cVariableManager.ReplaceVariableStrings(WorkingFolder, oInput)
        ' Shell execute must be off for the standard streams to be redirected.
        oInfo.UseShellExecute = False
        oInfo.CreateNoWindow = True
        oInfo.RedirectStandardOutput = True
        oInfo.RedirectStandardError = True

        Using oProcess As Process = Process.Start(oInfo)
            ' Standard error is read in the background while standard output is read here. Reading
            ' both on one thread in turn could hang once the child fills the error pipe.
            Dim oErrors = oProcess.StandardError.ReadToEndAsync()
            ' Trailing line breaks are stripped, e.g. "done\r\n" becomes "done".
            sOutput = oProcess.StandardOutput.ReadToEnd().TrimEnd(ControlChars.Cr, ControlChars.Lf)
            sErrors = oErrors.Result
            oProcess.WaitForExit()

            ' Standard output is passed on even when the command fails.
            oOutput = sOutput
            If oProcess.ExitCode = 0 Then
                SetTaskSuccess(sCommand, sOutput)
            Else
                ' For example, exit code 2 gives "Process exited with Code : 2 " followed by the
                ' error text.
                SetTaskError(sCommand, "Process exited with Code : " & oProcess.ExitCode & " " & sErrors)
            End If
        End Using
    End Sub
#End Region 'Process

#Region "Properties"
    <DisplayName("Command Line")>
    <Description("The command to run; %1 is the incoming value.")>
    Public Property Command As String = ""

    <DisplayName("Working Folder")>
    <Editor(GetType(System.Windows.Forms.Design.FolderNameEditor), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property WorkingFolder As String = ""
#End Region 'Properties

End Class
