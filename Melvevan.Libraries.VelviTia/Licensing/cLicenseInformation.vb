' Result of a license check: expiry, message and validity flag.
Namespace Licensing
Public Class cLicenseInformation

#Region "Properties"
    Public ExpiryDate As DateTime
    Public Message As String
    Public IsValid As Boolean


#End Region

End Class
End Namespace
