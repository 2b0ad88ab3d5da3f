Namespace FenlaNia.ZalsaZo

''' <summary>
''' The marker shapes of a chart symbol. StyleParser turns the shape names ("Circle", "Square"
''' ...) into these; Symbol.MakePath draws each of them except Cross.
''' </summary>
Public Enum symbolType As Integer
    Square = 0
    Diamond = 1
    Triangle = 2
    Circle = 3
    XCross = 4
    Plus = 5
    Star = 6
    TriangleDown = 7
    Cross = 8
End Enum

''' <summary>
''' The label settings the point options write to Symbol.labelVisible, a bit mask of the point
''' types whose labels are drawn: None draws no label, Create labels every point type.
''' </summary>
Public Enum EnsymbologyLabelType As Integer
    None = 0
    Create = 7
End Enum

''' <summary>
''' The choices the point options offer in their lists: the symbol names of the graph
''' definitions (as StyleParser.getSymbolType reads them) and the extra line type.
''' </summary>
Module ChartChoices
    Public Const graphForAverageField As String = "Circle"
    Public Const graphForSumField As String = "Diamond"
    Public Const graphForMinimumField As String = "Plus"
    Public Const graphForMaximumField As String = "Square"
    Public Const graphForMedianField As String = "Star"
    Public Const graphForRangeField As String = "Triangle"
    Public Const graphForMajorityField As String = "TriangleDown"
    Public Const graphForMinorityField As String = "XCross"
    Public Const extrusionType As String = "Extrusion"
End Module

End Namespace
