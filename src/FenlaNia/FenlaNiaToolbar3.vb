Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Namespace FenlaNia
''' <summary>
''' The literal GUIDs in ComClass repeat the constants below; keep both places in step.
''' </summary>
<ClassInterface(ClassInterfaceType.None), _
Guid("fed437a1-27fd-4249-9591-220da72a719c"), _
ProgId("FenlaNia.FenlaNiaToolbar3")> _
Public NotInheritable Class FenlaNiaToolbar3
    Inherits BaseToolbar

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.

    Public Const ClassId As String = "fed437a1-27fd-4249-9591-220da72a719c" 'CLSID
    Public Const InterfaceId As String = "ca5faad5-cad2-45d5-b320-70d8efed6e30" 'Interface ID
    Public Const EventsId As String = "dbf13d04-f51c-44c6-aeeb-84930244264a" 'Event dispatch increments by 1


#End Region

#Region "Class Constructor"

    ''' <summary>
    ''' Items appear in the order they are added, and each BeginGroup places a separator before the
    ''' next item.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Each string must match the ProgId of a registered command or tool; some are dotted
        ' ProgIds, others plain names, and they are used as they stand.
        MyBase.AddItem("ETSSelectTool2")
        MyBase.AddItem("ETSEditor.EditLineFeature")
        MyBase.BeginGroup()  'Separator
        MyBase.AddItem("FenlaNia.ETSAttributeWindow2")
        MyBase.AddItem("ETSMapEventMarker")

        MyBase.AddItem("ETSMapEditMarker")
        MyBase.AddItem("ETSMapAddVertex")
        MyBase.AddItem("ETSMapRemoveVertex")
        MyBase.AddItem("ETSMapAddParcel")
        MyBase.AddItem("ETSMapRemoveParcel")
        MyBase.AddItem("ETSFeatureSplitTool")
        MyBase.AddItem("ETSMapRemoveHoles")
        MyBase.AddItem("")
        MyBase.AddItem("")

        MyBase.BeginGroup()  'Separator
        ' Matches the ProgId declared on the ETSSettings command.
        MyBase.AddItem("FenlaNia.ETSSettings")

    End Sub

#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        Registration(registerType)

    End Sub
    <ComVisible(False), ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        Unregistration(registerType)

    End Sub

    Private Shared Sub Registration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' MxCommandBars rather than MxCommands, so ArcMap lists this class as a toolbar instead of
        ' a command.
        MxCommandBars.Register(regKey)

    End Sub
    Private Shared Sub Unregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Unregister(regKey)

    End Sub

#End Region
    ' menu bar name
    Public Overrides ReadOnly Property Caption() As String
        Get
            ' The title users see on the toolbar.
            Return ("ET SurfaceToolbar")
        End Get
    End Property
    ' unique toolbar identifier
    Public Overrides ReadOnly Property Name() As String
        Get
            ' The unique toolbar identifier; it matches the class name and the end of the ProgId,
            ' FenlaNiaToolbar3.
            Return "FenlaNiaToolbar3"
        End Get
    End Property
End Class
End Namespace
