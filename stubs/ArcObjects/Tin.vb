' Stand-in for ESRI ArcObjects: the Esri TIN as a folder holding tin.txt (see the README), with the
' members the project's TIN routines call, written from their callers: build it from shapes and
' feature classes (mass points, hard and soft lines, clip and erase polygons; the Delaunay
' triangulation is NetTopologySuite's), save and open it, walk its nodes, edges and triangles with
' their tags and flags, and ask it for heights. Indexes of nodes, edges and triangles run from 1.
Imports System.IO
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Triangulate

Namespace ESRI.ArcGIS.Geodatabase
    ''' <summary>
    ''' Imitates the ArcObjects TIN in memory. AddShape turns shape vertices into nodes and records
    ''' breakline segments by node pair. Each call then rebuilds a fresh Delaunay triangulation of
    ''' all nodes. Edges are built lazily from the triangles and cached until the triangles change.
    ''' GetElevation uses the first data-area triangle that holds the point, and SaveAs and Open
    ''' round-trip the nodes, triangles and line types through the text file.
    ''' </summary>
    Public Enum esriTinSurfaceType
        esriTinMassPoint = 0
        esriTinHardLine = 1
        esriTinSoftLine = 2
        esriTinHardClip = 3
        esriTinHardErase = 4
    End Enum
    Public Enum esriTinEdgeType
        esriTinRegularEdge = 0
        esriTinSoftEdge = 1
        esriTinHardEdge = 2
    End Enum

    Public Interface ITin
        ReadOnly Property Extent As IEnvelope
        ReadOnly Property IsEmpty As Boolean
    End Interface
    Public Interface ITinEdit
        Inherits ITin
        Sub InitNew(extent As IEnvelope)
        Sub AddShape(shape As IGeometry, type As esriTinSurfaceType, tagValue As Integer, Optional z As Object = Nothing)
        Sub AddFromFeatureClass(featureClass As IFeatureClass, filter As IQueryFilter, heightField As String, tagValueField As String, type As esriTinSurfaceType)
        Sub SaveAs(path As String, overwrite As Boolean)
    End Interface
    Public Interface ITinAdvanced
        Inherits ITin
        ReadOnly Property NodeCount As Integer
        ReadOnly Property EdgeCount As Integer
        ReadOnly Property TriangleCount As Integer
        Function GetNode(index As Integer) As ITinNode
        Function GetEdge(index As Integer) As ITinEdge
        Function GetTriangle(index As Integer) As ITinTriangle
    End Interface
    Public Interface ISurface
        Function GetElevation(point As IPoint) As Double
    End Interface
    Public Interface ITinNode
        ReadOnly Property Index As Integer
        ReadOnly Property X As Double
        ReadOnly Property Y As Double
        ReadOnly Property Z As Double
        ReadOnly Property TagValue As Integer
        ReadOnly Property IsInsideDataArea As Boolean
    End Interface
    Public Interface ITinEdge
        ReadOnly Property Index As Integer
        ReadOnly Property FromNode As ITinNode
        ReadOnly Property ToNode As ITinNode
        ReadOnly Property Type As esriTinEdgeType
        ReadOnly Property Length As Double
        ReadOnly Property IsInsideDataArea As Boolean
    End Interface
    Public Interface ITinTriangle
        ReadOnly Property Index As Integer
        ReadOnly Property Node(i As Integer) As ITinNode
        ReadOnly Property TagValue As Integer
        ReadOnly Property IsInsideDataArea As Boolean
        ReadOnly Property Slope As Double
        ReadOnly Property Aspect As Double
    End Interface
    Public Interface ITinWorkspace
        Function IsTin(name As String) As Boolean
        Function OpenTin(name As String) As ITin
    End Interface

    ''' <summary>
    ''' An Esri TIN: nodes (x, y, z, tag), triangles (three nodes, tag, inside the data area or not)
    ''' and hard or soft edges from breaklines; the edges are those of the triangles.
    ''' </summary>
    Public Class Tin
        Implements ITinEdit, ITinAdvanced, ISurface, IGeoDataset, IDataset
        Friend ReadOnly Nodes As New List(Of TinNode)
        Friend ReadOnly Triangles As New List(Of TinTriangle)
        Private ReadOnly m_lines As New Dictionary(Of Long, esriTinEdgeType)
        Private m_edges As List(Of TinEdge)
        Private m_extent As IEnvelope
        Public Property FolderPath As String = ""

        ''' <summary>The TIN in a folder (tin.txt); Nothing when there is none.</summary>
        Public Shared Function Open(folder As String) As Tin
            Dim file As String = Path.Combine(folder, "tin.txt")
            If Not IO.File.Exists(file) Then Return Nothing
            Dim t As New Tin() With {.FolderPath = folder}
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim section As String = ""
            For Each line As String In IO.File.ReadAllLines(file)
                Dim p As String() = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If p.Length = 0 Then Continue For
                If Char.IsLetter(p(0)(0)) Then
                    section = p(0).ToUpperInvariant()
                ElseIf section = "NODES" Then
                    t.Nodes.Add(New TinNode(t, t.Nodes.Count + 1, Double.Parse(p(0), inv), Double.Parse(p(1), inv), Double.Parse(p(2), inv), If(p.Length > 3, Integer.Parse(p(3), inv), 0)))
                ElseIf section = "TRIANGLES" Then
                    t.Triangles.Add(New TinTriangle(t, t.Triangles.Count + 1, {Integer.Parse(p(0), inv) + 1, Integer.Parse(p(1), inv) + 1, Integer.Parse(p(2), inv) + 1},
                                                    If(p.Length > 3, Integer.Parse(p(3), inv), 0), p.Length <= 4 OrElse p(4) <> "0"))
                ElseIf section = "EDGES" Then
                    t.m_lines(Key(Integer.Parse(p(0), inv) + 1, Integer.Parse(p(1), inv) + 1)) = CType(Integer.Parse(p(2), inv), esriTinEdgeType)
                End If
            Next
            Return t
        End Function

        ''' <summary>
        ''' Writes tin.txt: "NODES n" and n lines "x y z tag"; "TRIANGLES m" and m lines of three node
        ''' indexes from 0, the tag and 1 (0 outside the data area); "EDGES k" and k lines of two node
        ''' indexes from 0 and the edge type (1 soft, 2 hard).
        ''' </summary>
        Public Sub SaveAs(path As String, overwrite As Boolean) Implements ITinEdit.SaveAs
            If IO.File.Exists(IO.Path.Combine(path, "tin.txt")) AndAlso Not overwrite Then Throw New IOException("The TIN " & path & " already exists.")
            Directory.CreateDirectory(path)
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim lines As New List(Of String) From {"NODES " & Nodes.Count}
            lines.AddRange(Nodes.Select(Function(n) String.Format(inv, "{0:R} {1:R} {2:R} {3}", n.X, n.Y, n.Z, n.TagValue)))
            lines.Add("TRIANGLES " & Triangles.Count)
            lines.AddRange(Triangles.Select(Function(t) String.Format(inv, "{0} {1} {2} {3} {4}", t.Nodes(0) - 1, t.Nodes(1) - 1, t.Nodes(2) - 1, t.TagValue, If(t.IsInsideDataArea, 1, 0))))
            lines.Add("EDGES " & m_lines.Count)
            lines.AddRange(m_lines.Select(Function(e) String.Format(inv, "{0} {1} {2}", e.Key \ 1000000000L - 1, e.Key Mod 1000000000L - 1, CInt(e.Value))))
            IO.File.WriteAllLines(IO.Path.Combine(path, "tin.txt"), lines)
            FolderPath = path
        End Sub

        Public Sub InitNew(extent As IEnvelope) Implements ITinEdit.InitNew
            Nodes.Clear() : Triangles.Clear() : m_lines.Clear() : m_edges = Nothing
            m_extent = extent
        End Sub

        ''' <summary>
        ''' Adds a shape: its vertices as nodes (mass points, lines), its lines as hard or soft edges,
        ''' or a polygon that clips (keeps the triangles inside it) or erases (drops those inside). z
        ''' gives the height where the shape has none. The triangulation is made again.
        ''' </summary>
        Public Sub AddShape(shape As IGeometry, type As esriTinSurfaceType, tagValue As Integer, Optional z As Object = Nothing) Implements ITinEdit.AddShape
            ' Clip and erase polygons here only flag whole triangles by whether their centroid
            ' falls inside the polygon, and no edges are inserted along the polygon boundary. In
            ' an Esri TIN, by contrast, the boundary of a hard clip or erase polygon becomes hard
            ' edges of the triangulation.
            If type = esriTinSurfaceType.esriTinHardClip OrElse type = esriTinSurfaceType.esriTinHardErase Then
                Dim area As NetTopologySuite.Geometries.Geometry = NtsGeometry.ToNts(shape)
                For Each t In Triangles
                    Dim inside As Boolean = area.Contains(t.Centroid())
                    If inside = (type = esriTinSurfaceType.esriTinHardErase) Then t.IsInsideDataArea = False
                Next
                m_edges = Nothing
                Return
            End If
            Dim parts As New List(Of List(Of Integer))
            If TypeOf shape Is IPoint Then
                parts.Add(New List(Of Integer) From {AddNode(CType(shape, IPoint), z, tagValue)})
            Else
                For Each part In CType(shape, CurveBase).PartLists()
                    parts.Add(part.Select(Function(v) AddNode(CType(shape, CurveBase).MakePoint(v), z, tagValue)).ToList())
                Next
            End If
            If type <> esriTinSurfaceType.esriTinMassPoint Then
                For Each part In parts
                    For i As Integer = 1 To part.Count - 1
                        If part(i) <> part(i - 1) Then m_lines(Key(part(i - 1), part(i))) = If(type = esriTinSurfaceType.esriTinHardLine, esriTinEdgeType.esriTinHardEdge, esriTinEdgeType.esriTinSoftEdge)
                    Next
                Next
            End If
            Triangulate()
        End Sub

        ''' <summary>Adds the shapes of a feature class (height from heightField where given, else their Z).</summary>
        Public Sub AddFromFeatureClass(featureClass As IFeatureClass, filter As IQueryFilter, heightField As String, tagValueField As String, type As esriTinSurfaceType) Implements ITinEdit.AddFromFeatureClass
            Dim hf As Integer = If(String.IsNullOrEmpty(heightField), -1, featureClass.FindField(heightField))
            Dim tf As Integer = If(String.IsNullOrEmpty(tagValueField), -1, featureClass.FindField(tagValueField))
            Dim cursor As IFeatureCursor = featureClass.Search(filter, False)
            Dim f As IFeature = cursor.NextFeature()
            Do While f IsNot Nothing
                AddShape(f.Shape, type, If(tf >= 0, CInt(f.Value(tf)), 0), If(hf >= 0, f.Value(hf), Nothing))
                f = cursor.NextFeature()
            Loop
        End Sub

        ''' <summary>The node at a point (an existing one at the same x, y is reused); NaN Z takes z.</summary>
        Private Function AddNode(p As IPoint, z As Object, tag As Integer) As Integer
            Dim height As Double = If(z IsNot Nothing AndAlso Not IsDBNull(z), CDbl(z), p.Z)
            Dim same As TinNode = Nodes.FirstOrDefault(Function(n) n.X = p.X AndAlso n.Y = p.Y)
            If same IsNot Nothing Then Return same.Index
            Nodes.Add(New TinNode(Me, Nodes.Count + 1, p.X, p.Y, If(Double.IsNaN(height), 0, height), tag))
            Return Nodes.Count
        End Function

        ''' <summary>The Delaunay triangles of the nodes (NetTopologySuite), counterclockwise, all inside the data area.</summary>
        Private Sub Triangulate()
            Triangles.Clear() : m_edges = Nothing
            If Nodes.Count < 3 Then Return
            Dim byXY As New Dictionary(Of String, Integer)
            For Each n In Nodes
                byXY(n.X.ToString("R") & " " & n.Y.ToString("R")) = n.Index
            Next
            ' The triangulation is not constrained by the segments in m_lines. A hard or soft
            ' segment whose end nodes are not Delaunay neighbours never becomes an edge, so no
            ' edge returned by GetEdge carries its type. An Esri TIN, by contrast, enforces
            ' breaklines as edges.
            Dim builder As New DelaunayTriangulationBuilder()
            builder.SetSites(Nodes.Select(Function(n) New NetTopologySuite.Geometries.Coordinate(n.X, n.Y)).ToList())
            Dim tris = builder.GetTriangles(New NetTopologySuite.Geometries.GeometryFactory())
            For i As Integer = 0 To tris.NumGeometries - 1
                Dim c = tris.GetGeometryN(i).Coordinates
                Dim idx As Integer() = Enumerable.Range(0, 3).Select(Function(k) byXY(c(k).X.ToString("R") & " " & c(k).Y.ToString("R"))).ToArray()
                Dim t As New TinTriangle(Me, Triangles.Count + 1, idx, 0, True)
                If t.Area() < 0 Then t.Nodes = {idx(0), idx(2), idx(1)}
                If t.Area() <> 0 Then Triangles.Add(t)
            Next
        End Sub

        Private Shared Function Key(a As Integer, b As Integer) As Long
            Return CLng(Math.Min(a, b)) * 1000000000L + Math.Max(a, b)
        End Function
        ''' <summary>The edges of the triangles, each once, in the order first met.</summary>
        Private Function Edges() As List(Of TinEdge)
            If m_edges IsNot Nothing Then Return m_edges
            m_edges = New List(Of TinEdge)
            Dim seen As New Dictionary(Of Long, TinEdge)
            For Each t In Triangles
                For k As Integer = 0 To 2
                    Dim a As Integer = t.Nodes(k), b As Integer = t.Nodes((k + 1) Mod 3)
                    Dim e As TinEdge = Nothing
                    If Not seen.TryGetValue(Key(a, b), e) Then
                        Dim type As esriTinEdgeType = esriTinEdgeType.esriTinRegularEdge
                        m_lines.TryGetValue(Key(a, b), type)
                        e = New TinEdge(Me, m_edges.Count + 1, a, b, type)
                        seen(Key(a, b)) = e
                        m_edges.Add(e)
                    End If
                    If t.IsInsideDataArea Then e.IsInsideDataArea = True
                Next
            Next
            Return m_edges
        End Function

        Public ReadOnly Property NodeCount As Integer Implements ITinAdvanced.NodeCount
            Get
                Return Nodes.Count
            End Get
        End Property
        Public ReadOnly Property EdgeCount As Integer Implements ITinAdvanced.EdgeCount
            Get
                Return Edges().Count
            End Get
        End Property
        Public ReadOnly Property TriangleCount As Integer Implements ITinAdvanced.TriangleCount
            Get
                Return Triangles.Count
            End Get
        End Property
        Public Function GetNode(index As Integer) As ITinNode Implements ITinAdvanced.GetNode
            Return Nodes(index - 1)
        End Function
        Public Function GetEdge(index As Integer) As ITinEdge Implements ITinAdvanced.GetEdge
            Return Edges()(index - 1)
        End Function
        Public Function GetTriangle(index As Integer) As ITinTriangle Implements ITinAdvanced.GetTriangle
            Return Triangles(index - 1)
        End Function

        ''' <summary>The height of the plane of the triangle (inside the data area) holding the point; NaN off the TIN.</summary>
        Public Function GetElevation(point As IPoint) As Double Implements ISurface.GetElevation
            For Each t In Triangles.Where(Function(x) x.IsInsideDataArea)
                Dim z As Double = t.HeightAt(point.X, point.Y)
                If Not Double.IsNaN(z) Then Return z
            Next
            Return Double.NaN
        End Function

        Public ReadOnly Property Extent As IEnvelope Implements ITin.Extent, IGeoDataset.Extent
            Get
                Dim e As New Envelope()
                If Nodes.Count > 0 Then
                    e.PutCoords(Nodes.Min(Function(n) n.X), Nodes.Min(Function(n) n.Y), Nodes.Max(Function(n) n.X), Nodes.Max(Function(n) n.Y))
                ElseIf m_extent IsNot Nothing Then
                    e.PutCoords(m_extent.XMin, m_extent.YMin, m_extent.XMax, m_extent.YMax)
                End If
                Return e
            End Get
        End Property
        Public ReadOnly Property IsEmpty As Boolean Implements ITin.IsEmpty
            Get
                Return Triangles.Count = 0
            End Get
        End Property
        Public Property SpatialReference As ISpatialReference = New UnknownCoordinateSystem() Implements IGeoDataset.SpatialReference
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return New DataSourcesFile.TinWorkspace(Path.GetDirectoryName(Path.GetFullPath(FolderPath).TrimEnd("/"c, "\"c)))
            End Get
        End Property
        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return Path.GetFileName(FolderPath.TrimEnd("/"c, "\"c))
            End Get
        End Property
        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return Name
            End Get
        End Property
        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return Directory.Exists(FolderPath)
        End Function
        Public Sub Delete() Implements IDataset.Delete
            Directory.Delete(FolderPath, True)
        End Sub
    End Class
    Public Class TinClass
        Inherits Tin
    End Class

    Public Class TinNode
        Implements ITinNode
        Private ReadOnly m_tin As Tin
        Friend Sub New(tin As Tin, index As Integer, x As Double, y As Double, z As Double, tag As Integer)
            m_tin = tin : Me.Index = index : Me.X = x : Me.Y = y : Me.Z = z : TagValue = tag
        End Sub
        Public ReadOnly Property Index As Integer Implements ITinNode.Index
        Public ReadOnly Property X As Double Implements ITinNode.X
        Public ReadOnly Property Y As Double Implements ITinNode.Y
        Public ReadOnly Property Z As Double Implements ITinNode.Z
        Public ReadOnly Property TagValue As Integer Implements ITinNode.TagValue
        ''' <summary>Whether a triangle inside the data area uses the node.</summary>
        Public ReadOnly Property IsInsideDataArea As Boolean Implements ITinNode.IsInsideDataArea
            Get
                Return m_tin.Triangles.Any(Function(t) t.IsInsideDataArea AndAlso t.Nodes.Contains(Index))
            End Get
        End Property
    End Class

    Public Class TinEdge
        Implements ITinEdge
        Private ReadOnly m_tin As Tin
        Private ReadOnly m_from, m_to As Integer
        Friend Sub New(tin As Tin, index As Integer, fromNode As Integer, toNode As Integer, type As esriTinEdgeType)
            m_tin = tin : Me.Index = index : m_from = fromNode : m_to = toNode : Me.Type = type
        End Sub
        Public ReadOnly Property Index As Integer Implements ITinEdge.Index
        Public ReadOnly Property Type As esriTinEdgeType Implements ITinEdge.Type
        Public Property IsInsideDataArea As Boolean Implements ITinEdge.IsInsideDataArea
        Public ReadOnly Property FromNode As ITinNode Implements ITinEdge.FromNode
            Get
                Return m_tin.GetNode(m_from)
            End Get
        End Property
        Public ReadOnly Property ToNode As ITinNode Implements ITinEdge.ToNode
            Get
                Return m_tin.GetNode(m_to)
            End Get
        End Property
        ''' <summary>The length in plan (x, y).</summary>
        Public ReadOnly Property Length As Double Implements ITinEdge.Length
            Get
                Return Math.Sqrt((ToNode.X - FromNode.X) ^ 2 + (ToNode.Y - FromNode.Y) ^ 2)
            End Get
        End Property
    End Class

    Public Class TinTriangle
        Implements ITinTriangle
        Private ReadOnly m_tin As Tin
        Friend Nodes As Integer()
        Friend Sub New(tin As Tin, index As Integer, nodes As Integer(), tag As Integer, inside As Boolean)
            m_tin = tin : Me.Index = index : Me.Nodes = nodes : TagValue = tag : IsInsideDataArea = inside
        End Sub
        Public ReadOnly Property Index As Integer Implements ITinTriangle.Index
        Public ReadOnly Property TagValue As Integer Implements ITinTriangle.TagValue
        Public Property IsInsideDataArea As Boolean Implements ITinTriangle.IsInsideDataArea
        Public ReadOnly Property Node(i As Integer) As ITinNode Implements ITinTriangle.Node
            Get
                Return m_tin.GetNode(Nodes(i))
            End Get
        End Property
        ''' <summary>Twice the signed plan area: positive counterclockwise.</summary>
        Friend Function Area() As Double
            Dim a = Node(0), b = Node(1), c = Node(2)
            Return (b.X - a.X) * (c.Y - a.Y) - (c.X - a.X) * (b.Y - a.Y)
        End Function
        Friend Function Centroid() As NetTopologySuite.Geometries.Point
            Return New NetTopologySuite.Geometries.Point((Node(0).X + Node(1).X + Node(2).X) / 3, (Node(0).Y + Node(1).Y + Node(2).Y) / 3)
        End Function
        ''' <summary>The plane's rise per unit east (dx) and north (dy).</summary>
        Private Sub Gradient(ByRef dx As Double, ByRef dy As Double)
            Dim a = Node(0), b = Node(1), c = Node(2)
            Dim d As Double = Area()
            dx = ((b.Z - a.Z) * (c.Y - a.Y) - (c.Z - a.Z) * (b.Y - a.Y)) / d
            dy = ((c.Z - a.Z) * (b.X - a.X) - (b.Z - a.Z) * (c.X - a.X)) / d
        End Sub
        ''' <summary>The height of the triangle's plane at x, y when the point lies in it (edges included); NaN otherwise.</summary>
        Friend Function HeightAt(x As Double, y As Double) As Double
            Dim a = Node(0), b = Node(1), c = Node(2)
            Dim d As Double = Area()
            Dim l1 As Double = ((b.X - x) * (c.Y - y) - (c.X - x) * (b.Y - y)) / d
            Dim l2 As Double = ((c.X - x) * (a.Y - y) - (a.X - x) * (c.Y - y)) / d
            Dim l3 As Double = 1 - l1 - l2
            Const eps As Double = -0.000000001
            If l1 < eps OrElse l2 < eps OrElse l3 < eps Then Return Double.NaN
            Return l1 * a.Z + l2 * b.Z + l3 * c.Z
        End Function
        ''' <summary>The steepest slope of the triangle's plane, in degrees.</summary>
        Public ReadOnly Property Slope As Double Implements ITinTriangle.Slope
            Get
                Dim dx, dy As Double
                Gradient(dx, dy)
                Return Math.Atan(Math.Sqrt(dx * dx + dy * dy)) * 180 / Math.PI
            End Get
        End Property
        ''' <summary>The compass direction (degrees clockwise from north) the plane faces downhill; -1 when flat.</summary>
        Public ReadOnly Property Aspect As Double Implements ITinTriangle.Aspect
            Get
                Dim dx, dy As Double
                Gradient(dx, dy)
                If dx = 0 AndAlso dy = 0 Then Return -1
                Dim a As Double = Math.Atan2(-dx, -dy) * 180 / Math.PI
                Return If(a < 0, a + 360, a)
            End Get
        End Property
    End Class
End Namespace

Namespace ESRI.ArcGIS.DataSourcesFile
    ''' <summary>Opens a folder of TINs.</summary>
    <Runtime.InteropServices.ProgId("esriDataSourcesFile.TinWorkspaceFactory")>
    Public Class TinWorkspaceFactory
        Inherits Geodatabase.FolderWorkspaceFactory
        Protected Overrides Function OpenFolder(folder As String) As Geodatabase.IWorkspace
            Return New TinWorkspace(folder)
        End Function
    End Class
    ''' <summary>A folder whose sub-folders holding tin.txt are TINs.</summary>
    Public Class TinWorkspace
        Inherits Geodatabase.FolderWorkspace
        Implements Geodatabase.ITinWorkspace
        Public Sub New(folder As String)
            MyBase.New(folder)
        End Sub
        Public Function IsTin(name As String) As Boolean Implements Geodatabase.ITinWorkspace.IsTin
            Return File.Exists(Path.Combine(PathName, name, "tin.txt"))
        End Function
        Public Function OpenTin(name As String) As Geodatabase.ITin Implements Geodatabase.ITinWorkspace.OpenTin
            Return Geodatabase.Tin.Open(Path.Combine(PathName, name))
        End Function
    End Class
End Namespace
