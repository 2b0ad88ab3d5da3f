Namespace SurfaceTools
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SaveReportForm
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
		Me.OptionsGroupBox = New System.Windows.Forms.GroupBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.Parameter0Box = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Parameter1Box = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Parameter2Box = New System.Windows.Forms.TextBox
		Me.SaveButton = New System.Windows.Forms.Button
		Me.MailButton = New System.Windows.Forms.Button
		Me.SaveDialog = New System.Windows.Forms.SaveFileDialog
		CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.OptionsGroupBox.SuspendLayout()
		Me.SuspendLayout()
		'
		'LogoPictureBox
		'
		Me.LogoPictureBox.Location = New System.Drawing.Point(12, 12)
		Me.LogoPictureBox.Name = "LogoPictureBox"
		Me.LogoPictureBox.Size = New System.Drawing.Size(356, 60)
		Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.LogoPictureBox.TabIndex = 3
		Me.LogoPictureBox.TabStop = False
		'
		'OptionsGroupBox
		'
		Me.OptionsGroupBox.Controls.Add(Me.Label1)
		Me.OptionsGroupBox.Controls.Add(Me.Parameter0Box)
		Me.OptionsGroupBox.Controls.Add(Me.Label2)
		Me.OptionsGroupBox.Controls.Add(Me.Parameter1Box)
		Me.OptionsGroupBox.Controls.Add(Me.Label3)
		Me.OptionsGroupBox.Controls.Add(Me.Parameter2Box)
		Me.OptionsGroupBox.Location = New System.Drawing.Point(12, 80)
		Me.OptionsGroupBox.Name = "OptionsGroupBox"
		Me.OptionsGroupBox.Size = New System.Drawing.Size(356, 104)
		Me.OptionsGroupBox.TabIndex = 0
		Me.OptionsGroupBox.TabStop = False
		Me.OptionsGroupBox.Text = "Report"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(12, 25)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(67, 13)
		Me.Label1.TabIndex = 3
		Me.Label1.Text = "Parameter 1:"
		'
		'Parameter0Box
		'
		Me.Parameter0Box.Location = New System.Drawing.Point(100, 22)
		Me.Parameter0Box.Name = "Parameter0Box"
		Me.Parameter0Box.Size = New System.Drawing.Size(244, 20)
		Me.Parameter0Box.TabIndex = 0
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(12, 51)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(67, 13)
		Me.Label2.TabIndex = 4
		Me.Label2.Text = "Parameter 2:"
		'
		'Parameter1Box
		'
		Me.Parameter1Box.Location = New System.Drawing.Point(100, 48)
		Me.Parameter1Box.Name = "Parameter1Box"
		Me.Parameter1Box.Size = New System.Drawing.Size(244, 20)
		Me.Parameter1Box.TabIndex = 1
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(12, 77)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(67, 13)
		Me.Label3.TabIndex = 5
		Me.Label3.Text = "Parameter 3:"
		'
		'Parameter2Box
		'
		Me.Parameter2Box.Location = New System.Drawing.Point(100, 74)
		Me.Parameter2Box.Name = "Parameter2Box"
		Me.Parameter2Box.Size = New System.Drawing.Size(244, 20)
		Me.Parameter2Box.TabIndex = 2
		'
		'SaveButton
		'
		Me.SaveButton.Location = New System.Drawing.Point(212, 192)
		Me.SaveButton.Name = "SaveButton"
		Me.SaveButton.Size = New System.Drawing.Size(75, 23)
		Me.SaveButton.TabIndex = 1
		Me.SaveButton.Text = "Save..."
		'
		'MailButton
		'
		Me.MailButton.Location = New System.Drawing.Point(293, 192)
		Me.MailButton.Name = "MailButton"
		Me.MailButton.Size = New System.Drawing.Size(75, 23)
		Me.MailButton.TabIndex = 2
		Me.MailButton.Text = "Mail..."
		'
		'SaveDialog
		'
		Me.SaveDialog.Filter = "All files (*.*)|*.*"
		'
		'SaveReportForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(380, 227)
		Me.Controls.Add(Me.LogoPictureBox)
		Me.Controls.Add(Me.OptionsGroupBox)
		Me.Controls.Add(Me.SaveButton)
		Me.Controls.Add(Me.MailButton)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "SaveReportForm"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Report"
		CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
		Me.OptionsGroupBox.ResumeLayout(False)
		Me.OptionsGroupBox.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
	Public WithEvents SaveButton As System.Windows.Forms.Button
	Public WithEvents OptionsGroupBox As System.Windows.Forms.GroupBox
	Public WithEvents MailButton As System.Windows.Forms.Button
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Parameter1Box As System.Windows.Forms.TextBox
	Friend WithEvents Parameter2Box As System.Windows.Forms.TextBox
	Friend WithEvents Parameter0Box As System.Windows.Forms.TextBox
	Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog
#End Region 
End Class
End Namespace
