Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' Edits the symbology of an intersection layer drawn as lines on the chart (one stretch of the
''' profile for each crossed feature): the line, whether each stretch takes the colour of its
''' feature, and the labels with their place on the stretch. OK writes the dialog back into the
''' symbology handed in by initInterLineProperties.
''' </summary>
Public Class frmETS_InterLineOptions

    ' The profile window that owns the symbology
    Private cfMain As frmETS_Profile
    ' The symbology being edited; nothing is written to it before OK
    Private pProfileSym As ZalsaZo.profileSymbology

    Private Shared ReadOnly DashNames() As String = {"Solid", "Dash", "Dot", "DashDot", "DashDotDot"}
    ' Label positions 1 to 9 around the label point, row by row from the top left
    Private Shared ReadOnly PositionNames() As String = {"Above left", "Above", "Above right", "Left", "Centre", "Right", "Below left", "Below", "Below right"}
    ' Where on each stretch the label goes: the tens digit of labelPosition
    Private Shared ReadOnly LabelAtNames() As String = {"Start", "Middle", "End"}

    Public Sub New(ByRef mainForm As frmETS_Profile)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        cfMain = mainForm
    End Sub

    Public Sub initInterLineProperties(ByVal pSymbology As ZalsaZo.profileSymbology)
        Try
            pProfileSym = pSymbology
            txtName.Text = pSymbology.Name
            chkLayerColors.Checked = pSymbology.layerSymbol

            Dim pLine As ZalsaZo.BaseLine = pSymbology.line
            If pLine Is Nothing Then pLine = New ZalsaZo.BaseLine
            btnLineColor.BackColor = pLine.color
            nudLineWidth.Value = Math.Max(nudLineWidth.Minimum, Math.Min(nudLineWidth.Maximum, CDec(pLine.width)))
            FillCombo(cmbLineStyle, DashNames, Function(n) StyleParser.getDashStyle(n) = pLine.style)

            Dim pSymbol As ZalsaZo.Symbol = pSymbology.symbol
            If pSymbol Is Nothing Then
                grpLabels.Enabled = False
                FillCombo(cmbLabelPosition, PositionNames, Function(n) False)
                FillCombo(cmbLabelAt, LabelAtNames, Function(n) False)
                Exit Sub
            End If
            chkLabels.Checked = (pSymbol.labelVisible <> 0)
            If Not pSymbol.labelFont Is Nothing Then btnLabelFont.Font = pSymbol.labelFont
            btnLabelFont.ForeColor = pSymbol.labelColor
            chkLabelBack.Checked = pSymbol.labelBackDisplay
            btnLabelBack.BackColor = pSymbol.labelBackground
            btnLabelBorder.BackColor = pSymbol.labelBorder
            Dim iPos As Integer = pSymbol.labelPosition Mod 10
            Dim iAt As Integer = pSymbol.labelPosition \ 10
            FillCombo(cmbLabelPosition, PositionNames, Function(n) Array.IndexOf(PositionNames, n) + 1 = iPos)
            FillCombo(cmbLabelAt, LabelAtNames, Function(n) Array.IndexOf(LabelAtNames, n) = iAt)
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".initInterLineProperties", False)
        End Try
    End Sub

    ''' <summary>
    ''' With colours by feature each stretch is drawn in its feature's colour, so the own line
    ''' colour is not used.
    ''' </summary>
    Private Sub chkLayerColors_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLayerColors.CheckedChanged
        btnLineColor.Enabled = Not chkLayerColors.Checked
    End Sub

    Private Sub ColorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLineColor.Click, btnLabelBack.Click, btnLabelBorder.Click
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
                If Not pProfileSym.line Is Nothing Then
                    pProfileSym.line.color = btnLineColor.BackColor
                    pProfileSym.line.width = CSng(nudLineWidth.Value)
                    pProfileSym.line.style = StyleParser.getDashStyle(cmbLineStyle.Text)
                End If
                Dim pSymbol As ZalsaZo.Symbol = pProfileSym.symbol
                If Not pSymbol Is Nothing Then
                    ' A label setting that is already on keeps its value; switching on gives 1.
                    If Not chkLabels.Checked Then
                        pSymbol.labelVisible = 0
                    ElseIf pSymbol.labelVisible = 0 Then
                        pSymbol.labelVisible = 1
                    End If
                    pSymbol.labelFont = btnLabelFont.Font
                    pSymbol.labelColor = btnLabelFont.ForeColor
                    pSymbol.labelBackDisplay = chkLabelBack.Checked
                    pSymbol.labelBackground = btnLabelBack.BackColor
                    pSymbol.labelBorder = btnLabelBorder.BackColor
                    pSymbol.labelPosition = cmbLabelAt.SelectedIndex * 10 + cmbLabelPosition.SelectedIndex + 1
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
