' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Geometry: the stand-in's own bridge between its
' geometries and NetTopologySuite (which reads and writes the shapefiles and does the geometry work),
' and the spatial reference a .prj file describes (see the README).
Imports NTS = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geometry
    ''' <summary>Conversions for the rest of the stand-in; not part of the ArcObjects API.</summary>
    Public NotInheritable Class GeometryOps
        Private Sub New()
        End Sub

#Region "NetTopologySuite"
        ''' <summary>
        ''' The NetTopologySuite geometry of a point, envelope, polyline or polygon (clockwise rings
        ''' are shells, the others holes of the shell before them); Nothing for other geometries.
        ''' </summary>
        Public Shared Function ToNts(geometry As IGeometry) As NTS.Geometry
            Dim f As NTS.GeometryFactory = NTS.GeometryFactory.Default
            If geometry Is Nothing Then Return Nothing
            If TypeOf geometry Is IPoint Then
                Dim p As IPoint = CType(geometry, IPoint)
                Return If(p.IsEmpty, f.CreatePoint(), f.CreatePoint(Coord(Vtx.Copy(p))))
            ElseIf TypeOf geometry Is IEnvelope Then
                Return f.ToGeometry(New NTS.Envelope(CType(geometry, IEnvelope).XMin, CType(geometry, IEnvelope).XMax, CType(geometry, IEnvelope).YMin, CType(geometry, IEnvelope).YMax))
            ElseIf TypeOf geometry Is Polygon Then
                Dim shells As New List(Of KeyValuePair(Of NTS.LinearRing, List(Of NTS.LinearRing)))
                For Each r In CType(geometry, Polygon).Parts.Where(Function(x) x.Pts.Count >= 3)
                    Dim pts As New List(Of Vtx)(r.Pts)
                    If Not pts(0).SameXY(pts(pts.Count - 1)) Then pts.Add(pts(0))
                    Dim ring As NTS.LinearRing = f.CreateLinearRing(pts.Select(AddressOf Coord).ToArray())
                    If CurveBase.SignedArea(r.Pts) < 0 OrElse shells.Count = 0 Then
                        shells.Add(New KeyValuePair(Of NTS.LinearRing, List(Of NTS.LinearRing))(ring, New List(Of NTS.LinearRing)))
                    Else
                        shells(shells.Count - 1).Value.Add(ring)
                    End If
                Next
                Dim polys = shells.Select(Function(s) f.CreatePolygon(s.Key, s.Value.ToArray())).ToArray()
                Return If(polys.Length = 1, CType(polys(0), NTS.Geometry), f.CreateMultiPolygon(polys))
            ElseIf TypeOf geometry Is MultiPartCurve OrElse TypeOf geometry Is SinglePartCurve Then
                Dim lines = CType(geometry, CurveBase).PartLists().Where(Function(l) l.Count >= 2).
                    Select(Function(l) f.CreateLineString(l.Select(AddressOf Coord).ToArray())).ToArray()
                Return If(lines.Length = 1, CType(lines(0), NTS.Geometry), f.CreateMultiLineString(lines))
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The geometry of a NetTopologySuite point, line or polygon (shells turned clockwise, holes
        ''' counterclockwise), Z-aware when a coordinate has Z; Nothing for other geometries.
        ''' </summary>
        Public Shared Function FromNts(geometry As NTS.Geometry, Optional spatialReference As ISpatialReference = Nothing) As IGeometry
            Dim result As GeometryBase = Nothing
            If TypeOf geometry Is NTS.Point Then
                Dim p As New Point()
                If Not geometry.IsEmpty Then
                    Dim c As NTS.Coordinate = geometry.Coordinate
                    p.PutCoords(c.X, c.Y) : p.Z = c.Z
                End If
                result = p
            ElseIf TypeOf geometry Is NTS.LineString OrElse TypeOf geometry Is NTS.MultiLineString Then
                Dim pl As New Polyline()
                For i As Integer = 0 To geometry.NumGeometries - 1
                    pl.Parts.Add(PartOf(New PathClass(), geometry.GetGeometryN(i).Coordinates, 0))
                Next
                result = pl
            ElseIf TypeOf geometry Is NTS.Polygon OrElse TypeOf geometry Is NTS.MultiPolygon Then
                Dim pg As New Polygon()
                For i As Integer = 0 To geometry.NumGeometries - 1
                    Dim poly As NTS.Polygon = CType(geometry.GetGeometryN(i), NTS.Polygon)
                    If poly.IsEmpty Then Continue For
                    pg.Parts.Add(PartOf(New Ring(), poly.ExteriorRing.Coordinates, -1))
                    For Each hole In poly.InteriorRings
                        pg.Parts.Add(PartOf(New Ring(), hole.Coordinates, 1))
                    Next
                Next
                result = pg
            End If
            If result Is Nothing Then Return Nothing
            result.SpatialReference = spatialReference
            result.ZAware = geometry.Coordinates.Any(Function(c) Not Double.IsNaN(c.Z))
            Return result
        End Function

        ''' <summary>The part with the coordinates, turned to the sign of the area asked for (0: as given).</summary>
        Private Shared Function PartOf(part As PointsCurve, coords As NTS.Coordinate(), sign As Integer) As PointsCurve
            part.Pts.AddRange(coords.Select(Function(c) Vtx.Make(c.X, c.Y, c.Z)))
            If sign <> 0 AndAlso Math.Sign(CurveBase.SignedArea(part.Pts)) = -sign Then part.Pts.Reverse()
            Return part
        End Function
        Private Shared Function Coord(v As Vtx) As NTS.Coordinate
            Return If(Double.IsNaN(v.Z), New NTS.Coordinate(v.X, v.Y), New NTS.CoordinateZ(v.X, v.Y, v.Z))
        End Function
#End Region

#Region "Spatial reference from WKT"
        ''' <summary>
        ''' The coordinate system a .prj file's text describes (PROJCS or GEOGCS, with its name, unit,
        ''' datum and authority codes); an unknown coordinate system for any other text.
        ''' </summary>
        Public Shared Function SpatialReferenceFromWkt(wkt As String) As ISpatialReference
            Try
                Dim i As Integer = 0
                Dim root As WktNode = WktNode.Parse(If(wkt, "").Trim(), i)
                Select Case root.Keyword.ToUpperInvariant()
                    Case "PROJCS"
                        Dim unit As WktNode = root.Child("UNIT")
                        Return New ProjectedCoordinateSystemClass() With {.Name = root.Text(0), .FactoryCode = root.Code(),
                            .GeographicCoordinateSystem = Geographic(root.Child("GEOGCS")),
                            .CoordinateUnit = New LinearUnitClass() With {.Name = unit.Text(0), .FactoryCode = unit.Code(),
                                .MetersPerUnit = Double.Parse(unit.Text(1), Globalization.CultureInfo.InvariantCulture)}}
                    Case "GEOGCS"
                        Return Geographic(root)
                End Select
            Catch ex As Exception
            End Try
            Return New UnknownCoordinateSystem()
        End Function

        Private Shared Function Geographic(node As WktNode) As IGeographicCoordinateSystem
            Dim gcs As New GeographicCoordinateSystemClass() With {.Name = node.Text(0), .FactoryCode = node.Code()}
            Dim datum As WktNode = node.Child("DATUM"), unit As WktNode = node.Child("UNIT")
            If datum IsNot Nothing Then gcs.Datum = New DatumClass() With {.Name = datum.Text(0), .FactoryCode = datum.Code()}
            If unit IsNot Nothing Then gcs.CoordinateUnit = New AngularUnitClass() With {.Name = unit.Text(0), .FactoryCode = unit.Code()}
            Return gcs
        End Function

        ''' <summary>One KEYWORD["text", number, CHILD[...], ...] of a WKT text.</summary>
        Private Class WktNode
            Public Keyword As String = ""
            Public ReadOnly Items As New List(Of Object)

            Public Function Child(key As String) As WktNode
                Return Items.OfType(Of WktNode)().FirstOrDefault(Function(n) String.Equals(n.Keyword, key, StringComparison.OrdinalIgnoreCase))
            End Function
            Public Function Text(index As Integer) As String
                Return Items.OfType(Of String)().ElementAtOrDefault(index)
            End Function
            ''' <summary>The code of its AUTHORITY["EPSG", code] (0 without one).</summary>
            Public Function Code() As Integer
                Dim a As WktNode = Child("AUTHORITY")
                Dim n As Integer
                If a IsNot Nothing AndAlso Integer.TryParse(a.Text(1), n) Then Return n
                Return 0
            End Function

            Public Shared Function Parse(s As String, ByRef i As Integer) As WktNode
                Dim node As New WktNode()
                Dim start As Integer = i
                While i < s.Length AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "_"c)
                    i += 1
                End While
                node.Keyword = s.Substring(start, i - start)
                SkipSpace(s, i)
                If i >= s.Length OrElse (s(i) <> "["c AndAlso s(i) <> "("c) Then Return node
                i += 1
                Do
                    SkipSpace(s, i)
                    If s(i) = """"c Then
                        Dim j As Integer = s.IndexOf(""""c, i + 1)
                        node.Items.Add(s.Substring(i + 1, j - i - 1))
                        i = j + 1
                    ElseIf Char.IsLetter(s(i)) Then
                        node.Items.Add(Parse(s, i))
                    Else
                        start = i
                        While i < s.Length AndAlso ",])".IndexOf(s(i)) < 0
                            i += 1
                        End While
                        node.Items.Add(s.Substring(start, i - start).Trim())
                    End If
                    SkipSpace(s, i)
                    i += 1
                Loop While s(i - 1) = ","c
                Return node
            End Function
            Private Shared Sub SkipSpace(s As String, ByRef i As Integer)
                While i < s.Length AndAlso Char.IsWhiteSpace(s(i))
                    i += 1
                End While
            End Sub
        End Class
#End Region
    End Class
End Namespace
