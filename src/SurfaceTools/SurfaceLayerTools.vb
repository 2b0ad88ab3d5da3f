Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.AnalysisTools
Imports ESRI.ArcGIS.DataManagementTools
Imports System.Runtime.InteropServices
Namespace SurfaceTools
Module SurfaceLayerTools
    'Populate combo list with available surface layers
    Public Function ETS_PopulateSurfaceLayersCombo(ByVal frmSLCombo As SurfaceLayerComboForm) As Boolean
        ' Rebuilds the picker from raster and TIN layers, then polygon layers (PolygonZ TINs),
        ' keeping each name once. Returns False if anything throws, and the list then holds only
        ' what was added before the failure.
        Dim cCol As New Collection
        Dim cCombo As System.Windows.Forms.ComboBox = frmSLCombo.cboSurfaceLayer
        'Keep a list of distinct items
        Dim sList As New List(Of String)
        Dim cItem As Integer
        Dim bMatch As Boolean
        Dim sCurrentText As String
        Try
            ' Read before the list is cleared so the user's choice can be restored below if a
            ' layer still carries that name.
            sCurrentText = Trim(cCombo.Text)
            cCombo.Items.Clear()
            cCol = ET_GfenlaNiaLayers("RASTER_TIN", True, 0)
            bMatch = False
            If Not cCol Is Nothing Then
                ' SelectedIndex ends up as the count of raster and TIN layers, with polygon layers
                ' excluded, and 0 when no collection comes back.
                AppGlobals.SelectedIndex = cCol.Count()
                If cCol.Count > 0 Then
                    ' The VB Collection is 1-based, hence 1 To Count.
                    For cItem = 1 To cCol.Count()
                        If cCol.Item(cItem).ToString = sCurrentText Then
                            bMatch = True
                        End If
                        'Add the layer to the list only if it does not exist in the list
                        If Not sList.Contains(cCol.Item(cItem).ToString()) Then
                            cCombo.Items.Add(cCol.Item(cItem))
                            sList.Add(cCol.Item(cItem).ToString())
                        End If
                    Next cItem
                End If
            Else
                AppGlobals.SelectedIndex = 0
            End If
            'We can have Tin layers as well
            cCol = ET_GetFeatureLayers(g_sTin, True)
            If Not cCol Is Nothing Then
                If cCol.Count > 0 Then
                    For cItem = 1 To cCol.Count()
                        If cCol.Item(cItem).ToString = sCurrentText Then
                            bMatch = True
                        End If
                        'Add the layer to the list only if it does not exist in the list
                        If Not sList.Contains(cCol.Item(cItem).ToString()) Then
                            cCombo.Items.Add(cCol.Item(cItem))
                            sList.Add(cCol.Item(cItem).ToString())
                        End If

                    Next
                End If
            End If

            ' A non-zero length counts as True. With no previous text the combo text is left as it
            ' is; otherwise a name that no longer matches any layer is cleared.
            If Len(sCurrentText) Then
                If bMatch Then
                    cCombo.Text = sCurrentText
                Else
                    cCombo.Text = String.Empty
                End If
            End If

            ETS_PopulateSurfaceLayersCombo = True
        Catch excep As Exception
            ETS_PopulateSurfaceLayersCombo = False
        Finally
            cCol = Nothing
        End Try
    End Function

    'This function will return a dictionary of surface layer names and sources
    Public Function ETS_GetMapLayers() As Generic.Dictionary(Of String, String)
        ' Keyed by layer name, so when several layers share a name only the first keeps its
        ' source. Only top-level map layers are read. Returns Nothing, not an empty dictionary,
        ' when the map has no layers or any step throws.
        Dim dictLayers As New Generic.Dictionary(Of String, String)
        Dim pApp As ESRI.ArcGIS.Framework.IApplication = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = pApp.Document
        Dim pMap As ESRI.ArcGIS.Carto.IMap
        pMap = pDoc.FocusMap
        Dim cLayer As ESRI.ArcGIS.Carto.ILayer
        Try
            Dim cnt As Integer
            If pMap.LayerCount = 0 Then
                'No layers
                Return Nothing
            End If
            For cnt = 0 To pMap.LayerCount - 1
                cLayer = pMap.Layer(cnt)
                Dim layerName As String = cLayer.Name
                Dim layerSource As String = String.Empty

                'Check what type of layer we're dealing with
                If TypeOf cLayer Is IRasterLayer Then
                    Dim cRasterLayer As IRasterLayer = cLayer
                    layerSource = cRasterLayer.FilePath
                    If Not dictLayers.ContainsKey(layerName) Then
                        'Add the raster layer
                        dictLayers.Add(layerName, layerSource)
                    End If
                    Continue For
                End If

                'Next see if it is a TIN surface
                Dim cTinLayer As ESRI.ArcGIS.Carto.ITinLayer = TryCast(cLayer, ITinLayer)
                If cTinLayer Is Nothing = False Then
                    Dim pTinLayer2 As ITinLayer2 = cLayer
                    Dim cDataSet As IDataset = pTinLayer2.Dataset
                    Dim cWrkSp As IWorkspace = cDataSet.Workspace
                    ' A workspace path "D:\gis" and dataset "dem_tin" give "D:\gis\dem_tin".
                    layerSource = cWrkSp.PathName & "\" & cDataSet.Name

                    If dictLayers.ContainsKey(layerName) Then
                        Continue For
                    End If

                    dictLayers.Add(layerName, layerSource)
                    Continue For
                End If

                'Last check is to check for feature layers
                If TypeOf cLayer Is IFeatureLayer Then
                    Dim cFeatureLayer As IFeatureLayer = cLayer
                    Dim cFeatureClass As IFeatureClass = cFeatureLayer.FeatureClass
                    Dim cDataSet As IDataset = cFeatureClass
                    Dim cWrkSp As IWorkspace = cDataSet.Workspace
                    layerSource = cWrkSp.PathName & "\" & cDataSet.Name
                    If dictLayers.ContainsKey(layerName) Then
                        Continue For
                    End If

                    dictLayers.Add(layerName, layerSource)
                End If
            Next
            Return dictLayers
        Catch excep As Exception
            Return Nothing
        Finally
            ' Runs after either Return, so the document and map references are released on every
            ' path.
            Call ETReleaseObject(pDoc)
            Call ETReleaseObject(pMap)
        End Try
    End Function
    Public Structure profStruct
        Public station As Double
        Public height As Double
        Public typ As Integer
    End Structure
End Module
End Namespace
