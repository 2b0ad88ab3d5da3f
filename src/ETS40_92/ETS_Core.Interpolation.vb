Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ETS40_92
''' <summary>ETS_Core: surfaces from features (interpolation, density, rasterising, contours) and what a surface gives back to features (contours, heights, visibility).</summary>
Partial Public Class ETS_Core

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

    Public Function InterpolateContoursRaster(ByVal raster As IRaster, ByVal outFeatureClass As String, ByVal interval As Double, _
                                              ByVal baseContour As Double, ByVal mode As Short, ByVal smooth As Boolean, _
                                              ByRef msg As String) As IFeatureClass
        msg = NoResult("InterpolateContoursRaster")
        Return Nothing
    End Function

    Public Function ViewshedRaster(ByVal observers As IFeatureClass, ByVal surface As IRaster, ByVal path As String, ByVal name As String, _
                                   ByVal format As String, ByVal offsetField As String, ByVal offset As Double, _
                                   ByVal useCurvature As Boolean, ByVal refraction As Double, ByVal earthDiameter As Double, _
                                   ByVal maxDistance As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("ViewshedRaster")
        Return Nothing
    End Function

    Public Function FeaturesTo3DRaster(ByVal features As IFeatureClass, ByVal surface As IRaster, ByVal outFeatureClass As String, _
                                       ByVal sampleDistance As Double, ByRef msg As String) As IFeatureClass
        msg = NoResult("FeaturesTo3DRaster")
        Return Nothing
    End Function

End Class
End Namespace
