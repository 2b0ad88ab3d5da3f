Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports SurfaceTools

''' <summary>
''' Slopes, aspects, volumes and draped features on TINs, behind the licence gate, on a pyramid:
''' a 20 x 20 base at height 0 and its apex at (10, 10, 6), so four faces of slope 0.6 (60 %,
''' 30.96 degrees) facing N, E, S and W, a volume of 800 over the base and a surface area of
''' 400 sqrt(1.36). The PolygonZ TIN tools run through their own Execute; the Esri TIN tools stop
''' at hidden texts (they compare the input's data type name with numbered texts), so their
''' tests call the core member with what Execute would pass.
''' </summary>
Public Class TinAnalysisTests
    Private ReadOnly m_dir As String = NewFolder()
    Private ReadOnly Core As ETS40_92.ETS_Core = New ETS40_92.ETS_CoreClass
    Private Shared ReadOnly Corners As Double()() = {New Double() {0, 0, 0}, New Double() {20, 0, 0}, New Double() {20, 20, 0}, New Double() {0, 20, 0}}
    Private Shared ReadOnly Apex As Double() = {10, 10, 6}
    Private Shared ReadOnly SurfaceArea As Double = 400 * Math.Sqrt(1.36)

    ''' <summary>The pyramid as an Esri TIN of its five points, saved in m_dir\name.</summary>
    Private Function EsriPyramid(name As String) As ITin
        Return EsriTin(m_dir, name, Corners.Concat({Apex}).SelectMany(Function(p) p).ToArray())
    End Function
    ''' <summary>A polygon with Z through the corners given.</summary>
    Private Shared Function PolygonZ(ParamArray corners()() As Double) As IGeometry
        Dim p As New Polygon() With {.ZAware = True}
        For Each c In corners.Concat({corners(0)})
            p.AddPoint(Pt(c(0), c(1), c(2)))
        Next
        Return p
    End Function
    ''' <summary>The pyramid as a PolygonZ TIN: m_dir\name.shp, one face per feature.</summary>
    Private Function ZPyramid(name As String) As IFeatureClass
        Return Shapes(m_dir, name, True, Enumerable.Range(0, 4).Select(Function(k) PolygonZ(Corners(k), Corners((k + 1) Mod 4), Apex)).ToArray())
    End Function
    ''' <summary>A number field of each output row.</summary>
    Private Shared Function Values(rows As List(Of IFeature), field As String) As Double()
        Return rows.Select(Function(r) Math.Round(CDbl(r.Value(r.Fields.FindField(field))), 6)).ToArray()
    End Function

    ''' <summary>Runs a tool behind the licence gate with its parameter values as text; its messages joined, ending in the highest severity.</summary>
    Private Shared Function Run(tool As IGPFunction, ParamArray texts() As String) As String
        Dim values As IArray = tool.ParameterInfo
        For i As Integer = 0 To values.Count - 1
            Dim p As IGPParameterEdit = CType(values.Element(i), IGPParameterEdit)
            p.Value = p.DataType.CreateValue(texts(i))
        Next
        Dim messages As New GPMessages()
        RegistryHelper._valueSizes(5) = 5
        Try
            tool.Execute(values, Nothing, New GPEnvironmentManager(), messages)
        Finally
            RegistryHelper._valueSizes(5) = 0
        End Try
        Return String.Join(" | ", Enumerable.Range(0, messages.Count).Select(Function(i) messages.GetMessage(i).Description)) & " => " & messages.MaxSeverity.ToString()
    End Function
    Private Const Fine As String = " => esriGPMessageSeverityInformative"

    <Fact>
    Public Sub SlopeFromEsriTinClassesEachTriangle()
        Dim msg As String = ""
        ' No breaks file and the first units code: the tool passes the default breaks read with its flag.
        Dim out = Core.SlopeFromEsriTin(EsriPyramid("tin"), IO.Path.Combine(m_dir, "slope.shp"), ClassBreaksTools.ET_GetDefaultClassBreaks(True), True, msg)
        Dim rows = GisData.Rows(out, msg)
        Assert.Equal(esriGeometryType.esriGeometryPolygon, out.ShapeType)
        Assert.Equal({60.0, 60, 60, 60}, Values(rows, "SLOPE_VAL"))
        ' 60 % lies in the default percent class up to 100.
        Assert.All(rows, Sub(r) Assert.Equal("Ltgreen", CStr(r.Value(out.FindField(StringTable.GetString(44152))))))
    End Sub

    <Fact>
    Public Sub AspectFromEsriTinFacesEachTriangleDownhill()
        Dim msg As String = ""
        Dim out = Core.AspectFromEsriTin(EsriPyramid("tin"), IO.Path.Combine(m_dir, "aspect.shp"), msg)
        Dim rows = GisData.Rows(out, msg).OrderBy(Function(r) CDbl(r.Value(out.FindField("ASPECT_VAL")))).ToList()
        Assert.Equal({0.0, 90, 180, 270}, Values(rows, "ASPECT_VAL"))
        Assert.Equal({"N", "E", "S", "W"}, rows.Select(Function(r) CStr(r.Value(out.FindField(StringTable.GetString(32493))))).ToArray())
    End Sub

    <Fact>
    Public Sub SlopeFromPolygonZTinRunsThroughItsExecute()
        ZPyramid("ztin")
        Dim breaks As String = IO.Path.Combine(m_dir, "breaks.txt")
        IO.File.WriteAllText(breaks, "10,1" & vbCrLf & "40,2" & vbCrLf)
        Assert.EndsWith(Fine, Run(New FenlaNia.ETS_GPSlopeFromPolygonZTIN(), IO.Path.Combine(m_dir, "ztin.shp"), IO.Path.Combine(m_dir, "zslope.shp"), "Yes", breaks))
        Dim out As IFeatureClass = FeatureClass.Open(IO.Path.Combine(m_dir, "zslope.shp"))
        Dim rows = GisData.Rows(out, "no output")
        Assert.Equal(Enumerable.Repeat(Math.Round(Math.Atan(0.6) * 180 / Math.PI, 6), 4).ToArray(), Values(rows, "SLOPE_VAL"))
        ' 30.96 degrees lies in the file's class up to 40.
        Assert.All(rows, Sub(r) Assert.Equal("2", CStr(r.Value(out.FindField("Class")))))
        Assert.Equal(4, CType(rows(0).Shape, IPointCollection).PointCount)
    End Sub

    <Fact>
    Public Sub ABadBreaksFileFallsBackToTheDefaultBreaksOfTheUnit()
        ZPyramid("ztin")
        Dim breaks As String = IO.Path.Combine(m_dir, "unordered.txt")
        IO.File.WriteAllText(breaks, "40,1" & vbCrLf & "10,2" & vbCrLf)
        Assert.EndsWith(Fine, Run(New FenlaNia.ETS_GPSlopeFromPolygonZTIN(), IO.Path.Combine(m_dir, "ztin.shp"), IO.Path.Combine(m_dir, "pslope.shp"), "No", breaks))
        Dim rows = GisData.Rows(FeatureClass.Open(IO.Path.Combine(m_dir, "pslope.shp")), "no output")
        Assert.Equal({60.0, 60, 60, 60}, Values(rows, "SLOPE_VAL"))
        Assert.All(rows, Sub(r) Assert.Equal("Ltgreen", CStr(r.Value(r.Fields.FindField("Class")))))
    End Sub

    <Fact>
    Public Sub VolumeOfEsriTinIsAboveMinusBelowTheLevel()
        Dim msg As String = ""
        Dim tin = EsriPyramid("tin")
        Dim minZ, maxZ, volume, area As Double
        Assert.True(Core.VolumeOfEsriTin(tin, 0, minZ, maxZ, volume, area, msg), msg)
        Assert.Equal({0.0, 6, 800, Math.Round(SurfaceArea, 9)}, {minZ, maxZ, Math.Round(volume, 9), Math.Round(area, 9)})
        ' At 3: 100 above (the top pyramid), 500 below.
        Assert.True(Core.VolumeOfEsriTin(tin, 3, minZ, maxZ, volume, area, msg), msg)
        Assert.Equal(-400, volume, 9)
    End Sub

    <Fact>
    Public Sub VolumeOfPolygonZTinWritesItsReportThroughItsExecute()
        ZPyramid("ztin")
        Dim report As String = IO.Path.Combine(m_dir, "volume.txt")
        Assert.EndsWith(Fine, Run(New FenlaNia.ETS_GPVolumeOfPolygonZTIN(), IO.Path.Combine(m_dir, "ztin.shp"), report, "3"))
        Dim lines = IO.File.ReadAllLines(report)
        ' Level, maximum Z, minimum Z, surface area, volume, end line: each after its numbered label.
        Assert.Equal({"449003", "449156", "449440"}, lines.Take(3).ToArray())
        Assert.Equal(SurfaceArea, Double.Parse(lines(3).Substring(5)), 6)
        Assert.Equal(-400, Double.Parse(lines(4).Substring(5)), 6)
        Assert.Equal("45023", lines(5))
    End Sub

    <Fact>
    Public Sub VolumeOfPolygonsGivesTheVolumesAboveAndBelowInEachPolygon()
        Dim msg As String = ""
        Dim polygons = Shapes(m_dir, "parts", False, {CType(Square(0, 0, 20, 20), IGeometry), Square(0, 0, 10, 20)}, "NAME", {"all", "west"})
        Dim out = Core.VolumeOfPolygonsEsriTin(polygons, EsriPyramid("tin"), IO.Path.Combine(m_dir, "vols.shp"), 3, "", msg)
        Dim rows = GisData.Rows(out, msg)
        Assert.Equal({100.0, 50}, Values(rows, "VOLABOVE"))
        Assert.Equal({500.0, 250}, Values(rows, "VOLBELOW"))
        Assert.Equal({400.0, 200}, Values(rows, "AREA2D"))
        Assert.Equal({Math.Round(SurfaceArea, 6), Math.Round(SurfaceArea / 2, 6)}, Values(rows, "AREA3D"))
        Assert.Equal("west", CStr(rows(1).Value(out.FindField("NAME"))))
    End Sub

    <Fact>
    Public Sub CutFillTakesEachPolygonsLevelFromItsField()
        Dim msg As String = ""
        Dim pads = Shapes(m_dir, "pads", False, {CType(Square(0, 0, 20, 20), IGeometry), Square(0, 0, 20, 20)}, "PAD", {0.0, 6.0})
        Dim out = Core.CutFillETTin(pads, ZPyramid("ztin"), IO.Path.Combine(m_dir, "cutfill.shp"), 100, "PAD", msg)
        Dim rows = GisData.Rows(out, msg)
        Assert.Equal({0.0, 6}, Values(rows, "LEVEL"))
        Assert.Equal({800.0, 0}, Values(rows, "CUT"))
        Assert.Equal({0.0, 1600}, Values(rows, "FILL"))
        Assert.Equal({800.0, -1600}, Values(rows, "NET"))
        Assert.Equal({400.0, 0}, Values(rows, "CUTAREA"))
        Assert.Equal({0.0, 400}, Values(rows, "FILLAREA"))
    End Sub

    <Fact>
    Public Sub FeaturesTo3DEsriTinKeepsTheVerticesOnly()
        Dim msg As String = ""
        ' The wizard's vertices option; the last vertex is off the TIN.
        Dim lines = Shapes(m_dir, "lines", False, {CType(Line(5, 5, 15, 5, 25, 5), IGeometry)}, "ID", {7})
        Dim out = Core.FeaturesTo3DEsriTin(lines, EsriPyramid("tin"), IO.Path.Combine(m_dir, "draped.shp"), True, msg)
        Dim row = GisData.Rows(out, msg)(0)
        Assert.Equal({5.0, 5, 3, 15, 5, 3, 25, 5, 0}, Xyz(row.Shape))
        Assert.Equal(7, CInt(row.Value(out.FindField("ID"))))
    End Sub

    <Fact>
    Public Sub FeaturesTo3DPolygonZTinFollowsTheTrianglesThroughItsExecute()
        ZPyramid("ztin")
        Shapes(m_dir, "lines", False, {CType(Line(0, 5, 20, 5), IGeometry)}, "ID", {7})
        Assert.EndsWith(Fine, Run(New FenlaNia.ETS_GPFeaturesTo3DPolygonZTIN(), IO.Path.Combine(m_dir, "lines.shp"), IO.Path.Combine(m_dir, "ztin.shp"), IO.Path.Combine(m_dir, "draped.shp"), ""))
        Dim row = GisData.Rows(FeatureClass.Open(IO.Path.Combine(m_dir, "draped.shp")), "no output")(0)
        ' New vertices where the line crosses the two diagonal edges.
        Assert.Equal({0.0, 5, 0, 5, 5, 3, 15, 5, 3, 20, 5, 0}, Xyz(row.Shape))
    End Sub

    <Fact>
    Public Sub OffsetAndMultiplyChangeEveryZ()
        Dim msg As String = ""
        Dim lines = Shapes(m_dir, "lines3d", True, {LineZ(0, 0, 1, 10, 0, 2)}, "ID", {7})
        Dim up = GisData.Rows(Core.OffsetZ(lines, IO.Path.Combine(m_dir, "up.shp"), 10, msg), msg)(0)
        Dim times = GisData.Rows(Core.MultiplyZ(lines, IO.Path.Combine(m_dir, "times.shp"), 3, msg), msg)(0)
        Assert.Equal({0.0, 0, 11, 10, 0, 12}, Xyz(up.Shape))
        Assert.Equal({0.0, 0, 3, 10, 0, 6}, Xyz(times.Shape))
        Assert.Equal(7, CInt(up.Value(up.Fields.FindField("ID"))))
    End Sub

    <Fact>
    Public Sub NoTrianglesOrNoLevelFieldGiveNoResult()
        Dim msg As String = ""
        Dim minZ, maxZ, volume, area As Double
        Assert.False(Core.VolumeOfEsriTin(Nothing, 0, minZ, maxZ, volume, area, msg))
        Assert.Contains("no triangles", msg)
        Dim pads = Shapes(m_dir, "pads", False, {CType(Square(0, 0, 20, 20), IGeometry)}, "PAD", {0.0})
        Assert.Null(Core.VolumeOfPolygonsETTin(pads, ZPyramid("ztin"), IO.Path.Combine(m_dir, "none.shp"), 0, "DEPTH", msg))
        Assert.Contains("no field DEPTH", msg)
    End Sub
End Class
