Imports ESRI.ArcGIS.Geometry
Imports FenlaNia.ZalsaZo

Namespace SurfaceTools
''' <summary>
''' The rest of SurfaceLayerTools for the profile window: the profiles its Add Surface command
''' adds, and the cross-section run along the profile line.
''' </summary>
''' <remarks>
''' A cross-section run keeps its state in AppGlobals: ProfileLine is the line the run goes along,
''' ElevationStep the station of the current cross section on it, MinElevation the length of the
''' cross section and MaxElevation the step between two cross sections.
''' </remarks>
Partial Module SurfaceLayerTools

    ''' <summary>
    ''' Graphics of a cross-section run on the map (the line run along, the cross section and its
    ''' end points).
    ''' </summary>
    Private Const CROSS_SECTION_GRAPHICS As String = "CROSS SECTION"

#Region "Profiles for the Add Surface command"

    ''' <summary>
    ''' The profile of the surface layer sSurface along pLine (Nothing when there is none).
    ''' </summary>
    Public Function ET_getSfcProfile(ByVal sSurface As String, ByVal pLine As IPolyline) As Profile
        Return ET_SurfaceProfile(sSurface, pLine)
    End Function

    ''' <summary>
    ''' The profile of the line's own heights, under the name the Add Surface command offers it by
    ''' and of the stacked kind, so newProfile recomputes it from the line's Z values again.
    ''' Nothing when the line has no Z values.
    ''' </summary>
    Public Function ET_getZProfile(ByVal pLine As IPolyline) As Profile
        Dim pProfile As Profile = ET_LineZProfile(pLine)
        If pProfile Is Nothing Then Return Nothing
        pProfile.Name = "PROFILE_SAMPLED_HEIGHT_NAME"
        pProfile.Source = pProfile.Name
        pProfile.Type = StringTable.vj(70958)
        Return pProfile
    End Function

#End Region

#Region "Cross-section run"

    ''' <summary>
    ''' The cross section of the run at station AppGlobals.ElevationStep of the segment pLine: a
    ''' line of length AppGlobals.MinElevation at right angles to the segment, its middle on the
    ''' segment, running from the left of the segment to its right. Nothing for a segment without
    ''' length.
    ''' </summary>
    Public Function MidPoint(ByVal pLine As ILine) As IPolyline
        Try
            Dim vertices As New List(Of Double())
            vertices.Add(New Double() {pLine.FromPoint.X, pLine.FromPoint.Y})
            vertices.Add(New Double() {pLine.ToPoint.X, pLine.ToPoint.Y})
            Dim pCross As IPolyline = ET_CrossSectionAt(vertices, AppGlobals.ElevationStep)
            If pCross IsNot Nothing Then pCross.SpatialReference = pLine.FromPoint.SpatialReference
            Return pCross
        Catch ex As Exception
            LogModule.ET_WriteLogEntry(ex.Message & GeoUtilities.ET_GetVerString(), "MidPoint", False)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Moves the cross section of the run to station AppGlobals.ElevationStep of
    ''' AppGlobals.ProfileLine: redraws the run's graphics on the map and shows the new cross
    ''' section in the profile window. Nothing happens when no run is going on.
    ''' </summary>
    Public Sub updateMapProfile()
        Try
            Dim pLine As IPolyline = AppGlobals.ProfileLine
            If pLine Is Nothing Then Exit Sub
            Dim pCross As IPolyline = ET_CrossSectionAt(ET_Vertices(pLine), AppGlobals.ElevationStep)
            If pCross Is Nothing Then Exit Sub
            pCross.SpatialReference = pLine.SpatialReference

            ElementDrawing.ETS_DeleteGraphicElements(CROSS_SECTION_GRAPHICS, True, False)
            ElementDrawing.ETS_DrawPolyline(pLine, True, CROSS_SECTION_GRAPHICS, 0, 2, 0)
            ElementDrawing.ETS_DrawPolyline(pCross, True, CROSS_SECTION_GRAPHICS, 16711680, 1, 0)
            ElementDrawing.ETS_DrawPoint(pCross.FromPoint, True, CROSS_SECTION_GRAPHICS, 2, 65280, 0)
            ElementDrawing.ETS_DrawPoint(pCross.ToPoint, True, CROSS_SECTION_GRAPHICS, 2, 16711680, 0)

            Dim pForm As FenlaNia.frmETS_Profile = AppGlobals.ProfileForm
            If pForm IsNot Nothing AndAlso Not pForm.IsDisposed Then pForm.newProfile(pCross)
        Catch ex As Exception
            LogModule.ET_WriteLogEntry(ex.Message & GeoUtilities.ET_GetVerString(), "updateMapProfile", False)
        End Try
    End Sub

    ''' <summary>
    ''' The cross section at a station of the vertices (clamped to the line), of length
    ''' AppGlobals.MinElevation, at right angles to the segment holding the station.
    ''' </summary>
    Private Function ET_CrossSectionAt(ByVal vertices As List(Of Double()), ByVal dStation As Double) As IPolyline
        If vertices.Count < 2 Then Return Nothing
        Dim dDone As Double = 0, dStart As Double = 0, dx As Double = 0, dy As Double = 0, dLen As Double = 0
        Dim x0 As Double = 0, y0 As Double = 0
        For i As Integer = 1 To vertices.Count - 1
            Dim sx As Double = vertices(i)(0) - vertices(i - 1)(0), sy As Double = vertices(i)(1) - vertices(i - 1)(1)
            Dim sLen As Double = Math.Sqrt(sx * sx + sy * sy)
            If sLen > 0 Then
                ' The last segment with length holds every station beyond the end.
                dx = sx : dy = sy : dLen = sLen : x0 = vertices(i - 1)(0) : y0 = vertices(i - 1)(1)
                dStart = dDone
                dDone += sLen
                If dDone >= dStation Then Exit For
            End If
        Next
        If dLen <= 0 Then Return Nothing

        Dim t As Double = Math.Max(0, Math.Min(dLen, dStation - dStart)) / dLen
        Dim cx As Double = x0 + t * dx, cy As Double = y0 + t * dy
        ' (-dy, dx) points to the left of the segment; half the length goes to each side.
        Dim nx As Double = -dy / dLen * AppGlobals.MinElevation / 2
        Dim ny As Double = dx / dLen * AppGlobals.MinElevation / 2

        Dim pFrom As IPoint = New ESRI.ArcGIS.Geometry.Point
        pFrom.PutCoords(cx + nx, cy + ny)
        Dim pTo As IPoint = New ESRI.ArcGIS.Geometry.Point
        pTo.PutCoords(cx - nx, cy - ny)
        Dim pPoints As IPointCollection = New ESRI.ArcGIS.Geometry.Polyline
        pPoints.AddPoint(pFrom)
        pPoints.AddPoint(pTo)
        Return CType(pPoints, IPolyline)
    End Function

#End Region

End Module
End Namespace
