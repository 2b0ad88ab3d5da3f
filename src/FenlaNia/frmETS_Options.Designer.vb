Namespace FenlaNia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_Options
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
        Me.grpTitle = New System.Windows.Forms.GroupBox
        Me.chkTitleVisible = New System.Windows.Forms.CheckBox
        Me.lblTitleText = New System.Windows.Forms.Label
        Me.txtTitleText = New System.Windows.Forms.TextBox
        Me.btnTitleFont = New System.Windows.Forms.Button
        Me.chkTitleBack = New System.Windows.Forms.CheckBox
        Me.btnTitleBackColor = New System.Windows.Forms.Button
        Me.btnTitleLineColor = New System.Windows.Forms.Button
        Me.grpControl = New System.Windows.Forms.GroupBox
        Me.lblControlType = New System.Windows.Forms.Label
        Me.cmbControlType = New System.Windows.Forms.ComboBox
        Me.lblControlColors = New System.Windows.Forms.Label
        Me.btnControlColor = New System.Windows.Forms.Button
        Me.btnControlColor2 = New System.Windows.Forms.Button
        Me.lblControlPattern = New System.Windows.Forms.Label
        Me.cmbControlHatch = New System.Windows.Forms.ComboBox
        Me.cmbControlGradient = New System.Windows.Forms.ComboBox
        Me.grpAxes = New System.Windows.Forms.GroupBox
        Me.btnAxisXFont = New System.Windows.Forms.Button
        Me.btnAxisYFont = New System.Windows.Forms.Button
        Me.chkXmajorGrid = New System.Windows.Forms.CheckBox
        Me.chkXminorGrid = New System.Windows.Forms.CheckBox
        Me.chkYmajorGrid = New System.Windows.Forms.CheckBox
        Me.chkYminorGrid = New System.Windows.Forms.CheckBox
        Me.grpChartLine = New System.Windows.Forms.GroupBox
        Me.lblChartLineColor = New System.Windows.Forms.Label
        Me.btnChartLineColor = New System.Windows.Forms.Button
        Me.lblChartLineWidth = New System.Windows.Forms.Label
        Me.nudChartLineWidth = New System.Windows.Forms.NumericUpDown
        Me.lblChartLineStyle = New System.Windows.Forms.Label
        Me.cmbChartLineStyle = New System.Windows.Forms.ComboBox
        Me.grpChartFill = New System.Windows.Forms.GroupBox
        Me.lblChartFillType = New System.Windows.Forms.Label
        Me.cmbChartFillType = New System.Windows.Forms.ComboBox
        Me.lblChartFillColors = New System.Windows.Forms.Label
        Me.btnChartFillColor = New System.Windows.Forms.Button
        Me.btnChartFillColor2 = New System.Windows.Forms.Button
        Me.lblChartFillPattern = New System.Windows.Forms.Label
        Me.cmbChartFillHatch = New System.Windows.Forms.ComboBox
        Me.cmbChartFillGradient = New System.Windows.Forms.ComboBox
        Me.grpScale = New System.Windows.Forms.GroupBox
        Me.chkZScaleAuto = New System.Windows.Forms.CheckBox
        Me.lblUserZScale = New System.Windows.Forms.Label
        Me.txtUserZScale = New System.Windows.Forms.TextBox
        Me.chkChartBaseAuto = New System.Windows.Forms.CheckBox
        Me.lblChartBase = New System.Windows.Forms.Label
        Me.txtChartBase = New System.Windows.Forms.TextBox
        Me.ColorPicker = New System.Windows.Forms.ColorDialog
        Me.ChartFontDialog = New System.Windows.Forms.FontDialog
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpTitle.SuspendLayout()
        Me.grpControl.SuspendLayout()
        Me.grpAxes.SuspendLayout()
        Me.grpChartLine.SuspendLayout()
        Me.grpChartFill.SuspendLayout()
        Me.grpScale.SuspendLayout()
        CType(Me.nudChartLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpTitle
        '
        Me.grpTitle.Controls.Add(Me.chkTitleVisible)
        Me.grpTitle.Controls.Add(Me.lblTitleText)
        Me.grpTitle.Controls.Add(Me.txtTitleText)
        Me.grpTitle.Controls.Add(Me.btnTitleFont)
        Me.grpTitle.Controls.Add(Me.chkTitleBack)
        Me.grpTitle.Controls.Add(Me.btnTitleBackColor)
        Me.grpTitle.Controls.Add(Me.btnTitleLineColor)
        Me.grpTitle.Location = New System.Drawing.Point(12, 12)
        Me.grpTitle.Name = "grpTitle"
        Me.grpTitle.Size = New System.Drawing.Size(290, 130)
        Me.grpTitle.TabIndex = 0
        Me.grpTitle.Text = "Title"
        '
        'chkTitleVisible
        '
        Me.chkTitleVisible.Location = New System.Drawing.Point(10, 20)
        Me.chkTitleVisible.Name = "chkTitleVisible"
        Me.chkTitleVisible.Size = New System.Drawing.Size(120, 17)
        Me.chkTitleVisible.TabIndex = 0
        Me.chkTitleVisible.Text = "Show title"
        '
        'lblTitleText
        '
        Me.lblTitleText.AutoSize = True
        Me.lblTitleText.Location = New System.Drawing.Point(10, 47)
        Me.lblTitleText.Name = "lblTitleText"
        Me.lblTitleText.TabIndex = 1
        Me.lblTitleText.Text = "Text:"
        '
        'txtTitleText
        '
        Me.txtTitleText.Location = New System.Drawing.Point(100, 44)
        Me.txtTitleText.Name = "txtTitleText"
        Me.txtTitleText.Size = New System.Drawing.Size(180, 20)
        Me.txtTitleText.TabIndex = 2
        '
        'btnTitleFont
        '
        Me.btnTitleFont.Location = New System.Drawing.Point(10, 70)
        Me.btnTitleFont.Name = "btnTitleFont"
        Me.btnTitleFont.Size = New System.Drawing.Size(270, 23)
        Me.btnTitleFont.TabIndex = 3
        Me.btnTitleFont.Text = "Title font..."
        '
        'chkTitleBack
        '
        Me.chkTitleBack.Location = New System.Drawing.Point(10, 103)
        Me.chkTitleBack.Name = "chkTitleBack"
        Me.chkTitleBack.Size = New System.Drawing.Size(140, 17)
        Me.chkTitleBack.TabIndex = 4
        Me.chkTitleBack.Text = "Background / border"
        '
        'btnTitleBackColor
        '
        Me.btnTitleBackColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTitleBackColor.Location = New System.Drawing.Point(174, 98)
        Me.btnTitleBackColor.Name = "btnTitleBackColor"
        Me.btnTitleBackColor.Size = New System.Drawing.Size(50, 23)
        Me.btnTitleBackColor.TabIndex = 5
        Me.btnTitleBackColor.Text = ""
        '
        'btnTitleLineColor
        '
        Me.btnTitleLineColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTitleLineColor.Location = New System.Drawing.Point(230, 98)
        Me.btnTitleLineColor.Name = "btnTitleLineColor"
        Me.btnTitleLineColor.Size = New System.Drawing.Size(50, 23)
        Me.btnTitleLineColor.TabIndex = 6
        Me.btnTitleLineColor.Text = ""
        '
        'grpControl
        '
        Me.grpControl.Controls.Add(Me.lblControlType)
        Me.grpControl.Controls.Add(Me.cmbControlType)
        Me.grpControl.Controls.Add(Me.lblControlColors)
        Me.grpControl.Controls.Add(Me.btnControlColor)
        Me.grpControl.Controls.Add(Me.btnControlColor2)
        Me.grpControl.Controls.Add(Me.lblControlPattern)
        Me.grpControl.Controls.Add(Me.cmbControlHatch)
        Me.grpControl.Controls.Add(Me.cmbControlGradient)
        Me.grpControl.Location = New System.Drawing.Point(12, 148)
        Me.grpControl.Name = "grpControl"
        Me.grpControl.Size = New System.Drawing.Size(290, 110)
        Me.grpControl.TabIndex = 1
        Me.grpControl.Text = "Chart background"
        '
        'lblControlType
        '
        Me.lblControlType.AutoSize = True
        Me.lblControlType.Location = New System.Drawing.Point(10, 22)
        Me.lblControlType.Name = "lblControlType"
        Me.lblControlType.TabIndex = 0
        Me.lblControlType.Text = "Type:"
        '
        'cmbControlType
        '
        Me.cmbControlType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbControlType.FormattingEnabled = True
        Me.cmbControlType.Location = New System.Drawing.Point(100, 19)
        Me.cmbControlType.Name = "cmbControlType"
        Me.cmbControlType.Size = New System.Drawing.Size(100, 21)
        Me.cmbControlType.TabIndex = 1
        '
        'lblControlColors
        '
        Me.lblControlColors.AutoSize = True
        Me.lblControlColors.Location = New System.Drawing.Point(10, 50)
        Me.lblControlColors.Name = "lblControlColors"
        Me.lblControlColors.TabIndex = 2
        Me.lblControlColors.Text = "Colours:"
        '
        'btnControlColor
        '
        Me.btnControlColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnControlColor.Location = New System.Drawing.Point(100, 45)
        Me.btnControlColor.Name = "btnControlColor"
        Me.btnControlColor.Size = New System.Drawing.Size(50, 23)
        Me.btnControlColor.TabIndex = 3
        Me.btnControlColor.Text = ""
        '
        'btnControlColor2
        '
        Me.btnControlColor2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnControlColor2.Location = New System.Drawing.Point(156, 45)
        Me.btnControlColor2.Name = "btnControlColor2"
        Me.btnControlColor2.Size = New System.Drawing.Size(50, 23)
        Me.btnControlColor2.TabIndex = 4
        Me.btnControlColor2.Text = ""
        '
        'lblControlPattern
        '
        Me.lblControlPattern.AutoSize = True
        Me.lblControlPattern.Location = New System.Drawing.Point(10, 79)
        Me.lblControlPattern.Name = "lblControlPattern"
        Me.lblControlPattern.TabIndex = 5
        Me.lblControlPattern.Text = "Hatch / gradient:"
        '
        'cmbControlHatch
        '
        Me.cmbControlHatch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbControlHatch.FormattingEnabled = True
        Me.cmbControlHatch.Location = New System.Drawing.Point(100, 76)
        Me.cmbControlHatch.Name = "cmbControlHatch"
        Me.cmbControlHatch.Size = New System.Drawing.Size(85, 21)
        Me.cmbControlHatch.TabIndex = 6
        '
        'cmbControlGradient
        '
        Me.cmbControlGradient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbControlGradient.FormattingEnabled = True
        Me.cmbControlGradient.Location = New System.Drawing.Point(191, 76)
        Me.cmbControlGradient.Name = "cmbControlGradient"
        Me.cmbControlGradient.Size = New System.Drawing.Size(90, 21)
        Me.cmbControlGradient.TabIndex = 7
        '
        'grpAxes
        '
        Me.grpAxes.Controls.Add(Me.btnAxisXFont)
        Me.grpAxes.Controls.Add(Me.btnAxisYFont)
        Me.grpAxes.Controls.Add(Me.chkXmajorGrid)
        Me.grpAxes.Controls.Add(Me.chkXminorGrid)
        Me.grpAxes.Controls.Add(Me.chkYmajorGrid)
        Me.grpAxes.Controls.Add(Me.chkYminorGrid)
        Me.grpAxes.Location = New System.Drawing.Point(12, 264)
        Me.grpAxes.Name = "grpAxes"
        Me.grpAxes.Size = New System.Drawing.Size(290, 110)
        Me.grpAxes.TabIndex = 2
        Me.grpAxes.Text = "Axes"
        '
        'btnAxisXFont
        '
        Me.btnAxisXFont.Location = New System.Drawing.Point(10, 19)
        Me.btnAxisXFont.Name = "btnAxisXFont"
        Me.btnAxisXFont.Size = New System.Drawing.Size(130, 23)
        Me.btnAxisXFont.TabIndex = 0
        Me.btnAxisXFont.Text = "X axis font..."
        '
        'btnAxisYFont
        '
        Me.btnAxisYFont.Location = New System.Drawing.Point(150, 19)
        Me.btnAxisYFont.Name = "btnAxisYFont"
        Me.btnAxisYFont.Size = New System.Drawing.Size(130, 23)
        Me.btnAxisYFont.TabIndex = 1
        Me.btnAxisYFont.Text = "Y axis font..."
        '
        'chkXmajorGrid
        '
        Me.chkXmajorGrid.Location = New System.Drawing.Point(10, 52)
        Me.chkXmajorGrid.Name = "chkXmajorGrid"
        Me.chkXmajorGrid.Size = New System.Drawing.Size(130, 17)
        Me.chkXmajorGrid.TabIndex = 2
        Me.chkXmajorGrid.Text = "X major grid"
        '
        'chkXminorGrid
        '
        Me.chkXminorGrid.Location = New System.Drawing.Point(150, 52)
        Me.chkXminorGrid.Name = "chkXminorGrid"
        Me.chkXminorGrid.Size = New System.Drawing.Size(130, 17)
        Me.chkXminorGrid.TabIndex = 3
        Me.chkXminorGrid.Text = "X minor grid"
        '
        'chkYmajorGrid
        '
        Me.chkYmajorGrid.Location = New System.Drawing.Point(10, 78)
        Me.chkYmajorGrid.Name = "chkYmajorGrid"
        Me.chkYmajorGrid.Size = New System.Drawing.Size(130, 17)
        Me.chkYmajorGrid.TabIndex = 4
        Me.chkYmajorGrid.Text = "Y major grid"
        '
        'chkYminorGrid
        '
        Me.chkYminorGrid.Location = New System.Drawing.Point(150, 78)
        Me.chkYminorGrid.Name = "chkYminorGrid"
        Me.chkYminorGrid.Size = New System.Drawing.Size(130, 17)
        Me.chkYminorGrid.TabIndex = 5
        Me.chkYminorGrid.Text = "Y minor grid"
        '
        'grpChartLine
        '
        Me.grpChartLine.Controls.Add(Me.lblChartLineColor)
        Me.grpChartLine.Controls.Add(Me.btnChartLineColor)
        Me.grpChartLine.Controls.Add(Me.lblChartLineWidth)
        Me.grpChartLine.Controls.Add(Me.nudChartLineWidth)
        Me.grpChartLine.Controls.Add(Me.lblChartLineStyle)
        Me.grpChartLine.Controls.Add(Me.cmbChartLineStyle)
        Me.grpChartLine.Location = New System.Drawing.Point(308, 12)
        Me.grpChartLine.Name = "grpChartLine"
        Me.grpChartLine.Size = New System.Drawing.Size(290, 78)
        Me.grpChartLine.TabIndex = 3
        Me.grpChartLine.Text = "Plot area border"
        '
        'lblChartLineColor
        '
        Me.lblChartLineColor.AutoSize = True
        Me.lblChartLineColor.Location = New System.Drawing.Point(10, 22)
        Me.lblChartLineColor.Name = "lblChartLineColor"
        Me.lblChartLineColor.TabIndex = 0
        Me.lblChartLineColor.Text = "Colour:"
        '
        'btnChartLineColor
        '
        Me.btnChartLineColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChartLineColor.Location = New System.Drawing.Point(100, 17)
        Me.btnChartLineColor.Name = "btnChartLineColor"
        Me.btnChartLineColor.Size = New System.Drawing.Size(50, 23)
        Me.btnChartLineColor.TabIndex = 1
        Me.btnChartLineColor.Text = ""
        '
        'lblChartLineWidth
        '
        Me.lblChartLineWidth.AutoSize = True
        Me.lblChartLineWidth.Location = New System.Drawing.Point(170, 22)
        Me.lblChartLineWidth.Name = "lblChartLineWidth"
        Me.lblChartLineWidth.TabIndex = 2
        Me.lblChartLineWidth.Text = "Width:"
        '
        'nudChartLineWidth
        '
        Me.nudChartLineWidth.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudChartLineWidth.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudChartLineWidth.Location = New System.Drawing.Point(220, 19)
        Me.nudChartLineWidth.Name = "nudChartLineWidth"
        Me.nudChartLineWidth.Size = New System.Drawing.Size(50, 20)
        Me.nudChartLineWidth.TabIndex = 3
        '
        'lblChartLineStyle
        '
        Me.lblChartLineStyle.AutoSize = True
        Me.lblChartLineStyle.Location = New System.Drawing.Point(10, 51)
        Me.lblChartLineStyle.Name = "lblChartLineStyle"
        Me.lblChartLineStyle.TabIndex = 4
        Me.lblChartLineStyle.Text = "Style:"
        '
        'cmbChartLineStyle
        '
        Me.cmbChartLineStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChartLineStyle.FormattingEnabled = True
        Me.cmbChartLineStyle.Location = New System.Drawing.Point(100, 48)
        Me.cmbChartLineStyle.Name = "cmbChartLineStyle"
        Me.cmbChartLineStyle.Size = New System.Drawing.Size(100, 21)
        Me.cmbChartLineStyle.TabIndex = 5
        '
        'grpChartFill
        '
        Me.grpChartFill.Controls.Add(Me.lblChartFillType)
        Me.grpChartFill.Controls.Add(Me.cmbChartFillType)
        Me.grpChartFill.Controls.Add(Me.lblChartFillColors)
        Me.grpChartFill.Controls.Add(Me.btnChartFillColor)
        Me.grpChartFill.Controls.Add(Me.btnChartFillColor2)
        Me.grpChartFill.Controls.Add(Me.lblChartFillPattern)
        Me.grpChartFill.Controls.Add(Me.cmbChartFillHatch)
        Me.grpChartFill.Controls.Add(Me.cmbChartFillGradient)
        Me.grpChartFill.Location = New System.Drawing.Point(308, 96)
        Me.grpChartFill.Name = "grpChartFill"
        Me.grpChartFill.Size = New System.Drawing.Size(290, 110)
        Me.grpChartFill.TabIndex = 4
        Me.grpChartFill.Text = "Plot area fill"
        '
        'lblChartFillType
        '
        Me.lblChartFillType.AutoSize = True
        Me.lblChartFillType.Location = New System.Drawing.Point(10, 22)
        Me.lblChartFillType.Name = "lblChartFillType"
        Me.lblChartFillType.TabIndex = 0
        Me.lblChartFillType.Text = "Type:"
        '
        'cmbChartFillType
        '
        Me.cmbChartFillType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChartFillType.FormattingEnabled = True
        Me.cmbChartFillType.Location = New System.Drawing.Point(100, 19)
        Me.cmbChartFillType.Name = "cmbChartFillType"
        Me.cmbChartFillType.Size = New System.Drawing.Size(100, 21)
        Me.cmbChartFillType.TabIndex = 1
        '
        'lblChartFillColors
        '
        Me.lblChartFillColors.AutoSize = True
        Me.lblChartFillColors.Location = New System.Drawing.Point(10, 50)
        Me.lblChartFillColors.Name = "lblChartFillColors"
        Me.lblChartFillColors.TabIndex = 2
        Me.lblChartFillColors.Text = "Colours:"
        '
        'btnChartFillColor
        '
        Me.btnChartFillColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChartFillColor.Location = New System.Drawing.Point(100, 45)
        Me.btnChartFillColor.Name = "btnChartFillColor"
        Me.btnChartFillColor.Size = New System.Drawing.Size(50, 23)
        Me.btnChartFillColor.TabIndex = 3
        Me.btnChartFillColor.Text = ""
        '
        'btnChartFillColor2
        '
        Me.btnChartFillColor2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChartFillColor2.Location = New System.Drawing.Point(156, 45)
        Me.btnChartFillColor2.Name = "btnChartFillColor2"
        Me.btnChartFillColor2.Size = New System.Drawing.Size(50, 23)
        Me.btnChartFillColor2.TabIndex = 4
        Me.btnChartFillColor2.Text = ""
        '
        'lblChartFillPattern
        '
        Me.lblChartFillPattern.AutoSize = True
        Me.lblChartFillPattern.Location = New System.Drawing.Point(10, 79)
        Me.lblChartFillPattern.Name = "lblChartFillPattern"
        Me.lblChartFillPattern.TabIndex = 5
        Me.lblChartFillPattern.Text = "Hatch / gradient:"
        '
        'cmbChartFillHatch
        '
        Me.cmbChartFillHatch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChartFillHatch.FormattingEnabled = True
        Me.cmbChartFillHatch.Location = New System.Drawing.Point(100, 76)
        Me.cmbChartFillHatch.Name = "cmbChartFillHatch"
        Me.cmbChartFillHatch.Size = New System.Drawing.Size(85, 21)
        Me.cmbChartFillHatch.TabIndex = 6
        '
        'cmbChartFillGradient
        '
        Me.cmbChartFillGradient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChartFillGradient.FormattingEnabled = True
        Me.cmbChartFillGradient.Location = New System.Drawing.Point(191, 76)
        Me.cmbChartFillGradient.Name = "cmbChartFillGradient"
        Me.cmbChartFillGradient.Size = New System.Drawing.Size(90, 21)
        Me.cmbChartFillGradient.TabIndex = 7
        '
        'grpScale
        '
        Me.grpScale.Controls.Add(Me.chkZScaleAuto)
        Me.grpScale.Controls.Add(Me.lblUserZScale)
        Me.grpScale.Controls.Add(Me.txtUserZScale)
        Me.grpScale.Controls.Add(Me.chkChartBaseAuto)
        Me.grpScale.Controls.Add(Me.lblChartBase)
        Me.grpScale.Controls.Add(Me.txtChartBase)
        Me.grpScale.Location = New System.Drawing.Point(308, 212)
        Me.grpScale.Name = "grpScale"
        Me.grpScale.Size = New System.Drawing.Size(290, 162)
        Me.grpScale.TabIndex = 5
        Me.grpScale.Text = "Vertical scale"
        '
        'chkZScaleAuto
        '
        Me.chkZScaleAuto.Location = New System.Drawing.Point(10, 20)
        Me.chkZScaleAuto.Name = "chkZScaleAuto"
        Me.chkZScaleAuto.Size = New System.Drawing.Size(260, 17)
        Me.chkZScaleAuto.TabIndex = 0
        Me.chkZScaleAuto.Text = "Automatic vertical exaggeration"
        '
        'lblUserZScale
        '
        Me.lblUserZScale.AutoSize = True
        Me.lblUserZScale.Location = New System.Drawing.Point(10, 47)
        Me.lblUserZScale.Name = "lblUserZScale"
        Me.lblUserZScale.TabIndex = 1
        Me.lblUserZScale.Text = "Exaggeration:"
        '
        'txtUserZScale
        '
        Me.txtUserZScale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtUserZScale.Location = New System.Drawing.Point(120, 44)
        Me.txtUserZScale.Name = "txtUserZScale"
        Me.txtUserZScale.Size = New System.Drawing.Size(80, 20)
        Me.txtUserZScale.TabIndex = 2
        '
        'chkChartBaseAuto
        '
        Me.chkChartBaseAuto.Location = New System.Drawing.Point(10, 78)
        Me.chkChartBaseAuto.Name = "chkChartBaseAuto"
        Me.chkChartBaseAuto.Size = New System.Drawing.Size(260, 17)
        Me.chkChartBaseAuto.TabIndex = 3
        Me.chkChartBaseAuto.Text = "Automatic chart base"
        '
        'lblChartBase
        '
        Me.lblChartBase.AutoSize = True
        Me.lblChartBase.Location = New System.Drawing.Point(10, 105)
        Me.lblChartBase.Name = "lblChartBase"
        Me.lblChartBase.TabIndex = 4
        Me.lblChartBase.Text = "Chart base:"
        '
        'txtChartBase
        '
        Me.txtChartBase.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtChartBase.Location = New System.Drawing.Point(120, 102)
        Me.txtChartBase.Name = "txtChartBase"
        Me.txtChartBase.Size = New System.Drawing.Size(80, 20)
        Me.txtChartBase.TabIndex = 5
        '
        'ColorPicker
        '
        Me.ColorPicker.FullOpen = True
        '
        'ChartFontDialog
        '
        Me.ChartFontDialog.ShowColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(442, 386)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(523, 386)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        '
        'frmETS_Options
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(610, 421)
        Me.Controls.Add(Me.grpTitle)
        Me.Controls.Add(Me.grpControl)
        Me.Controls.Add(Me.grpAxes)
        Me.Controls.Add(Me.grpChartLine)
        Me.Controls.Add(Me.grpChartFill)
        Me.Controls.Add(Me.grpScale)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_Options"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Chart Options"
        CType(Me.nudChartLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTitle.ResumeLayout(False)
        Me.grpTitle.PerformLayout()
        Me.grpControl.ResumeLayout(False)
        Me.grpControl.PerformLayout()
        Me.grpAxes.ResumeLayout(False)
        Me.grpAxes.PerformLayout()
        Me.grpChartLine.ResumeLayout(False)
        Me.grpChartLine.PerformLayout()
        Me.grpChartFill.ResumeLayout(False)
        Me.grpChartFill.PerformLayout()
        Me.grpScale.ResumeLayout(False)
        Me.grpScale.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpTitle As System.Windows.Forms.GroupBox
    Friend WithEvents chkTitleVisible As System.Windows.Forms.CheckBox
    Friend WithEvents lblTitleText As System.Windows.Forms.Label
    Friend WithEvents txtTitleText As System.Windows.Forms.TextBox
    Friend WithEvents btnTitleFont As System.Windows.Forms.Button
    Friend WithEvents chkTitleBack As System.Windows.Forms.CheckBox
    Friend WithEvents btnTitleBackColor As System.Windows.Forms.Button
    Friend WithEvents btnTitleLineColor As System.Windows.Forms.Button
    Friend WithEvents grpControl As System.Windows.Forms.GroupBox
    Friend WithEvents lblControlType As System.Windows.Forms.Label
    Friend WithEvents cmbControlType As System.Windows.Forms.ComboBox
    Friend WithEvents lblControlColors As System.Windows.Forms.Label
    Friend WithEvents btnControlColor As System.Windows.Forms.Button
    Friend WithEvents btnControlColor2 As System.Windows.Forms.Button
    Friend WithEvents lblControlPattern As System.Windows.Forms.Label
    Friend WithEvents cmbControlHatch As System.Windows.Forms.ComboBox
    Friend WithEvents cmbControlGradient As System.Windows.Forms.ComboBox
    Friend WithEvents grpAxes As System.Windows.Forms.GroupBox
    Friend WithEvents btnAxisXFont As System.Windows.Forms.Button
    Friend WithEvents btnAxisYFont As System.Windows.Forms.Button
    Friend WithEvents chkXmajorGrid As System.Windows.Forms.CheckBox
    Friend WithEvents chkXminorGrid As System.Windows.Forms.CheckBox
    Friend WithEvents chkYmajorGrid As System.Windows.Forms.CheckBox
    Friend WithEvents chkYminorGrid As System.Windows.Forms.CheckBox
    Friend WithEvents grpChartLine As System.Windows.Forms.GroupBox
    Friend WithEvents lblChartLineColor As System.Windows.Forms.Label
    Friend WithEvents btnChartLineColor As System.Windows.Forms.Button
    Friend WithEvents lblChartLineWidth As System.Windows.Forms.Label
    Friend WithEvents nudChartLineWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblChartLineStyle As System.Windows.Forms.Label
    Friend WithEvents cmbChartLineStyle As System.Windows.Forms.ComboBox
    Friend WithEvents grpChartFill As System.Windows.Forms.GroupBox
    Friend WithEvents lblChartFillType As System.Windows.Forms.Label
    Friend WithEvents cmbChartFillType As System.Windows.Forms.ComboBox
    Friend WithEvents lblChartFillColors As System.Windows.Forms.Label
    Friend WithEvents btnChartFillColor As System.Windows.Forms.Button
    Friend WithEvents btnChartFillColor2 As System.Windows.Forms.Button
    Friend WithEvents lblChartFillPattern As System.Windows.Forms.Label
    Friend WithEvents cmbChartFillHatch As System.Windows.Forms.ComboBox
    Friend WithEvents cmbChartFillGradient As System.Windows.Forms.ComboBox
    Friend WithEvents grpScale As System.Windows.Forms.GroupBox
    Friend WithEvents chkZScaleAuto As System.Windows.Forms.CheckBox
    Friend WithEvents lblUserZScale As System.Windows.Forms.Label
    Friend WithEvents txtUserZScale As System.Windows.Forms.TextBox
    Friend WithEvents chkChartBaseAuto As System.Windows.Forms.CheckBox
    Friend WithEvents lblChartBase As System.Windows.Forms.Label
    Friend WithEvents txtChartBase As System.Windows.Forms.TextBox
    Friend WithEvents ColorPicker As System.Windows.Forms.ColorDialog
    Friend WithEvents ChartFontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
