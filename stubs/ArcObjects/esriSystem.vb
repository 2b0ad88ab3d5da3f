' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.esriSystem: only the types and members that the
' project calls, written from its callers (see the README).

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.esriSystem
    Public Class Array
    End Class
    Public Class ArrayClass
    End Class
    Public Class CancelTracker
    End Class
    Public Interface IArray
        Sub Add(ParamArray args() As Object)
        Property Count(ParamArray args() As Object) As Object
        Property Element(ParamArray args() As Object) As Object
    End Interface
    Public Interface IClone
        Property Clone(ParamArray args() As Object) As Object
    End Interface
    Public Interface IName
    End Interface
    Public Interface IProgressDialog2
        Property CancelEnabled(ParamArray args() As Object) As Object
        Property Description(ParamArray args() As Object) As Object
        Property Title(ParamArray args() As Object) As Object
        Property Animation(ParamArray args() As Object) As Object
        Sub HideDialog(ParamArray args() As Object)
    End Interface
    Public Interface IProgressDialogFactory
        Property Create(ParamArray args() As Object) As Object
    End Interface
    Public Interface IPropertySet
        Sub SetProperty(ParamArray args() As Object)
    End Interface
    Public Interface IStepProgressor
        Property MinRange(ParamArray args() As Object) As Object
        Property MaxRange(ParamArray args() As Object) As Object
        Property StepValue(ParamArray args() As Object) As Object
        Property Message(ParamArray args() As Object) As Object
        Sub [Step](ParamArray args() As Object)
        Property Position(ParamArray args() As Object) As Object
    End Interface
    Public Interface ITrackCancel
        Property CheckTime(ParamArray args() As Object) As Object
        Property [Continue](ParamArray args() As Object) As Object
    End Interface
    Public Interface IUnitConverter
        Property ConvertUnits(ParamArray args() As Object) As Object
    End Interface
    Public Class ProgressDialogFactory
    End Class
    Public Class PropertySet
    End Class
    Public Class UnitConverterClass
    End Class
    Public Enum esriProgressAnimationTypes
        esriProgressSpiral = 0
    End Enum
    Public Enum esriUnits
        esriPoints = 0
        esriMeters = 1
    End Enum
End Namespace
