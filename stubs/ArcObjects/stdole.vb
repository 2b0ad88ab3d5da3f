' Stand-in for the OLE types (namespace stdole) that the project calls: the font that text and
' character marker symbols take, written from its callers (see the README).
Namespace stdole
    Public Interface IFontDisp
        Property Name As String
        Property Bold As Boolean
        Property Italic As Boolean
        Property Underline As Boolean
    End Interface
    Public Interface IUnknown
    End Interface
    ''' <summary>A font by name and style; the symbol that holds it gives the size.</summary>
    Public Class StdFont
        Implements IFontDisp
        Public Property Name As String = "Arial" Implements IFontDisp.Name
        Public Property Bold As Boolean Implements IFontDisp.Bold
        Public Property Italic As Boolean Implements IFontDisp.Italic
        Public Property Underline As Boolean Implements IFontDisp.Underline
    End Class
End Namespace
