Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing

Namespace FenlaNia
''' <summary>
''' The geoprocessing function factory: ArcMap finds the extension's tools through it. It lists
''' every tool of NameFactory by the tool's function name (its IGPFunction.Name) and creates a
''' tool from that name.
''' </summary>
<ClassInterface(ClassInterfaceType.None), _
Guid("129b8b01-8872-4d3b-a71e-6e6f4a64639d"), _
ProgId("FenlaNia.ETS_GPFunctionFactory")> _
Public NotInheritable Class ETS_GPFunctionFactory
    Implements IGPFunctionFactory

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        GPFunctionFactories.Register(regKey)

    End Sub
    <ComVisible(False), ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        GPFunctionFactories.Unregister(regKey)

    End Sub
#End Region

    Public ReadOnly Property Name() As String Implements IGPFunctionFactory.Name
        Get
            Return "FenlaNia"
        End Get
    End Property

    Public ReadOnly Property [Alias]() As String Implements IGPFunctionFactory.[Alias]
        Get
            Return "fenlania"
        End Get
    End Property

    ''' <summary>The name object of the tool with this function name; Nothing when none has it.</summary>
    Private Shared Function FindTool(ByVal name As String) As NameFactory.GPToolName
        Return NameFactory.ToolNameObjects().FirstOrDefault(Function(t) t.Name <> "" AndAlso String.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>A new instance of the tool with this function name.</summary>
    Public Function GetFunction(ByVal name As String) As IGPFunction Implements IGPFunctionFactory.GetFunction
        Dim tool As NameFactory.GPToolName = FindTool(name)
        If tool Is Nothing Then Return Nothing
        Return tool.Open()
    End Function

    Public Function GetFunctionName(ByVal name As String) As IName Implements IGPFunctionFactory.GetFunctionName
        Dim tool As NameFactory.GPToolName = FindTool(name)
        If tool Is Nothing Then Return Nothing
        Return NameObject(tool)
    End Function

    ''' <summary>The names of all the tools, in NameFactory's order.</summary>
    Public Function GetFunctionNames() As IEnumGPName Implements IGPFunctionFactory.GetFunctionNames
        Dim names As New EnumGPName()
        For Each tool As NameFactory.GPToolName In NameFactory.ToolNameObjects()
            If tool.Name <> "" Then names.Add(NameObject(tool))
        Next
        Return names
    End Function

    Private Shared Function NameObject(ByVal tool As NameFactory.GPToolName) As GPFunctionName
        Return New GPFunctionName() With {.Name = tool.Name, .DisplayName = tool.Open().DisplayName}
    End Function

End Class
End Namespace
