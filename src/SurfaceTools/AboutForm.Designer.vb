Namespace SurfaceTools
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.LogoPictureBox = New System.Windows.Forms.PictureBox
		Me.InfoGroupBox = New System.Windows.Forms.GroupBox
		Me.VersionLabel = New System.Windows.Forms.Label
		Me.BuiltLabel = New System.Windows.Forms.Label
		Me.LicenseLabel = New System.Windows.Forms.Label
		Me.RegisterNoticeLabel = New System.Windows.Forms.Label
		Me.LicensedLabel = New System.Windows.Forms.Label
		Me.CompanyLabel = New System.Windows.Forms.Label
		Me.DetailsGroupBox = New System.Windows.Forms.GroupBox
		Me.IconPictureBox = New System.Windows.Forms.PictureBox
		Me.CaptionLabel4 = New System.Windows.Forms.Label
		Me.CaptionLabel5 = New System.Windows.Forms.Label
		Me.TargetLabel = New System.Windows.Forms.Label
		Me.SupportGroupBox = New System.Windows.Forms.GroupBox
		Me.SurfaceLabel = New System.Windows.Forms.Label
		Me.CaptionLabel6 = New System.Windows.Forms.Label
		Me.WebLabel = New System.Windows.Forms.Label
		Me.CaptionLabel7 = New System.Windows.Forms.Label
		Me.SupportLabel = New System.Windows.Forms.Label
		Me.CaptionLabel8 = New System.Windows.Forms.Label
		Me.RegisterLabel = New System.Windows.Forms.Label
		Me.CaptionLabel9 = New System.Windows.Forms.Label
		Me.PurchaseLabel = New System.Windows.Forms.Label
		Me.OkButton = New System.Windows.Forms.Button
		CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.InfoGroupBox.SuspendLayout()
		Me.DetailsGroupBox.SuspendLayout()
		Me.SupportGroupBox.SuspendLayout()
		Me.SuspendLayout()
		'
		'LogoPictureBox
		'
		Me.LogoPictureBox.Location = New System.Drawing.Point(12, 12)
		Me.LogoPictureBox.Name = "LogoPictureBox"
		Me.LogoPictureBox.Size = New System.Drawing.Size(396, 60)
		Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.LogoPictureBox.TabIndex = 1
		Me.LogoPictureBox.TabStop = False
		'
		'InfoGroupBox
		'
		Me.InfoGroupBox.Controls.Add(Me.VersionLabel)
		Me.InfoGroupBox.Controls.Add(Me.BuiltLabel)
		Me.InfoGroupBox.Controls.Add(Me.LicenseLabel)
		Me.InfoGroupBox.Controls.Add(Me.RegisterNoticeLabel)
		Me.InfoGroupBox.Controls.Add(Me.LicensedLabel)
		Me.InfoGroupBox.Controls.Add(Me.CompanyLabel)
		Me.InfoGroupBox.Location = New System.Drawing.Point(12, 80)
		Me.InfoGroupBox.Name = "InfoGroupBox"
		Me.InfoGroupBox.Size = New System.Drawing.Size(396, 146)
		Me.InfoGroupBox.TabIndex = 2
		Me.InfoGroupBox.TabStop = False
		Me.InfoGroupBox.Text = "Information"
		'
		'VersionLabel
		'
		Me.VersionLabel.Location = New System.Drawing.Point(12, 20)
		Me.VersionLabel.Name = "VersionLabel"
		Me.VersionLabel.Size = New System.Drawing.Size(372, 16)
		Me.VersionLabel.TabIndex = 0
		Me.VersionLabel.Text = "Version"
		'
		'BuiltLabel
		'
		Me.BuiltLabel.Location = New System.Drawing.Point(12, 40)
		Me.BuiltLabel.Name = "BuiltLabel"
		Me.BuiltLabel.Size = New System.Drawing.Size(372, 16)
		Me.BuiltLabel.TabIndex = 1
		Me.BuiltLabel.Text = "Build"
		'
		'LicenseLabel
		'
		Me.LicenseLabel.Location = New System.Drawing.Point(12, 60)
		Me.LicenseLabel.Name = "LicenseLabel"
		Me.LicenseLabel.Size = New System.Drawing.Size(372, 16)
		Me.LicenseLabel.TabIndex = 2
		Me.LicenseLabel.Text = "License"
		'
		'RegisterNoticeLabel
		'
		Me.RegisterNoticeLabel.Location = New System.Drawing.Point(12, 80)
		Me.RegisterNoticeLabel.Name = "RegisterNoticeLabel"
		Me.RegisterNoticeLabel.Size = New System.Drawing.Size(372, 16)
		Me.RegisterNoticeLabel.TabIndex = 3
		'
		'LicensedLabel
		'
		Me.LicensedLabel.Location = New System.Drawing.Point(12, 100)
		Me.LicensedLabel.Name = "LicensedLabel"
		Me.LicensedLabel.Size = New System.Drawing.Size(372, 16)
		Me.LicensedLabel.TabIndex = 4
		'
		'CompanyLabel
		'
		Me.CompanyLabel.Location = New System.Drawing.Point(12, 120)
		Me.CompanyLabel.Name = "CompanyLabel"
		Me.CompanyLabel.Size = New System.Drawing.Size(372, 16)
		Me.CompanyLabel.TabIndex = 5
		'
		'DetailsGroupBox
		'
		Me.DetailsGroupBox.Controls.Add(Me.IconPictureBox)
		Me.DetailsGroupBox.Controls.Add(Me.CaptionLabel4)
		Me.DetailsGroupBox.Controls.Add(Me.CaptionLabel5)
		Me.DetailsGroupBox.Controls.Add(Me.TargetLabel)
		Me.DetailsGroupBox.Location = New System.Drawing.Point(12, 234)
		Me.DetailsGroupBox.Name = "DetailsGroupBox"
		Me.DetailsGroupBox.Size = New System.Drawing.Size(396, 64)
		Me.DetailsGroupBox.TabIndex = 3
		Me.DetailsGroupBox.TabStop = False
		Me.DetailsGroupBox.Text = "Details"
		'
		'IconPictureBox
		'
		Me.IconPictureBox.Location = New System.Drawing.Point(12, 20)
		Me.IconPictureBox.Name = "IconPictureBox"
		Me.IconPictureBox.Size = New System.Drawing.Size(32, 32)
		Me.IconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.IconPictureBox.TabIndex = 0
		Me.IconPictureBox.TabStop = False
		'
		'CaptionLabel4
		'
		Me.CaptionLabel4.AutoSize = True
		Me.CaptionLabel4.Location = New System.Drawing.Point(56, 20)
		Me.CaptionLabel4.Name = "CaptionLabel4"
		Me.CaptionLabel4.Size = New System.Drawing.Size(60, 13)
		Me.CaptionLabel4.TabIndex = 1
		Me.CaptionLabel4.Text = "Extension"
		'
		'CaptionLabel5
		'
		Me.CaptionLabel5.AutoSize = True
		Me.CaptionLabel5.Location = New System.Drawing.Point(56, 38)
		Me.CaptionLabel5.Name = "CaptionLabel5"
		Me.CaptionLabel5.Size = New System.Drawing.Size(41, 13)
		Me.CaptionLabel5.TabIndex = 2
		Me.CaptionLabel5.Text = "Target:"
		'
		'TargetLabel
		'
		Me.TargetLabel.Location = New System.Drawing.Point(130, 38)
		Me.TargetLabel.Name = "TargetLabel"
		Me.TargetLabel.Size = New System.Drawing.Size(254, 16)
		Me.TargetLabel.TabIndex = 3
		Me.TargetLabel.Text = "-"
		'
		'SupportGroupBox
		'
		Me.SupportGroupBox.Controls.Add(Me.SurfaceLabel)
		Me.SupportGroupBox.Controls.Add(Me.CaptionLabel6)
		Me.SupportGroupBox.Controls.Add(Me.WebLabel)
		Me.SupportGroupBox.Controls.Add(Me.CaptionLabel7)
		Me.SupportGroupBox.Controls.Add(Me.SupportLabel)
		Me.SupportGroupBox.Controls.Add(Me.CaptionLabel8)
		Me.SupportGroupBox.Controls.Add(Me.RegisterLabel)
		Me.SupportGroupBox.Controls.Add(Me.CaptionLabel9)
		Me.SupportGroupBox.Controls.Add(Me.PurchaseLabel)
		Me.SupportGroupBox.Location = New System.Drawing.Point(12, 306)
		Me.SupportGroupBox.Name = "SupportGroupBox"
		Me.SupportGroupBox.Size = New System.Drawing.Size(396, 128)
		Me.SupportGroupBox.TabIndex = 4
		Me.SupportGroupBox.TabStop = False
		Me.SupportGroupBox.Text = "Support"
		'
		'SurfaceLabel
		'
		Me.SurfaceLabel.Location = New System.Drawing.Point(12, 20)
		Me.SurfaceLabel.Name = "SurfaceLabel"
		Me.SurfaceLabel.Size = New System.Drawing.Size(372, 16)
		Me.SurfaceLabel.TabIndex = 0
		Me.SurfaceLabel.Text = "Surface tools"
		'
		'CaptionLabel6
		'
		Me.CaptionLabel6.AutoSize = True
		Me.CaptionLabel6.Location = New System.Drawing.Point(12, 42)
		Me.CaptionLabel6.Name = "CaptionLabel6"
		Me.CaptionLabel6.Size = New System.Drawing.Size(33, 13)
		Me.CaptionLabel6.TabIndex = 1
		Me.CaptionLabel6.Text = "Web:"
		'
		'WebLabel
		'
		Me.WebLabel.Location = New System.Drawing.Point(100, 42)
		Me.WebLabel.Name = "WebLabel"
		Me.WebLabel.Size = New System.Drawing.Size(284, 16)
		Me.WebLabel.TabIndex = 2
		Me.WebLabel.Text = "-"
		'
		'CaptionLabel7
		'
		Me.CaptionLabel7.AutoSize = True
		Me.CaptionLabel7.Location = New System.Drawing.Point(12, 62)
		Me.CaptionLabel7.Name = "CaptionLabel7"
		Me.CaptionLabel7.Size = New System.Drawing.Size(47, 13)
		Me.CaptionLabel7.TabIndex = 3
		Me.CaptionLabel7.Text = "Support:"
		'
		'SupportLabel
		'
		Me.SupportLabel.Location = New System.Drawing.Point(100, 62)
		Me.SupportLabel.Name = "SupportLabel"
		Me.SupportLabel.Size = New System.Drawing.Size(284, 16)
		Me.SupportLabel.TabIndex = 4
		Me.SupportLabel.Text = "-"
		'
		'CaptionLabel8
		'
		Me.CaptionLabel8.AutoSize = True
		Me.CaptionLabel8.Location = New System.Drawing.Point(12, 82)
		Me.CaptionLabel8.Name = "CaptionLabel8"
		Me.CaptionLabel8.Size = New System.Drawing.Size(49, 13)
		Me.CaptionLabel8.TabIndex = 5
		Me.CaptionLabel8.Text = "Register:"
		'
		'RegisterLabel
		'
		Me.RegisterLabel.Location = New System.Drawing.Point(100, 82)
		Me.RegisterLabel.Name = "RegisterLabel"
		Me.RegisterLabel.Size = New System.Drawing.Size(284, 16)
		Me.RegisterLabel.TabIndex = 6
		Me.RegisterLabel.Text = "-"
		'
		'CaptionLabel9
		'
		Me.CaptionLabel9.AutoSize = True
		Me.CaptionLabel9.Location = New System.Drawing.Point(12, 102)
		Me.CaptionLabel9.Name = "CaptionLabel9"
		Me.CaptionLabel9.Size = New System.Drawing.Size(55, 13)
		Me.CaptionLabel9.TabIndex = 7
		Me.CaptionLabel9.Text = "Purchase:"
		'
		'PurchaseLabel
		'
		Me.PurchaseLabel.Location = New System.Drawing.Point(100, 102)
		Me.PurchaseLabel.Name = "PurchaseLabel"
		Me.PurchaseLabel.Size = New System.Drawing.Size(284, 16)
		Me.PurchaseLabel.TabIndex = 8
		Me.PurchaseLabel.Text = "-"
		'
		'OkButton
		'
		Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.OkButton.Location = New System.Drawing.Point(333, 442)
		Me.OkButton.Name = "OkButton"
		Me.OkButton.Size = New System.Drawing.Size(75, 23)
		Me.OkButton.TabIndex = 0
		Me.OkButton.Text = "OK"
		'
		'AboutForm
		'
		Me.AcceptButton = Me.OkButton
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.OkButton
		Me.ClientSize = New System.Drawing.Size(420, 477)
		Me.Controls.Add(Me.LogoPictureBox)
		Me.Controls.Add(Me.InfoGroupBox)
		Me.Controls.Add(Me.DetailsGroupBox)
		Me.Controls.Add(Me.SupportGroupBox)
		Me.Controls.Add(Me.OkButton)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "AboutForm"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "About"
		CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
		Me.InfoGroupBox.ResumeLayout(False)
		Me.DetailsGroupBox.ResumeLayout(False)
		Me.DetailsGroupBox.PerformLayout()
		Me.SupportGroupBox.ResumeLayout(False)
		Me.SupportGroupBox.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
	Public WithEvents InfoGroupBox As System.Windows.Forms.GroupBox
	Friend WithEvents VersionLabel As System.Windows.Forms.Label
	Friend WithEvents LicensedLabel As System.Windows.Forms.Label
	Friend WithEvents RegisterNoticeLabel As System.Windows.Forms.Label
	Friend WithEvents LicenseLabel As System.Windows.Forms.Label
	Friend WithEvents CompanyLabel As System.Windows.Forms.Label
	Friend WithEvents BuiltLabel As System.Windows.Forms.Label
	Friend WithEvents DetailsGroupBox As System.Windows.Forms.GroupBox
	Friend WithEvents IconPictureBox As System.Windows.Forms.PictureBox
	Friend WithEvents CaptionLabel5 As System.Windows.Forms.Label
	Friend WithEvents CaptionLabel4 As System.Windows.Forms.Label
	Friend WithEvents TargetLabel As System.Windows.Forms.Label
	Friend WithEvents SupportGroupBox As System.Windows.Forms.GroupBox
	Friend WithEvents SurfaceLabel As System.Windows.Forms.Label
	Friend WithEvents RegisterLabel As System.Windows.Forms.Label
	Friend WithEvents PurchaseLabel As System.Windows.Forms.Label
	Friend WithEvents CaptionLabel9 As System.Windows.Forms.Label
	Friend WithEvents CaptionLabel8 As System.Windows.Forms.Label
	Friend WithEvents CaptionLabel7 As System.Windows.Forms.Label
	Friend WithEvents CaptionLabel6 As System.Windows.Forms.Label
	Friend WithEvents WebLabel As System.Windows.Forms.Label
	Friend WithEvents SupportLabel As System.Windows.Forms.Label
	Friend WithEvents OkButton As System.Windows.Forms.Button
#End Region 
End Class
End Namespace
