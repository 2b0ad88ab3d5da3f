Namespace FenlaNia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_LosOptions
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
        Me.grpOffsets = New System.Windows.Forms.GroupBox
        Me.lblObserverOffset = New System.Windows.Forms.Label
        Me.txtObserverOffset = New System.Windows.Forms.TextBox
        Me.lblTargetOffset = New System.Windows.Forms.Label
        Me.txtTargetOffset = New System.Windows.Forms.TextBox
        Me.grpDisplay = New System.Windows.Forms.GroupBox
        Me.lblColorVisible = New System.Windows.Forms.Label
        Me.btnColorVisible = New System.Windows.Forms.Button
        Me.lblColorInvisible = New System.Windows.Forms.Label
        Me.btnColorInvisible = New System.Windows.Forms.Button
        Me.lblColorNoData = New System.Windows.Forms.Label
        Me.btnColorNoData = New System.Windows.Forms.Button
        Me.lblLineWidth = New System.Windows.Forms.Label
        Me.nudLineWidth = New System.Windows.Forms.NumericUpDown
        Me.cmbLineStyle = New System.Windows.Forms.ComboBox
        Me.chkDrawBreaklines = New System.Windows.Forms.CheckBox
        Me.grpEarth = New System.Windows.Forms.GroupBox
        Me.chkEarthCurv = New System.Windows.Forms.CheckBox
        Me.chkRefraction = New System.Windows.Forms.CheckBox
        Me.txtRefractionValue = New System.Windows.Forms.TextBox
        Me.chkRadio = New System.Windows.Forms.CheckBox
        Me.txtRadioValue = New System.Windows.Forms.TextBox
        Me.grpRotation = New System.Windows.Forms.GroupBox
        Me.lblRotationAngle = New System.Windows.Forms.Label
        Me.txtRotationAngle = New System.Windows.Forms.TextBox
        Me.chkDeletePrev = New System.Windows.Forms.CheckBox
        Me.ColorPicker = New System.Windows.Forms.ColorDialog
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpOffsets.SuspendLayout()
        Me.grpDisplay.SuspendLayout()
        Me.grpEarth.SuspendLayout()
        Me.grpRotation.SuspendLayout()
        CType(Me.nudLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpOffsets
        '
        Me.grpOffsets.Controls.Add(Me.lblObserverOffset)
        Me.grpOffsets.Controls.Add(Me.txtObserverOffset)
        Me.grpOffsets.Controls.Add(Me.lblTargetOffset)
        Me.grpOffsets.Controls.Add(Me.txtTargetOffset)
        Me.grpOffsets.Location = New System.Drawing.Point(12, 12)
        Me.grpOffsets.Name = "grpOffsets"
        Me.grpOffsets.Size = New System.Drawing.Size(290, 78)
        Me.grpOffsets.TabIndex = 0
        Me.grpOffsets.Text = "Heights above the surface"
        '
        'lblObserverOffset
        '
        Me.lblObserverOffset.AutoSize = True
        Me.lblObserverOffset.Location = New System.Drawing.Point(10, 22)
        Me.lblObserverOffset.Name = "lblObserverOffset"
        Me.lblObserverOffset.TabIndex = 0
        Me.lblObserverOffset.Text = "Observer offset:"
        '
        'txtObserverOffset
        '
        Me.txtObserverOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtObserverOffset.Location = New System.Drawing.Point(150, 19)
        Me.txtObserverOffset.Name = "txtObserverOffset"
        Me.txtObserverOffset.Size = New System.Drawing.Size(80, 20)
        Me.txtObserverOffset.TabIndex = 1
        '
        'lblTargetOffset
        '
        Me.lblTargetOffset.AutoSize = True
        Me.lblTargetOffset.Location = New System.Drawing.Point(10, 51)
        Me.lblTargetOffset.Name = "lblTargetOffset"
        Me.lblTargetOffset.TabIndex = 2
        Me.lblTargetOffset.Text = "Target offset:"
        '
        'txtTargetOffset
        '
        Me.txtTargetOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTargetOffset.Location = New System.Drawing.Point(150, 48)
        Me.txtTargetOffset.Name = "txtTargetOffset"
        Me.txtTargetOffset.Size = New System.Drawing.Size(80, 20)
        Me.txtTargetOffset.TabIndex = 3
        '
        'grpDisplay
        '
        Me.grpDisplay.Controls.Add(Me.lblColorVisible)
        Me.grpDisplay.Controls.Add(Me.btnColorVisible)
        Me.grpDisplay.Controls.Add(Me.lblColorInvisible)
        Me.grpDisplay.Controls.Add(Me.btnColorInvisible)
        Me.grpDisplay.Controls.Add(Me.lblColorNoData)
        Me.grpDisplay.Controls.Add(Me.btnColorNoData)
        Me.grpDisplay.Controls.Add(Me.lblLineWidth)
        Me.grpDisplay.Controls.Add(Me.nudLineWidth)
        Me.grpDisplay.Controls.Add(Me.cmbLineStyle)
        Me.grpDisplay.Controls.Add(Me.chkDrawBreaklines)
        Me.grpDisplay.Location = New System.Drawing.Point(12, 96)
        Me.grpDisplay.Name = "grpDisplay"
        Me.grpDisplay.Size = New System.Drawing.Size(290, 160)
        Me.grpDisplay.TabIndex = 1
        Me.grpDisplay.Text = "Display"
        '
        'lblColorVisible
        '
        Me.lblColorVisible.AutoSize = True
        Me.lblColorVisible.Location = New System.Drawing.Point(10, 22)
        Me.lblColorVisible.Name = "lblColorVisible"
        Me.lblColorVisible.TabIndex = 0
        Me.lblColorVisible.Text = "Visible:"
        '
        'btnColorVisible
        '
        Me.btnColorVisible.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorVisible.Location = New System.Drawing.Point(150, 17)
        Me.btnColorVisible.Name = "btnColorVisible"
        Me.btnColorVisible.Size = New System.Drawing.Size(50, 23)
        Me.btnColorVisible.TabIndex = 1
        Me.btnColorVisible.Text = ""
        '
        'lblColorInvisible
        '
        Me.lblColorInvisible.AutoSize = True
        Me.lblColorInvisible.Location = New System.Drawing.Point(10, 51)
        Me.lblColorInvisible.Name = "lblColorInvisible"
        Me.lblColorInvisible.TabIndex = 2
        Me.lblColorInvisible.Text = "Not visible:"
        '
        'btnColorInvisible
        '
        Me.btnColorInvisible.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorInvisible.Location = New System.Drawing.Point(150, 46)
        Me.btnColorInvisible.Name = "btnColorInvisible"
        Me.btnColorInvisible.Size = New System.Drawing.Size(50, 23)
        Me.btnColorInvisible.TabIndex = 3
        Me.btnColorInvisible.Text = ""
        '
        'lblColorNoData
        '
        Me.lblColorNoData.AutoSize = True
        Me.lblColorNoData.Location = New System.Drawing.Point(10, 80)
        Me.lblColorNoData.Name = "lblColorNoData"
        Me.lblColorNoData.TabIndex = 4
        Me.lblColorNoData.Text = "No data:"
        '
        'btnColorNoData
        '
        Me.btnColorNoData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnColorNoData.Location = New System.Drawing.Point(150, 75)
        Me.btnColorNoData.Name = "btnColorNoData"
        Me.btnColorNoData.Size = New System.Drawing.Size(50, 23)
        Me.btnColorNoData.TabIndex = 5
        Me.btnColorNoData.Text = ""
        '
        'lblLineWidth
        '
        Me.lblLineWidth.AutoSize = True
        Me.lblLineWidth.Location = New System.Drawing.Point(10, 108)
        Me.lblLineWidth.Name = "lblLineWidth"
        Me.lblLineWidth.TabIndex = 6
        Me.lblLineWidth.Text = "Line width / style:"
        '
        'nudLineWidth
        '
        Me.nudLineWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudLineWidth.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudLineWidth.Location = New System.Drawing.Point(150, 105)
        Me.nudLineWidth.Name = "nudLineWidth"
        Me.nudLineWidth.Size = New System.Drawing.Size(45, 20)
        Me.nudLineWidth.TabIndex = 7
        '
        'cmbLineStyle
        '
        Me.cmbLineStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineStyle.FormattingEnabled = True
        Me.cmbLineStyle.Location = New System.Drawing.Point(200, 105)
        Me.cmbLineStyle.Name = "cmbLineStyle"
        Me.cmbLineStyle.Size = New System.Drawing.Size(80, 21)
        Me.cmbLineStyle.TabIndex = 8
        '
        'chkDrawBreaklines
        '
        Me.chkDrawBreaklines.Location = New System.Drawing.Point(10, 134)
        Me.chkDrawBreaklines.Name = "chkDrawBreaklines"
        Me.chkDrawBreaklines.Size = New System.Drawing.Size(260, 17)
        Me.chkDrawBreaklines.TabIndex = 9
        Me.chkDrawBreaklines.Text = "Draw break lines"
        '
        'grpEarth
        '
        Me.grpEarth.Controls.Add(Me.chkEarthCurv)
        Me.grpEarth.Controls.Add(Me.chkRefraction)
        Me.grpEarth.Controls.Add(Me.txtRefractionValue)
        Me.grpEarth.Controls.Add(Me.chkRadio)
        Me.grpEarth.Controls.Add(Me.txtRadioValue)
        Me.grpEarth.Location = New System.Drawing.Point(308, 12)
        Me.grpEarth.Name = "grpEarth"
        Me.grpEarth.Size = New System.Drawing.Size(290, 140)
        Me.grpEarth.TabIndex = 2
        Me.grpEarth.Text = "Earth"
        '
        'chkEarthCurv
        '
        Me.chkEarthCurv.Location = New System.Drawing.Point(10, 20)
        Me.chkEarthCurv.Name = "chkEarthCurv"
        Me.chkEarthCurv.Size = New System.Drawing.Size(260, 17)
        Me.chkEarthCurv.TabIndex = 0
        Me.chkEarthCurv.Text = "Correct for earth curvature"
        '
        'chkRefraction
        '
        Me.chkRefraction.Location = New System.Drawing.Point(10, 49)
        Me.chkRefraction.Name = "chkRefraction"
        Me.chkRefraction.Size = New System.Drawing.Size(130, 17)
        Me.chkRefraction.TabIndex = 1
        Me.chkRefraction.Text = "Refraction:"
        '
        'txtRefractionValue
        '
        Me.txtRefractionValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtRefractionValue.Location = New System.Drawing.Point(150, 47)
        Me.txtRefractionValue.Name = "txtRefractionValue"
        Me.txtRefractionValue.Size = New System.Drawing.Size(80, 20)
        Me.txtRefractionValue.TabIndex = 2
        '
        'chkRadio
        '
        Me.chkRadio.Location = New System.Drawing.Point(10, 78)
        Me.chkRadio.Name = "chkRadio"
        Me.chkRadio.Size = New System.Drawing.Size(130, 17)
        Me.chkRadio.TabIndex = 3
        Me.chkRadio.Text = "Radio factor:"
        '
        'txtRadioValue
        '
        Me.txtRadioValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtRadioValue.Location = New System.Drawing.Point(150, 76)
        Me.txtRadioValue.Name = "txtRadioValue"
        Me.txtRadioValue.Size = New System.Drawing.Size(80, 20)
        Me.txtRadioValue.TabIndex = 4
        '
        'grpRotation
        '
        Me.grpRotation.Controls.Add(Me.lblRotationAngle)
        Me.grpRotation.Controls.Add(Me.txtRotationAngle)
        Me.grpRotation.Controls.Add(Me.chkDeletePrev)
        Me.grpRotation.Location = New System.Drawing.Point(308, 158)
        Me.grpRotation.Name = "grpRotation"
        Me.grpRotation.Size = New System.Drawing.Size(290, 98)
        Me.grpRotation.TabIndex = 3
        Me.grpRotation.Text = "Line of sight"
        '
        'lblRotationAngle
        '
        Me.lblRotationAngle.AutoSize = True
        Me.lblRotationAngle.Location = New System.Drawing.Point(10, 22)
        Me.lblRotationAngle.Name = "lblRotationAngle"
        Me.lblRotationAngle.TabIndex = 0
        Me.lblRotationAngle.Text = "Rotation step (degrees):"
        '
        'txtRotationAngle
        '
        Me.txtRotationAngle.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtRotationAngle.Location = New System.Drawing.Point(150, 19)
        Me.txtRotationAngle.Name = "txtRotationAngle"
        Me.txtRotationAngle.Size = New System.Drawing.Size(80, 20)
        Me.txtRotationAngle.TabIndex = 1
        '
        'chkDeletePrev
        '
        Me.chkDeletePrev.Location = New System.Drawing.Point(10, 51)
        Me.chkDeletePrev.Name = "chkDeletePrev"
        Me.chkDeletePrev.Size = New System.Drawing.Size(270, 17)
        Me.chkDeletePrev.TabIndex = 2
        Me.chkDeletePrev.Text = "Remove previous lines of sight from the map"
        '
        'ColorPicker
        '
        Me.ColorPicker.FullOpen = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(442, 268)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(523, 268)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        '
        'frmETS_LosOptions
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(610, 303)
        Me.Controls.Add(Me.grpOffsets)
        Me.Controls.Add(Me.grpDisplay)
        Me.Controls.Add(Me.grpEarth)
        Me.Controls.Add(Me.grpRotation)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_LosOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Line Of Sight Options"
        CType(Me.nudLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOffsets.ResumeLayout(False)
        Me.grpOffsets.PerformLayout()
        Me.grpDisplay.ResumeLayout(False)
        Me.grpDisplay.PerformLayout()
        Me.grpEarth.ResumeLayout(False)
        Me.grpEarth.PerformLayout()
        Me.grpRotation.ResumeLayout(False)
        Me.grpRotation.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpOffsets As System.Windows.Forms.GroupBox
    Friend WithEvents lblObserverOffset As System.Windows.Forms.Label
    Friend WithEvents txtObserverOffset As System.Windows.Forms.TextBox
    Friend WithEvents lblTargetOffset As System.Windows.Forms.Label
    Friend WithEvents txtTargetOffset As System.Windows.Forms.TextBox
    Friend WithEvents grpDisplay As System.Windows.Forms.GroupBox
    Friend WithEvents lblColorVisible As System.Windows.Forms.Label
    Friend WithEvents btnColorVisible As System.Windows.Forms.Button
    Friend WithEvents lblColorInvisible As System.Windows.Forms.Label
    Friend WithEvents btnColorInvisible As System.Windows.Forms.Button
    Friend WithEvents lblColorNoData As System.Windows.Forms.Label
    Friend WithEvents btnColorNoData As System.Windows.Forms.Button
    Friend WithEvents lblLineWidth As System.Windows.Forms.Label
    Friend WithEvents nudLineWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbLineStyle As System.Windows.Forms.ComboBox
    Friend WithEvents chkDrawBreaklines As System.Windows.Forms.CheckBox
    Friend WithEvents grpEarth As System.Windows.Forms.GroupBox
    Friend WithEvents chkEarthCurv As System.Windows.Forms.CheckBox
    Friend WithEvents chkRefraction As System.Windows.Forms.CheckBox
    Friend WithEvents txtRefractionValue As System.Windows.Forms.TextBox
    Friend WithEvents chkRadio As System.Windows.Forms.CheckBox
    Friend WithEvents txtRadioValue As System.Windows.Forms.TextBox
    Friend WithEvents grpRotation As System.Windows.Forms.GroupBox
    Friend WithEvents lblRotationAngle As System.Windows.Forms.Label
    Friend WithEvents txtRotationAngle As System.Windows.Forms.TextBox
    Friend WithEvents chkDeletePrev As System.Windows.Forms.CheckBox
    Friend WithEvents ColorPicker As System.Windows.Forms.ColorDialog
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
