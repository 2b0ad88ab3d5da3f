Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' Asks for the distance between samples along a profile line. The caller fills txtPline with the
''' line length and txtSampleDistance (also reachable as txtSampleResolution) with the current
''' setting, and reads the distance back after OK. txtTotNodes shows how many samples the line gets
''' at that distance: the line is cut into Ceiling(length / distance) steps, plus the start point.
''' </summary>
Public Class frmETS_SampleDistance

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The profile window names the distance box txtSampleResolution; it is the same text box.
    ''' </summary>
    Friend ReadOnly Property txtSampleResolution() As System.Windows.Forms.TextBox
        Get
            Return txtSampleDistance
        End Get
    End Property

    ''' <summary>
    ''' A caller that sets no Location gets the dialog centred on the screen.
    ''' </summary>
    Private Sub frmETS_SampleDistance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Me.Location = System.Drawing.Point.Empty Then Me.CenterToScreen()
            UpdateNodeCount()
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".Load", False)
        End Try
    End Sub

    Private Sub txtSampleDistance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSampleDistance.TextChanged, txtPline.TextChanged
        UpdateNodeCount()
    End Sub

    ''' <summary>
    ''' Recounts the samples only when both boxes hold numbers; otherwise txtTotNodes keeps what the
    ''' caller put there. A line of 1000 at distance 30 gives 34 steps and 35 samples.
    ''' </summary>
    Private Sub UpdateNodeCount()
        Try
            Dim dLength As Double
            Dim dDistance As Double
            If Not Double.TryParse(txtPline.Text, dLength) Then Exit Sub
            If Not Double.TryParse(txtSampleDistance.Text, dDistance) Then Exit Sub
            If dDistance <= 0 Or dLength < 0 Then Exit Sub
            txtTotNodes.Text = (CLng(Math.Ceiling(dLength / dDistance)) + 1).ToString
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".UpdateNodeCount", False)
        End Try
    End Sub

    ''' <summary>
    ''' OK closes the dialog only for a distance greater than 0.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim dDistance As Double
            If Not Double.TryParse(txtSampleDistance.Text, dDistance) OrElse dDistance <= 0 Then
                MsgBox("The sample distance must be a number greater than 0.", MsgBoxStyle.OkOnly)
                txtSampleDistance.Focus()
                Exit Sub
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".cmdOK_Click", False)
        End Try
    End Sub

End Class
End Namespace
