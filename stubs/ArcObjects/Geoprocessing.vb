' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Geoprocessing: only the types and members that the
' project calls, written from its callers (see the README). The tool interface, the parameters, the
' simple values (string, numbers, boolean, envelope, spatial reference, layers) with their data types,
' the domains, the environment manager and the utilities that validate values and find the data they
' name. A layer value names a layer the framework was given (AddInternalLayer) or a path on disk.
Imports System.Globalization
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geoprocessing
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

    Public Enum esriGPParameterDirection
        esriGPParameterDirectionInput = 0
        esriGPParameterDirectionOutput = 1
    End Enum
    Public Enum esriGPParameterType
        esriGPParameterTypeRequired = 0
        esriGPParameterTypeOptional = 1
    End Enum

    Public Interface IGPParameter
        ReadOnly Property Name As String
        ReadOnly Property DisplayName As String
        ReadOnly Property DataType As IGPDataType
        ReadOnly Property Value As IGPValue
        ReadOnly Property Direction As esriGPParameterDirection
        ReadOnly Property ParameterType As esriGPParameterType
        ReadOnly Property Domain As IGPDomain
        ReadOnly Property Enabled As Boolean
        ReadOnly Property Altered As Boolean
        ReadOnly Property HasBeenValidated As Boolean
    End Interface
    Public Interface IGPParameter3
        Inherits IGPParameter
    End Interface
    Public Interface IGPParameterEdit
        Property Name As String
        Property DisplayName As String
        Property DataType As IGPDataType
        Property Value As IGPValue
        Property Direction As esriGPParameterDirection
        Property ParameterType As esriGPParameterType
        Property Domain As IGPDomain
        Property Enabled As Boolean
        Property Altered As Boolean
        WriteOnly Property HasBeenValidated As Boolean
        Property ControlCLSID As UID
        Sub AddDependency(name As String)
    End Interface
    Public Interface IGPParameterEdit3
        Inherits IGPParameterEdit
    End Interface
    ''' <summary>
    ''' A tool parameter: its definition (from ParameterInfo) and, in the array handed to Validate and
    ''' Execute, its value. Altered tells that the user set the value; Validate clears none of it.
    ''' </summary>
    Public Class GPParameter
        Implements IGPParameter3, IGPParameterEdit3
        Public Property Name As String = "" Implements IGPParameter.Name, IGPParameterEdit.Name
        Public Property DisplayName As String = "" Implements IGPParameter.DisplayName, IGPParameterEdit.DisplayName
        Public Property DataType As IGPDataType Implements IGPParameter.DataType, IGPParameterEdit.DataType
        Public Property Value As IGPValue Implements IGPParameter.Value, IGPParameterEdit.Value
        Public Property Direction As esriGPParameterDirection Implements IGPParameter.Direction, IGPParameterEdit.Direction
        Public Property ParameterType As esriGPParameterType Implements IGPParameter.ParameterType, IGPParameterEdit.ParameterType
        Public Property Domain As IGPDomain Implements IGPParameter.Domain, IGPParameterEdit.Domain
        Public Property Enabled As Boolean = True Implements IGPParameter.Enabled, IGPParameterEdit.Enabled
        Public Property Altered As Boolean Implements IGPParameter.Altered, IGPParameterEdit.Altered
        Public Property HasBeenValidated As Boolean Implements IGPParameter.HasBeenValidated, IGPParameterEdit.HasBeenValidated
        Public Property ControlCLSID As UID Implements IGPParameterEdit.ControlCLSID
        ''' <summary>Names of the parameters this one depends on (a field on its table's parameter).</summary>
        Public ReadOnly Property Dependencies As New List(Of String)
        Public Sub AddDependency(name As String) Implements IGPParameterEdit.AddDependency
            Dependencies.Add(name)
        End Sub
    End Class
    Public Class GPParameterClass
        Inherits GPParameter
    End Class

    ' ---- simple values and their types ----

    Public Class GPString
        Inherits GPTextValue
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPStringType()
            End Get
        End Property
    End Class
    Public Class GPStringClass
        Inherits GPString
    End Class
    Public Class GPStringType
        Inherits GPDataTypeBase
        Public Sub New()
            MyBase.New("String", Function() New GPString())
        End Sub
    End Class
    Public Class GPStringTypeClass
        Inherits GPStringType
    End Class

    ''' <summary>A number: empty, or a value parsed from text in the current culture (or invariant).</summary>
    Public MustInherit Class GPNumberValue
        Inherits GPValueBase
        Protected m_value As Double?
        Protected Overridable Function Accepts(d As Double) As Boolean
            Return True
        End Function
        Public Overrides Function GetAsText() As String
            Return If(m_value.HasValue, m_value.Value.ToString("R", CultureInfo.CurrentCulture), "")
        End Function
        Public Overrides Function SetAsText(text As String) As IGPMessage
            text = If(text, "").Trim()
            If text = "" Then m_value = Nothing : Return Ok()
            Dim d As Double
            If (Double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, d) OrElse
                Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, d)) AndAlso Accepts(d) Then
                m_value = d
                Return Ok()
            End If
            Return New GPMessage(esriGPMessageType.esriGPMessageTypeError, 0, text & " is not a valid " & DataType.DisplayName & " value.")
        End Function
        Public Overrides Sub Empty()
            m_value = Nothing
        End Sub
    End Class
    Public Class GPDouble
        Inherits GPNumberValue
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPDoubleType()
            End Get
        End Property
    End Class
    Public Class GPDoubleClass
        Inherits GPDouble
    End Class
    Public Class GPDoubleType
        Inherits GPDataTypeBase
        Public Sub New()
            MyBase.New("Double", Function() New GPDouble())
        End Sub
    End Class
    Public Class GPDoubleTypeClass
        Inherits GPDoubleType
    End Class
    Public Class GPLong
        Inherits GPNumberValue
        Protected Overrides Function Accepts(d As Double) As Boolean
            Return d = Math.Floor(d) AndAlso d >= Integer.MinValue AndAlso d <= Integer.MaxValue
        End Function
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPLongType()
            End Get
        End Property
    End Class
    Public Class GPLongType
        Inherits GPDataTypeBase
        Public Sub New()
            MyBase.New("Long", Function() New GPLong())
        End Sub
    End Class

    Public Interface IGPBoolean
        Property Value As Boolean
    End Interface
    ''' <summary>True or False; its text is "true" or "false" and it is never empty.</summary>
    Public Class GPBoolean
        Inherits GPValueBase
        Implements IGPBoolean
        Public Property Value As Boolean Implements IGPBoolean.Value
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPBooleanType()
            End Get
        End Property
        Public Overrides Function GetAsText() As String
            Return If(Value, "true", "false")
        End Function
        Public Overrides Function SetAsText(text As String) As IGPMessage
            Select Case If(text, "").Trim().ToLowerInvariant()
                Case "true", "1", "yes" : Value = True
                Case "false", "0", "no", "" : Value = False
                Case Else : Return New GPMessage(esriGPMessageType.esriGPMessageTypeError, 0, text & " is not a valid Boolean value.")
            End Select
            Return Ok()
        End Function
        Public Overrides Sub Empty()
            Value = False
        End Sub
    End Class
    Public Class GPBooleanClass
        Inherits GPBoolean
    End Class
    Public Class GPBooleanType
        Inherits GPDataTypeBase
        Public Sub New()
            MyBase.New("Boolean", Function() New GPBoolean())
        End Sub
    End Class
    Public Class GPBooleanTypeClass
        Inherits GPBooleanType
    End Class

    Public Interface IGPEnvelope
        Property Extent As IEnvelope
    End Interface
    ''' <summary>An extent; its text is "XMin YMin XMax YMax".</summary>
    Public Class GPEnvelope
        Inherits GPValueBase
        Implements IGPEnvelope
        Public Property Extent As IEnvelope Implements IGPEnvelope.Extent
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPEnvelopeType()
            End Get
        End Property
        Public Overrides Function IsEmpty() As Boolean
            Return Extent Is Nothing OrElse Extent.IsEmpty
        End Function
        Public Overrides Function GetAsText() As String
            If IsEmpty() Then Return ""
            Dim c = CultureInfo.CurrentCulture
            Return String.Join(" ", {Extent.XMin, Extent.YMin, Extent.XMax, Extent.YMax}.Select(Function(d) d.ToString("R", c)))
        End Function
        Public Overrides Function SetAsText(text As String) As IGPMessage
            Dim parts As String() = If(text, "").Split(New Char() {" "c, ";"c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length = 0 Then Extent = Nothing : Return Ok()
            Dim d(3) As Double
            For i As Integer = 0 To 3
                If parts.Length <> 4 OrElse Not (Double.TryParse(parts(i), NumberStyles.Float, CultureInfo.CurrentCulture, d(i)) OrElse
                    Double.TryParse(parts(i), NumberStyles.Float, CultureInfo.InvariantCulture, d(i))) Then
                    Return New GPMessage(esriGPMessageType.esriGPMessageTypeError, 0, text & " is not a valid Envelope value.")
                End If
            Next
            Dim e As New Envelope()
            e.PutCoords(d(0), d(1), d(2), d(3))
            Extent = e
            Return Ok()
        End Function
        Public Overrides Sub Empty()
            Extent = Nothing
        End Sub
    End Class
    Public Class GPEnvelopeClass
        Inherits GPEnvelope
    End Class
    Public Class GPEnvelopeType
        Inherits GPDataTypeBase
        Public Sub New()
            MyBase.New("Envelope", Function() New GPEnvelope())
        End Sub
    End Class
    Public Class GPEnvelopeTypeClass
        Inherits GPEnvelopeType
    End Class

    Public Interface IGPSpatialReference
        Property SpatialReference As ISpatialReference
    End Interface
    ''' <summary>A spatial reference; its text names it.</summary>
    Public Class GPSpatialReference
        Inherits GPTextValue
        Implements IGPSpatialReference
        Public Property SpatialReference As ISpatialReference Implements IGPSpatialReference.SpatialReference
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPSpatialReferenceType()
            End Get
        End Property
        Public Overrides Function IsEmpty() As Boolean
            Return SpatialReference Is Nothing AndAlso m_text = ""
        End Function
    End Class
    Public Class GPSpatialReferenceType
        Inherits GPDataTypeBase
        Public Sub New()
            MyBase.New("Spatial Reference", Function() New GPSpatialReference())
        End Sub
    End Class

    ''' <summary>A layer value: its text is the name of a layer the framework knows, or a path.</summary>
    Public MustInherit Class GPLayerValue
        Inherits GPTextValue
    End Class
    Public Class GPFeatureLayer
        Inherits GPLayerValue
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPFeatureLayerType()
            End Get
        End Property
    End Class
    Public Class GPFeatureLayerClass
        Inherits GPFeatureLayer
    End Class
    Public Class GPRasterLayer
        Inherits GPLayerValue
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPRasterLayerType()
            End Get
        End Property
    End Class
    Public Class GPTinLayer
        Inherits GPLayerValue
        Public Overrides ReadOnly Property DataType As IGPDataType
            Get
                Return New GPTinLayerType()
            End Get
        End Property
    End Class
    ''' <summary>A layer type makes a layer value from a layer's name, or the dataset's value from a path.</summary>
    Public MustInherit Class GPLayerTypeBase
        Inherits GPDataTypeBase
        Private ReadOnly m_layerValue As Type
        Protected Sub New(name As String, layerValue As Type)
            MyBase.New(name, Function() CType(Activator.CreateInstance(layerValue), IGPValue))
            m_layerValue = layerValue
        End Sub
        Public Overrides Function CreateValue(text As String) As IGPValue
            Return GPUtilities.ValueForText(text, m_layerValue)
        End Function
    End Class
    Public Interface IGPFeatureLayerType
    End Interface
    Public Class GPFeatureLayerType
        Inherits GPLayerTypeBase
        Implements IGPFeatureLayerType
        Public Sub New()
            MyBase.New("Feature Layer", GetType(GPFeatureLayer))
        End Sub
    End Class
    Public Class GPFeatureLayerTypeClass
        Inherits GPFeatureLayerType
    End Class
    Public Class GPRasterLayerType
        Inherits GPLayerTypeBase
        Public Sub New()
            MyBase.New("Raster Layer", GetType(GPRasterLayer))
        End Sub
    End Class
    Public Class GPRasterLayerTypeClass
        Inherits GPRasterLayerType
    End Class
    Public Class GPTinLayerType
        Inherits GPLayerTypeBase
        Public Sub New()
            MyBase.New("Tin Layer", GetType(GPTinLayer))
        End Sub
    End Class
    Public Class GPTinLayerTypeClass
        Inherits GPTinLayerType
    End Class

    Public Class DETextFileType
        Inherits GPDataTypeBase
        Public Sub New()
            MyBase.New("Text File", Function() New DETextFile())
        End Sub
    End Class
    Public Class DEGeoDatasetTypeClass
        Inherits DEGeoDatasetType
    End Class
    Public Interface IGPDataset
    End Interface

    ' ---- domains ----

    ''' <summary>What every domain shares: the message a member gets, and the one an outsider gets.</summary>
    Public MustInherit Class GPDomainBase
        Implements IGPDomain
        Public MustOverride Function MemberOf(value As IGPValue) As IGPMessage Implements IGPDomain.MemberOf
        Protected Shared Function Result(ok As Boolean, value As IGPValue) As IGPMessage
            If ok Then Return New GPMessage()
            Return New GPMessage(esriGPMessageType.esriGPMessageTypeError, 0, value.GetAsText() & " is not a valid value.")
        End Function
    End Class
    ''' <summary>A list of codes (values) with their names; a value is a member when its text is a code.</summary>
    Public Class GPCodedValueDomain
        Inherits GPDomainBase
        Implements IGPCodedValueDomain
        Private ReadOnly m_values As New List(Of IGPValue)
        Private ReadOnly m_names As New List(Of String)
        Public Sub AddStringCode(value As String, name As String) Implements IGPCodedValueDomain.AddStringCode
            Dim v As New GPString()
            v.SetAsText(value)
            AddCode(v, name)
        End Sub
        Public Sub AddCode(value As IGPValue, name As String) Implements IGPCodedValueDomain.AddCode
            m_values.Add(value) : m_names.Add(name)
        End Sub
        Public ReadOnly Property CodeCount As Integer Implements IGPCodedValueDomain.CodeCount
            Get
                Return m_values.Count
            End Get
        End Property
        Public ReadOnly Property Name(index As Integer) As String Implements IGPCodedValueDomain.Name
            Get
                Return m_names(index)
            End Get
        End Property
        Public ReadOnly Property Value(index As Integer) As IGPValue Implements IGPCodedValueDomain.Value
            Get
                Return m_values(index)
            End Get
        End Property
        Public Overrides Function MemberOf(value As IGPValue) As IGPMessage
            Dim t As String = value.GetAsText()
            Return Result(m_values.Any(Function(v) String.Equals(v.GetAsText(), t, StringComparison.OrdinalIgnoreCase)), value)
        End Function
    End Class
    Public Class GPCodedValueDomainClass
        Inherits GPCodedValueDomain
    End Class

    Public Interface IGPNumericDomain
        Property AllowEmpty As Boolean
        Property LowLimit As Double
        Property LowLimitInclusive As Boolean
        Sub SetHighLimit(allowHighLimit As Boolean, highLimit As Double)
    End Interface
    ''' <summary>A range of numbers: from LowLimit (inclusive or not), up to the high limit when set.</summary>
    Public Class GPNumericDomain
        Inherits GPDomainBase
        Implements IGPNumericDomain
        Private m_hasHigh As Boolean
        Private m_high As Double
        Public Property AllowEmpty As Boolean Implements IGPNumericDomain.AllowEmpty
        Public Property LowLimit As Double = Double.NegativeInfinity Implements IGPNumericDomain.LowLimit
        Public Property LowLimitInclusive As Boolean = True Implements IGPNumericDomain.LowLimitInclusive
        Public Sub SetHighLimit(allowHighLimit As Boolean, highLimit As Double) Implements IGPNumericDomain.SetHighLimit
            m_hasHigh = allowHighLimit : m_high = highLimit
        End Sub
        Public Overrides Function MemberOf(value As IGPValue) As IGPMessage
            If value.IsEmpty() Then Return Result(AllowEmpty, value)
            Dim d As Double
            If Not Double.TryParse(value.GetAsText(), NumberStyles.Float, CultureInfo.CurrentCulture, d) Then Return Result(False, value)
            Dim ok As Boolean = If(LowLimitInclusive, d >= LowLimit, d > LowLimit) AndAlso (Not m_hasHigh OrElse d <= m_high)
            Return Result(ok, value)
        End Function
    End Class
    Public Class GPNumericDomainClass
        Inherits GPNumericDomain
    End Class

    Public Interface IGPFeatureClassDomain
        Sub AddType(geometryType As esriGeometryType)
    End Interface
    ''' <summary>Feature classes of the given geometry types; one whose type can't be read passes.</summary>
    Public Class GPFeatureClassDomain
        Inherits GPDomainBase
        Implements IGPFeatureClassDomain
        Private ReadOnly m_types As New List(Of esriGeometryType)
        Public Sub AddType(geometryType As esriGeometryType) Implements IGPFeatureClassDomain.AddType
            m_types.Add(geometryType)
        End Sub
        Public Overrides Function MemberOf(value As IGPValue) As IGPMessage
            Dim fc As IDEFeatureClass = TryCast(New GPUtilities().DecodeDETable(value), IDEFeatureClass)
            If fc Is Nothing OrElse fc.ShapeType = esriGeometryType.esriGeometryAny OrElse m_types.Count = 0 Then Return Result(True, value)
            Return Result(m_types.Contains(fc.ShapeType), value)
        End Function
    End Class
    Public Class GPFeatureClassDomainClass
        Inherits GPFeatureClassDomain
    End Class

    Public Interface IGPFieldDomain
        Sub AddType(fieldType As esriFieldType)
    End Interface
    ''' <summary>Fields of the given types; a field whose type is not known yet passes.</summary>
    Public Class GPFieldDomain
        Inherits GPDomainBase
        Implements IGPFieldDomain
        Private ReadOnly m_types As New List(Of esriFieldType)
        Public Sub AddType(fieldType As esriFieldType) Implements IGPFieldDomain.AddType
            m_types.Add(fieldType)
        End Sub
        Public Overrides Function MemberOf(value As IGPValue) As IGPMessage
            Dim f As Field = TryCast(value, Field)
            If f Is Nothing OrElse Not f.TypeKnown OrElse m_types.Count = 0 Then Return Result(True, value)
            Return Result(m_types.Contains(f.Type), value)
        End Function
    End Class
    Public Class GPFieldDomainClass
        Inherits GPFieldDomain
    End Class

    ' ---- environment ----

    Public Interface IGPEnvironmentManager
    End Interface
    Public Interface IGeoProcessorSettings
        Property OverwriteOutput As Boolean
    End Interface
    ''' <summary>The environment a tool runs in: here only whether outputs may be overwritten.</summary>
    Public Class GPEnvironmentManager
        Implements IGPEnvironmentManager, IGeoProcessorSettings
        Public Property OverwriteOutput As Boolean Implements IGeoProcessorSettings.OverwriteOutput
    End Class

    ' ---- utilities ----

    Public Interface IGPUtilities
        Function InternalValidate(pParameters As IArray, pParamValues As IArray, updateValues As Boolean, honorDerivedFlag As Boolean, pEnvMgr As IGPEnvironmentManager) As IGPMessages
        Function UnpackGPValue(value As Object) As IGPValue
        Sub PackGPValue(value As IGPValue, param As IGPParameter)
        Function Exists(value As IGPValue) As Boolean
        Function IsDatasetType(value As IGPValue) As Boolean
        Function OpenDataset(value As IGPValue) As Object
        Function DecodeLayer(value As IGPValue) As ILayer
        Sub DecodeFeatureLayer(pValue As IGPValue, ByRef ppFC As IFeatureClass, ByRef ppQF As IQueryFilter)
        Function DecodeDETable(value As IGPValue) As IDETable
        Sub Delete(value As IGPValue)
        Sub AddInternalLayer(pLayer As ILayer)
        Sub RemoveInternalLayer(name As String)
    End Interface
    ''' <summary>
    ''' The framework's helpers. The layers given with AddInternalLayer (ArcMap gives its map's layers)
    ''' are shared by every instance: a layer value names one of them, or else is a path that a layer
    ''' is opened from (an ASCII grid file, a shapefile, a TIN folder). A data element value is a path.
    ''' </summary>
    Public Class GPUtilities
        Implements IGPUtilities
        Private Shared ReadOnly s_layers As New List(Of ILayer)

        Public Sub AddInternalLayer(pLayer As ILayer) Implements IGPUtilities.AddInternalLayer
            SyncLock s_layers
                s_layers.Add(pLayer)
            End SyncLock
        End Sub
        Public Sub RemoveInternalLayer(name As String) Implements IGPUtilities.RemoveInternalLayer
            SyncLock s_layers
                s_layers.RemoveAll(Function(l) l.Name = name)
            End SyncLock
        End Sub
        Private Shared Function FindLayer(name As String) As ILayer
            SyncLock s_layers
                Return s_layers.LastOrDefault(Function(l) String.Equals(l.Name, name, StringComparison.OrdinalIgnoreCase))
            End SyncLock
        End Function

        ''' <summary>
        ''' The value a text stands for: a known layer gives that kind of layer value, a path the data
        ''' element its files make (a TIN folder, a shapefile, else a raster). Any other text gives a
        ''' value of layerType when one is given (a layer that does not exist).
        ''' </summary>
        Friend Shared Function ValueForText(text As String, layerType As Type) As IGPValue
            Dim v As IGPValue
            text = If(text, "")
            Dim layer As ILayer = FindLayer(text)
            If TypeOf layer Is IRasterLayer Then
                v = New GPRasterLayer()
            ElseIf TypeOf layer Is IFeatureLayer Then
                v = New GPFeatureLayer()
            ElseIf TypeOf layer Is ITinLayer Then
                v = New GPTinLayer()
            ElseIf layerType IsNot Nothing AndAlso layer Is Nothing AndAlso Not IsPath(text) Then
                v = CType(Activator.CreateInstance(layerType), IGPValue)
            ElseIf IsTinFolder(text) OrElse layerType Is GetType(GPTinLayer) Then
                v = New DETin()
            ElseIf ShapefilePath(text) IsNot Nothing OrElse layerType Is GetType(GPFeatureLayer) Then
                v = New DEFeatureClass()
            Else
                v = New DERasterDataset()
            End If
            v.SetAsText(text)
            Return v
        End Function
        Private Shared Function IsPath(text As String) As Boolean
            Return text.Contains("/") OrElse text.Contains("\") OrElse File.Exists(text) OrElse Directory.Exists(text)
        End Function
        Private Shared Function IsTinFolder(path As String) As Boolean
            Return Directory.Exists(path) AndAlso File.Exists(IO.Path.Combine(path, "tin.txt"))
        End Function
        ''' <summary>The .shp file a path names (with or without its extension), or Nothing.</summary>
        Private Shared Function ShapefilePath(path As String) As String
            If path.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) AndAlso File.Exists(path) Then Return path
            If File.Exists(path & ".shp") Then Return path & ".shp"
            Return Nothing
        End Function

        ''' <summary>
        ''' One message per parameter: an error for a required value that is empty, for an input
        ''' dataset that does not exist, for an output that exists when the environment does not
        ''' allow overwriting, for a field its table lacks and for a value outside its domain.
        ''' </summary>
        Public Function InternalValidate(pParameters As IArray, pParamValues As IArray, updateValues As Boolean, honorDerivedFlag As Boolean, pEnvMgr As IGPEnvironmentManager) As IGPMessages Implements IGPUtilities.InternalValidate
            ' updateValues and honorDerivedFlag are not read here, so every parameter is checked
            ' the same way. In ArcObjects they decide whether values are updated and whether
            ' derived parameters are treated as derived.
            Dim messages As New GPMessages()
            For i As Integer = 0 To pParameters.Count - 1
                Dim p As IGPParameter = CType(pParameters.Element(i), IGPParameter)
                Dim held As Object = If(pParamValues IsNot Nothing AndAlso i < pParamValues.Count, pParamValues.Element(i), Nothing)
                Dim value As IGPValue = UnpackGPValue(held)
                If TypeOf held Is IGPParameterEdit Then CType(held, IGPParameterEdit).HasBeenValidated = True
                Dim msg As IGPMessage = New GPMessage()
                If value Is Nothing OrElse value.IsEmpty() Then
                    If p.ParameterType = esriGPParameterType.esriGPParameterTypeRequired Then
                        msg = New GPMessage(esriGPMessageType.esriGPMessageTypeError, 735, p.DisplayName & ": value is required.")
                    End If
                ElseIf p.Direction = esriGPParameterDirection.esriGPParameterDirectionInput AndAlso IsDatasetType(value) AndAlso Not Exists(value) Then
                    msg = New GPMessage(esriGPMessageType.esriGPMessageTypeError, 732, p.DisplayName & ": dataset " & value.GetAsText() & " does not exist or is not supported.")
                ElseIf p.Direction = esriGPParameterDirection.esriGPParameterDirectionOutput AndAlso IsDatasetType(value) AndAlso Exists(value) AndAlso
                       Not (TypeOf pEnvMgr Is IGeoProcessorSettings AndAlso CType(pEnvMgr, IGeoProcessorSettings).OverwriteOutput) Then
                    msg = New GPMessage(esriGPMessageType.esriGPMessageTypeError, 258, p.DisplayName & ": " & value.GetAsText() & " already exists.")
                Else
                    If TypeOf value Is Field Then msg = CheckField(CType(value, Field), TryCast(p, GPParameter), pParameters, pParamValues)
                    If Not msg.IsError() AndAlso p.Domain IsNot Nothing Then
                        Dim d As IGPMessage = p.Domain.MemberOf(value)
                        If d IsNot Nothing AndAlso d.IsError() Then msg = New GPMessage(d.Type, d.ErrorCode, p.DisplayName & ": " & d.Description)
                    End If
                End If
                messages.Add(msg)
            Next
            Return messages
        End Function
        ''' <summary>A field must be one of the table named by the parameter it depends on; it takes that field's type.</summary>
        Private Function CheckField(f As Field, p As GPParameter, parameters As IArray, values As IArray) As IGPMessage
            If p Is Nothing OrElse values Is Nothing Then Return New GPMessage()
            For Each dep As String In p.Dependencies
                For j As Integer = 0 To Math.Min(parameters.Count, values.Count) - 1
                    If CType(parameters.Element(j), IGPParameter).Name <> dep Then Continue For
                    Dim table As IDETable = DecodeDETable(UnpackGPValue(values.Element(j)))
                    If table Is Nothing OrElse table.Fields Is Nothing OrElse table.Fields.FieldCount = 0 Then Continue For
                    Dim k As Integer = table.Fields.FindField(f.Name)
                    If k < 0 Then Return New GPMessage(esriGPMessageType.esriGPMessageTypeError, 728, p.DisplayName & ": field " & f.Name & " does not exist.")
                    f.Type = table.Fields.Field(k).Type
                Next
            Next
            Return New GPMessage()
        End Function

        ''' <summary>The value a parameter holds, or the value itself.</summary>
        Public Function UnpackGPValue(value As Object) As IGPValue Implements IGPUtilities.UnpackGPValue
            If TypeOf value Is IGPParameter Then Return CType(value, IGPParameter).Value
            Return TryCast(value, IGPValue)
        End Function
        Public Sub PackGPValue(value As IGPValue, param As IGPParameter) Implements IGPUtilities.PackGPValue
            CType(param, IGPParameterEdit).Value = value
        End Sub
        Public Function IsDatasetType(value As IGPValue) As Boolean Implements IGPUtilities.IsDatasetType
            Return TypeOf value Is DEGeoDatasetBase OrElse TypeOf value Is GPLayerValue
        End Function
        Public Function Exists(value As IGPValue) As Boolean Implements IGPUtilities.Exists
            If value Is Nothing OrElse value.IsEmpty() Then Return False
            Dim t As String = value.GetAsText()
            If TypeOf value Is GPLayerValue AndAlso FindLayer(t) IsNot Nothing Then Return True
            Return File.Exists(t) OrElse Directory.Exists(t) OrElse ShapefilePath(t) IsNot Nothing
        End Function

        ''' <summary>The layer a value names: a known layer, or one opened from the path.</summary>
        Public Function DecodeLayer(value As IGPValue) As ILayer Implements IGPUtilities.DecodeLayer
            If value Is Nothing OrElse value.IsEmpty() Then Return Nothing
            Dim t As String = value.GetAsText()
            Dim layer As ILayer = FindLayer(t)
            If layer IsNot Nothing Then Return layer
            Try
                If IsTinFolder(t) Then
                    Dim tl As New TinLayer() : tl.Open(t) : Return tl
                ElseIf ShapefilePath(t) IsNot Nothing Then
                    Dim fl As New FeatureLayer() : fl.Open(ShapefilePath(t)) : Return fl
                ElseIf File.Exists(t) Then
                    Dim rl As New RasterLayer() : rl.CreateFromFilePath(t) : Return rl
                End If
            Catch ex As Exception
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' A layer value opens as its layer. A data element opens as the layer over its files, which
        ''' carries the dataset's extent (IGeoDataset) and, for a TIN, the dataset itself.
        ''' </summary>
        Public Function OpenDataset(value As IGPValue) As Object Implements IGPUtilities.OpenDataset
            Dim layer As ILayer = DecodeLayer(value)
            If TypeOf value Is DETin AndAlso TypeOf layer Is ITinLayer Then Return CType(layer, ITinLayer).Dataset
            If TypeOf value Is DERasterDataset AndAlso TypeOf layer Is RasterLayer Then Return CType(layer, RasterLayer).Dataset
            If TypeOf value Is DEFeatureClass AndAlso TypeOf layer Is FeatureLayer Then Return CType(layer, FeatureLayer).FeatureClass
            Return layer
        End Function
        Public Sub DecodeFeatureLayer(pValue As IGPValue, ByRef ppFC As IFeatureClass, ByRef ppQF As IQueryFilter) Implements IGPUtilities.DecodeFeatureLayer
            Dim layer As IFeatureLayer = TryCast(DecodeLayer(pValue), IFeatureLayer)
            ppFC = If(layer Is Nothing, Nothing, layer.FeatureClass)
            ' The query filter always comes back Nothing here, so a layer's definition query is
            ' not applied to the feature class. In ArcObjects the filter carries the layer's
            ' definition query.
            ppQF = Nothing
        End Sub

        ''' <summary>
        ''' The table a value describes: the value itself when it is one, else a feature class data
        ''' element read from the shapefile behind it (FID, Shape, then the dBASE fields).
        ''' </summary>
        Public Function DecodeDETable(value As IGPValue) As IDETable Implements IGPUtilities.DecodeDETable
            If value Is Nothing Then Return Nothing
            Dim table As IDETable = TryCast(value, IDETable)
            If table IsNot Nothing AndAlso table.Fields IsNot Nothing AndAlso table.Fields.FieldCount > 0 Then Return table
            Dim shp As String = ShapefilePath(value.GetAsText())
            Dim fl As FeatureLayer = TryCast(FindLayer(value.GetAsText()), FeatureLayer)
            If shp Is Nothing AndAlso fl IsNot Nothing AndAlso fl.FeatureClass IsNot Nothing Then shp = CType(fl.FeatureClass, FeatureClass).ShpPath
            If shp Is Nothing Then Return table
            Dim de As New DEFeatureClass()
            de.CatalogPath = shp
            Try
                Dim fc As FeatureClass = FeatureClass.Open(shp)
                de.ShapeType = fc.ShapeType
                de.Fields = CType(CType(fc.Fields, IClone).Clone(), IFields)
                If fl IsNot Nothing Then de.Extent = fl.Extent
            Catch ex As IOException
            End Try
            Return de
        End Function

        ''' <summary>Deletes the dataset's files: a shapefile's sibling files, a folder, or a file.</summary>
        Public Sub Delete(value As IGPValue) Implements IGPUtilities.Delete
            If value Is Nothing Then Return
            Dim t As String = value.GetAsText()
            Dim shp As String = ShapefilePath(t)
            If shp IsNot Nothing Then
                Dim stem As String = Path.GetFileNameWithoutExtension(shp)
                For Each f As String In Directory.GetFiles(Path.GetDirectoryName(Path.GetFullPath(shp)), stem & ".*")
                    If String.Equals(Path.GetFileNameWithoutExtension(f), stem, StringComparison.OrdinalIgnoreCase) OrElse f.EndsWith(".shp.xml", StringComparison.OrdinalIgnoreCase) Then File.Delete(f)
                Next
            ElseIf Directory.Exists(t) Then
                Directory.Delete(t, True)
            ElseIf File.Exists(t) Then
                File.Delete(t)
            End If
        End Sub
    End Class
    Public Class GPUtilitiesClass
        Inherits GPUtilities
    End Class

    ' ---- function factories ----

    ''' <summary>A tool as a function factory lists it: its function name and display name.</summary>
    Public Interface IGPName
        Property Name As String
        Property DisplayName As String
    End Interface
    Public Class GPFunctionName
        Implements IGPName, IName
        Public Property Name As String = "" Implements IGPName.Name
        Public Property DisplayName As String = "" Implements IGPName.DisplayName
    End Class
    Public Interface IEnumGPName
        Function [Next]() As IGPName
        Sub Reset()
    End Interface
    ''' <summary>Names in the order added: Next gives each once, then Nothing.</summary>
    Public Class EnumGPName
        Implements IEnumGPName
        Private ReadOnly m_items As New List(Of IGPName)
        Private m_pos As Integer
        Public Sub Add(name As IGPName)
            m_items.Add(name)
        End Sub
        Public Function [Next]() As IGPName Implements IEnumGPName.Next
            If m_pos >= m_items.Count Then Return Nothing
            m_pos += 1
            Return m_items(m_pos - 1)
        End Function
        Public Sub Reset() Implements IEnumGPName.Reset
            m_pos = 0
        End Sub
    End Class
    ''' <summary>
    ''' What the host finds tools through: a class registered in the component category
    ''' GPFunctionFactories lists its tools by function name and creates them.
    ''' </summary>
    Public Interface IGPFunctionFactory
        ReadOnly Property Name As String
        ReadOnly Property [Alias] As String
        Function GetFunction(name As String) As IGPFunction
        Function GetFunctionName(name As String) As IName
        Function GetFunctionNames() As IEnumGPName
    End Interface
End Namespace
