''' <summary>
''' The about box: the product, its version, copyright and description from My.Application.Info.
''' </summary>
Public Class frmAbout
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents cmdOk As System.Windows.Forms.Button

    Public Sub New()
        lblInfo = New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(12)}
        ' Setting DialogResult lets the button close the modal dialog with OK without a Click
        ' handler.
        cmdOk = New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        With My.Application.Info
            Text = "About " & .ProductName
            lblInfo.Text = .ProductName & vbCrLf & "Version " & .Version.ToString & vbCrLf & vbCrLf &
                           .Copyright & vbCrLf & .CompanyName & vbCrLf & vbCrLf & .Description
        End With
        ' The button is added after the label, so it docks first along the bottom and the filling
        ' label takes the remaining space.
        Controls.Add(lblInfo)
        Controls.Add(cmdOk)
        ' Enter also presses OK.
        AcceptButton = cmdOk
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 200)
    End Sub

End Class
