Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace SurfaceTools
''' <summary>
''' PathSettings: the PolygonZ TIN routines (one triangle per PolygonZ feature) the TIN tools and
''' wizards call, and those taking a surface (an Esri TIN or a PolygonZ TIN) apart. Each returns the
''' new feature class, or Nothing with the reason left in its last (ByRef) argument.
''' </summary>
Partial Module PathSettings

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
