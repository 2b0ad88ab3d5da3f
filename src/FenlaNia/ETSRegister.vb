Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI

Imports ETS40_92
Imports ESRI.ArcGIS.Carto
Imports SurfaceTools

Namespace FenlaNia
<ClassInterface(ClassInterfaceType.None), _
Guid("6fee51ea-7df2-432f-b16b-279de30440c7"), _
ProgId("FenlaNia.ETSRegister")> _
Public NotInheritable Class ETSRegister
    Inherits BaseCommand

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.

    Public Const ClassId As String = "6fee51ea-7df2-432f-b16b-279de30440c7" 'CLSID
    Public Const InterfaceId As String = "7cf3d939-3853-44a5-92ae-8b6da781b892" 'Interface ID
    Public Const EventsId As String = "8c28f93e-af03-4e92-8c0d-568897119e7f" 'Event dispatch increments by 1

#End Region

#Region "Class Constructor"

    Public Sub New()

        MyBase.m_category = ("FenlaNia") ' localizable text 
        ' The captions are chosen once, when ArcMap builds the command; a later change to
        ' bFloating does not relabel it, though OnClick reads the flag again on every click.
        If ETHelperFunctions.bFloating = False Then ' hide floating toolbar
            MyBase.m_caption = "Register ET SurfaceToolbar" ' localizable text 
            MyBase.m_message = "Register ET SurfaceToolbar" ' localizable text 
            MyBase.m_toolTip = "Register ET SurfaceToolbar" ' localizable text 
        Else   ' show floating toolbar
            MyBase.m_caption = "Register ET Fieldworker" ' localizable text 
            MyBase.m_message = "Register ET Fieldworker" ' localizable text 
            MyBase.m_toolTip = "Register ET Fieldworker" ' localizable text 

        End If
        ' Only the visible texts depend on the mode; this identifier is the same in both and must
        ' stay unique among ArcMap commands.
        MyBase.m_name = "RegisterETSSurfaceToolbar" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

    End Sub

#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        Registration(registerType)

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        Unregistration(registerType)
    End Sub

    Private Shared Sub Registration(ByVal registerType As Type)
        ' The doubled braces are literal braces, so the key reads
        ' HKEY_CLASSES_ROOT\CLSID\{6fee51ea-7df2-432f-b16b-279de30440c7} for this class.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)

        ' Registering under the ArcMap commands category is what lists the command in ArcMap;
        ' Unregistration must build the same key.
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub Unregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)

        MxCommands.Unregister(regKey)

    End Sub

#End Region

#Region "Overridden Class Methods"

    Overrides Sub OnCreate(ByVal hook As Object)

        ' With no hook the method returns before the shared application reference or the enabled
        ' flag is set.
        If hook Is Nothing Then
            Return
        End If

        ' This reference is shared by all FenlaNia commands, and each one's OnCreate overwrites
        ' it with its own hook.
        ETHelperFunctions.m_App = CType(hook, IMxApplication)

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If

    End Sub

    Overrides Sub OnClick()

        ' Any exception from the dialog or the licence call ends the click without a message.
        Try
            Dim RegSuccesful As Boolean
            Dim strKey As String = String.Empty
            Dim strVal As String = String.Empty

            If ETHelperFunctions.bFloating = False Then  ' Use SurfaceToolbar
                Dim frmRegister As New FileOpenForm
                If Not frmRegister Is Nothing And Not frmRegister.Disposing Then
                    frmRegister.ShowDialog()
                End If
            Else     ' Use FieldWorker Toolbar
                ' The generation form is created on first use and kept in AppGlobals, so the
                ' Register and Request commands share one instance.
                If AppGlobals.GenerationForm Is Nothing Then AppGlobals.GenerationForm = New ETS40_92.STE_GenFRClass

                RegSuccesful = AppGlobals.GenerationForm.ETFReleaseLicense()
                ' Only a True result shows the message; False ends the click with nothing shown.
                If RegSuccesful Then
                    MsgBox("Fieldworker is not registered correctly." & vbCrLf & _
                    "To register your ArcView software you will need to" & vbCrLf & _
                    "contact SysaVex (the vendor) and have them register the software." & vbCrLf, _
                    MsgBoxStyle.OkOnly)
                    Return
                End If
            End If
        Catch
        End Try
    End Sub

#End Region
End Class
End Namespace
