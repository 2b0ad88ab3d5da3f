Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports SurfaceTools

''' <summary>
''' The raster tools behind the licence gate. Each tool's Execute stops at ETG_IsValidRasterName,
''' which refuses every output name (a hidden text), so each test calls what Execute calls next,
''' with the input opened as the tool opens it and the output path, name and format the name check
''' would give.
''' </summary>
Public Class RasterTests
    Private ReadOnly m_dir As String = NewFolder()
    Private ReadOnly Format As String = StringTable.vj(90047)
    Private ReadOnly Core As ETS40_92.ETS_Core = New ETS40_92.ETS_CoreClass

    Private Function Dem(name As String, size As Integer, f As Func(Of Integer, Integer, Double), Optional cell As Integer = 10) As IRaster
        Return GisData.Dem(m_dir, name, size, f, cell)
    End Function
    Private Function Result(ds As IRasterDataset2, name As String, msg As String) As AsciiGrid
        Return Cells(ds, m_dir, name, msg)
    End Function

    <Fact>
    Public Sub SlopeOfAPlaneInDegreesAndPercent()
        Dim plane = Dem("plane", 6, Function(c, r) 5 * c)
        Dim msg As String = ""
        Dim deg = Result(Core.SlopeRaster(plane, m_dir, "deg", Format, False, msg), "deg", msg)
        Assert.Equal(Math.Atan(0.5) * 180 / Math.PI, deg.Values(2, 3), 6)
        ' Edge cells take the centre's value for the missing neighbours, which halves the rise there.
        Assert.Equal(Math.Atan(0.25) * 180 / Math.PI, deg.Values(2, 0), 6)
        Dim pct = Result(Core.SlopeRaster(plane, m_dir, "pct", Format, True, msg), "pct", msg)
        Assert.Equal(50, pct.Values(3, 3), 6)
    End Sub

    <Fact>
    Public Sub AspectOfAPlaneFacingEastAndOfFlatGround()
        Dim msg As String = ""
        Dim east = Result(Core.AspectRaster(Dem("east", 5, Function(c, r) 100 - 3 * c), m_dir, "asp", Format, msg), "asp", msg)
        Assert.Equal(90, east.Values(2, 2), 6)
        Dim south = Result(Core.AspectRaster(Dem("south", 5, Function(c, r) 100 - 3 * r), m_dir, "asps", Format, msg), "asps", msg)
        Assert.Equal(180, south.Values(2, 2), 6)
        Dim flat = Result(Core.AspectRaster(Dem("flat", 5, Function(c, r) 7), m_dir, "aspf", Format, msg), "aspf", msg)
        Assert.Equal(-1, flat.Values(2, 2))
    End Sub

    <Fact>
    Public Sub HillshadeOfFlatGroundAndOfASlopeFacingTheLight()
        Dim msg As String = ""
        Dim flat = Result(Core.HillshadeRaster(Dem("flat", 5, Function(c, r) 7), m_dir, "hs", Format, 315, 45, msg), "hs", msg)
        Assert.Equal(Math.Round(255 * Math.Cos(Math.PI / 4)), flat.Values(2, 2))
        ' A 45 degree slope facing west, lit from the west at 45 degrees, faces the light square on.
        Dim west = Result(Core.HillshadeRaster(Dem("west", 5, Function(c, r) 10 * c), m_dir, "hsw", Format, 270, 45, msg), "hsw", msg)
        Assert.Equal(255, west.Values(2, 2))
    End Sub

    ''' <summary>A bowl z = x^2 + y^2 about the centre cell, in map units.</summary>
    Private Function Bowl(name As String) As IRaster
        Return Dem(name, 7, Function(c, r) ((c - 3) * 10) ^ 2 + ((r - 3) * 10) ^ 2)
    End Function

    <Fact>
    Public Sub GeneralCurvatureOfABowlIsConcave()
        Dim msg As String = ""
        Dim g = Result(Core.GeneralCurvature(Bowl("bowl"), m_dir, "gc", Format, msg), "gc", msg)
        Assert.Equal(-400, g.Values(3, 3), 6)
        Assert.Equal(-400, g.Values(2, 4), 6)
    End Sub

    <Fact>
    Public Sub PlanCurvatureAcrossABowlAndAPlane()
        Dim msg As String = ""
        Dim g = Result(Core.PlanCurvature(Bowl("bowl"), m_dir, "pc", Format, msg), "pc", msg)
        Assert.Equal(200, g.Values(3, 4), 6)
        ' The bottom of the bowl has no slope: no direction to be across.
        Assert.Equal(0, g.Values(3, 3))
    End Sub

    <Fact>
    Public Sub ProfileCurvatureDownABowl()
        Dim msg As String = ""
        Dim g = Result(Core.ProfileCurvature(Bowl("bowl"), m_dir, "prc", Format, msg), "prc", msg)
        Assert.Equal(-200, g.Values(3, 4), 6)
        Assert.Equal(-200, g.Values(2, 3), 6)
    End Sub

    <Fact>
    Public Sub SmoothAveragesAndCanKeepPeaks()
        Dim peak As Func(Of Integer, Integer, Double) = Function(c, r) If(c = 1 AndAlso r = 1, 9, 0)
        Dim msg As String = ""
        Dim mean = Result(Core.SmoothRaster(Dem("peak", 4, peak), m_dir, "sm", Format, StringTable.vj(40993), msg), "sm", msg)
        Assert.Equal(1, mean.Values(1, 1), 6)
        ' A corner window holds four cells.
        Assert.Equal(9 / 4, mean.Values(0, 0), 6)
        Dim kept = Result(Core.SmoothRaster(Dem("peak2", 4, peak), m_dir, "smk", Format, StringTable.vj(40986), msg), "smk", msg)
        Assert.Equal(9, kept.Values(1, 1))
    End Sub

    <Fact>
    Public Sub InvertTurnsPeaksIntoPits()
        Dim msg As String = ""
        Dim inv = Result(Core.InvertRaster(Dem("hill", 3, Function(c, r) 10 + c + 3 * r), m_dir, "inv", Format, msg), "inv", msg)
        ' Range 10..18: 10 becomes 18 and 18 becomes 10.
        Assert.Equal(18, inv.Values(0, 0))
        Assert.Equal(10, inv.Values(2, 2))
    End Sub

    <Fact>
    Public Sub FocalStatisticsByTheToolsCodes()
        Dim src = Dem("steps", 5, Function(c, r) c)
        Dim msg As String = ""
        Dim mean = Result(Core.FocalStatistics(src, m_dir, "fmean", Format, StringTable.vj(42480), StringTable.vj(42660), 3, msg), "fmean", msg)
        Assert.Equal(2, mean.Values(2, 2), 6)
        Dim range = Result(Core.FocalStatistics(src, m_dir, "frange", Format, StringTable.vj(42541), StringTable.vj(42660), 5, msg), "frange", msg)
        Assert.Equal(4, range.Values(2, 2))
        ' A 3x3 window at the west edge holds columns 0 and 1 three times each: the sort order settles the majority.
        Dim low = Result(Core.FocalStatistics(src, m_dir, "flow", Format, StringTable.vj(42489), StringTable.vj(42660), 3, msg), "flow", msg)
        Dim high = Result(Core.FocalStatistics(src, m_dir, "fhigh", Format, StringTable.vj(42489), StringTable.vj(42673), 3, msg), "fhigh", msg)
        Assert.Equal(0, low.Values(2, 0))
        Assert.Equal(1, high.Values(2, 0))
        Assert.Null(Core.FocalStatistics(src, m_dir, "fbad", Format, "no such statistic", StringTable.vj(42660), 3, msg))
        Assert.Contains("unknown statistic", msg)
    End Sub

    <Fact>
    Public Sub ConstantRasterCoversTheExtent()
        Dim ext As New Envelope()
        ext.PutCoords(100, 200, 150, 230)
        Dim msg As String = ""
        Dim g = Result(CType(Core, ETS40_92._ETS_Core).CreateConstantRaster(m_dir, "const", Format, ext, New UnknownCoordinateSystem(), StringTable.vj(40525), 7.6, 10, msg), "const", msg)
        Assert.Equal({5, 3, 100.0, 200.0}, {g.NCols, g.NRows, g.XLL, g.YLL})
        Assert.True(g.Values.Cast(Of Double)().All(Function(v) v = 8))
        Assert.Null(Core.CreateConstantRaster(m_dir, "none", Format, Nothing, Nothing, StringTable.vj(40510), 1, 10, msg))
    End Sub

    <Fact>
    Public Sub RandomRasterRepeatsForTheSameSeed()
        Dim ext As New Envelope()
        ext.PutCoords(0, 0, 100, 100)
        Dim msg As String = ""
        Dim a = Result(Core.CreateRandomRaster(m_dir, "ra", Format, ext, Nothing, 10, 5, 42, msg), "ra", msg)
        Dim b = Result(Core.CreateRandomRaster(m_dir, "rb", Format, ext, Nothing, 10, 5, 42, msg), "rb", msg)
        Assert.Equal(a.Values, b.Values)
        Assert.True(a.Values.Cast(Of Double)().All(Function(v) v >= 0 AndAlso v <= 1))
        Assert.True(a.Values.Cast(Of Double)().Distinct().Count() > 10)
    End Sub

    <Fact>
    Public Sub ClipKeepsTheCellsInsideTheEnvelope()
        Dim ext As New Envelope()
        ext.PutCoords(12, 8, 38, 31)
        Dim msg As String = ""
        Dim g = Result(Core.ClipRasterWithEnvelope(Dem("ids", 5, Function(c, r) 10 * r + c), ext, m_dir, "clip", Format, msg), "clip", msg)
        ' Centres 15..35 across and 15..25 up: columns 1-3 of rows 2-3 (from the north).
        Assert.Equal({3, 2, 10.0, 10.0}, {g.NCols, g.NRows, g.XLL, g.YLL})
        Assert.Equal(21, g.Values(0, 0))
        Assert.Equal(33, g.Values(1, 2))
        ext.PutCoords(500, 500, 600, 600)
        Assert.Null(Core.ClipRasterWithEnvelope(Dem("ids2", 5, Function(c, r) 1), ext, m_dir, "clip2", Format, msg))
    End Sub

    <Fact>
    Public Sub VolumeAboveBelowAndNetOfALevel()
        Dim src = Dem("block", 2, Function(c, r) If(c = 0, 12, 7))
        Dim msg As String = ""
        Dim above = Result(Core.VolumeOfRaster(src, m_dir, "va", Format, StringTable.vj(41851), 10, msg), "va", msg)
        Assert.Equal(200, above.Values(0, 0))
        Assert.Equal(0, above.Values(0, 1))
        Assert.Equal(" 400", msg)
        Core.VolumeOfRaster(src, m_dir, "vb", Format, StringTable.vj(41862), 10, msg)
        Assert.Equal(" 600", msg)
        Core.VolumeOfRaster(src, m_dir, "vn", Format, StringTable.vj(41873), 10, msg)
        Assert.Equal(" -200", msg)
    End Sub

    <Fact>
    Public Sub CleanBoundariesRemovesIsolatedCells()
        Dim msg As String = ""
        Dim g = Result(Core.CleanBoundaries(Dem("zones", 5, Function(c, r) If(c = 2 AndAlso r = 2, 5, If(c < 3, 1, 2))), m_dir, "clean", Format, msg), "clean", msg)
        Assert.Equal(1, g.Values(2, 2))
        Assert.Equal(2, g.Values(2, 3))
    End Sub

    <Fact>
    Public Sub ChangeRasterTypeConvertsToTheToolsCode()
        Dim msg As String = ""
        Dim src = Dem("floats", 3, Function(c, r) If(r = 1, 9999, c + 0.4))
        Dim ds = RasterTools.ETG_ChangeDataType(src, m_dir, "int16", Format, "Integer 16-bit", True, False)
        Dim g = Result(ds, "int16", "ETG_ChangeDataType gave no raster")
        Assert.False(g.IsFloat)
        Assert.Equal({0.0, 1.0, 2.0}, {g.Values(0, 0), g.Values(0, 1), g.Values(0, 2)})
        ' The opposite of the no-data value (-9999) is a value like any other.
        Assert.Equal(9999.0, g.Values(1, 1))
        Assert.Equal(PixelTypeOf(ds), rstPixelType.PT_SHORT)
    End Sub
    Private Shared Function PixelTypeOf(ds As IRasterDataset2) As rstPixelType
        Return CType(ds.CreateFullRaster(), IRasterProps).PixelType
    End Function

    <Fact>
    Public Sub ReplaceNoDataFillsOnlyTheEmptyCells()
        Dim src = Dem("holes", 3, Function(c, r) If(c = r, Double.NaN, 4))
        Dim g = Result(GridCalculator.ETG_ReplaceNoDataValues(m_dir, "filled", Format, src, Nothing, 9, False, True), "filled", "no result")
        Assert.Equal({9.0, 4.0, 9.0}, {g.Values(0, 0), g.Values(0, 1), g.Values(1, 1)})
    End Sub

    <Fact>
    Public Sub RasterCalculatorEvaluatesTheExpressionPerCell()
        Dim a = Dem("a", 3, Function(c, r) c)
        Dim b = Dem("b", 3, Function(c, r) If(r = 0, Double.NaN, 10 * r))
        Dim g = Result(GridCalculator.ETG_CalcRastersA(m_dir, "calc", Format, a, b, Nothing, Nothing, "A*2+B", True, False, True), "calc", "no result")
        Assert.Equal(12.0, g.Values(1, 1))
        Assert.Equal(g.NoData, g.Values(0, 1))
        ' A raster of another cell size is resampled to A's first.
        Dim coarse = Dem("coarse", 2, Function(c, r) 5, 20)
        g = Result(GridCalculator.ETG_CalcRastersA(m_dir, "calc2", Format, Dem("a4", 4, Function(c, r) c), coarse, Nothing, Nothing, "A+B", True, False, True), "calc2", "no result")
        Assert.Equal({4, 4}, {g.NCols, g.NRows})
        Assert.Equal(8.0, g.Values(3, 3))
        ' A raster that starts 2.6 cells east of A is read against A's nearest column, the fourth.
        Dim east As String = IO.Path.Combine(m_dir, "east")
        IO.File.WriteAllText(east, "ncols 3" & vbLf & "nrows 6" & vbLf & "xllcorner 26" & vbLf & "yllcorner 0" & vbLf & "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf & String.Concat(Enumerable.Repeat("0 0 0" & vbLf, 6)))
        Dim b2 = CType(New GPUtilities().OpenDataset(New DERasterDatasetType().CreateValue(east)), IRasterDataset2).CreateFullRaster()
        g = Result(GridCalculator.ETG_CalcRastersA(m_dir, "calc3", Format, Dem("a6", 6, Function(c, r) c), b2, Nothing, Nothing, "A+B", True, False, True), "calc3", "no result")
        Assert.Equal({3.0, 4.0, 5.0}, {g.Values(0, 0), g.Values(0, 1), g.Values(0, 2)})
        ' Integer output from A alone: whole numbers, and -32768 for no-data.
        g = Result(GridCalculator.ETG_CalcRastersA(m_dir, "calc5", Format, b, Nothing, Nothing, Nothing, "A/3", True, True, True), "calc5", "no result")
        Assert.Equal({-32768.0, -32768.0, 3.0}, {g.NoData, g.Values(0, 0), g.Values(1, 0)})
        ' Rasters in two different custom projections (no factory code) are not combined.
        IO.File.WriteAllText(IO.Path.Combine(m_dir, "pa.prj"), "PROJCS[""Local A"",UNIT[""Meter"",1.0]]")
        IO.File.WriteAllText(IO.Path.Combine(m_dir, "pb.prj"), "PROJCS[""Local B"",UNIT[""Meter"",1.0]]")
        Assert.Null(GridCalculator.ETG_CalcRastersA(m_dir, "calc4", Format, Dem("pa", 3, Function(c, r) c), Dem("pb", 3, Function(c, r) c), Nothing, Nothing, "A+B", True, False, True))
    End Sub

    <Fact>
    Public Sub NoDataCellsStayEmptyAndNeighboursUseTheCentre()
        Dim msg As String = ""
        Dim g = Result(Core.SlopeRaster(Dem("gap", 5, Function(c, r) If(c = 2 AndAlso r = 2, Double.NaN, 5 * c)), m_dir, "gaps", Format, True, msg), "gaps", msg)
        Assert.Equal(g.NoData, g.Values(2, 2))
        ' West of the gap: the east neighbour is missing and counts as the centre.
        Assert.Equal(37.5, g.Values(2, 1), 6)
    End Sub

    <Fact>
    Public Sub AnExistingOutputOrNoInputGivesNoResult()
        Dim src = Dem("p", 3, Function(c, r) c)
        Dim msg As String = ""
        Assert.NotNull(Core.InvertRaster(src, m_dir, "once", Format, msg))
        Assert.Null(Core.InvertRaster(src, m_dir, "once", Format, msg))
        Assert.Contains("could not be created", msg)
        Assert.Null(Core.AspectRaster(Nothing, m_dir, "none", Format, msg))
        Assert.Contains("no input raster", msg)
    End Sub
End Class
