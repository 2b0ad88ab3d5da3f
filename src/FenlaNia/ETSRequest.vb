Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports SurfaceTools

Namespace FenlaNia
<ProgId("FenlaNia.ETSRequest"), _
ClassInterface(ClassInterfaceType.None), _
Guid("8ffeaf71-72c8-4fa3-88c3-6745f661fee7")> _
Public NotInheritable Class ETSRequest
    Inherits BaseCommand

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.

    Public Const ClassId As String = "8ffeaf71-72c8-4fa3-88c3-6745f661fee7" 'CLSID
    Public Const InterfaceId As String = "a46e4d5e-785f-4409-b572-f3f47ed73a45" 'Interface ID
    Public Const EventsId As String = "45622fd8-16dc-47bb-b426-b3ed5bc67a07" 'Event dispatch increments by 1
#End Region

#Region "Class Constructor"


    Public Sub New()
        MyBase.m_category = "FenlaNia" ' localizable text 
        ' As in the Register command, the captions are fixed at construction and do not follow
        ' later changes to bFloating.
        If ETHelperFunctions.bFloating = False Then    ' hide floating toolbar
            MyBase.m_caption = "Register Acrobat Trial"
            MyBase.m_message = "Register Acrobat Trial"
            MyBase.m_toolTip = "Register Acrobat Trial"
        Else    ' use floating toolbar
            MyBase.m_caption = "Request ET Fieldworker License info"
            MyBase.m_message = "Request ET Fieldworker License info"
            MyBase.m_toolTip = "Request ET Fieldworker License info"
        End If
        ' Keep this exact spelling; the identifier must stay unique among ArcMap commands.
        MyBase.m_name = "RequesketETFieldWoker" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

    End Sub

#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As System.Type)

        Registration(registerType)

    End Sub
    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As System.Type)
        ' Required for ArcGIS Component Category Registration
        Unregistration(registerType)

    End Sub

    Private Shared Sub Registration(ByVal registerType As System.Type)
        ' The doubled braces produce literal braces, e.g.
        ' HKEY_CLASSES_ROOT\CLSID\{8ffeaf71-72c8-4fa3-88c3-6745f661fee7}; the unregister key must
        ' match.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)

        MxCommands.Register(regKey)
    End Sub
    Private Shared Sub Unregistration(ByVal registerType As System.Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#End Region

#Region "Overridden Class Methods"

    ''' <summary>
    ''' Occurs when this command is created
    ''' </summary>
    ''' <param name="hook">Instance of the application</param>
    Public Overrides Sub OnCreate(ByVal hook As Object)

        ' With no hook, neither the shared application reference nor the enabled flag is set.
        If hook Is Nothing Then
            Return
        End If

        ' Shared with the other FenlaNia commands; whichever command is created last sets the
        ' value.
        ETHelperFunctions.m_App = CType(hook, IMxApplication)

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If

    End Sub


    '''<summary>
    '''Occurs when this command is clicked
    '''</summary>
    Public Overrides Sub OnClick()
        Dim bLicensed As Boolean
        Dim strKey As String = String.Empty
        Dim strVal As String = String.Empty

        ' Floating mode runs the request dialog and then the licence check; the other mode only
        ' shows the report form.
        If ETHelperFunctions.bFloating Then
            ' Created on first use and shared through AppGlobals with the Register command.
            If AppGlobals.GenerationForm Is Nothing Then AppGlobals.GenerationForm = New ETS40_92.STE_GenFRClass

            ' The dialog is modal, so the licence check below runs only after the user closes it.
            Dim RegReq As New RequestForm
            RegReq.ShowDialog()

            ' The result selects which of the two messages is shown next.
            bLicensed = AppGlobals.GenerationForm.IsLicensed(strKey, strVal)

            If bLicensed Then
                Dim srSuccess As MsgBoxResult
                srSuccess = MsgBox("" & vbCrLf & _
                                  "and set the key and value for the Acrobat Trial copy." & vbCrLf & _
                                  "To register, click the Registration button ", MsgBoxStyle.OkOnly)
            Else
                Dim unSuccess As MsgBoxResult
                unSuccess = MsgBox("Your ArcView software is licensed on a computer " & vbCrLf & _
                                  "that is different from this computer, therefore verification cannot be done. " & vbCrLf & _
                                  "To film your files, you will need to " & vbCrLf & _
                                  "contact SysaVex (the vendor) and provide them with the key/value registry settings.  " & vbCrLf & _
                                  "To register your ArcView software you will need to use the" & vbCrLf & _
                                  "key and value stored in the Registration.dat file" & vbCrLf, MsgBoxStyle.OkOnly)
            End If
        Else
            ' In this mode the report form is the whole action and nothing runs after the dialog
            ' closes.
            Dim FW As New SaveReportForm
            Dim dl As DialogResult = FW.ShowDialog()
        End If

    End Sub

#End Region

End Class
End Namespace
