Namespace Licensing
Public Class frmLicensing

  Public Sub New(ByVal sProductCode As String, _
          ByVal sSerialNo As String, _
          ByVal sFungusLicServer As String)

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    ucFungusLic.SerialNumber = sSerialNo
    ucFungusLic.ProductCode = sProductCode
    ucFungusLic.FungusLicServer = sFungusLicServer

  End Sub

  Public Sub New(ByVal sProductCode As String, ByVal sSerialNo As String)

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    Me.ucFungusLic.SerialNumber = sSerialNo
    Me.ucFungusLic.ProductCode = sProductCode
    Me.ucFungusLic.RefreshUIState()


  End Sub


  Private Sub ucFungusLic_AuthorizationSuccessful() Handles ucFungusLic.AuthorizationSuccessful
    DialogResult = Windows.Forms.DialogResult.OK
    Close()
  End Sub


  Public ReadOnly Property SerialNumber() As String
    Get
      Return ucFungusLic.SerialNumber
    End Get
  End Property

  Private Sub frmLicensing_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    ucFungusLic.RefreshUIState()
  End Sub

End Class
End Namespace
