Namespace SurfaceTools
''' <summary>
''' Names the visibility wizard reads as ET.*: layer type filters, surface types and texts. The
''' numbered ones (FenlaNiaRes, SurfaceResources, Surface40, Surface54) reach the numbered table.
''' </summary>
Public NotInheritable Class ET

    Private Sub New()
    End Sub

    Public Shared Function FenlaNiaRes(ByVal id As Integer) As String
        Return StringTable.GetString(id)
    End Function

    Public Shared Function SurfaceResources(ByVal id As Integer) As String
        Return StringTable.GetString(id)
    End Function

    Public Shared ReadOnly Property Surface40 As String = SurfaceResources(40)
    Public Shared ReadOnly Property Surface54 As String = SurfaceResources(54)

    ''' <summary>Feature layer filter of LayerFunctions.ET_GetProjectedFL for point layers.</summary>
    Public Const Observer As String = "ET_Points"
    Public Const ETS_OBSERVER As String = "ET_Points"
    ''' <summary>Surface filter of LayerFunctions.ET_GfenlaNiaLayers: Esri TINs and ET TINs.</summary>
    Public Const Intervis As String = "TIN_ETTIN"
    ''' <summary>Surface types as LayerFunctions.ET_SurfaceLayerType gives them.</summary>
    Public Const ET_ESRI_TIN As String = "TIN"
    Public Const ET_Tin As String = "TINNODE"

    Public Const ET_SELECT_FL_TIN_SURF As String = "Select the observer layer, the target layer and the surface first."
    Public Const ET_STR_ENDED As String = "Processing ended."
    Public Const SFC As String = "Save the visibility lines as"
    Public Const CRSeparatedText As String = "----------------------------------------"
    Public Const FenlaNia_Version As String = "FenlaNia"

End Class
End Namespace
