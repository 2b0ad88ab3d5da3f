Namespace SurfaceTools
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileOpenForm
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
		Me.components = New System.ComponentModel.Container
		Me.HintToolTip = New System.Windows.Forms.ToolTip(Me.components)
		Me.LogoPictureBox = New System.Windows.Forms.PictureBox
		Me.OptionsGroupBox = New System.Windows.Forms.GroupBox
		Me.BrowseButton = New System.Windows.Forms.Button
		Me.FileDialog = New System.Windows.Forms.OpenFileDialog
		CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.OptionsGroupBox.SuspendLayout()
		Me.SuspendLayout()
		'
		'LogoPictureBox
		'
		Me.LogoPictureBox.Location = New System.Drawing.Point(12, 12)
		Me.LogoPictureBox.Name = "LogoPictureBox"
		Me.LogoPictureBox.Size = New System.Drawing.Size(336, 60)
		Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.LogoPictureBox.TabIndex = 1
		Me.LogoPictureBox.TabStop = False
		'
		'OptionsGroupBox
		'
		Me.OptionsGroupBox.Controls.Add(Me.BrowseButton)
		Me.OptionsGroupBox.Location = New System.Drawing.Point(12, 80)
		Me.OptionsGroupBox.Name = "OptionsGroupBox"
		Me.OptionsGroupBox.Size = New System.Drawing.Size(336, 60)
		Me.OptionsGroupBox.TabIndex = 0
		Me.OptionsGroupBox.TabStop = False
		Me.OptionsGroupBox.Text = "File"
		'
		'BrowseButton
		'
		Me.BrowseButton.Location = New System.Drawing.Point(12, 22)
		Me.BrowseButton.Name = "BrowseButton"
		Me.BrowseButton.Size = New System.Drawing.Size(90, 25)
		Me.BrowseButton.TabIndex = 0
		Me.BrowseButton.Text = "Browse..."
		Me.HintToolTip.SetToolTip(Me.BrowseButton, "Choose a file")
		'
		'FileDialog
		'
		Me.FileDialog.Filter = "All files (*.*)|*.*"
		'
		'FileOpenForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(360, 152)
		Me.Controls.Add(Me.LogoPictureBox)
		Me.Controls.Add(Me.OptionsGroupBox)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FileOpenForm"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Register"
		CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
		Me.OptionsGroupBox.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Public HintToolTip As System.Windows.Forms.ToolTip
	Public WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
	Public WithEvents BrowseButton As System.Windows.Forms.Button
	Public WithEvents OptionsGroupBox As System.Windows.Forms.GroupBox
	Friend WithEvents FileDialog As System.Windows.Forms.OpenFileDialog
#End Region 
End Class
End Namespace
