' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Carto: the graphic elements (line, marker,
' polygon, text and group elements) and the graphics container that the map and the page layout
' share. Only the members the project calls, written from its callers (see the README).
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto
    ''' <summary>
    ''' What every element shares: its geometry, name (empty at first) and custom property. A clone
    ''' is a new element of the same kind with the same values (geometry and symbol shared).
    ''' </summary>
    Public MustInherit Class ElementBase
        Implements IElement, IElementProperties2, IClone
        Public Overridable Property Geometry As IGeometry Implements IElement.Geometry
        Public Property Name As String = "" Implements IElementProperties.Name
        Public Property CustomProperty As Object Implements IElementProperties.CustomProperty
        ''' <summary>The geometry's envelope, widened by 8 pixels of the display for the symbol.</summary>
        Public Sub QueryBounds(Display As IDisplay, Bounds As IEnvelope) Implements IElement.QueryBounds
            Bounds.SetEmpty()
            Dim g As IGeometry = Geometry
            If g Is Nothing OrElse g.IsEmpty Then Return
            Bounds.Union(g.Envelope)
            Dim sd = TryCast(Display, IScreenDisplay)
            If sd Is Nothing Then Return
            Dim pad As Double = sd.DisplayTransformation.ToMapPoint(8, 0).X - sd.DisplayTransformation.ToMapPoint(0, 0).X
            Bounds.Expand(pad, pad, False)
        End Sub
        ''' <summary>Distance in map units from (x, y) to what the element covers.</summary>
        Public Overridable Function DistanceTo(x As Double, y As Double) As Double
            Return GeometryParts.Distance(Geometry, x, y)
        End Function
        Public Overridable Function Copy() As ElementBase
            Return CType(MemberwiseClone(), ElementBase)
        End Function
        Public Function Clone() As IClone Implements IClone.Clone
            Return Copy()
        End Function
    End Class

    Public Class LineElementClass
        Inherits ElementBase
        Implements ILineElement
        Private m_symbol As ILineSymbol
        ''' <summary>As in ArcObjects, the element keeps a copy of the symbol it is given.</summary>
        Public Property Symbol As ILineSymbol Implements ILineElement.Symbol
            Get
                Return m_symbol
            End Get
            Set(value As ILineSymbol)
                Dim c = TryCast(value, IClone)
                m_symbol = If(c Is Nothing, value, CType(c.Clone(), ILineSymbol))
            End Set
        End Property
    End Class
    Public Class MarkerElementClass
        Inherits ElementBase
        Implements IMarkerElement
        Private m_symbol As IMarkerSymbol
        ''' <summary>As in ArcObjects, the element keeps a copy of the symbol it is given.</summary>
        Public Property Symbol As IMarkerSymbol Implements IMarkerElement.Symbol
            Get
                Return m_symbol
            End Get
            Set(value As IMarkerSymbol)
                Dim c = TryCast(value, IClone)
                m_symbol = If(c Is Nothing, value, CType(c.Clone(), IMarkerSymbol))
            End Set
        End Property
    End Class
    Public Class PolygonElementClass
        Inherits ElementBase
        Implements IFillShapeElement
        Private m_symbol As IFillSymbol
        ''' <summary>As in ArcObjects, the element keeps a copy of the symbol it is given.</summary>
        Public Property Symbol As IFillSymbol Implements IFillShapeElement.Symbol
            Get
                Return m_symbol
            End Get
            Set(value As IFillSymbol)
                Dim c = TryCast(value, IClone)
                m_symbol = If(c Is Nothing, value, CType(c.Clone(), IFillSymbol))
            End Set
        End Property
    End Class
    Public Class TextElementClass
        Inherits ElementBase
        Implements ITextElement
        Private m_symbol As ITextSymbol
        ''' <summary>As in ArcObjects, the element keeps a copy of the symbol it is given.</summary>
        Public Property Symbol As ITextSymbol Implements ITextElement.Symbol
            Get
                Return m_symbol
            End Get
            Set(value As ITextSymbol)
                Dim c = TryCast(value, IClone)
                m_symbol = If(c Is Nothing, value, CType(c.Clone(), ITextSymbol))
            End Set
        End Property
        Public Property [Text] As String = "" Implements ITextElement.Text
    End Class

    ''' <summary>
    ''' A group of elements, drawn and found as one. Its geometry is the envelope of its members;
    ''' a clone holds clones of the members.
    ''' </summary>
    Public Class GroupElementClass
        Inherits ElementBase
        Implements IGroupElement
        Private m_elements As New List(Of IElement)
        Public ReadOnly Property Elements As IList(Of IElement)
            Get
                Return m_elements.AsReadOnly()
            End Get
        End Property
        Public Sub AddElement(Element As IElement) Implements IGroupElement.AddElement
            m_elements.Add(Element)
        End Sub
        Public Overrides Property Geometry As IGeometry
            Get
                Dim e As New Envelope()
                For Each el As IElement In m_elements
                    If el.Geometry IsNot Nothing AndAlso Not el.Geometry.IsEmpty Then e.Union(el.Geometry.Envelope)
                Next
                Return e
            End Get
            Set(value As IGeometry)
            End Set
        End Property
        Public Overrides Function DistanceTo(x As Double, y As Double) As Double
            Dim d As Double = Double.MaxValue
            For Each el In m_elements.OfType(Of ElementBase)()
                d = Math.Min(d, el.DistanceTo(x, y))
            Next
            Return d
        End Function
        Public Overrides Function Copy() As ElementBase
            Dim g = CType(MyBase.Copy(), GroupElementClass)
            g.m_elements = m_elements.Select(Function(el) If(TypeOf el Is ElementBase, CType(el, ElementBase).Copy(), el)).ToList()
            Return g
        End Function
    End Class

    Public Class EnumElement
        Implements IEnumElement
        Private ReadOnly m_items As List(Of IElement)
        Private m_pos As Integer
        Public Sub New(items As List(Of IElement))
            m_items = items
        End Sub
        Public Sub Reset() Implements IEnumElement.Reset
            m_pos = 0
        End Sub
        Public Function [Next]() As IElement Implements IEnumElement.Next
            If m_pos >= m_items.Count Then Return Nothing
            m_pos += 1
            Return m_items(m_pos - 1)
        End Function
    End Class

    ''' <summary>
    ''' A graphics container: its elements in drawing order (the last added on top) and the selected
    ''' ones. Reset takes a copy for Next to walk, so elements can be deleted on the way (deleted
    ''' ones are skipped). Adding or deleting an element raises ElementAdded or ElementDeleted with
    ''' it; a deleted element leaves the selection. UpdateElement, called by whoever changed an
    ''' element (its geometry or symbol), raises ElementUpdated.
    ''' </summary>
    Public MustInherit Class GraphicsContainer
        Implements IGraphicsContainer, IGraphicsContainerSelect, IGraphicsContainerEvents_Event
        Private ReadOnly m_elements As New List(Of IElement)
        Private ReadOnly m_selection As New List(Of IElement)
        Private m_cursor As New List(Of IElement)
        Private m_pos As Integer
        Public Event ElementAdded As IGraphicsContainerEvents_ElementAddedEventHandler Implements IGraphicsContainerEvents_Event.ElementAdded
        Public Event ElementDeleted As IGraphicsContainerEvents_ElementDeletedEventHandler Implements IGraphicsContainerEvents_Event.ElementDeleted
        Public Event ElementUpdated As IGraphicsContainerEvents_ElementUpdatedEventHandler Implements IGraphicsContainerEvents_Event.ElementUpdated
        ''' <summary>The elements, bottom first (the host draws them in this order).</summary>
        Public ReadOnly Property Elements As IList(Of IElement)
            Get
                Return m_elements.AsReadOnly()
            End Get
        End Property
        Public ReadOnly Property SelectedElements As IList(Of IElement)
            Get
                Return m_selection.AsReadOnly()
            End Get
        End Property

        Public Sub AddElement(Element As IElement, zorder As Integer) Implements IGraphicsContainer.AddElement
            m_elements.Add(Element)
            RaiseEvent ElementAdded(Element)
        End Sub
        Public Sub DeleteElement(Element As IElement) Implements IGraphicsContainer.DeleteElement
            If Not m_elements.Remove(Element) Then Return
            m_selection.Remove(Element)
            RaiseEvent ElementDeleted(Element)
        End Sub
        Public Sub UpdateElement(Element As IElement) Implements IGraphicsContainer.UpdateElement
            If m_elements.Contains(Element) Then RaiseEvent ElementUpdated(Element)
        End Sub
        Public Sub Reset() Implements IGraphicsContainer.Reset
            m_cursor = m_elements.ToList()
            m_pos = 0
        End Sub
        Public Function [Next]() As IElement Implements IGraphicsContainer.Next
            Do While m_pos < m_cursor.Count
                m_pos += 1
                If m_elements.Contains(m_cursor(m_pos - 1)) Then Return m_cursor(m_pos - 1)
            Loop
            Return Nothing
        End Function
        ''' <summary>The elements within Tolerance (map units) of Point, topmost first; Nothing when none.</summary>
        Public Function LocateElements(Point As IPoint, Tolerance As Double) As IEnumElement Implements IGraphicsContainer.LocateElements
            Dim hits = m_elements.Where(Function(el) TypeOf el Is ElementBase AndAlso CType(el, ElementBase).DistanceTo(Point.X, Point.Y) <= Tolerance).Reverse().ToList()
            Return If(hits.Count = 0, Nothing, New EnumElement(hits))
        End Function
        Public Overridable Function FindFrame(frameObject As Object) As IFrameElement Implements IGraphicsContainer.FindFrame
            Return Nothing
        End Function

        Public ReadOnly Property ElementSelectionCount As Integer Implements IGraphicsContainerSelect.ElementSelectionCount
            Get
                Return m_selection.Count
            End Get
        End Property
        Public ReadOnly Property SelectionBounds(Display As IDisplay) As IEnvelope Implements IGraphicsContainerSelect.SelectionBounds
            Get
                Dim env As New Envelope()
                For Each el As IElement In m_selection
                    Dim b As New Envelope()
                    el.QueryBounds(Display, b)
                    env.Union(b)
                Next
                Return env
            End Get
        End Property
        Public Function SelectedElement(Index As Integer) As IElement Implements IGraphicsContainerSelect.SelectedElement
            Return m_selection(Index)
        End Function
        Public Sub SelectElement(Element As IElement) Implements IGraphicsContainerSelect.SelectElement
            If Not m_selection.Contains(Element) Then m_selection.Add(Element)
        End Sub
        Public Sub UnselectAllElements() Implements IGraphicsContainerSelect.UnselectAllElements
            m_selection.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' The vertices of a geometry part by part (a point is one part of one vertex; an envelope one
    ''' closed ring), and the distance from a place to a geometry.
    ''' </summary>
    Public NotInheritable Class GeometryParts
        Public Shared Function PartsOf(geometry As IGeometry) As List(Of List(Of IPoint))
            Dim parts As New List(Of List(Of IPoint))
            Try
                If geometry Is Nothing OrElse geometry.IsEmpty Then Return parts
                If TypeOf geometry Is IPoint Then
                    parts.Add(New List(Of IPoint) From {CType(geometry, IPoint)})
                ElseIf TypeOf geometry Is IEnvelope Then
                    Dim e = CType(geometry, IEnvelope)
                    parts.Add({Pt(e.XMin, e.YMin), Pt(e.XMin, e.YMax), Pt(e.XMax, e.YMax), Pt(e.XMax, e.YMin), Pt(e.XMin, e.YMin)}.ToList())
                ElseIf TypeOf geometry Is IGeometryCollection Then
                    Dim gc As IGeometryCollection = CType(geometry, IGeometryCollection)
                    For i As Integer = 0 To CInt(gc.GeometryCount) - 1
                        parts.Add(PointsOf(gc.Geometry(i)))
                    Next
                End If
                If parts.Sum(Function(p) p.Count) = 0 Then
                    parts.Clear()
                    parts.Add(PointsOf(geometry))
                End If
            Catch ex As Exception
            End Try
            Return parts
        End Function
        Private Shared Function PointsOf(part As Object) As List(Of IPoint)
            Dim points As New List(Of IPoint)
            Dim pc As IPointCollection = TryCast(part, IPointCollection)
            If pc Is Nothing Then Return points
            For i As Integer = 0 To CInt(pc.PointCount) - 1
                points.Add(CType(pc.Point(i), IPoint))
            Next
            Return points
        End Function
        Private Shared Function Pt(x As Double, y As Double) As IPoint
            Dim p As New Point()
            p.PutCoords(x, y)
            Return p
        End Function
        ''' <summary>Is the geometry an area (polygon or envelope)?</summary>
        Public Shared Function IsArea(geometry As IGeometry) As Boolean
            Return TypeOf geometry Is IEnvelope OrElse (geometry IsNot Nothing AndAlso geometry.GeometryType = esriGeometryType.esriGeometryPolygon)
        End Function
        ''' <summary>Distance from (x, y) to the geometry's vertices and segments; 0 inside an area.</summary>
        Public Shared Function Distance(geometry As IGeometry, x As Double, y As Double) As Double
            Dim best As Double = Double.MaxValue
            Dim inside As Boolean = False
            For Each part In PartsOf(geometry)
                For i As Integer = 0 To part.Count - 1
                    Dim a As IPoint = part(If(i = 0, part.Count - 1, i - 1)), b As IPoint = part(i)
                    If i > 0 OrElse part.Count = 1 Then best = Math.Min(best, SegmentDistance(a.X, a.Y, b.X, b.Y, x, y))
                    If (a.Y > y) <> (b.Y > y) AndAlso x < a.X + (y - a.Y) * (b.X - a.X) / (b.Y - a.Y) Then inside = Not inside
                Next
            Next
            Return If(inside AndAlso IsArea(geometry), 0, best)
        End Function
        Private Shared Function SegmentDistance(x0 As Double, y0 As Double, x1 As Double, y1 As Double, x As Double, y As Double) As Double
            Dim dx As Double = x1 - x0, dy As Double = y1 - y0
            Dim len2 As Double = dx * dx + dy * dy
            Dim t As Double = If(len2 = 0, 0, Math.Max(0, Math.Min(1, ((x - x0) * dx + (y - y0) * dy) / len2)))
            Return Math.Sqrt((x0 + t * dx - x) ^ 2 + (y0 + t * dy - y) ^ 2)
        End Function
    End Class
End Namespace
