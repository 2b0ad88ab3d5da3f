Namespace FenlaNia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_InterPointOptions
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
        Me.grpSymbol = New System.Windows.Forms.GroupBox
        Me.cmbSymbolType = New System.Windows.Forms.ComboBox
        Me.lblSymbolSize = New System.Windows.Forms.Label
        Me.nudSymbolSize = New System.Windows.Forms.NumericUpDown
        Me.lblSymbolColor = New System.Windows.Forms.Label
        Me.btnSymbolColor = New System.Windows.Forms.Button
        Me.btnSymbolBorder = New System.Windows.Forms.Button
        Me.chkLayerColors = New System.Windows.Forms.CheckBox
        Me.grpLabels = New System.Windows.Forms.GroupBox
        Me.chkLabels = New System.Windows.Forms.CheckBox
        Me.btnLabelFont = New System.Windows.Forms.Button
        Me.chkLabelBack = New System.Windows.Forms.CheckBox
        Me.btnLabelBack = New System.Windows.Forms.Button
        Me.btnLabelBorder = New System.Windows.Forms.Button
        Me.lblLabelPosition = New System.Windows.Forms.Label
        Me.cmbLabelPosition = New System.Windows.Forms.ComboBox
        Me.ColorPicker = New System.Windows.Forms.ColorDialog
        Me.LabelFontDialog = New System.Windows.Forms.FontDialog
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpSymbol.SuspendLayout()
        Me.grpLabels.SuspendLayout()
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
        'grpSymbol
        '
        Me.grpSymbol.Controls.Add(Me.cmbSymbolType)
        Me.grpSymbol.Controls.Add(Me.lblSymbolSize)
        Me.grpSymbol.Controls.Add(Me.nudSymbolSize)
        Me.grpSymbol.Controls.Add(Me.lblSymbolColor)
        Me.grpSymbol.Controls.Add(Me.btnSymbolColor)
        Me.grpSymbol.Controls.Add(Me.btnSymbolBorder)
        Me.grpSymbol.Controls.Add(Me.chkLayerColors)
        Me.grpSymbol.Location = New System.Drawing.Point(12, 42)
        Me.grpSymbol.Name = "grpSymbol"
        Me.grpSymbol.Size = New System.Drawing.Size(338, 78)
        Me.grpSymbol.TabIndex = 2
        Me.grpSymbol.Text = "Intersection symbols"
        '
        'cmbSymbolType
        '
        Me.cmbSymbolType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSymbolType.FormattingEnabled = True
        Me.cmbSymbolType.Location = New System.Drawing.Point(10, 19)
        Me.cmbSymbolType.Name = "cmbSymbolType"
        Me.cmbSymbolType.Size = New System.Drawing.Size(100, 21)
        Me.cmbSymbolType.TabIndex = 0
        '
        'lblSymbolSize
        '
        Me.lblSymbolSize.AutoSize = True
        Me.lblSymbolSize.Location = New System.Drawing.Point(160, 22)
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
        'lblSymbolColor
        '
        Me.lblSymbolColor.AutoSize = True
        Me.lblSymbolColor.Location = New System.Drawing.Point(10, 51)
        Me.lblSymbolColor.Name = "lblSymbolColor"
        Me.lblSymbolColor.TabIndex = 3
        Me.lblSymbolColor.Text = "Fill / border:"
        '
        'btnSymbolColor
        '
        Me.btnSymbolColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSymbolColor.Location = New System.Drawing.Point(90, 46)
        Me.btnSymbolColor.Name = "btnSymbolColor"
        Me.btnSymbolColor.Size = New System.Drawing.Size(50, 23)
        Me.btnSymbolColor.TabIndex = 4
        Me.btnSymbolColor.Text = ""
        '
        'btnSymbolBorder
        '
        Me.btnSymbolBorder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSymbolBorder.Location = New System.Drawing.Point(146, 46)
        Me.btnSymbolBorder.Name = "btnSymbolBorder"
        Me.btnSymbolBorder.Size = New System.Drawing.Size(50, 23)
        Me.btnSymbolBorder.TabIndex = 5
        Me.btnSymbolBorder.Text = ""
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
        'frmETS_InterPointOptions
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(362, 283)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.grpSymbol)
        Me.Controls.Add(Me.grpLabels)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_InterPointOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Intersection Point Symbology"
        CType(Me.nudSymbolSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSymbol.ResumeLayout(False)
        Me.grpSymbol.PerformLayout()
        Me.grpLabels.ResumeLayout(False)
        Me.grpLabels.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents grpSymbol As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSymbolType As System.Windows.Forms.ComboBox
    Friend WithEvents lblSymbolSize As System.Windows.Forms.Label
    Friend WithEvents nudSymbolSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSymbolColor As System.Windows.Forms.Label
    Friend WithEvents btnSymbolColor As System.Windows.Forms.Button
    Friend WithEvents btnSymbolBorder As System.Windows.Forms.Button
    Friend WithEvents chkLayerColors As System.Windows.Forms.CheckBox
    Friend WithEvents grpLabels As System.Windows.Forms.GroupBox
    Friend WithEvents chkLabels As System.Windows.Forms.CheckBox
    Friend WithEvents btnLabelFont As System.Windows.Forms.Button
    Friend WithEvents chkLabelBack As System.Windows.Forms.CheckBox
    Friend WithEvents btnLabelBack As System.Windows.Forms.Button
    Friend WithEvents btnLabelBorder As System.Windows.Forms.Button
    Friend WithEvents lblLabelPosition As System.Windows.Forms.Label
    Friend WithEvents cmbLabelPosition As System.Windows.Forms.ComboBox
    Friend WithEvents ColorPicker As System.Windows.Forms.ColorDialog
    Friend WithEvents LabelFontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
