Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ETS40_92
''' <summary>ETS_Core: slopes, aspects and volumes of either TIN, and 3D features from a TIN or by changing their Z.</summary>
Partial Public Class ETS_Core

    Public Function SlopeFromEsriTin(ByVal tin As ITin, ByVal outFeatureClass As String, ByVal classBreaks As Object, _
                                     ByVal zInMeters As Boolean, ByRef msg As String) As IFeatureClass
        msg = NoResult("SlopeFromEsriTin")
        Return Nothing
    End Function

    Public Function AspectFromEsriTin(ByVal tin As ITin, ByVal outFeatureClass As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("AspectFromEsriTin")
        Return Nothing
    End Function

    Public Function SlopeFromETTin(ByVal tin As IFeatureClass, ByVal outFeatureClass As String, ByVal classBreaks As Object, _
                                   ByVal degrees As Boolean, ByRef msg As String) As IFeatureClass
        msg = NoResult("SlopeFromETTin")
        Return Nothing
    End Function

    Public Function VolumeOfEsriTin(ByVal tin As ITin, ByVal level As Double, ByRef minZ As Double, ByRef maxZ As Double, _
                                    ByRef volume As Double, ByRef surfaceArea As Double, ByRef msg As String) As Boolean _
                                    Implements _ETS_Core.VolumeOfEsriTin
        minZ = 0 : maxZ = 0 : volume = 0 : surfaceArea = 0
        msg = NoResult("VolumeOfEsriTin")
        Return False
    End Function

    Public Function VolumeOfETTin(ByVal tin As IFeatureClass, ByVal level As Double, ByRef minZ As Double, ByRef maxZ As Double, _
                                  ByRef volume As Double, ByRef surfaceArea As Double, ByRef msg As String) As Boolean
        minZ = 0 : maxZ = 0 : volume = 0 : surfaceArea = 0
        msg = NoResult("VolumeOfETTin")
        Return False
    End Function

    Public Function VolumeOfPolygonsEsriTin(ByVal polygons As IFeatureClass, ByVal tin As ITin, ByVal outFeatureClass As String, _
                                            ByVal level As Double, ByVal levelField As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("VolumeOfPolygonsEsriTin")
        Return Nothing
    End Function

    Public Function VolumeOfPolygonsETTin(ByVal polygons As IFeatureClass, ByVal tin As IFeatureClass, ByVal outFeatureClass As String, _
                                          ByVal level As Double, ByVal levelField As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("VolumeOfPolygonsETTin")
        Return Nothing
    End Function

    Public Function CutFillEsriTin(ByVal polygons As IFeatureClass, ByVal tin As ITin, ByVal outFeatureClass As String, _
                                   ByVal level As Double, ByVal levelField As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("CutFillEsriTin")
        Return Nothing
    End Function

    Public Function CutFillETTin(ByVal polygons As IFeatureClass, ByVal tin As IFeatureClass, ByVal outFeatureClass As String, _
                                 ByVal level As Double, ByVal levelField As String, ByRef msg As String) As IFeatureClass
        msg = NoResult("CutFillETTin")
        Return Nothing
    End Function

    Public Function FeaturesTo3DEsriTin(ByVal features As IFeatureClass, ByVal tin As ITin, ByVal outFeatureClass As String, _
                                        ByVal useZ As Boolean, ByRef msg As String) As IFeatureClass
        msg = NoResult("FeaturesTo3DEsriTin")
        Return Nothing
    End Function

    Public Function FeaturesTo3DETTin(ByVal features As IFeatureClass, ByVal tin As IFeatureClass, ByVal outFeatureClass As String, _
                                      ByVal useZ As Boolean, ByRef msg As String) As IFeatureClass
        msg = NoResult("FeaturesTo3DETTin")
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

End Class
End Namespace
