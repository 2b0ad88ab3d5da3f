Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports SurfaceTools

''' <summary>
''' Rasters cut by polygons and statistics by zones and at points, behind the licence gate. Zonal
''' statistics runs through its own Execute; the other tools stop at hidden texts (the output
''' name check, the input type names), so their tests call the core member as Execute would.
''' </summary>
Public Class ZoneTests
    Private ReadOnly m_dir As String = NewFolder()
    Private ReadOnly Format As String = StringTable.vj(90047)
    Private ReadOnly Core As ETS40_92.ETS_Core = New ETS40_92.ETS_CoreClass

    ''' <summary>A 5 x 5 grid of 10-unit cells whose value is 10 * row (from the north) + column.</summary>
    Private Function Ids(name As String) As IRaster
        Return Dem(m_dir, name, 5, Function(c, r) 10 * r + c)
    End Function
    ''' <summary>The polygon over cells 1-2 across and 1-2 down (centres 15 and 25 each way).</summary>
    Private Function Block(name As String, Optional height As Double = 0) As IFeatureClass
        Return Shapes(m_dir, name, False, {CType(Square(10, 20, 30, 40), IGeometry)}, "HEIGHT", {height})
    End Function

    <Fact>
    Public Sub ClipKeepsTheCellsInsideThePolygons()
        Dim msg As String = ""
        Dim g = Cells(Core.ClipRasterWithFeatures(Ids("ids"), Block("block"), m_dir, "clip", Format, msg), m_dir, "clip", msg)
        Assert.Equal({2, 2, 10.0, 20.0}, {g.NCols, g.NRows, g.XLL, g.YLL})
        Assert.Equal({11.0, 12.0, 21.0, 22.0}, {g.Values(0, 0), g.Values(0, 1), g.Values(1, 0), g.Values(1, 1)})
    End Sub

    <Fact>
    Public Sub EraseEmptiesTheCellsInsideThePolygons()
        Dim msg As String = ""
        Dim g = Cells(Core.EraseRasterWithFeatures(Ids("ids"), Block("block"), m_dir, "erase", Format, msg), m_dir, "erase", msg)
        Assert.Equal(g.NoData, g.Values(1, 1))
        Assert.Equal(g.NoData, g.Values(2, 2))
        Assert.Equal(13.0, g.Values(1, 3))
        Assert.Equal(25, g.Values.Cast(Of Double)().Count())
    End Sub

    <Fact>
    Public Sub CutFillIsTheSurfaceAgainstThePolygonHeight()
        Dim msg As String = ""
        Dim surface = Dem(m_dir, "tilt", 5, Function(c, r) If(c < 2, 12, 7))
        Dim g = Cells(Core.CutFillRaster(Block("pad", 10), surface, m_dir, "cf", Format, "HEIGHT", msg), m_dir, "cf", msg)
        Assert.Equal({2.0, -3.0}, {g.Values(1, 1), g.Values(1, 2)})
        Assert.Equal(g.NoData, g.Values(0, 0))
        ' Two cells cut 2 deep and two filled 3 deep, 100 square units each.
        Assert.Equal(" 400 600", msg)
    End Sub

    ''' <summary>Runs the zonal statistics tool behind the licence gate on zones.shp and ids, writing zstats.shp.</summary>
    Private Function RunZonal(overwrite As Boolean) As GPMessages
        Dim tool As IGPFunction = New FenlaNia.ETS_GPZonalStatistics()
        Dim values As IArray = tool.ParameterInfo
        Dim texts = {IO.Path.Combine(m_dir, "zones.shp"), IO.Path.Combine(m_dir, "ids"), IO.Path.Combine(m_dir, "zstats.shp"), ""}
        For i As Integer = 0 To values.Count - 1
            Dim p As IGPParameterEdit = CType(values.Element(i), IGPParameterEdit)
            p.Value = p.DataType.CreateValue(texts(i))
        Next
        Dim messages As New GPMessages()
        RegistryHelper._valueSizes(5) = 5
        Try
            tool.Execute(values, Nothing, New GPEnvironmentManager() With {.OverwriteOutput = overwrite}, messages)
        Finally
            RegistryHelper._valueSizes(5) = 0
        End Try
        Return messages
    End Function

    <Fact>
    Public Sub ZonalStatisticsRunsThroughItsExecute()
        Block("zones", 10)
        Ids("ids")
        Assert.Equal(esriGPMessageSeverity.esriGPMessageSeverityInformative, RunZonal(False).MaxSeverity)
        Dim out As IFeatureClass = FeatureClass.Open(IO.Path.Combine(m_dir, "zstats.shp"))
        Dim row = Rows(out, "no output")(0)
        Dim stat As Func(Of Integer, Double) = Function(id) CDbl(row.Value(out.FindField(StringTable.GetString(id))))
        ' Cells 11, 12, 21, 22: count, area, minimum, maximum, mean, sum.
        Assert.Equal({4.0, 400, 11, 22, 16.5, 66}, {stat(42992), stat(43003), stat(43010), stat(43017), stat(43035), stat(43044)})
        Assert.Equal(10.0, CDbl(row.Value(out.FindField("HEIGHT"))))
        ' An existing output is refused unless the environment allows overwriting.
        Assert.Equal(esriGPMessageSeverity.esriGPMessageSeverityError, RunZonal(False).MaxSeverity)
        Assert.Equal(esriGPMessageSeverity.esriGPMessageSeverityWarning, RunZonal(True).MaxSeverity)
    End Sub

    <Fact>
    Public Sub PointStatisticsSamplesTheWindowAroundEachPoint()
        Dim msg As String = ""
        Dim pts = Shapes(m_dir, "pts", False, {CType(Pt(25, 25), IGeometry), Pt(1, 49)}, "NAME", {"centre", "corner"})
        Dim out = Core.PointStatistics(pts, Ids("ids"), IO.Path.Combine(m_dir, "pstats.shp"), StringTable.vj(42660), 3, "", msg)
        Dim rows = GisData.Rows(out, msg)
        Dim stat As Func(Of Integer, Integer, Double) = Function(k, id) CDbl(rows(k).Value(out.FindField(StringTable.GetString(id))))
        ' The centre point is in cell (2, 2): value 22, window 11..33.
        Assert.Equal({22.0, 9, 11, 33, 22}, {stat(0, 42983), stat(0, 42992), stat(0, 43010), stat(0, 43017), stat(0, 43057)})
        ' The corner window holds four cells: 0, 1, 10, 11.
        Assert.Equal({0.0, 4, 5.5}, {stat(1, 42983), stat(1, 42992), stat(1, 43035)})
        Assert.Equal("corner", CStr(rows(1).Value(out.FindField("NAME"))))
    End Sub

    <Fact>
    Public Sub TiesFollowTheSortOrder()
        Dim msg As String = ""
        Dim pts = Shapes(m_dir, "pt", False, {CType(Pt(5, 5), IGeometry)}, "ID", {1})
        ' The corner window holds 1, 1, 2, 2: the low order takes 1, the high 2.
        Dim grid = Dem(m_dir, "pairs", 3, Function(c, r) If(c = 0, 1, 2))
        Dim low = Core.PointStatistics(pts, grid, IO.Path.Combine(m_dir, "low.shp"), StringTable.vj(42660), 3, "", msg)
        Dim high = Core.PointStatistics(pts, grid, IO.Path.Combine(m_dir, "high.shp"), StringTable.vj(42673), 3, "", msg)
        For Each id In {43057, 43064, 43075}
            Assert.Equal(1.0, CDbl(Rows(low, msg)(0).Value(low.FindField(StringTable.GetString(id)))))
            Assert.Equal(2.0, CDbl(Rows(high, msg)(0).Value(high.FindField(StringTable.GetString(id)))))
        Next
    End Sub

    <Fact>
    Public Sub NoFeaturesOrAnExistingOutputGiveNoResult()
        Dim msg As String = ""
        Dim empty As IFeatureClass = New FeatureWorkspace(m_dir).CreateFeatureClass("none", Block("shape").Fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Assert.Null(Core.EraseRasterWithFeatures(Ids("ids"), empty, m_dir, "e1", Format, msg))
        Assert.Contains("no input features", msg)
        Dim zones = Block("z")
        Assert.NotNull(Core.ZonalStatistics(zones, Ids("ids2"), IO.Path.Combine(m_dir, "twice.shp"), "", msg))
        Assert.Null(Core.ZonalStatistics(zones, Ids("ids3"), IO.Path.Combine(m_dir, "twice.shp"), "", msg))
        Assert.Contains("exists already", msg)
    End Sub
End Class
