Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' Writes the chosen surface profiles into an existing point or polyline layer of the map, named by
''' lblLayerFile. A point layer gets one point per profile point, a polyline layer one line per run
''' of profile points with data. The points lie on pPolyline at their stations; Z is the profile
''' height when the layer has Z, and a field called Station, when the layer has one, takes the
''' station of each point.
''' </summary>
Public Class frmETS_SaveInLayer

    ' The profile window; its cControl.ColProfiles supplies the profiles by name
    Private cfMain As frmETS_Profile
    ' The line the profiles were sampled along
    Public pPolyline As IPolyline

    Private Const NoData As Double = -1000000000.0

    Public Sub New(ByRef mainForm As frmETS_Profile)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        cfMain = mainForm
    End Sub

    Private Sub frmETS_SaveInLayer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If lbFields.Items.Count > 0 Then lbFields.SelectedIndex = 0
        cmdSave.Enabled = (lbFields.SelectedItems.Count > 0)
    End Sub

    Private Sub lbFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbFields.SelectedIndexChanged
        cmdSave.Enabled = (lbFields.SelectedItems.Count > 0)
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try
            Dim pLayer As IFeatureLayer = LayerFunctions.ET_getLayer(lblLayerFile.Text)
            If pLayer Is Nothing Then
                MsgBox("The layer " & lblLayerFile.Text & " is not in the map.", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            Dim pFeatureClass As IFeatureClass = pLayer.FeatureClass
            If pFeatureClass.ShapeType <> esriGeometryType.esriGeometryPoint And _
               pFeatureClass.ShapeType <> esriGeometryType.esriGeometryPolyline Then
                MsgBox("Only point and polyline layers can take a profile.", MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            Dim iCount As Integer = 0
            For Each item As Object In lbFields.SelectedItems
                Dim pProfile As ZalsaZo.Profile = TryCast(cfMain.cControl.ColProfiles.Item(item.ToString), ZalsaZo.Profile)
                If Not pProfile Is Nothing Then
                    iCount += WriteProfile(pFeatureClass, pProfile)
                End If
            Next

            ' Redraw the map so the new features show.
            Dim pApp As ESRI.ArcGIS.Framework.IApplication = ETHelperFunctions.m_App
            Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document
            Dim pActiveView As IActiveView = pMxDoc.FocusMap
            pActiveView.Refresh()

            MsgBox(iCount.ToString & " features added to " & lblLayerFile.Text & ".", MsgBoxStyle.OkOnly)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox("The profile could not be written to the layer: " & ex.Message, MsgBoxStyle.OkOnly)
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".cmdSave_Click", False)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the features of one profile and returns how many were inserted. Points without data
    ''' are left out; on a polyline layer they split the profile into separate lines, and a run of
    ''' fewer than two points gives no line.
    ''' </summary>
    Private Function WriteProfile(ByVal pFeatureClass As IFeatureClass, ByVal pProfile As ZalsaZo.Profile) As Integer
        Dim iCount As Integer = 0
        Dim bHasZ As Boolean = GeoUtilities.ET_FCHasZ(pFeatureClass)
        Dim bPoints As Boolean = (pFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint)
        Dim iStation As Integer = pFeatureClass.FindField("Station")
        Dim pGeoDataset As IGeoDataset = pFeatureClass
        Dim pFeatureCursor As IFeatureCursor = pFeatureClass.Insert(True)
        Dim pFeatureBuffer As IFeatureBuffer = pFeatureClass.CreateFeatureBuffer
        Dim pRun As IPointCollection = New Polyline
        Dim dRunStart As Double = 0

        For Each ppItem As ZalsaZo.profPoint In pProfile.pointList
            If ppItem.Height = NoData Then
                If Not bPoints Then iCount += InsertLine(pRun, dRunStart, bHasZ, iStation, pGeoDataset, pFeatureCursor, pFeatureBuffer)
                pRun = New Polyline
                Continue For
            End If

            Dim pNewPoint As IPoint = New Point
            pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, ppItem.Station, False, pNewPoint)
            If bHasZ Then
                Dim pZAware As IZAware = pNewPoint
                pZAware.ZAware = True
                pNewPoint.Z = ppItem.Height
            End If

            If bPoints Then
                pNewPoint.SpatialReference = pPolyline.SpatialReference
                pNewPoint.Project(pGeoDataset.SpatialReference)
                pFeatureBuffer.Shape = pNewPoint
                If iStation <> -1 Then pFeatureBuffer.Value(iStation) = ppItem.Station
                pFeatureCursor.InsertFeature(pFeatureBuffer)
                iCount += 1
            Else
                If pRun.PointCount = 0 Then dRunStart = ppItem.Station
                pRun.AddPoint(pNewPoint)
            End If
        Next
        If Not bPoints Then iCount += InsertLine(pRun, dRunStart, bHasZ, iStation, pGeoDataset, pFeatureCursor, pFeatureBuffer)
        ' The cursor buffers its inserts: they are written to the layer's data here.
        pFeatureCursor.Flush()
        Return iCount
    End Function

    ''' <summary>
    ''' Inserts one run of points as a line; the Station field takes the station of its first point.
    ''' </summary>
    Private Function InsertLine(ByVal pRun As IPointCollection, ByVal dRunStart As Double, ByVal bHasZ As Boolean, _
                                ByVal iStation As Integer, ByVal pGeoDataset As IGeoDataset, _
                                ByVal pFeatureCursor As IFeatureCursor, ByVal pFeatureBuffer As IFeatureBuffer) As Integer
        If pRun.PointCount < 2 Then Return 0
        Dim pLine As IPolyline = pRun
        If bHasZ Then
            Dim pZAware As IZAware = pLine
            pZAware.ZAware = True
        End If
        pLine.SpatialReference = pPolyline.SpatialReference
        pLine.Project(pGeoDataset.SpatialReference)
        pFeatureBuffer.Shape = pLine
        If iStation <> -1 Then pFeatureBuffer.Value(iStation) = dRunStart
        pFeatureCursor.InsertFeature(pFeatureBuffer)
        Return 1
    End Function

End Class
End Namespace
