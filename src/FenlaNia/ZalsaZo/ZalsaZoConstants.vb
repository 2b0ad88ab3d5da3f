Namespace FenlaNia.ZalsaZo
''' <summary>
''' The graph types graphDefinition draws its swatch for: the point, line and column graphs of
''' the point profiles (as pPoint.Type and MAPPING_ARCGIS_Str hold them). Declared here so that
''' Text in this namespace is this class, not System.Drawing.Text.
''' </summary>
Public NotInheritable Class Text
    Private Sub New()
    End Sub
    Public Const ETP_LAYER_POINT_FILTER As String = "PtS"
    Public Const ETP_LAYER_LINE_FILTER As String = "Line"
    Public Const ETP_LAYER_POLYGON_FILTER As String = "Col"
End Class

''' <summary>
''' Defaults of the graph definitions (names StyleParser reads) and the descriptions of the
''' line-of-sight segments profileSymbology colours: those chartControl.CalculateVisibility gives
''' them (NFill seen, Fill hidden, LVV no data).
''' </summary>
Module ChartConstants
    Public Const ETPROF_TEXT_SOLID_CIRCLE As String = "Circle"
    Public Const ETPROF_TEXT_SOLID_LINE_STYLE As String = "Solid"
    Public Const vbVisible As String = "NFill"
    Public Const vbInvisible As String = "Fill"
    Public Const vbNodata As String = "LVV"
End Module
End Namespace
