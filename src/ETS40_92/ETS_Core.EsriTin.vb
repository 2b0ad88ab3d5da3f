Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ETS40_92
''' <summary>ETS_Core: the Esri TIN as a raster.</summary>
Partial Public Class ETS_Core

    Public Function EsriTIN2Raster(ByVal tin As ITin, ByVal path As String, ByVal name As String, ByVal format As String, _
                                   ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2
        msg = NoResult("EsriTIN2Raster")
        Return Nothing
    End Function

End Class
End Namespace
