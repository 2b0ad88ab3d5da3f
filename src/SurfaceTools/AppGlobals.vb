Imports ESRI.ArcGIS.Geometry

Namespace SurfaceTools
Module AppGlobals

    Public Const DefaultHandle As Integer = -8
    Public Session As New SessionState
    Public ProfileForm As FenlaNia.frmETS_Profile
    Public ProfileName As String
    Public StartPoint As IPoint
    Public EndPoint As IPoint
    Public Const NoValueDouble As Double = -1000000000.0
    Public ProfileLine As IPolyline
    Public MinElevation As Double
    Public MaxElevation As Double
    Public ElevationStep As Double
    Public IsBusy As Boolean = False
    Public IsCancelled As Boolean = False
    ''' <summary>
    ''' Colours keep red in the low byte and blue in the third: 255 is red, 65280 (&amp;HFF00)
    ''' green, 16711680 (&amp;HFF0000) blue.
    ''' </summary>
    Public Const ColorBlack As Integer = 0
    Public Const ColorWhite As Integer = 16777215
    Public Const ColorBlue As Integer = 16711680
    Public Const ColorGreen As Integer = 65280
    Public Const ColorRed As Integer = 255
    Public GenerationForm As ETS40_92.STE_GenFR
    Public CoreEngine As ETS40_92.ETS_Core
    Public SelectedIndex As Integer

    Private _helpFilePath As String
    Private _helpContextId As Integer

    ''' <summary>
    ''' The help commands, file path and context id are private, so help can only be opened from
    ''' inside this module.
    ''' </summary>
    Private Const HH_DISPLAY_TOPIC As Integer = 0
    Private Const HH_SET_WIN_TYPE As Integer = 4
    Private Const HH_GET_WIN_TYPE As Integer = 5
    Private Const HH_GET_WIN_HANDLE As Integer = 6
    Private Const HH_DISPLAY_TEXT_POPUP As Integer = 14
    Private Const HH_HELP_CONTEXT As Integer = 15
    Private Const HH_TP_HELP_CONTEXTMENU As Integer = 16
    Private Const HH_TP_HELP_WM_HELP As Integer = 17

    ''' <summary>
    ''' Field order matches the Win32 RECT, which GetWindowRect fills by position, so it must not
    ''' change.
    ''' </summary>
    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' What the profile window asks of the window system, done with the windows' own forms (there
    ''' is no user32 here): the index DefaultHandle (GWL_HWNDPARENT) makes the window wNewLong the
    ''' owner of the window hwnd, so it stays above it; other indexes change nothing. Returns the
    ''' handle of the former owner, 0 when there was none.
    ''' </summary>
    Public Function SetWindowLong(ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal wNewLong As Integer) As Long
        Dim pForm As Form = TryCast(Control.FromHandle(New IntPtr(hwnd)), Form)
        If pForm Is Nothing OrElse nIndex <> DefaultHandle Then Return 0
        Dim lOld As Long = If(pForm.Owner Is Nothing, 0, pForm.Owner.Handle.ToInt64())
        pForm.Owner = TryCast(Control.FromHandle(New IntPtr(wNewLong)), Form)
        Return lOld
    End Function

    ''' <summary>
    ''' Brings the window hwnd to the front and gives it the focus; 0 when it is no window here.
    ''' </summary>
    Public Function SetForegroundWindow(ByVal hwnd As Long) As Long
        Dim pForm As Form = TryCast(Control.FromHandle(New IntPtr(hwnd)), Form)
        If pForm Is Nothing Then Return 0
        pForm.Activate()
        Return 1
    End Function

    Public Declare Function GetWindowRect Lib "user32.dll" Alias "GetWindowRect" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    Private Declare Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As String) As Integer

End Module
End Namespace
