Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ETS40_92
''' <summary>ETS_Core: the PolygonZ TIN (one triangle per PolygonZ feature) and contours of either TIN.</summary>
Partial Public Class ETS_Core

    Public Function BuildETTin(ByVal features As IFeatureClass, ByVal outFeatureClass As String, ByVal heightField As String, _
                               ByRef msg As String) As IFeatureClass
        msg = NoResult("BuildETTin")
        Return Nothing
    End Function

    Public Function InterpolateContoursETTin(ByVal tin As IFeatureClass, ByVal outFeatureClass As String, ByVal interval As Double, _
                                             ByVal baseContour As Double, ByVal mode As Short, ByVal smooth As Boolean, _
                                             ByRef msg As String) As IFeatureClass
        msg = NoResult("InterpolateContoursETTin")
        Return Nothing
    End Function

    Public Function InterpolateContoursEsriTin(ByVal tin As ITin, ByVal outFeatureClass As String, ByVal interval As Double, _
                                               ByVal baseContour As Double, ByVal mode As Short, ByVal smooth As Boolean, _
                                               ByRef msg As String) As IFeatureClass
        msg = NoResult("InterpolateContoursEsriTin")
        Return Nothing
    End Function

End Class
End Namespace
