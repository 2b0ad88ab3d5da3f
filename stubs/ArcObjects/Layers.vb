' Stand-in for ESRI ArcObjects: the map layers (raster, feature, TIN) and the files behind them
' (ESRI ASCII grids, shapefiles through NetTopologySuite, TIN folders), with the members the
' project calls, written from its callers (see the README). Each layer draws itself for the host.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Drawing
Imports System.IO

Namespace ESRI.ArcGIS.DataSourcesRaster
    ''' <summary>
    ''' An ESRI ASCII grid: header and cell values, rows from north to south. IsFloat tells a grid of
    ''' floating-point cells (written with a decimal point) from one of integers.
    ''' </summary>
    Public Class AsciiGrid
        Public NCols, NRows As Integer
        Public XLL, YLL, CellSize As Double
        Public NoData As Double = -9999
        Public Values As Double(,)
        Public IsFloat As Boolean

        Public Shared Function Read(path As String) As AsciiGrid
            Dim g As New AsciiGrid()
            Dim tokens As New Queue(Of String)(File.ReadAllText(path).Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries))
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim centre As Boolean
            While tokens.Count > 0 AndAlso Char.IsLetter(tokens.Peek()(0))
                Dim key As String = tokens.Dequeue().ToLowerInvariant()
                Dim v As Double = Double.Parse(tokens.Dequeue(), inv)
                Select Case key
                    Case "ncols" : g.NCols = CInt(v)
                    Case "nrows" : g.NRows = CInt(v)
                    Case "xllcorner" : g.XLL = v
                    Case "yllcorner" : g.YLL = v
                    Case "xllcenter" : g.XLL = v : centre = True
                    Case "yllcenter" : g.YLL = v
                    Case "cellsize" : g.CellSize = v
                    Case "nodata_value" : g.NoData = v
                End Select
            End While
            If centre Then g.XLL -= g.CellSize / 2 : g.YLL -= g.CellSize / 2
            ReDim g.Values(g.NRows - 1, g.NCols - 1)
            For r As Integer = 0 To g.NRows - 1
                For c As Integer = 0 To g.NCols - 1
                    Dim t As String = tokens.Dequeue()
                    g.Values(r, c) = Double.Parse(t, inv)
                    If t.IndexOfAny(New Char() {"."c, "e"c, "E"c}) >= 0 AndAlso g.Values(r, c) <> g.NoData Then g.IsFloat = True
                Next
            Next
            Return g
        End Function

        Public Sub Write(path As String)
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Using w As New StreamWriter(path)
                w.WriteLine("ncols " & NCols) : w.WriteLine("nrows " & NRows)
                w.WriteLine("xllcorner " & XLL.ToString("R", inv)) : w.WriteLine("yllcorner " & YLL.ToString("R", inv))
                w.WriteLine("cellsize " & CellSize.ToString("R", inv)) : w.WriteLine("NODATA_value " & NoData.ToString("R", inv))
                For r As Integer = 0 To NRows - 1
                    Dim row(NCols - 1) As String
                    For c As Integer = 0 To NCols - 1
                        Dim v As Double = Values(r, c)
                        row(c) = If(IsFloat OrElse v = NoData, v.ToString("R", inv), Math.Round(v).ToString("R", inv))
                        If IsFloat AndAlso v <> NoData AndAlso v = Math.Floor(v) AndAlso Math.Abs(v) < 1.0E+15 Then row(c) &= ".0"
                    Next
                    w.WriteLine(String.Join(" ", row))
                Next
            End Using
        End Sub

        Public ReadOnly Property Extent As IEnvelope
            Get
                Dim e As New Envelope()
                e.PutCoords(XLL, YLL, XLL + NCols * CellSize, YLL + NRows * CellSize)
                Return e
            End Get
        End Property
    End Class
End Namespace

Namespace ESRI.ArcGIS.Carto
    ''' <summary>What every layer shares: name, visibility, extent and drawing for the host.</summary>
    Public MustInherit Class LayerBase
        Implements ILayer, IGeoDataset
        Public Property Name As String = "" Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible
        ''' <summary>
        ''' Valid here is true only when the layer has an extent. A feature layer with no shapes, a
        ''' TIN with no nodes, or a raster layer without a dataset reports invalid. ArcObjects
        ''' reports whether the layer's data source is available, so an empty but connected
        ''' shapefile is valid there.
        ''' </summary>
        Public ReadOnly Property Valid As Boolean Implements ILayer.Valid
            Get
                Return Extent IsNot Nothing
            End Get
        End Property
        Public MustOverride ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
        Public Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
        ''' <summary>Draws the layer; toScreen maps map coordinates to view pixels.</summary>
        Public MustOverride Sub DrawOn(g As Graphics, toScreen As Func(Of Double, Double, PointF))
    End Class

    ''' <summary>A raster layer over an ASCII grid, drawn in grey from low to high.</summary>
    Public Class RasterLayer
        Inherits LayerBase
        Implements IRasterLayer
        Public Dataset As DataSourcesRaster.RasterDataset
        Private m_path As String
        Public ReadOnly Property Grid As DataSourcesRaster.AsciiGrid
            Get
                Return If(Dataset Is Nothing, Nothing, Dataset.Grid)
            End Get
        End Property
        Public Sub CreateFromFilePath(path As String)
            Dataset = DataSourcesRaster.RasterDataset.Open(path)
            If Dataset Is Nothing Then Throw New FileNotFoundException("Raster not found", path)
            m_path = Dataset.FilePath
            Name = IO.Path.GetFileName(path)
            SpatialReference = Dataset.SpatialReference
        End Sub
        Public Property FilePath(ParamArray args() As Object) As Object Implements IRasterLayer.FilePath
            Get
                Return m_path
            End Get
            Set(value As Object)
                m_path = CStr(value)
            End Set
        End Property
        Public Property Raster(ParamArray args() As Object) As Object Implements IRasterLayer.Raster
            Get
                Return If(Dataset Is Nothing, Nothing, Dataset.CreateFullRaster())
            End Get
            Set(value As Object)
                Dataset = CType(value, DataSourcesRaster.Raster).Dataset
            End Set
        End Property
        Private m_renderer As Object
        ''' <summary>
        ''' The renderer is only stored and handed back. DrawOn never reads it and always draws a
        ''' grey stretch from the lowest to the highest cell. In ArcObjects the raster layer's
        ''' renderer decides how it is drawn.
        ''' </summary>
        Public Property Renderer(ParamArray args() As Object) As Object Implements IRasterLayer.Renderer
            Get
                Return m_renderer
            End Get
            Set(value As Object)
                m_renderer = value
            End Set
        End Property
        ''' <summary>The layer over a raster dataset (or the file a path names).</summary>
        Public Sub CreateFromDataset(ParamArray args() As Object) Implements IRasterLayer.CreateFromDataset
            If TypeOf args(0) Is DataSourcesRaster.RasterDataset Then
                Dataset = CType(args(0), DataSourcesRaster.RasterDataset)
                m_path = Dataset.FilePath
                Name = Dataset.BrowseName
            Else
                CreateFromFilePath(CStr(args(0)))
            End If
        End Sub
        Public Overrides ReadOnly Property Extent As IEnvelope
            Get
                Return If(Grid Is Nothing, Nothing, Grid.Extent)
            End Get
        End Property
        Public Overrides Sub DrawOn(g As Graphics, toScreen As Func(Of Double, Double, PointF))
            If Grid Is Nothing Then Return
            Dim lo As Double = Double.MaxValue, hi As Double = Double.MinValue
            For Each v As Double In Grid.Values
                If v <> Grid.NoData Then lo = Math.Min(lo, v) : hi = Math.Max(hi, v)
            Next
            Using bmp As New Bitmap(Grid.NCols, Grid.NRows)
                For r As Integer = 0 To Grid.NRows - 1
                    For c As Integer = 0 To Grid.NCols - 1
                        Dim v As Double = Grid.Values(r, c)
                        If v = Grid.NoData Then Continue For
                        Dim k As Integer = If(hi > lo, CInt(40 + 215 * (v - lo) / (hi - lo)), 128)
                        bmp.SetPixel(c, r, Color.FromArgb(k, k, k))
                    Next
                Next
                Dim ul As PointF = toScreen(Grid.XLL, Grid.YLL + Grid.NRows * Grid.CellSize)
                Dim lr As PointF = toScreen(Grid.XLL + Grid.NCols * Grid.CellSize, Grid.YLL)
                g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                g.DrawImage(bmp, RectangleF.FromLTRB(ul.X, ul.Y, lr.X, lr.Y))
            End Using
        End Sub
    End Class

    ''' <summary>A feature layer over a feature class (a shapefile).</summary>
    Public Class FeatureLayer
        Inherits LayerBase
        Implements IFeatureLayer
        Private m_class As Geodatabase.FeatureClass
        Public Sub Open(path As String)
            FeatureClass = Geodatabase.FeatureClass.Open(path)
            If m_class Is Nothing Then Throw New FileNotFoundException("Shapefile not found", path)
        End Sub
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
            Get
                Return m_class
            End Get
            Set(value As IFeatureClass)
                m_class = CType(value, Geodatabase.FeatureClass)
                If m_class IsNot Nothing Then Name = m_class.AliasName
            End Set
        End Property
        ''' <summary>The shapes of the features, as NetTopologySuite geometries.</summary>
        Public ReadOnly Property Features As List(Of NetTopologySuite.Geometries.Geometry)
            Get
                If m_class Is Nothing Then Return New List(Of NetTopologySuite.Geometries.Geometry)
                Return m_class.Rows.Where(Function(r) r.Shape IsNot Nothing).Select(Function(r) NtsGeometry.ToNts(r.Shape)).ToList()
            End Get
        End Property
        ''' <summary>
        ''' The getter always returns "Shapefile Feature Class", whatever the feature class is, and
        ''' the setter ignores the value. In ArcObjects this is a read/write description of the
        ''' layer's data source.
        ''' </summary>
        Public Property DataSourceType(ParamArray args() As Object) As Object Implements IFeatureLayer.DataSourceType
            Get
                Return "Shapefile Feature Class"
            End Get
            Set(value As Object)
            End Set
        End Property
        Public Overrides ReadOnly Property Extent As IEnvelope
            Get
                If Features.Count = 0 Then Return Nothing
                Dim env As New NetTopologySuite.Geometries.Envelope()
                For Each f In Features
                    env.ExpandToInclude(f.EnvelopeInternal)
                Next
                Dim e As New Envelope()
                e.PutCoords(env.MinX, env.MinY, env.MaxX, env.MaxY)
                Return e
            End Get
        End Property
        Public Overrides Sub DrawOn(g As Graphics, toScreen As Func(Of Double, Double, PointF))
            For Each f In Features
                DrawGeometry(g, f, toScreen)
            Next
        End Sub
        Private Shared Sub DrawGeometry(g As Graphics, geom As NetTopologySuite.Geometries.Geometry, toScreen As Func(Of Double, Double, PointF))
            If geom.NumGeometries > 1 Then
                For i As Integer = 0 To geom.NumGeometries - 1
                    DrawGeometry(g, geom.GetGeometryN(i), toScreen)
                Next
                Return
            End If
            Dim pts As PointF() = geom.Coordinates.Select(Function(c) toScreen(c.X, c.Y)).ToArray()
            If TypeOf geom Is NetTopologySuite.Geometries.Point Then
                g.FillEllipse(Brushes.DarkGreen, pts(0).X - 3, pts(0).Y - 3, 6, 6)
            ElseIf TypeOf geom Is NetTopologySuite.Geometries.Polygon AndAlso pts.Length > 2 Then
                g.FillPolygon(Brushes.Khaki, pts) : g.DrawPolygon(Pens.DarkOliveGreen, pts)
            ElseIf pts.Length > 1 Then
                g.DrawLines(Pens.SaddleBrown, pts)
            End If
        End Sub
    End Class

    ''' <summary>A TIN layer over a TIN (a folder holding tin.txt), drawn as its triangles.</summary>
    Public Class TinLayer
        Inherits LayerBase
        Implements ITinLayer
        Private m_tin As Geodatabase.Tin
        Public Sub Open(folder As String)
            Dataset = Geodatabase.Tin.Open(folder)
            If m_tin Is Nothing Then Throw New FileNotFoundException("TIN not found", folder)
        End Sub
        Public Property Dataset(ParamArray args() As Object) As Object Implements ITinLayer.Dataset
            Get
                Return m_tin
            End Get
            Set(value As Object)
                m_tin = CType(value, Geodatabase.Tin)
                If m_tin IsNot Nothing Then Name = m_tin.Name
            End Set
        End Property
        Public Overrides ReadOnly Property Extent As IEnvelope
            Get
                Return If(m_tin Is Nothing OrElse m_tin.NodeCount = 0, Nothing, m_tin.Extent)
            End Get
        End Property
        Public Overrides Sub DrawOn(g As Graphics, toScreen As Func(Of Double, Double, PointF))
            If m_tin Is Nothing Then Return
            For Each t In m_tin.Triangles.Where(Function(x) x.IsInsideDataArea)
                g.DrawPolygon(Pens.SteelBlue, Enumerable.Range(0, 3).Select(Function(i) toScreen(t.Node(i).X, t.Node(i).Y)).ToArray())
            Next
        End Sub
    End Class
    Public Class RasterLayerClass
        Inherits RasterLayer
    End Class
    Public Class FeatureLayerClass
        Inherits FeatureLayer
    End Class
    Public Class TinLayerClass
        Inherits TinLayer
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geodatabase
    Public Interface IGeoDataset
        ReadOnly Property Extent As IEnvelope
        ReadOnly Property SpatialReference As ISpatialReference
    End Interface
End Namespace
