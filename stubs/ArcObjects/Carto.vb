' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Carto: only the types and members that the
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

Namespace ESRI.ArcGIS.Carto
    Public Class GroupElementClass
    End Class
    Public Interface IElement
        Property Geometry(ParamArray args() As Object) As Object
        Sub QueryBounds(ParamArray args() As Object)
    End Interface
    Public Interface IElementProperties
        Property Name(ParamArray args() As Object) As Object
    End Interface
    Public Interface IElementProperties2
        Property CustomProperty(ParamArray args() As Object) As Object
        Property Name(ParamArray args() As Object) As Object
    End Interface
    Public Interface IEnumElement
        Sub Reset(ParamArray args() As Object)
        Property [Next](ParamArray args() As Object) As Object
    End Interface
    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass(ParamArray args() As Object) As Object
        Property DataSourceType(ParamArray args() As Object) As Object
    End Interface
    Public Interface IFeatureSelection
        Property SelectionSet(ParamArray args() As Object) As Object
    End Interface
    Public Interface IFillShapeElement
        Property Symbol(ParamArray args() As Object) As Object
    End Interface
    Public Interface IGraphicsContainer
        Sub Reset(ParamArray args() As Object)
        Property [Next](ParamArray args() As Object) As Object
        Property LocateElements(ParamArray args() As Object) As Object
        Sub AddElement(ParamArray args() As Object)
        Property FindFrame(ParamArray args() As Object) As Object
        Sub DeleteElement(ParamArray args() As Object)
    End Interface
    Public Interface IGraphicsContainerSelect
        Sub UnselectAllElements(ParamArray args() As Object)
        Sub SelectElement(ParamArray args() As Object)
        Property ElementSelectionCount(ParamArray args() As Object) As Object
        Property SelectionBounds(ParamArray args() As Object) As Object
        Property SelectedElement(ParamArray args() As Object) As Object
    End Interface
    Public Interface IGroupElement
        Sub AddElement(ParamArray args() As Object)
    End Interface
    Public Interface ILineElement
        Property Symbol(ParamArray args() As Object) As Object
    End Interface
    Public Interface IMapFrame
        Property MapScale(ParamArray args() As Object) As Object
    End Interface
    Public Interface IMarkerElement
        Property Symbol(ParamArray args() As Object) As Object
    End Interface
    Public Interface IPage
        Property Units(ParamArray args() As Object) As Object
    End Interface
    Public Interface IRasterClassifyColorRampRenderer
        Property ClassCount(ParamArray args() As Object) As Object
        Property Symbol(ParamArray args() As Object) As Object
        Property Break(ParamArray args() As Object) As Object
        Property Label(ParamArray args() As Object) As Object
    End Interface
    Public Interface IRasterLayer
        Inherits ILayer
        Property Raster(ParamArray args() As Object) As Object
        Sub CreateFromDataset(ParamArray args() As Object)
        Property FilePath(ParamArray args() As Object) As Object
        Property Renderer(ParamArray args() As Object) As Object
    End Interface
    Public Interface IRasterRenderer
        Property Raster(ParamArray args() As Object) As Object
        Sub Update(ParamArray args() As Object)
    End Interface
    Public Interface ITextElement
        Property Symbol(ParamArray args() As Object) As Object
        Property [Text](ParamArray args() As Object) As Object
    End Interface
    Public Interface ITinLayer
        Inherits ILayer
        Property Dataset(ParamArray args() As Object) As Object
    End Interface
    Public Interface ITinLayer2
        Property Dataset(ParamArray args() As Object) As Object
    End Interface
    Public Class LineElementClass
    End Class
    Public Class MarkerElementClass
    End Class
    Public Class PolygonElementClass
    End Class
    Public Class RasterClassifyColorRampRenderer
    End Class
    Public Class TextElementClass
    End Class
End Namespace
