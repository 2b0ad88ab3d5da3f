Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ETS40_92
''' <summary>ETS_Core: distances, directions, costs and allocations from source features, and Voronoi zones.</summary>
Partial Public Class ETS_Core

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

    Public Function CostDistanceSource(ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                       ByVal costField As String, ByVal cellSize As Double, ByVal maxDistance As Double, _
                                       ByRef msg As String) As IRasterDataset2
        msg = NoResult("CostDistanceSource")
        Return Nothing
    End Function

    Public Function CostDistanceRaster(ByVal costRaster As IRaster, ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, _
                                       ByVal format As String, ByVal maxDistance As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("CostDistanceRaster")
        Return Nothing
    End Function

    Public Function CostAllocationSource(ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                         ByVal idField As String, ByVal costField As String, ByVal cellSize As Double, _
                                         ByVal maxDistance As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("CostAllocationSource")
        Return Nothing
    End Function

    Public Function CostAllocationRaster(ByVal costRaster As IRaster, ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, _
                                         ByVal format As String, ByVal idField As String, ByVal maxDistance As Double, _
                                         ByRef msg As String) As IRasterDataset2
        msg = NoResult("CostAllocationRaster")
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

End Class
End Namespace
