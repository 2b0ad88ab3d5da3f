' Stand-in for ESRI ArcObjects: the application, document, map and display types that the host
' (stubs/ArcMap) implements or hands out, and the core geometry they pass around. Only the members
' the project calls, written from its callers (see the README).
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.esriSystem
    Public Interface IUID
        Property Value As Object
    End Interface
    ''' <summary>A class or interface id, as "{guid}" text or a ProgId.</summary>
    Public Class UID
        Implements IUID
        Public Property Value As Object Implements IUID.Value
    End Class
    Public Class UIDClass
        Inherits UID
    End Class
End Namespace

Namespace ESRI.ArcGIS.Framework
    Public Interface IDocument
    End Interface
    Public Interface IApplication
        ReadOnly Property Document As IDocument
        ReadOnly Property hWnd As Integer
        Function FindExtensionByCLSID(extensionCLSID As UID) As Object
    End Interface
End Namespace

Namespace ESRI.ArcGIS.ArcMapUI
    Public Interface IMxApplication
    End Interface
    Public Interface IMxDocument
        Property FocusMap As IMap
        Property ActiveView As IActiveView
        ReadOnly Property PageLayout As IPageLayout
        Property SearchTolerance As Double
        Sub UpdateContents()
    End Interface
    ''' <summary>
    ''' The map document: one focus map, which is also the active view. Replacing either raises
    ''' ActiveViewChanged.
    ''' </summary>
    Public Class MxDocument
        Implements IDocument, IMxDocument, IDocumentEvents_Event
        Public Event ContentsChanged As EventHandler
        Public Event ActiveViewChanged As IDocumentEvents_ActiveViewChangedEventHandler Implements IDocumentEvents_Event.ActiveViewChanged
        Private m_map As IMap = New Map()
        Public Property FocusMap As IMap Implements IMxDocument.FocusMap
            Get
                Return m_map
            End Get
            Set(value As IMap)
                m_map = value
                RaiseEvent ActiveViewChanged()
            End Set
        End Property
        Private m_view As IActiveView
        Public Property ActiveView As IActiveView Implements IMxDocument.ActiveView
            Get
                Return If(m_view, CType(FocusMap, IActiveView))
            End Get
            Set(value As IActiveView)
                m_view = value
                RaiseEvent ActiveViewChanged()
            End Set
        End Property
        Public ReadOnly Property PageLayout As IPageLayout = New PageLayout() Implements IMxDocument.PageLayout
        Public Property SearchTolerance As Double = 5 Implements IMxDocument.SearchTolerance
        ''' <summary>Tells the table of contents, and the focus map's listeners, that the layers changed.</summary>
        Public Sub UpdateContents() Implements IMxDocument.UpdateContents
            RaiseEvent ContentsChanged(Me, EventArgs.Empty)
            Dim pMap As Map = TryCast(m_map, Map)
            If pMap IsNot Nothing Then pMap.RaiseContentsChanged()
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.Carto
    Public Interface ILayer
        Property Name As String
        ReadOnly Property Valid As Boolean
        Property Visible As Boolean
    End Interface
    Public Interface IEnumLayer
        Sub Reset()
        Function [Next]() As ILayer
    End Interface
    Public Interface IMap
        Property Name As String
        ReadOnly Property LayerCount As Integer
        ReadOnly Property Layer(index As Integer) As ILayer
        ReadOnly Property Layers(Optional uid As UID = Nothing, Optional recursive As Boolean = False) As IEnumLayer
        Property SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
        Sub AddLayer(layer As ILayer)
        Sub DeleteLayer(layer As ILayer)
        ReadOnly Property BasicGraphicsLayer As IGraphicsLayer
    End Interface
    Public Interface IGraphicsLayer
    End Interface
    Public Interface IActiveView
        ReadOnly Property ScreenDisplay As IScreenDisplay
        Property Extent As IEnvelope
        Sub Refresh()
        Sub PartialRefresh(phase As esriViewDrawPhase, data As Object, envelope As IEnvelope)
    End Interface
    Public Interface IPageLayout
        ReadOnly Property Page As IPage
    End Interface
    Public Enum esriViewDrawPhase
        esriViewNone = 0
        esriViewBackground = 1
        esriViewGeography = 2
        esriViewGeoSelection = 4
        esriViewGraphics = 8
        esriViewGraphicSelection = 16
        esriViewForeground = 32
    End Enum

    ''' <summary>
    ''' A view the host draws: its graphics (see GraphicsContainer), its screen display, which maps
    ''' the host's view pixels to the view's units, and the extent shown. Refreshing drops what was
    ''' drawn straight onto the display and raises Invalidated.
    ''' </summary>
    Public MustInherit Class ActiveView
        Inherits GraphicsContainer
        Implements IActiveView
        ''' <summary>Raised when the view must be drawn again.</summary>
        Public Event Invalidated As EventHandler
        Public ReadOnly Property ScreenDisplay As IScreenDisplay = New ScreenDisplay() Implements IActiveView.ScreenDisplay
        Public Property Extent As IEnvelope Implements IActiveView.Extent
            Get
                Return ScreenDisplay.DisplayTransformation.VisibleBounds
            End Get
            Set(value As IEnvelope)
                ScreenDisplay.DisplayTransformation.VisibleBounds = value
            End Set
        End Property
        Public Sub Refresh() Implements IActiveView.Refresh
            CType(ScreenDisplay, ScreenDisplay).Drawings.Clear()
            RaiseEvent Invalidated(Me, EventArgs.Empty)
        End Sub
        Public Sub PartialRefresh(phase As esriViewDrawPhase, data As Object, envelope As IEnvelope) Implements IActiveView.PartialRefresh
            Refresh()
        End Sub
    End Class

    ''' <summary>The page layout: its graphics, its page, and the frame of each map it is asked for.</summary>
    Public Class PageLayout
        Inherits ActiveView
        Implements IPageLayout
        Private ReadOnly m_frames As New Dictionary(Of IMap, MapFrame)
        Public ReadOnly Property Page As IPage = New Page() Implements IPageLayout.Page
        ''' <summary>The map frame showing a map (the frame object); Nothing for anything else.</summary>
        Public Overrides Function FindFrame(frameObject As Object) As IFrameElement
            Dim pMap = TryCast(frameObject, IMap)
            If pMap Is Nothing Then Return Nothing
            If Not m_frames.ContainsKey(pMap) Then m_frames(pMap) = New MapFrame(pMap)
            Return m_frames(pMap)
        End Function
    End Class
    ''' <summary>The layout's page, measured in inches (ArcMap's default page unit).</summary>
    Public Class Page
        Implements IPage
        Public Property Units As ESRI.ArcGIS.esriSystem.esriUnits = ESRI.ArcGIS.esriSystem.esriUnits.esriInches Implements IPage.Units
    End Class
    ''' <summary>
    ''' The frame of a map on the layout. Its scale is the map's: the map units (metres, or the
    ''' projected system's unit) across the view over the view's width on a 96 dpi screen.
    ''' </summary>
    Public Class MapFrame
        Implements IMapFrame
        Private ReadOnly m_map As IMap
        Public Sub New(map As IMap)
            m_map = map
        End Sub
        Public Property MapScale As Double Implements IMapFrame.MapScale
            Get
                Dim pView = TryCast(m_map, IActiveView)
                If pView Is Nothing OrElse pView.Extent Is Nothing Then Return 0
                Return pView.Extent.Width * MetersPerUnit() / ScreenWidthMeters(pView)
            End Get
            Set(value As Double)
                Dim pView = TryCast(m_map, IActiveView)
                Dim e As IEnvelope = pView.Extent
                If e Is Nothing OrElse value <= 0 OrElse MapScale <= 0 Then Return
                Dim f As Double = value / MapScale
                e.Expand(f, f, True)
                pView.Extent = e
            End Set
        End Property
        Private Function MetersPerUnit() As Double
            Try
                Dim pcs As Object = TryCast(m_map.SpatialReference, IProjectedCoordinateSystem)
                If pcs IsNot Nothing Then Return CDbl(pcs.CoordinateUnit.MetersPerUnit)
            Catch ex As Exception
            End Try
            Return 1
        End Function
        Private Shared Function ScreenWidthMeters(pView As IActiveView) As Double
            Dim t = TryCast(pView.ScreenDisplay.DisplayTransformation, DisplayTransformation)
            Dim pixels As Double = If(t Is Nothing, 800, Math.Max(1, t.DeviceFrame.Width))
            Return pixels / 96 * 0.0254
        End Function
    End Class

    ''' <summary>
    ''' The map: its layers in drawing order (first on top), its graphics and the visible extent.
    ''' It is its own basic graphics layer. Adding or deleting a layer raises ItemAdded or
    ''' ItemDeleted with the layer.
    ''' </summary>
    Public Class Map
        Inherits ActiveView
        Implements IMap, IGraphicsLayer, IActiveViewEvents_Event, IMapEvents_Event
        Private ReadOnly m_layers As New List(Of ILayer)
        Public Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler Implements IActiveViewEvents_Event.ItemAdded
        Public Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler Implements IActiveViewEvents_Event.ItemDeleted
        Public Event ContentsChanged As IActiveViewEvents_ContentsChangedEventHandler Implements IActiveViewEvents_Event.ContentsChanged
        ''' <summary>Raises ContentsChanged (the document's UpdateContents calls it).</summary>
        Public Sub RaiseContentsChanged()
            RaiseEvent ContentsChanged()
        End Sub
        Public Property Name As String = "Layers" Implements IMap.Name
        Public Property SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference Implements IMap.SpatialReference

        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return m_layers.Count
            End Get
        End Property
        Public ReadOnly Property Layer(index As Integer) As ILayer Implements IMap.Layer
            Get
                Return m_layers(index)
            End Get
        End Property
        ''' <summary>The layers whose type is the uid's interface (by name, e.g. "{...}" of IRasterLayer) or all.</summary>
        Public ReadOnly Property Layers(Optional uid As UID = Nothing, Optional recursive As Boolean = False) As IEnumLayer Implements IMap.Layers
            Get
                Return New EnumLayer(m_layers.Where(Function(l) LayerFilter.Matches(l, uid)).ToList())
            End Get
        End Property
        ''' <summary>
        ''' Adds a layer on top. As in ArcMap, a map without a coordinate system takes the first
        ''' projected or geographic one a layer brings.
        ''' </summary>
        Public Sub AddLayer(layer As ILayer) Implements IMap.AddLayer
            m_layers.Insert(0, layer)
            Dim sr = If(TypeOf layer Is IGeoDataset, CType(layer, IGeoDataset).SpatialReference, Nothing)
            If SpatialReference Is Nothing AndAlso (TypeOf sr Is IProjectedCoordinateSystem OrElse TypeOf sr Is IGeographicCoordinateSystem) Then SpatialReference = sr
            If m_layers.Count = 1 OrElse ScreenDisplay.DisplayTransformation.VisibleBounds Is Nothing Then
                Dim g = TryCast(layer, IGeoDataset)
                If g IsNot Nothing AndAlso g.Extent IsNot Nothing Then Extent = g.Extent
            End If
            Refresh()
            RaiseEvent ItemAdded(layer)
        End Sub
        Public Sub DeleteLayer(layer As ILayer) Implements IMap.DeleteLayer
            If m_layers.Remove(layer) Then RaiseEvent ItemDeleted(layer)
            Refresh()
        End Sub
        ''' <summary>The map's own graphics layer is the map itself.</summary>
        Public ReadOnly Property BasicGraphicsLayer As IGraphicsLayer Implements IMap.BasicGraphicsLayer
            Get
                Return Me
            End Get
        End Property
    End Class

    Public Class EnumLayer
        Implements IEnumLayer
        Private ReadOnly m_items As List(Of ILayer)
        Private m_pos As Integer
        Public Sub New(items As List(Of ILayer))
            m_items = items
        End Sub
        Public Sub Reset() Implements IEnumLayer.Reset
            m_pos = 0
        End Sub
        Public Function [Next]() As ILayer Implements IEnumLayer.Next
            If m_pos >= m_items.Count Then Return Nothing
            m_pos += 1
            Return m_items(m_pos - 1)
        End Function
    End Class

    ''' <summary>Interface ids the callers put in a UID to filter layers, mapped to layer types.</summary>
    Public Class LayerFilter
        Public Shared ReadOnly Ids As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase) From {
            {"{40A9E885-5533-11D0-98BE-00805F7CED21}", GetType(IFeatureLayer)},
            {"{D02371C7-35F7-11D2-B1F2-00C04F8EDEFF}", GetType(IRasterLayer)},
            {"{FE308F36-BDCA-11D1-A523-0000F8774F0F}", GetType(ITinLayer)},
            {"{34C20002-4D3C-11D0-92D8-00805F7C28B0}", GetType(ILayer)},
            {"{6CA416B1-E160-11D2-9F4E-00C04F6BC78E}", GetType(IGeoDataset)}}
        Public Shared Function Matches(layer As ILayer, uid As UID) As Boolean
            If uid Is Nothing OrElse uid.Value Is Nothing Then Return True
            Dim t As Type = Nothing
            If Not Ids.TryGetValue(CStr(uid.Value), t) Then Return True
            Return t.IsInstanceOfType(layer)
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.Display
    ''' <summary>The view's display. (The drawing members belong to IDisplay in ArcObjects.)</summary>
    Public Interface IScreenDisplay
        Inherits IDisplay
        ReadOnly Property hDC As Integer
        ReadOnly Property ActiveCache As Short
        ReadOnly Property DisplayTransformation As IDisplayTransformation
        Sub StartDrawing(hDC As Integer, cacheID As Short)
        Sub FinishDrawing()
        Sub SetSymbol(Symbol As ISymbol)
        Sub DrawPoint(Geometry As IGeometry)
        Sub DrawPolyline(Geometry As IGeometry)
        Sub DrawPolygon(Geometry As IGeometry)
    End Interface
    Public Interface IDisplayTransformation
        Inherits ITransformation
        Property VisibleBounds As IEnvelope
        Function ToMapPoint(X As Integer, Y As Integer) As IPoint
        Sub FromMapPoint(mapPoint As IPoint, ByRef X As Integer, ByRef Y As Integer)
    End Interface
    ''' <summary>
    ''' The view's display: its transformation (size in pixels, extent shown) and what is drawn
    ''' straight onto it. Each Draw call adds its shape, with the symbol last set, to Drawings and
    ''' raises Drawn; the host draws them over the view. StartDrawing begins a new set (the last
    ''' set is dropped), and a refresh of the view drops them too.
    ''' </summary>
    Public Class ScreenDisplay
        Implements IScreenDisplay
        Private m_symbol As ISymbol
        Public ReadOnly Property DisplayTransformation As IDisplayTransformation = New DisplayTransformation() Implements IScreenDisplay.DisplayTransformation
        Public ReadOnly Property hDC As Integer Implements IScreenDisplay.hDC
        Public ReadOnly Property ActiveCache As Short Implements IScreenDisplay.ActiveCache
        Public ReadOnly Property Drawings As New List(Of KeyValuePair(Of ISymbol, IGeometry))
        Public Event Drawn As EventHandler
        ''' <summary>
        ''' The pointer on the view as the host last reported it: its place in pixels and the mouse
        ''' buttons held (1 left, 2 right, 4 middle; 0 none). A rubber band follows it.
        ''' </summary>
        Public Property PointerPosition As System.Drawing.Point
        Public Property PointerButtons As Integer
        Public Sub StartDrawing(hDC As Integer, cacheID As Short) Implements IScreenDisplay.StartDrawing
            Drawings.Clear()
        End Sub
        Public Sub FinishDrawing() Implements IScreenDisplay.FinishDrawing
            RaiseEvent Drawn(Me, EventArgs.Empty)
        End Sub
        Public Sub SetSymbol(Symbol As ISymbol) Implements IScreenDisplay.SetSymbol
            m_symbol = Symbol
        End Sub
        Public Sub DrawPoint(Geometry As IGeometry) Implements IScreenDisplay.DrawPoint
            Draw(Geometry)
        End Sub
        Public Sub DrawPolyline(Geometry As IGeometry) Implements IScreenDisplay.DrawPolyline
            Draw(Geometry)
        End Sub
        Public Sub DrawPolygon(Geometry As IGeometry) Implements IScreenDisplay.DrawPolygon
            Draw(Geometry)
        End Sub
        Private Sub Draw(geometry As IGeometry)
            Drawings.Add(New KeyValuePair(Of ISymbol, IGeometry)(m_symbol, geometry))
            RaiseEvent Drawn(Me, EventArgs.Empty)
        End Sub
    End Class
    ''' <summary>Pixels to map units: the visible bounds fill the device frame, keeping the aspect.</summary>
    Public Class DisplayTransformation
        Implements IDisplayTransformation
        Public Property DeviceFrame As New System.Drawing.Size(800, 600)
        Public Property VisibleBounds As IEnvelope Implements IDisplayTransformation.VisibleBounds
        Private Function Scale(ByRef x0 As Double, ByRef y1 As Double) As Double
            Dim b As IEnvelope = VisibleBounds
            If b Is Nothing Then x0 = 0 : y1 = DeviceFrame.Height : Return 1
            Dim s As Double = Math.Max(b.Width / Math.Max(1, DeviceFrame.Width), b.Height / Math.Max(1, DeviceFrame.Height))
            If s <= 0 Then s = 1
            x0 = (b.XMin + b.XMax) / 2 - s * DeviceFrame.Width / 2
            y1 = (b.YMin + b.YMax) / 2 + s * DeviceFrame.Height / 2
            Return s
        End Function
        Public Function ToMapPoint(X As Integer, Y As Integer) As IPoint Implements IDisplayTransformation.ToMapPoint
            Dim x0, y1 As Double
            Dim s As Double = Scale(x0, y1)
            Dim p As New Point()
            p.PutCoords(x0 + X * s, y1 - Y * s)
            Return p
        End Function
        Public Sub FromMapPoint(mapPoint As IPoint, ByRef X As Integer, ByRef Y As Integer) Implements IDisplayTransformation.FromMapPoint
            Dim x0, y1 As Double
            Dim s As Double = Scale(x0, y1)
            X = CInt(Math.Round((mapPoint.X - x0) / s))
            Y = CInt(Math.Round((y1 - mapPoint.Y) / s))
        End Sub
    End Class
End Namespace
