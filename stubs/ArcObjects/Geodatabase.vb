' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Geodatabase: only the types and members that the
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

Namespace ESRI.ArcGIS.Geodatabase
    Public Class DEFeatureClass
    End Class
    Public Class DEFeatureClassClass
    End Class
    Public Class DEFeatureClassType
    End Class
    Public Class DEFeatureClassTypeClass
    End Class
    Public Class DEFile
    End Class
    Public Class DEFileClass
    End Class
    Public Class DEFileType
    End Class
    Public Class DEFileTypeClass
    End Class
    Public Class DEGeoDatasetType
    End Class
    Public Class DELayer
    End Class
    Public Class DETextFile
    End Class
    Public Class DEUtilities
    End Class
    Public Class DEUtilitiesClass
    End Class
    Public Class Field
    End Class
    Public Class FieldChecker
    End Class
    Public Class FieldClass
    End Class
    Public Class FieldType
    End Class
    Public Class FieldTypeClass
    End Class
    Public Class Fields
    End Class
    Public Class FieldsClass
    End Class
    Public Class GPMessages
    End Class
    Public Class GPMessagesClass
    End Class
    Public Interface IDEFeatureClass
        Property ShapeType(ParamArray args() As Object) As Object
    End Interface
    Public Interface IDEGeoDataset
        Property Extent(ParamArray args() As Object) As Object
        Property SpatialReference(ParamArray args() As Object) As Object
    End Interface
    Public Interface IDETable
        Property Fields(ParamArray args() As Object) As Object
    End Interface
    Public Interface IDETin
    End Interface
    Public Interface IDEUtilities
    End Interface
    Public Interface IDEWorkspace
    End Interface
    Public Interface IDataElement
    End Interface
    Public Interface IDataset
        Property Workspace(ParamArray args() As Object) As Object
        Property BrowseName(ParamArray args() As Object) As Object
        Property CanDelete(ParamArray args() As Object) As Object
        Sub Delete(ParamArray args() As Object)
        Property Name(ParamArray args() As Object) As Object
    End Interface
    Public Interface IDatasetName
        Property Name(ParamArray args() As Object) As Object
    End Interface
    Public Interface IEnumDatasetName
        Property [Next](ParamArray args() As Object) As Object
    End Interface
    Public Interface IFeature
        Property ShapeCopy(ParamArray args() As Object) As Object
        Property Shape(ParamArray args() As Object) As Object
    End Interface
    Public Interface IFeatureBuffer
        Property Shape(ParamArray args() As Object) As Object
        Property Value(ParamArray args() As Object) As Object
    End Interface
    Public Interface IFeatureClass
        Property Insert(ParamArray args() As Object) As Object
        Property CreateFeatureBuffer(ParamArray args() As Object) As Object
        Property Fields(ParamArray args() As Object) As Object
        Property ShapeType(ParamArray args() As Object) As Object
        Property FindField(ParamArray args() As Object) As Object
        Property FeatureCount(ParamArray args() As Object) As Object
        Property ShapeFieldName(ParamArray args() As Object) As Object
        Property Search(ParamArray args() As Object) As Object
        Property FeatureType(ParamArray args() As Object) As Object
    End Interface
    Public Interface IFeatureCursor
        Function InsertFeature(ParamArray args() As Object) As Object
        Property NextFeature(ParamArray args() As Object) As Object
    End Interface
    Public Interface IFeatureWorkspace
    End Interface
    Public Interface IFeatureWorkspaceManage
        Property CanDelete(ParamArray args() As Object) As Object
        Sub DeleteByName(ParamArray args() As Object)
    End Interface
    Public Interface IField
        Property [Type](ParamArray args() As Object) As Object
        Property Name(ParamArray args() As Object) As Object
        Property GeometryDef(ParamArray args() As Object) As Object
    End Interface
    Public Interface IFieldChecker
        Property ValidateWorkspace(ParamArray args() As Object) As Object
        Property ValidateTableName(ParamArray args() As Object) As Object
    End Interface
    Public Interface IFieldEdit
        Property Name_2(ParamArray args() As Object) As Object
        Property Type_2(ParamArray args() As Object) As Object
        Property Name(ParamArray args() As Object) As Object
        Property [Type](ParamArray args() As Object) As Object
    End Interface
    Public Interface IFields
        Property FieldCount(ParamArray args() As Object) As Object
        Property Field(ParamArray args() As Object) As Object
        Property FindField(ParamArray args() As Object) As Object
    End Interface
    Public Interface IFieldsEdit
        Property FindField(ParamArray args() As Object) As Object
        Sub AddField(ParamArray args() As Object)
    End Interface
    Public Interface IGPCodedValueDomain
        Sub AddStringCode(ParamArray args() As Object)
    End Interface
    Public Interface IGPDataType
    End Interface
    Public Interface IGPDomain
    End Interface
    Public Interface IGPMessage
    End Interface
    Public Interface IGPMessages
        Property GetMessage(ParamArray args() As Object) As Object
        Sub ReplaceError(ParamArray args() As Object)
        Sub AddError(ParamArray args() As Object)
        Sub AddWarning(ParamArray args() As Object)
        Sub ReplaceWarning(ParamArray args() As Object)
    End Interface
    Public Interface IGPType
    End Interface
    Public Interface IGPValue
        Property IsEmpty(ParamArray args() As Object) As Object
        Property GetAsText(ParamArray args() As Object) As Object
        Function SetAsText(ParamArray args() As Object) As Object
        Property DataType(ParamArray args() As Object) As Object
    End Interface
    Public Interface IGPVariable
    End Interface
    Public Interface IGeometryDef
        Property HasZ(ParamArray args() As Object) As Object
        Property HasM(ParamArray args() As Object) As Object
    End Interface
    Public Interface IInvalidArea
        Property Display(ParamArray args() As Object) As Object
        Sub Add(ParamArray args() As Object)
        Sub Invalidate(ParamArray args() As Object)
    End Interface
    Public Interface IPixelBlock
        Property GetVal(ParamArray args() As Object) As Object
    End Interface
    Public Interface IPixelBlock3
        Property PixelData(ParamArray args() As Object) As Object
        Property PixelDataByRef(ParamArray args() As Object) As Object
    End Interface
    Public Interface IQueryAttributes
        Property Application(ParamArray args() As Object) As Object
        Property Layer(ParamArray args() As Object) As Object
        Property SelectFeaturesInLayerOnOK(ParamArray args() As Object) As Object
        Sub DoModal(ParamArray args() As Object)
        Property QueryFilter(ParamArray args() As Object) As Object
    End Interface
    Public Interface IQueryFilter
    End Interface
    Public Interface IQueryFilter2
    End Interface
    Public Interface IRaster
        Property CreatePixelBlock(ParamArray args() As Object) As Object
        Sub Read(ParamArray args() As Object)
    End Interface
    Public Interface IRasterBand
        Property Statistics(ParamArray args() As Object) As Object
        Sub ComputeStatsAndHist(ParamArray args() As Object)
    End Interface
    Public Interface IRasterBandCollection
        Property Item(ParamArray args() As Object) As Object
        Property Count(ParamArray args() As Object) As Object
    End Interface
    Public Interface IRasterDataset
    End Interface
    Public Interface IRasterDataset2
        Property CreateFullRaster(ParamArray args() As Object) As Object
    End Interface
    Public Interface IRasterProps
        Property NoDataValue(ParamArray args() As Object) As Object
        Property PixelType(ParamArray args() As Object) As Object
        Property Width(ParamArray args() As Object) As Object
        Property Height(ParamArray args() As Object) As Object
        Property SpatialReference(ParamArray args() As Object) As Object
        Property Extent(ParamArray args() As Object) As Object
        Property MeanCellSize(ParamArray args() As Object) As Object
    End Interface
    Public Interface IRasterStatistics
        Sub Recalculate(ParamArray args() As Object)
        Property Minimum(ParamArray args() As Object) As Object
        Property Maximum(ParamArray args() As Object) As Object
    End Interface
    Public Interface IRasterWorkspace
        Property OpenRasterDataset(ParamArray args() As Object) As Object
    End Interface
    Public Interface IRasterWorkspace2
        Property CreateRasterDataset(ParamArray args() As Object) As Object
    End Interface
    Public Interface IRawPixels
        Property AcquireCache(ParamArray args() As Object) As Object
        Property CreatePixelBlock(ParamArray args() As Object) As Object
        Sub Write(ParamArray args() As Object)
        Sub ReturnCache(ParamArray args() As Object)
    End Interface
    Public Interface ISpatialFilter
        Property GeometryField(ParamArray args() As Object) As Object
        Property OutputSpatialReference(ParamArray args() As Object) As Object
        Property SpatialRel(ParamArray args() As Object) As Object
        Property Geometry(ParamArray args() As Object) As Object
    End Interface
    Public Interface IStandaloneTable
    End Interface
    Public Interface IStandaloneTableCollection
        Property StandaloneTableCount(ParamArray args() As Object) As Object
        Property StandaloneTable(ParamArray args() As Object) As Object
    End Interface
    Public Interface ITin
    End Interface
    Public Interface ITinWorkspace
        Property IsTin(ParamArray args() As Object) As Object
    End Interface
    Public Interface IWorkspace
        Property PathName(ParamArray args() As Object) As Object
        Property DatasetNames(ParamArray args() As Object) As Object
    End Interface
    Public Interface IWorkspace2
        Property NameExists(ParamArray args() As Object) As Object
    End Interface
    Public Interface IWorkspaceFactory
        Property OpenFromFile(ParamArray args() As Object) As Object
        Property Open(ParamArray args() As Object) As Object
    End Interface
    Public Interface IWorkspaceFactory2
        Property OpenFromFile(ParamArray args() As Object) As Object
    End Interface
    Public Interface IWorkspaceName
        Property ConnectionProperties(ParamArray args() As Object) As Object
        Property WorkspaceFactoryProgID(ParamArray args() As Object) As Object
        Property WorkspaceFactory(ParamArray args() As Object) As Object
    End Interface
    Public Class InvalidArea
    End Class
    Public Class InvalidAreaClass
    End Class
    Public Class Pnt
    End Class
    Public Class QueryAttributes
    End Class
    Public Class SpatialFilter
    End Class
    Public Class WorkspaceName
    End Class
    Public Enum esriDatasetType
        esriDTFeatureClass = 0
        esriDTAny = 1
    End Enum
    Public Enum esriFeatureType
        esriFTAnnotation = 0
    End Enum
    Public Enum esriFieldType
        esriFieldTypeString = 0
        esriFieldTypeSmallInteger = 1
        esriFieldTypeInteger = 2
        esriFieldTypeSingle = 3
        esriFieldTypeDouble = 4
        esriFieldTypeGeometry = 5
        esriFieldTypeDate = 6
    End Enum
    Public Enum esriGPMessageType
        esriGPMessageTypeError = 0
    End Enum
    Public Enum esriGPRasterBandType
        esriGPRasterBandTypeGeneric = 0
    End Enum
    Public Enum esriMessageType
        esriMessageTypeError = 0
    End Enum
    Public Enum esriSpatialRelEnum
        esriSpatialRelIntersects = 0
        esriSpatialRelTouches = 1
        esriSpatialRelOverlaps = 2
        esriSpatialRelCrosses = 3
        esriSpatialRelWithin = 4
        esriSpatialRelContains = 5
    End Enum
    Public Enum rstPixelType
        PT_USHORT = 0
        PT_SHORT = 1
        PT_LONG = 2
        PT_ULONG = 3
        PT_FLOAT = 4
        PT_DOUBLE = 5
        PT_U1 = 6
        PT_U2 = 7
        PT_U4 = 8
        PT_UCHAR = 9
        PT_CHAR = 10
    End Enum
End Namespace
