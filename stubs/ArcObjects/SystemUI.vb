' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.SystemUI: only the types and members that the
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

Namespace ESRI.ArcGIS.SystemUI
    Public Interface ICompletionNotify
    End Interface
    Public Interface IToolControl
        ReadOnly Property hWnd() As Integer
        Function OnDrop(ByVal barType As ESRI.ArcGIS.SystemUI.esriCmdBarType) As Boolean
        Sub OnFocus(ByVal complete As ESRI.ArcGIS.SystemUI.ICompletionNotify)
    End Interface
    Public Enum esriCmdBarType
        esriCmdBarTypeToolbar = 0
    End Enum
End Namespace
