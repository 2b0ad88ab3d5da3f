Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ETS40_92
''' <summary>ETS_Core: multipatches and 3D characteristics of polygons on a TIN, visibility over a TIN, and 3D polylines.</summary>
Partial Public Class ETS_Core

    Public Function PolygonToMultipatchETTin(ByVal polygons As IFeatureClass, ByVal tin As IFeatureClass, ByVal outFeatureClass As String, _
                                             ByRef msg As String) As IFeatureClass Implements _ETS_Core.PolygonToMultipatchETTin
        msg = NoResult("PolygonToMultipatchETTin")
        Return Nothing
    End Function

    Public Function PolygonToMultipatchEsriTin(ByVal polygons As IFeatureClass, ByVal tin As ITin, ByVal outFeatureClass As String, _
                                               ByRef msg As String) As IFeatureClass
        msg = NoResult("PolygonToMultipatchEsriTin")
        Return Nothing
    End Function

    Public Function MultipatchToPolygon(ByVal multipatches As IFeatureClass, ByVal outFeatureClass As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("MultipatchToPolygon")
        Return Nothing
    End Function

    Public Function Polygon3DCharsETTin(ByVal polygons As IFeatureClass, ByVal tin As IFeatureClass, ByVal outFeatureClass As String, _
                                        ByRef msg As String) As IFeatureClass
        msg = NoResult("Polygon3DCharsETTin")
        Return Nothing
    End Function

    Public Function Polygon3DCharsEsriTin(ByVal polygons As IFeatureClass, ByVal tin As ITin, ByVal outFeatureClass As String, _
                                          ByRef msg As String) As IFeatureClass
        msg = NoResult("Polygon3DCharsEsriTin")
        Return Nothing
    End Function

    Public Function VisibilityETTin(ByVal tin As IFeatureClass, ByVal observers As IFeatureClass, ByVal targets As IFeatureClass, _
                                    ByVal outFeatureClass As String, ByVal observerField As String, ByVal targetField As String, _
                                    ByVal useCurvature As Boolean, ByVal refraction As Double, ByVal radius As Double, _
                                    ByRef msg As String) As IFeatureClass
        msg = NoResult("VisibilityETTin")
        Return Nothing
    End Function

    Public Function VisibilityEsriTin(ByVal tin As ITin, ByVal observers As IFeatureClass, ByVal targets As IFeatureClass, _
                                      ByVal outFeatureClass As String, ByVal observerField As String, ByVal targetField As String, _
                                      ByVal useCurvature As Boolean, ByVal refraction As Double, ByVal radius As Double, _
                                      ByRef msg As String) As IFeatureClass
        msg = NoResult("VisibilityEsriTin")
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

End Class
End Namespace
