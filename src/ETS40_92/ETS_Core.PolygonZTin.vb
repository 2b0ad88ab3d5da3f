Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ETS40_92
''' <summary>ETS_Core: the PolygonZ TIN (one triangle per PolygonZ feature) and contours of either TIN.</summary>
''' <remarks>
''' A PolygonZ TIN is a polygon feature class with Z, one triangle per feature: a ring of its three
''' corners with their heights, closed. Where two triangles share a corner they hold the same x, y;
''' a node of the TIN is one such x, y. A feature whose ring does not hold three distinct corners
''' is not a triangle and is left out when a PolygonZ TIN is read.
''' </remarks>
Partial Public Class ETS_Core

    ''' <summary>
    ''' Builds a PolygonZ TIN into the new feature class outFeatureClass (the full path of a
    ''' shapefile): the Delaunay triangles of every vertex of the input features (points, or the
    ''' vertices of lines and polygons), each written as a PolygonZ feature, its ring clockwise and
    ''' closed. A vertex takes its height from heightField, a numeric field of its feature (features
    ''' whose value is empty are left out), or from the shape's Z when heightField is empty or
    ''' names the shape field or its Z (the build tool passes the shape field name with ".Z" when
    ''' the geometry is chosen). Of vertices at one x, y the first keeps its height. Each triangle
    ''' carries the input's own fields (the build tool declares the input's fields for its output)
    ''' with the values of the feature that gave most of its three corners, the earliest on a tie.
    ''' Nothing, with the reason in msg, when there is no input, no such field, no Z, fewer than
    ''' three points off one line, or the output exists already.
    ''' </summary>
    Public Function BuildETTin(ByVal features As IFeatureClass, ByVal outFeatureClass As String, ByVal heightField As String, _
                               ByRef msg As String) As IFeatureClass
        If features Is Nothing Then msg = " ETS_Core.BuildETTin: no input features" : Return Nothing
        Dim shapeZ As Boolean = String.IsNullOrEmpty(heightField) OrElse String.Equals(heightField, features.ShapeFieldName, StringComparison.OrdinalIgnoreCase) _
                                OrElse String.Equals(heightField, features.ShapeFieldName & ".Z", StringComparison.OrdinalIgnoreCase)
        Dim field As Integer = -1
        If shapeZ Then
            If Not PZHasZ(features) Then msg = " ETS_Core.BuildETTin: the features have no Z values" : Return Nothing
        Else
            field = NumberField(features, heightField, "BuildETTin", msg)
            If field < 0 Then Return Nothing
        End If
        Dim list As List(Of IFeature) = ReadFeatures(features)
        ' Every vertex, at its height, as one shape of mass points; the feature (from 1) that first
        ' gave each x, y.
        Dim points As IPointCollection = New Polyline
        CType(points, IZAware).ZAware = True
        Dim firstAt As New Dictionary(Of String, Integer)
        For k As Integer = 0 To list.Count - 1
            Dim z As Double = If(field >= 0, Number(list(k), field), 0)
            If Double.IsNaN(z) Then Continue For
            For Each v In Vertices(list(k).Shape)
                Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point
                p.PutCoords(v.X, v.Y)
                CType(p, IZAware).ZAware = True
                p.Z = If(field >= 0, z, If(Double.IsNaN(v.Z), 0, v.Z))
                points.AddPoint(p)
                If Not firstAt.ContainsKey(PZKey(v.X, v.Y)) Then firstAt(PZKey(v.X, v.Y)) = k + 1
            Next
        Next
        Dim tin As ITinEdit = New Tin
        tin.InitNew(CType(features, IGeoDataset).Extent)
        If points.PointCount > 0 Then tin.AddShape(CType(points, IGeometry), esriTinSurfaceType.esriTinMassPoint, 0)
        Dim adv As ITinAdvanced = CType(tin, ITinAdvanced)
        If adv.TriangleCount = 0 Then msg = " ETS_Core.BuildETTin: the features give no triangle (fewer than three points off one line)" : Return Nothing
        ' The input's own fields, as name and type pairs.
        Dim copied As New List(Of Integer), pairs As New List(Of Object)
        For i As Integer = 0 To features.Fields.FieldCount - 1
            Dim f As IField = features.Fields.Field(i)
            If f.Type = esriFieldType.esriFieldTypeOID OrElse f.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
            copied.Add(i) : pairs.Add(f.Name) : pairs.Add(f.Type)
        Next
        Dim fc As IFeatureClass = NewFeatureClass(outFeatureClass, esriGeometryType.esriGeometryPolygon, True, msg, pairs.ToArray())
        If fc Is Nothing Then Return Nothing
        Dim cursor As IFeatureCursor = fc.Insert(True)
        For t As Integer = 1 To adv.TriangleCount
            Dim tri As ITinTriangle = adv.GetTriangle(t)
            If Not tri.IsInsideDataArea Then Continue For
            Dim corners As New List(Of Double())
            Dim sources As New List(Of Integer)
            For c As Integer = 0 To 2
                corners.Add(New Double() {tri.Node(c).X, tri.Node(c).Y, tri.Node(c).Z})
                sources.Add(firstAt(PZKey(tri.Node(c).X, tri.Node(c).Y)))
            Next
            Dim source As Integer = sources.GroupBy(Function(g) g).OrderByDescending(Function(g) g.Count()).ThenBy(Function(g) g.Key).First().Key
            Dim buffer As IFeatureBuffer = fc.CreateFeatureBuffer()
            buffer.Shape = TrianglePolygonZ(corners.ToArray())
            For Each i In copied
                Dim o As Integer = fc.FindField(features.Fields.Field(i).Name)
                If o >= 0 AndAlso source >= 1 AndAlso source <= list.Count Then buffer.Value(o) = list(source - 1).Value(i)
            Next
            cursor.InsertFeature(buffer)
        Next
        cursor.Flush()
        msg = String.Empty
        Return fc
    End Function

    ''' <summary>
    ''' Contour lines of a PolygonZ TIN into the new polyline feature class outFeatureClass, with
    ''' the Double height field the contour tools declare (41282); see PZContours. The tool
    ''' passes 0 as mode and its smoothing switch as smooth; the wizard passes its smoothing level
    ''' and its smoothing box.
    ''' </summary>
    Public Function InterpolateContoursETTin(ByVal tin As IFeatureClass, ByVal outFeatureClass As String, ByVal interval As Double, _
                                             ByVal baseContour As Double, ByVal mode As Short, ByVal smooth As Boolean, _
                                             ByRef msg As String) As IFeatureClass
        If tin Is Nothing Then msg = " ETS_Core.InterpolateContoursETTin: no input PolygonZ TIN" : Return Nothing
        Dim nodes As New List(Of Double()), triangles As New List(Of Integer())
        Dim at As New Dictionary(Of String, Integer)
        For Each f As IFeature In ReadFeatures(tin)
            Dim corners As List(Of IPoint) = PZCorners(f.Shape)
            If corners Is Nothing Then Continue For
            triangles.Add(corners.Select(Function(p)
                                             Dim key As String = PZKey(p.X, p.Y)
                                             If Not at.ContainsKey(key) Then at(key) = nodes.Count : nodes.Add(New Double() {p.X, p.Y, If(Double.IsNaN(p.Z), 0, p.Z)})
                                             Return at(key)
                                         End Function).ToArray())
        Next
        Return PZContours(nodes, triangles, outFeatureClass, interval, baseContour, mode, smooth, "InterpolateContoursETTin", msg)
    End Function

    ''' <summary>
    ''' Contour lines of an Esri TIN (its triangles inside the data area) into the new polyline
    ''' feature class outFeatureClass, with the Double height field the contour tools declare
    ''' (41282); see PZContours. The wizard passes its smoothing level as mode and its
    ''' smoothing box as smooth; the TIN contour tool passes 0 and its Boolean option.
    ''' </summary>
    Public Function InterpolateContoursEsriTin(ByVal tin As ITin, ByVal outFeatureClass As String, ByVal interval As Double, _
                                               ByVal baseContour As Double, ByVal mode As Short, ByVal smooth As Boolean, _
                                               ByRef msg As String) As IFeatureClass
        Dim adv As ITinAdvanced = TryCast(tin, ITinAdvanced)
        If adv Is Nothing Then msg = " ETS_Core.InterpolateContoursEsriTin: no input TIN" : Return Nothing
        Dim nodes As New List(Of Double()), triangles As New List(Of Integer())
        For n As Integer = 1 To adv.NodeCount
            nodes.Add(New Double() {adv.GetNode(n).X, adv.GetNode(n).Y, adv.GetNode(n).Z})
        Next
        For t As Integer = 1 To adv.TriangleCount
            Dim tri As ITinTriangle = adv.GetTriangle(t)
            If tri.IsInsideDataArea Then triangles.Add(New Integer() {tri.Node(0).Index - 1, tri.Node(1).Index - 1, tri.Node(2).Index - 1})
        Next
        Return PZContours(nodes, triangles, outFeatureClass, interval, baseContour, mode, smooth, "InterpolateContoursEsriTin", msg)
    End Function

    ''' <summary>
    ''' The contours of a triangulated surface (nodes x, y, z; triangles of three node indexes)
    ''' written to the new polyline feature class outFeatureClass (the full path of a shapefile)
    ''' with the Double height field 41282: a line at every baseContour + k interval (k any whole
    ''' number) within the range of the heights used by the triangles. A triangle whose corners lie
    ''' on both sides of a level (a corner at the level counts as above it) gives one segment
    ''' between the two edges the level crosses, linearly between their ends; segments that meet on
    ''' an edge are joined into lines (see JoinSegments), closed where they come round. With
    ''' smooth each line is smoothed by corner cutting (Chaikin), mode times (0 or less counts as
    ''' once). A level that crosses no triangle gives no line, so the output may be empty.
    ''' Nothing, with the reason in msg, when the interval is not above zero, there are no
    ''' triangles, the interval gives more than 100000 levels, or the output exists already.
    ''' </summary>
    Private Shared Function PZContours(ByVal nodes As List(Of Double()), ByVal triangles As List(Of Integer()), ByVal outFeatureClass As String, _
                                       ByVal interval As Double, ByVal baseContour As Double, ByVal mode As Short, ByVal smooth As Boolean, _
                                       ByVal member As String, ByRef msg As String) As IFeatureClass
        If triangles.Count = 0 Then msg = " ETS_Core." & member & ": the TIN has no triangles" : Return Nothing
        Dim heights = triangles.SelectMany(Function(tri) tri).Select(Function(i) nodes(i)(2)).ToList()
        Return WriteContours(outFeatureClass, heights.Min(), heights.Max(), interval, baseContour, mode, smooth, member, msg, _
            Function(level)
                ' The crossing on each edge (keyed by its two nodes), and the segments between them.
                Dim at As New Dictionary(Of Long, Double())
                Dim segments As New List(Of Long())
                For Each tri In triangles
                    Dim crossed As New List(Of Long)
                    For c As Integer = 0 To 2
                        Dim a As Integer = Math.Min(tri(c), tri((c + 1) Mod 3)), b As Integer = Math.Max(tri(c), tri((c + 1) Mod 3))
                        If (nodes(a)(2) >= level) = (nodes(b)(2) >= level) Then Continue For
                        Dim key As Long = CLng(a) * Integer.MaxValue + b
                        If Not at.ContainsKey(key) Then
                            Dim f As Double = (level - nodes(a)(2)) / (nodes(b)(2) - nodes(a)(2))
                            at(key) = New Double() {nodes(a)(0) + f * (nodes(b)(0) - nodes(a)(0)), nodes(a)(1) + f * (nodes(b)(1) - nodes(a)(1))}
                        End If
                        crossed.Add(key)
                    Next
                    If crossed.Count = 2 Then segments.Add(crossed.ToArray())
                Next
                Return JoinSegments(segments, at)
            End Function)
    End Function

    ''' <summary>The text that tells an x, y apart (a node of a TIN).</summary>
    Private Shared Function PZKey(ByVal x As Double, ByVal y As Double) As String
        Return x.ToString("R") & " " & y.ToString("R")
    End Function

    ''' <summary>Whether the shapes of a feature class carry Z values.</summary>
    Private Shared Function PZHasZ(ByVal fc As IFeatureClass) As Boolean
        Dim i As Integer = fc.FindField(fc.ShapeFieldName)
        Return i >= 0 AndAlso fc.Fields.Field(i).GeometryDef IsNot Nothing AndAlso fc.Fields.Field(i).GeometryDef.HasZ
    End Function

    ''' <summary>The three corners of a PolygonZ TIN triangle (its first ring); Nothing when it holds other than three distinct corners.</summary>
    Private Shared Function PZCorners(ByVal shape As IGeometry) As List(Of IPoint)
        If shape Is Nothing OrElse shape.IsEmpty OrElse shape.GeometryType <> esriGeometryType.esriGeometryPolygon Then Return Nothing
        Dim corners As New List(Of IPoint)
        For Each p In Parts(shape)(0)
            If Not corners.Any(Function(q) q.X = p.X AndAlso q.Y = p.Y) Then corners.Add(p)
        Next
        Return If(corners.Count = 3, corners, Nothing)
    End Function

End Class
End Namespace
