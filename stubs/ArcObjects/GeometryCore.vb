' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Geometry: the core geometry types (geometry,
' point, envelope) with the members the project calls, written from its callers (see the README).
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry
    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        esriGeometryPath = 6
        esriGeometryAny = 7
        esriGeometryMultiPatch = 9
        esriGeometryRing = 11
        esriGeometryLine = 13
        esriGeometryBag = 17
    End Enum

    Public Interface IGeometry
        ReadOnly Property GeometryType As esriGeometryType
        Property SpatialReference As ISpatialReference
        ReadOnly Property Envelope As IEnvelope
        ReadOnly Property IsEmpty As Boolean
        Sub SetEmpty()
        Sub Project(newReferenceSystem As ISpatialReference)
    End Interface
    Public Interface IPoint
        Inherits IGeometry
        Property X As Double
        Property Y As Double
        Property Z As Double
        Sub PutCoords(X As Double, Y As Double)
        Sub QueryCoords(ByRef X As Double, ByRef Y As Double)
    End Interface
    ''' <summary>Whether a geometry carries Z values.</summary>
    Public Interface IZAware
        Property ZAware As Boolean
    End Interface
    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin As Double
        Property XMax As Double
        Property YMin As Double
        Property YMax As Double
        Property Width As Double
        Property Height As Double
        Property LowerLeft As IPoint
        Property UpperRight As IPoint
        Sub PutCoords(XMin As Double, YMin As Double, XMax As Double, YMax As Double)
        Sub QueryCoords(ByRef XMin As Double, ByRef YMin As Double, ByRef XMax As Double, ByRef YMax As Double)
        Sub Expand(dx As Double, dy As Double, asRatio As Boolean)
        Sub Union(inEnvelope As IEnvelope)
        Sub Intersect(inEnvelope As IEnvelope)
    End Interface

    ''' <summary>What every geometry shares: its spatial reference, Z awareness, emptiness, copying.</summary>
    Partial Public MustInherit Class GeometryBase
        Implements IGeometry, IZAware, IClone
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
        Public Property ZAware As Boolean Implements IZAware.ZAware
        Public MustOverride ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
        Public MustOverride ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
        Public MustOverride ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
        Public MustOverride Sub SetEmpty() Implements IGeometry.SetEmpty
        ''' <summary>Coordinates stay as they are: every layer here shares one coordinate system.</summary>
        Public Sub Project(newReferenceSystem As ISpatialReference) Implements IGeometry.Project
            SpatialReference = newReferenceSystem
        End Sub
        ''' <summary>A copy of the geometry (the spatial reference is shared, as ArcObjects does).</summary>
        Public Overridable Function Clone() As IClone Implements IClone.Clone
            Return CType(MemberwiseClone(), IClone)
        End Function
    End Class

    Public Class Point
        Inherits GeometryBase
        Implements IPoint
        Private m_empty As Boolean = True
        ''' <summary>
        ''' On an empty point (new, or after SetEmpty) X and Y read 0 here. An empty ArcObjects
        ''' point reports NaN for them, so a caller that tests for NaN to spot an unset point will
        ''' not find one with this stub.
        ''' </summary>
        Private m_x, m_y As Double
        Public Property X As Double Implements IPoint.X
            Get
                Return m_x
            End Get
            Set(value As Double)
                m_x = value : m_empty = False
            End Set
        End Property
        Public Property Y As Double Implements IPoint.Y
            Get
                Return m_y
            End Get
            Set(value As Double)
                m_y = value : m_empty = False
            End Set
        End Property
        ''' <summary>NaN until set, as for a new ArcObjects point.</summary>
        Public Property Z As Double = Double.NaN Implements IPoint.Z
        Public Sub PutCoords(X As Double, Y As Double) Implements IPoint.PutCoords
            Me.X = X : Me.Y = Y
        End Sub
        Public Sub QueryCoords(ByRef X As Double, ByRef Y As Double) Implements IPoint.QueryCoords
            X = m_x : Y = m_y
        End Sub
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property
        Public Overrides ReadOnly Property Envelope As IEnvelope
            Get
                Dim e As New Envelope()
                If Not m_empty Then e.PutCoords(m_x, m_y, m_x, m_y)
                e.SpatialReference = SpatialReference
                Return e
            End Get
        End Property
        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return m_empty
            End Get
        End Property
        Public Overrides Sub SetEmpty()
            m_empty = True : m_x = 0 : m_y = 0 : Z = Double.NaN
        End Sub
    End Class
    Public Class PointClass
        Inherits Point
    End Class

    Public Class Envelope
        Inherits GeometryBase
        Implements IEnvelope
        ''' <summary>
        ''' An empty envelope here reads 0 for XMin, XMax, YMin and YMax, so Width and Height are 0.
        ''' An empty ArcObjects envelope reports NaN for these.
        ''' </summary>
        Private m_empty As Boolean = True
        Public Property XMin As Double Implements IEnvelope.XMin
        Public Property XMax As Double Implements IEnvelope.XMax
        Public Property YMin As Double Implements IEnvelope.YMin
        Public Property YMax As Double Implements IEnvelope.YMax
        Public Property Width As Double Implements IEnvelope.Width
            Get
                Return XMax - XMin
            End Get
            Set(value As Double)
                XMax = XMin + value
            End Set
        End Property
        Public Property Height As Double Implements IEnvelope.Height
            Get
                Return YMax - YMin
            End Get
            Set(value As Double)
                YMax = YMin + value
            End Set
        End Property
        Public Property LowerLeft As IPoint Implements IEnvelope.LowerLeft
            Get
                Dim p As New Point() : p.PutCoords(XMin, YMin) : Return p
            End Get
            Set(value As IPoint)
                XMin = value.X : YMin = value.Y
            End Set
        End Property
        Public Property UpperRight As IPoint Implements IEnvelope.UpperRight
            Get
                Dim p As New Point() : p.PutCoords(XMax, YMax) : Return p
            End Get
            Set(value As IPoint)
                XMax = value.X : YMax = value.Y
            End Set
        End Property
        Public Sub PutCoords(XMin As Double, YMin As Double, XMax As Double, YMax As Double) Implements IEnvelope.PutCoords
            Me.XMin = Math.Min(XMin, XMax) : Me.XMax = Math.Max(XMin, XMax)
            Me.YMin = Math.Min(YMin, YMax) : Me.YMax = Math.Max(YMin, YMax)
            m_empty = False
        End Sub
        Public Sub QueryCoords(ByRef XMin As Double, ByRef YMin As Double, ByRef XMax As Double, ByRef YMax As Double) Implements IEnvelope.QueryCoords
            XMin = Me.XMin : YMin = Me.YMin : XMax = Me.XMax : YMax = Me.YMax
        End Sub
        Public Sub Expand(dx As Double, dy As Double, asRatio As Boolean) Implements IEnvelope.Expand
            If asRatio Then
                dx = Width * (dx - 1) / 2 : dy = Height * (dy - 1) / 2
            End If
            PutCoords(XMin - dx, YMin - dy, XMax + dx, YMax + dy)
        End Sub
        Public Sub Union(inEnvelope As IEnvelope) Implements IEnvelope.Union
            If inEnvelope Is Nothing OrElse inEnvelope.IsEmpty Then Return
            If m_empty Then
                PutCoords(inEnvelope.XMin, inEnvelope.YMin, inEnvelope.XMax, inEnvelope.YMax)
            Else
                PutCoords(Math.Min(XMin, inEnvelope.XMin), Math.Min(YMin, inEnvelope.YMin), Math.Max(XMax, inEnvelope.XMax), Math.Max(YMax, inEnvelope.YMax))
            End If
        End Sub
        Public Sub Intersect(inEnvelope As IEnvelope) Implements IEnvelope.Intersect
            If m_empty Or inEnvelope Is Nothing OrElse inEnvelope.IsEmpty Then SetEmpty() : Return
            Dim x0 = Math.Max(XMin, inEnvelope.XMin), y0 = Math.Max(YMin, inEnvelope.YMin)
            Dim x1 = Math.Min(XMax, inEnvelope.XMax), y1 = Math.Min(YMax, inEnvelope.YMax)
            If x0 > x1 Or y0 > y1 Then SetEmpty() Else PutCoords(x0, y0, x1, y1)
        End Sub
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property
        Public Overrides ReadOnly Property Envelope As IEnvelope
            Get
                ' Returns this same envelope, not a copy as ArcObjects does, so changing the
                ' result changes this envelope.
                Return Me
            End Get
        End Property
        Public Overrides ReadOnly Property IsEmpty As Boolean
            Get
                Return m_empty
            End Get
        End Property
        Public Overrides Sub SetEmpty()
            m_empty = True : XMin = 0 : XMax = 0 : YMin = 0 : YMax = 0
        End Sub
    End Class
    Public Class EnvelopeClass
        Inherits Envelope
    End Class
End Namespace
