Imports Microsoft.Win32
Imports System.IO

Namespace Licensing

  ''' <summary>This class handles Licensing of Melvevan products</summary>
  ''' <remarks></remarks>
  Public Class cLicensing

#Region "Private variables"


    Private Const WEB_URL As String = "http://www.vendor.example"

    Private Const PADDED_LINE_LENGTH As Integer = 400

    Private m_sLastLicenseError As String


    ' License path and product code
    Private m_sPath As String

    ' Product specific serial no and code
    Private m_sProductCode As String

    ' Random no generator for String Padding
    Private m_oRnd As New Random

#End Region

#Region "Constructor and Destructor"

    ''' <summary>Class constructor giving access to user's version of the product</summary>
    ''' <param name="sProductCode">Unique Product Code</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal sProductCode As String)
      Dim oFileInfo As FileInfo
      Dim sAssemblyFileName As String = ""
      Dim sNewFileName As String = ""
      Dim sFileName As String = ""

      Try
        ' Save the product code
        m_sProductCode = sProductCode

        ' Base path for license file - product specific
        m_sPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & My.Application.Info.CompanyName & "\" & My.Application.Info.ProductName & "\"

        ' Check that the License path exists
        If Not Directory.Exists(m_sPath) Then
          Directory.CreateDirectory(m_sPath)
        End If

        ' Get the formatted license file name
        sFileName = GetLicenseFileName()

        ' Get the license file in the calling assembly's directory
        oFileInfo = New FileInfo(System.Reflection.Assembly.GetCallingAssembly.Location)
        sAssemblyFileName = oFileInfo.DirectoryName & "\" & sFileName

        ' Move any license files to the license directory
        If File.Exists(sAssemblyFileName) Then
          sNewFileName = m_sPath & sFileName
          File.Move(sAssemblyFileName, sNewFileName)
        End If

      Catch ex As Exception

      End Try

    End Sub

#End Region

    ''' <summary>Create a unique key for this user</summary>
    ''' <param name="sFullName">User's Full Name</param>
    ''' <param name="sCompany">User's Company Name</param>
    ''' <param name="sSerialNo">Product's Serial No</param>
    ''' <returns>Hashed user key</returns>
    ''' <remarks></remarks>
    Public Function CreateUserKey(ByVal sFullName As String, ByVal sCompany As String, ByVal sSerialNo As String) As String
      Dim sKey As String

      ' Create an un-hashed key
      sKey = m_sProductCode & sFullName & sCompany & sSerialNo

      ' Hash the key
      Return CreateSHAHash(sKey)
    End Function

    ''' <summary>Save the full license file data.</summary>
    ''' <param name="byData">Represents the license file</param>
    ''' <remarks></remarks>
    Public Sub SaveLicenseData(ByVal byData() As Byte)
      Dim oFS As System.IO.FileStream
      Dim sFullFileName As String

      ' Get fully qualified file name
      sFullFileName = m_sPath & "\" & GetLicenseFileName()

      ' Open a stream to the file, create if necessary
      oFS = New System.IO.FileStream(sFullFileName, FileMode.Create)

      ' Write the file
      oFS.Write(byData, 0, byData.Length)

      ' Close the file
      oFS.Close()

    End Sub

    ''' <summary>Construct a license with the given information</summary>
    ''' <param name="sMachAuthCode">Machine authorization code</param>
    ''' <param name="sSerialNumber">User's serial number</param>
    ''' <param name="dtExpiryDate">Expiry date of the license</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateLicenseString(ByVal sMachAuthCode As String, ByVal sSerialNumber As String, ByVal dtExpiryDate As DateTime, ByVal bActivationDate As DateTime) As String
      Dim oSW As StringWriter = New StringWriter
      Dim sExpiryDays As String
      Dim sLicense As String = ""

      Try
        If sSerialNumber <> "" Then

          ' Product Key
          oSW.WriteLine(MakeEncryptedPaddedString(m_sProductCode.Trim))

          ' Machine Authorization Code
          oSW.WriteLine(MakeEncryptedPaddedString(sMachAuthCode.Trim))

          ' User Key - dummy value
          oSW.WriteLine(MakeEncryptedPaddedString("DUMMY"))

          ' Name - dummy entry
          oSW.WriteLine(MakeEncryptedPaddedString("DUMMY"))

          ' Commpany Name - dummy entry
          oSW.WriteLine(MakeEncryptedPaddedString("DUMMY"))

          ' Expiry Date as No of Days
          sExpiryDays = CInt(dtExpiryDate.Date.ToOADate()).ToString
          oSW.WriteLine(MakeEncryptedPaddedString(sExpiryDays))

          ' Expiry Date as No of Days - padded, not hashed
          oSW.WriteLine(MakePaddedString(sExpiryDays))

          ' Full version serial no
          oSW.WriteLine(MakeEncryptedPaddedString(sSerialNumber.Trim))

          ' Client's private key - dummy value
          oSW.WriteLine("")

          ' Fill the return variable
          sLicense = oSW.ToString

        End If
      Catch ex As Exception
        Throw ex
      Finally
        oSW.Close()
      End Try

      Return sLicense
    End Function

    ''' <summary>
    ''' Return details of a given license. This function accepts a 
    ''' serial no as an argument, in cases where partial license 
    ''' details are available, for example where trial details are known.
    ''' The details are validated and an appropriate response returned
    ''' </summary>
    ''' <remarks></remarks>
    Public Function CheckLicense(ByVal sSerialNumber As String, ByRef dtExpiry As DateTime) As Boolean
      Dim oLicInfo As cLicenseInformation

      ' Get details
      oLicInfo = GetLicenseInfo(sSerialNumber)

      ' Fill in additional information
      dtExpiry = oLicInfo.ExpiryDate

      Return oLicInfo.IsValid

    End Function

    ''' <summary>
    ''' Return details of a given license file
    ''' </summary>
    ''' <returns>License information holding the expiry date, validity and any error message</returns>
    ''' <remarks></remarks>
    Private Function GetLicenseInfo(ByVal sSerialNumber As String) As cLicenseInformation
      Dim oReader As StreamReader = Nothing
      Dim ExpiryDate As Date

      Dim sLicFileName As String
      Dim sProductKey As String
      Dim sMachAuthCode As String
      Dim sUserKey As String
      Dim sName As String
      Dim sCompany As String
      Dim sExpiryDays As String
      Dim sActivationDays As String
      Dim sRegSerialNumber As String = ""
      Dim oLicInfo As cLicenseInformation

      oLicInfo = New cLicenseInformation

      Try
        sLicFileName = Path.Combine(m_sPath, GetLicenseFileName())
        If File.Exists(sLicFileName) Then

          ' Read the license contents
          oReader = New StreamReader(sLicFileName)

          ' Read fields
          sProductKey = ExtractPaddedString(oReader.ReadLine)
          sMachAuthCode = ExtractPaddedString(oReader.ReadLine)
          sUserKey = ExtractPaddedString(oReader.ReadLine)
          sName = ExtractPaddedString(oReader.ReadLine)
          sCompany = ExtractPaddedString(oReader.ReadLine)
          sExpiryDays = ExtractPaddedString(oReader.ReadLine)
          sActivationDays = ExtractPaddedString(oReader.ReadLine)
          If Not oReader.EndOfStream Then sRegSerialNumber = ExtractPaddedString(oReader.ReadLine)

          ' Check license file
          If sProductKey = CreateSHAHash(m_sProductCode) _
              And (sRegSerialNumber = CreateSHAHash(sSerialNumber) Or sRegSerialNumber = "") _
              And sMachAuthCode = CreateSHAHash(MachineAuthorizationCode) _
              And sExpiryDays = CreateSHAHash(sActivationDays) Then

            ' Convert Expiry Date
            ExpiryDate = Date.FromOADate(sActivationDays)

            ' Return value
            oLicInfo.ExpiryDate = ExpiryDate

            ' Check if license has expired
            If ExpiryDate >= Now.Date Then

              ' License has not expired
              oLicInfo.IsValid = True

            Else

              ' License has expired
              m_sLastLicenseError = "Your License Expired on " & ExpiryDate & vbCrLf & vbCrLf & _
                                     "You will need to renew your License to keep this product fully functional."
              oLicInfo.Message = m_sLastLicenseError

            End If

          Else

            ' No match on key details at all
            m_sLastLicenseError = "The details in your License File do not match those you used to License the Product."
            oLicInfo.Message = m_sLastLicenseError

          End If

        Else

          ' File does not exist
          m_sLastLicenseError = "A License File could not be found, this product is not Licensed."
          oLicInfo.Message = m_sLastLicenseError

        End If

      Catch ex As Exception

        ' Load failed, error message here
        m_sLastLicenseError = "A License File was found, but it appeared to be invalid."
        oLicInfo.Message = m_sLastLicenseError

      Finally
        If oReader IsNot Nothing Then oReader.Close()

      End Try

      Return oLicInfo

    End Function

#Region "Single user-based licensing "

    ''' <summary>
    ''' Return TRUE if a license file is present for this machine
    ''' </summary>
    ''' <returns>TRUE if a license file is present for this machine</returns>
    ''' <remarks></remarks>
    Private Function HaveLicenseFile() As Boolean
      Return File.Exists(GetLicenseFileName())
    End Function

    ''' <summary>
    ''' Return the current user's license file name
    ''' </summary>
    ''' <returns>The current user's license file name</returns>
    ''' <remarks></remarks>
    Public Function GetFullLicenseFileName() As String
      Dim sFileName As String = m_sPath & "\" & GetLicenseFileName()

      Return sFileName
    End Function

#End Region

#Region "Global Functionality"

    ''' <summary>
    ''' Return the license file name
    ''' </summary>
    ''' <returns>The machine-specific license file name</returns>
    ''' <remarks></remarks>
    Public Function GetLicenseFileName() As String

      ' Machine-specific licence file
      Return "lic." & MachineAuthorizationCode()
    End Function


    Public Function GetLicenseFileName(ByVal sMachAuthCode As String) As String
      ' Machine-specific licence file
      Return "lic." & sMachAuthCode
    End Function

#End Region

    ''' <summary>
    ''' Generate a machine-specific key to use as a file name.
    ''' We do not want this to be easily identifiable as a serial no or user-readable
    ''' </summary>
    ''' <returns>Machine-specific key</returns>
    ''' <remarks></remarks>
    Public Function MachineAuthorizationCode() As String
      Dim sMachAuthCode As String

      sMachAuthCode = CreateSHAHash(GetUUID() & Environment.MachineName & m_sProductCode)

      Return sMachAuthCode
    End Function

    ''' <summary>
    ''' Display a simple thank you message to the user after successful registration
    ''' </summary>
    ''' <remarks>Futures possibility</remarks>
    Public Sub ShowThankyou()
      MsgBox("Thankyou for Licensing this Product. All features have been unlocked.", vbInformation, "Thankyou")
    End Sub

    ''' <summary>
    ''' Show error message to user
    ''' </summary>
    ''' <remarks>Futures possibility</remarks>
    Public Sub ShowInccorrectInfo(Optional ByVal sErr As String = "")
      If sErr = "" Then
        sErr = "The information you entered does not match that of the License, please check your details and try again."
      End If
      MsgBox(sErr, MsgBoxStyle.Exclamation, "Invalid License Information")
    End Sub

    ''' <summary>
    ''' Remind user that they have an unlicensed version of the product.
    ''' </summary>
    ''' <remarks>Display a simple reminder each and every time the user starts the product,
    ''' with the web site address (if not already licensed).
    ''' </remarks>
    Public Sub NagUser(ByVal sWebSite As String, ByVal bIsLicensed As Boolean)
      Dim sNoticeMessage As String

      If Not bIsLicensed Then
        sNoticeMessage = "This product is not Licensed." & vbCrLf & vbCrLf
        sNoticeMessage &= "Some features are disabled or do not function at full capacity and this Nag " & vbCrLf
        sNoticeMessage &= "  screen will continue to appear." & vbCrLf & vbCrLf & vbCrLf & vbCrLf
        sNoticeMessage &= "To enjoy the unrestricted features of this product, please visit " & vbCrLf
        sNoticeMessage &= "  the Melvevan website at " & sWebSite & " and purchase a License."
        MsgBox(sNoticeMessage, MsgBoxStyle.Information, My.Application.Info.ProductName & " is not Licensed")
      End If

    End Sub

    Private Function GetUUID() As String
      Dim objMOS As System.Management.ManagementObjectSearcher
      Dim objMO As System.Management.ManagementObject
      Dim sUUID As String = ""

      ' Create management object searcher for the computer system product
      objMOS = New System.Management.ManagementObjectSearcher("SELECT UUID FROM Win32_ComputerSystemProduct")

      ' Enumerate the returned objects
      For Each objMO In objMOS.Get()
        sUUID = objMO("UUID").ToString()
      Next

      Return sUUID
    End Function

#Region "Key Generation Functionality"

    Private Function MakeEncryptedPaddedString(ByVal sString As String) As String
      Return MakePaddedString(CreateSHAHash(sString))
    End Function

    Private Function MakePaddedString(ByVal sString As String) As String
      Dim sPaddedString As String

      sPaddedString = sString & "|"
      While sPaddedString.Length < PADDED_LINE_LENGTH
        sPaddedString &= Chr(m_oRnd.Next(65, 90))
      End While

      Return sPaddedString
    End Function

    Private Function ExtractPaddedString(ByVal sInfo As String) As String
      Dim iIndex As Integer
      Dim sString As String = ""

      iIndex = sInfo.IndexOf("|")
      If iIndex > 0 Then
        sString = sInfo.Substring(0, iIndex)
      End If

      Return sString
    End Function

    ''' <summary>
    ''' Hash a string using SHA
    ''' </summary>
    ''' <param name="strKey">String to hash</param>
    ''' <returns>String hashed with SHA</returns>
    ''' <remarks></remarks>
    Private Function CreateSHAHash(ByVal strKey As String) As String
      Dim bKey() As Byte
      Dim bHash() As Byte
      Dim encoder As System.Text.ASCIIEncoding
      Dim shaHash As System.Security.Cryptography.SHA1CryptoServiceProvider
      Dim i As Integer, iLen As Integer
      Dim strHash As String = ""

      ' Create a byte array of the correct length
      If IsNothing(strKey) Then strKey = ""
      iLen = strKey.Length + 1
      ReDim bKey(iLen - 1)

      ' Load the key into the array
      encoder = New System.Text.ASCIIEncoding()
      i = 0
      encoder.GetBytes(strKey, i, strKey.Length, bKey, i)

      ' Hash the key
      shaHash = New System.Security.Cryptography.SHA1CryptoServiceProvider()
      bHash = shaHash.ComputeHash(bKey)

      ' create a string representing the hash bytes
      For i = 0 To bHash.Length - 1
        strHash &= Hex(bHash(i))
      Next

      Return strHash
    End Function

#End Region

    ''' <summary>
    ''' Expose last license error
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LastLicenseError() As String
      Get
        Return m_sLastLicenseError
      End Get
    End Property

#Region "Shared licensing functionality"

    Public Sub NagUser(ByVal sSerialNumber As String)
      NagUser(sSerialNumber, m_sProductCode)
    End Sub

    ''' <summary>
    ''' Use a serial no and product code to test for a full product
    ''' and nag user accordingly
    ''' </summary>
    ''' <param name="sSerialNumber"></param>
    ''' <remarks>Display a simple reminder each and every time the user starts the product,
    ''' with the web site address (if not already licensed).
    ''' </remarks>
    Public Shared Sub NagUser(ByVal sSerialNumber As String, ByVal sProductCode As String)
      Dim sNoticeMessage As String

      If Not IsFullProduct(sSerialNumber, sProductCode) Then
        sNoticeMessage = "This product is not Licensed." & vbCrLf & vbCrLf
        sNoticeMessage &= "Some features are disabled or do not function at full capacitiy and this Nag " & vbCrLf
        sNoticeMessage &= "  screen will continue to appear." & vbCrLf & vbCrLf & vbCrLf & vbCrLf
        sNoticeMessage &= "To enjoy the unrestricted features of this product, please visit " & vbCrLf
        sNoticeMessage &= "  the Melvevan website at http://www.vendor.example and register a License."
        MsgBox(sNoticeMessage, MsgBoxStyle.Information, System.Windows.Forms.Application.ProductName & " is not Licensed")
      End If

    End Sub

    Public Function IsFullProduct(ByVal sSerialNumber As String) As Boolean
      Return IsFullProduct(sSerialNumber, m_sProductCode)
    End Function

    ''' <summary>
    ''' Utility function, used to check if user is working with a
    ''' full, licensed product or with a Demo version.
    ''' Usage should be as follows within the user's application:
    ''' 
    ''' Public Shared ReadOnly Property IsDemo As Boolean
    '''   Get
    '''     Return Not cLicensing.IsFullProduct(My.Settings.SerialNumber)
    '''   End Get
    ''' End Property
    ''' 
    ''' This same logic should apply for the whole application. So an application could 
    ''' contain functions as above for multiple programs.
    ''' </summary>
    ''' <returns>TRUE if a full, licensed version of software is in use</returns>
    ''' <remarks>This can be shared functionality as it requires no user code to be run to
    ''' properly work.</remarks>
    Public Shared Function IsFullProduct(ByVal sSerialNumber As String, ByVal sProductCode As String) As Boolean
      Dim bIsFull As Boolean
      Dim oLic As cLicensing
      Dim dtExpiry As DateTime

      ' Create a license object using this product
      oLic = New cLicensing(sProductCode)

      ' Check the status of the serial number
      bIsFull = oLic.CheckLicense(sSerialNumber, dtExpiry)

      ' Result
      Return bIsFull

    End Function

#End Region

#Region "Managed version of Melvevan WebURL property"

    Public Shared ReadOnly Property WebURL As String
      Get
        Return WEB_URL
      End Get
    End Property

#End Region

  End Class

End Namespace
