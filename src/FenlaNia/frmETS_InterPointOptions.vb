Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' Edits the symbology of an intersection layer drawn as points on the chart (one marker where the
''' profile line crosses a feature): the marker, whether it takes the colour of the crossed feature,
''' and its labels. OK writes the dialog back into the symbology handed in by
''' initInterPointProperties.
''' </summary>
Public Class frmETS_InterPointOptions

    ' The profile window that owns the symbology
    Private cfMain As frmETS_Profile
    ' The symbology being edited; nothing is written to it before OK
    Private pProfileSym As ZalsaZo.profileSymbology

    Private Shared ReadOnly SymbolNames() As String = {"Circle", "Diamond", "Plus", "Square", "Star", "Triangle", "TriangleDown", "XCross"}
    ' Label positions 1 to 9 around the marker, row by row from the top left
    Private Shared ReadOnly PositionNames() As String = {"Above left", "Above", "Above right", "Left", "Centre", "Right", "Below left", "Below", "Below right"}

    Public Sub New(ByRef mainForm As frmETS_Profile)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        cfMain = mainForm
    End Sub

    Public Sub initInterPointProperties(ByVal pSymbology As ZalsaZo.profileSymbology)
        Try
            pProfileSym = pSymbology
            txtName.Text = pSymbology.Name
            chkLayerColors.Checked = pSymbology.layerSymbol

            Dim pSymbol As ZalsaZo.Symbol = pSymbology.symbol
            If pSymbol Is Nothing Then
                ' Without a symbol there is nothing to edit but the layer colour switch.
                grpSymbol.Enabled = False
                grpLabels.Enabled = False
                chkLayerColors.Enabled = True
                Exit Sub
            End If
            FillCombo(cmbSymbolType, SymbolNames, Function(n) StyleParser.getSymbolType(n) = pSymbol.Type)
            nudSymbolSize.Value = Math.Max(nudSymbolSize.Minimum, Math.Min(nudSymbolSize.Maximum, CDec(pSymbol.Size)))
            If Not pSymbol.Fill Is Nothing Then btnSymbolColor.BackColor = pSymbol.Fill.pColor
            If Not pSymbol.Border Is Nothing Then btnSymbolBorder.BackColor = pSymbol.Border.color

            chkLabels.Checked = (pSymbol.labelVisible > 0)
            If Not pSymbol.labelFont Is Nothing Then btnLabelFont.Font = pSymbol.labelFont
            btnLabelFont.ForeColor = pSymbol.labelColor
            chkLabelBack.Checked = pSymbol.labelBackDisplay
            btnLabelBack.BackColor = pSymbol.labelBackground
            btnLabelBorder.BackColor = pSymbol.labelBorder
            ' The last digit of labelPosition places the label; 0 is read as 1.
            Dim iPos As Integer = pSymbol.labelPosition Mod 10
            FillCombo(cmbLabelPosition, PositionNames, Function(n) Array.IndexOf(PositionNames, n) + 1 = iPos)
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".initInterPointProperties", False)
        End Try
    End Sub

    ''' <summary>
    ''' With colours by feature the marker fill comes from each crossed feature, so the own fill
    ''' colour is not used.
    ''' </summary>
    Private Sub chkLayerColors_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLayerColors.CheckedChanged
        btnSymbolColor.Enabled = Not chkLayerColors.Checked
    End Sub

    Private Sub ColorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSymbolColor.Click, btnSymbolBorder.Click, btnLabelBack.Click, btnLabelBorder.Click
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
                pProfileSym.layerSymbol = chkLayerColors.Checked
                Dim pSymbol As ZalsaZo.Symbol = pProfileSym.symbol
                If Not pSymbol Is Nothing Then
                    pSymbol.Type = StyleParser.getSymbolType(cmbSymbolType.Text)
                    pSymbol.Size = CSng(nudSymbolSize.Value)
                    If Not pSymbol.Fill Is Nothing Then pSymbol.Fill.pColor = btnSymbolColor.BackColor
                    If Not pSymbol.Border Is Nothing Then pSymbol.Border.color = btnSymbolBorder.BackColor
                    ' A label setting that is already on keeps its value; switching on gives 1.
                    If Not chkLabels.Checked Then
                        pSymbol.labelVisible = 0
                    ElseIf pSymbol.labelVisible <= 0 Then
                        pSymbol.labelVisible = 1
                    End If
                    pSymbol.labelFont = btnLabelFont.Font
                    pSymbol.labelColor = btnLabelFont.ForeColor
                    pSymbol.labelBackDisplay = chkLabelBack.Checked
                    pSymbol.labelBackground = btnLabelBack.BackColor
                    pSymbol.labelBorder = btnLabelBorder.BackColor
                    ' The tens digit is kept; only the place around the marker changes.
                    pSymbol.labelPosition = (pSymbol.labelPosition \ 10) * 10 + cmbLabelPosition.SelectedIndex + 1
                End If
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
