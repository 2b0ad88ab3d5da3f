' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Geometry: only the types and members that the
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

Namespace ESRI.ArcGIS.Geometry
    Public Interface IGeographicCoordinateSystem
        Property CoordinateUnit(ParamArray args() As Object) As Object
        Property Datum(ParamArray args() As Object) As Object
        Property Name(ParamArray args() As Object) As Object
    End Interface
    Public Interface IGeometryCollection
        Property GeometryCount(ParamArray args() As Object) As Object
        Sub AddGeometry(ParamArray args() As Object)
        Property Geometry(ParamArray args() As Object) As Object
    End Interface
    Public Interface ILinearUnit
        Property MetersPerUnit(ParamArray args() As Object) As Object
    End Interface
    Public Interface IPnt
        Property X(ParamArray args() As Object) As Object
        Property Y(ParamArray args() As Object) As Object
        Sub SetCoords(ParamArray args() As Object)
    End Interface
    Public Interface IPointCollection
        Sub AddPoint(ParamArray args() As Object)
        Property Point(ParamArray args() As Object) As Object
        Property PointCount(ParamArray args() As Object) As Object
    End Interface
    Public Interface IPolygon
        Property SpatialReference(ParamArray args() As Object) As Object
        Sub Project(ParamArray args() As Object)
        Property Envelope(ParamArray args() As Object) As Object
    End Interface
    Public Interface IPolyline
        Property Length(ParamArray args() As Object) As Object
        Property SpatialReference(ParamArray args() As Object) As Object
        Property FromPoint(ParamArray args() As Object) As Object
        Property ToPoint(ParamArray args() As Object) As Object
        Sub Project(ParamArray args() As Object)
        Sub QueryPoint(ParamArray args() As Object)
        Property Envelope(ParamArray args() As Object) As Object
    End Interface
    Public Interface IProjectedCoordinateSystem
        Property CoordinateUnit(ParamArray args() As Object) As Object
        Property GeographicCoordinateSystem(ParamArray args() As Object) As Object
    End Interface
    Public Interface IRing
        Sub Close(ParamArray args() As Object)
        Property IsExterior(ParamArray args() As Object) As Object
        Sub ReverseOrientation(ParamArray args() As Object)
    End Interface
    Public Interface ISegmentCollection
        Sub SetRectangle(ParamArray args() As Object)
    End Interface
    Public Interface ISpatialReference
        Property FactoryCode(ParamArray args() As Object) As Object
    End Interface
    Public Interface ISpatialReference2
    End Interface
    Public Interface ITopologicalOperator2
        Property Boundary(ParamArray args() As Object) As Object
    End Interface
    Public Interface ITopologicalOperator3
        Property Boundary(ParamArray args() As Object) As Object
    End Interface
    Public Interface IUnit
        Property Name(ParamArray args() As Object) As Object
    End Interface
    Public Interface IUnknownCoordinateSystem
    End Interface
    Public Interface IZAware
        Property ZAware(ParamArray args() As Object) As Object
    End Interface
    Public Class Polygon
    End Class
    Public Class PolygonClass
    End Class
    Public Class Polyline
        Public Property FromPoint(ParamArray args() As Object) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
        Public Property ToPoint(ParamArray args() As Object) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
    End Class
    Public Class PolylineClass
    End Class
    Public Class Ring
    End Class
    Public Class UnknownCoordinateSystem
    End Class
    Public Class UnknownCoordinateSystemClass
    End Class
    Public Enum esriSegmentExtension
        esriNoExtension = 0
    End Enum
End Namespace
