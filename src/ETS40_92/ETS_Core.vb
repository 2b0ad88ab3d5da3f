Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ETS40_92
''' <summary>
''' The engine library: the computing methods that the geoprocessing tools and the wizards call
''' through AppGlobals.CoreEngine. Raster outputs take (inputs, path, name, format, options, msg)
''' where path, name and format are the three parts RasterHelpers.ETG_IsValidRasterName splits an
''' output name into; feature outputs take (inputs, output name, options, msg). Every member
''' returns Nothing (False for the volume figures) when it produces no result, and then leaves
''' the reason in msg, which the callers append to their error message and log entry.
''' </summary>
''' <remarks>
''' The raster surface members are here, with the helpers the others share (grids, features,
''' surface triangles); the other members are in the partial files ETS_Core.*.vb by subject.
''' </remarks>
Partial Public Class ETS_Core
    Implements _ETS_Core

#Region "Raster surface analysis"

    ''' <summary>Slope of each cell (Horn's 3x3 method): in degrees, or in percent rise when percent is True.</summary>
    Public Function SlopeRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                ByVal percent As Boolean, ByRef msg As String) As IRasterDataset2
        Return Neighbourhood(raster, path, name, format, msg, _
            Function(z, L)
                Dim rise As Double = Math.Sqrt(DzDx(z, L) ^ 2 + DzDy(z, L) ^ 2)
                Return If(percent, rise * 100, Math.Atan(rise) * 180 / Math.PI)
            End Function)
    End Function

    ''' <summary>Compass direction (degrees clockwise from north) each cell faces downhill; -1 where flat.</summary>
    Public Function AspectRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                 ByRef msg As String) As IRasterDataset2
        Return Neighbourhood(raster, path, name, format, msg, Function(z, L) Aspect(DzDx(z, L), DzDy(z, L)))
    End Function

    ''' <summary>
    ''' Illumination, 0 to 255, of each cell by a light at azimuth (degrees clockwise from north) and
    ''' altitude (degrees above the horizon).
    ''' </summary>
    Public Function HillshadeRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                    ByVal azimuth As Double, ByVal altitude As Double, ByRef msg As String) As IRasterDataset2
        Dim zenith As Double = (90 - altitude) * Math.PI / 180
        Dim sun As Double = ((450 - azimuth) Mod 360) * Math.PI / 180
        Return Neighbourhood(raster, path, name, format, msg, _
            Function(z, L)
                Dim dx As Double = DzDx(z, L), dy As Double = DzDy(z, L)
                Dim slope As Double = Math.Atan(Math.Sqrt(dx * dx + dy * dy))
                Dim shade As Double = 255 * (Math.Cos(zenith) * Math.Cos(slope) + Math.Sin(zenith) * Math.Sin(slope) * Math.Cos(sun - Math.Atan2(dy, -dx)))
                Return Math.Round(Math.Max(0, shade))
            End Function, rstPixelType.PT_UCHAR)
    End Function

    ''' <summary>Curvature across the slope (see Curvature): positive where the surface is convex sideways.</summary>
    Public Function PlanCurvature(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                  ByRef msg As String) As IRasterDataset2
        Return Neighbourhood(raster, path, name, format, msg, Function(z, L) Curvature(z, L, "plan"))
    End Function

    ''' <summary>Curvature down the slope (see Curvature): negative where it is upwardly convex.</summary>
    Public Function ProfileCurvature(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                     ByRef msg As String) As IRasterDataset2
        Return Neighbourhood(raster, path, name, format, msg, Function(z, L) Curvature(z, L, "profile"))
    End Function

    ''' <summary>Curvature of the surface (see Curvature): positive upwardly convex, negative concave.</summary>
    Public Function GeneralCurvature(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                     ByRef msg As String) As IRasterDataset2
        Return Neighbourhood(raster, path, name, format, msg, Function(z, L) Curvature(z, L, "general"))
    End Function

    ''' <summary>The surface turned upside down within its own range: max + min - z, so peaks become pits.</summary>
    Public Function InvertRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                 ByRef msg As String) As IRasterDataset2 Implements _ETS_Core.InvertRaster
        Dim g As Grid = ReadGrid(raster, msg)
        If g Is Nothing Then Return Nothing
        Dim data = g.Cells.Cast(Of Double)().Where(Function(v) Not Double.IsNaN(v)).DefaultIfEmpty(0).ToList()
        Return WriteGrid(g, g.Map(Function(r, c) data.Max() + data.Min() - g.Cells(r, c)), path, name, format, msg)
    End Function

    ''' <summary>
    ''' Each cell becomes the mean of the data cells of its 3x3 window. With the first of the tool's
    ''' two options (restrict to minimum and maximum) a cell that is the highest or the lowest of
    ''' its window keeps its value, so peaks and pits stay.
    ''' </summary>
    Public Function SmoothRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                 ByVal smoothOption As String, ByRef msg As String) As IRasterDataset2
        Dim restrict As Boolean = smoothOption = StringTable.GetString(40986)
        Return Focal(raster, path, name, format, 3, msg, _
            Function(centre, window) If(restrict AndAlso (centre = window.Max() OrElse centre = window.Min()), centre, window.Average()))
    End Function

    ''' <summary>
    ''' Smooths the boundaries between zones: a cell whose eight neighbours hold one other value five
    ''' or more times takes that value, so isolated cells and ragged edges go.
    ''' </summary>
    Public Function CleanBoundaries(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                    ByRef msg As String) As IRasterDataset2
        Return Focal(raster, path, name, format, 3, msg, _
            Function(centre, window)
                Dim top = window.GroupBy(Function(v) v).OrderByDescending(Function(k) k.Count()).First()
                Return If(top.Key <> centre AndAlso top.Count() >= 5, top.Key, centre)
            End Function)
    End Function

    ''' <summary>
    ''' A statistic of the data cells in the windowSize x windowSize window around each cell.
    ''' statistic is one of the tool's ten codes, in its order: mean, majority, maximum, median,
    ''' minimum, standard deviation, minority, range, sum, variety (the first and the sixth give
    ''' fractions: the tool makes an integer input floating point for those two). sortOrder settles
    ''' ties (the tool's first code low, its second high): the lower or higher value wins for
    ''' majority and minority, and the lower or higher middle value is the median of an even count.
    ''' </summary>
    Public Function FocalStatistics(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                    ByVal statistic As String, ByVal sortOrder As String, ByVal windowSize As Short, _
                                    ByRef msg As String) As IRasterDataset2
        Dim codes As Integer() = {42480, 42489, 42496, 42503, 42510, 42521, 42528, 42541, 42556, 42573}
        Dim kind As Integer = Array.FindIndex(codes, Function(k) String.Equals(StringTable.GetString(k), statistic, StringComparison.OrdinalIgnoreCase))
        If kind < 0 Then msg = " ETS_Core.FocalStatistics: unknown statistic " & statistic : Return Nothing
        Dim high As Boolean = sortOrder = StringTable.GetString(42673)
        ' Where each statistic stands in Statistics' list; variety (the distinct values) is not there.
        Dim pick As Integer() = {5, 9, 3, 8, 2, 6, 10, 4, 7, -1}
        Return Focal(raster, path, name, format, Math.Max(3, windowSize Or 1), msg, _
            Function(centre, window) If(pick(kind) < 0, window.Distinct().Count(), Statistics(window, 1, high)(pick(kind))))
    End Function

    ''' <summary>
    ''' The volume of each cell against the level given (the tool's number): the cell's area times
    ''' its height above the level for the tool's first option, below it for the second, and the
    ''' signed difference (above positive) for the third. msg gives the total volume.
    ''' </summary>
    Public Function VolumeOfRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, _
                                   ByVal volumeOption As String, ByVal level As Double, ByRef msg As String) As IRasterDataset2
        Dim g As Grid = ReadGrid(raster, msg)
        If g Is Nothing Then Return Nothing
        Dim kind As Integer = Array.FindIndex({41851, 41862, 41873}, Function(k) String.Equals(StringTable.GetString(k), volumeOption, StringComparison.OrdinalIgnoreCase))
        Dim area As Double = g.CellSize * g.CellSize, total As Double
        Dim cells = g.Map(Function(r, c)
                              Dim d As Double = g.Cells(r, c) - level
                              Dim v As Double = area * If(kind = 0, Math.Max(d, 0), If(kind = 1, Math.Max(-d, 0), d))
                              If Not Double.IsNaN(v) Then total += v
                              Return v
                          End Function)
        Dim result As IRasterDataset2 = WriteGrid(g, cells, path, name, format, msg)
        If result IsNot Nothing Then msg = " " & total.ToString(Globalization.CultureInfo.InvariantCulture)
        Return result
    End Function

#End Region

#Region "Raster creation, distance and allocation"

    ''' <summary>
    ''' A raster over the extent (whole cells of cellSize from its lower left corner), every cell at
    ''' the constant: integer cells (the constant rounded) when pixelType is the tool's second code,
    ''' floating point otherwise.
    ''' </summary>
    Public Function CreateConstantRaster(ByVal path As String, ByVal name As String, ByVal format As String, ByVal extent As IEnvelope, _
                                         ByVal spatialReference As ISpatialReference, ByVal pixelType As String, _
                                         ByVal constant As Double, ByVal cellSize As Single, ByRef msg As String) As IRasterDataset2 _
                                         Implements _ETS_Core.CreateConstantRaster
        Dim isInteger As Boolean = String.Equals(pixelType, StringTable.GetString(40525), StringComparison.OrdinalIgnoreCase)
        Dim g As Grid = Grid.Over(extent, cellSize, spatialReference, msg)
        If g Is Nothing Then Return Nothing
        Return WriteGrid(g, g.Map(Function(r, c) If(isInteger, Math.Round(constant), constant)), path, name, format, msg, _
                         If(isInteger, rstPixelType.PT_LONG, rstPixelType.PT_FLOAT))
    End Function

    ''' <summary>
    ''' A random surface over the extent (cells of size distance), values from 0 to 1: pointCount
    ''' points at random places with random values, and each cell their inverse distance weighted
    ''' (power 2) mean; with no points each cell is random on its own. A fixedPointCount above zero
    ''' seeds the generator, so the same number gives the same raster again.
    ''' </summary>
    Public Function CreateRandomRaster(ByVal path As String, ByVal name As String, ByVal format As String, ByVal extent As IEnvelope, _
                                       ByVal spatialReference As ISpatialReference, ByVal distance As Double, _
                                       ByVal pointCount As Integer, ByVal fixedPointCount As Integer, ByRef msg As String) As IRasterDataset2
        Dim g As Grid = Grid.Over(extent, distance, spatialReference, msg)
        If g Is Nothing Then Return Nothing
        Dim rnd As Random = If(fixedPointCount > 0, New Random(fixedPointCount), New Random())
        Dim pts = Enumerable.Range(0, Math.Max(0, pointCount)).Select(Function(i) New Double() {g.Cols * rnd.NextDouble(), g.Rows * rnd.NextDouble(), rnd.NextDouble()}).ToList()
        Return WriteGrid(g, g.Map(Function(r, c)
                                      If pts.Count = 0 Then Return rnd.NextDouble()
                                      Dim sw As Double, swz As Double
                                      For Each p In pts
                                          Dim d2 As Double = (p(0) - c - 0.5) ^ 2 + (p(1) - r - 0.5) ^ 2
                                          If d2 < 0.000000000001 Then Return p(2)
                                          sw += 1 / d2 : swz += p(2) / d2
                                      Next
                                      Return swz / sw
                                  End Function), path, name, format, msg)
    End Function

#End Region

#Region "Raster clip and erase"

    ''' <summary>The cells of the raster whose centres lie inside the envelope, as a new raster.</summary>
    Public Function ClipRasterWithEnvelope(ByVal raster As IRaster, ByVal envelope As IEnvelope, ByVal path As String, ByVal name As String, _
                                           ByVal format As String, ByRef msg As String) As IRasterDataset2 _
                                           Implements _ETS_Core.ClipRasterWithEnvelope
        Dim g As Grid = ReadGrid(raster, msg)
        If g Is Nothing Then Return Nothing
        If envelope Is Nothing OrElse envelope.IsEmpty Then msg = " ETS_Core.ClipRasterWithEnvelope: no envelope" : Return Nothing
        Dim top As Double = g.LLY + g.Rows * g.CellSize
        Dim c0 As Integer = Math.Max(0, CInt(Math.Ceiling((envelope.XMin - g.LLX) / g.CellSize - 0.5)))
        Dim c1 As Integer = Math.Min(g.Cols - 1, CInt(Math.Floor((envelope.XMax - g.LLX) / g.CellSize - 0.5)))
        Dim r0 As Integer = Math.Max(0, CInt(Math.Ceiling((top - envelope.YMax) / g.CellSize - 0.5)))
        Dim r1 As Integer = Math.Min(g.Rows - 1, CInt(Math.Floor((top - envelope.YMin) / g.CellSize - 0.5)))
        If c1 < c0 OrElse r1 < r0 Then msg = " ETS_Core.ClipRasterWithEnvelope: the envelope holds no cell of the raster" : Return Nothing
        Dim clip As New Grid With {.CellSize = g.CellSize, .SpatialReference = g.SpatialReference, _
                                   .LLX = g.LLX + c0 * g.CellSize, .LLY = g.LLY + (g.Rows - 1 - r1) * g.CellSize}
        ReDim clip.Cells(r1 - r0, c1 - c0)
        Return WriteGrid(clip, clip.Map(Function(r, c) g.Cells(r + r0, c + c0)), path, name, format, msg)
    End Function

#End Region

#Region "Grid helpers"

    ''' <summary>The no-data value of the rasters the members write.</summary>
    Private Const NoDataOut As Double = -3.4028234663852886E+38

    ''' <summary>
    ''' A raster's cells as [row, column], rows from north to south, no-data as NaN, with the lower
    ''' left corner, the cell size and the spatial reference of the grid.
    ''' </summary>
    Private Class Grid
        Public Cells As Double(,)
        Public LLX, LLY, CellSize As Double
        Public SpatialReference As ISpatialReference
        Public ReadOnly Property Rows As Integer
            Get
                Return Cells.GetLength(0)
            End Get
        End Property
        Public ReadOnly Property Cols As Integer
            Get
                Return Cells.GetLength(1)
            End Get
        End Property
        ''' <summary>New cells of the same size, each given by f(row, column).</summary>
        Public Function Map(ByVal f As Func(Of Integer, Integer, Double)) As Double(,)
            Dim result(Rows - 1, Cols - 1) As Double
            For r As Integer = 0 To Rows - 1
                For c As Integer = 0 To Cols - 1
                    result(r, c) = f(r, c)
                Next
            Next
            Return result
        End Function
        ''' <summary>The centre of a cell as a point.</summary>
        Public Function Centre(ByVal r As Integer, ByVal c As Integer) As IPoint
            Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point
            p.PutCoords(LLX + (c + 0.5) * CellSize, LLY + (Rows - r - 0.5) * CellSize)
            Return p
        End Function
        ''' <summary>The cell (row, column) holding a map position; False when it is off the grid.</summary>
        Public Function CellOf(ByVal x As Double, ByVal y As Double, ByRef r As Integer, ByRef c As Integer) As Boolean
            c = CInt(Math.Floor((x - LLX) / CellSize))
            r = Rows - 1 - CInt(Math.Floor((y - LLY) / CellSize))
            Return r >= 0 AndAlso c >= 0 AndAlso r < Rows AndAlso c < Cols
        End Function
        ''' <summary>An empty grid of whole cells over an extent, from its lower left corner.</summary>
        Public Shared Function Over(ByVal extent As IEnvelope, ByVal cellSize As Double, ByVal sr As ISpatialReference, ByRef msg As String) As Grid
            If extent Is Nothing OrElse extent.IsEmpty OrElse cellSize <= 0 Then msg = " ETS_Core: an extent and a cell size above zero are needed" : Return Nothing
            Dim g As New Grid With {.LLX = extent.XMin, .LLY = extent.YMin, .CellSize = cellSize, .SpatialReference = sr}
            ReDim g.Cells(Math.Max(1, CInt(Math.Ceiling(extent.Height / cellSize - 0.000001))) - 1, Math.Max(1, CInt(Math.Ceiling(extent.Width / cellSize - 0.000001))) - 1)
            Return g
        End Function
    End Class

    Private Shared Function NewPnt(ByVal x As Double, ByVal y As Double) As IPnt
        Dim p As IPnt = New Pnt
        p.SetCoords(x, y)
        Return p
    End Function

    ''' <summary>Reads band 0 of a raster whole; Nothing (the reason in msg) when there is no raster.</summary>
    Private Shared Function ReadGrid(ByVal raster As IRaster, ByRef msg As String) As Grid
        If raster Is Nothing Then msg = " ETS_Core: no input raster" : Return Nothing
        Dim props As IRasterProps = raster
        Dim block As IPixelBlock = raster.CreatePixelBlock(NewPnt(props.Width, props.Height))
        raster.Read(NewPnt(0, 0), block)
        Dim noData As Double = CDbl(CType(props.NoDataValue, Array).GetValue(0))
        Dim g As New Grid With {.LLX = props.Extent.XMin, .LLY = props.Extent.YMin, .CellSize = props.MeanCellSize.X, .SpatialReference = props.SpatialReference}
        ReDim g.Cells(props.Height - 1, props.Width - 1)
        g.Cells = g.Map(Function(r, c)
                            Dim v As Object = block.GetVal(0, c, r)
                            Return If(v Is Nothing OrElse CDbl(v) = noData, Double.NaN, CDbl(v))
                        End Function)
        Return g
    End Function

    ''' <summary>
    ''' Writes cells (NaN for no-data) on the grid of g as the new raster dataset path\name in the
    ''' format given; Nothing, with the reason in msg, when it can't be created (it exists already).
    ''' </summary>
    Private Shared Function WriteGrid(ByVal g As Grid, ByVal cells As Double(,), ByVal path As String, ByVal name As String, ByVal format As String, _
                                      ByRef msg As String, Optional ByVal pixelType As rstPixelType = rstPixelType.PT_FLOAT) As IRasterDataset2
        Dim origin As IPoint = New ESRI.ArcGIS.Geometry.Point
        origin.PutCoords(g.LLX, g.LLY)
        Dim ds As IRasterDataset2 = RasterOperations.ETG_CreateRasterDataset(path, name, format, origin, cells.GetLength(1), cells.GetLength(0), _
                                                                             g.CellSize, pixelType, g.SpatialReference, True)
        If ds Is Nothing Then msg = " ETS_Core: the raster " & path & "\" & name & " could not be created" : Return Nothing
        Dim pixels As IRawPixels = RasterOperations.ETG_GetRawPixels(ds, 0)
        CType(pixels, IRasterProps).NoDataValue = NoDataOut
        Dim block As IPixelBlock3 = pixels.CreatePixelBlock(NewPnt(cells.GetLength(1), cells.GetLength(0)))
        Dim data As Array = block.PixelData(0)
        For r As Integer = 0 To cells.GetLength(0) - 1
            For c As Integer = 0 To cells.GetLength(1) - 1
                data.SetValue(If(Double.IsNaN(cells(r, c)), NoDataOut, cells(r, c)), c, r)
            Next
        Next
        block.PixelData(0) = data
        pixels.Write(NewPnt(0, 0), block)
        msg = String.Empty
        Return ds
    End Function

    ''' <summary>
    ''' Each data cell given by f(z, cell size) from its 3x3 window z(0..8), north-west to south-east
    ''' by rows; a neighbour that is no-data or off the grid takes the centre's value.
    ''' </summary>
    Private Shared Function Neighbourhood(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, ByRef msg As String, _
                                          ByVal f As Func(Of Double(), Double, Double), Optional ByVal pixelType As rstPixelType = rstPixelType.PT_FLOAT) As IRasterDataset2
        Dim g As Grid = ReadGrid(raster, msg)
        If g Is Nothing Then Return Nothing
        Return WriteGrid(g, g.Map(Function(r, c)
                                      Dim centre As Double = g.Cells(r, c)
                                      If Double.IsNaN(centre) Then Return Double.NaN
                                      Dim z(8) As Double
                                      For k As Integer = 0 To 8
                                          Dim rr As Integer = r + k \ 3 - 1, cc As Integer = c + k Mod 3 - 1
                                          z(k) = If(rr < 0 OrElse cc < 0 OrElse rr >= g.Rows OrElse cc >= g.Cols OrElse Double.IsNaN(g.Cells(rr, cc)), centre, g.Cells(rr, cc))
                                      Next
                                      Return f(z, g.CellSize)
                                  End Function), path, name, format, msg, pixelType)
    End Function

    ''' <summary>Each data cell given by f(its value, the data cells of its size x size window).</summary>
    Private Shared Function Focal(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, ByVal size As Integer, _
                                  ByRef msg As String, ByVal f As Func(Of Double, List(Of Double), Double)) As IRasterDataset2
        Dim g As Grid = ReadGrid(raster, msg)
        If g Is Nothing Then Return Nothing
        Dim h As Integer = size \ 2
        Return WriteGrid(g, g.Map(Function(r, c)
                                      If Double.IsNaN(g.Cells(r, c)) Then Return Double.NaN
                                      Dim window As New List(Of Double)
                                      For rr As Integer = Math.Max(0, r - h) To Math.Min(g.Rows - 1, r + h)
                                          For cc As Integer = Math.Max(0, c - h) To Math.Min(g.Cols - 1, c + h)
                                              If Not Double.IsNaN(g.Cells(rr, cc)) Then window.Add(g.Cells(rr, cc))
                                          Next
                                      Next
                                      Return f(g.Cells(r, c), window)
                                  End Function), path, name, format, msg)
    End Function

    ''' <summary>The features of a feature class, in order.</summary>
    Private Shared Function ReadFeatures(ByVal fc As IFeatureClass) As List(Of IFeature)
        Dim list As New List(Of IFeature)
        Dim cursor As IFeatureCursor = fc.Search(Nothing, False)
        Dim f As IFeature = cursor.NextFeature()
        Do While f IsNot Nothing
            list.Add(f)
            f = cursor.NextFeature()
        Loop
        Return list
    End Function

    ''' <summary>
    ''' A new feature class at the full path given (a shapefile in an existing folder) of the geometry
    ''' type, with Z values when hasZ, and after FID and Shape the fields given as pairs of name and
    ''' esriFieldType. Nothing, with the reason in msg, when it exists already or can't be made.
    ''' </summary>
    Friend Shared Function NewFeatureClass(ByVal fullName As String, ByVal type As esriGeometryType, ByVal hasZ As Boolean, ByRef msg As String, _
                                            ByVal ParamArray fields() As Object) As IFeatureClass
        Try
            If IO.Path.DirectorySeparatorChar = "/"c Then fullName = fullName.Replace("\"c, "/"c)
            Dim name As String = IO.Path.GetFileName(fullName)
            Dim ws As IFeatureWorkspace = CType(CreateObject("esriDataSourcesFile.ShapefileWorkspaceFactory"), IWorkspaceFactory).OpenFromFile(IO.Path.GetDirectoryName(fullName), 0)
            If CType(ws, IWorkspace2).NameExists(esriDatasetType.esriDTFeatureClass, name) Then
                msg = " ETS_Core: the feature class " & fullName & " exists already"
                Return Nothing
            End If
            Dim edit As IFieldsEdit = New Fields
            Dim shape As IFieldEdit = New Field
            Dim def As IGeometryDefEdit = New GeometryDef
            def.GeometryType_2 = type
            def.HasZ_2 = hasZ
            shape.Name_2 = "Shape"
            shape.Type_2 = esriFieldType.esriFieldTypeGeometry
            shape.GeometryDef_2 = def
            edit.AddField(shape)
            For i As Integer = 0 To fields.Length - 2 Step 2
                Dim f As IFieldEdit = New Field
                f.Name_2 = CStr(fields(i))
                f.Type_2 = CType(fields(i + 1), esriFieldType)
                edit.AddField(f)
            Next
            msg = String.Empty
            Return ws.CreateFeatureClass(name, edit, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Catch ex As Exception
            msg = " ETS_Core: the feature class " & fullName & " could not be created: " & ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The attribute fields of a feature class (not its FID and shape, nor those named in skip) as
    ''' name and type pairs for NewFeatureClass; names, when given, gets their names.
    ''' </summary>
    Private Shared Function AttributePairs(ByVal fc As IFeatureClass, ByVal names As List(Of String), ByVal ParamArray skip() As String) As List(Of Object)
        Dim pairs As New List(Of Object)
        For i As Integer = 0 To fc.Fields.FieldCount - 1
            Dim f As IField = fc.Fields.Field(i)
            If f.Type = esriFieldType.esriFieldTypeOID OrElse f.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
            If skip.Any(Function(s) String.Equals(s, f.Name, StringComparison.OrdinalIgnoreCase)) Then Continue For
            pairs.AddRange({f.Name, f.Type})
            If names IsNot Nothing Then names.Add(f.Name)
        Next
        Return pairs
    End Function

    ''' <summary>Copies the values of the named fields from a source feature to a buffer of the output.</summary>
    Private Shared Sub CopyAttributes(ByVal f As IFeature, ByVal source As IFeatureClass, ByVal buffer As IFeatureBuffer, ByVal target As IFeatureClass, ByVal names As IEnumerable(Of String))
        For Each n As String In names
            buffer.Value(target.FindField(n)) = f.Value(source.FindField(n))
        Next
    End Sub

    ''' <summary>A point with Z.</summary>
    Friend Shared Function PointZ(ByVal x As Double, ByVal y As Double, ByVal z As Double) As IPoint
        Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point
        p.PutCoords(x, y)
        p.Z = z
        CType(p, IZAware).ZAware = True
        Return p
    End Function

    ''' <summary>A triangle as a polygon with Z: one clockwise ring through its corners, closed.</summary>
    Private Shared Function TrianglePolygonZ(ByVal t As Double()()) As IGeometry
        Dim order As Integer() = If((t(1)(0) - t(0)(0)) * (t(2)(1) - t(0)(1)) - (t(2)(0) - t(0)(0)) * (t(1)(1) - t(0)(1)) > 0, {0, 2, 1, 0}, {0, 1, 2, 0})
        Dim ring As IPointCollection = New Ring
        For Each k In order
            ring.AddPoint(PointZ(t(k)(0), t(k)(1), t(k)(2)))
        Next
        Dim polygon As IGeometryCollection = New Polygon
        CType(polygon, IZAware).ZAware = True
        polygon.AddGeometry(ring)
        Return polygon
    End Function

    ''' <summary>
    ''' For each cell of g the index (in features) of the first feature covering the cell: a polygon
    ''' holding its centre, a point inside it, a line passing within half a cell of its centre; -1
    ''' for none.
    ''' </summary>
    Private Shared Function CoverCells(ByVal g As Grid, ByVal features As List(Of IFeature)) As Integer(,)
        Dim cover(g.Rows - 1, g.Cols - 1) As Integer
        For r As Integer = 0 To g.Rows - 1
            For c As Integer = 0 To g.Cols - 1
                cover(r, c) = -1
            Next
        Next
        For k As Integer = features.Count - 1 To 0 Step -1
            Dim shape As IGeometry = features(k).Shape
            If shape Is Nothing OrElse shape.IsEmpty Then Continue For
            Dim r0, c0, r1, c1 As Integer
            Dim env As IEnvelope = shape.Envelope
            g.CellOf(env.XMin, env.YMax, r0, c0)
            g.CellOf(env.XMax, env.YMin, r1, c1)
            For r As Integer = Math.Max(0, r0) To Math.Min(g.Rows - 1, r1)
                For c As Integer = Math.Max(0, c0) To Math.Min(g.Cols - 1, c1)
                    Dim centre As IPoint = g.Centre(r, c)
                    Dim hit As Boolean
                    Select Case shape.GeometryType
                        Case esriGeometryType.esriGeometryPolygon : hit = CType(shape, IRelationalOperator).Contains(centre)
                        Case esriGeometryType.esriGeometryPoint : hit = True
                        Case Else : hit = CType(shape, IProximityOperator).ReturnDistance(centre) <= g.CellSize / 2
                    End Select
                    If hit Then cover(r, c) = k
                Next
            Next
        Next
        Return cover
    End Function

    ''' <summary>
    ''' The triangles of a surface, each as its three corners {x, y, z}: an Esri TIN (its triangles
    ''' inside the data area) or a PolygonZ TIN feature class (the first three vertices of each
    ''' feature). Nothing, with the reason in msg, when the surface gives no triangle.
    ''' </summary>
    Private Shared Function SurfaceTriangles(ByVal surface As Object, ByVal member As String, ByRef msg As String) As List(Of Double()())
        Dim list As New List(Of Double()())
        If TypeOf surface Is ITinAdvanced Then
            Dim tin As ITinAdvanced = surface
            For i As Integer = 1 To tin.TriangleCount
                Dim t As ITinTriangle = tin.GetTriangle(i)
                If t.IsInsideDataArea Then list.Add(Enumerable.Range(0, 3).Select(Function(k) New Double() {t.Node(k).X, t.Node(k).Y, t.Node(k).Z}).ToArray())
            Next
        ElseIf TypeOf surface Is IFeatureClass Then
            For Each f As IFeature In ReadFeatures(surface)
                Dim pc As IPointCollection = TryCast(f.Shape, IPointCollection)
                If pc IsNot Nothing AndAlso pc.PointCount >= 3 Then list.Add(Enumerable.Range(0, 3).Select(Function(k) New Double() {pc.Point(k).X, pc.Point(k).Y, pc.Point(k).Z}).ToArray())
            Next
        End If
        If list.Count = 0 Then msg = " ETS_Core." & member & ": the surface has no triangles" : Return Nothing
        Return list
    End Function

    ''' <summary>The height at x, y on the triangle holding the point (edges included); NaN off the triangles.</summary>
    Private Shared Function HeightOn(ByVal triangles As List(Of Double()()), ByVal x As Double, ByVal y As Double) As Double
        For Each t In triangles
            Dim d As Double = (t(1)(0) - t(0)(0)) * (t(2)(1) - t(0)(1)) - (t(2)(0) - t(0)(0)) * (t(1)(1) - t(0)(1))
            If d = 0 Then Continue For
            Dim l1 As Double = ((t(1)(0) - x) * (t(2)(1) - y) - (t(2)(0) - x) * (t(1)(1) - y)) / d
            Dim l2 As Double = ((t(2)(0) - x) * (t(0)(1) - y) - (t(0)(0) - x) * (t(2)(1) - y)) / d
            If l1 >= -0.000000001 AndAlso l2 >= -0.000000001 AndAlso 1 - l1 - l2 >= -0.000000001 Then Return l1 * t(0)(2) + l2 * t(1)(2) + (1 - l1 - l2) * t(2)(2)
        Next
        Return Double.NaN
    End Function

    ''' <summary>The rise eastward per map unit of a 3x3 window (Horn).</summary>
    Private Shared Function DzDx(ByVal z As Double(), ByVal L As Double) As Double
        Return ((z(2) + 2 * z(5) + z(8)) - (z(0) + 2 * z(3) + z(6))) / (8 * L)
    End Function
    ''' <summary>The rise southward per map unit of a 3x3 window (Horn).</summary>
    Private Shared Function DzDy(ByVal z As Double(), ByVal L As Double) As Double
        Return ((z(6) + 2 * z(7) + z(8)) - (z(0) + 2 * z(1) + z(2))) / (8 * L)
    End Function
    ''' <summary>The compass direction the slope faces downhill, -1 for a flat cell.</summary>
    Private Shared Function Aspect(ByVal dx As Double, ByVal dy As Double) As Double
        If dx = 0 AndAlso dy = 0 Then Return -1
        Dim a As Double = Math.Atan2(dy, -dx) * 180 / Math.PI
        Return If(a < 0, 90 - a, If(a > 90, 450 - a, 90 - a))
    End Function
    ''' <summary>
    ''' General, plan or profile curvature of a 3x3 window (Zevenbergen and Thorne's surface), in
    ''' hundredths of a z unit per map unit.
    ''' </summary>
    Private Shared Function Curvature(ByVal z As Double(), ByVal L As Double, ByVal kind As String) As Double
        Dim D As Double = ((z(3) + z(5)) / 2 - z(4)) / (L * L)
        Dim E As Double = ((z(1) + z(7)) / 2 - z(4)) / (L * L)
        Dim F As Double = (-z(0) + z(2) + z(6) - z(8)) / (4 * L * L)
        Dim G As Double = (-z(3) + z(5)) / (2 * L)
        Dim H As Double = (z(1) - z(7)) / (2 * L)
        If kind = "general" Then Return -2 * (D + E) * 100
        If G = 0 AndAlso H = 0 Then Return 0
        If kind = "plan" Then Return 2 * (D * H * H + E * G * G - F * G * H) / (G * G + H * H) * 100
        Return -2 * (D * G * G + E * H * H + F * G * H) / (G * G + H * H) * 100
    End Function

#End Region

End Class

''' <summary>ETS_Core under its COM class name.</summary>
Public Class ETS_CoreClass : Inherits ETS_Core : End Class

''' <summary>
''' ETS_Core's COM interface: the members callers reach through a cast to _ETS_Core.
''' </summary>
Public Interface _ETS_Core
    Function InvertRaster(ByVal raster As IRaster, ByVal path As String, ByVal name As String, ByVal format As String, ByRef msg As String) As IRasterDataset2
    Function CreateConstantRaster(ByVal path As String, ByVal name As String, ByVal format As String, ByVal extent As IEnvelope, ByVal spatialReference As ISpatialReference, ByVal pixelType As String, ByVal constant As Double, ByVal cellSize As Single, ByRef msg As String) As IRasterDataset2
    Function ContoursToRaster(ByVal contours As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, ByVal heightField As String, ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2
    Function EUCDirection(ByVal sources As IFeatureClass, ByVal path As String, ByVal name As String, ByVal format As String, ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2
    Function ClipRasterWithEnvelope(ByVal raster As IRaster, ByVal envelope As IEnvelope, ByVal path As String, ByVal name As String, ByVal format As String, ByRef msg As String) As IRasterDataset2
    Function VolumeOfEsriTin(ByVal tin As ITin, ByVal level As Double, ByRef minZ As Double, ByRef maxZ As Double, ByRef volume As Double, ByRef surfaceArea As Double, ByRef msg As String) As Boolean
    Function PolygonToMultipatchETTin(ByVal polygons As IFeatureClass, ByVal tin As IFeatureClass, ByVal outFeatureClass As String, ByRef msg As String) As IFeatureClass
End Interface
End Namespace
