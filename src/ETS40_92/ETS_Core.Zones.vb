Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ETS40_92
''' <summary>ETS_Core: rasters cut by polygons, and statistics of a raster by zones and at points.</summary>
Partial Public Class ETS_Core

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

    Public Function CutFillRaster(ByVal polygons As IFeatureClass, ByVal raster As IRaster, ByVal path As String, ByVal name As String, _
                                  ByVal format As String, ByVal heightField As String, ByRef msg As String) As IRasterDataset2
        msg = NoResult("CutFillRaster")
        Return Nothing
    End Function

    Public Function ZonalStatistics(ByVal zones As IFeatureClass, ByVal values As IRaster, ByVal outFeatureClass As String, _
                                    ByVal statistics As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("ZonalStatistics")
        Return Nothing
    End Function

    Public Function PointStatistics(ByVal points As IFeatureClass, ByVal surface As IRaster, ByVal outFeatureClass As String, _
                                    ByVal field As String, ByVal classCount As Short, ByVal classBreaks As String, _
                                    ByRef msg As String) As IFeatureClass
        msg = NoResult("PointStatistics")
        Return Nothing
    End Function

End Class
End Namespace
