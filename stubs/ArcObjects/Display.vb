' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Display: colours, colour ramps and the drawing
' feedbacks, with the members the project calls, written from its callers (see the README). The
' symbols are in Symbols.vb; the screen display and its transformation in Host.vb.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Display
    Public Interface IColor
        ''' <summary>The colour as one number: red in the low byte, then green, then blue.</summary>
        Property RGB As Integer
        ''' <summary>Alpha: 0 is transparent, 255 opaque.</summary>
        Property Transparency As Byte
    End Interface
    Public Interface IRgbColor
        Inherits IColor
        Property Red As Integer
        Property Green As Integer
        Property Blue As Integer
    End Interface

    ''' <summary>A colour by its red, green and blue parts (0 to 255 each), opaque unless told.</summary>
    Public Class RgbColor
        Implements IRgbColor
        Private m_r, m_g, m_b As Integer
        Public Property Transparency As Byte = 255 Implements IColor.Transparency
        Public Property Red As Integer Implements IRgbColor.Red
            Get
                Return m_r
            End Get
            Set(value As Integer)
                m_r = Math.Max(0, Math.Min(255, value))
            End Set
        End Property
        Public Property Green As Integer Implements IRgbColor.Green
            Get
                Return m_g
            End Get
            Set(value As Integer)
                m_g = Math.Max(0, Math.Min(255, value))
            End Set
        End Property
        Public Property Blue As Integer Implements IRgbColor.Blue
            Get
                Return m_b
            End Get
            Set(value As Integer)
                m_b = Math.Max(0, Math.Min(255, value))
            End Set
        End Property
        ''' <summary>Only the three low bytes count; a higher byte given here is dropped.</summary>
        Public Property RGB As Integer Implements IColor.RGB
            Get
                Return m_r Or (m_g << 8) Or (m_b << 16)
            End Get
            Set(value As Integer)
                m_r = value And &HFF : m_g = (value >> 8) And &HFF : m_b = (value >> 16) And &HFF
            End Set
        End Property
        ''' <summary>A copy of any colour (symbols and ramps keep copies, as ArcObjects does).</summary>
        Public Shared Function CopyOf(c As IColor) As IColor
            If c Is Nothing Then Return Nothing
            Return New RgbColor With {.RGB = c.RGB, .Transparency = c.Transparency}
        End Function
    End Class
    Public Class RgbColorClass
        Inherits RgbColor
    End Class

    Public Interface IColorRamp
        Property Size As Integer
        ReadOnly Property Color(index As Integer) As IColor
        Sub CreateRamp(ByRef ok As Boolean)
    End Interface
    Public Interface IAlgorithmicColorRamp
        Inherits IColorRamp
        Property FromColor As IColor
        Property ToColor As IColor
        Property Algorithm As esriColorRampAlgorithm
    End Interface

    ''' <summary>
    ''' Size colours from FromColor to ToColor, spaced evenly in hue, saturation and value (the hue
    ''' going the short way round). CreateRamp makes them; Color(i) reads them.
    ''' </summary>
    Public Class AlgorithmicColorRamp
        Implements IAlgorithmicColorRamp
        Private m_from, m_to As IColor
        Private ReadOnly m_colors As New List(Of IColor)
        Public Property Size As Integer Implements IColorRamp.Size
        Public Property Algorithm As esriColorRampAlgorithm Implements IAlgorithmicColorRamp.Algorithm
        Public Property FromColor As IColor Implements IAlgorithmicColorRamp.FromColor
            Get
                Return RgbColor.CopyOf(m_from)
            End Get
            Set(value As IColor)
                m_from = RgbColor.CopyOf(value)
            End Set
        End Property
        Public Property ToColor As IColor Implements IAlgorithmicColorRamp.ToColor
            Get
                Return RgbColor.CopyOf(m_to)
            End Get
            Set(value As IColor)
                m_to = RgbColor.CopyOf(value)
            End Set
        End Property
        Public ReadOnly Property Color(index As Integer) As IColor Implements IColorRamp.Color
            Get
                Return RgbColor.CopyOf(m_colors(index))
            End Get
        End Property
        ''' <summary>ok is False (and no colours are made) without both end colours or a size.</summary>
        Public Sub CreateRamp(ByRef ok As Boolean) Implements IColorRamp.CreateRamp
            m_colors.Clear()
            ok = m_from IsNot Nothing AndAlso m_to IsNot Nothing AndAlso Size > 0
            If Not ok Then Return
            Dim h0, s0, v0, h1, s1, v1 As Double
            ToHsv(m_from.RGB, h0, s0, v0)
            ToHsv(m_to.RGB, h1, s1, v1)
            If s0 = 0 Then h0 = h1
            If s1 = 0 Then h1 = h0
            Dim dh As Double = h1 - h0
            If dh > 180 Then dh -= 360
            If dh < -180 Then dh += 360
            For i As Integer = 0 To Size - 1
                Dim t As Double = If(Size = 1, 0, i / (Size - 1))
                Dim c As New RgbColor With {.RGB = FromHsv((h0 + t * dh + 360) Mod 360, s0 + t * (s1 - s0), v0 + t * (v1 - v0))}
                c.Transparency = CByte(Math.Round(m_from.Transparency + t * (CInt(m_to.Transparency) - m_from.Transparency)))
                m_colors.Add(c)
            Next
        End Sub
        Private Shared Sub ToHsv(rgb As Integer, ByRef h As Double, ByRef s As Double, ByRef v As Double)
            Dim r As Double = (rgb And &HFF) / 255, g As Double = ((rgb >> 8) And &HFF) / 255, b As Double = ((rgb >> 16) And &HFF) / 255
            Dim mx As Double = Math.Max(r, Math.Max(g, b)), mn As Double = Math.Min(r, Math.Min(g, b)), d As Double = mx - mn
            v = mx
            s = If(mx = 0, 0, d / mx)
            If d = 0 Then
                h = 0
            ElseIf mx = r Then
                h = 60 * (((g - b) / d + 6) Mod 6)
            ElseIf mx = g Then
                h = 60 * ((b - r) / d + 2)
            Else
                h = 60 * ((r - g) / d + 4)
            End If
        End Sub
        Private Shared Function FromHsv(h As Double, s As Double, v As Double) As Integer
            Dim c As Double = v * s, x As Double = c * (1 - Math.Abs((h / 60) Mod 2 - 1)), m As Double = v - c
            Dim r, g, b As Double
            Select Case CInt(Math.Floor(h / 60)) Mod 6
                Case 0 : r = c : g = x
                Case 1 : r = x : g = c
                Case 2 : g = c : b = x
                Case 3 : g = x : b = c
                Case 4 : r = x : b = c
                Case Else : r = c : b = x
            End Select
            Return CInt(Math.Round((r + m) * 255)) Or (CInt(Math.Round((g + m) * 255)) << 8) Or (CInt(Math.Round((b + m) * 255)) << 16)
        End Function
    End Class
    Public Class AlgorithmicColorRampClass
        Inherits AlgorithmicColorRamp
    End Class

    ''' <summary>A surface drawn on (the screen display, in Host.vb, is one).</summary>
    Public Interface IDisplay
    End Interface
    ''' <summary>Device to map units (the display transformation, in Host.vb, is one).</summary>
    Public Interface ITransformation
    End Interface

    Public Interface IDisplayFeedback
        Property Display As IScreenDisplay
        Property Symbol As ISymbol
        Sub MoveTo(Point As IPoint)
        Sub Refresh(hDC As Integer)
    End Interface
    Public Interface INewLineFeedback
        Inherits IDisplayFeedback
        Sub Start(Point As IPoint)
        Sub AddPoint(Point As IPoint)
        Function [Stop]() As IPolyline
    End Interface
    Public Interface INewPolygonFeedback
        Inherits IDisplayFeedback
        Sub Start(Point As IPoint)
        Sub AddPoint(Point As IPoint)
        Function [Stop]() As IPolygon
    End Interface

    ''' <summary>
    ''' A sketch followed on the display: the vertices given by Start and AddPoint (a vertex on the
    ''' last one is not added twice) and a rubber segment to the last MoveTo point. Each change
    ''' draws the sketch, with the symbol or a plain line, as the display's drawing of the moment;
    ''' stopping clears it.
    ''' </summary>
    Public MustInherit Class SketchFeedback
        Implements IDisplayFeedback
        Protected ReadOnly Vertices As New List(Of IPoint)
        Private m_moved As IPoint
        Public Property Display As IScreenDisplay Implements IDisplayFeedback.Display
        Public Property Symbol As ISymbol Implements IDisplayFeedback.Symbol
        ''' <summary>True when the sketch closes back to its first vertex (a polygon).</summary>
        Private ReadOnly m_closed As Boolean
        Protected Sub New(closed As Boolean)
            m_closed = closed
        End Sub

        Protected Sub Begin(p As IPoint)
            Vertices.Clear() : m_moved = Nothing
            Add(p)
        End Sub
        Protected Sub Add(p As IPoint)
            If p Is Nothing Then Return
            Dim last As IPoint = Vertices.LastOrDefault()
            If last Is Nothing OrElse last.X <> p.X OrElse last.Y <> p.Y Then Vertices.Add(CopyOf(p))
            Refresh(0)
        End Sub
        Public Sub MoveTo(Point As IPoint) Implements IDisplayFeedback.MoveTo
            m_moved = CopyOf(Point)
            Refresh(0)
        End Sub
        Public Sub Refresh(hDC As Integer) Implements IDisplayFeedback.Refresh
            If Display Is Nothing OrElse Vertices.Count = 0 Then Return
            Dim pts As New List(Of IPoint)(Vertices)
            If m_moved IsNot Nothing Then pts.Add(m_moved)
            If m_closed AndAlso pts.Count > 2 Then pts.Add(pts(0))
            Display.StartDrawing(Display.hDC, Display.ActiveCache)
            Display.SetSymbol(If(Symbol, New SimpleLineSymbol()))
            Display.DrawPolyline(Shape(New Polyline(), pts))
            Display.FinishDrawing()
        End Sub
        ''' <summary>Ends the sketch: clears it from the display and hands back its vertices.</summary>
        Protected Function Finish() As List(Of IPoint)
            If Display IsNot Nothing Then
                Display.StartDrawing(Display.hDC, Display.ActiveCache)
                Display.FinishDrawing()
            End If
            Dim pts As New List(Of IPoint)(Vertices)
            Vertices.Clear() : m_moved = Nothing
            Return pts
        End Function
        ''' <summary>Puts the points into the shape (a new polyline or polygon) and returns it.</summary>
        Friend Shared Function Shape(Of T)(geometry As T, pts As IEnumerable(Of IPoint)) As T
            Dim pc As IPointCollection = geometry
            For Each p As IPoint In pts
                pc.AddPoint(p)
            Next
            Return geometry
        End Function
        Friend Shared Function CopyOf(p As IPoint) As IPoint
            If p Is Nothing Then Return Nothing
            Dim c As New Point()
            c.PutCoords(p.X, p.Y)
            c.Z = p.Z
            c.SpatialReference = p.SpatialReference
            Return c
        End Function
    End Class

    ''' <summary>Sketches a polyline; Stop gives it (Nothing with fewer than two vertices).</summary>
    Public Class NewLineFeedback
        Inherits SketchFeedback
        Implements INewLineFeedback
        Public Sub New()
            MyBase.New(False)
        End Sub
        Public Sub Start(Point As IPoint) Implements INewLineFeedback.Start
            Begin(Point)
        End Sub
        Public Sub AddPoint(Point As IPoint) Implements INewLineFeedback.AddPoint
            Add(Point)
        End Sub
        Public Function [Stop]() As IPolyline Implements INewLineFeedback.Stop
            Dim pts As List(Of IPoint) = Finish()
            If pts.Count < 2 Then Return Nothing
            Return Shape(New Polyline(), pts)
        End Function
    End Class
    Public Class NewLineFeedbackClass
        Inherits NewLineFeedback
    End Class

    ''' <summary>
    ''' Sketches a polygon; Stop gives it closed, the first vertex repeated at the end (Nothing with
    ''' fewer than three vertices).
    ''' </summary>
    Public Class NewPolygonFeedback
        Inherits SketchFeedback
        Implements INewPolygonFeedback
        Public Sub New()
            MyBase.New(True)
        End Sub
        Public Sub Start(Point As IPoint) Implements INewPolygonFeedback.Start
            Begin(Point)
        End Sub
        Public Sub AddPoint(Point As IPoint) Implements INewPolygonFeedback.AddPoint
            Add(Point)
        End Sub
        Public Function [Stop]() As IPolygon Implements INewPolygonFeedback.Stop
            Dim pts As List(Of IPoint) = Finish()
            If pts.Count < 3 Then Return Nothing
            pts.Add(CopyOf(pts(0)))
            Return Shape(New Polygon(), pts)
        End Function
    End Class
    Public Class NewPolygonFeedbackClass
        Inherits NewPolygonFeedback
    End Class

    Public Interface IRubberBand
        Function TrackNew(ScreenDisplay As IScreenDisplay, Symbol As ISymbol) As IGeometry
    End Interface

    ''' <summary>
    ''' TrackNew, called on a mouse press, follows the pointer that the host reports on the screen
    ''' display (ScreenDisplay.PointerPosition and PointerButtons) until the buttons are released,
    ''' and returns the line from the press point to the release point (of length 0 for a click).
    ''' </summary>
    Public Class RubberLine
        Implements IRubberBand
        Public Function TrackNew(ScreenDisplay As IScreenDisplay, Symbol As ISymbol) As IGeometry Implements IRubberBand.TrackNew
            Dim display As ScreenDisplay = CType(ScreenDisplay, ScreenDisplay)
            Dim here As Func(Of IPoint) = Function() display.DisplayTransformation.ToMapPoint(display.PointerPosition.X, display.PointerPosition.Y)
            Dim first As IPoint = here()
            Dim feedback As New NewLineFeedback With {.Display = display, .Symbol = Symbol}
            feedback.Start(first)
            Do While display.PointerButtons <> 0
                Application.DoEvents()
                feedback.MoveTo(here())
                Threading.Thread.Sleep(15)
            Loop
            feedback.Stop()
            Return SketchFeedback.Shape(New Polyline(), {first, here()})
        End Function
    End Class
    Public Class RubberLineClass
        Inherits RubberLine
    End Class

    Public Enum esriColorRampAlgorithm
        esriHSVAlgorithm = 0
    End Enum
    Public Enum esriScreenCache
        esriAllScreenCaches = -2
    End Enum
End Namespace
