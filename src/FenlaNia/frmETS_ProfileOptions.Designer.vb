Namespace FenlaNia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_ProfileOptions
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
        Me.grpFill = New System.Windows.Forms.GroupBox
        Me.lblFillType = New System.Windows.Forms.Label
        Me.cmbFillType = New System.Windows.Forms.ComboBox
        Me.lblTransparency = New System.Windows.Forms.Label
        Me.nudTransparency = New System.Windows.Forms.NumericUpDown
        Me.lblFillColor = New System.Windows.Forms.Label
        Me.btnFillColor = New System.Windows.Forms.Button
        Me.btnFillColor2 = New System.Windows.Forms.Button
        Me.lblFillHatch = New System.Windows.Forms.Label
        Me.cmbFillHatch = New System.Windows.Forms.ComboBox
        Me.lblFillGradient = New System.Windows.Forms.Label
        Me.cmbFillGradient = New System.Windows.Forms.ComboBox
        Me.grpSymbol = New System.Windows.Forms.GroupBox
        Me.chkSymbolVisible = New System.Windows.Forms.CheckBox
        Me.lblSymbolSize = New System.Windows.Forms.Label
        Me.nudSymbolSize = New System.Windows.Forms.NumericUpDown
        Me.cmbSymbolType = New System.Windows.Forms.ComboBox
        Me.lblSymbolColor = New System.Windows.Forms.Label
        Me.btnSymbolColor = New System.Windows.Forms.Button
        Me.btnSymbolBorder = New System.Windows.Forms.Button
        Me.grpLabels = New System.Windows.Forms.GroupBox
        Me.chkLabelPoints = New System.Windows.Forms.CheckBox
        Me.btnLabelFont = New System.Windows.Forms.Button
        Me.ColorPicker = New System.Windows.Forms.ColorDialog
        Me.LabelFontDialog = New System.Windows.Forms.FontDialog
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpLine.SuspendLayout()
        Me.grpFill.SuspendLayout()
        Me.grpSymbol.SuspendLayout()
        Me.grpLabels.SuspendLayout()
        CType(Me.nudLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTransparency, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSymbolSize, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.grpLine.Location = New System.Drawing.Point(12, 42)
        Me.grpLine.Name = "grpLine"
        Me.grpLine.Size = New System.Drawing.Size(338, 78)
        Me.grpLine.TabIndex = 2
        Me.grpLine.Text = "Line"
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
        Me.nudLineWidth.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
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
        Me.cmbLineStyle.Size = New System.Drawing.Size(120, 21)
        Me.cmbLineStyle.TabIndex = 5
        '
        'grpFill
        '
        Me.grpFill.Controls.Add(Me.lblFillType)
        Me.grpFill.Controls.Add(Me.cmbFillType)
        Me.grpFill.Controls.Add(Me.lblTransparency)
        Me.grpFill.Controls.Add(Me.nudTransparency)
        Me.grpFill.Controls.Add(Me.lblFillColor)
        Me.grpFill.Controls.Add(Me.btnFillColor)
        Me.grpFill.Controls.Add(Me.btnFillColor2)
        Me.grpFill.Controls.Add(Me.lblFillHatch)
        Me.grpFill.Controls.Add(Me.cmbFillHatch)
        Me.grpFill.Controls.Add(Me.lblFillGradient)
        Me.grpFill.Controls.Add(Me.cmbFillGradient)
        Me.grpFill.Location = New System.Drawing.Point(12, 126)
        Me.grpFill.Name = "grpFill"
        Me.grpFill.Size = New System.Drawing.Size(338, 106)
        Me.grpFill.TabIndex = 3
        Me.grpFill.Text = "Fill"
        '
        'lblFillType
        '
        Me.lblFillType.AutoSize = True
        Me.lblFillType.Location = New System.Drawing.Point(10, 22)
        Me.lblFillType.Name = "lblFillType"
        Me.lblFillType.TabIndex = 0
        Me.lblFillType.Text = "Type:"
        '
        'cmbFillType
        '
        Me.cmbFillType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFillType.FormattingEnabled = True
        Me.cmbFillType.Location = New System.Drawing.Point(90, 19)
        Me.cmbFillType.Name = "cmbFillType"
        Me.cmbFillType.Size = New System.Drawing.Size(100, 21)
        Me.cmbFillType.TabIndex = 1
        '
        'lblTransparency
        '
        Me.lblTransparency.AutoSize = True
        Me.lblTransparency.Location = New System.Drawing.Point(200, 22)
        Me.lblTransparency.Name = "lblTransparency"
        Me.lblTransparency.TabIndex = 2
        Me.lblTransparency.Text = "Transparency %:"
        '
        'nudTransparency
        '
        Me.nudTransparency.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudTransparency.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudTransparency.Location = New System.Drawing.Point(285, 19)
        Me.nudTransparency.Name = "nudTransparency"
        Me.nudTransparency.Size = New System.Drawing.Size(45, 20)
        Me.nudTransparency.TabIndex = 3
        '
        'lblFillColor
        '
        Me.lblFillColor.AutoSize = True
        Me.lblFillColor.Location = New System.Drawing.Point(10, 50)
        Me.lblFillColor.Name = "lblFillColor"
        Me.lblFillColor.TabIndex = 4
        Me.lblFillColor.Text = "Colours:"
        '
        'btnFillColor
        '
        Me.btnFillColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFillColor.Location = New System.Drawing.Point(90, 45)
        Me.btnFillColor.Name = "btnFillColor"
        Me.btnFillColor.Size = New System.Drawing.Size(50, 23)
        Me.btnFillColor.TabIndex = 5
        Me.btnFillColor.Text = ""
        '
        'btnFillColor2
        '
        Me.btnFillColor2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFillColor2.Location = New System.Drawing.Point(146, 45)
        Me.btnFillColor2.Name = "btnFillColor2"
        Me.btnFillColor2.Size = New System.Drawing.Size(50, 23)
        Me.btnFillColor2.TabIndex = 6
        Me.btnFillColor2.Text = ""
        '
        'lblFillHatch
        '
        Me.lblFillHatch.AutoSize = True
        Me.lblFillHatch.Location = New System.Drawing.Point(10, 79)
        Me.lblFillHatch.Name = "lblFillHatch"
        Me.lblFillHatch.TabIndex = 7
        Me.lblFillHatch.Text = "Hatch:"
        '
        'cmbFillHatch
        '
        Me.cmbFillHatch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFillHatch.FormattingEnabled = True
        Me.cmbFillHatch.Location = New System.Drawing.Point(90, 76)
        Me.cmbFillHatch.Name = "cmbFillHatch"
        Me.cmbFillHatch.Size = New System.Drawing.Size(100, 21)
        Me.cmbFillHatch.TabIndex = 8
        '
        'lblFillGradient
        '
        Me.lblFillGradient.AutoSize = True
        Me.lblFillGradient.Location = New System.Drawing.Point(200, 61)
        Me.lblFillGradient.Name = "lblFillGradient"
        Me.lblFillGradient.TabIndex = 9
        Me.lblFillGradient.Text = "Gradient:"
        '
        'cmbFillGradient
        '
        Me.cmbFillGradient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFillGradient.FormattingEnabled = True
        Me.cmbFillGradient.Location = New System.Drawing.Point(200, 76)
        Me.cmbFillGradient.Name = "cmbFillGradient"
        Me.cmbFillGradient.Size = New System.Drawing.Size(130, 21)
        Me.cmbFillGradient.TabIndex = 10
        '
        'grpSymbol
        '
        Me.grpSymbol.Controls.Add(Me.chkSymbolVisible)
        Me.grpSymbol.Controls.Add(Me.lblSymbolSize)
        Me.grpSymbol.Controls.Add(Me.nudSymbolSize)
        Me.grpSymbol.Controls.Add(Me.cmbSymbolType)
        Me.grpSymbol.Controls.Add(Me.lblSymbolColor)
        Me.grpSymbol.Controls.Add(Me.btnSymbolColor)
        Me.grpSymbol.Controls.Add(Me.btnSymbolBorder)
        Me.grpSymbol.Location = New System.Drawing.Point(12, 238)
        Me.grpSymbol.Name = "grpSymbol"
        Me.grpSymbol.Size = New System.Drawing.Size(338, 78)
        Me.grpSymbol.TabIndex = 4
        Me.grpSymbol.Text = "Point symbols"
        '
        'chkSymbolVisible
        '
        Me.chkSymbolVisible.Location = New System.Drawing.Point(10, 20)
        Me.chkSymbolVisible.Name = "chkSymbolVisible"
        Me.chkSymbolVisible.Size = New System.Drawing.Size(120, 17)
        Me.chkSymbolVisible.TabIndex = 0
        Me.chkSymbolVisible.Text = "Show symbols"
        '
        'lblSymbolSize
        '
        Me.lblSymbolSize.AutoSize = True
        Me.lblSymbolSize.Location = New System.Drawing.Point(160, 21)
        Me.lblSymbolSize.Name = "lblSymbolSize"
        Me.lblSymbolSize.TabIndex = 1
        Me.lblSymbolSize.Text = "Size:"
        '
        'nudSymbolSize
        '
        Me.nudSymbolSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudSymbolSize.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudSymbolSize.Location = New System.Drawing.Point(210, 19)
        Me.nudSymbolSize.Name = "nudSymbolSize"
        Me.nudSymbolSize.Size = New System.Drawing.Size(50, 20)
        Me.nudSymbolSize.TabIndex = 2
        '
        'cmbSymbolType
        '
        Me.cmbSymbolType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSymbolType.FormattingEnabled = True
        Me.cmbSymbolType.Location = New System.Drawing.Point(10, 46)
        Me.cmbSymbolType.Name = "cmbSymbolType"
        Me.cmbSymbolType.Size = New System.Drawing.Size(100, 21)
        Me.cmbSymbolType.TabIndex = 3
        '
        'lblSymbolColor
        '
        Me.lblSymbolColor.AutoSize = True
        Me.lblSymbolColor.Location = New System.Drawing.Point(120, 50)
        Me.lblSymbolColor.Name = "lblSymbolColor"
        Me.lblSymbolColor.TabIndex = 4
        Me.lblSymbolColor.Text = "Fill / border:"
        '
        'btnSymbolColor
        '
        Me.btnSymbolColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSymbolColor.Location = New System.Drawing.Point(200, 45)
        Me.btnSymbolColor.Name = "btnSymbolColor"
        Me.btnSymbolColor.Size = New System.Drawing.Size(50, 23)
        Me.btnSymbolColor.TabIndex = 5
        Me.btnSymbolColor.Text = ""
        '
        'btnSymbolBorder
        '
        Me.btnSymbolBorder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSymbolBorder.Location = New System.Drawing.Point(256, 45)
        Me.btnSymbolBorder.Name = "btnSymbolBorder"
        Me.btnSymbolBorder.Size = New System.Drawing.Size(50, 23)
        Me.btnSymbolBorder.TabIndex = 6
        Me.btnSymbolBorder.Text = ""
        '
        'grpLabels
        '
        Me.grpLabels.Controls.Add(Me.chkLabelPoints)
        Me.grpLabels.Controls.Add(Me.btnLabelFont)
        Me.grpLabels.Location = New System.Drawing.Point(12, 322)
        Me.grpLabels.Name = "grpLabels"
        Me.grpLabels.Size = New System.Drawing.Size(338, 52)
        Me.grpLabels.TabIndex = 5
        Me.grpLabels.Text = "Labels"
        '
        'chkLabelPoints
        '
        Me.chkLabelPoints.Location = New System.Drawing.Point(10, 22)
        Me.chkLabelPoints.Name = "chkLabelPoints"
        Me.chkLabelPoints.Size = New System.Drawing.Size(120, 17)
        Me.chkLabelPoints.TabIndex = 0
        Me.chkLabelPoints.Text = "Label points"
        '
        'btnLabelFont
        '
        Me.btnLabelFont.Location = New System.Drawing.Point(160, 17)
        Me.btnLabelFont.Name = "btnLabelFont"
        Me.btnLabelFont.Size = New System.Drawing.Size(170, 23)
        Me.btnLabelFont.TabIndex = 1
        Me.btnLabelFont.Text = "Label font..."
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
        Me.cmdOK.Location = New System.Drawing.Point(194, 386)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(275, 386)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        '
        'frmETS_ProfileOptions
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(362, 421)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.grpLine)
        Me.Controls.Add(Me.grpFill)
        Me.Controls.Add(Me.grpSymbol)
        Me.Controls.Add(Me.grpLabels)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_ProfileOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Profile Symbology"
        CType(Me.nudLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTransparency, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSymbolSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLine.ResumeLayout(False)
        Me.grpLine.PerformLayout()
        Me.grpFill.ResumeLayout(False)
        Me.grpFill.PerformLayout()
        Me.grpSymbol.ResumeLayout(False)
        Me.grpSymbol.PerformLayout()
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
    Friend WithEvents grpFill As System.Windows.Forms.GroupBox
    Friend WithEvents lblFillType As System.Windows.Forms.Label
    Friend WithEvents cmbFillType As System.Windows.Forms.ComboBox
    Friend WithEvents lblTransparency As System.Windows.Forms.Label
    Friend WithEvents nudTransparency As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblFillColor As System.Windows.Forms.Label
    Friend WithEvents btnFillColor As System.Windows.Forms.Button
    Friend WithEvents btnFillColor2 As System.Windows.Forms.Button
    Friend WithEvents lblFillHatch As System.Windows.Forms.Label
    Friend WithEvents cmbFillHatch As System.Windows.Forms.ComboBox
    Friend WithEvents lblFillGradient As System.Windows.Forms.Label
    Friend WithEvents cmbFillGradient As System.Windows.Forms.ComboBox
    Friend WithEvents grpSymbol As System.Windows.Forms.GroupBox
    Friend WithEvents chkSymbolVisible As System.Windows.Forms.CheckBox
    Friend WithEvents lblSymbolSize As System.Windows.Forms.Label
    Friend WithEvents nudSymbolSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbSymbolType As System.Windows.Forms.ComboBox
    Friend WithEvents lblSymbolColor As System.Windows.Forms.Label
    Friend WithEvents btnSymbolColor As System.Windows.Forms.Button
    Friend WithEvents btnSymbolBorder As System.Windows.Forms.Button
    Friend WithEvents grpLabels As System.Windows.Forms.GroupBox
    Friend WithEvents chkLabelPoints As System.Windows.Forms.CheckBox
    Friend WithEvents btnLabelFont As System.Windows.Forms.Button
    Friend WithEvents ColorPicker As System.Windows.Forms.ColorDialog
    Friend WithEvents LabelFontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
