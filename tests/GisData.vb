Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing

''' <summary>Small inputs the tests write: ASCII grids and shapefiles, opened as the tools open them.</summary>
Friend Module GisData
    Private ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ''' <summary>A new empty folder in the temp folder.</summary>
    Public Function NewFolder() As String
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "fenlania_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>
    ''' Writes dir\name, a grid of size x size cells of the cell size given from (0, 0), z = f(column,
    ''' row from the north) with NaN for no-data, and opens it as a raster dataset value.
    ''' </summary>
    Public Function Dem(dir As String, name As String, size As Integer, f As Func(Of Integer, Integer, Double), Optional cell As Integer = 10) As IRaster
        Dim sb As New Text.StringBuilder(String.Format("ncols {0}{1}nrows {0}{1}xllcorner 0{1}yllcorner 0{1}cellsize {2}{1}NODATA_value -9999{1}", size, vbLf, cell))
        For r As Integer = 0 To size - 1
            sb.AppendLine(String.Join(" ", Enumerable.Range(0, size).Select(Function(c) If(Double.IsNaN(f(c, r)), -9999, f(c, r)).ToString("0.0###", Inv))))
        Next
        Dim path As String = IO.Path.Combine(dir, name)
        IO.File.WriteAllText(path, sb.ToString())
        Return CType(New GPUtilities().OpenDataset(New DERasterDatasetType().CreateValue(path)), IRasterDataset2).CreateFullRaster()
    End Function

    ''' <summary>The cells of an output raster dir\name as written, with its header.</summary>
    Public Function Cells(ds As IRasterDataset2, dir As String, name As String, msg As String) As AsciiGrid
        Assert.True(ds IsNot Nothing, msg)
        Return AsciiGrid.Read(IO.Path.Combine(dir, name))
    End Function

    Public Function Pt(x As Double, y As Double, Optional z As Double = Double.NaN) As IPoint
        Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point()
        p.PutCoords(x, y)
        p.Z = z
        Return p
    End Function
    ''' <summary>A polyline through the points given as x, y pairs.</summary>
    Public Function Line(ParamArray xy() As Double) As IPolyline
        Dim l As New Polyline()
        For i As Integer = 0 To xy.Length - 2 Step 2
            l.AddPoint(Pt(xy(i), xy(i + 1)))
        Next
        Return l
    End Function
    ''' <summary>The rectangle from (x0, y0) to (x1, y1) as a polygon.</summary>
    Public Function Square(x0 As Double, y0 As Double, x1 As Double, y1 As Double) As IPolygon
        Dim e As New ESRI.ArcGIS.Geometry.Envelope()
        e.PutCoords(x0, y0, x1, y1)
        Dim p As New Polygon()
        p.SetRectangle(e)
        Return p
    End Function

    ''' <summary>An Esri TIN of the points given as x, y, z triples, saved as the folder dir\name.</summary>
    Public Function EsriTin(dir As String, name As String, ParamArray xyz() As Double) As ITin
        Dim tin As New Tin()
        tin.InitNew(Nothing)
        For k As Integer = 0 To xyz.Length - 3 Step 3
            tin.AddShape(Pt(xyz(k), xyz(k + 1), xyz(k + 2)), esriTinSurfaceType.esriTinMassPoint, 0)
        Next
        tin.SaveAs(IO.Path.Combine(dir, name), False)
        Return tin
    End Function
    ''' <summary>A polyline with Z through the points given as x, y, z triples.</summary>
    Public Function LineZ(ParamArray xyz() As Double) As IGeometry
        Dim l As New Polyline() With {.ZAware = True}
        For i As Integer = 0 To xyz.Length - 3 Step 3
            l.AddPoint(Pt(xyz(i), xyz(i + 1), xyz(i + 2)))
        Next
        Return l
    End Function
    ''' <summary>The vertices of a shape as x, y, z triples (z rounded to 9 places).</summary>
    Public Function Xyz(shape As IGeometry) As Double()
        Dim pc As IPointCollection = shape
        Return Enumerable.Range(0, pc.PointCount).SelectMany(Function(i) {pc.Point(i).X, pc.Point(i).Y, Math.Round(pc.Point(i).Z, 9)}).ToArray()
    End Function

    ''' <summary>
    ''' Writes dir\name.shp with the shapes given (all of one type; with Z when hasZ) and the fields
    ''' given as pairs of name and values (one per shape: Integer, Double or String), and opens it as
    ''' the tools open a feature layer value.
    ''' </summary>
    Public Function Shapes(dir As String, name As String, hasZ As Boolean, geometries As IGeometry(), ParamArray fields() As Object) As IFeatureClass
        Dim edit As New Fields()
        edit.AddField(New Field("Shape", esriFieldType.esriFieldTypeGeometry) With {.GeometryDef = New GeometryDef() With {.GeometryType = geometries(0).GeometryType, .HasZ = hasZ}})
        For i As Integer = 0 To fields.Length - 2 Step 2
            Dim sample As Object = CType(fields(i + 1), Array).GetValue(0)
            edit.AddField(New Field(CStr(fields(i)), If(TypeOf sample Is Integer, esriFieldType.esriFieldTypeInteger, If(TypeOf sample Is String, esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeDouble))))
        Next
        Dim fc As IFeatureClass = New FeatureWorkspace(dir).CreateFeatureClass(name, edit, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        Dim cursor As IFeatureCursor = fc.Insert(True)
        For k As Integer = 0 To geometries.Length - 1
            Dim buffer As IFeatureBuffer = fc.CreateFeatureBuffer()
            buffer.Shape = geometries(k)
            For i As Integer = 0 To fields.Length - 2 Step 2
                buffer.Value(fc.FindField(CStr(fields(i)))) = CType(fields(i + 1), Array).GetValue(k)
            Next
            cursor.InsertFeature(buffer)
        Next
        cursor.Flush()
        Dim value As IGPValue = New GPFeatureLayerType().CreateValue(IO.Path.Combine(dir, name & ".shp"))
        Dim opened As IFeatureClass = Nothing
        Call New GPUtilities().DecodeFeatureLayer(value, opened, Nothing)
        Return opened
    End Function

    ''' <summary>The features of a feature class (as the core wrote it, read back from its file).</summary>
    Public Function Rows(fc As IFeatureClass, msg As String) As List(Of IFeature)
        Assert.True(fc IsNot Nothing, msg)
        Dim again As FeatureClass = FeatureClass.Open(CType(fc, FeatureClass).ShpPath)
        Dim list As New List(Of IFeature)
        Dim cursor As IFeatureCursor = again.Search(Nothing, False)
        Dim f As IFeature = cursor.NextFeature()
        Do While f IsNot Nothing
            list.Add(f)
            f = cursor.NextFeature()
        Loop
        Return list
    End Function
End Module
