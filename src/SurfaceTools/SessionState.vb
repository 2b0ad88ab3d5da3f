Imports ESRI.ArcGIS.ArcMapUI

Namespace SurfaceTools
''' <summary>
''' The session of the surface profile tools (AppGlobals.Session): the hidden holder form of the
''' surface layer combo that the toolbar shows, and the ArcMap objects the combo tool received.
''' The surface chosen in the combo is the one the profile and line-of-sight tools work on
''' (AppGlobals.ProfileName).
''' </summary>
Public Class SessionState
    Inherits SurfaceLayerComboForm

    ''' <summary>The document of the ArcMap session, set by the combo tool's OnCreate.</summary>
    Public m_mxDoc As IMxDocument
    ''' <summary>The ArcMap application (the tool's hook), set by the combo tool's OnCreate.</summary>
    Public m_ArcGISApplication As Object

    Public Sub New()
        MyBase.New()
        ' The holder form's designer part builds the combo only when the form's own constructor
        ' runs InitializeComponent; a holder built without it gets the same combo here.
        If cboSurfaceLayer Is Nothing Then
            cboSurfaceLayer = New ComboBox With {.Name = "cboSurfaceLayer", .Size = New Size(160, 21)}
            Controls.Add(cboSurfaceLayer)
        End If
        AddHandler cboSurfaceLayer.TextChanged, AddressOf SurfaceLayer_Changed
        AddHandler cboSurfaceLayer.SelectedIndexChanged, AddressOf SurfaceLayer_Changed
    End Sub

    ''' <summary>
    ''' The combo the toolbar hosts (through its window handle).
    ''' </summary>
    Public ReadOnly Property cbSURFACEPROFILELAYER As ComboBox
        Get
            Return cboSurfaceLayer
        End Get
    End Property

    ''' <summary>
    ''' The control whose text names the surface the observer's height is read from: the same
    ''' surface combo.
    ''' </summary>
    Public ReadOnly Property DistanceParamObserver As ComboBox
        Get
            Return cboSurfaceLayer
        End Get
    End Property

    ''' <summary>
    ''' Keeps AppGlobals.ProfileName on the surface chosen in the combo.
    ''' </summary>
    Private Sub SurfaceLayer_Changed(ByVal sender As Object, ByVal e As EventArgs)
        AppGlobals.ProfileName = cboSurfaceLayer.Text
    End Sub

End Class
End Namespace
