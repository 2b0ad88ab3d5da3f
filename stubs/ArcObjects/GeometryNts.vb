' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Geometry: the geometry operators the project
' calls (relational and proximity), with the geometry work handed on to NetTopologySuite, and the
' conversion of this stand-in's geometries to and from NetTopologySuite's (see the README).
Imports NetTopologySuite.Geometries
Imports Nts = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry
    Public Interface IRelationalOperator
        Function Contains(other As IGeometry) As Boolean
        Function Within(other As IGeometry) As Boolean
        Function Disjoint(other As IGeometry) As Boolean
    End Interface
    Public Interface IProximityOperator
        Function ReturnDistance(other As IGeometry) As Double
    End Interface

    Partial Public MustInherit Class GeometryBase
        Implements IRelationalOperator, IProximityOperator
        Public Function Contains(other As IGeometry) As Boolean Implements IRelationalOperator.Contains
            Return NtsGeometry.ToNts(Me).Contains(NtsGeometry.ToNts(other))
        End Function
        Public Function Within(other As IGeometry) As Boolean Implements IRelationalOperator.Within
            Return NtsGeometry.ToNts(Me).Within(NtsGeometry.ToNts(other))
        End Function
        Public Function Disjoint(other As IGeometry) As Boolean Implements IRelationalOperator.Disjoint
            Return NtsGeometry.ToNts(Me).Disjoint(NtsGeometry.ToNts(other))
        End Function
        ''' <summary>The shortest distance between the two geometries (0 where they meet).</summary>
        Public Function ReturnDistance(other As IGeometry) As Double Implements IProximityOperator.ReturnDistance
            Return NtsGeometry.ToNts(Me).Distance(NtsGeometry.ToNts(other))
        End Function
    End Class

    ''' <summary>This stand-in's geometries as NetTopologySuite's and back; Z is kept where there is one.</summary>
    Friend Module NtsGeometry
        Private ReadOnly Factory As New GeometryFactory()

        Private Function Coord(v As Vtx) As Coordinate
            Return If(Double.IsNaN(v.Z), New Coordinate(v.X, v.Y), New CoordinateZ(v.X, v.Y, v.Z))
        End Function
        Private Function Coords(l As List(Of Vtx), closed As Boolean) As Coordinate()
            Dim c = l.Select(Function(v) Coord(v)).ToList()
            If closed AndAlso c.Count > 0 AndAlso Not c(0).Equals2D(c(c.Count - 1)) Then c.Add(c(0).Copy())
            Return c.ToArray()
        End Function

        Public Function ToNts(g As IGeometry) As Nts.Geometry
            If g Is Nothing OrElse g.IsEmpty Then Return Factory.CreateGeometryCollection()
            If TypeOf g Is IPoint Then
                Dim p As IPoint = CType(g, IPoint)
                Return Factory.CreatePoint(Coord(Vtx.Copy(p)))
            ElseIf TypeOf g Is IEnvelope Then
                Return Factory.ToGeometry(New Nts.Envelope(CType(g, IEnvelope).XMin, CType(g, IEnvelope).XMax, CType(g, IEnvelope).YMin, CType(g, IEnvelope).YMax))
            ElseIf TypeOf g Is Polygon Then
                ' Shapefile order: an exterior ring (clockwise) followed by its holes.
                Dim polys As New List(Of Nts.Polygon)
                Dim shell As LinearRing = Nothing, holes As New List(Of LinearRing)
                For Each part In CType(g, Polygon).Parts.Where(Function(r) r.Pts.Count >= 3)
                    Dim ring As LinearRing = Factory.CreateLinearRing(Coords(part.Pts, True))
                    If shell Is Nothing OrElse CType(part, Ring).IsExterior Then
                        If shell IsNot Nothing Then polys.Add(Factory.CreatePolygon(shell, holes.ToArray()))
                        shell = ring : holes = New List(Of LinearRing)
                    Else
                        holes.Add(ring)
                    End If
                Next
                If shell IsNot Nothing Then polys.Add(Factory.CreatePolygon(shell, holes.ToArray()))
                Return If(polys.Count = 1, CType(polys(0), Nts.Geometry), Factory.CreateMultiPolygon(polys.ToArray()))
            ElseIf TypeOf g Is MultiPatch Then
                ' Its footprint: the union of its faces seen from above.
                Dim faces = CType(g, MultiPatch).Parts.Where(Function(r) r.Pts.Count >= 3).Select(Function(r) CType(Factory.CreatePolygon(Coords(r.Pts, True)), Nts.Geometry)).ToList()
                Return NetTopologySuite.Operation.Union.UnaryUnionOp.Union(faces.Select(Function(f) If(f.IsValid, f, f.Buffer(0))).ToList())
            ElseIf TypeOf g Is MultiPartCurve OrElse TypeOf g Is SinglePartCurve Then
                Dim lines = CType(g, CurveBase).PartLists().Where(Function(l) l.Count >= 2).Select(Function(l) Factory.CreateLineString(Coords(l, False))).ToArray()
                Return If(lines.Length = 1, CType(lines(0), Nts.Geometry), Factory.CreateMultiLineString(lines))
            End If
            Throw New NotSupportedException("No conversion for " & g.GetType().Name)
        End Function

        ''' <summary>A geometry of this stand-in: points, polylines and polygons (exterior rings clockwise).</summary>
        Public Function FromNts(g As Nts.Geometry, hasZ As Boolean) As IGeometry
            If g Is Nothing Then Return Nothing
            Dim z As Func(Of Coordinate, Double) = Function(c) If(hasZ, c.Z, Double.NaN)
            If TypeOf g Is Nts.Point Then
                Dim p As New Point() With {.ZAware = hasZ}
                If Not g.IsEmpty Then p.PutCoords(g.Coordinate.X, g.Coordinate.Y) : p.Z = z(g.Coordinate)
                Return p
            End If
            Dim list As Func(Of Coordinate(), List(Of Vtx)) = Function(cs) cs.Select(Function(c) Vtx.Make(c.X, c.Y, z(c))).ToList()
            If TypeOf g Is Nts.Polygon OrElse TypeOf g Is MultiPolygon Then
                Dim pg As New Polygon() With {.ZAware = hasZ}
                For i As Integer = 0 To g.NumGeometries - 1
                    Dim part As Nts.Polygon = CType(g.GetGeometryN(i), Nts.Polygon)
                    Dim rings = {part.ExteriorRing}.Concat(part.InteriorRings).ToList()
                    For k As Integer = 0 To rings.Count - 1
                        Dim r As New Ring()
                        r.Pts = list(rings(k).Coordinates)
                        ' Exterior rings run clockwise, holes counterclockwise.
                        If (k = 0) = (CurveBase.SignedArea(r.Pts) > 0) Then r.Pts.Reverse()
                        pg.Parts.Add(r)
                    Next
                Next
                Return pg
            End If
            Dim pl As New Polyline() With {.ZAware = hasZ}
            For i As Integer = 0 To g.NumGeometries - 1
                pl.Parts.Add(New PathClass() With {.Pts = list(g.GetGeometryN(i).Coordinates)})
            Next
            Return pl
        End Function
    End Module
End Namespace
