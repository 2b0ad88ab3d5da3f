Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ETS40_92
''' <summary>ETS_Core: rasters cut by polygons, and statistics of a raster by zones and at points.</summary>
Partial Public Class ETS_Core

    ''' <summary>
    ''' The cells of the raster inside the polygons (centre inside), on the raster's cells over the
    ''' polygons' extent; the other cells there are no-data.
    ''' </summary>
    Public Function ClipRasterWithFeatures(ByVal raster As IRaster, ByVal polygons As IFeatureClass, ByVal path As String, ByVal name As String, _
                                           ByVal format As String, ByRef msg As String) As IRasterDataset2
        Dim g As Grid = ReadGrid(raster, msg)
        If g Is Nothing OrElse Not HasFeatures(polygons, "ClipRasterWithFeatures", msg) Then Return Nothing
        Dim cover As Integer(,) = CoverCells(g, ReadFeatures(polygons))
        Dim r0 As Integer = g.Rows, c0 As Integer = g.Cols, r1 As Integer = -1, c1 As Integer = -1
        For r As Integer = 0 To g.Rows - 1
            For c As Integer = 0 To g.Cols - 1
                If cover(r, c) >= 0 Then r0 = Math.Min(r0, r) : r1 = Math.Max(r1, r) : c0 = Math.Min(c0, c) : c1 = Math.Max(c1, c)
            Next
        Next
        If r1 < 0 Then msg = " ETS_Core.ClipRasterWithFeatures: the polygons hold no cell of the raster" : Return Nothing
        Dim clip As New Grid With {.CellSize = g.CellSize, .SpatialReference = g.SpatialReference, _
                                   .LLX = g.LLX + c0 * g.CellSize, .LLY = g.LLY + (g.Rows - 1 - r1) * g.CellSize}
        ReDim clip.Cells(r1 - r0, c1 - c0)
        Return WriteGrid(clip, clip.Map(Function(r, c) If(cover(r + r0, c + c0) >= 0, g.Cells(r + r0, c + c0), Double.NaN)), path, name, format, msg)
    End Function

    ''' <summary>The raster with the cells inside the polygons (centre inside) made no-data.</summary>
    Public Function EraseRasterWithFeatures(ByVal raster As IRaster, ByVal polygons As IFeatureClass, ByVal path As String, ByVal name As String, _
                                            ByVal format As String, ByRef msg As String) As IRasterDataset2
        Dim g As Grid = ReadGrid(raster, msg)
        If g Is Nothing OrElse Not HasFeatures(polygons, "EraseRasterWithFeatures", msg) Then Return Nothing
        Dim cover As Integer(,) = CoverCells(g, ReadFeatures(polygons))
        Return WriteGrid(g, g.Map(Function(r, c) If(cover(r, c) >= 0, Double.NaN, g.Cells(r, c))), path, name, format, msg)
    End Function

    ''' <summary>
    ''' Cut and fill against the polygons' design heights (heightField): inside a polygon each cell
    ''' holds the surface minus the polygon's height (positive to cut, negative to fill); outside
    ''' the polygons no-data. msg gives the total cut and fill volumes (cell area times depth).
    ''' </summary>
    Public Function CutFillRaster(ByVal polygons As IFeatureClass, ByVal raster As IRaster, ByVal path As String, ByVal name As String, _
                                  ByVal format As String, ByVal heightField As String, ByRef msg As String) As IRasterDataset2
        Dim g As Grid = ReadGrid(raster, msg)
        If g Is Nothing OrElse Not HasFeatures(polygons, "CutFillRaster", msg) Then Return Nothing
        Dim field As Integer = polygons.FindField(heightField)
        If field < 0 Then msg = " ETS_Core.CutFillRaster: no field " & heightField : Return Nothing
        Dim features As List(Of IFeature) = ReadFeatures(polygons)
        Dim cover As Integer(,) = CoverCells(g, features)
        Dim cut, fill As Double
        Dim cells = g.Map(Function(r, c)
                              If cover(r, c) < 0 Then Return Double.NaN
                              Dim d As Double = g.Cells(r, c) - CDbl(features(cover(r, c)).Value(field))
                              If d > 0 Then cut += d * g.CellSize ^ 2 Else If d < 0 Then fill -= d * g.CellSize ^ 2
                              Return d
                          End Function)
        Dim result As IRasterDataset2 = WriteGrid(g, cells, path, name, format, msg)
        If result IsNot Nothing Then msg = String.Format(Globalization.CultureInfo.InvariantCulture, " {0} {1}", cut, fill)
        Return result
    End Function

    ''' <summary>
    ''' A copy of the zone polygons with the statistics of the raster cells inside each (centre
    ''' inside): the fields StatisticsFields names, after the prefix given in statistics.
    ''' </summary>
    Public Function ZonalStatistics(ByVal zones As IFeatureClass, ByVal values As IRaster, ByVal outFeatureClass As String, _
                                    ByVal statistics As String, ByRef msg As String) As IFeatureClass
        Dim g As Grid = ReadGrid(values, msg)
        If g Is Nothing OrElse Not HasFeatures(zones, "ZonalStatistics", msg) Then Return Nothing
        Dim features As List(Of IFeature) = ReadFeatures(zones)
        Dim cover As Integer(,) = CoverCells(g, features)
        Dim inZone = features.Select(Function(f) New List(Of Double)).ToList()
        For r As Integer = 0 To g.Rows - 1
            For c As Integer = 0 To g.Cols - 1
                If cover(r, c) >= 0 AndAlso Not Double.IsNaN(g.Cells(r, c)) Then inZone(cover(r, c)).Add(g.Cells(r, c))
            Next
        Next
        Return WriteStatistics(zones, features, outFeatureClass, esriGeometryType.esriGeometryPolygon, statistics, False, g.CellSize, msg, _
                               Function(k) inZone(k), Nothing)
    End Function

    ''' <summary>
    ''' The points with the raster's value at each (the first field StatisticsFields names) and the
    ''' statistics of the classCount x classCount cells around it. field is the tool's sort order
    ''' code (the first low, the second high: which value wins ties for the median, majority and
    ''' minority); classBreaks is the prefix of the field names.
    ''' </summary>
    Public Function PointStatistics(ByVal points As IFeatureClass, ByVal surface As IRaster, ByVal outFeatureClass As String, _
                                    ByVal field As String, ByVal classCount As Short, ByVal classBreaks As String, _
                                    ByRef msg As String) As IFeatureClass
        Dim g As Grid = ReadGrid(surface, msg)
        If g Is Nothing OrElse Not HasFeatures(points, "PointStatistics", msg) Then Return Nothing
        Dim features As List(Of IFeature) = ReadFeatures(points)
        Dim h As Integer = Math.Max(3, classCount Or 1) \ 2
        Dim cellOf As Func(Of Integer, Integer()) = Function(k)
                                                         Dim r, c As Integer
                                                         Dim p As IPoint = features(k).Shape
                                                         Return If(g.CellOf(p.X, p.Y, r, c), New Integer() {r, c}, Nothing)
                                                     End Function
        Return WriteStatistics(points, features, outFeatureClass, esriGeometryType.esriGeometryPoint, classBreaks, field = StringTable.GetString(42673), g.CellSize, msg, _
            Function(k)
                Dim window As New List(Of Double)
                Dim at As Integer() = cellOf(k)
                If at Is Nothing Then Return window
                For r As Integer = Math.Max(0, at(0) - h) To Math.Min(g.Rows - 1, at(0) + h)
                    For c As Integer = Math.Max(0, at(1) - h) To Math.Min(g.Cols - 1, at(1) + h)
                        If Not Double.IsNaN(g.Cells(r, c)) Then window.Add(g.Cells(r, c))
                    Next
                Next
                Return window
            End Function, _
            Function(k) If(cellOf(k) Is Nothing, Double.NaN, g.Cells(cellOf(k)(0), cellOf(k)(1))))
    End Function

    ''' <summary>
    ''' The statistics fields the zonal and point statistics tools give their output, by their
    ''' numbered names: count (an integer), area, minimum, maximum, range, mean, standard
    ''' deviation, sum, median, majority, minority. Point statistics put the value at the point
    ''' (42983) first.
    ''' </summary>
    Private Shared ReadOnly StatisticsFields As Integer() = {42992, 43003, 43010, 43017, 43024, 43035, 42521, 43044, 43057, 43064, 43075}

    ''' <summary>False, with the reason in msg, when there is no feature class or it holds no features.</summary>
    Private Shared Function HasFeatures(ByVal fc As IFeatureClass, ByVal member As String, ByRef msg As String) As Boolean
        If fc IsNot Nothing AndAlso fc.FeatureCount(Nothing) > 0 Then Return True
        msg = " ETS_Core." & member & ": no input features"
        Return False
    End Function

    ''' <summary>
    ''' A new feature class (outFeatureClass) holding each input feature's shape and fields, plus
    ''' the statistics of the values valuesOf(k) gives for feature k, under the field prefix the
    ''' tools build (up to three characters and the separator), and first, when valueAt is given,
    ''' the value at the feature.
    ''' </summary>
    Private Shared Function WriteStatistics(ByVal source As IFeatureClass, ByVal features As List(Of IFeature), ByVal outFeatureClass As String, _
                                            ByVal type As esriGeometryType, ByVal prefix As String, ByVal high As Boolean, ByVal cellSize As Double, _
                                            ByRef msg As String, ByVal valuesOf As Func(Of Integer, List(Of Double)), _
                                            ByVal valueAt As Func(Of Integer, Double)) As IFeatureClass
        If Len(prefix) > 3 Then
            prefix = Left(prefix, 3) & StringTable.GetString(30330)
        ElseIf Len(prefix) <> 0 Then
            prefix &= StringTable.GetString(30330)
        End If
        Dim ids As List(Of Integer) = If(valueAt Is Nothing, StatisticsFields.ToList(), {42983}.Concat(StatisticsFields).ToList())
        Dim names As New List(Of String)
        Dim fields As List(Of Object) = AttributePairs(source, names)
        For Each id As Integer In ids
            fields.AddRange({prefix & StringTable.GetString(id), If(id = 42992, esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeDouble)})
        Next
        Dim fc As IFeatureClass = NewFeatureClass(outFeatureClass, type, False, msg, fields.ToArray())
        If fc Is Nothing Then Return Nothing
        Dim cursor As IFeatureCursor = fc.Insert(True)
        For k As Integer = 0 To features.Count - 1
            Dim buffer As IFeatureBuffer = fc.CreateFeatureBuffer()
            buffer.Shape = features(k).ShapeCopy
            CopyAttributes(features(k), source, buffer, fc, names)
            Dim v As List(Of Double) = valuesOf(k)
            Dim stats As Double() = Statistics(v, cellSize, high)
            If valueAt IsNot Nothing Then buffer.Value(fc.FindField(prefix & StringTable.GetString(42983))) = valueAt(k)
            For i As Integer = 0 To StatisticsFields.Length - 1
                If v.Count > 0 OrElse i = 0 Then buffer.Value(fc.FindField(prefix & StringTable.GetString(StatisticsFields(i)))) = stats(i)
            Next
            cursor.InsertFeature(buffer)
        Next
        cursor.Flush()
        msg = String.Empty
        Return fc
    End Function

    ''' <summary>
    ''' Count, area, minimum, maximum, range, mean, standard deviation, sum, median, majority and
    ''' minority of the values (cells of cellSize); high settles ties towards the higher value.
    ''' </summary>
    Private Shared Function Statistics(ByVal v As List(Of Double), ByVal cellSize As Double, ByVal high As Boolean) As Double()
        If v.Count = 0 Then Return New Double(10) {}
        Dim sorted = v.OrderBy(Function(x) x).ToList()
        Dim counts = sorted.GroupBy(Function(x) x).ToList()
        If high Then counts.Reverse()
        Dim mean As Double = v.Average()
        Return {v.Count, v.Count * cellSize * cellSize, sorted.First(), sorted.Last(), sorted.Last() - sorted.First(), mean, _
                Math.Sqrt(v.Sum(Function(x) (x - mean) ^ 2) / v.Count), v.Sum(), sorted(If(high, sorted.Count \ 2, (sorted.Count - 1) \ 2)), _
                counts.OrderByDescending(Function(k) k.Count()).First().Key, counts.OrderBy(Function(k) k.Count()).First().Key}
    End Function

End Class
End Namespace
