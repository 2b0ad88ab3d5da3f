' Finds and lists layers of the ArcMap focus map for the surface tools. Apart from
' ET_AddLayerToMap, which is handed a map, each routine takes the application from
' FenlaNia.ETHelperFunctions.m_App and reads the document's FocusMap. It then walks a layer
' enumeration filtered by a UID and tests each layer on validity, geometry, Z/M awareness,
' visibility, data source type, coordinate system or name. Listing routines return matching names
' in a Visual Basic Collection, and lookup routines return the first layer with a given name or a
' type keyword. In the listing routines, Nothing comes from the early empty-map exits and the
' Catch blocks, while an empty Collection means the scan ran and nothing matched, so callers must
' handle both. Every routine that fetches the map itself passes the document and map to
' ETReleaseObject in its Finally block, and ET_GfenlaNiaLayers merges the result of
' ETS_GetETTINLayers into its own list.
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace SurfaceTools
Partial Module LayerFunctions


    ' ---------------------------------------------------------------------------------
    ' procedure : ET_GetFeatureLayers
    ' date      : 06.01.2005
    ' purpose   : This function returns a collection (string) off all feature layer
    '             names that follow the settings made in the ET GeoWizard
    '             GeoTools:Surface
    ' ---------------------------------------------------------------------------------
    '
    Public Function ET_GetFeatureLayers(ByRef pTyp As String, Optional ByVal bVis As Boolean = False) As Collection
        ' Lists the names of valid feature layers whose geometry fits the pTyp key, limited to
        ' visible layers when bVis is True. pTyp is taken ByRef but never written. Names are added
        ' without a Collection key, so two layers with the same name both appear and no
        ' duplicate-key error can arise. An unknown pTyp leaves the collection empty. Example:
        ' with pTyp ET_BreakLines and bVis True, a visible polyline layer is added, a hidden one
        ' is skipped, and a point layer is never added.
        Dim pApp As IApplication 'hook to ArcMap
        Dim pFeatureLayers As IEnumLayer
        Dim pFeatureLayer As IFeatureLayer

        ' The application, document and map are read outside the Try, so a failure here reaches
        ' the caller as an exception instead of a Nothing result.
        pApp = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap


        pFeatureLayer = Nothing
        Dim pAllLayerColl As Collection
        pAllLayerColl = New Collection
        pFeatureLayers = Nothing

        Try

            ' An empty map returns Nothing rather than an empty collection. Exit Function inside
            ' the Try still runs the Finally release.
            If pMap.LayerCount = 0 Then
                ET_GetFeatureLayers = Nothing
                Exit Function
            End If

            ' The True argument to pMap.Layers makes the enumeration descend into group layers, so
            ' nested layers are tested as well.
            Dim pUID As New esriSystem.UID
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" 'this is the constant string for the FeatureLayer
            pFeatureLayers = pMap.Layers(pUID, True)
            ' Reset puts the enumerator before the first layer; the loop ends when Next yields
            ' Nothing.
            pFeatureLayers.Reset()
            pFeatureLayer = pFeatureLayers.Next
            Do Until pFeatureLayer Is Nothing
                ' get layers from layer property
                If CBool(pFeatureLayer.Valid) = True Then
                    'check against type
                    Select Case pTyp
                        ' Each geometry case also excludes annotation classes. In these conditions
                        ' comparison binds tighter than And, so the trailing = True applies only
                        ' to the annotation test and the result equals the plain conjunction.
                        ' Because And does not short-circuit, both sides read FeatureClass.
                        Case "3DAnalyst.TIN"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                ' With bVis True only visible layers are added; with bVis False
                                ' every layer that passed the geometry test is added, whatever its
                                ' visibility.
                                If bVis = True Then
                                    If pFeatureLayer.Visible = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        ' This key takes polyline classes only.
                        Case "ArcView.Lattice"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If bVis = True Then
                                    If pFeatureLayer.Visible = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        ' This key accepts either polyline or polygon classes.
                        Case "ET_BreakLines"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If bVis = True Then
                                    If pFeatureLayer.Visible = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        ' This key widens the breakline set with multipoint classes.
                        Case "ET_FeatDens"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If bVis = True Then
                                    If pFeatureLayer.Visible = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        ' This key takes point classes only, not multipoint.
                        Case ("ET_Points")
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If bVis = True Then
                                    If pFeatureLayer.Visible = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        ' Only multipoint geometry passes the test for this key.
                        Case ("ET_Polygons")
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If bVis = True Then
                                    If pFeatureLayer.Visible = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If

                        ' The empty Then branch turns the test into a negation: every geometry
                        ' except multipoint is taken. Unlike the other keys, annotation classes
                        ' are not excluded.
                        Case ("8 Bit Unsigned")
                            If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                            Else
                                If bVis = True Then
                                    If pFeatureLayer.Visible = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    End If
                                Else
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If

                        ' Any valid layer qualifies, whatever its geometry; only the visibility
                        ' filter applies.
                        Case ("ET_All")
                            If bVis = True Then
                                If pFeatureLayer.Visible = True Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            Else
                                pAllLayerColl.Add(pFeatureLayer.Name)
                            End If
                    End Select
                End If
                ' The advance sits outside the Valid test, so invalid layers are stepped over
                ' instead of stalling the loop.
                pFeatureLayer = pFeatureLayers.Next
            Loop

            ' Reached only after a full scan. An exception anywhere in the loop discards the
            ' partial list and returns Nothing through the Catch.
            ET_GetFeatureLayers = pAllLayerColl
        Catch ex As Exception
            ET_GetFeatureLayers = Nothing
        Finally
            ' Finally runs on the normal return, the early Exit Function and the Catch path alike.
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))

        End Try
    End Function

    ''' <summary>
    ''' Lists valid feature layers of the pTyp geometry whose shape field is M-aware. HasM is read
    ''' from the IGeometryDef of the field named by ShapeFieldName. There is no empty-map check and
    ''' no visibility filter here, unlike ET_GetFeatureLayers. Only four keys are handled, so keys
    ''' such as ET_BreakLines or ET_All give an empty collection.
    ''' </summary>
    Public Function ET_GetMFeatureLayers(ByVal pTyp As String) As Collection
        Dim pApp As IApplication 'hook to ArcMap
        Dim pFeatureLayers As IEnumLayer
        Dim pFeatureLayer As IFeatureLayer
        Dim pFC As IFeatureClass
        Dim pField As IField
        Dim pFields As IFields
        Dim iFieldIndex As Integer
        Dim pGeoDef As IGeometryDef
        Dim strShapeFieldName As String

        pApp = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap

        pFeatureLayer = Nothing
        pGeoDef = Nothing
        pFC = Nothing
        Dim pAllLayerColl As Collection
        pAllLayerColl = New Collection
        pFields = Nothing
        pField = Nothing
        pFeatureLayers = Nothing

        Try
            Dim pUID As New esriSystem.UID
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" 'this is the constant string for the FeatureLayer
            pFeatureLayers = pMap.Layers(pUID, True)
            pFeatureLayers.Reset()
            pFeatureLayer = pFeatureLayers.Next
            Do Until pFeatureLayer Is Nothing
                'VALIDATE
                If pFeatureLayer.Valid = True Then
                    ' The schema is read for every valid layer before the pTyp switch, even one
                    ' the switch will then reject. Any exception while reading it ends the whole
                    ' scan through the Catch with Nothing.
                    pFC = pFeatureLayer.FeatureClass
                    strShapeFieldName = pFC.ShapeFieldName
                    pFields = pFC.Fields

                    ' FindField maps the shape field's name to its index in the field set, and the
                    ' field at that index carries the geometry definition.
                    iFieldIndex = pFields.FindField(strShapeFieldName)
                    pField = pFields.Field(iFieldIndex)

                    pGeoDef = pField.GeometryDef

                    Select Case pTyp

                        ' The class must be a non-annotation polygon and also M-aware; Z-awareness
                        ' is not considered.
                        Case "3DAnalyst.TIN"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If pGeoDef.HasM = True Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        ' Polyline classes qualify here only when their shape field carries M
                        ' values.
                        Case "ArcView.Lattice"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If pGeoDef.HasM = True Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case ("ET_Points")
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If pGeoDef.HasM = True Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If

                        ' M-awareness is tested first, then multipoint is excluded. Annotation
                        ' classes are not excluded for this key.
                        Case ("8 Bit Unsigned")

                            If pGeoDef.HasM = True Then
                                If pFeatureLayer.FeatureClass.ShapeType <> esriGeometryType.esriGeometryMultipoint Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                    End Select
                End If
                pFeatureLayer = pFeatureLayers.Next
            Loop

            ' The collection is empty, not Nothing, when the map has feature layers but none are
            ' M-aware for the key.
            ET_GetMFeatureLayers = pAllLayerColl
        Catch ex As Exception
            ET_GetMFeatureLayers = Nothing
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))

        End Try
    End Function

    ' ---------------------------------------------------------------------------------
    ' procedure : ET_getLayer
    ' date      : 02.09.2005
    ' purpose   : This function returns a Layer in IFeatureLayer format.
    '             What Layer is returned determines the function from the argument Layer name
    ' ---------------------------------------------------------------------------------
    '
    Public Function ET_getLayer(ByRef etLayName As String) As IFeatureLayer

        ' Returns the first feature layer, in enumeration order, whose Name equals etLayName, or
        ' Nothing when none matches or an error occurs. With duplicate names the earliest one
        ' wins. Layer validity is not checked here, so a layer whose Valid is False can still be
        ' returned. etLayName is ByRef but not changed.
        Dim pApp As IApplication
        Dim pMap As IMap
        Dim pFeatureLayer As IFeatureLayer
        Dim pFL As IFeatureLayer

        pApp = CType(FenlaNia.ETHelperFunctions.m_App, IApplication)
        Dim pDoc As IMxDocument = pApp.Document
        pMap = pDoc.FocusMap
        pFeatureLayer = Nothing
        pFL = Nothing

        ' Layer discovery-----------
        Dim pFeatureLayers As IEnumLayer
        ' Not checking LayerCount here means an empty map goes straight to the enumeration and
        ' ends with Nothing either way.
        pFeatureLayers = Nothing
        Try

            'get layer
            Dim pUID As New esriSystem.UID
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" 'this is the constant string for the FeatureLayer
            pFeatureLayers = pMap.Layers(pUID, True)
            pFeatureLayers.Reset()
            pFeatureLayer = pFeatureLayers.Next
            Do Until pFeatureLayer Is Nothing
                ' The TryCast guards the name test, which is what decides the match.
                Dim pTestLayer As IFeatureLayer = TryCast(pFeatureLayer, IFeatureLayer)
                If pTestLayer Is Nothing = False Then
                    If pFeatureLayer.Name = etLayName Then
                        pFL = pFeatureLayer
                        ' Exit Function inside the Try still runs Finally, so the document and map
                        ' are released on the found path too.
                        ET_getLayer = pFL
                        Exit Function
                    End If
                End If
                pFeatureLayer = pFeatureLayers.Next
            Loop
            ' pFL is still Nothing here, so a full scan without a match returns Nothing.
            ET_getLayer = pFL
        Catch ex As Exception
            ET_getLayer = Nothing
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))

        End Try
    End Function

    ''' <summary>
    ''' Wraps a feature class in a new FeatureLayer named after the class's AliasName, adds it to
    ''' the given map and refreshes the map's view. The map is converted to IActiveView, and a
    ''' failing conversion lands in the Catch. Errors are logged through ET_WriteLogEntry and
    ''' swallowed, so the caller cannot tell whether the layer was added. The map belongs to the
    ''' caller and is not released here.
    ''' </summary>
    Public Sub ET_AddLayerToMap(ByVal pFeatureClass As IFeatureClass, ByVal pMap As IMap)
        Try
            Dim pAV As IActiveView = pMap
            Dim pLayer As IFeatureLayer = New FeatureLayer
            pLayer.FeatureClass = pFeatureClass
            ' The name is set after FeatureClass because it reads the alias back from the class
            ' just assigned.
            pLayer.Name = pLayer.FeatureClass.AliasName
            pMap.AddLayer(pLayer)
            ' Refreshing the whole view makes the added layer draw and appear at once.
            pAV.Refresh()
        Catch ex As Exception
            Dim msg As String
            ' The log text is the error description with the ET_GetVerString text appended, tagged
            ' with this procedure's name.
            msg = Err.Description & ET_GetVerString()
            Call ET_WriteLogEntry(msg, "ET_AddLayerToMap", False)
        End Try

    End Sub

    ''' <summary>
    ''' Lists valid layers of the pTyp geometry whose shape field has Z values, M values or both;
    ''' pure 2D classes are left out. Example: for ET_Points, a point class with HasZ False and HasM
    ''' True is listed, as is one with HasZ True and HasM False, but one with both False is not.
    ''' </summary>
    Public Function ET_GetZMFeatureLayers(ByVal pTyp As String) As Collection
        Dim pApp As IApplication 'hook to ArcMap
        Dim pFeatureLayers As IEnumLayer
        Dim pFeatureLayer As IFeatureLayer
        Dim pFC As IFeatureClass
        Dim pField As IField
        Dim pFields As IFields
        Dim iFieldIndex As Integer
        Dim pGeoDef As IGeometryDef
        Dim strShapeFieldName As String

        pApp = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap

        Dim pAllLayerColl As Collection
        pAllLayerColl = New Collection
        pFeatureLayers = Nothing

        Try
            ' An empty map returns Nothing before any enumeration is built.
            If pMap.LayerCount = 0 Then
                ET_GetZMFeatureLayers = Nothing
                Exit Function
            End If

            Dim pUID As New esriSystem.UID
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" 'this is the constant string for the FeatureLayer
            pFeatureLayers = pMap.Layers(pUID, True)
            pFeatureLayers.Reset()
            pFeatureLayer = pFeatureLayers.Next
            Do Until pFeatureLayer Is Nothing
                'VALIDATE
                If pFeatureLayer.Valid = True Then
                    pFC = pFeatureLayer.FeatureClass
                    strShapeFieldName = pFC.ShapeFieldName
                    pFields = pFC.Fields

                    iFieldIndex = pFields.FindField(strShapeFieldName)
                    pField = pFields.Field(iFieldIndex)

                    ' The geometry definition is read once per layer and shared by every case of
                    ' the switch below.
                    pGeoDef = pField.GeometryDef

                    Select Case pTyp

                        Case "3DAnalyst.TIN"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                ' Or on the two Booleans accepts a class that is Z-aware, M-aware
                                ' or both.
                                If pGeoDef.HasZ Or pGeoDef.HasM Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "ArcView.Lattice"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If pGeoDef.HasZ Or pGeoDef.HasM Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case ("ET_Points")
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If pGeoDef.HasZ Or pGeoDef.HasM Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        ' For this key any Z- or M-aware layer passes, multipoint and annotation
                        ' included. This differs from the M-only and no-Z/M routines, which
                        ' exclude multipoint.
                        Case ("8 Bit Unsigned")
                            If pGeoDef.HasZ Or pGeoDef.HasM Then
                                pAllLayerColl.Add(pFeatureLayer.Name)
                            End If
                    End Select
                End If
                pFeatureLayer = pFeatureLayers.Next
            Loop

            ET_GetZMFeatureLayers = pAllLayerColl
        Catch ex As Exception
            ET_GetZMFeatureLayers = Nothing
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))

        End Try
    End Function

    ''' <summary>
    ''' Follows the same flow as ET_GetZMFeatureLayers but requires HasZ, so M-only classes are
    ''' excluded. Example: a polyline class with HasZ True is listed for ArcView.Lattice whether or
    ''' not it also has M values. Unlike the routines above, it also releases the enumeration in
    ''' Finally.
    ''' </summary>
    Public Function ET_GetZFeatureLayers(ByVal pTyp As String, Optional ByVal bSilent As Boolean = False) As Collection
        Dim pApp As IApplication 'hook to ArcMap
        Dim pFeatureLayers As IEnumLayer
        Dim pFeatureLayer As IFeatureLayer
        Dim pFC As IFeatureClass
        Dim pField As IField
        Dim pFields As IFields
        Dim iFieldIndex As Integer
        Dim pGeoDef As IGeometryDef
        Dim strShapeFieldName As String

        pApp = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap

        Dim pAllLayerColl As Collection
        pAllLayerColl = New Collection
        pFeatureLayers = Nothing

        Try
            If pMap.LayerCount = 0 Then
                ET_GetZFeatureLayers = Nothing
                Exit Function
            End If

            Dim pUID As New esriSystem.UID
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" 'this is the constant string for the FeatureLayer
            pFeatureLayers = pMap.Layers(pUID, True)
            pFeatureLayers.Reset()
            pFeatureLayer = pFeatureLayers.Next
            Do Until pFeatureLayer Is Nothing
                'VALIDATE
                If pFeatureLayer.Valid = True Then
                    pFC = pFeatureLayer.FeatureClass
                    strShapeFieldName = pFC.ShapeFieldName
                    pFields = pFC.Fields

                    iFieldIndex = pFields.FindField(strShapeFieldName)
                    pField = pFields.Field(iFieldIndex)

                    pGeoDef = pField.GeometryDef

                    Select Case pTyp

                        Case "3DAnalyst.TIN"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                ' Z-awareness is the only extra condition after the geometry test;
                                ' M values neither help nor hurt.
                                If pGeoDef.HasZ = True Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "ArcView.Lattice"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If pGeoDef.HasZ = True Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case ("ET_Points")
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If pGeoDef.HasZ = True Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        ' Any Z-aware layer qualifies for this key, multipoint and annotation
                        ' classes included.
                        Case ("8 Bit Unsigned")
                            If pGeoDef.HasZ = True Then
                                pAllLayerColl.Add(pFeatureLayer.Name)
                            End If
                    End Select
                End If
                pFeatureLayer = pFeatureLayers.Next
            Loop

            ET_GetZFeatureLayers = pAllLayerColl
        Catch ex As Exception
            ET_GetZFeatureLayers = Nothing
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))
            ' pFeatureLayers is still Nothing if the routine left before the enumeration was
            ' fetched.
            Call ETReleaseObject(CObj(pFeatureLayers))

        End Try
    End Function

    ''' <summary>
    ''' Lists the complement of ET_GetZMFeatureLayers: valid layers of the pTyp geometry whose shape
    ''' field has neither Z nor M values. Like ET_GetMFeatureLayers, it has no empty-map check.
    ''' Example: a point class with HasZ False and HasM True is not listed for ET_Points.
    ''' </summary>
    Public Function ET_GetNoZMFeatureLayers(ByVal pTyp As String) As Collection
        Dim pApp As IApplication 'hook to ArcMap
        Dim pFeatureLayers As IEnumLayer
        Dim pFeatureLayer As IFeatureLayer
        Dim pFC As IFeatureClass
        Dim pField As IField
        Dim pFields As IFields
        Dim iFieldIndex As Integer
        Dim pGeoDef As IGeometryDef
        Dim strShapeFieldName As String

        pApp = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap

        pFeatureLayer = Nothing
        pGeoDef = Nothing
        pFC = Nothing
        Dim pAllLayerColl As Collection
        pAllLayerColl = New Collection
        pFields = Nothing
        pField = Nothing
        pFeatureLayers = Nothing

        Try
            Dim pUID As New esriSystem.UID
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" 'this is the constant string for the FeatureLayer
            pFeatureLayers = pMap.Layers(pUID, True)
            pFeatureLayers.Reset()
            pFeatureLayer = pFeatureLayers.Next
            Do Until pFeatureLayer Is Nothing
                'VALIDATE
                If pFeatureLayer.Valid = True Then
                    pFC = pFeatureLayer.FeatureClass
                    strShapeFieldName = pFC.ShapeFieldName
                    pFields = pFC.Fields

                    iFieldIndex = pFields.FindField(strShapeFieldName)
                    pField = pFields.Field(iFieldIndex)

                    pGeoDef = pField.GeometryDef

                    Select Case pTyp

                        Case "3DAnalyst.TIN"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                ' Not binds tighter than And, so this reads as (Not HasZ) And (Not
                                ' HasM): both flags must be False.
                                If Not pGeoDef.HasZ And Not pGeoDef.HasM Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "ArcView.Lattice"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If Not pGeoDef.HasZ And Not pGeoDef.HasM Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case ("ET_Points")
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If Not pGeoDef.HasZ And Not pGeoDef.HasM Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        ' Plain 2D classes of any geometry except multipoint qualify here;
                        ' annotation is not excluded.
                        Case ("8 Bit Unsigned")
                            If Not pGeoDef.HasZ And Not pGeoDef.HasM Then
                                If pFeatureLayer.FeatureClass.ShapeType <> esriGeometryType.esriGeometryMultipoint Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                    End Select
                End If
                pFeatureLayer = pFeatureLayers.Next
            Loop

            ET_GetNoZMFeatureLayers = pAllLayerColl
        Catch ex As Exception
            ET_GetNoZMFeatureLayers = Nothing
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))
            Call ETReleaseObject(CObj(pFeatureLayers))

        End Try
    End Function

    ''' <summary>
    ''' Lists surface layers: raster and TIN layers from the map, plus the ET TIN node feature
    ''' layers from ETS_GetETTINLayers for some keys. The keys are RASTER, TIN, TIN_ETTIN,
    ''' RASTER_TIN, ALL and ETTIN. Names double as Collection keys, and each Add is guarded by
    ''' Contains, because adding an existing key throws and would send the whole call to the Catch
    ''' with Nothing. lInvalidCount returns how many considered layers failed the coordinate-system
    ''' or pixel-type checks, and bVis True limits the scan to visible layers.
    ''' </summary>
    Public Function ET_GfenlaNiaLayers(ByVal pTyp As String, Optional ByVal bVis As Boolean = False, _
                                        Optional ByRef lInvalidCount As Integer = 0) As Collection
        Dim iPixType As Short
        Dim bIsVis As Boolean
        Dim bValid As Boolean
        Dim pSurfaceColl As Collection
        Dim pETTinColl As Collection
        Dim pApp As IApplication 'hook to ArcMap
        Dim pLayers As IEnumLayer
        Dim pLayer As ILayer
        Dim pMap As IMap

        pApp = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As IMxDocument = pApp.Document
        pMap = pDoc.FocusMap

        pSurfaceColl = New Collection
        pETTinColl = New Collection
        pLayers = Nothing
        Dim pUID As esriSystem.UID = Nothing

        Try
            Dim i As Integer
            Dim pRaster As IRaster
            Dim pRasterLayer As IRasterLayer
            Dim sPixType As String

            ' On both early exits lInvalidCount keeps whatever value the caller passed in.
            If pMap.LayerCount = 0 Then
                ET_GfenlaNiaLayers = Nothing
                Exit Function
            End If

            pUID = New esriSystem.UID
            ' The items of this enumeration are sorted out afterwards by the IRasterLayer and
            ' ITinLayer tests.
            pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
            ' pMap.Layers is called once to test for Nothing and again to obtain the enumeration
            ' the loop uses.
            If pMap.Layers(pUID, True) Is Nothing Then
                ET_GfenlaNiaLayers = Nothing
                Exit Function
            End If

            pLayers = pMap.Layers(pUID, True)
            pLayers.Reset()
            pLayer = pLayers.Next
            ' The counter is reset only after both early exits have been passed.
            lInvalidCount = 0
            Do Until pLayer Is Nothing

                ' Layers hidden while bVis is True are neither listed nor counted as invalid.
                If bVis = True Then
                    If pLayer.Visible = True Then
                        bIsVis = True
                    Else
                        bIsVis = False
                    End If
                Else
                    bIsVis = True
                End If

                If bIsVis = True Then
                    ' Validity is decided in two stages: ETG_IsValidRasterCS on the layer, then,
                    ' for raster layers only, a pixel type read from the opened raster. When
                    ' ETG_GetPixelType returns the text error, the layer is marked invalid. Layers
                    ' other than rasters, such as TIN layers, count as valid once the first stage
                    ' passes.
                    If ETG_IsValidRasterCS(pLayer) = True Then
                        If TypeOf pLayer Is IRasterLayer Then
                            pRasterLayer = CType(pLayer, IRasterLayer)
                            pRaster = ETG_OpenRasterFromLayer(pRasterLayer)
                            sPixType = ETG_GetPixelType(pRaster, iPixType)
                            If sPixType = "error" Then
                                lInvalidCount = lInvalidCount + 1
                                bValid = False
                            Else
                                bValid = True
                            End If
                        Else
                            bValid = True
                        End If
                    Else
                        lInvalidCount = lInvalidCount + 1
                        bValid = False
                    End If
                Else
                    bValid = False
                End If

                If bValid = True Then
                    ' TIN and TIN_ETTIN pick the same layers here and differ only in the ETTIN
                    ' merge after the loop; RASTER_TIN and ALL also agree here. A key with no
                    ' case, ETTIN among them, adds nothing in the loop.
                    Select Case pTyp
                        Case "RASTER"
                            If Not TryCast(pLayer, IRasterLayer) Is Nothing Then
                                If Not pSurfaceColl.Contains(pLayer.Name.ToString) Then
                                    pSurfaceColl.Add(pLayer.Name.ToString, pLayer.Name.ToString)
                                End If
                            End If
                        Case "TIN"
                            If Not TryCast(pLayer, ITinLayer) Is Nothing Then
                                If Not pSurfaceColl.Contains(pLayer.Name.ToString) Then
                                    pSurfaceColl.Add(pLayer.Name.ToString, pLayer.Name.ToString)
                                End If
                            End If
                        Case "TIN_ETTIN"
                            If Not TryCast(pLayer, ITinLayer) Is Nothing Then
                                If Not pSurfaceColl.Contains(pLayer.Name.ToString) Then
                                    pSurfaceColl.Add(pLayer.Name.ToString, pLayer.Name.ToString)
                                End If
                            End If
                        Case "RASTER_TIN"
                            ' TypeOf with Or evaluates both tests, and either interface qualifies
                            ' the layer.
                            If TypeOf pLayer Is IRasterLayer Or TypeOf pLayer Is ITinLayer Then
                                If Not pSurfaceColl.Contains(pLayer.Name.ToString) Then
                                    pSurfaceColl.Add(pLayer.Name.ToString, pLayer.Name.ToString)
                                End If
                            End If
                        Case "ALL"
                            If TypeOf pLayer Is IRasterLayer Or TypeOf pLayer Is ITinLayer Then
                                If Not pSurfaceColl.Contains(pLayer.Name.ToString) Then
                                    pSurfaceColl.Add(pLayer.Name.ToString, pLayer.Name.ToString)
                                End If
                            End If
                    End Select
                End If

                pLayer = pLayers.Next
            Loop

            ' Only ALL, ETTIN and TIN_ETTIN pull in ET TIN node layers. The literal 0 passed for
            ' the ByRef count means invalid node layers are not added to lInvalidCount. A node
            ' layer whose name is already present, for example one sharing a name with a raster,
            ' is skipped and appears once.
            If pTyp = "ALL" Or pTyp = "ETTIN" Or pTyp = "TIN_ETTIN" Then
                pETTinColl = ETS_GetETTINLayers(bVis, 0)
                If Not pETTinColl Is Nothing Then
                    If pETTinColl.Count > 0 Then
                        ' Visual Basic Collection indexing starts at 1, hence the 1 To Count
                        ' bounds.
                        For i = 1 To pETTinColl.Count
                            If Not pSurfaceColl.Contains(pETTinColl(i).ToString) Then
                                pSurfaceColl.Add(pETTinColl(i).ToString, pETTinColl(i).ToString)
                            End If
                        Next
                    End If
                End If
            End If

            ET_GfenlaNiaLayers = pSurfaceColl
        Catch ex As Exception
            ET_GfenlaNiaLayers = Nothing
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))
            ' The enumeration is released too, along with the document and map.
            Call ETReleaseObject(CObj(pLayers))
        End Try
    End Function

    ' ---------------------------------------------------------------------------------
    ' procedure : ET_SurfaceLayerType
    ' date      : 28.08.2003
    ' purpose   : This function returns either "RASTER", "TIN", "TINNODE"
    '             or "NOSURFACE" string
    ' ---------------------------------------------------------------------------------
    '
    Public Function ET_SurfaceLayerType(ByVal sName As String) As String
        ' Classifies a layer name as RASTER, TIN, TINNODE or NOSURFACE, and returns Nothing on an
        ' error. Raster and TIN layers are searched first, so they take precedence over a feature
        ' layer of the same name. In that first pass, a layer with a matching name that is neither
        ' raster nor TIN is passed over and the search continues.
        Dim pApp As IApplication
        Dim pMap As IMap
        Dim pLayers As IEnumLayer
        Dim pLayer As ILayer

        pApp = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As IMxDocument = pApp.Document
        pMap = pDoc.FocusMap
        pLayer = Nothing
        pLayers = Nothing
        Dim pUIDn As esriSystem.UID = Nothing

        Try
            pUIDn = New esriSystem.UIDClass()
            pUIDn.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"

            ' This first pass does not check Valid, unlike the feature-layer pass below.
            pLayers = pMap.Layers(pUIDn, True)
            pLayers.Reset()
            pLayer = pLayers.Next
            Do Until pLayer Is Nothing
                If pLayer.Name = sName Then
                    ' CBool(... Is Nothing) = False is a double negative: it is True when the
                    ' layer implements IRasterLayer.
                    If CBool(TryCast(pLayer, IRasterLayer) Is Nothing) = False Then
                        ET_SurfaceLayerType = "RASTER"
                        Exit Function
                    End If

                    If CBool(TryCast(pLayer, ITinLayer) Is Nothing) = False Then
                        ET_SurfaceLayerType = "TIN"
                        Exit Function
                    End If
                End If
                pLayer = pLayers.Next
            Loop

            'Now check for FeatureLayers
            '---------------------------------------------------
            Dim pFLayer As IFeatureLayer
            pUIDn = New esriSystem.UIDClass
            pUIDn.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" 'FeatureLayer
            ' Reassigning pLayers means Finally releases whichever enumeration it holds last,
            ' normally this second one.
            pLayers = pMap.Layers(pUIDn, True)
            pLayers.Reset()
            pFLayer = pLayers.Next
            Do Until pFLayer Is Nothing

                If CBool(pFLayer.Valid) = True Then
                    If TypeOf pFLayer Is IFeatureLayer Then
                        Dim pFC As IFeatureClass = pFLayer.FeatureClass
                        ' The geometry test comes before the name test, so a layer with the right
                        ' name but another geometry falls through and the result becomes
                        ' NOSURFACE.
                        If CBool((pFC.ShapeType = esriGeometryType.esriGeometryPolygon) And (pFC.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                            If pFLayer.Name = sName Then
                                Dim iFieldIndex As Integer
                                Dim pField As IField
                                Dim pFields As IFields
                                Dim pGeoDef As IGeometryDef
                                Dim strShapeFieldName As String = pFC.ShapeFieldName
                                pFields = pFC.Fields
                                iFieldIndex = pFields.FindField(strShapeFieldName)
                                pField = pFields.Field(iFieldIndex)
                                pGeoDef = pField.GeometryDef

                                If CBool(pGeoDef.HasZ) = True Then
                                    Dim iZID As Integer
                                    Dim iZCID As Integer
                                    Dim iFCID As Integer

                                    ' This is the node test also used by ETS_GetETTINLayers: a
                                    ' Z-aware polygon class with an ELEV or ET_ELE field plus a
                                    ' FORMLINE field, where FindField gives -1 for a missing
                                    ' field. Example: fields ET_ELE and FORMLINE give TINNODE,
                                    ' while ELEV without FORMLINE gives no match.
                                    iZID = pFC.FindField("ELEV")
                                    iZCID = pFC.FindField("ET_ELE")
                                    iFCID = pFC.FindField("FORMLINE")

                                    If CBool((iZID > -1 Or iZCID > -1) And iFCID > -1) = True Then
                                        ET_SurfaceLayerType = "TINNODE"
                                        Exit Function
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                pFLayer = pLayers.Next
            Loop
            ' Reached when no test matched, including when no layer carries the name at all.
            ET_SurfaceLayerType = "NOSURFACE"
        Catch ex As Exception
            ' An error returns Nothing rather than NOSURFACE, so callers comparing the result with
            ' a keyword must allow for Nothing.
            ET_SurfaceLayerType = Nothing
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))
            Call ETReleaseObject(CObj(pLayers))
        End Try
    End Function

    ''' <summary>
    ''' Uses the same keys and geometry tests as ET_GetFeatureLayers, without a visibility filter.
    ''' It keeps only layers whose DataSourceType string is exactly ET_user, and returns Nothing for
    ''' an empty map or an error.
    ''' </summary>
    Public Function ET_GetEventLayers(ByVal pTyp As String) As Collection
        'that returns all events that are Calculated in projected cs
        '-- for Calculating
        Dim pApp As IApplication 'hook to ArcMap
        Dim pFeatureLayers As IEnumLayer
        Dim pFeatureLayer As IFeatureLayer

        pApp = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap


        pFeatureLayer = Nothing
        Dim pAllLayerColl As Collection
        pAllLayerColl = New Collection
        pFeatureLayers = Nothing

        Try

            If pMap.LayerCount = 0 Then
                ET_GetEventLayers = Nothing
                Exit Function
            End If

            Dim pUID As New esriSystem.UID
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" 'this is the constant string for the FeatureLayer
            pFeatureLayers = pMap.Layers(pUID, True)
            pFeatureLayers.Reset()
            pFeatureLayer = pFeatureLayers.Next
            Do Until pFeatureLayer Is Nothing
                If CBool(pFeatureLayer.Valid) = True Then
                    Select Case pTyp
                        Case "3DAnalyst.TIN"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                ' A layer passes only when DataSourceType matches the literal
                                ' exactly; layers with any other source type are ignored for every
                                ' key.
                                If pFeatureLayer.DataSourceType = "ET_user" Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "ArcView.Lattice"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If pFeatureLayer.DataSourceType = "ET_user" Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "ET_BreakLines"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If pFeatureLayer.DataSourceType = "ET_user" Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case "ET_FeatDens"
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If pFeatureLayer.DataSourceType = "ET_user" Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If

                        Case ("ET_Points")
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If pFeatureLayer.DataSourceType = "ET_user" Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        Case ("ET_Polygons")
                            If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                If pFeatureLayer.DataSourceType = "ET_user" Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If
                        ' Every non-multipoint geometry qualifies for this key, annotation
                        ' included, provided the source type matches.
                        Case ("8 Bit Unsigned")
                            If pFeatureLayer.FeatureClass.ShapeType <> esriGeometryType.esriGeometryMultipoint Then
                                If pFeatureLayer.DataSourceType = "ET_user" Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                End If
                            End If

                        ' Under this key the source type is the only filter; geometry is not
                        ' tested.
                        Case ("ET_All")
                            If pFeatureLayer.DataSourceType = "ET_user" Then
                                pAllLayerColl.Add(pFeatureLayer.Name)
                            End If
                    End Select
                End If

                pFeatureLayer = pFeatureLayers.Next
            Loop

            ET_GetEventLayers = pAllLayerColl
        Catch ex As Exception
            ET_GetEventLayers = Nothing
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))

        End Try
    End Function

    ' ---------------------------------------------------------------------------------
    ' procedure : ET_GetTinLayer
    ' date      : 29.03.2005
    ' purpose   : This Function returns the iTinLayer from the chosenTinName
    '             in the TOC, if Nothing exists, return Nothing
    ' ---------------------------------------------------------------------------------

    Public Function ET_GetTinLayer(ByVal sTLName As String) As ITinLayer
        ' Returns the first ITinLayer whose name equals sTLName, or Nothing when none matches or
        ' anything fails. Here the application, document and map are all fetched inside the Try,
        ' so even a failure reaching the map yields Nothing.
        Dim pLayer As ILayer
        Dim pMap As IMap = Nothing
        Dim pTinLayers As IEnumLayer
        Dim pClonedTinLayer As ITinLayer = Nothing

        Dim pUIDn As esriSystem.UID = Nothing
        ' pDoc and pMap start as Nothing so the Finally can pass them to ETReleaseObject even when
        ' the Try fails before they are set.
        Dim pDoc As IMxDocument = Nothing

        Try

            Dim pApp As IApplication
            pApp = CType(FenlaNia.ETHelperFunctions.m_App, IApplication)
            pDoc = pApp.Document
            pMap = pDoc.FocusMap
            pUIDn = New esriSystem.UIDClass
            pUIDn.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
            pTinLayers = pMap.Layers(pUIDn, True)
            pTinLayers.Reset()
            pLayer = pTinLayers.Next
            Do Until pLayer Is Nothing
                ' Layers of the enumeration that do not implement ITinLayer are skipped before the
                ' name is compared.
                If TypeOf pLayer Is ITinLayer Then
                    If pLayer.Name = sTLName Then
                        ' The returned layer is the one taken from the map's enumeration, cast to
                        ' ITinLayer.
                        pClonedTinLayer = CType(pLayer, ITinLayer)
                        ET_GetTinLayer = pClonedTinLayer
                        Exit Function
                    End If
                End If
                pLayer = pTinLayers.Next
            Loop
            ET_GetTinLayer = Nothing
        Catch
            ET_GetTinLayer = Nothing
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))
        End Try

    End Function

    ''' <summary>
    ''' Lists valid feature layers of the pTyp geometry that pass ETG_IsValidRasterCS; failing
    ''' layers are left out, and bInvalid reports whether any layer of that geometry failed.
    ''' Example: for ET_Points with one passing and one failing point layer, the collection holds
    ''' one name and bInvalid is True.
    ''' </summary>
    Public Function ET_GetProjectedFL(ByVal pTyp As String, ByRef bInvalid As Boolean) As Collection
        'that returns all featurelayers that are Calculated
        'with source as Projected CS
        'or as Created in Calculated CS
        '-- for Calculating
        Dim pAllLayerColl As Collection
        pAllLayerColl = New Collection

        Dim pFeatureLayers As IEnumLayer = Nothing
        Dim pFeatureLayer As IFeatureLayer

        Dim pApp As IApplication
        pApp = CType(FenlaNia.ETHelperFunctions.m_App, IApplication)
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap

        Try

            ' On both early exits bInvalid keeps the value the caller passed in, because it is
            ' only reset further down.
            If pMap.LayerCount = 0 Then
                ET_GetProjectedFL = Nothing
                Exit Function
            End If
            Dim pUID As New esriSystem.UID
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" 'this is the constant string for the FeatureLayer
            If pMap.Layers(pUID, True) Is Nothing Then
                ET_GetProjectedFL = Nothing
                Exit Function
            End If
            pFeatureLayers = pMap.Layers(pUID, True)
            pFeatureLayers.Reset()
            pFeatureLayer = pFeatureLayers.Next
            ' The reset comes after the early exits and before the scan, so the flag reflects this
            ' scan only.
            bInvalid = False
            Do Until pFeatureLayer Is Nothing
                If CBool(pFeatureLayer.Valid) = True Then
                    If TypeOf pFeatureLayer Is IFeatureLayer Then
                        Select Case pTyp
                            Case "3DAnalyst.TIN"
                                If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                    ' The coordinate-system check runs only for layers whose
                                    ' geometry matched, so a failing layer of another geometry
                                    ' does not set bInvalid.
                                    If ETG_IsValidRasterCS(pFeatureLayer) = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If
                            Case "ArcView.Lattice"
                                If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                    If ETG_IsValidRasterCS(pFeatureLayer) = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If
                            Case ("ET_Points")
                                If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                    If ETG_IsValidRasterCS(pFeatureLayer) = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If
                            ' ET_Lines applies the same polyline test as ArcView.Lattice.
                            Case ("ET_Lines")
                                If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                    If ETG_IsValidRasterCS(pFeatureLayer) = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If
                            Case ("ET_Polygons")
                                If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                    If ETG_IsValidRasterCS(pFeatureLayer) = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If
                            ' ET_MultiPatch appears as a key only in this routine.
                            Case ("ET_MultiPatch")
                                If CBool((pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultiPatch) And (pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                    If ETG_IsValidRasterCS(pFeatureLayer) = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If
                            ' Multipoint and multipatch classes are both excluded, and annotation
                            ' is not; every other geometry is checked against the coordinate
                            ' system.
                            Case ("8 Bit Unsigned")
                                If Not (pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultiPatch) Then
                                    If ETG_IsValidRasterCS(pFeatureLayer) = True Then
                                        pAllLayerColl.Add(pFeatureLayer.Name)
                                    Else
                                        bInvalid = True
                                    End If
                                End If

                            ' Every valid layer is checked against the coordinate system; none is
                            ' filtered by geometry.
                            Case ("ET_All")
                                If ETG_IsValidRasterCS(pFeatureLayer) = True Then
                                    pAllLayerColl.Add(pFeatureLayer.Name)
                                Else
                                    bInvalid = True
                                End If
                        End Select
                    End If
                End If
                pFeatureLayer = pFeatureLayers.Next
            Loop
            ET_GetProjectedFL = pAllLayerColl
        Catch
            ET_GetProjectedFL = Nothing
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))

        End Try
    End Function

    ' ---------------------------------------------------------------------------------
    ' procedure : ETS_GetETTINLayers
    ' date      : 07.07.2009
    ' purpose   : This function returns a collection (string) of the valid feature layers
    '             in the TOC that hold ET TIN nodes
    ' ---------------------------------------------------------------------------------
    '
    Public Function ETS_GetETTINLayers(Optional ByVal bVis As Boolean = False, _
                                        Optional ByRef lInvalidCount As Integer = 0) As Collection

        ' Lists valid feature layers that look like ET TIN node layers: Z-aware, non-annotation
        ' polygon classes holding an ELEV or ET_ELE field together with a FORMLINE field. bVis
        ' True limits the scan to visible layers. lInvalidCount counts considered layers that fail
        ' ETG_IsValidRasterCS, and hidden layers are neither listed nor counted while bVis is
        ' True.
        Dim pApp As IApplication 'hook to ArcMap
        Dim pTINLayers As IEnumLayer

        Dim pFL As IFeatureLayer

        Dim pFC As IFeatureClass

        Dim pTINFields As IFields
        Dim ipShapeFieldz As IField

        Dim pGeoDefz As IGeometryDef

        pApp = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap
        Dim pRasterColl As Collection
        Dim pETRasterColl As Collection

        Dim bIsVis As Boolean
        Dim bValid As Boolean

        pETRasterColl = New Collection
        pRasterColl = New Collection


        pTINLayers = Nothing
        Dim pUID As esriSystem.UID = Nothing

        Try

            ' An empty map returns Nothing and leaves lInvalidCount as the caller passed it.
            If pMap.LayerCount = 0 Then
                ETS_GetETTINLayers = Nothing
                Exit Function
            End If

            pUID = New esriSystem.UID
            pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" 'this is the constant string for the FeatureLayer
            If pMap.Layers(pUID, True) Is Nothing Then
                ETS_GetETTINLayers = Nothing
                Exit Function
            End If

            pTINLayers = pMap.Layers(pUID, True)
            pTINLayers.Reset()
            pFL = pTINLayers.Next
            ' The count is reset only once both early exits have been passed.
            lInvalidCount = 0
            Do Until pFL Is Nothing

                If CBool(pFL.Valid) = True Then
                    If TypeOf pFL Is IFeatureLayer Then

                        If bVis = True Then
                            If CBool(pFL.Visible) = True Then
                                bIsVis = True
                            Else
                                bIsVis = False
                            End If
                        Else
                            bIsVis = True
                        End If

                        If bIsVis = True Then
                            ' The coordinate-system check runs before any geometry or field test,
                            ' so a failing layer is counted even when it is not a polygon class.
                            If ETG_IsValidRasterCS(pFL) = True Then
                                bValid = True
                            Else
                                lInvalidCount = lInvalidCount + 1
                                bValid = False
                            End If
                        Else
                            bValid = False
                        End If

                        If bValid = True Then
                            'CODE SPECIFIC FOR TINLAYERS IN ET
                            pFC = pFL.FeatureClass

                            ' Schema is read only for layers that passed validity, visibility and
                            ' the polygon test.
                            If CBool((pFC.ShapeType = esriGeometryType.esriGeometryPolygon) And (pFC.FeatureType <> esriFeatureType.esriFTAnnotation) = True) Then
                                Dim strShapeFieldName As String
                                strShapeFieldName = pFC.ShapeFieldName
                                Dim iFieldIndex As Integer

                                pTINFields = pFC.Fields

                                iFieldIndex = pTINFields.FindField(strShapeFieldName)
                                ipShapeFieldz = pTINFields.Field(iFieldIndex)

                                pGeoDefz = ipShapeFieldz.GeometryDef

                                ' A 2D polygon class is never a node layer, whatever fields it
                                ' holds.
                                If CBool(pGeoDefz.HasZ) = True Then
                                    Dim iZID As Integer
                                    Dim iZCID As Integer
                                    Dim iFCID As Integer
                                    iZID = pFC.FindField("ELEV")
                                    iZCID = pFC.FindField("ET_ELE")
                                    iFCID = pFC.FindField("FORMLINE")
                                    ' The node rule is (ELEV or ET_ELE) and FORMLINE. Example:
                                    ' ELEV at index 3, ET_ELE missing at -1 and FORMLINE at 5 give
                                    ' (True Or False) And True, which is True.
                                    If CBool((iZID > -1 Or iZCID > -1) And iFCID > -1) = True Then
                                        ' Names are added without a key, so duplicates may appear;
                                        ' ET_GfenlaNiaLayers guards its own merge with Contains.
                                        pETRasterColl.Add(pFL.Name)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                pFL = pTINLayers.Next
            Loop

            ETS_GetETTINLayers = pETRasterColl
        Catch ex As Exception
            ETS_GetETTINLayers = Nothing
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))
            Call ETReleaseObject(CObj(pTINLayers))

        End Try
    End Function

    ' ---------------------------------------------------------------------------------
    ' procedure : ETG_GetRasterLayers
    ' date      : 12.03.2006
    ' purpose   : This function returns a collection (string) of those valid raster/image layers
    '             in the TOC that could be of source for projecting surfaces
    ' ---------------------------------------------------------------------------------
    '
    Public Function ETG_GetRasterLayers(Optional ByVal bSingle As Boolean = False, Optional ByRef lInvalidCount As Integer = 0, Optional ByVal sType As String = "All") As Collection

        ' Lists raster layers that pass ETG_IsValidRasterCS and have a readable pixel type,
        ' filtered by sType against the code that ETG_GetPixelType writes into iPixType. bSingle
        ' True also requires exactly one band. lInvalidCount counts layers failing the
        ' coordinate-system or pixel-type check. The key 8 Bit Unsigned adds every surviving layer
        ' whatever its code, and an unknown sType adds nothing.
        Dim iPixType As Short
        Dim lErrLine As Long
        Dim pApp As IApplication 'hook to ArcMap
        Dim pRasterLayers As IEnumLayer
        Dim pLayer As ILayer
        Dim pMap As IMap
        Dim pDoc As IMxDocument
        Dim pRasterColl As Collection
        Dim pETRasterColl As Collection
        Dim sPixType As String

        pApp = CType(FenlaNia.ETHelperFunctions.m_App, IApplication)

        pDoc = pApp.Document
        pMap = pDoc.FocusMap

        pRasterColl = New Collection
        pETRasterColl = New Collection
        pRasterLayers = Nothing


        Dim pRaster As IRaster
        Dim pRasterBands As IRasterBandCollection
        Dim pRasterLayer As IRasterLayer
        Dim pUID As esriSystem.UID = Nothing

        Try

            If pMap.LayerCount = 0 Then
                ETG_GetRasterLayers = Nothing
                Exit Function
            End If
            pUID = New esriSystem.UID
            pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
            If pMap.Layers(pUID, True) Is Nothing Then
                ETG_GetRasterLayers = Nothing
                Exit Function
            End If

            ' The enumeration is fetched a second time after the Nothing test, as in
            ' ET_GfenlaNiaLayers.
            pRasterLayers = pMap.Layers(pUID, True)

            pRasterLayers.Reset()
            pLayer = pRasterLayers.Next
            lInvalidCount = 0
            Do Until pLayer Is Nothing

                ' Layers that are invalid or are not raster layers are neither listed nor counted
                ' as invalid.
                If CBool(pLayer.Valid) = True Then
                    If TypeOf pLayer Is IRasterLayer Then
                        If ETG_IsValidRasterCS(pLayer) = True Then
                            pRasterLayer = CType(pLayer, IRasterLayer)
                            pRaster = ETG_OpenRasterFromLayer(pRasterLayer)
                            sPixType = ETG_GetPixelType(pRaster, iPixType)
                            ' An unreadable pixel type counts the layer as invalid and skips it
                            ' before any band or sType test.
                            If sPixType = "error" Then
                                lInvalidCount = lInvalidCount + 1
                                ' skip_layer sits just before the call that advances the
                                ' enumerator, so a skipped layer still moves the loop on. A label
                                ' placed after that call would loop on the same layer forever.
                                GoTo skip_layer
                            End If

                            If bSingle = True Then
                                pRasterBands = CType(pRaster, IRasterBandCollection)
                                ' pix (1.Raster/3d library operates on single band rasters. If a multiband raster is given the first band is taken.Note:bitmask can have many bands
                                ' pix (2.Note: only palleted rasters can have a color map. If any other data type is passed and error will be invalid index.In these instance return anyway.
                                If pRasterBands.Count <> 1 Then
                                    GoTo skip_layer
                                End If

                                ' With bSingle True, All accepts codes up to and including 9 and
                                ' All-8-16 accepts 10 and 11. Example: code 9 lands in All here
                                ' but in All-8-16 when bSingle is False, while code 10 lands in
                                ' All-8-16 in both modes.
                                Select Case sType
                                    Case "8 Bit Unsigned"
                                        pRasterColl.Add(pLayer.Name)

                                    Case ("All")
                                        If iPixType <= 9 Then
                                            pRasterColl.Add(pLayer.Name)
                                        End If

                                    Case ("All-8-16")
                                        If CBool(iPixType > 9 And iPixType <= 11) = True Then
                                            pRasterColl.Add(pLayer.Name)
                                        End If

                                End Select

                            Else
                                ' With bSingle False the boundary moves: All accepts codes below
                                ' 9, and All-8-16 accepts 9 through 11.
                                Select Case sType
                                    Case "8 Bit Unsigned"
                                        pRasterColl.Add(pLayer.Name)

                                    Case ("All")
                                        If iPixType < 9 Then
                                            pRasterColl.Add(pLayer.Name)
                                        End If

                                    Case ("All-8-16")
                                        If CBool(iPixType >= 9 And iPixType <= 11) = True Then
                                            pRasterColl.Add(pLayer.Name)
                                        End If

                                End Select
                            End If
                        Else
                            ' A raster layer failing the coordinate-system check is counted as
                            ' invalid and left out.
                            lInvalidCount = lInvalidCount + 1
                        End If
                    End If
                End If
skip_layer:
                pLayer = pRasterLayers.Next
            Loop

            ' lErrLine is set only after the loop, so an error raised during the scan is logged
            ' with 0.
            lErrLine = 5
            ETG_GetRasterLayers = pRasterColl
        Catch
            Dim msg As String
            msg = Err.Description & ET_GetVerString()
            ' The log tag is a fixed label followed by lErrLine; the routine then returns Nothing.
            Call ET_WriteLogEntry(msg, "Parser.CompileExpression " & lErrLine, False)
            ETG_GetRasterLayers = Nothing
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))
            Call ETReleaseObject(CObj(pRasterLayers))

        End Try
    End Function


    ' ---------------------------------------------------------------------------------
    ' procedure : ET_GetRasterLayer
    ' date      : 28.11.2006
    ' purpose   : This function returns the layer with name sname from the TOC
    ' ---------------------------------------------------------------------------------
    '
    Public Function ET_GetRasterLayer(ByVal sRLName As String) As IRasterLayer

        ' Returns the first IRasterLayer whose name equals sRLName, or Nothing when none matches.
        ' Validity is not checked. Errors are logged through ET_WriteLogEntry and also return
        ' Nothing.
        Dim pApp As IApplication
        Dim pRasterLayers As IEnumLayer
        Dim pRasLayer As ILayer

        pApp = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pDoc.FocusMap

        Dim pResultLayer As IRasterLayer = Nothing

        Try
            Dim pUID As New esriSystem.UID
            pUID.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
            pRasterLayers = pMap.Layers(pUID, True)
            pRasterLayers.Reset()
            pRasLayer = pRasterLayers.Next
            Do Until pRasLayer Is Nothing
                If TypeOf pRasLayer Is IRasterLayer Then
                    ' With duplicate names the earliest raster layer in enumeration order is
                    ' returned.
                    If pRasLayer.Name = sRLName Then
                        pResultLayer = CType(pRasLayer, IRasterLayer)
                        ET_GetRasterLayer = pResultLayer
                        Exit Function
                    End If
                End If
                pRasLayer = pRasterLayers.Next
            Loop
            ' pResultLayer is still Nothing when the scan ends without a match.
            ET_GetRasterLayer = pResultLayer
        Catch
            Dim msg As String
            msg = Err.Description & ET_GetVerString()
            Call ET_WriteLogEntry(msg, "ET_GetRasterLayer", False)
            ET_GetRasterLayer = Nothing
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))
        End Try
    End Function

    Public Function ET_GetLayerType(ByVal sName As String) As String
        ' Classifies a name as RASTER, TIN, FEATURE or NOSURFACE. Unlike ET_SurfaceLayerType, it
        ' skips invalid layers and accepts any valid feature layer of that name as FEATURE without
        ' geometry or field tests. Errors map to NOSURFACE rather than Nothing. Raster and TIN
        ' layers are searched first, so they take precedence over a feature layer of the same
        ' name.
        Dim pApp As IApplication
        Dim pLayers As IEnumLayer
        Dim pFLayer As IFeatureLayer
        Dim pLayer As ILayer
        Dim pMap As IMap

        pApp = FenlaNia.ETHelperFunctions.m_App
        Dim pDoc As IMxDocument = pApp.Document
        pMap = pDoc.FocusMap

        Dim pUIDn As esriSystem.UID
        Try
            pUIDn = New esriSystem.UIDClass
            pUIDn.Value = "{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}"
            pLayers = pMap.Layers(pUIDn, True)
            pLayers.Reset()
            pLayer = pLayers.Next
            Do Until pLayer Is Nothing
                If pLayer.Valid = True Then
                    If pLayer.Name = sName Then
                        ' The raster test runs before the TIN test, and a matching layer that is
                        ' neither one lets the search go on.
                        If Not TryCast(pLayer, IRasterLayer) Is Nothing Then
                            ET_GetLayerType = "RASTER"
                            Exit Function
                        End If
                        If TypeOf pLayer Is ITinLayer Then
                            ET_GetLayerType = "TIN"
                            Exit Function
                        End If
                    End If
                End If
                pLayer = pLayers.Next
            Loop

            'Now check for FeatureLayers
            '---------------------------------------------------
            pUIDn = New esriSystem.UIDClass
            pUIDn.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}" 'FeatureLayer
            ' The second pass runs only when no raster or TIN layer carries the name.
            pLayers = pMap.Layers(pUIDn, True)
            pLayers.Reset()
            pFLayer = pLayers.Next
            Do Until pFLayer Is Nothing
                If pFLayer.Valid = True Then
                    If Not TryCast(pFLayer, IFeatureLayer) Is Nothing Then
                        If pFLayer.Name = sName Then
                            ET_GetLayerType = "FEATURE"
                            Exit Function
                        End If
                    End If
                End If
                pFLayer = pLayers.Next
            Loop
            ' NOSURFACE here means no valid layer of a checked kind carries the name.
            ET_GetLayerType = "NOSURFACE"
        Catch
            pMap = Nothing
            pLayer = Nothing
            pLayers = Nothing
            pUIDn = Nothing
            ' An error also yields NOSURFACE, so callers cannot tell a failure from an absent
            ' layer.
            ET_GetLayerType = "NOSURFACE"
        Finally
            Call ETReleaseObject(CObj(pDoc))
            Call ETReleaseObject(CObj(pMap))
        End Try
    End Function

End Module
End Namespace
