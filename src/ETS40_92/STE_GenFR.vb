Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase

Namespace ETS40_92
''' <summary>
''' The licence form. One instance is shared through AppGlobals.GenerationForm; the tools and
''' wizards ask it IsLicensed before they run.
''' </summary>
''' <remarks>
''' There is no licence on this machine and nothing here installs one: IsLicensed always refuses,
''' whatever key, setting, date or start came before.
''' </remarks>
Public Class STE_GenFR
    Inherits System.Windows.Forms.Form
    Implements _STE_GenFR

    ''' <summary>
    ''' Reports whether a licence is in force. SN and Authorize receive the licence's serial number
    ''' and authorization; with no licence both come back empty and the result is False.
    ''' </summary>
    Public Function IsLicensed(ByRef SN As String, ByRef Authorize As String) As Boolean Implements _STE_GenFR.IsLicensed
        SN = String.Empty
        Authorize = String.Empty
        Return False
    End Function

    ''' <summary>
    ''' Releases a floating licence held by this session. None is ever held, so nothing is
    ''' released and the result is False.
    ''' </summary>
    Public Function ETFReleaseLicense() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Takes the geoprocessing tool names for the form. True when names were given.
    ''' </summary>
    Public Function ET_GPNames(ByVal names As Object) As Boolean
        Return names IsNot Nothing
    End Function

    ''' <summary>
    ''' Ends the writing of a raster dataset built by pixel blocks. The dataset needs no further
    ''' step here; True when there is a dataset.
    ''' </summary>
    Public Function ETS_Finalize2(ByVal rasterDataset As IRasterDataset2) As Boolean
        Return rasterDataset IsNot Nothing
    End Function

    ''' <summary>
    ''' Creates the feature class a profile is exported to: fullName is the output (a shapefile in an
    ''' existing folder), geometryType "Point" (PointZ features with a Station field) or "Polyline"
    ''' (PolylineZ features), for heights within zMin..zMax. The shapefile keeps no Z domain, so the
    ''' range and the application only describe the export. Nothing, with the reason in the log,
    ''' when the class exists already or can't be made.
    ''' </summary>
    Public Function PE_CreateExportFClass(ByVal fullName As String, ByVal geometryType As String, ByVal zMin As Double, _
                                          ByVal zMax As Double, ByVal application As ESRI.ArcGIS.Framework.IApplication) As IFeatureClass
        Dim msg As String = String.Empty
        Dim fc As IFeatureClass
        If String.Equals(geometryType, "Point", StringComparison.OrdinalIgnoreCase) Then
            fc = ETS_Core.NewFeatureClass(fullName, ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint, True, msg, "Station", esriFieldType.esriFieldTypeDouble)
        Else
            fc = ETS_Core.NewFeatureClass(fullName, ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline, True, msg)
        End If
        If fc Is Nothing Then SurfaceTools.LogModule.ET_WriteLogEntry(msg, "PE_CreateExportFClass", False)
        Return fc
    End Function

End Class

''' <summary>STE_GenFR under its COM class name.</summary>
Public Class STE_GenFRClass : Inherits STE_GenFR : End Class

''' <summary>STE_GenFR's COM interface: the members callers reach through a cast to _STE_GenFR.</summary>
Public Interface _STE_GenFR
    Function IsLicensed(ByRef SN As String, ByRef Authorize As String) As Boolean
End Interface
End Namespace
