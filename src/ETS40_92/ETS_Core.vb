Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ETS40_92
''' <summary>
''' The engine library: the computing methods that the geoprocessing tools and the wizards call
''' through AppGlobals.CoreEngine. Raster outputs take (inputs, path, name, format, options, msg)
''' where path, name and format are the three parts RasterHelpers.ETG_IsValidRasterName splits an
''' output name into; feature outputs take (inputs, output name, options, msg). Every member
''' returns Nothing (False for the volume figures) when it produces no result, and then leaves
''' the reason in msg, which the callers append to their error message and log entry.
''' </summary>
''' <remarks>
''' No member computes yet: each one reports that it gave no result. The computing is added
''' member by member.
''' </remarks>
Public Class ETS_Core
    Implements _ETS_Core

    ''' <summary>
    ''' The text a member leaves in msg when it gives no result; it names the member, so the
    ''' caller's message tells which call failed.
    ''' </summary>
    Private Shared Function NoResult(ByVal member As String) As String
        Return " ETS_Core." & member & ": no result"
    End Function

#Region "Raster surface analysis"

    Public Function SlopeRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                ByVal degrees As Boolean, ByRef msg As String) As IRasterDataset2
        msg = NoResult("SlopeRaster")
        Return Nothing
    End Function

    Public Function AspectRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                 ByRef msg As String) As IRasterDataset2
        msg = NoResult("AspectRaster")
        Return Nothing
    End Function

    Public Function HillshadeRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                    ByVal azimuth As Double, ByVal altitude As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("HillshadeRaster")
        Return Nothing
    End Function

    Public Function PlanCurvature(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                  ByRef msg As String) As IRasterDataset2
        msg = NoResult("PlanCurvature")
        Return Nothing
    End Function

    Public Function ProfileCurvature(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                     ByRef msg As String) As IRasterDataset2
        msg = NoResult("ProfileCurvature")
        Return Nothing
    End Function

    Public Function GeneralCurvature(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                     ByRef msg As String) As IRasterDataset2
        msg = NoResult("GeneralCurvature")
        Return Nothing
    End Function

    Public Function InvertRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                 ByRef msg As String) As IRasterDataset2 Implements _ETS_Core.InvertRaster
        msg = NoResult("InvertRaster")
        Return Nothing
    End Function

    Public Function SmoothRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                 ByVal smoothOption As String, ByRef msg As String) As IRasterDataset2
        msg = NoResult("SmoothRaster")
        Return Nothing
    End Function

    Public Function CleanBoundaries(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                    ByRef msg As String) As IRasterDataset2
        msg = NoResult("CleanBoundaries")
        Return Nothing
    End Function

    Public Function FocalStatistics(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                    ByVal statistic As String, ByVal sortOrder As String, ByVal windowSize As Short, _
                                    ByRef msg As String) As IRasterDataset2
        msg = NoResult("FocalStatistics")
        Return Nothing
    End Function

    Public Function VolumeOfRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                   ByVal volumeOption As String, ByVal buffer As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("VolumeOfRaster")
        Return Nothing
    End Function

    Public Function CutFillRaster(ByVal polygons As IFeatureClass, ByVal raster As IRaster, ByVal path As String, ByVal name As String, _
                                  ByVal format As String, ByVal heightField As String, ByRef msg As String) As IRasterDataset2
        msg = NoResult("CutFillRaster")
        Return Nothing
    End Function

    Public Function ViewshedRaster(ByVal observers As IFeatureClass, ByVal surface As IRaster, ByVal path As String, ByVal name As String, _
                                   ByVal format As String, ByVal offsetField As String, ByVal offset As Double, _
                                   ByVal useCurvature As Boolean, ByVal refraction As Double, ByVal earthDiameter As Double, _
                                   ByVal maxDistance As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("ViewshedRaster")
        Return Nothing
    End Function

#End Region

#Region "Raster creation, distance and allocation"

    Public Function CreateConstantRaster(ByVal path As String, ByVal name As String, ByVal format As String, ByVal extent As IEnvelope, _
                                         ByVal spatialReference As ISpatialReference, ByVal pixelType As String, _
                                         ByVal constant As Double, ByVal cellSize As Single, ByRef msg As String) As IRasterDataset2 _
                                         Implements _ETS_Core.CreateConstantRaster
        msg = NoResult("CreateConstantRaster")
        Return Nothing
    End Function

    Public Function CreateRandomRaster(ByVal path As String, ByVal name As String, ByVal format As String, ByVal extent As IEnvelope, _
                                       ByVal spatialReference As ISpatialReference, ByVal distance As Double, _
                                       ByVal pointCount As Integer, ByVal fixedPointCount As Integer, ByRef msg As String) As IRasterDataset2
        msg = NoResult("CreateRandomRaster")
        Return Nothing
    End Function

    Public Function FeaturesToRaster(ByVal features As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                     ByVal heightField As String, ByVal cellSize As Double, ByVal valueField As String, _
                                     ByVal templateRaster As IRaster, ByRef msg As String) As IRasterDataset2
        msg = NoResult("FeaturesToRaster")
        Return Nothing
    End Function

    Public Function ContoursToRaster(ByVal contours As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                     ByVal heightField As String, ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2 _
                                     Implements _ETS_Core.ContoursToRaster
        msg = NoResult("ContoursToRaster")
        Return Nothing
    End Function

    Public Function IDW(ByVal points As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                        ByVal zField As String, ByVal power As Double, ByVal searchRadius As Double, ByVal maxPoints As Short, _
                        ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("IDW")
        Return Nothing
    End Function

    Public Function Density(ByVal points As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                            ByVal populationField As String, ByVal cellSize As Double, ByVal radius As Double, _
                            ByVal areaScale As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("Density")
        Return Nothing
    End Function

    Public Function EUCDistance(ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("EUCDistance")
        Return Nothing
    End Function

    Public Function EUCDirection(ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                 ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2 Implements _ETS_Core.EUCDirection
        msg = NoResult("EUCDirection")
        Return Nothing
    End Function

    Public Function Voronoi(ByVal points As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                            ByVal valueField As String, ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("Voronoi")
        Return Nothing
    End Function

    Public Function WeightedVoronoi(ByVal points As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                    ByVal nameField As String, ByVal weightField As String, ByVal minRadius As Double, _
                                    ByVal distortion As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("WeightedVoronoi")
        Return Nothing
    End Function

    Public Function CostDistanceSource(ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                       ByVal costField As String, ByVal cellSize As Double, ByVal maxDistance As Double, _
                                       ByRef msg As String) As IRasterDataset2
        msg = NoResult("CostDistanceSource")
        Return Nothing
    End Function

    Public Function CostAllocationSource(ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                         ByVal idField As String, ByVal costField As String, ByVal cellSize As Double, _
                                         ByVal maxDistance As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("CostAllocationSource")
        Return Nothing
    End Function

    Public Function CostDistanceRaster(ByVal costRaster As IRaster, ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, _
                                       ByVal format As String, ByVal maxDistance As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("CostDistanceRaster")
        Return Nothing
    End Function

    Public Function CostAllocationRaster(ByVal costRaster As IRaster, ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, _
                                         ByVal format As String, ByVal idField As String, ByVal maxDistance As Double, _
                                         ByRef msg As String) As IRasterDataset2
        msg = NoResult("CostAllocationRaster")
        Return Nothing
    End Function

#End Region

#Region "Raster clip and erase"

    Public Function ClipRasterWithEnvelope(ByVal raster As IRaster, ByVal envelope As IEnvelope, ByVal path As String, ByVal name As String, _
                                           ByVal format As String, ByRef msg As String) As IRasterDataset2 _
                                           Implements _ETS_Core.ClipRasterWithEnvelope
        msg = NoResult("ClipRasterWithEnvelope")
        Return Nothing
    End Function

    Public Function ClipRasterWithFeatures(ByVal raster As IRaster, ByVal polygons As IFeatureClass, ByVal path As String, ByVal name As String, _
                                           ByVal format As String, ByRef msg As String) As IRasterDataset2
        msg = NoResult("ClipRasterWithFeatures")
        Return Nothing
    End Function

    Public Function EraseRasterWithFeatures(ByVal raster As IRaster, ByVal polygons As IFeatureClass, ByVal path As String, ByVal name As String, _
                                            ByVal format As String, ByRef msg As String) As IRasterDataset2
        msg = NoResult("EraseRasterWithFeatures")
        Return Nothing
    End Function

#End Region

#Region "Raster to features"

    Public Function InterpolateContoursRaster(ByVal raster As IRaster, ByVal outFeatureClass As String, ByVal interval As Double, _
                                              ByVal baseContour As Double, ByVal mode As Short, ByVal smooth As Boolean, _
                                              ByRef msg As String) As IFeatureClass
        msg = NoResult("InterpolateContoursRaster")
        Return Nothing
    End Function

    Public Function FeaturesTo3DRaster(ByVal features As IFeatureClass, ByVal surface As IRaster, ByVal outFeatureClass As String, _
                                       ByVal sampleDistance As Double, ByRef msg As String) As IFeatureClass
        msg = NoResult("FeaturesTo3DRaster")
        Return Nothing
    End Function

    Public Function PointStatistics(ByVal points As IFeatureClass, ByVal surface As IRaster, ByVal outFeatureClass As String, _
                                    ByVal field As String, ByVal classCount As Short, ByVal classBreaks As String, _
                                    ByRef msg As String) As IFeatureClass
        msg = NoResult("PointStatistics")
        Return Nothing
    End Function

    Public Function ZonalStatistics(ByVal zones As IFeatureClass, ByVal values As IRaster, ByVal outFeatureClass As String, _
                                    ByVal statistics As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("ZonalStatistics")
        Return Nothing
    End Function

#End Region

#Region "Esri TIN"

    Public Function EsriTIN2Raster(ByVal tin As ITin, ByVal path As String, ByVal name As String, ByVal format As String, _
                                   ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("EsriTIN2Raster")
        Return Nothing
    End Function

    Public Function SlopeFromEsriTin(ByVal tin As ITin, ByVal outFeatureClass As String, ByVal classBreaks As Object, _
                                     ByVal zInMeters As Boolean, ByRef msg As String) As IFeatureClass
        msg = NoResult("SlopeFromEsriTin")
        Return Nothing
    End Function

    Public Function AspectFromEsriTin(ByVal tin As ITin, ByVal outFeatureClass As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("AspectFromEsriTin")
        Return Nothing
    End Function

    Public Function InterpolateContoursEsriTin(ByVal tin As ITin, ByVal outFeatureClass As String, ByVal interval As Double, _
                                               ByVal baseContour As Double, ByVal mode As Short, ByVal smooth As Boolean, _
                                               ByRef msg As String) As IFeatureClass
        msg = NoResult("InterpolateContoursEsriTin")
        Return Nothing
    End Function

    Public Function FeaturesTo3DEsriTin(ByVal features As IFeatureClass, ByVal tin As ITin, ByVal outFeatureClass As String, _
                                        ByVal useZ As Boolean, ByRef msg As String) As IFeatureClass
        msg = NoResult("FeaturesTo3DEsriTin")
        Return Nothing
    End Function

    Public Function VolumeOfEsriTin(ByVal tin As ITin, ByVal level As Double, ByRef minZ As Double, ByRef maxZ As Double, _
                                    ByRef volume As Double, ByRef surfaceArea As Double, ByRef msg As String) As Boolean _
                                    Implements _ETS_Core.VolumeOfEsriTin
        minZ = 0 : maxZ = 0 : volume = 0 : surfaceArea = 0
        msg = NoResult("VolumeOfEsriTin")
        Return False
    End Function

    Public Function VolumeOfPolygonsEsriTin(ByVal polygons As IFeatureClass, ByVal tin As ITin, ByVal outFeatureClass As String, _
                                            ByVal level As Double, ByVal levelField As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("VolumeOfPolygonsEsriTin")
        Return Nothing
    End Function

    Public Function CutFillEsriTin(ByVal polygons As IFeatureClass, ByVal tin As ITin, ByVal outFeatureClass As String, _
                                   ByVal level As Double, ByVal levelField As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("CutFillEsriTin")
        Return Nothing
    End Function

    Public Function PolygonToMultipatchEsriTin(ByVal polygons As IFeatureClass, ByVal tin As ITin, ByVal outFeatureClass As String, _
                                               ByRef msg As String) As IFeatureClass
        msg = NoResult("PolygonToMultipatchEsriTin")
        Return Nothing
    End Function

    Public Function Polygon3DCharsEsriTin(ByVal polygons As IFeatureClass, ByVal tin As ITin, ByVal outFeatureClass As String, _
                                          ByRef msg As String) As IFeatureClass
        msg = NoResult("Polygon3DCharsEsriTin")
        Return Nothing
    End Function

    Public Function VisibilityEsriTin(ByVal tin As ITin, ByVal observers As IFeatureClass, ByVal targets As IFeatureClass, _
                                      ByVal outFeatureClass As String, ByVal observerField As String, ByVal targetField As String, _
                                      ByVal useCurvature As Boolean, ByVal refraction As Double, ByVal radius As Double, _
                                      ByRef msg As String) As IFeatureClass
        msg = NoResult("VisibilityEsriTin")
        Return Nothing
    End Function

#End Region

#Region "PolygonZ TIN (one triangle per PolygonZ feature)"

    Public Function BuildETTin(ByVal features As IFeatureClass, ByVal outFeatureClass As String, ByVal heightField As String, _
                               ByRef msg As String) As IFeatureClass
        msg = NoResult("BuildETTin")
        Return Nothing
    End Function

    Public Function SlopeFromETTin(ByVal tin As IFeatureClass, ByVal outFeatureClass As String, ByVal classBreaks As Object, _
                                   ByVal degrees As Boolean, ByRef msg As String) As IFeatureClass
        msg = NoResult("SlopeFromETTin")
        Return Nothing
    End Function

    Public Function InterpolateContoursETTin(ByVal tin As IFeatureClass, ByVal outFeatureClass As String, ByVal interval As Double, _
                                             ByVal baseContour As Double, ByVal mode As Short, ByVal smooth As Boolean, _
                                             ByRef msg As String) As IFeatureClass
        msg = NoResult("InterpolateContoursETTin")
        Return Nothing
    End Function

    Public Function FeaturesTo3DETTin(ByVal features As IFeatureClass, ByVal tin As IFeatureClass, ByVal outFeatureClass As String, _
                                      ByVal useZ As Boolean, ByRef msg As String) As IFeatureClass
        msg = NoResult("FeaturesTo3DETTin")
        Return Nothing
    End Function

    Public Function VolumeOfETTin(ByVal tin As IFeatureClass, ByVal level As Double, ByRef minZ As Double, ByRef maxZ As Double, _
                                  ByRef volume As Double, ByRef surfaceArea As Double, ByRef msg As String) As Boolean
        minZ = 0 : maxZ = 0 : volume = 0 : surfaceArea = 0
        msg = NoResult("VolumeOfETTin")
        Return False
    End Function

    Public Function VolumeOfPolygonsETTin(ByVal polygons As IFeatureClass, ByVal tin As IFeatureClass, ByVal outFeatureClass As String, _
                                          ByVal level As Double, ByVal levelField As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("VolumeOfPolygonsETTin")
        Return Nothing
    End Function

    Public Function CutFillETTin(ByVal polygons As IFeatureClass, ByVal tin As IFeatureClass, ByVal outFeatureClass As String, _
                                 ByVal level As Double, ByVal levelField As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("CutFillETTin")
        Return Nothing
    End Function

    Public Function PolygonToMultipatchETTin(ByVal polygons As IFeatureClass, ByVal tin As IFeatureClass, ByVal outFeatureClass As String, _
                                             ByRef msg As String) As IFeatureClass Implements _ETS_Core.PolygonToMultipatchETTin
        msg = NoResult("PolygonToMultipatchETTin")
        Return Nothing
    End Function

    Public Function Polygon3DCharsETTin(ByVal polygons As IFeatureClass, ByVal tin As IFeatureClass, ByVal outFeatureClass As String, _
                                        ByRef msg As String) As IFeatureClass
        msg = NoResult("Polygon3DCharsETTin")
        Return Nothing
    End Function

    Public Function VisibilityETTin(ByVal tin As IFeatureClass, ByVal observers As IFeatureClass, ByVal targets As IFeatureClass, _
                                    ByVal outFeatureClass As String, ByVal observerField As String, ByVal targetField As String, _
                                    ByVal useCurvature As Boolean, ByVal refraction As Double, ByVal radius As Double, _
                                    ByRef msg As String) As IFeatureClass
        msg = NoResult("VisibilityETTin")
        Return Nothing
    End Function

#End Region

#Region "3D features"

    Public Function MultipatchToPolygon(ByVal multipatches As IFeatureClass, ByVal outFeatureClass As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("MultipatchToPolygon")
        Return Nothing
    End Function

    Public Function OffsetZ(ByVal features As IFeatureClass, ByVal outFeatureClass As String, ByVal offset As Double, _
                            ByRef msg As String) As IFeatureClass
        msg = NoResult("OffsetZ")
        Return Nothing
    End Function

    Public Function MultiplyZ(ByVal features As IFeatureClass, ByVal outFeatureClass As String, ByVal factor As Double, _
                              ByRef msg As String) As IFeatureClass
        msg = NoResult("MultiplyZ")
        Return Nothing
    End Function

    Public Function PolylineZCharacteristics(ByVal polylines As IFeatureClass, ByVal flag As Boolean, ByVal outFeatureClass As String, _
                                             ByVal lowPointsA As Integer, ByVal lowPointsB As Integer, _
                                             ByVal thresholdDistance As Double, ByRef msg As String) As IFeatureClass
        msg = NoResult("PolylineZCharacteristics")
        Return Nothing
    End Function

    Public Function SplitPolylinesZBySlope(ByVal polylines As IFeatureClass, ByVal outFeatureClass As String, ByVal upSlopeCount As Integer, _
                                           ByVal downSlopeCount As Integer, ByVal minDownSlope As Double, ByVal frame As Boolean, _
                                           ByVal outPointFeatureClass As String, ByRef pointFeatures As IFeatureClass, _
                                           ByRef msg As String) As IFeatureClass
        pointFeatures = Nothing
        msg = NoResult("SplitPolylinesZBySlope")
        Return Nothing
    End Function

#End Region

End Class

''' <summary>ETS_Core under its COM class name.</summary>
Public Class ETS_CoreClass : Inherits ETS_Core : End Class

''' <summary>
''' ETS_Core's COM interface: the members callers reach through a cast to _ETS_Core.
''' </summary>
Public Interface _ETS_Core
    Function InvertRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, ByRef msg As String) As IRasterDataset2
    Function CreateConstantRaster(ByVal path As String, ByVal name As String, ByVal format As String, ByVal extent As IEnvelope, ByVal spatialReference As ISpatialReference, ByVal pixelType As String, ByVal constant As Double, ByVal cellSize As Single, ByRef msg As String) As IRasterDataset2
    Function ContoursToRaster(ByVal contours As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, ByVal heightField As String, ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2
    Function EUCDirection(ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2
    Function ClipRasterWithEnvelope(ByVal raster As IRaster, ByVal envelope As IEnvelope, ByVal path As String, ByVal name As String, ByVal format As String, ByRef msg As String) As IRasterDataset2
    Function VolumeOfEsriTin(ByVal tin As ITin, ByVal level As Double, ByRef minZ As Double, ByRef maxZ As Double, ByRef volume As Double, ByRef surfaceArea As Double, ByRef msg As String) As Boolean
    Function PolygonToMultipatchETTin(ByVal polygons As IFeatureClass, ByVal tin As IFeatureClass, ByVal outFeatureClass As String, ByRef msg As String) As IFeatureClass
End Interface
End Namespace
