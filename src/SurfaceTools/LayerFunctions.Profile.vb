Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace SurfaceTools
''' <summary>
''' The rest of LayerFunctions: the layer the profile window writes a profile into.
''' </summary>
Partial Module LayerFunctions

    ''' <summary>
    ''' The first valid feature layer of the focus map (in table of contents order, group layers
    ''' included) whose shape type is one of validTypes; only visible layers when bVisible is set,
    ''' only layers with Z values when bHasZ is set. Nothing when no layer qualifies or on error.
    ''' </summary>
    Public Function ET_FindOutputLayer(ByVal validTypes As List(Of esriGeometryType), ByVal bVisible As Boolean, ByVal bHasZ As Boolean) As IFeatureLayer
        Try
            Dim pApp As IApplication = FenlaNia.ETHelperFunctions.m_App
            Dim pDoc As IMxDocument = pApp.Document
            Dim pMap As IMap = pDoc.FocusMap
            If pMap.LayerCount = 0 Then Return Nothing

            Dim pUID As New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" 'this is the constant string for the FeatureLayer
            Dim pLayers As IEnumLayer = pMap.Layers(pUID, True)
            pLayers.Reset()
            Dim pLayer As ILayer = pLayers.Next
            Do Until pLayer Is Nothing
                Dim pFeatureLayer As IFeatureLayer = TryCast(pLayer, IFeatureLayer)
                If pFeatureLayer IsNot Nothing AndAlso pLayer.Valid AndAlso (pLayer.Visible OrElse Not bVisible) Then
                    Dim pFeatureClass As IFeatureClass = pFeatureLayer.FeatureClass
                    If pFeatureClass IsNot Nothing AndAlso validTypes.Contains(CType(pFeatureClass.ShapeType, esriGeometryType)) Then
                        If Not bHasZ OrElse GeoUtilities.ET_FCHasZ(pFeatureClass) Then Return pFeatureLayer
                    End If
                End If
                pLayer = pLayers.Next
            Loop
        Catch ex As Exception
            LogModule.ET_WriteLogEntry(ex.Message & GeoUtilities.ET_GetVerString(), "ET_FindOutputLayer", False)
        End Try
        Return Nothing
    End Function

End Module
End Namespace
