Namespace FenlaNia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_InterLineOptions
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
        Me.lblName = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.grpLine = New System.Windows.Forms.GroupBox
        Me.lblLineColor = New System.Windows.Forms.Label
        Me.btnLineColor = New System.Windows.Forms.Button
        Me.lblLineWidth = New System.Windows.Forms.Label
        Me.nudLineWidth = New System.Windows.Forms.NumericUpDown
        Me.lblLineStyle = New System.Windows.Forms.Label
        Me.cmbLineStyle = New System.Windows.Forms.ComboBox
        Me.chkLayerColors = New System.Windows.Forms.CheckBox
        Me.grpLabels = New System.Windows.Forms.GroupBox
        Me.chkLabels = New System.Windows.Forms.CheckBox
        Me.btnLabelFont = New System.Windows.Forms.Button
        Me.chkLabelBack = New System.Windows.Forms.CheckBox
        Me.btnLabelBack = New System.Windows.Forms.Button
        Me.btnLabelBorder = New System.Windows.Forms.Button
        Me.lblLabelPosition = New System.Windows.Forms.Label
        Me.cmbLabelPosition = New System.Windows.Forms.ComboBox
        Me.lblLabelAt = New System.Windows.Forms.Label
        Me.cmbLabelAt = New System.Windows.Forms.ComboBox
        Me.ColorPicker = New System.Windows.Forms.ColorDialog
        Me.LabelFontDialog = New System.Windows.Forms.FontDialog
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpLine.SuspendLayout()
        Me.grpLabels.SuspendLayout()
        CType(Me.nudLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(12, 15)
        Me.lblName.Name = "lblName"
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Layer:"
        '
        'txtName
        '
        Me.txtName.ReadOnly = True
        Me.txtName.TabStop = False
        Me.txtName.Location = New System.Drawing.Point(100, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(250, 20)
        Me.txtName.TabIndex = 1
        '
        'grpLine
        '
        Me.grpLine.Controls.Add(Me.lblLineColor)
        Me.grpLine.Controls.Add(Me.btnLineColor)
        Me.grpLine.Controls.Add(Me.lblLineWidth)
        Me.grpLine.Controls.Add(Me.nudLineWidth)
        Me.grpLine.Controls.Add(Me.lblLineStyle)
        Me.grpLine.Controls.Add(Me.cmbLineStyle)
        Me.grpLine.Controls.Add(Me.chkLayerColors)
        Me.grpLine.Location = New System.Drawing.Point(12, 42)
        Me.grpLine.Name = "grpLine"
        Me.grpLine.Size = New System.Drawing.Size(338, 78)
        Me.grpLine.TabIndex = 2
        Me.grpLine.Text = "Intersection lines"
        '
        'lblLineColor
        '
        Me.lblLineColor.AutoSize = True
        Me.lblLineColor.Location = New System.Drawing.Point(10, 22)
        Me.lblLineColor.Name = "lblLineColor"
        Me.lblLineColor.TabIndex = 0
        Me.lblLineColor.Text = "Colour:"
        '
        'btnLineColor
        '
        Me.btnLineColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLineColor.Location = New System.Drawing.Point(90, 17)
        Me.btnLineColor.Name = "btnLineColor"
        Me.btnLineColor.Size = New System.Drawing.Size(50, 23)
        Me.btnLineColor.TabIndex = 1
        Me.btnLineColor.Text = ""
        '
        'lblLineWidth
        '
        Me.lblLineWidth.AutoSize = True
        Me.lblLineWidth.Location = New System.Drawing.Point(160, 22)
        Me.lblLineWidth.Name = "lblLineWidth"
        Me.lblLineWidth.TabIndex = 2
        Me.lblLineWidth.Text = "Width:"
        '
        'nudLineWidth
        '
        Me.nudLineWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudLineWidth.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudLineWidth.Location = New System.Drawing.Point(210, 19)
        Me.nudLineWidth.Name = "nudLineWidth"
        Me.nudLineWidth.Size = New System.Drawing.Size(50, 20)
        Me.nudLineWidth.TabIndex = 3
        '
        'lblLineStyle
        '
        Me.lblLineStyle.AutoSize = True
        Me.lblLineStyle.Location = New System.Drawing.Point(10, 51)
        Me.lblLineStyle.Name = "lblLineStyle"
        Me.lblLineStyle.TabIndex = 4
        Me.lblLineStyle.Text = "Style:"
        '
        'cmbLineStyle
        '
        Me.cmbLineStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineStyle.FormattingEnabled = True
        Me.cmbLineStyle.Location = New System.Drawing.Point(90, 48)
        Me.cmbLineStyle.Name = "cmbLineStyle"
        Me.cmbLineStyle.Size = New System.Drawing.Size(100, 21)
        Me.cmbLineStyle.TabIndex = 5
        '
        'chkLayerColors
        '
        Me.chkLayerColors.Location = New System.Drawing.Point(210, 50)
        Me.chkLayerColors.Name = "chkLayerColors"
        Me.chkLayerColors.Size = New System.Drawing.Size(125, 17)
        Me.chkLayerColors.TabIndex = 6
        Me.chkLayerColors.Text = "Colour by feature"
        '
        'grpLabels
        '
        Me.grpLabels.Controls.Add(Me.chkLabels)
        Me.grpLabels.Controls.Add(Me.btnLabelFont)
        Me.grpLabels.Controls.Add(Me.chkLabelBack)
        Me.grpLabels.Controls.Add(Me.btnLabelBack)
        Me.grpLabels.Controls.Add(Me.btnLabelBorder)
        Me.grpLabels.Controls.Add(Me.lblLabelPosition)
        Me.grpLabels.Controls.Add(Me.cmbLabelPosition)
        Me.grpLabels.Controls.Add(Me.lblLabelAt)
        Me.grpLabels.Controls.Add(Me.cmbLabelAt)
        Me.grpLabels.Location = New System.Drawing.Point(12, 126)
        Me.grpLabels.Name = "grpLabels"
        Me.grpLabels.Size = New System.Drawing.Size(338, 110)
        Me.grpLabels.TabIndex = 3
        Me.grpLabels.Text = "Labels"
        '
        'chkLabels
        '
        Me.chkLabels.Location = New System.Drawing.Point(10, 22)
        Me.chkLabels.Name = "chkLabels"
        Me.chkLabels.Size = New System.Drawing.Size(120, 17)
        Me.chkLabels.TabIndex = 0
        Me.chkLabels.Text = "Show labels"
        '
        'btnLabelFont
        '
        Me.btnLabelFont.Location = New System.Drawing.Point(160, 17)
        Me.btnLabelFont.Name = "btnLabelFont"
        Me.btnLabelFont.Size = New System.Drawing.Size(170, 23)
        Me.btnLabelFont.TabIndex = 1
        Me.btnLabelFont.Text = "Label font..."
        '
        'chkLabelBack
        '
        Me.chkLabelBack.Location = New System.Drawing.Point(10, 51)
        Me.chkLabelBack.Name = "chkLabelBack"
        Me.chkLabelBack.Size = New System.Drawing.Size(140, 17)
        Me.chkLabelBack.TabIndex = 2
        Me.chkLabelBack.Text = "Label background"
        '
        'btnLabelBack
        '
        Me.btnLabelBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLabelBack.Location = New System.Drawing.Point(160, 46)
        Me.btnLabelBack.Name = "btnLabelBack"
        Me.btnLabelBack.Size = New System.Drawing.Size(50, 23)
        Me.btnLabelBack.TabIndex = 3
        Me.btnLabelBack.Text = ""
        '
        'btnLabelBorder
        '
        Me.btnLabelBorder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLabelBorder.Location = New System.Drawing.Point(216, 46)
        Me.btnLabelBorder.Name = "btnLabelBorder"
        Me.btnLabelBorder.Size = New System.Drawing.Size(50, 23)
        Me.btnLabelBorder.TabIndex = 4
        Me.btnLabelBorder.Text = ""
        '
        'lblLabelPosition
        '
        Me.lblLabelPosition.AutoSize = True
        Me.lblLabelPosition.Location = New System.Drawing.Point(10, 82)
        Me.lblLabelPosition.Name = "lblLabelPosition"
        Me.lblLabelPosition.TabIndex = 5
        Me.lblLabelPosition.Text = "Position:"
        '
        'cmbLabelPosition
        '
        Me.cmbLabelPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLabelPosition.FormattingEnabled = True
        Me.cmbLabelPosition.Location = New System.Drawing.Point(90, 79)
        Me.cmbLabelPosition.Name = "cmbLabelPosition"
        Me.cmbLabelPosition.Size = New System.Drawing.Size(120, 21)
        Me.cmbLabelPosition.TabIndex = 6
        '
        'lblLabelAt
        '
        Me.lblLabelAt.AutoSize = True
        Me.lblLabelAt.Location = New System.Drawing.Point(216, 82)
        Me.lblLabelAt.Name = "lblLabelAt"
        Me.lblLabelAt.TabIndex = 7
        Me.lblLabelAt.Text = "At:"
        '
        'cmbLabelAt
        '
        Me.cmbLabelAt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLabelAt.FormattingEnabled = True
        Me.cmbLabelAt.Location = New System.Drawing.Point(245, 79)
        Me.cmbLabelAt.Name = "cmbLabelAt"
        Me.cmbLabelAt.Size = New System.Drawing.Size(85, 21)
        Me.cmbLabelAt.TabIndex = 8
        '
        'ColorPicker
        '
        Me.ColorPicker.FullOpen = True
        '
        'LabelFontDialog
        '
        Me.LabelFontDialog.ShowColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(194, 248)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(275, 248)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        '
        'frmETS_InterLineOptions
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(362, 283)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.grpLine)
        Me.Controls.Add(Me.grpLabels)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_InterLineOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Intersection Line Symbology"
        CType(Me.nudLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLine.ResumeLayout(False)
        Me.grpLine.PerformLayout()
        Me.grpLabels.ResumeLayout(False)
        Me.grpLabels.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents grpLine As System.Windows.Forms.GroupBox
    Friend WithEvents lblLineColor As System.Windows.Forms.Label
    Friend WithEvents btnLineColor As System.Windows.Forms.Button
    Friend WithEvents lblLineWidth As System.Windows.Forms.Label
    Friend WithEvents nudLineWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblLineStyle As System.Windows.Forms.Label
    Friend WithEvents cmbLineStyle As System.Windows.Forms.ComboBox
    Friend WithEvents chkLayerColors As System.Windows.Forms.CheckBox
    Friend WithEvents grpLabels As System.Windows.Forms.GroupBox
    Friend WithEvents chkLabels As System.Windows.Forms.CheckBox
    Friend WithEvents btnLabelFont As System.Windows.Forms.Button
    Friend WithEvents chkLabelBack As System.Windows.Forms.CheckBox
    Friend WithEvents btnLabelBack As System.Windows.Forms.Button
    Friend WithEvents btnLabelBorder As System.Windows.Forms.Button
    Friend WithEvents lblLabelPosition As System.Windows.Forms.Label
    Friend WithEvents cmbLabelPosition As System.Windows.Forms.ComboBox
    Friend WithEvents lblLabelAt As System.Windows.Forms.Label
    Friend WithEvents cmbLabelAt As System.Windows.Forms.ComboBox
    Friend WithEvents ColorPicker As System.Windows.Forms.ColorDialog
    Friend WithEvents LabelFontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
