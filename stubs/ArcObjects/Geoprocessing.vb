' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Geoprocessing: only the types and members that the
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

Namespace ESRI.ArcGIS.Geoprocessing
    Public Class DEGeoDatasetTypeClass
    End Class
    Public Class DETextFileType
    End Class
    Public Class GPBoolean
    End Class
    Public Class GPBooleanClass
    End Class
    Public Class GPBooleanType
    End Class
    Public Class GPBooleanTypeClass
    End Class
    Public Class GPCodedValueDomain
    End Class
    Public Class GPCodedValueDomainClass
    End Class
    Public Class GPDouble
    End Class
    Public Class GPDoubleClass
    End Class
    Public Class GPDoubleType
    End Class
    Public Class GPDoubleTypeClass
    End Class
    Public Class GPEnvelope
    End Class
    Public Class GPEnvelopeClass
    End Class
    Public Class GPEnvelopeType
    End Class
    Public Class GPEnvelopeTypeClass
    End Class
    Public Class GPFeatureClassDomain
    End Class
    Public Class GPFeatureClassDomainClass
    End Class
    Public Class GPFeatureLayer
    End Class
    Public Class GPFeatureLayerClass
    End Class
    Public Class GPFeatureLayerType
    End Class
    Public Class GPFeatureLayerTypeClass
    End Class
    Public Class GPFieldDomain
    End Class
    Public Class GPFieldDomainClass
    End Class
    Public Class GPLong
    End Class
    Public Class GPLongType
    End Class
    Public Class GPNumericDomain
    End Class
    Public Class GPNumericDomainClass
    End Class
    Public Class GPParameter
    End Class
    Public Class GPParameterClass
    End Class
    Public Class GPRasterLayerType
    End Class
    Public Class GPRasterLayerTypeClass
    End Class
    Public Class GPSpatialReference
    End Class
    Public Class GPSpatialReferenceType
    End Class
    Public Class GPString
    End Class
    Public Class GPStringClass
    End Class
    Public Class GPStringType
    End Class
    Public Class GPStringTypeClass
    End Class
    Public Class GPTinLayerType
    End Class
    Public Class GPTinLayerTypeClass
    End Class
    Public Class GPUtilities
        Public Property InternalValidate(ParamArray args() As Object) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
        Public Property UnpackGPValue(ParamArray args() As Object) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
        Public Property Exists(ParamArray args() As Object) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
        Public Sub PackGPValue(ParamArray args() As Object)
        End Sub
        Public Property OpenDataset(ParamArray args() As Object) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
        Public Property DecodeLayer(ParamArray args() As Object) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
        Public Sub Delete(ParamArray args() As Object)
        End Sub
        Public Sub DecodeFeatureLayer(ParamArray args() As Object)
        End Sub
        Public Property DecodeDETable(ParamArray args() As Object) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
        Public Property IsDatasetType(ParamArray args() As Object) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
    End Class
    Public Class GPUtilitiesClass
        Inherits GPUtilities
        Public Property InternalValidate(ParamArray args() As Object) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
        Public Property UnpackGPValue(ParamArray args() As Object) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
        Public Property Exists(ParamArray args() As Object) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
        Public Sub PackGPValue(ParamArray args() As Object)
        End Sub
        Public Property OpenDataset(ParamArray args() As Object) As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
    End Class
    Public Interface IGPBoolean
        Property Value(ParamArray args() As Object) As Object
    End Interface
    Public Interface IGPDataset
    End Interface
    Public Interface IGPEnvelope
        Property Extent(ParamArray args() As Object) As Object
    End Interface
    Public Interface IGPEnvironmentManager
    End Interface
    Public Interface IGPFeatureClassDomain
        Sub AddType(ParamArray args() As Object)
    End Interface
    Public Interface IGPFeatureLayerType
    End Interface
    Public Interface IGPFieldDomain
        Sub AddType(ParamArray args() As Object)
    End Interface
    Public Interface IGPFunction
        ReadOnly Property ParameterInfo() As IArray
        Function Validate(ByVal paramvalues As IArray, ByVal updateValues As Boolean, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager) As ESRI.ArcGIS.Geodatabase.IGPMessages
        Sub Execute(ByVal paramvalues As IArray, ByVal trackcancel As ITrackCancel, ByVal envMgr As ESRI.ArcGIS.Geoprocessing.IGPEnvironmentManager, ByVal message As IGPMessages)
        ReadOnly Property DisplayName() As String
        ReadOnly Property FullName() As IName
        ReadOnly Property HelpContext() As Integer
        ReadOnly Property HelpFile() As String
        ReadOnly Property MetadataFile() As String
        ReadOnly Property Name() As String
        ReadOnly Property DialogCLSID() As ESRI.ArcGIS.esriSystem.UID
        Function GetRenderer(ByVal pParam As IGPParameter) As Object
        Function IsLicensed() As Boolean
    End Interface
    Public Interface IGPNumericDomain
        Property AllowEmpty(ParamArray args() As Object) As Object
        Property LowLimit(ParamArray args() As Object) As Object
        Property LowLimitInclusive(ParamArray args() As Object) As Object
        Sub SetHighLimit(ParamArray args() As Object)
    End Interface
    Public Interface IGPParameter
        Property Name(ParamArray args() As Object) As Object
        Property Value(ParamArray args() As Object) As Object
        Property DisplayName(ParamArray args() As Object) As Object
        Property Altered(ParamArray args() As Object) As Object
    End Interface
    Public Interface IGPParameter3
        Property Name(ParamArray args() As Object) As Object
    End Interface
    Public Interface IGPParameterEdit
        Property DataType(ParamArray args() As Object) As Object
        Property value(ParamArray args() As Object) As Object
        Property Direction(ParamArray args() As Object) As Object
        Property DisplayName(ParamArray args() As Object) As Object
        Property Enabled(ParamArray args() As Object) As Object
        Property Name(ParamArray args() As Object) As Object
        Property ParameterType(ParamArray args() As Object) As Object
        Property Domain(ParamArray args() As Object) As Object
        Sub AddDependency(ParamArray args() As Object)
        Property ControlCLSID(ParamArray args() As Object) As Object
    End Interface
    Public Interface IGPParameterEdit3
        Property DataType(ParamArray args() As Object) As Object
        Property Value(ParamArray args() As Object) As Object
        Property Direction(ParamArray args() As Object) As Object
        Property DisplayName(ParamArray args() As Object) As Object
        Property Name(ParamArray args() As Object) As Object
        Property Enabled(ParamArray args() As Object) As Object
        Property ParameterType(ParamArray args() As Object) As Object
        Property Domain(ParamArray args() As Object) As Object
    End Interface
    Public Interface IGPSpatialReference
        Property SpatialReference(ParamArray args() As Object) As Object
    End Interface
    Public Interface IGPUtilities
        Property InternalValidate(ParamArray args() As Object) As Object
        Property UnpackGPValue(ParamArray args() As Object) As Object
        Property Exists(ParamArray args() As Object) As Object
        Property OpenDataset(ParamArray args() As Object) As Object
        Property IsDatasetType(ParamArray args() As Object) As Object
        Sub PackGPValue(ParamArray args() As Object)
        Function DecodeFeatureLayer(ParamArray args() As Object) As Object
        Sub Delete(ParamArray args() As Object)
        Property DecodeDETable(ParamArray args() As Object) As Object
        Property DecodeLayer(ParamArray args() As Object) As Object
    End Interface
    Public Interface IGeoProcessorSettings
        Property OverwriteOutput(ParamArray args() As Object) As Object
    End Interface
    Public Enum esriGPParameterDirection
        esriGPParameterDirectionInput = 0
        esriGPParameterDirectionOutput = 1
    End Enum
    Public Enum esriGPParameterType
        esriGPParameterTypeRequired = 0
        esriGPParameterTypeOptional = 1
    End Enum
End Namespace
