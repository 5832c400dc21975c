' A Windows Forms dialog that shows an exception's details and can send a bug report by email. The
' caller sets write-only properties before showing it: LastException fills the detail boxes and
' records the location and runtime version, and ErrorReport supplies the email body. The Email
' button builds a mailto URI from SupportEmail, that location and version, and the report, then
' hands it to the shell so the default mail client opens. The form starts collapsed, and the link
' toggles the detail panel using its Tag as a 0/1 flag.
Imports System.Text

Namespace ErrorHandling
Friend Class frmError
    Private m_sDebugFile As String
    Private m_sSupportEmail As String
    Private m_sProduct As String
    Private m_sTrace As String
    Private m_sMethod As String
    Private m_sErrLocation As String
    Private m_sMessage As String
    Private m_sSource As String
    Private m_sVersion As String
    Private m_sErrorReport As String
    Private m_oLastException As System.Exception

    Public WriteOnly Property DebugFile() As String
        Set(ByVal value As String)
            m_sDebugFile = value
        End Set
    End Property

    Public WriteOnly Property Product() As String
        Set(ByVal value As String)
            m_sProduct = value
            ' For example, Product "Ledger" gives the title "Ledger requires user intervention".
            Me.Text = m_sProduct & " requires user intervention"
        End Set
    End Property

    Public WriteOnly Property ErrorReport() As String
        Set(ByVal value As String)
            m_sErrorReport = value
            ' txtTrace is also written by LastException with the stack trace, so whichever of the
            ' two properties is set last decides what the box shows.
            txtTrace.Text = m_sErrorReport
        End Set
    End Property

    Public WriteOnly Property LastException() As System.Exception
        Set(ByVal value As System.Exception)
            m_oLastException = value
            'display formatted
            If IsNothing(m_oLastException) = False Then
                m_sMethod = m_oLastException.TargetSite.Name
                m_sTrace = m_oLastException.StackTrace
                ' The location and the version below are not shown in any box; they are used only
                ' in the email subject.
                m_sErrLocation = m_oLastException.TargetSite.DeclaringType.FullName
                m_sMessage = m_oLastException.Message
                m_sSource = m_oLastException.Source
                m_sVersion = m_oLastException.TargetSite.DeclaringType.Assembly.ImageRuntimeVersion

                txtMethod.Text = m_sMethod
                txtTrace.Text = m_sTrace
                txtLocation.Text = m_sErrLocation
                txtMessage.Text = m_sMessage
                txtSource.Text = m_sSource
            End If
        End Set
    End Property

    Public WriteOnly Property SupportEmail() As String
        Set(ByVal value As String)
            m_sSupportEmail = value
        End Set
    End Property

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Me.Close()
    End Sub

    Private Sub lnkShowMore_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkShowMore.LinkClicked
        ' An unset Tag converts to 0, so the first click expands the form.
        If CInt(lnkShowMore.Tag) = 0 Then
            lnkShowMore.Tag = 1
        Else
            lnkShowMore.Tag = 0
        End If
        If CInt(lnkShowMore.Tag) = 0 Then
            ' These two heights must match the one set in Load, or the collapsed form would change
            ' size after toggling.
            Me.Height = 176
            pnlDetails.Visible = False
            lnkShowMore.Text = "Show more detail"
        Else
            Me.Height = 485
            pnlDetails.Visible = True
            lnkShowMore.Text = "Show less detail"
        End If
    End Sub

    Private Sub frmError_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form always opens collapsed, which matches Tag state 0.
        Me.Height = 176
        pnlDetails.Visible = False
    End Sub

    Private Sub cmdEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEmail.Click
        Dim sMailSubject As String = ""

        Dim sMailData As String = ""

        'create mail
        Dim oMailString As New StringBuilder

        Try
            ' Both checks throw into the Catch below, so a missing address or exception shows a
            ' Mail Error and no mail client is opened.
            If m_sSupportEmail = "" Then
                Throw New System.Exception("A support Email was not provided to the Error Dialog.")
            End If

            If IsNothing(m_oLastException) Then
                Throw New System.Exception("A Last Exception object was not provided to the Error Dialog.")
            End If

            ' With location "App.Main" and version "v4.0", this gives "Automatic Bug Report from
            ' App.Main Version v4.0".
            sMailSubject = "Automatic Bug Report from " & m_sErrLocation & " Version " & m_sVersion
            sMailData = m_sErrorReport

            ' The result has the form mailto:address?subject=...&body=..., with the address
            ' appended unescaped.
            oMailString.Append("mailto:")
            oMailString.Append(m_sSupportEmail)
            oMailString.Append("?subject=")
            oMailString.Append(Uri.EscapeDataString(sMailSubject))
            oMailString.Append("&body=")
            ' Subject and body are percent-encoded, so line breaks, &, % and # survive in the
            ' mailto link. If ErrorReport was never set, sMailData is Nothing, EscapeDataString
            ' throws, and the Catch shows it as a Mail Error.
            oMailString.Append(Uri.EscapeDataString(sMailData))

            ExecuteFile(oMailString.ToString)

        Catch oEX As Exception
            MsgBox("Error occured : " & oEX.Message, MsgBoxStyle.Critical, "Mail Error")
        End Try

        ' This runs after success and failure alike, so each dialog allows one email attempt.
        cmdEmail.Enabled = False

    End Sub

    Private Sub ExecuteFile(ByVal FileName As String)
        Dim oStartProcess As New Process

        oStartProcess.StartInfo.FileName = FileName

        ' Shell execution lets a mailto URI open in its registered handler instead of being run as
        ' a program.
        oStartProcess.StartInfo.UseShellExecute = True

        oStartProcess.StartInfo.RedirectStandardOutput = False

        oStartProcess.Start()

        ' Dispose frees only the Process object; the launched mail client keeps running.
        oStartProcess.Dispose()

    End Sub

End Class
End Namespace
