Namespace FenlaNia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsForm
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
        Me.tabSettings = New System.Windows.Forms.TabControl
        Me.tabChart = New System.Windows.Forms.TabPage
        Me.chkTitleVisible = New System.Windows.Forms.CheckBox
        Me.txtTitleText = New System.Windows.Forms.TextBox
        Me.lblTitleText = New System.Windows.Forms.Label
        Me.btnChartLineColor = New System.Windows.Forms.Button
        Me.lblChartLineColor = New System.Windows.Forms.Label
        Me.nudChartLineWidth = New System.Windows.Forms.NumericUpDown
        Me.lblChartLineWidth = New System.Windows.Forms.Label
        Me.cboChartLineStyle = New System.Windows.Forms.ComboBox
        Me.lblChartLineStyle = New System.Windows.Forms.Label
        Me.cboChartFillType = New System.Windows.Forms.ComboBox
        Me.lblChartFillType = New System.Windows.Forms.Label
        Me.btnChartFillColor = New System.Windows.Forms.Button
        Me.lblChartFillColor = New System.Windows.Forms.Label
        Me.chkZScaleAuto = New System.Windows.Forms.CheckBox
        Me.txtUserZScale = New System.Windows.Forms.TextBox
        Me.lblUserZScale = New System.Windows.Forms.Label
        Me.chkChartBaseAuto = New System.Windows.Forms.CheckBox
        Me.txtChartBase = New System.Windows.Forms.TextBox
        Me.lblChartBase = New System.Windows.Forms.Label
        Me.chkXmajorGridVisible = New System.Windows.Forms.CheckBox
        Me.chkYmajorGridVisible = New System.Windows.Forms.CheckBox
        Me.tabVisibility = New System.Windows.Forms.TabPage
        Me.txtVisObserverOffset = New System.Windows.Forms.TextBox
        Me.lblVisObserverOffset = New System.Windows.Forms.Label
        Me.txtVisTargetOffset = New System.Windows.Forms.TextBox
        Me.lblVisTargetOffset = New System.Windows.Forms.Label
        Me.btnVisColorVisible = New System.Windows.Forms.Button
        Me.lblVisColorVisible = New System.Windows.Forms.Label
        Me.btnVisColorInvisible = New System.Windows.Forms.Button
        Me.lblVisColorInvisible = New System.Windows.Forms.Label
        Me.btnVisColorNoData = New System.Windows.Forms.Button
        Me.lblVisColorNoData = New System.Windows.Forms.Label
        Me.nudVisLineWidth = New System.Windows.Forms.NumericUpDown
        Me.lblVisLineWidth = New System.Windows.Forms.Label
        Me.cboVisLineStyle = New System.Windows.Forms.ComboBox
        Me.lblVisLineStyle = New System.Windows.Forms.Label
        Me.chkVisEarthCurv = New System.Windows.Forms.CheckBox
        Me.chkVisRefraction = New System.Windows.Forms.CheckBox
        Me.txtVisRefractionValue = New System.Windows.Forms.TextBox
        Me.lblVisRefractionValue = New System.Windows.Forms.Label
        Me.chkVisDrawBreaklines = New System.Windows.Forms.CheckBox
        Me.txtVisRotationAngle = New System.Windows.Forms.TextBox
        Me.lblVisRotationAngle = New System.Windows.Forms.Label
        Me.chkVisDeletePrev = New System.Windows.Forms.CheckBox
        Me.tabSampling = New System.Windows.Forms.TabPage
        Me.txtSampleDistance = New System.Windows.Forms.TextBox
        Me.lblSampleDistance = New System.Windows.Forms.Label
        Me.OkButton = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.ColorPicker = New System.Windows.Forms.ColorDialog
        Me.tabSettings.SuspendLayout()
        Me.tabChart.SuspendLayout()
        CType(Me.nudChartLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabVisibility.SuspendLayout()
        CType(Me.nudVisLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSampling.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabSettings
        '
        Me.tabSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabSettings.Controls.Add(Me.tabChart)
        Me.tabSettings.Controls.Add(Me.tabVisibility)
        Me.tabSettings.Controls.Add(Me.tabSampling)
        Me.tabSettings.Location = New System.Drawing.Point(12, 12)
        Me.tabSettings.Name = "tabSettings"
        Me.tabSettings.SelectedIndex = 0
        Me.tabSettings.Size = New System.Drawing.Size(380, 400)
        Me.tabSettings.TabIndex = 0
        '
        'tabChart
        '
        Me.tabChart.Controls.Add(Me.chkTitleVisible)
        Me.tabChart.Controls.Add(Me.lblTitleText)
        Me.tabChart.Controls.Add(Me.txtTitleText)
        Me.tabChart.Controls.Add(Me.lblChartLineColor)
        Me.tabChart.Controls.Add(Me.btnChartLineColor)
        Me.tabChart.Controls.Add(Me.lblChartLineWidth)
        Me.tabChart.Controls.Add(Me.nudChartLineWidth)
        Me.tabChart.Controls.Add(Me.lblChartLineStyle)
        Me.tabChart.Controls.Add(Me.cboChartLineStyle)
        Me.tabChart.Controls.Add(Me.lblChartFillType)
        Me.tabChart.Controls.Add(Me.cboChartFillType)
        Me.tabChart.Controls.Add(Me.lblChartFillColor)
        Me.tabChart.Controls.Add(Me.btnChartFillColor)
        Me.tabChart.Controls.Add(Me.chkZScaleAuto)
        Me.tabChart.Controls.Add(Me.lblUserZScale)
        Me.tabChart.Controls.Add(Me.txtUserZScale)
        Me.tabChart.Controls.Add(Me.chkChartBaseAuto)
        Me.tabChart.Controls.Add(Me.lblChartBase)
        Me.tabChart.Controls.Add(Me.txtChartBase)
        Me.tabChart.Controls.Add(Me.chkXmajorGridVisible)
        Me.tabChart.Controls.Add(Me.chkYmajorGridVisible)
        Me.tabChart.Location = New System.Drawing.Point(4, 22)
        Me.tabChart.Name = "tabChart"
        Me.tabChart.Padding = New System.Windows.Forms.Padding(3)
        Me.tabChart.Size = New System.Drawing.Size(372, 374)
        Me.tabChart.TabIndex = 0
        Me.tabChart.Text = "Profile chart"
        Me.tabChart.UseVisualStyleBackColor = True
        '
        'chkTitleVisible
        '
        Me.chkTitleVisible.AutoSize = True
        Me.chkTitleVisible.Location = New System.Drawing.Point(12, 12)
        Me.chkTitleVisible.Name = "chkTitleVisible"
        Me.chkTitleVisible.TabIndex = 0
        Me.chkTitleVisible.Text = "Show the chart title"
        Me.chkTitleVisible.UseVisualStyleBackColor = True
        '
        'lblTitleText
        '
        Me.lblTitleText.AutoSize = True
        Me.lblTitleText.Location = New System.Drawing.Point(12, 42)
        Me.lblTitleText.Name = "lblTitleText"
        Me.lblTitleText.TabIndex = 1
        Me.lblTitleText.Text = "Title text:"
        '
        'txtTitleText
        '
        Me.txtTitleText.Location = New System.Drawing.Point(200, 39)
        Me.txtTitleText.Name = "txtTitleText"
        Me.txtTitleText.Size = New System.Drawing.Size(150, 20)
        Me.txtTitleText.TabIndex = 2
        '
        'lblChartLineColor
        '
        Me.lblChartLineColor.AutoSize = True
        Me.lblChartLineColor.Location = New System.Drawing.Point(12, 69)
        Me.lblChartLineColor.Name = "lblChartLineColor"
        Me.lblChartLineColor.TabIndex = 3
        Me.lblChartLineColor.Text = "Profile line colour:"
        '
        'btnChartLineColor
        '
        Me.btnChartLineColor.Location = New System.Drawing.Point(200, 66)
        Me.btnChartLineColor.Name = "btnChartLineColor"
        Me.btnChartLineColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChartLineColor.Size = New System.Drawing.Size(60, 22)
        Me.btnChartLineColor.TabIndex = 4
        '
        'lblChartLineWidth
        '
        Me.lblChartLineWidth.AutoSize = True
        Me.lblChartLineWidth.Location = New System.Drawing.Point(12, 96)
        Me.lblChartLineWidth.Name = "lblChartLineWidth"
        Me.lblChartLineWidth.TabIndex = 5
        Me.lblChartLineWidth.Text = "Profile line width:"
        '
        'nudChartLineWidth
        '
        Me.nudChartLineWidth.Location = New System.Drawing.Point(200, 93)
        Me.nudChartLineWidth.Name = "nudChartLineWidth"
        Me.nudChartLineWidth.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudChartLineWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudChartLineWidth.Size = New System.Drawing.Size(60, 20)
        Me.nudChartLineWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudChartLineWidth.TabIndex = 6
        '
        'lblChartLineStyle
        '
        Me.lblChartLineStyle.AutoSize = True
        Me.lblChartLineStyle.Location = New System.Drawing.Point(12, 123)
        Me.lblChartLineStyle.Name = "lblChartLineStyle"
        Me.lblChartLineStyle.TabIndex = 7
        Me.lblChartLineStyle.Text = "Profile line style:"
        '
        'cboChartLineStyle
        '
        Me.cboChartLineStyle.Location = New System.Drawing.Point(200, 120)
        Me.cboChartLineStyle.Name = "cboChartLineStyle"
        Me.cboChartLineStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChartLineStyle.FormattingEnabled = True
        Me.cboChartLineStyle.Items.AddRange(New Object() {"Solid", "Dash", "Dot", "DashDot", "DashDotDot"})
        Me.cboChartLineStyle.Size = New System.Drawing.Size(150, 21)
        Me.cboChartLineStyle.TabIndex = 8
        '
        'lblChartFillType
        '
        Me.lblChartFillType.AutoSize = True
        Me.lblChartFillType.Location = New System.Drawing.Point(12, 150)
        Me.lblChartFillType.Name = "lblChartFillType"
        Me.lblChartFillType.TabIndex = 9
        Me.lblChartFillType.Text = "Fill below the profile:"
        '
        'cboChartFillType
        '
        Me.cboChartFillType.Location = New System.Drawing.Point(200, 147)
        Me.cboChartFillType.Name = "cboChartFillType"
        Me.cboChartFillType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChartFillType.FormattingEnabled = True
        Me.cboChartFillType.Items.AddRange(New Object() {"Solid", "None", "Hatch", "Gradient"})
        Me.cboChartFillType.Size = New System.Drawing.Size(150, 21)
        Me.cboChartFillType.TabIndex = 10
        '
        'lblChartFillColor
        '
        Me.lblChartFillColor.AutoSize = True
        Me.lblChartFillColor.Location = New System.Drawing.Point(12, 177)
        Me.lblChartFillColor.Name = "lblChartFillColor"
        Me.lblChartFillColor.TabIndex = 11
        Me.lblChartFillColor.Text = "Fill colour:"
        '
        'btnChartFillColor
        '
        Me.btnChartFillColor.Location = New System.Drawing.Point(200, 174)
        Me.btnChartFillColor.Name = "btnChartFillColor"
        Me.btnChartFillColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChartFillColor.Size = New System.Drawing.Size(60, 22)
        Me.btnChartFillColor.TabIndex = 12
        '
        'chkZScaleAuto
        '
        Me.chkZScaleAuto.AutoSize = True
        Me.chkZScaleAuto.Location = New System.Drawing.Point(12, 201)
        Me.chkZScaleAuto.Name = "chkZScaleAuto"
        Me.chkZScaleAuto.TabIndex = 13
        Me.chkZScaleAuto.Text = "Automatic vertical exaggeration"
        Me.chkZScaleAuto.UseVisualStyleBackColor = True
        '
        'lblUserZScale
        '
        Me.lblUserZScale.AutoSize = True
        Me.lblUserZScale.Location = New System.Drawing.Point(12, 231)
        Me.lblUserZScale.Name = "lblUserZScale"
        Me.lblUserZScale.TabIndex = 14
        Me.lblUserZScale.Text = "Vertical exaggeration:"
        '
        'txtUserZScale
        '
        Me.txtUserZScale.Location = New System.Drawing.Point(200, 228)
        Me.txtUserZScale.Name = "txtUserZScale"
        Me.txtUserZScale.Size = New System.Drawing.Size(80, 20)
        Me.txtUserZScale.TabIndex = 15
        '
        'chkChartBaseAuto
        '
        Me.chkChartBaseAuto.AutoSize = True
        Me.chkChartBaseAuto.Location = New System.Drawing.Point(12, 255)
        Me.chkChartBaseAuto.Name = "chkChartBaseAuto"
        Me.chkChartBaseAuto.TabIndex = 16
        Me.chkChartBaseAuto.Text = "Automatic chart base"
        Me.chkChartBaseAuto.UseVisualStyleBackColor = True
        '
        'lblChartBase
        '
        Me.lblChartBase.AutoSize = True
        Me.lblChartBase.Location = New System.Drawing.Point(12, 285)
        Me.lblChartBase.Name = "lblChartBase"
        Me.lblChartBase.TabIndex = 17
        Me.lblChartBase.Text = "Chart base elevation:"
        '
        'txtChartBase
        '
        Me.txtChartBase.Location = New System.Drawing.Point(200, 282)
        Me.txtChartBase.Name = "txtChartBase"
        Me.txtChartBase.Size = New System.Drawing.Size(80, 20)
        Me.txtChartBase.TabIndex = 18
        '
        'chkXmajorGridVisible
        '
        Me.chkXmajorGridVisible.AutoSize = True
        Me.chkXmajorGridVisible.Location = New System.Drawing.Point(12, 309)
        Me.chkXmajorGridVisible.Name = "chkXmajorGridVisible"
        Me.chkXmajorGridVisible.TabIndex = 19
        Me.chkXmajorGridVisible.Text = "Show vertical grid lines"
        Me.chkXmajorGridVisible.UseVisualStyleBackColor = True
        '
        'chkYmajorGridVisible
        '
        Me.chkYmajorGridVisible.AutoSize = True
        Me.chkYmajorGridVisible.Location = New System.Drawing.Point(12, 336)
        Me.chkYmajorGridVisible.Name = "chkYmajorGridVisible"
        Me.chkYmajorGridVisible.TabIndex = 20
        Me.chkYmajorGridVisible.Text = "Show horizontal grid lines"
        Me.chkYmajorGridVisible.UseVisualStyleBackColor = True
        '
        'tabVisibility
        '
        Me.tabVisibility.Controls.Add(Me.lblVisObserverOffset)
        Me.tabVisibility.Controls.Add(Me.txtVisObserverOffset)
        Me.tabVisibility.Controls.Add(Me.lblVisTargetOffset)
        Me.tabVisibility.Controls.Add(Me.txtVisTargetOffset)
        Me.tabVisibility.Controls.Add(Me.lblVisColorVisible)
        Me.tabVisibility.Controls.Add(Me.btnVisColorVisible)
        Me.tabVisibility.Controls.Add(Me.lblVisColorInvisible)
        Me.tabVisibility.Controls.Add(Me.btnVisColorInvisible)
        Me.tabVisibility.Controls.Add(Me.lblVisColorNoData)
        Me.tabVisibility.Controls.Add(Me.btnVisColorNoData)
        Me.tabVisibility.Controls.Add(Me.lblVisLineWidth)
        Me.tabVisibility.Controls.Add(Me.nudVisLineWidth)
        Me.tabVisibility.Controls.Add(Me.lblVisLineStyle)
        Me.tabVisibility.Controls.Add(Me.cboVisLineStyle)
        Me.tabVisibility.Controls.Add(Me.chkVisEarthCurv)
        Me.tabVisibility.Controls.Add(Me.chkVisRefraction)
        Me.tabVisibility.Controls.Add(Me.lblVisRefractionValue)
        Me.tabVisibility.Controls.Add(Me.txtVisRefractionValue)
        Me.tabVisibility.Controls.Add(Me.chkVisDrawBreaklines)
        Me.tabVisibility.Controls.Add(Me.lblVisRotationAngle)
        Me.tabVisibility.Controls.Add(Me.txtVisRotationAngle)
        Me.tabVisibility.Controls.Add(Me.chkVisDeletePrev)
        Me.tabVisibility.Location = New System.Drawing.Point(4, 22)
        Me.tabVisibility.Name = "tabVisibility"
        Me.tabVisibility.Padding = New System.Windows.Forms.Padding(3)
        Me.tabVisibility.Size = New System.Drawing.Size(372, 374)
        Me.tabVisibility.TabIndex = 1
        Me.tabVisibility.Text = "Line of sight"
        Me.tabVisibility.UseVisualStyleBackColor = True
        '
        'lblVisObserverOffset
        '
        Me.lblVisObserverOffset.AutoSize = True
        Me.lblVisObserverOffset.Location = New System.Drawing.Point(12, 15)
        Me.lblVisObserverOffset.Name = "lblVisObserverOffset"
        Me.lblVisObserverOffset.TabIndex = 0
        Me.lblVisObserverOffset.Text = "Observer offset:"
        '
        'txtVisObserverOffset
        '
        Me.txtVisObserverOffset.Location = New System.Drawing.Point(200, 12)
        Me.txtVisObserverOffset.Name = "txtVisObserverOffset"
        Me.txtVisObserverOffset.Size = New System.Drawing.Size(80, 20)
        Me.txtVisObserverOffset.TabIndex = 1
        '
        'lblVisTargetOffset
        '
        Me.lblVisTargetOffset.AutoSize = True
        Me.lblVisTargetOffset.Location = New System.Drawing.Point(12, 42)
        Me.lblVisTargetOffset.Name = "lblVisTargetOffset"
        Me.lblVisTargetOffset.TabIndex = 2
        Me.lblVisTargetOffset.Text = "Target offset:"
        '
        'txtVisTargetOffset
        '
        Me.txtVisTargetOffset.Location = New System.Drawing.Point(200, 39)
        Me.txtVisTargetOffset.Name = "txtVisTargetOffset"
        Me.txtVisTargetOffset.Size = New System.Drawing.Size(80, 20)
        Me.txtVisTargetOffset.TabIndex = 3
        '
        'lblVisColorVisible
        '
        Me.lblVisColorVisible.AutoSize = True
        Me.lblVisColorVisible.Location = New System.Drawing.Point(12, 69)
        Me.lblVisColorVisible.Name = "lblVisColorVisible"
        Me.lblVisColorVisible.TabIndex = 4
        Me.lblVisColorVisible.Text = "Visible colour:"
        '
        'btnVisColorVisible
        '
        Me.btnVisColorVisible.Location = New System.Drawing.Point(200, 66)
        Me.btnVisColorVisible.Name = "btnVisColorVisible"
        Me.btnVisColorVisible.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVisColorVisible.Size = New System.Drawing.Size(60, 22)
        Me.btnVisColorVisible.TabIndex = 5
        '
        'lblVisColorInvisible
        '
        Me.lblVisColorInvisible.AutoSize = True
        Me.lblVisColorInvisible.Location = New System.Drawing.Point(12, 96)
        Me.lblVisColorInvisible.Name = "lblVisColorInvisible"
        Me.lblVisColorInvisible.TabIndex = 6
        Me.lblVisColorInvisible.Text = "Hidden colour:"
        '
        'btnVisColorInvisible
        '
        Me.btnVisColorInvisible.Location = New System.Drawing.Point(200, 93)
        Me.btnVisColorInvisible.Name = "btnVisColorInvisible"
        Me.btnVisColorInvisible.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVisColorInvisible.Size = New System.Drawing.Size(60, 22)
        Me.btnVisColorInvisible.TabIndex = 7
        '
        'lblVisColorNoData
        '
        Me.lblVisColorNoData.AutoSize = True
        Me.lblVisColorNoData.Location = New System.Drawing.Point(12, 123)
        Me.lblVisColorNoData.Name = "lblVisColorNoData"
        Me.lblVisColorNoData.TabIndex = 8
        Me.lblVisColorNoData.Text = "No data colour:"
        '
        'btnVisColorNoData
        '
        Me.btnVisColorNoData.Location = New System.Drawing.Point(200, 120)
        Me.btnVisColorNoData.Name = "btnVisColorNoData"
        Me.btnVisColorNoData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVisColorNoData.Size = New System.Drawing.Size(60, 22)
        Me.btnVisColorNoData.TabIndex = 9
        '
        'lblVisLineWidth
        '
        Me.lblVisLineWidth.AutoSize = True
        Me.lblVisLineWidth.Location = New System.Drawing.Point(12, 150)
        Me.lblVisLineWidth.Name = "lblVisLineWidth"
        Me.lblVisLineWidth.TabIndex = 10
        Me.lblVisLineWidth.Text = "Line width:"
        '
        'nudVisLineWidth
        '
        Me.nudVisLineWidth.Location = New System.Drawing.Point(200, 147)
        Me.nudVisLineWidth.Name = "nudVisLineWidth"
        Me.nudVisLineWidth.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudVisLineWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudVisLineWidth.Size = New System.Drawing.Size(60, 20)
        Me.nudVisLineWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudVisLineWidth.TabIndex = 11
        '
        'lblVisLineStyle
        '
        Me.lblVisLineStyle.AutoSize = True
        Me.lblVisLineStyle.Location = New System.Drawing.Point(12, 177)
        Me.lblVisLineStyle.Name = "lblVisLineStyle"
        Me.lblVisLineStyle.TabIndex = 12
        Me.lblVisLineStyle.Text = "Line style:"
        '
        'cboVisLineStyle
        '
        Me.cboVisLineStyle.Location = New System.Drawing.Point(200, 174)
        Me.cboVisLineStyle.Name = "cboVisLineStyle"
        Me.cboVisLineStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVisLineStyle.FormattingEnabled = True
        Me.cboVisLineStyle.Items.AddRange(New Object() {"Solid", "Dash", "Dot", "DashDot", "DashDotDot"})
        Me.cboVisLineStyle.Size = New System.Drawing.Size(150, 21)
        Me.cboVisLineStyle.TabIndex = 13
        '
        'chkVisEarthCurv
        '
        Me.chkVisEarthCurv.AutoSize = True
        Me.chkVisEarthCurv.Location = New System.Drawing.Point(12, 201)
        Me.chkVisEarthCurv.Name = "chkVisEarthCurv"
        Me.chkVisEarthCurv.TabIndex = 14
        Me.chkVisEarthCurv.Text = "Correct for earth curvature"
        Me.chkVisEarthCurv.UseVisualStyleBackColor = True
        '
        'chkVisRefraction
        '
        Me.chkVisRefraction.AutoSize = True
        Me.chkVisRefraction.Location = New System.Drawing.Point(12, 228)
        Me.chkVisRefraction.Name = "chkVisRefraction"
        Me.chkVisRefraction.TabIndex = 15
        Me.chkVisRefraction.Text = "Correct for refraction"
        Me.chkVisRefraction.UseVisualStyleBackColor = True
        '
        'lblVisRefractionValue
        '
        Me.lblVisRefractionValue.AutoSize = True
        Me.lblVisRefractionValue.Location = New System.Drawing.Point(12, 258)
        Me.lblVisRefractionValue.Name = "lblVisRefractionValue"
        Me.lblVisRefractionValue.TabIndex = 16
        Me.lblVisRefractionValue.Text = "Refraction coefficient:"
        '
        'txtVisRefractionValue
        '
        Me.txtVisRefractionValue.Location = New System.Drawing.Point(200, 255)
        Me.txtVisRefractionValue.Name = "txtVisRefractionValue"
        Me.txtVisRefractionValue.Size = New System.Drawing.Size(80, 20)
        Me.txtVisRefractionValue.TabIndex = 17
        '
        'chkVisDrawBreaklines
        '
        Me.chkVisDrawBreaklines.AutoSize = True
        Me.chkVisDrawBreaklines.Location = New System.Drawing.Point(12, 282)
        Me.chkVisDrawBreaklines.Name = "chkVisDrawBreaklines"
        Me.chkVisDrawBreaklines.TabIndex = 18
        Me.chkVisDrawBreaklines.Text = "Draw break lines"
        Me.chkVisDrawBreaklines.UseVisualStyleBackColor = True
        '
        'lblVisRotationAngle
        '
        Me.lblVisRotationAngle.AutoSize = True
        Me.lblVisRotationAngle.Location = New System.Drawing.Point(12, 312)
        Me.lblVisRotationAngle.Name = "lblVisRotationAngle"
        Me.lblVisRotationAngle.TabIndex = 19
        Me.lblVisRotationAngle.Text = "Rotation step (degrees):"
        '
        'txtVisRotationAngle
        '
        Me.txtVisRotationAngle.Location = New System.Drawing.Point(200, 309)
        Me.txtVisRotationAngle.Name = "txtVisRotationAngle"
        Me.txtVisRotationAngle.Size = New System.Drawing.Size(80, 20)
        Me.txtVisRotationAngle.TabIndex = 20
        '
        'chkVisDeletePrev
        '
        Me.chkVisDeletePrev.AutoSize = True
        Me.chkVisDeletePrev.Location = New System.Drawing.Point(12, 336)
        Me.chkVisDeletePrev.Name = "chkVisDeletePrev"
        Me.chkVisDeletePrev.TabIndex = 21
        Me.chkVisDeletePrev.Text = "Delete the previous line of sight graphics"
        Me.chkVisDeletePrev.UseVisualStyleBackColor = True
        '
        'tabSampling
        '
        Me.tabSampling.Controls.Add(Me.lblSampleDistance)
        Me.tabSampling.Controls.Add(Me.txtSampleDistance)
        Me.tabSampling.Location = New System.Drawing.Point(4, 22)
        Me.tabSampling.Name = "tabSampling"
        Me.tabSampling.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSampling.Size = New System.Drawing.Size(372, 374)
        Me.tabSampling.TabIndex = 2
        Me.tabSampling.Text = "Sampling"
        Me.tabSampling.UseVisualStyleBackColor = True
        '
        'lblSampleDistance
        '
        Me.lblSampleDistance.AutoSize = True
        Me.lblSampleDistance.Location = New System.Drawing.Point(12, 15)
        Me.lblSampleDistance.Name = "lblSampleDistance"
        Me.lblSampleDistance.TabIndex = 0
        Me.lblSampleDistance.Text = "Sample distance:"
        '
        'txtSampleDistance
        '
        Me.txtSampleDistance.Location = New System.Drawing.Point(200, 12)
        Me.txtSampleDistance.Name = "txtSampleDistance"
        Me.txtSampleDistance.Size = New System.Drawing.Size(80, 20)
        Me.txtSampleDistance.TabIndex = 1
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(236, 420)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "OK"
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(317, 420)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 2
        Me.CancelBtn.Text = "Cancel"
        '
        'ColorPicker
        '
        Me.ColorPicker.FullOpen = True
        '
        'SettingsForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(404, 455)
        Me.Controls.Add(Me.tabSettings)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        CType(Me.nudChartLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudVisLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSettings.ResumeLayout(False)
        Me.tabChart.ResumeLayout(False)
        Me.tabChart.PerformLayout()
        Me.tabVisibility.ResumeLayout(False)
        Me.tabVisibility.PerformLayout()
        Me.tabSampling.ResumeLayout(False)
        Me.tabSampling.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabSettings As System.Windows.Forms.TabControl
    Friend WithEvents tabChart As System.Windows.Forms.TabPage
    Friend WithEvents chkTitleVisible As System.Windows.Forms.CheckBox
    Friend WithEvents txtTitleText As System.Windows.Forms.TextBox
    Friend WithEvents lblTitleText As System.Windows.Forms.Label
    Friend WithEvents btnChartLineColor As System.Windows.Forms.Button
    Friend WithEvents lblChartLineColor As System.Windows.Forms.Label
    Friend WithEvents nudChartLineWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblChartLineWidth As System.Windows.Forms.Label
    Friend WithEvents cboChartLineStyle As System.Windows.Forms.ComboBox
    Friend WithEvents lblChartLineStyle As System.Windows.Forms.Label
    Friend WithEvents cboChartFillType As System.Windows.Forms.ComboBox
    Friend WithEvents lblChartFillType As System.Windows.Forms.Label
    Friend WithEvents btnChartFillColor As System.Windows.Forms.Button
    Friend WithEvents lblChartFillColor As System.Windows.Forms.Label
    Friend WithEvents chkZScaleAuto As System.Windows.Forms.CheckBox
    Friend WithEvents txtUserZScale As System.Windows.Forms.TextBox
    Friend WithEvents lblUserZScale As System.Windows.Forms.Label
    Friend WithEvents chkChartBaseAuto As System.Windows.Forms.CheckBox
    Friend WithEvents txtChartBase As System.Windows.Forms.TextBox
    Friend WithEvents lblChartBase As System.Windows.Forms.Label
    Friend WithEvents chkXmajorGridVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkYmajorGridVisible As System.Windows.Forms.CheckBox
    Friend WithEvents tabVisibility As System.Windows.Forms.TabPage
    Friend WithEvents txtVisObserverOffset As System.Windows.Forms.TextBox
    Friend WithEvents lblVisObserverOffset As System.Windows.Forms.Label
    Friend WithEvents txtVisTargetOffset As System.Windows.Forms.TextBox
    Friend WithEvents lblVisTargetOffset As System.Windows.Forms.Label
    Friend WithEvents btnVisColorVisible As System.Windows.Forms.Button
    Friend WithEvents lblVisColorVisible As System.Windows.Forms.Label
    Friend WithEvents btnVisColorInvisible As System.Windows.Forms.Button
    Friend WithEvents lblVisColorInvisible As System.Windows.Forms.Label
    Friend WithEvents btnVisColorNoData As System.Windows.Forms.Button
    Friend WithEvents lblVisColorNoData As System.Windows.Forms.Label
    Friend WithEvents nudVisLineWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblVisLineWidth As System.Windows.Forms.Label
    Friend WithEvents cboVisLineStyle As System.Windows.Forms.ComboBox
    Friend WithEvents lblVisLineStyle As System.Windows.Forms.Label
    Friend WithEvents chkVisEarthCurv As System.Windows.Forms.CheckBox
    Friend WithEvents chkVisRefraction As System.Windows.Forms.CheckBox
    Friend WithEvents txtVisRefractionValue As System.Windows.Forms.TextBox
    Friend WithEvents lblVisRefractionValue As System.Windows.Forms.Label
    Friend WithEvents chkVisDrawBreaklines As System.Windows.Forms.CheckBox
    Friend WithEvents txtVisRotationAngle As System.Windows.Forms.TextBox
    Friend WithEvents lblVisRotationAngle As System.Windows.Forms.Label
    Friend WithEvents chkVisDeletePrev As System.Windows.Forms.CheckBox
    Friend WithEvents tabSampling As System.Windows.Forms.TabPage
    Friend WithEvents txtSampleDistance As System.Windows.Forms.TextBox
    Friend WithEvents lblSampleDistance As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents ColorPicker As System.Windows.Forms.ColorDialog
End Class
End Namespace
