' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Display: the symbols (line, marker, fill,
' text) with the members the project calls, written from its callers (see the README), and
' SymbolGdi, which gives the host their System.Drawing colours, pens, brushes and fonts.
Imports ESRI.ArcGIS.esriSystem
Imports System.Drawing.Drawing2D

Namespace ESRI.ArcGIS.Display
    ''' <summary>
    ''' Empty in this stub, whereas the ArcObjects ISymbol declares SetupDC, Draw, ResetDC,
    ''' QueryBoundary and ROP2, so a symbol here cannot draw itself and is drawn only through
    ''' SymbolGdi.
    ''' </summary>
    Public Interface ISymbol
    End Interface
    Public Interface ILineSymbol
        Property Color As IColor
        ''' <summary>In points.</summary>
        Property Width As Double
    End Interface
    Public Interface ISimpleLineSymbol
        Inherits ILineSymbol
        Property Style As esriSimpleLineStyle
    End Interface
    Public Interface IMarkerSymbol
        Property Color As IColor
        ''' <summary>In points, as are the offsets; the angle in degrees counterclockwise.</summary>
        Property Size As Double
        Property Angle As Double
        Property XOffset As Double
        Property YOffset As Double
    End Interface
    Public Interface ISimpleMarkerSymbol
        Inherits IMarkerSymbol
        Property Style As esriSimpleMarkerStyle
        Property Outline As Boolean
        Property OutlineColor As IColor
        Property OutlineSize As Double
    End Interface
    Public Interface ICharacterMarkerSymbol
        Inherits IMarkerSymbol
        Property CharacterIndex As Integer
        Property Font As stdole.IFontDisp
    End Interface
    Public Interface IFillSymbol
        Property Color As IColor
        Property Outline As ILineSymbol
    End Interface
    Public Interface ISimpleFillSymbol
        Inherits IFillSymbol
        Property Style As esriSimpleFillStyle
    End Interface
    Public Interface IGradientFillSymbol
        Inherits IFillSymbol
        Property ColorRamp As IColorRamp
        Property GradientAngle As Double
        Property GradientPercentage As Double
        Property IntervalCount As Integer
        Property Style As esriGradientFillStyle
    End Interface
    ''' <summary>
    ''' The ArcObjects ITextSymbol also has Angle and Text, which this stub leaves out, so a text
    ''' symbol here carries neither a rotation nor its own string.
    ''' </summary>
    Public Interface ITextSymbol
        Property Color As IColor
        Property Font As stdole.IFontDisp
        ''' <summary>In points.</summary>
        Property Size As Double
        Property HorizontalAlignment As esriTextHorizontalAlignment
        Property VerticalAlignment As esriTextVerticalAlignment
        ''' <summary>The width and height of the text in points.</summary>
        Sub GetTextSize(hDC As Integer, Transformation As ITransformation, Text As String, ByRef xSize As Double, ByRef ySize As Double)
    End Interface

    ''' <summary>
    ''' What the symbols share. Colours and outlines are kept as copies and handed out as copies,
    ''' as ArcObjects does, so a symbol changes only through its own properties and Clone gives an
    ''' independent symbol.
    ''' </summary>
    Public MustInherit Class SymbolBase
        Implements ISymbol, IClone
        Private m_color As IColor = New RgbColor()
        ''' <summary>The main colour (fill, line or marker colour), black unless set.</summary>
        Public Property Color As IColor
            Get
                Return RgbColor.CopyOf(m_color)
            End Get
            Set(value As IColor)
                m_color = RgbColor.CopyOf(value)
            End Set
        End Property
        ''' <summary>
        ''' MemberwiseClone copies fields one level deep. Colours and fill outlines still end up
        ''' independent, because every getter and setter copies them. A clone does share its Font
        ''' and ColorRamp objects with the original, though, unlike an ArcObjects clone, which
        ''' copies those as well.
        ''' </summary>
        Public Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function
    End Class

    Public Class SimpleLineSymbol
        Inherits SymbolBase
        Implements ISimpleLineSymbol
        Public Property Width As Double = 1 Implements ILineSymbol.Width
        Public Property Style As esriSimpleLineStyle Implements ISimpleLineSymbol.Style
        Private Property LineColor As IColor Implements ILineSymbol.Color
            Get
                Return Color
            End Get
            Set(value As IColor)
                Color = value
            End Set
        End Property
    End Class
    Public Class SimpleLineSymbolClass
        Inherits SimpleLineSymbol
    End Class

    Public MustInherit Class MarkerSymbolBase
        Inherits SymbolBase
        Implements IMarkerSymbol
        Public Property Size As Double = 8 Implements IMarkerSymbol.Size
        Public Property Angle As Double Implements IMarkerSymbol.Angle
        Public Property XOffset As Double Implements IMarkerSymbol.XOffset
        Public Property YOffset As Double Implements IMarkerSymbol.YOffset
        Private Property MarkerColor As IColor Implements IMarkerSymbol.Color
            Get
                Return Color
            End Get
            Set(value As IColor)
                Color = value
            End Set
        End Property
    End Class

    Public Class SimpleMarkerSymbol
        Inherits MarkerSymbolBase
        Implements ISimpleMarkerSymbol
        Private m_outlineColor As IColor = New RgbColor()
        Public Property Style As esriSimpleMarkerStyle Implements ISimpleMarkerSymbol.Style
        Public Property Outline As Boolean Implements ISimpleMarkerSymbol.Outline
        Public Property OutlineSize As Double = 1 Implements ISimpleMarkerSymbol.OutlineSize
        Public Property OutlineColor As IColor Implements ISimpleMarkerSymbol.OutlineColor
            Get
                Return RgbColor.CopyOf(m_outlineColor)
            End Get
            Set(value As IColor)
                m_outlineColor = RgbColor.CopyOf(value)
            End Set
        End Property
    End Class
    Public Class SimpleMarkerSymbolClass
        Inherits SimpleMarkerSymbol
    End Class

    ''' <summary>A marker drawn as one character (CharacterIndex) of a font.</summary>
    Public Class CharacterMarkerSymbol
        Inherits MarkerSymbolBase
        Implements ICharacterMarkerSymbol
        Public Property CharacterIndex As Integer Implements ICharacterMarkerSymbol.CharacterIndex
        Public Property Font As stdole.IFontDisp = New stdole.StdFont() Implements ICharacterMarkerSymbol.Font
    End Class
    Public Class CharacterMarkerSymbolClass
        Inherits CharacterMarkerSymbol
    End Class

    Public MustInherit Class FillSymbolBase
        Inherits SymbolBase
        Implements IFillSymbol
        Private m_outline As ILineSymbol = New SimpleLineSymbol()
        ''' <summary>The outline (a plain black line unless set; Nothing draws none).</summary>
        Public Property Outline As ILineSymbol Implements IFillSymbol.Outline
            Get
                Return CopyOf(m_outline)
            End Get
            Set(value As ILineSymbol)
                m_outline = CopyOf(value)
            End Set
        End Property
        Private Property FillColor As IColor Implements IFillSymbol.Color
            Get
                Return Color
            End Get
            Set(value As IColor)
                Color = value
            End Set
        End Property
        Private Shared Function CopyOf(l As ILineSymbol) As ILineSymbol
            Dim c As IClone = TryCast(l, IClone)
            Return If(c Is Nothing, l, CType(c.Clone(), ILineSymbol))
        End Function
    End Class

    Public Class SimpleFillSymbol
        Inherits FillSymbolBase
        Implements ISimpleFillSymbol
        Public Property Style As esriSimpleFillStyle Implements ISimpleFillSymbol.Style
    End Class
    Public Class SimpleFillSymbolClass
        Inherits SimpleFillSymbol
    End Class

    ''' <summary>A fill running through the colours of its ramp (from its FromColor to its ToColor).</summary>
    Public Class GradientFillSymbol
        Inherits FillSymbolBase
        Implements IGradientFillSymbol
        Public Property ColorRamp As IColorRamp Implements IGradientFillSymbol.ColorRamp
        Public Property GradientAngle As Double Implements IGradientFillSymbol.GradientAngle
        Public Property GradientPercentage As Double = 1 Implements IGradientFillSymbol.GradientPercentage
        Public Property IntervalCount As Integer = 5 Implements IGradientFillSymbol.IntervalCount
        Public Property Style As esriGradientFillStyle Implements IGradientFillSymbol.Style
    End Class
    Public Class GradientFillSymbolClass
        Inherits GradientFillSymbol
    End Class

    Public Class TextSymbol
        Inherits SymbolBase
        Implements ITextSymbol
        Public Property Font As stdole.IFontDisp = New stdole.StdFont() Implements ITextSymbol.Font
        Public Property Size As Double = 10 Implements ITextSymbol.Size
        Public Property HorizontalAlignment As esriTextHorizontalAlignment Implements ITextSymbol.HorizontalAlignment
        Public Property VerticalAlignment As esriTextVerticalAlignment = esriTextVerticalAlignment.esriTVABaseline Implements ITextSymbol.VerticalAlignment
        Private Property TextColor As IColor Implements ITextSymbol.Color
            Get
                Return Color
            End Get
            Set(value As IColor)
                Color = value
            End Set
        End Property
        ''' <summary>Measures the text in the symbol's font; the device and transformation are not needed.</summary>
        Public Sub GetTextSize(hDC As Integer, Transformation As ITransformation, Text As String, ByRef xSize As Double, ByRef ySize As Double) Implements ITextSymbol.GetTextSize
            Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp), f As System.Drawing.Font = SymbolGdi.ToFont(Me)
                Dim s As SizeF = g.MeasureString(If(Text, ""), f, PointF.Empty, StringFormat.GenericTypographic)
                xSize = s.Width * 72 / g.DpiX : ySize = s.Height * 72 / g.DpiY
            End Using
        End Sub
    End Class
    Public Class TextSymbolClass
        Inherits TextSymbol
    End Class

    ''' <summary>
    ''' The symbols in System.Drawing terms, for the host to draw graphics: sizes in points become
    ''' pixels at the Graphics' resolution (96 per inch where no Graphics is given).
    ''' </summary>
    Public NotInheritable Class SymbolGdi
        Private Sub New()
        End Sub
        Private Const ScreenPixelsPerPoint As Single = 96.0F / 72.0F

        ''' <summary>The colour with its transparency as alpha; Nothing gives Color.Transparent.</summary>
        Public Shared Function ToColor(c As IColor) As Color
            If c Is Nothing Then Return Color.Transparent
            Dim v As Integer = c.RGB
            Return Color.FromArgb(c.Transparency, v And &HFF, (v >> 8) And &HFF, (v >> 16) And &HFF)
        End Function

        ''' <summary>
        ''' The pen that strokes the symbol: a line symbol's line, a fill's outline, an outlined
        ''' simple marker's outline; Nothing where nothing is stroked.
        ''' </summary>
        Public Shared Function ToPen(symbol As Object, Optional pixelsPerPoint As Single = ScreenPixelsPerPoint) As Pen
            If TypeOf symbol Is IFillSymbol Then Return ToPen(CType(symbol, IFillSymbol).Outline, pixelsPerPoint)
            Dim m As ISimpleMarkerSymbol = TryCast(symbol, ISimpleMarkerSymbol)
            If m IsNot Nothing Then
                If Not m.Outline Then Return Nothing
                Return New Pen(ToColor(m.OutlineColor), CSng(Math.Max(1, m.OutlineSize * pixelsPerPoint)))
            End If
            Dim l As ILineSymbol = TryCast(symbol, ILineSymbol)
            If l Is Nothing Then Return Nothing
            Dim pen As New Pen(ToColor(l.Color), CSng(Math.Max(1, l.Width * pixelsPerPoint)))
            If TypeOf l Is ISimpleLineSymbol Then
                Select Case CType(l, ISimpleLineSymbol).Style
                    Case esriSimpleLineStyle.esriSLSDash : pen.DashStyle = DashStyle.Dash
                    Case esriSimpleLineStyle.esriSLSDot : pen.DashStyle = DashStyle.Dot
                    Case esriSimpleLineStyle.esriSLSDashDot : pen.DashStyle = DashStyle.DashDot
                    Case esriSimpleLineStyle.esriSLSDashDotDot : pen.DashStyle = DashStyle.DashDotDot
                End Select
            End If
            Return pen
        End Function

        ''' <summary>
        ''' The brush that fills the symbol: solid or hatched for a simple fill, a linear gradient
        ''' over bounds for a gradient fill, the colour of a marker or text; Nothing for none.
        ''' </summary>
        Public Shared Function ToBrush(symbol As Object, Optional bounds As RectangleF = Nothing) As Brush
            Dim g As IGradientFillSymbol = TryCast(symbol, IGradientFillSymbol)
            If g IsNot Nothing Then
                Dim ramp As IAlgorithmicColorRamp = TryCast(g.ColorRamp, IAlgorithmicColorRamp)
                Dim c0 As Color = If(ramp Is Nothing, ToColor(g.Color), ToColor(ramp.FromColor))
                Dim c1 As Color = If(ramp Is Nothing, c0, ToColor(ramp.ToColor))
                If bounds.Width <= 0 OrElse bounds.Height <= 0 Then Return New SolidBrush(c0)
                ' Every gradient is drawn as one smooth linear blend from FromColor to ToColor.
                ' Style, IntervalCount and GradientPercentage are never read, whereas ArcObjects
                ' draws the gradient in IntervalCount colour bands.
                Return New LinearGradientBrush(bounds, c0, c1, CSng(-g.GradientAngle), True)
            End If
            Dim f As ISimpleFillSymbol = TryCast(symbol, ISimpleFillSymbol)
            If f IsNot Nothing Then
                Dim c As Color = ToColor(f.Color)
                Select Case f.Style
                    Case esriSimpleFillStyle.esriSFSSolid : Return New SolidBrush(c)
                    Case esriSimpleFillStyle.esriSFSHorizontal : Return New HatchBrush(HatchStyle.Horizontal, c, Color.Transparent)
                    Case esriSimpleFillStyle.esriSFSVertical : Return New HatchBrush(HatchStyle.Vertical, c, Color.Transparent)
                    Case esriSimpleFillStyle.esriSFSForwardDiagonal : Return New HatchBrush(HatchStyle.ForwardDiagonal, c, Color.Transparent)
                    Case esriSimpleFillStyle.esriSFSBackwardDiagonal : Return New HatchBrush(HatchStyle.BackwardDiagonal, c, Color.Transparent)
                    Case esriSimpleFillStyle.esriSFSCross : Return New HatchBrush(HatchStyle.Cross, c, Color.Transparent)
                    Case esriSimpleFillStyle.esriSFSDiagonalCross : Return New HatchBrush(HatchStyle.DiagonalCross, c, Color.Transparent)
                    Case Else : Return Nothing
                End Select
            End If
            If TypeOf symbol Is IFillSymbol Then Return New SolidBrush(ToColor(CType(symbol, IFillSymbol).Color))
            If TypeOf symbol Is IMarkerSymbol Then Return New SolidBrush(ToColor(CType(symbol, IMarkerSymbol).Color))
            If TypeOf symbol Is ITextSymbol Then Return New SolidBrush(ToColor(CType(symbol, ITextSymbol).Color))
            Return Nothing
        End Function

        ''' <summary>The font of a text or character marker symbol, at the symbol's size in points.</summary>
        Public Shared Function ToFont(symbol As Object) As Font
            Dim fd As stdole.IFontDisp = Nothing
            Dim size As Double = 10
            If TypeOf symbol Is ITextSymbol Then
                fd = CType(symbol, ITextSymbol).Font : size = CType(symbol, ITextSymbol).Size
            ElseIf TypeOf symbol Is ICharacterMarkerSymbol Then
                fd = CType(symbol, ICharacterMarkerSymbol).Font : size = CType(symbol, ICharacterMarkerSymbol).Size
            End If
            Dim style As FontStyle = FontStyle.Regular
            If fd IsNot Nothing Then
                If fd.Bold Then style = style Or FontStyle.Bold
                If fd.Italic Then style = style Or FontStyle.Italic
                If fd.Underline Then style = style Or FontStyle.Underline
            End If
            Dim name As String = If(fd Is Nothing OrElse String.IsNullOrEmpty(fd.Name), "Arial", fd.Name)
            Return New Font(name, CSng(Math.Max(1, size)), style, GraphicsUnit.Point)
        End Function

        ''' <summary>Strokes and fills a line or fill symbol along path (in pixels).</summary>
        Public Shared Sub DrawShape(g As Graphics, symbol As ISymbol, path As GraphicsPath)
            If TypeOf symbol Is IFillSymbol Then
                Using b As Brush = ToBrush(symbol, path.GetBounds())
                    If b IsNot Nothing Then g.FillPath(b, path)
                End Using
            End If
            Using p As Pen = ToPen(symbol, g.DpiX / 72.0F)
                If p IsNot Nothing Then g.DrawPath(p, path)
            End Using
        End Sub

        ''' <summary>Draws a marker symbol centred on the pixel position at.</summary>
        Public Shared Sub DrawMarker(g As Graphics, symbol As IMarkerSymbol, at As PointF)
            Dim ppp As Single = g.DpiX / 72.0F
            Dim s As Single = CSng(symbol.Size * ppp), h As Single = s / 2
            Dim state As GraphicsState = g.Save()
            g.TranslateTransform(at.X + CSng(symbol.XOffset * ppp), at.Y - CSng(symbol.YOffset * ppp))
            g.RotateTransform(CSng(-symbol.Angle))
            Using b As Brush = ToBrush(symbol), outline As Pen = ToPen(symbol, ppp)
                Dim ch As ICharacterMarkerSymbol = TryCast(symbol, ICharacterMarkerSymbol)
                Dim m As ISimpleMarkerSymbol = TryCast(symbol, ISimpleMarkerSymbol)
                If ch IsNot Nothing Then
                    Using f As Font = ToFont(ch), sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                        g.DrawString(ChrW(ch.CharacterIndex), f, b, 0, 0, sf)
                    End Using
                ElseIf m IsNot Nothing Then
                    Dim shape As New GraphicsPath()
                    Select Case m.Style
                        Case esriSimpleMarkerStyle.esriSMSSquare : shape.AddRectangle(New RectangleF(-h, -h, s, s))
                        Case esriSimpleMarkerStyle.esriSMSDiamond : shape.AddPolygon({New PointF(0, -h), New PointF(h, 0), New PointF(0, h), New PointF(-h, 0)})
                        Case esriSimpleMarkerStyle.esriSMSCross, esriSimpleMarkerStyle.esriSMSX
                            Dim a As Single = If(m.Style = esriSimpleMarkerStyle.esriSMSX, CSng(h / Math.Sqrt(2)), h)
                            Using p As New Pen(CType(b, SolidBrush).Color, Math.Max(1, s / 8))
                                If m.Style = esriSimpleMarkerStyle.esriSMSX Then
                                    g.DrawLine(p, -a, -a, a, a) : g.DrawLine(p, -a, a, a, -a)
                                Else
                                    g.DrawLine(p, -a, 0, a, 0) : g.DrawLine(p, 0, -a, 0, a)
                                End If
                            End Using
                        Case Else : shape.AddEllipse(-h, -h, s, s)
                    End Select
                    If shape.PointCount > 0 Then
                        g.FillPath(b, shape)
                        If outline IsNot Nothing Then g.DrawPath(outline, shape)
                    End If
                    shape.Dispose()
                Else
                    g.FillEllipse(b, -h, -h, s, s)
                End If
            End Using
            g.Restore(state)
        End Sub

        ''' <summary>Draws text with a text symbol, aligned on the pixel position at as the symbol says.</summary>
        Public Shared Sub DrawText(g As Graphics, symbol As ITextSymbol, text As String, at As PointF)
            Using f As Font = ToFont(symbol), b As Brush = ToBrush(symbol)
                Dim sz As SizeF = g.MeasureString(If(text, ""), f, PointF.Empty, StringFormat.GenericTypographic)
                Dim x As Single = at.X, y As Single = at.Y
                Select Case symbol.HorizontalAlignment
                    Case esriTextHorizontalAlignment.esriTHACenter : x -= sz.Width / 2
                    Case esriTextHorizontalAlignment.esriTHARight : x -= sz.Width
                End Select
                Select Case symbol.VerticalAlignment
                    Case esriTextVerticalAlignment.esriTVACenter : y -= sz.Height / 2
                    Case esriTextVerticalAlignment.esriTVABottom : y -= sz.Height
                    Case esriTextVerticalAlignment.esriTVABaseline
                        y -= f.GetHeight(g) * f.FontFamily.GetCellAscent(f.Style) / f.FontFamily.GetLineSpacing(f.Style)
                End Select
                g.DrawString(If(text, ""), f, b, x, y, StringFormat.GenericTypographic)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Stops at esriSLSDashDotDot, while the ArcObjects enum goes on with esriSLSNull and
    ''' esriSLSInsideFrame; ToPen draws any value without a dash case as a solid line.
    ''' </summary>
    Public Enum esriSimpleLineStyle
        esriSLSSolid = 0
        esriSLSDash = 1
        esriSLSDot = 2
        esriSLSDashDot = 3
        esriSLSDashDotDot = 4
    End Enum
    Public Enum esriSimpleMarkerStyle
        esriSMSCircle = 0
        esriSMSSquare = 1
        esriSMSCross = 2
        esriSMSX = 3
        esriSMSDiamond = 4
    End Enum
    ''' <summary>
    ''' Value 1 (esriSFSHollow in ArcObjects) has no member here; ToBrush returns Nothing for any
    ''' style not listed, so such a fill draws only its outline.
    ''' </summary>
    Public Enum esriSimpleFillStyle
        esriSFSSolid = 0
        esriSFSHorizontal = 2
        esriSFSVertical = 3
        esriSFSForwardDiagonal = 4
        esriSFSBackwardDiagonal = 5
        esriSFSCross = 6
        esriSFSDiagonalCross = 7
    End Enum
    ''' <summary>
    ''' Only the linear style exists here, while ArcObjects also has rectangular, circular and
    ''' buffered gradient styles.
    ''' </summary>
    Public Enum esriGradientFillStyle
        esriGFSLinear = 0
    End Enum
    ''' <summary>
    ''' ArcObjects adds esriTHAFull, which this stub lacks; DrawText would place that value as
    ''' left-aligned, since it shifts x only for centre and right.
    ''' </summary>
    Public Enum esriTextHorizontalAlignment
        esriTHALeft = 0
        esriTHACenter = 1
        esriTHARight = 2
    End Enum
    Public Enum esriTextVerticalAlignment
        esriTVATop = 0
        esriTVACenter = 1
        esriTVABaseline = 2
        esriTVABottom = 3
    End Enum
End Namespace
