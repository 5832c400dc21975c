Imports System.ComponentModel
Imports Melvevan.Libraries.VelviTia

''' <summary>
''' Sends a mail, with the incoming file attached when there is one, and passes the input on. A
''' Move link removes the attached file once the mail is sent.
''' </summary>
<Serializable()> _
Public Class cEmail
    Inherits cBaseNode

    Public Sub New()
        MyBase.New("Email", Melvevan.Libraries.SavvyEngine.cBaseNode.eImageKeys.Email)
        m_bAcceptsFSO = True
    End Sub

#Region "Process"
    Protected Overrides Sub InternalExecute(ByVal oInput As Object, ByRef oOutput As Object)
        ' Only an incoming value that names an existing file is attached; anything else sends the
        ' mail without an attachment.
        Dim sAttachment As String = cVariableManager.ReplaceVariableStrings("%1", oInput)
        If IO.File.Exists(sAttachment) = False Then sAttachment = ""

        ' Message, To, CC and Subject are variable-resolved. From, Server, Port, UserName and
        ' Password are passed as stored.
        General.SendEmail(cVariableManager.ReplaceVariableStrings(Message, oInput), sAttachment,
                          cVariableManager.ReplaceVariableStrings([To], oInput), cVariableManager.ReplaceVariableStrings(CC, oInput),
                          From, cVariableManager.ReplaceVariableStrings(Subject, oInput), Server, Port, UserName, Password)
        ' The file is deleted only after SendEmail returns, and only when there was an attachment
        ' and the input came through a Move link.
        If sAttachment <> "" AndAlso CameThroughMove(oInput) Then IO.File.Delete(sAttachment)

        ' The input is passed on unchanged, even when its file was just deleted.
        oOutput = oInput
        ' The message uses To as typed, so a "%1" in it shows unresolved.
        SetTaskSuccess("Mail sent to " & [To], sAttachment)
    End Sub
#End Region 'Process

#Region "Properties"
    <Description("The SMTP server that sends the mail.")>
    Public Property Server As String = ""
    ''' <summary>
    ''' 25 is the standard SMTP port.
    ''' </summary>
    Public Property Port As Integer = 25
    <DisplayName("User Name")>
    Public Property UserName As String = ""
    <PasswordPropertyText(True)>
    Public Property Password As String = ""
    Public Property From As String = ""
    Public Property [To] As String = ""
    Public Property CC As String = ""
    Public Property Subject As String = "%1"
    Public Property Message As String = "%1"
#End Region 'Properties

End Class
