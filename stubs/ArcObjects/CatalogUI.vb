' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.CatalogUI: only the types and members that the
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

Namespace ESRI.ArcGIS.CatalogUI
    Public Class GxDialog
    End Class
    Public Class GxDialogClass
    End Class
    Public Class GxFilterBasicTypes
    End Class
    Public Class GxFilterFeatureClasses
    End Class
    Public Class GxFilterRasterDatasetsClass
    End Class
    Public Class GxFilterTINDatasets
    End Class
    Public Class GxFilterTextFiles
    End Class
    Public Class GxFilterWorkspaces
    End Class
    Public Class GxFilterdBASEFiles
    End Class
    Public Interface IGxDialog
        Property ObjectFilter(ParamArray args() As Object) As Object
        Property Title(ParamArray args() As Object) As Object
        Property DoModalSave(ParamArray args() As Object) As Object
        Property FinalLocation(ParamArray args() As Object) As Object
        Property Name(ParamArray args() As Object) As Object
        Property DoModalOpen(ParamArray args() As Object) As Object
        Property InternalCatalog(ParamArray args() As Object) As Object
        Property AllowMultiSelect(ParamArray args() As Object) As Object
    End Interface
    Public Interface ISpatialReferenceDialog2
        Property DoModalEdit(ParamArray args() As Object) As Object
    End Interface
    Public Class SpatialReferenceDialog
    End Class
End Namespace
