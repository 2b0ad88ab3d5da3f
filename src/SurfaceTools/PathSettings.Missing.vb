Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace SurfaceTools
''' <summary>
''' The rest of PathSettings: the TIN building and TIN taking-apart routines the TIN tools and
''' wizards call. Each returns the new TIN or feature class, or Nothing with the reason left in its
''' last (ByRef) argument, which the callers add to their error message and log.
''' </summary>
''' <remarks>
''' The Esri TIN routines are here; the PolygonZ TIN routines, and those taking either surface
''' apart, are in PathSettings.PolygonZ.vb. A routine that does not compute yet reports that it
''' gave no result, naming itself.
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

End Module
End Namespace
