Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ETS40_92
''' <summary>ETS_Core: distances, directions, costs and allocations from source features, and Voronoi zones.</summary>
''' <remarks>
''' Rules shared by the members here. The source cells are the cells the source features cover
''' (CoverCells: a polygon holding the cell centre, a point inside the cell, a line within half a
''' cell of the centre; where features overlap the first one counts), and distances are measured
''' between cell centres. Members without a cost raster write a grid over the source features'
''' extent widened by half a cell on every side, so that sources on the extent's edges lie inside
''' it (a point on a multiple of the cell size from the extent's lower left sits at a cell centre);
''' when the cell size given is not above zero it is the shorter side of the extent divided by
''' 250 (the longer side when the extent is a line, 1 for a single point). Members with a cost
''' raster write on the cost raster's grid. A maximum distance or cost above zero cuts off: cells
''' beyond it are no-data; zero or less means no limit. Allocation and zone rasters are integer
''' rasters when every value is a whole number, floating point otherwise.
''' </remarks>
Partial Public Class ETS_Core

#Region "Distance, direction, cost and allocation from sources"

    ''' <summary>
    ''' Euclidean distance: each cell holds the straight-line distance (map units) from its centre
    ''' to the centre of the nearest source cell, 0 on the sources. cellSize is the output cell
    ''' size (the tool's third parameter; see the remarks for the default).
    ''' </summary>
    Public Function EUCDistance(ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2
        Dim features As List(Of IFeature) = Nothing, cover As Integer(,) = Nothing
        Dim g As Grid = SourceGrid(sources, cellSize, "EUCDistance", features, cover, msg)
        If g Is Nothing Then Return Nothing
        Dim near As Integer(,) = NearestCell(g.Map(Function(r, c) If(cover(r, c) >= 0, 1, 0)))
        Return WriteGrid(g, g.Map(Function(r, c) Math.Sqrt((near(r, c) \ g.Cols - r) ^ 2 + (near(r, c) Mod g.Cols - c) ^ 2) * g.CellSize), _
                         path, name, format, msg)
    End Function

    ''' <summary>
    ''' Euclidean direction: each cell holds the compass direction, in degrees clockwise from north,
    ''' from its centre to the centre of the nearest source cell: 90 when the source lies due east,
    ''' 360 (not 0) when it lies due north, and 0 on the source cells themselves. cellSize as for
    ''' EUCDistance.
    ''' </summary>
    Public Function EUCDirection(ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                 ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2 Implements _ETS_Core.EUCDirection
        Dim features As List(Of IFeature) = Nothing, cover As Integer(,) = Nothing
        Dim g As Grid = SourceGrid(sources, cellSize, "EUCDirection", features, cover, msg)
        If g Is Nothing Then Return Nothing
        Dim near As Integer(,) = NearestCell(g.Map(Function(r, c) If(cover(r, c) >= 0, 1, 0)))
        Return WriteGrid(g, g.Map(Function(r, c)
                                      Dim east As Double = near(r, c) Mod g.Cols - c, north As Double = r - near(r, c) \ g.Cols
                                      If east = 0 AndAlso north = 0 Then Return 0
                                      Dim degrees As Double = Math.Atan2(east, north) * 180 / Math.PI
                                      Return If(degrees <= 0, degrees + 360, degrees)
                                  End Function), path, name, format, msg)
    End Function

    ''' <summary>
    ''' Cost distance from sources that carry their own cost: costField holds each source's cost
    ''' per map unit of distance, and a cell holds the least, over the sources, of that cost times
    ''' the straight-line distance from the source's nearest cell (a uniform surface per source,
    ''' so the least-cost path is the straight line). A source whose cost is empty, not a number or
    ''' below zero is left out; with no field named every cost is 1. cellSize is the output cell
    ''' size (the tool's fourth parameter, labelled as the other tools' cell size), maxDistance
    ''' the largest cost kept (the tool's optional fifth parameter, the wizards' cut-off).
    ''' </summary>
    Public Function CostDistanceSource(ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                       ByVal costField As String, ByVal cellSize As Double, ByVal maxDistance As Double, _
                                       ByRef msg As String) As IRasterDataset2
        Dim features As List(Of IFeature) = Nothing, cover As Integer(,) = Nothing, owner As Integer(,) = Nothing
        Dim g As Grid = SourceGrid(sources, cellSize, "CostDistanceSource", features, cover, msg)
        If g Is Nothing Then Return Nothing
        Dim rate As Double() = SourceValues(sources, features, costField, False, "CostDistanceSource", msg)
        If rate Is Nothing Then Return Nothing
        If Not rate.Any(Function(v) v >= 0) Then msg = " ETS_Core.CostDistanceSource: no source has a cost of zero or more" : Return Nothing
        Return WriteGrid(g, WeightedSources(g, cover, rate, maxDistance, owner), path, name, format, msg)
    End Function

    ''' <summary>
    ''' Accumulated least cost over a cost raster (cost per map unit of distance in each cell) from
    ''' the source cells (the cost raster's cells the sources cover), on the cost raster's grid:
    ''' Dijkstra over the 8 neighbours, a move costing the mean of the two cells' costs times its
    ''' length (the cell size, times the square root of 2 diagonally); 0 on the sources. Cells of
    ''' no-data or negative cost are barriers and stay no-data, as do cells no source reaches.
    ''' maxDistance is the largest accumulated cost kept (the tool's maximum cost depth).
    ''' </summary>
    Public Function CostDistanceRaster(ByVal costRaster As IRaster, ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, _
                                       ByVal format As String, ByVal maxDistance As Double, ByRef msg As String) As IRasterDataset2
        Dim features As List(Of IFeature) = Nothing, cover As Integer(,) = Nothing, owner As Integer(,) = Nothing
        Dim g As Grid = CostGrid(costRaster, sources, "CostDistanceRaster", features, cover, msg)
        If g Is Nothing Then Return Nothing
        Return WriteGrid(g, SpreadCost(g, cover, maxDistance, owner), path, name, format, msg)
    End Function

    ''' <summary>
    ''' Cost allocation from sources that carry their own cost: each cell takes the idField value
    ''' (a number; the source's position + 1 when no field is named; no-data where it is empty) of
    ''' the source that reaches it at the least cost, the cost being as in CostDistanceSource
    ''' (costField, cellSize, maxDistance the same; ties go to the earlier source).
    ''' </summary>
    Public Function CostAllocationSource(ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                         ByVal idField As String, ByVal costField As String, ByVal cellSize As Double, _
                                         ByVal maxDistance As Double, ByRef msg As String) As IRasterDataset2
        Dim features As List(Of IFeature) = Nothing, cover As Integer(,) = Nothing, owner As Integer(,) = Nothing
        Dim g As Grid = SourceGrid(sources, cellSize, "CostAllocationSource", features, cover, msg)
        If g Is Nothing Then Return Nothing
        Dim ids As Double() = SourceValues(sources, features, idField, True, "CostAllocationSource", msg)
        If ids Is Nothing Then Return Nothing
        Dim rate As Double() = SourceValues(sources, features, costField, False, "CostAllocationSource", msg)
        If rate Is Nothing Then Return Nothing
        If Not rate.Any(Function(v) v >= 0) Then msg = " ETS_Core.CostAllocationSource: no source has a cost of zero or more" : Return Nothing
        WeightedSources(g, cover, rate, maxDistance, owner)
        Return WriteZones(g, owner, ids, path, name, format, msg)
    End Function

    ''' <summary>
    ''' Cost allocation over a cost raster: each cell takes the idField value (as in
    ''' CostAllocationSource) of the source its least accumulated cost path comes from, with the
    ''' costs, barriers, grid and maxDistance of CostDistanceRaster.
    ''' </summary>
    Public Function CostAllocationRaster(ByVal costRaster As IRaster, ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, _
                                         ByVal format As String, ByVal idField As String, ByVal maxDistance As Double, _
                                         ByRef msg As String) As IRasterDataset2
        Dim features As List(Of IFeature) = Nothing, cover As Integer(,) = Nothing, owner As Integer(,) = Nothing
        Dim g As Grid = CostGrid(costRaster, sources, "CostAllocationRaster", features, cover, msg)
        If g Is Nothing Then Return Nothing
        Dim ids As Double() = SourceValues(sources, features, idField, True, "CostAllocationRaster", msg)
        If ids Is Nothing Then Return Nothing
        SpreadCost(g, cover, maxDistance, owner)
        Return WriteZones(g, owner, ids, path, name, format, msg)
    End Function

    ''' <summary>
    ''' Voronoi zones: each cell takes the valueField value (the point's position + 1 when no field
    ''' is named; no-data where it is empty) of the nearest point, by straight-line distance from
    ''' the cell centre to the point's cell centre (an exact tie is settled by the cells' places).
    ''' cellSize as for EUCDistance.
    ''' </summary>
    Public Function Voronoi(ByVal points As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                            ByVal valueField As String, ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2
        Dim features As List(Of IFeature) = Nothing, cover As Integer(,) = Nothing
        Dim g As Grid = SourceGrid(points, cellSize, "Voronoi", features, cover, msg)
        If g Is Nothing Then Return Nothing
        Dim values As Double() = SourceValues(points, features, valueField, True, "Voronoi", msg)
        If values Is Nothing Then Return Nothing
        Dim near As Integer(,) = NearestCell(g.Map(Function(r, c) If(cover(r, c) >= 0, 1, 0)))
        Dim owner(g.Rows - 1, g.Cols - 1) As Integer
        For r As Integer = 0 To g.Rows - 1
            For c As Integer = 0 To g.Cols - 1
                owner(r, c) = cover(near(r, c) \ g.Cols, near(r, c) Mod g.Cols)
            Next
        Next
        Return WriteZones(g, owner, values, path, name, format, msg)
    End Function

    ''' <summary>
    ''' Multiplicatively weighted Voronoi zones: each cell takes the nameField value (as in Voronoi)
    ''' of the point with the least straight-line distance divided by the point's weightField
    ''' value; a point whose weight is empty, not a number or not above zero is left out. The
    ''' callers pass the output cell size and a cut-off here: the tool's fifth parameter carries the
    ''' other tools' cell size labels and the wizard passes its cell size box, the tool's optional
    ''' sixth parameter carries the maximum distance labels and the wizard passes its cut-off box;
    ''' so cellSize is the output cell size (see EUCDistance) and maxDistance the largest weighted
    ''' distance kept.
    ''' </summary>
    Public Function WeightedVoronoi(ByVal points As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, _
                                    ByVal nameField As String, ByVal weightField As String, ByVal cellSize As Double, _
                                    ByVal maxDistance As Double, ByRef msg As String) As IRasterDataset2
        Dim features As List(Of IFeature) = Nothing, cover As Integer(,) = Nothing, owner As Integer(,) = Nothing
        Dim g As Grid = SourceGrid(points, cellSize, "WeightedVoronoi", features, cover, msg)
        If g Is Nothing Then Return Nothing
        Dim values As Double() = SourceValues(points, features, nameField, True, "WeightedVoronoi", msg)
        If values Is Nothing Then Return Nothing
        Dim weights As Double() = SourceValues(points, features, weightField, False, "WeightedVoronoi", msg)
        If weights Is Nothing Then Return Nothing
        If Not weights.Any(Function(w) w > 0) Then msg = " ETS_Core.WeightedVoronoi: no point has a weight above zero" : Return Nothing
        WeightedSources(g, cover, weights.Select(Function(w) If(w > 0, 1 / w, Double.NaN)).ToArray(), maxDistance, owner)
        Return WriteZones(g, owner, values, path, name, format, msg)
    End Function

#End Region

#Region "Distance helpers"

    ''' <summary>
    ''' The features of a source feature class; Nothing, with the reason in msg, when there is no
    ''' feature class or it holds no feature.
    ''' </summary>
    Private Shared Function SourceFeatures(ByVal sources As IFeatureClass, ByVal member As String, ByRef msg As String) As List(Of IFeature)
        Dim features As List(Of IFeature) = If(sources Is Nothing, Nothing, ReadFeatures(sources))
        If features Is Nothing OrElse features.Count = 0 Then msg = " ETS_Core." & member & ": no source features" : Return Nothing
        Return features
    End Function

    ''' <summary>
    ''' The cells of g the features cover (see CoverCells); Nothing, with the reason in msg, when
    ''' they cover none.
    ''' </summary>
    Private Shared Function SourceCover(ByVal g As Grid, ByVal features As List(Of IFeature), ByVal member As String, ByRef msg As String) As Integer(,)
        Dim cover As Integer(,) = CoverCells(g, features)
        If cover.Cast(Of Integer)().All(Function(k) k < 0) Then msg = " ETS_Core." & member & ": the source features cover no cell" : Return Nothing
        Return cover
    End Function

    ''' <summary>
    ''' The empty output grid over the source features' extent (see the remarks of this file for
    ''' the half-cell margin and the default cell size), with the features and the cells they
    ''' cover; Nothing, with the reason in msg, when there is no source on it.
    ''' </summary>
    Private Shared Function SourceGrid(ByVal sources As IFeatureClass, ByVal cellSize As Double, ByVal member As String, _
                                       ByRef features As List(Of IFeature), ByRef cover As Integer(,), ByRef msg As String) As Grid
        features = SourceFeatures(sources, member, msg)
        If features Is Nothing Then Return Nothing
        Dim extent As IEnvelope = CType(sources, IGeoDataset).Extent
        If extent Is Nothing OrElse extent.IsEmpty Then msg = " ETS_Core." & member & ": the source features have no extent" : Return Nothing
        If cellSize <= 0 Then
            cellSize = Math.Min(extent.Width, extent.Height)
            If cellSize <= 0 Then cellSize = Math.Max(extent.Width, extent.Height)
            cellSize = If(cellSize > 0, cellSize / 250, 1)
        End If
        Dim area As IEnvelope = New Envelope
        area.PutCoords(extent.XMin - cellSize / 2, extent.YMin - cellSize / 2, extent.XMax + cellSize / 2, extent.YMax + cellSize / 2)
        Dim g As Grid = Grid.Over(area, cellSize, CType(sources, IGeoDataset).SpatialReference, msg)
        If g Is Nothing Then Return Nothing
        cover = SourceCover(g, features, member, msg)
        Return If(cover Is Nothing, Nothing, g)
    End Function

    ''' <summary>
    ''' The cost raster as a grid, with the source features and the cells of it they cover;
    ''' Nothing, with the reason in msg, when the raster or the sources are missing or no source
    ''' lies on the raster.
    ''' </summary>
    Private Shared Function CostGrid(ByVal costRaster As IRaster, ByVal sources As IFeatureClass, ByVal member As String, _
                                     ByRef features As List(Of IFeature), ByRef cover As Integer(,), ByRef msg As String) As Grid
        Dim g As Grid = ReadGrid(costRaster, msg)
        If g Is Nothing Then msg = " ETS_Core." & member & ": no cost raster" : Return Nothing
        features = SourceFeatures(sources, member, msg)
        If features Is Nothing Then Return Nothing
        cover = SourceCover(g, features, member, msg)
        Return If(cover Is Nothing, Nothing, g)
    End Function

    ''' <summary>
    ''' A numeric field's value for each feature, NaN where it is empty or not a number; when no
    ''' field is named, the feature's position + 1 (byIndex) or 1. Nothing, with the reason in msg,
    ''' when the feature class has no field of that name.
    ''' </summary>
    Private Shared Function SourceValues(ByVal fc As IFeatureClass, ByVal features As List(Of IFeature), ByVal field As String, _
                                         ByVal byIndex As Boolean, ByVal member As String, ByRef msg As String) As Double()
        field = If(field, String.Empty).Trim()
        Dim index As Integer = If(field.Length = 0, -1, fc.FindField(field))
        If field.Length > 0 AndAlso index < 0 Then msg = " ETS_Core." & member & ": no field " & field : Return Nothing
        Dim values(features.Count - 1) As Double
        For k As Integer = 0 To features.Count - 1
            If index < 0 Then
                values(k) = If(byIndex, k + 1, 1)
            Else
                Dim v As Object = features(k).Value(index)
                values(k) = If(v Is Nothing OrElse IsDBNull(v) OrElse Not IsNumeric(v), Double.NaN, CDbl(v))
            End If
        Next
        Return values
    End Function

    ''' <summary>
    ''' For each cell, the cell (row * columns + column) nearest to it among those marked non-zero,
    ''' by straight-line distance between cell centres; -1 when none is marked. An exact distance
    ''' transform: the lower envelope of parabolas down each column, then along each row
    ''' (Felzenszwalb and Huttenlocher), so the work grows with the number of cells only.
    ''' </summary>
    Private Shared Function NearestCell(ByVal marked As Double(,)) As Integer(,)
        Dim rows As Integer = marked.GetLength(0), cols As Integer = marked.GetLength(1)
        Dim down(rows - 1, cols - 1) As Double, fromRow(rows - 1, cols - 1) As Integer
        Dim f(rows - 1) As Double, d(rows - 1) As Double, arg(rows - 1) As Integer
        For c As Integer = 0 To cols - 1
            For r As Integer = 0 To rows - 1
                f(r) = If(marked(r, c) <> 0, 0, Double.PositiveInfinity)
            Next
            LowerEnvelope(f, d, arg)
            For r As Integer = 0 To rows - 1
                down(r, c) = d(r) : fromRow(r, c) = arg(r)
            Next
        Next
        Dim near(rows - 1, cols - 1) As Integer
        ReDim f(cols - 1), d(cols - 1), arg(cols - 1)
        For r As Integer = 0 To rows - 1
            For c As Integer = 0 To cols - 1
                f(c) = down(r, c)
            Next
            LowerEnvelope(f, d, arg)
            For c As Integer = 0 To cols - 1
                near(r, c) = If(arg(c) < 0, -1, fromRow(r, arg(c)) * cols + arg(c))
            Next
        Next
        Return near
    End Function

    ''' <summary>
    ''' d(p) = the least (p - q)^2 + f(q) over the q where f is finite, and arg(p) that q (the lower
    ''' one on a tie); d infinite and arg -1 everywhere when f is nowhere finite.
    ''' </summary>
    Private Shared Sub LowerEnvelope(ByVal f As Double(), ByVal d As Double(), ByVal arg As Integer())
        Dim n As Integer = f.Length
        Dim v(n - 1) As Integer, z(n) As Double, k As Integer = -1
        For q As Integer = 0 To n - 1
            If Double.IsInfinity(f(q)) Then Continue For
            Dim s As Double = Double.NegativeInfinity
            Do While k >= 0
                Dim vk As Double = v(k), qd As Double = q
                s = ((f(q) + qd * qd) - (f(v(k)) + vk * vk)) / (2 * qd - 2 * vk)
                If s > z(k) Then Exit Do
                k -= 1
            Loop
            If k < 0 Then s = Double.NegativeInfinity
            k += 1
            v(k) = q : z(k) = s : z(k + 1) = Double.PositiveInfinity
        Next
        Dim j As Integer = 0
        For p As Integer = 0 To n - 1
            If k < 0 Then d(p) = Double.PositiveInfinity : arg(p) = -1 : Continue For
            Do While z(j + 1) < p
                j += 1
            Loop
            d(p) = CDbl(p - v(j)) ^ 2 + f(v(j)) : arg(p) = v(j)
        Next
    End Sub

    ''' <summary>
    ''' For each cell the least, over the sources k with a factor that is a number not below zero,
    ''' of factor(k) times the straight-line distance (map units) to the nearest cell of source k;
    ''' owner gets that source's index (the earlier one on a tie). Cells no source reaches, and
    ''' those whose least value is above maxValue when maxValue is above zero, are NaN with owner -1.
    ''' </summary>
    Private Shared Function WeightedSources(ByVal g As Grid, ByVal cover As Integer(,), ByVal factor As Double(), ByVal maxValue As Double, _
                                            ByRef owner As Integer(,)) As Double(,)
        Dim best As Double(,) = g.Map(Function(r, c) Double.PositiveInfinity)
        Dim won(g.Rows - 1, g.Cols - 1) As Integer
        For k As Integer = 0 To factor.Length - 1
            Dim source As Integer = k
            If Double.IsNaN(factor(k)) OrElse Double.IsInfinity(factor(k)) OrElse factor(k) < 0 Then Continue For
            If Not cover.Cast(Of Integer)().Contains(k) Then Continue For
            Dim near As Integer(,) = NearestCell(g.Map(Function(r, c) If(cover(r, c) = source, 1, 0)))
            For r As Integer = 0 To g.Rows - 1
                For c As Integer = 0 To g.Cols - 1
                    Dim v As Double = factor(k) * g.CellSize * Math.Sqrt((near(r, c) \ g.Cols - r) ^ 2 + (near(r, c) Mod g.Cols - c) ^ 2)
                    If v < best(r, c) Then best(r, c) = v : won(r, c) = k
                Next
            Next
        Next
        owner = won
        Return g.Map(Function(r, c)
                         If Double.IsInfinity(best(r, c)) OrElse (maxValue > 0 AndAlso best(r, c) > maxValue) Then won(r, c) = -1 : Return Double.NaN
                         Return best(r, c)
                     End Function)
    End Function

    ''' <summary>
    ''' Accumulated least cost from the covered cells over the cost grid g (Dijkstra, 8 neighbours,
    ''' a move costing the mean of its two cells' costs times its length); owner gets the index of
    ''' the source each cell's path starts from. No-data and negative cells are barriers. Cells
    ''' not reached, or beyond maxCost when it is above zero, are NaN with owner -1.
    ''' </summary>
    Private Shared Function SpreadCost(ByVal g As Grid, ByVal cover As Integer(,), ByVal maxCost As Double, ByRef owner As Integer(,)) As Double(,)
        Dim rows As Integer = g.Rows, cols As Integer = g.Cols
        Dim passable As Func(Of Integer, Integer, Boolean) = Function(r, c) Not Double.IsNaN(g.Cells(r, c)) AndAlso g.Cells(r, c) >= 0
        Dim acc(rows - 1, cols - 1) As Double, won(rows - 1, cols - 1) As Integer
        Dim queue As New SortedSet(Of Tuple(Of Double, Integer))
        For r As Integer = 0 To rows - 1
            For c As Integer = 0 To cols - 1
                acc(r, c) = Double.PositiveInfinity : won(r, c) = -1
                If cover(r, c) >= 0 AndAlso passable(r, c) Then
                    acc(r, c) = 0 : won(r, c) = cover(r, c)
                    queue.Add(Tuple.Create(0.0, r * cols + c))
                End If
            Next
        Next
        Do While queue.Count > 0
            Dim top As Tuple(Of Double, Integer) = queue.Min
            queue.Remove(top)
            If maxCost > 0 AndAlso top.Item1 > maxCost Then Exit Do
            Dim r0 As Integer = top.Item2 \ cols, c0 As Integer = top.Item2 Mod cols
            For dr As Integer = -1 To 1
                For dc As Integer = -1 To 1
                    Dim r As Integer = r0 + dr, c As Integer = c0 + dc
                    If (dr = 0 AndAlso dc = 0) OrElse r < 0 OrElse c < 0 OrElse r >= rows OrElse c >= cols OrElse Not passable(r, c) Then Continue For
                    Dim length As Double = g.CellSize * If(dr <> 0 AndAlso dc <> 0, Math.Sqrt(2), 1)
                    Dim v As Double = acc(r0, c0) + (g.Cells(r0, c0) + g.Cells(r, c)) / 2 * length
                    If v < acc(r, c) Then
                        If Not Double.IsInfinity(acc(r, c)) Then queue.Remove(Tuple.Create(acc(r, c), r * cols + c))
                        acc(r, c) = v : won(r, c) = won(r0, c0)
                        queue.Add(Tuple.Create(v, r * cols + c))
                    End If
                Next
            Next
        Loop
        owner = won
        Return g.Map(Function(r, c)
                         If Double.IsInfinity(acc(r, c)) OrElse (maxCost > 0 AndAlso acc(r, c) > maxCost) Then won(r, c) = -1 : Return Double.NaN
                         Return acc(r, c)
                     End Function)
    End Function

    ''' <summary>
    ''' Writes each cell's source value (values(owner), no-data where owner is -1): integer cells
    ''' when every value is a whole number, floating point otherwise.
    ''' </summary>
    Private Shared Function WriteZones(ByVal g As Grid, ByVal owner As Integer(,), ByVal values As Double(), ByVal path As String, ByVal name As String, _
                                       ByVal format As String, ByRef msg As String) As IRasterDataset2
        Dim cells As Double(,) = g.Map(Function(r, c) If(owner(r, c) < 0, Double.NaN, values(owner(r, c))))
        Dim whole As Boolean = cells.Cast(Of Double)().All(Function(v) Double.IsNaN(v) OrElse (v = Math.Round(v) AndAlso Math.Abs(v) < Integer.MaxValue))
        Return WriteGrid(g, cells, path, name, format, msg, If(whole, rstPixelType.PT_LONG, rstPixelType.PT_FLOAT))
    End Function

#End Region

End Class
End Namespace
