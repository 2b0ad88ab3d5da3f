Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace SurfaceTools
''' <summary>
''' The rest of PathSettings: the TIN building and TIN taking-apart routines the TIN tools and
''' wizards call. Each returns the new TIN or feature class, or Nothing with the reason left in its
''' last (ByRef) argument, which the callers add to their error message and log.
''' </summary>
''' <remarks>
''' Building a PolygonZ TIN goes to the core engine (ETS_Core.BuildETTin). The other routines do
''' not compute yet: each reports that it gave no result, naming itself.
''' </remarks>
Partial Module PathSettings

    ''' <summary>
    ''' The reason left in the message argument by a routine that gave no result.
    ''' </summary>
    Private Function ET_NoResult(ByVal sMember As String) As String
        Dim sMsg As String = " PathSettings." & sMember & ": no result"
        LogModule.ET_WriteLogEntry(sMsg, sMember, False)
        Return sMsg
    End Function

    ''' <summary>
    ''' Builds the PolygonZ TIN (one triangle per feature) of the features' heights in zField into
    ''' sOutput through the core engine. The sun angles are not used by the build itself.
    ''' </summary>
    Public Function fi(ByVal pFeatures As IFeatureClass, ByVal sOutput As String, ByVal zField As String, _
                       ByVal dAzimuth As Double, ByVal dZenith As Double, ByRef sMsg As String) As IFeatureClass
        Try
            If AppGlobals.CoreEngine Is Nothing Then AppGlobals.CoreEngine = New ETS40_92.ETS_Core
            Return AppGlobals.CoreEngine.BuildETTin(pFeatures, sOutput, zField, sMsg)
        Catch ex As Exception
            sMsg = " " & ex.Message
            Return Nothing
        End Try
    End Function

    Public Function Convert_Polyon_Features_To_ESRI_TIN(ByVal pPolygonZ As IFeatureClass, ByVal sOutTin As String, ByRef sMsg As String) As ITin
        sMsg = ET_NoResult("Convert_Polyon_Features_To_ESRI_TIN")
        Return Nothing
    End Function

    ''' <summary>
    ''' The wizard's form of Convert_Polyon_Features_To_ESRI_TIN: the output folder and name apart,
    ''' and no message back.
    ''' </summary>
    Public Function CreateTinFromPolygonZ(ByVal pPolygonZ As IFeatureClass, ByVal sFolder As String, ByVal sName As String) As ITin
        Dim sMsg As String = String.Empty
        Return Convert_Polyon_Features_To_ESRI_TIN(pPolygonZ, System.IO.Path.Combine(sFolder, sName), sMsg)
    End Function

    Public Function ET_Build_ESRI_TIN(ByVal pFeatures As IFeatureClass, ByVal sOutTin As String, ByVal sHeightField As String, _
                                      ByVal sZUnits As String, ByRef sMsg As String) As ITin
        sMsg = ET_NoResult("ET_Build_ESRI_TIN")
        Return Nothing
    End Function

    Public Function ET_ModifyESRITIN(ByVal sTinIn As String, ByVal pFeatures As IFeatureClass, ByVal sTinOut As String, _
                                     ByVal pGeoDataset As IGeoDataset, ByVal sZSource As String, ByVal sZUnits As String, _
                                     ByRef sMsg As String) As ITin
        sMsg = ET_NoResult("ET_ModifyESRITIN")
        Return Nothing
    End Function

    Public Function ETS_GPNodesEsriTINcls(ByVal pTin As ITin, ByVal sOutput As String, ByVal bExtract As Boolean, ByRef sMsg As String) As IFeatureClass
        sMsg = ET_NoResult("ETS_GPNodesEsriTINcls")
        Return Nothing
    End Function

    Public Function GetOneWayEdges(ByVal pTin As ITin, ByVal sOutput As String, ByVal bAttributes As Boolean, _
                                   ByVal sEdgeType As String, ByRef sMsg As String) As IFeatureClass
        sMsg = ET_NoResult("GetOneWayEdges")
        Return Nothing
    End Function

    Public Function fp(ByVal pTin As ITin, ByVal sOutput As String, ByVal bExcludeUndefined As Boolean, _
                       ByVal bExcludeTinEdge As Boolean, ByVal sFieldName As String) As IFeatureClass
        ET_NoResult("fp")
        Return Nothing
    End Function

    Public Function ET_TIN_To_Shapefile_polygons_Z(ByVal sTin As String, ByVal pSpatialReference As ISpatialReference, _
                                                   ByVal sOutput As String, ByVal dRotation As Double, ByVal dSunAltitude As Double, _
                                                   ByRef sMsg As String) As IFeatureClass
        sMsg = ET_NoResult("ET_TIN_To_Shapefile_polygons_Z")
        Return Nothing
    End Function

    Public Function ET_GP_NodesPolygonZTIN(ByVal pPolygonZ As IFeatureClass, ByVal sOutput As String, ByVal bFlipZ As Boolean, ByRef sMsg As String) As IFeatureClass
        sMsg = ET_NoResult("ET_GP_NodesPolygonZTIN")
        Return Nothing
    End Function

    Public Function FindorCreateFeatureClassPolyline(ByVal pPolygonZ As IFeatureClass, ByVal sOutput As String, ByVal bFlag As Boolean, ByRef sMsg As String) As IFeatureClass
        sMsg = ET_NoResult("FindorCreateFeatureClassPolyline")
        Return Nothing
    End Function

    Public Function ETS_PeaksAndSinksPolygonZTIN(ByVal pPolygonZ As IFeatureClass, ByVal sOutput As String, ByVal bSaveTempFiles As Boolean, _
                                                 ByVal bAddUniqueID As Boolean, ByRef sMsg As String) As IFeatureClass
        sMsg = ET_NoResult("ETS_PeaksAndSinksPolygonZTIN")
        Return Nothing
    End Function

    Public Function ET_CloseRSclassAndFeatclass(ByVal pPolygonZ As IFeatureClass, ByVal pModifiers As IFeatureClass, ByVal sOutput As String, _
                                                ByVal sDeviationField As String, ByVal dStrike As Double, ByVal dAngle As Double, _
                                                ByRef sMsg As String) As IFeatureClass
        sMsg = ET_NoResult("ET_CloseRSclassAndFeatclass")
        Return Nothing
    End Function

    ''' <summary>
    ''' The surface (an Esri TIN, or a PolygonZ TIN feature class) taken apart into its edges and
    ''' nodes; sType names the kind of output the wizard chose.
    ''' </summary>
    Public Function ET_Surface2EdgesNodes(ByVal pSurface As Object, ByVal sOutput As String, ByVal bCheckZ As Boolean, _
                                          ByVal sType As String, ByRef sMsg As String) As IFeatureClass
        sMsg = ET_NoResult("ET_Surface2EdgesNodes")
        Return Nothing
    End Function

    Public Function ET_Surface2EdgesNodes(ByVal pSurface As Object, ByVal sOutput As String, ByVal bCheckZ As Boolean, ByRef sMsg As String) As IFeatureClass
        Return ET_Surface2EdgesNodes(pSurface, sOutput, bCheckZ, String.Empty, sMsg)
    End Function

    Public Function ET_Surface2Points(ByVal pSurface As Object, ByVal sOutput As String, ByVal bCheckZ As Boolean, ByRef sMsg As String) As IFeatureClass
        sMsg = ET_NoResult("ET_Surface2Points")
        Return Nothing
    End Function

    Public Function ET_Surface2BreakLines(ByVal pSurface As Object, ByVal sOutput As String, ByVal bCheckZ As Boolean, _
                                          ByVal bSingle As Boolean, ByRef sMsg As String) As IFeatureClass
        sMsg = ET_NoResult("ET_Surface2BreakLines")
        Return Nothing
    End Function

End Module
End Namespace
