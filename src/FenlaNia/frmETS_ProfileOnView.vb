Imports ESRI.ArcGIS.Geometry
Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' Draws one surface profile on the map view, beside the profile line: each profile point is placed
''' at its station on pPolyline and moved to the left of the line (looking along it) by
''' (height - lowest height) x the exaggeration. The lowest point of the profile therefore lies on
''' the line itself. Points without data break the drawing into separate lines. The graphics are
''' named ETSProfile_ViewGraphics and a new drawing replaces the previous one.
''' </summary>
Public Class frmETS_ProfileOnView

    ' The profile window; its cControl supplies the profiles and their symbology by name
    Private cfMain As frmETS_Profile
    ' The line the profiles were sampled along
    Public pPolyline As IPolyline

    Private Const NoData As Double = -1000000000.0
    Private Const sGraphName As String = "ETSProfile_ViewGraphics"

    Public Sub New(ByRef mainForm As frmETS_Profile)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        cfMain = mainForm
    End Sub

    Private Sub frmETS_ProfileOnView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If cmbSurface.Items.Count > 0 Then cmbSurface.SelectedIndex = 0
        cmdOK.Enabled = (cmbSurface.Text <> String.Empty)
    End Sub

    ''' <summary>
    ''' The proposed exaggeration makes the highest point stand a fifth of the line length away
    ''' from the line. A line of 1000 over heights 100 to 150 gives 200 / 50 = 4.
    ''' </summary>
    Private Sub cmbSurface_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSurface.SelectedIndexChanged
        Try
            cmdOK.Enabled = (cmbSurface.Text <> String.Empty)
            Dim pProfile As ZalsaZo.Profile = SelectedProfile()
            If pProfile Is Nothing Or pPolyline Is Nothing Then Exit Sub
            Dim dMin As Double
            Dim dMax As Double
            GetHeightRange(pProfile, dMin, dMax)
            Dim dFactor As Double = 1
            If dMax > dMin Then dFactor = 0.2 * pPolyline.Length / (dMax - dMin)
            txtZFactor.Text = dFactor.ToString("0.####")
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".cmbSurface_SelectedIndexChanged", False)
        End Try
    End Sub

    Private Function SelectedProfile() As ZalsaZo.Profile
        If cmbSurface.Text = String.Empty Then Return Nothing
        If Not cfMain.cControl.ColProfiles.Contains(cmbSurface.Text) Then Return Nothing
        Return TryCast(cfMain.cControl.ColProfiles.Item(cmbSurface.Text), ZalsaZo.Profile)
    End Function

    ''' <summary>
    ''' Lowest and highest height among the points with data; both stay 0 when there are none.
    ''' </summary>
    Private Sub GetHeightRange(ByVal pProfile As ZalsaZo.Profile, ByRef dMin As Double, ByRef dMax As Double)
        Dim bFirst As Boolean = True
        dMin = 0
        dMax = 0
        For Each ppItem As ZalsaZo.profPoint In pProfile.pointList
            If ppItem.Height = NoData Then Continue For
            If bFirst Or ppItem.Height < dMin Then dMin = ppItem.Height
            If bFirst Or ppItem.Height > dMax Then dMax = ppItem.Height
            bFirst = False
        Next
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim dFactor As Double
            If Not Double.TryParse(txtZFactor.Text, dFactor) OrElse dFactor <= 0 Then
                MsgBox("The height exaggeration must be a number greater than 0.", MsgBoxStyle.OkOnly)
                txtZFactor.Focus()
                Exit Sub
            End If
            Dim pProfile As ZalsaZo.Profile = SelectedProfile()
            If pProfile Is Nothing Or pPolyline Is Nothing Then Exit Sub

            ElementDrawing.ETS_DeleteGraphicElements(sGraphName, True, False)
            DrawProfileOnView(pProfile, dFactor)

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".cmdOK_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Removes what an earlier drawing left on the map; the dialog stays open.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Try
            ElementDrawing.ETS_DeleteGraphicElements(sGraphName, True, False)
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".cmdClear_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' The side direction at a station comes from the points a thousandth of the line length before
    ''' and after it, so it follows the line through its vertices. The drawing takes the colour and
    ''' width of the profile's chart line.
    ''' </summary>
    Private Sub DrawProfileOnView(ByVal pProfile As ZalsaZo.Profile, ByVal dFactor As Double)
        Dim dMin As Double
        Dim dMax As Double
        GetHeightRange(pProfile, dMin, dMax)

        Dim lColor As Integer = System.Drawing.Color.Red.ToArgb
        Dim iWidth As Integer = 1
        If cfMain.cControl.ColSymbology.Contains(pProfile.Name) Then
            Dim pSymbology As ZalsaZo.profileSymbology = CType(cfMain.cControl.ColSymbology.Item(pProfile.Name), ZalsaZo.profileSymbology)
            If Not pSymbology.line Is Nothing Then
                lColor = pSymbology.line.color.ToArgb
                iWidth = Math.Max(1, CInt(pSymbology.line.width))
            End If
        End If

        Dim dLength As Double = pPolyline.Length
        Dim dDelta As Double = dLength / 1000
        Dim pAt As IPoint = New Point
        Dim pBefore As IPoint = New Point
        Dim pAfter As IPoint = New Point
        Dim dNx As Double = 0
        Dim dNy As Double = 0
        Dim pRun As IPointCollection = New Polyline

        For Each ppItem As ZalsaZo.profPoint In pProfile.pointList
            If ppItem.Height = NoData Then
                DrawRun(pRun, lColor, iWidth)
                pRun = New Polyline
                Continue For
            End If
            pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, ppItem.Station, False, pAt)
            pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, Math.Max(ppItem.Station - dDelta, 0), False, pBefore)
            pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, Math.Min(ppItem.Station + dDelta, dLength), False, pAfter)
            Dim dDx As Double = pAfter.X - pBefore.X
            Dim dDy As Double = pAfter.Y - pBefore.Y
            Dim dNorm As Double = Math.Sqrt(dDx * dDx + dDy * dDy)
            ' Left of the direction of travel; a zero-length step keeps the previous direction.
            If dNorm > 0 Then
                dNx = -dDy / dNorm
                dNy = dDx / dNorm
            End If
            Dim dOffset As Double = (ppItem.Height - dMin) * dFactor
            Dim pNew As IPoint = New Point
            pNew.PutCoords(pAt.X + dNx * dOffset, pAt.Y + dNy * dOffset)
            pRun.AddPoint(pNew)
        Next
        DrawRun(pRun, lColor, iWidth)
    End Sub

    Private Sub DrawRun(ByVal pRun As IPointCollection, ByVal lColor As Integer, ByVal iWidth As Integer)
        If pRun.PointCount < 2 Then Exit Sub
        Dim pLine As IPolyline = pRun
        pLine.SpatialReference = pPolyline.SpatialReference
        ElementDrawing.ETS_DrawPolyline(pLine, True, sGraphName, lColor, iWidth, 0)
    End Sub

End Class
End Namespace
