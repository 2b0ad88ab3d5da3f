Namespace FenlaNia
''' <summary>
''' The settings dialog of ETSSettings: the profile chart, line-of-sight and sampling defaults kept
''' in My.Settings. The controls are filled from My.Settings when the form loads; OK checks the
''' numbers, writes every value back and saves. Cancel leaves My.Settings untouched.
''' </summary>
Public Class SettingsForm

    Private Sub SettingsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadSettings()
    End Sub

    Private Sub LoadSettings()
        With My.Settings
            chkTitleVisible.Checked = .TitleVisible
            txtTitleText.Text = .TitleText
            btnChartLineColor.BackColor = .ChartLineColor
            nudChartLineWidth.Value = FitWidth(nudChartLineWidth, .ChartLineWidth)
            SelectItem(cboChartLineStyle, .ChartLineStyle)
            SelectItem(cboChartFillType, .ChartFillType)
            btnChartFillColor.BackColor = .ChartFillColor
            chkZScaleAuto.Checked = .ZScaleAuto
            txtUserZScale.Text = CStr(.UserZScale)
            chkChartBaseAuto.Checked = .ChartBaseAuto
            txtChartBase.Text = CStr(.ChartBase)
            chkXmajorGridVisible.Checked = .XmajorGridVisible
            chkYmajorGridVisible.Checked = .YmajorGridVisible

            txtVisObserverOffset.Text = CStr(.VisObserverOffset)
            txtVisTargetOffset.Text = CStr(.VisTargetOffset)
            btnVisColorVisible.BackColor = .VisColorVisible
            btnVisColorInvisible.BackColor = .VisColorInvisible
            btnVisColorNoData.BackColor = .VisColorNoData
            nudVisLineWidth.Value = FitWidth(nudVisLineWidth, .VisLineWidth)
            SelectItem(cboVisLineStyle, .VisLineStyle)
            chkVisEarthCurv.Checked = .VisEarthCurv
            chkVisRefraction.Checked = .VisRefraction
            txtVisRefractionValue.Text = CStr(.VisRefractionValue)
            chkVisDrawBreaklines.Checked = .VisDrawBreaklines
            txtVisRotationAngle.Text = CStr(.VisRotationAngle)
            chkVisDeletePrev.Checked = .VisDeletePrev

            txtSampleDistance.Text = CStr(.SampleDistance)
        End With
        UpdateEnabled()
    End Sub

    ''' <summary>
    ''' A stored width outside the box's range is brought to its nearest end.
    ''' </summary>
    Private Function FitWidth(ByVal box As NumericUpDown, ByVal width As Integer) As Decimal
        Return Math.Min(box.Maximum, Math.Max(box.Minimum, CDec(width)))
    End Function

    ''' <summary>
    ''' A stored style name the list does not hold selects the first entry.
    ''' </summary>
    Private Sub SelectItem(ByVal box As ComboBox, ByVal value As String)
        Dim i As Integer = box.Items.IndexOf(value)
        If i < 0 Then i = 0
        box.SelectedIndex = i
    End Sub

    ''' <summary>
    ''' Reads a number from a box. An entry that is not a number, or not above zero where
    ''' mustBePositive, is reported, the box gets the focus and False is returned.
    ''' </summary>
    Private Function ReadNumber(ByVal box As TextBox, ByVal caption As Label, ByVal mustBePositive As Boolean, ByRef value As Double) As Boolean
        If Double.TryParse(box.Text.Trim(), value) Then
            If Not mustBePositive OrElse value > 0 Then Return True
        End If
        Dim page As Control = box.Parent
        If TypeOf page Is TabPage Then tabSettings.SelectedTab = CType(page, TabPage)
        MsgBox(caption.Text.TrimEnd(":"c) & ": " & If(mustBePositive, "enter a number above zero.", "enter a number."), MsgBoxStyle.Exclamation, Me.Text)
        box.Focus()
        box.SelectAll()
        Return False
    End Function

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim userZScale, chartBase, observerOffset, targetOffset, refractionValue, rotationAngle, sampleDistance As Double

        ' Every number is checked before anything is written, so a bad entry changes nothing.
        If Not ReadNumber(txtUserZScale, lblUserZScale, True, userZScale) Then Exit Sub
        If Not ReadNumber(txtChartBase, lblChartBase, False, chartBase) Then Exit Sub
        If Not ReadNumber(txtVisObserverOffset, lblVisObserverOffset, False, observerOffset) Then Exit Sub
        If Not ReadNumber(txtVisTargetOffset, lblVisTargetOffset, False, targetOffset) Then Exit Sub
        If Not ReadNumber(txtVisRefractionValue, lblVisRefractionValue, False, refractionValue) Then Exit Sub
        ' The rotation step divides 360 into steps, so it must be above zero.
        If Not ReadNumber(txtVisRotationAngle, lblVisRotationAngle, True, rotationAngle) Then Exit Sub
        If Not ReadNumber(txtSampleDistance, lblSampleDistance, True, sampleDistance) Then Exit Sub

        With My.Settings
            .TitleVisible = chkTitleVisible.Checked
            .TitleText = txtTitleText.Text
            .ChartLineColor = btnChartLineColor.BackColor
            .ChartLineWidth = CInt(nudChartLineWidth.Value)
            .ChartLineStyle = CStr(cboChartLineStyle.SelectedItem)
            .ChartFillType = CStr(cboChartFillType.SelectedItem)
            .ChartFillColor = btnChartFillColor.BackColor
            .ZScaleAuto = chkZScaleAuto.Checked
            .UserZScale = userZScale
            .ChartBaseAuto = chkChartBaseAuto.Checked
            .ChartBase = CSng(chartBase)
            .XmajorGridVisible = chkXmajorGridVisible.Checked
            .YmajorGridVisible = chkYmajorGridVisible.Checked

            .VisObserverOffset = observerOffset
            .VisTargetOffset = targetOffset
            .VisColorVisible = btnVisColorVisible.BackColor
            .VisColorInvisible = btnVisColorInvisible.BackColor
            .VisColorNoData = btnVisColorNoData.BackColor
            .VisLineWidth = CInt(nudVisLineWidth.Value)
            .VisLineStyle = CStr(cboVisLineStyle.SelectedItem)
            .VisEarthCurv = chkVisEarthCurv.Checked
            .VisRefraction = chkVisRefraction.Checked
            .VisRefractionValue = refractionValue
            .VisDrawBreaklines = chkVisDrawBreaklines.Checked
            .VisRotationAngle = rotationAngle
            .VisDeletePrev = chkVisDeletePrev.Checked

            .SampleDistance = sampleDistance
        End With

        Try
            My.Settings.Save()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each colour button shows its colour as its back colour; a click lets the user pick another.
    ''' </summary>
    Private Sub ColorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnChartLineColor.Click, btnChartFillColor.Click, btnVisColorVisible.Click, _
                btnVisColorInvisible.Click, btnVisColorNoData.Click
        Dim btn As Button = CType(sender, Button)
        ColorPicker.Color = btn.BackColor
        If ColorPicker.ShowDialog(Me) = DialogResult.OK Then
            btn.BackColor = ColorPicker.Color
        End If
    End Sub

    Private Sub Option_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkZScaleAuto.CheckedChanged, chkChartBaseAuto.CheckedChanged, chkVisRefraction.CheckedChanged, _
                chkTitleVisible.CheckedChanged
        UpdateEnabled()
    End Sub

    ''' <summary>
    ''' A value box is open only while the option it belongs to is in use.
    ''' </summary>
    Private Sub UpdateEnabled()
        txtTitleText.Enabled = chkTitleVisible.Checked
        txtUserZScale.Enabled = Not chkZScaleAuto.Checked
        txtChartBase.Enabled = Not chkChartBaseAuto.Checked
        txtVisRefractionValue.Enabled = chkVisRefraction.Checked
    End Sub

End Class
End Namespace
