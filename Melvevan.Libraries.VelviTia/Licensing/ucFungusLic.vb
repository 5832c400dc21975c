Namespace Licensing
Public Class ucFungusLic
    Private m_sFungusLicServer As String = "http://licensing.example/LicenseInterface.asmx"
    ''' <summary>
    ''' Raised only after ManualLicense installs a license that CheckLicense accepts; RefreshUIState
    ''' never raises it.
    ''' </summary>
    Public Event AuthorizationSuccessful()

    Private m_bLicensed As Boolean
    ''' <summary>
    ''' Shown by the Licenced setter, and compared with today in lnkAuth_LinkClicked to decide
    ''' whether to ask before relicensing.
    ''' </summary>
    Private m_dtExpiry As Date

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub lnkPurchase_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPurchase.LinkClicked
        Process.Start(cLicensing.WebURL & "/Registration.aspx")
    End Sub


    ''' <summary>
    ''' Confirmation is asked only when licensed with the expiry more than a month away. An expiry
    ''' six weeks ahead is later than today plus a month, so the user is asked. An expiry two weeks
    ''' ahead, or no license at all, goes straight to ManualLicense. Answering No does nothing.
    ''' </summary>
    Private Sub lnkAuth_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAuth.LinkClicked
        Dim rdAnswer As MsgBoxResult
        If Licenced Then
            If Now.Date.AddMonths(1) < m_dtExpiry Then
                rdAnswer = MsgBox("Your License appears to be still Valid. Are you sure you wish to aquire a new License?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Confirm Relicense")
            Else
                rdAnswer = MsgBoxResult.Yes
            End If
        Else
            rdAnswer = MsgBoxResult.Yes
        End If
        If rdAnswer = MsgBoxResult.Yes Then
            ManualLicense()
        End If
    End Sub
    ''' <summary>
    ''' The first line of the downloaded response decides the outcome. An ERROR## prefix means the
    ''' server refused; otherwise the lines become the license file, which CheckLicense then
    ''' validates. Every outcome sets Licenced, and any exception is reported and leaves the control
    ''' unlicensed.
    ''' </summary>
    Private Sub ManualLicense()
        Dim oLicensing As New cLicensing(m_sProductCode)
        Dim oWriter As System.IO.StreamWriter
        Dim oReader As System.IO.StreamReader
        Dim sLine As String, sFileName As String, sURL As String
        Dim oWebClient As New System.Net.WebClient
        sURL = "http://licensing.example/Licensing/ManualLic.aspx?Product={0}&FullName={1}&Company={2}&SerialNumber={3}&MAC={4}"

        Try
            ' The placeholders fill in order with the product code, fixed name and company values,
            ' the trimmed serial number and the machine code from cLicensing.
            sURL = String.Format(sURL, m_sProductCode, "DUMMY", "DUMMY", SerialNumber, oLicensing.MachineAuthorizationCode)

            'Create a temp file(filename only)
            sFileName = My.Computer.FileSystem.GetTempFileName
            'Download the page to the temp file
            oWebClient.DownloadFile(sURL, sFileName)

            'Open a reader on the temp file
            oReader = New IO.StreamReader(sFileName)


            'Read first line
            sLine = oReader.ReadLine

            'Check to see if error
            If sLine.StartsWith("ERROR##") Then
                'Not Licenced
                Licenced = False
                ' The prefix is stripped so only the server's own message is shown after the
                ' lead-in text.
                oLicensing.ShowInccorrectInfo("Licensing was not successful. The Server returned the following Error : " & vbCrLf & vbCrLf & sLine.Replace("ERROR##", ""))
                oReader.Close()
            Else
                'Open writter on licence file.
                oWriter = New IO.StreamWriter(oLicensing.GetFullLicenseFileName(), False)
                'Read other lines and write to the file

                While sLine <> ""
                    ' Copying stops at the first empty line or at end of file, where ReadLine
                    ' returns Nothing and VB compares it equal to an empty string, so any lines
                    ' after a blank line are dropped. The writer was opened without append, so it
                    ' replaces any existing license file.
                    oWriter.WriteLine(sLine)
                    'Read Line
                    sLine = oReader.ReadLine
                End While

                'Done!
                oReader.Close()
                ' Both streams are closed before CheckLicense so the copied lines are flushed to
                ' the license file first.
                oWriter.Close()

                If oLicensing.CheckLicense(SerialNumber, m_dtExpiry) Then
                    'Licenced
                    Licenced = True
                    oLicensing.ShowThankyou()
                    'Raise event
                    RaiseEvent AuthorizationSuccessful()
                Else
                    'Not Licenced
                    Licenced = False
                    oLicensing.ShowInccorrectInfo("Licensing was not successful. Reason : " & oLicensing.LastLicenseError)
                End If
            End If
            IO.File.Delete(sFileName)
        Catch ex As Exception
            'Not Licenced 
            Licenced = False
            oLicensing.ShowInccorrectInfo("Licensing was not successful. The following Error occured : " & vbCrLf & vbCrLf & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Sets Licenced from the CheckLicense result so the link caption and expiry text match it. A
    ''' message box appears only when the check fails with a non-empty LastLicenseError.
    ''' </summary>
    Public Sub RefreshUIState()
        Dim oLicensing As New cLicensing(m_sProductCode)
        If oLicensing.CheckLicense(SerialNumber, m_dtExpiry) Then
            Licenced = True
        Else
            Licenced = False
            If oLicensing.LastLicenseError <> "" Then
                'We have a problem with the licence
                MsgBox(oLicensing.LastLicenseError, MsgBoxStyle.Critical, "Licensing Error")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Trimmed on both get and set, so stray spaces never reach CheckLicense or the request URL.
    ''' </summary>
    Public Property SerialNumber() As String
        Get
            Return txtSerialNo.Text.Trim
        End Get
        Set(ByVal Value As String)
            txtSerialNo.Text = Value.Trim
        End Set
    End Property
    Private m_sProductCode As String
    ''' <summary>
    ''' Must be set before RefreshUIState or activation, since both build their cLicensing from it.
    ''' </summary>
    Public Property ProductCode() As String
        Get
            Return m_sProductCode
        End Get
        Set(ByVal Value As String)
            m_sProductCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this also updates lnkAuth's caption and Tag, and either writes m_dtExpiry into
    ''' txtExpiry as weekday, two-digit day, month name and four-digit year, or clears it. Callers
    ''' set it after CheckLicense, so the date shown is whatever m_dtExpiry holds at that moment.
    ''' </summary>
    Public Property Licenced() As Boolean
        Get
            Return m_bLicensed
        End Get
        Set(ByVal Value As Boolean)
            m_bLicensed = Value
            If m_bLicensed Then
                lnkAuth.Text = "Update License"
                lnkAuth.Tag = True
                txtExpiry.Text = Format(m_dtExpiry, "dddd, dd MMMM yyyy")
            Else
                lnkAuth.Text = "Activate License"
                lnkAuth.Tag = False
                txtExpiry.Text = ""
            End If
        End Set
    End Property
    ''' <summary>
    ''' ChrW(0) turns masking off so the serial shows as typed; False masks each character with an
    ''' asterisk.
    ''' </summary>
    Public WriteOnly Property ShowSerialNumber() As Boolean
        Set(ByVal Value As Boolean)
            If Value Then
                txtSerialNo.PasswordChar = ChrW(0)
            Else
                txtSerialNo.PasswordChar = "*"c
            End If

        End Set
    End Property

    Public WriteOnly Property FungusLicServer() As String
        Set(ByVal Value As String)
            m_sFungusLicServer = Value
        End Set
    End Property

End Class
End Namespace
