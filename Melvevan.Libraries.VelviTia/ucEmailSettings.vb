' A user control that edits outgoing email settings. Each property reads or writes its control
' directly, so the controls are the only store of these values. Any edit to the server, port,
' sender, user name, password or send checkbox raises PropertyChanged. The checkbox also turns the
' settings panel on or off. A test button sends a message with whatever values are currently
' entered.
#Region "Imports"
Imports System.Windows.Forms
Imports System.Web.Mail

#End Region


Public Class ucEmailSettings

#Region "Variables"
#End Region

#Region "Enumerations"

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised with no arguments, so handlers must read the properties to learn the new values.
    ''' </summary>
    Public Event PropertyChanged()


    Private Sub chkSendMail_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSendMail.CheckedChanged
        ' Keeps the settings uneditable while sending is off; setting SendEmails in code reaches
        ' this too.
        pnlEmailSettings.Enabled = chkSendMail.Checked
        RaiseEvent PropertyChanged()
    End Sub

#End Region

#Region "Properties"

    Property Password() As String
        Get
            Return txtPassword.Text
        End Get
        Set(ByVal Value As String)
            txtPassword.Text = Value
        End Set
    End Property

    Property SMTPServer() As String
        Get
            Return txtSMTPServer.Text
        End Get
        Set(ByVal Value As String)
            txtSMTPServer.Text = Value
        End Set
    End Property

    Property SendEmails() As Boolean
        Get
            Return chkSendMail.Checked
        End Get
        Set(ByVal Value As Boolean)
            ' CheckedChanged fires only when the value actually differs, so assigning the current
            ' value neither updates the panel nor raises PropertyChanged.
            chkSendMail.Checked = Value
        End Set
    End Property

    Property FromAddress() As String
        Get
            Return txtFromAddress.Text
        End Get
        Set(ByVal Value As String)
            txtFromAddress.Text = Value
        End Set
    End Property

    Property UserName() As String
        Get
            Return txtUserName.Text
        End Get
        Set(ByVal Value As String)
            txtUserName.Text = Value
        End Set
    End Property

    Property Port() As Decimal
        Get
            Return nudPort.Value
        End Get
        Set(ByVal value As Decimal)
            ' NumericUpDown throws ArgumentOutOfRangeException when the value lies outside its
            ' Minimum..Maximum range.
            nudPort.Value = value
        End Set
    End Property

#End Region

#Region "Methods"

#End Region

#Region "Control_Events"
    Private Sub cmdTestEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTestEmail.Click
        Try
            Dim sEmail As String = InputBox("Enter Email address to receive Test Email", "Test Email")
            ' InputBox returns an empty string on Cancel, so cancelling or entering nothing skips
            ' sending.
            If sEmail <> "" Then
                ' Uses the values currently in the controls, so the test reflects edits even
                ' before the host stores them.
                General.SendEmail("LojiklSweep has sent a Test Email to : " & sEmail, _
                                  "", sEmail, "", FromAddress, _
                                    "LojiklSweep Test Email", SMTPServer, Port, UserName, Password)
            End If
        Catch ex As Exception
            ' Any failure while sending is shown to the user instead of propagating out of the
            ' click handler.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Email Error")
        End Try
    End Sub

    ''' <summary>
    ''' These handlers also fire when the property setters change control text, so loading settings
    ''' in code raises PropertyChanged.
    ''' </summary>
    Private Sub txtSMTPServer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSMTPServer.TextChanged
        RaiseEvent PropertyChanged()
    End Sub

    Private Sub nudPort_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudPort.ValueChanged
        RaiseEvent PropertyChanged()
    End Sub

    Private Sub txtFromAddress_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFromAddress.TextChanged
        RaiseEvent PropertyChanged()
    End Sub

    Private Sub txtUserName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUserName.TextChanged
        RaiseEvent PropertyChanged()
    End Sub

    Private Sub txtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        RaiseEvent PropertyChanged()
    End Sub
#End Region

End Class
