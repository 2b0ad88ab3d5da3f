Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' Edits the symbology of one surface profile on the chart: its outline, its fill, the point
''' symbols and the label points. The profile window hands in the symbology with
''' initProfileProperties; OK writes the dialog back into that same object and lets the window
''' redraw the layer's legend image.
''' </summary>
Public Class frmETS_ProfileOptions

    ' The profile window that owns the symbology
    Private cfMain As frmETS_Profile
    ' The symbology being edited; nothing is written to it before OK
    Private pProfileSym As ZalsaZo.profileSymbology

    ' Style names as StyleParser reads them
    Private Shared ReadOnly DashNames() As String = {"Solid", "Dash", "Dot", "DashDot", "DashDotDot"}
    Private Shared ReadOnly FillNames() As String = {"None", "Solid", "Hatch", "Gradient"}
    Private Shared ReadOnly HatchNames() As String = {"Horizontal", "Vertical", "ForwardDiagonal", "BackwardDiagonal", "Cross", "DiagonalCross"}
    Private Shared ReadOnly GradientNames() As String = {"Horizontal", "Vertical", "ForwardDiagonal", "BackwardDiagonal"}
    Private Shared ReadOnly SymbolNames() As String = {"Circle", "Diamond", "Plus", "Square", "Star", "Triangle", "TriangleDown", "XCross"}

    Public Sub New(ByRef mainForm As frmETS_Profile)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        cfMain = mainForm
    End Sub

    ''' <summary>
    ''' Shows the values of the given symbology. A part the symbology lacks (line, fill or symbol)
    ''' leaves its controls at their defaults and is not written back.
    ''' </summary>
    Public Sub initProfileProperties(ByVal pSymbology As ZalsaZo.profileSymbology)
        Try
            pProfileSym = pSymbology
            txtName.Text = pSymbology.Name

            Dim pLine As ZalsaZo.BaseLine = pSymbology.line
            If pLine Is Nothing Then pLine = New ZalsaZo.BaseLine
            btnLineColor.BackColor = pLine.color
            nudLineWidth.Value = Math.Max(nudLineWidth.Minimum, Math.Min(nudLineWidth.Maximum, CDec(pLine.width)))
            FillCombo(cmbLineStyle, DashNames, Function(n) StyleParser.getDashStyle(n) = pLine.style)

            Dim pFill As ZalsaZo.Fill = pSymbology.fill
            If pFill Is Nothing Then pFill = New ZalsaZo.Fill
            FillCombo(cmbFillType, FillNames, Function(n) StyleParser.getFillStyle(n) = pFill.pType)
            btnFillColor.BackColor = pFill.pColor
            btnFillColor2.BackColor = pFill.pColor2
            FillCombo(cmbFillHatch, HatchNames, Function(n) StyleParser.getHatchStyle(n) = pFill.pHatch)
            FillCombo(cmbFillGradient, GradientNames, Function(n) StyleParser.getGradientStyle(n) = pFill.pGradientMode)
            nudTransparency.Value = Math.Max(0, Math.Min(100, pFill.pTransparency))

            Dim pSymbol As ZalsaZo.Symbol = pSymbology.symbol
            grpSymbol.Enabled = Not pSymbol Is Nothing
            btnLabelFont.Enabled = Not pSymbol Is Nothing
            If Not pSymbol Is Nothing Then
                chkSymbolVisible.Checked = pSymbol.visible
                FillCombo(cmbSymbolType, SymbolNames, Function(n) StyleParser.getSymbolType(n) = pSymbol.Type)
                nudSymbolSize.Value = Math.Max(nudSymbolSize.Minimum, Math.Min(nudSymbolSize.Maximum, CDec(pSymbol.Size)))
                If Not pSymbol.Fill Is Nothing Then btnSymbolColor.BackColor = pSymbol.Fill.pColor
                If Not pSymbol.Border Is Nothing Then btnSymbolBorder.BackColor = pSymbol.Border.color
                If Not pSymbol.labelFont Is Nothing Then btnLabelFont.Font = pSymbol.labelFont
                btnLabelFont.ForeColor = pSymbol.labelColor
            Else
                FillCombo(cmbSymbolType, SymbolNames, Function(n) False)
            End If
            chkLabelPoints.Checked = pSymbology.labelPoints

            SetFillControlsState()
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".initProfileProperties", False)
        End Try
    End Sub

    ''' <summary>
    ''' Only the controls that the chosen fill type uses are enabled: colours for solid, hatch and
    ''' gradient fills, the second colour and hatch pattern for hatch, the direction for gradient.
    ''' </summary>
    Private Sub SetFillControlsState()
        Dim sType As String = cmbFillType.Text
        btnFillColor.Enabled = (sType <> "None")
        btnFillColor2.Enabled = (sType = "Hatch" Or sType = "Gradient")
        cmbFillHatch.Enabled = (sType = "Hatch")
        cmbFillGradient.Enabled = (sType = "Gradient")
    End Sub

    Private Sub cmbFillType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFillType.SelectedIndexChanged
        SetFillControlsState()
    End Sub

    Private Sub ColorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLineColor.Click, btnFillColor.Click, btnFillColor2.Click, btnSymbolColor.Click, btnSymbolBorder.Click
        Try
            Dim btn As System.Windows.Forms.Button = CType(sender, System.Windows.Forms.Button)
            ColorPicker.Color = btn.BackColor
            If ColorPicker.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                btn.BackColor = ColorPicker.Color
            End If
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".ColorButton_Click", False)
        End Try
    End Sub

    Private Sub btnLabelFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLabelFont.Click
        Try
            LabelFontDialog.Font = btnLabelFont.Font
            LabelFontDialog.Color = btnLabelFont.ForeColor
            If LabelFontDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                btnLabelFont.Font = LabelFontDialog.Font
                btnLabelFont.ForeColor = LabelFontDialog.Color
            End If
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".btnLabelFont_Click", False)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            If Not pProfileSym Is Nothing Then
                If Not pProfileSym.line Is Nothing Then
                    pProfileSym.line.color = btnLineColor.BackColor
                    pProfileSym.line.width = CSng(nudLineWidth.Value)
                    pProfileSym.line.style = StyleParser.getDashStyle(cmbLineStyle.Text)
                End If
                If Not pProfileSym.fill Is Nothing Then
                    pProfileSym.fill.pType = StyleParser.getFillStyle(cmbFillType.Text)
                    pProfileSym.fill.pColor = btnFillColor.BackColor
                    pProfileSym.fill.pColor2 = btnFillColor2.BackColor
                    pProfileSym.fill.pHatch = StyleParser.getHatchStyle(cmbFillHatch.Text)
                    pProfileSym.fill.pGradientMode = StyleParser.getGradientStyle(cmbFillGradient.Text)
                    pProfileSym.fill.pTransparency = CInt(nudTransparency.Value)
                End If
                Dim pSymbol As ZalsaZo.Symbol = pProfileSym.symbol
                If Not pSymbol Is Nothing Then
                    pSymbol.visible = chkSymbolVisible.Checked
                    pSymbol.Type = StyleParser.getSymbolType(cmbSymbolType.Text)
                    pSymbol.Size = CSng(nudSymbolSize.Value)
                    If Not pSymbol.Fill Is Nothing Then pSymbol.Fill.pColor = btnSymbolColor.BackColor
                    If Not pSymbol.Border Is Nothing Then pSymbol.Border.color = btnSymbolBorder.BackColor
                    pSymbol.labelFont = btnLabelFont.Font
                    pSymbol.labelColor = btnLabelFont.ForeColor
                End If
                pProfileSym.labelPoints = chkLabelPoints.Checked
                ' The window redraws the legend image of the layer and the chart.
                cfMain.updateProfileSymbol(pProfileSym.Name)
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".cmdOK_Click", False)
        End Try
    End Sub

End Class
End Namespace
