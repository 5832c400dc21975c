Namespace Licensing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicensing
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicensing))
    Me.ucFungusLic = New Melvevan.Libraries.VelviTia.Licensing.ucFungusLic()
    Me.cmdCancel = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'ucFungusLic
    '
    Me.ucFungusLic.Licenced = False
    Me.ucFungusLic.Location = New System.Drawing.Point(12, 12)
    Me.ucFungusLic.Name = "ucFungusLic"
    Me.ucFungusLic.ProductCode = Nothing
    Me.ucFungusLic.SerialNumber = ""
    Me.ucFungusLic.Size = New System.Drawing.Size(510, 200)
    Me.ucFungusLic.TabIndex = 0
    '
    'cmdCancel
    '
    Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdCancel.Location = New System.Drawing.Point(431, 222)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.Size = New System.Drawing.Size(83, 27)
    Me.cmdCancel.TabIndex = 1
    Me.cmdCancel.Text = "Cancel"
    Me.cmdCancel.UseVisualStyleBackColor = True
    '
    'frmLicensing
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(526, 257)
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.ucFungusLic)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "frmLicensing"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Melvevan Licensing"
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents ucFungusLic As Melvevan.Libraries.VelviTia.Licensing.ucFungusLic
  Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
