' Stand-in for ESRI ArcObjects: raster data over ESRI ASCII grid files (see the README) - the raster
' workspace (a folder) and its factory, raster datasets (one file each, one band, whatever format
' name the caller gives), rasters, bands with their statistics and raw pixels, and pixel blocks.
' Written from the project's callers. Every write goes straight to the file.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.DataSourcesRaster
    ''' <summary>Opens a folder as a raster workspace.</summary>
    <ProgId("esriDataSourcesFile.RasterWorkspaceFactory")>
    Public Class RasterWorkspaceFactory
        Inherits FolderWorkspaceFactory
        Protected Overrides Function OpenFolder(folder As String) As IWorkspace
            Return New RasterWorkspace(folder)
        End Function
    End Class
    Public Class RasterWorkspaceFactoryClass
        Inherits RasterWorkspaceFactory
    End Class

    ''' <summary>A folder of raster files: a dataset's name is its file name in the folder.</summary>
    Public Class RasterWorkspace
        Inherits FolderWorkspace
        Implements IRasterWorkspace2
        Public Sub New(folder As String)
            MyBase.New(folder)
        End Sub
        Public Function OpenRasterDataset(name As String) As IRasterDataset Implements IRasterWorkspace.OpenRasterDataset
            Return RasterDataset.Open(Path.Combine(PathName, name))
        End Function
        ''' <summary>A new grid whose cells are all no-data, written at once; an existing dataset is refused.</summary>
        Public Function CreateRasterDataset(name As String, format As String, origin As IPoint, columnCount As Integer, rowCount As Integer,
                                            cellSizeX As Double, cellSizeY As Double, numBands As Integer, pixelType As rstPixelType,
                                            spatialReference As ISpatialReference, permanent As Boolean) As IRasterDataset Implements IRasterWorkspace2.CreateRasterDataset
            If columnCount <= 0 OrElse rowCount <= 0 OrElse cellSizeX <= 0 Then Throw New ArgumentException("Invalid raster size for " & name)
            If RasterDataset.Open(Path.Combine(PathName, name)) IsNot Nothing Then Throw New IOException("The raster dataset " & name & " already exists.")
            Dim g As New AsciiGrid() With {.NCols = columnCount, .NRows = rowCount, .XLL = origin.X, .YLL = origin.Y, .CellSize = cellSizeX,
                                           .IsFloat = pixelType = rstPixelType.PT_FLOAT OrElse pixelType = rstPixelType.PT_DOUBLE}
            ReDim g.Values(rowCount - 1, columnCount - 1)
            For r As Integer = 0 To rowCount - 1
                For c As Integer = 0 To columnCount - 1
                    g.Values(r, c) = g.NoData
                Next
            Next
            Dim ds As New RasterDataset(Path.Combine(PathName, name), g, pixelType) With {.SpatialReference = spatialReference}
            ds.Save()
            Return ds
        End Function
    End Class

    ''' <summary>
    ''' A raster dataset: one ASCII grid file and its pixel type (float or integer when read back).
    ''' </summary>
    Public Class RasterDataset
        Implements IRasterDataset2, IRasterBandCollection, IRasterPyramid, IRasterPyramid2, IDataset, IGeoDataset
        Public ReadOnly FilePath As String
        Public ReadOnly Grid As AsciiGrid
        Public PixelType As rstPixelType
        Private m_pyramids As Boolean
        Public Sub New(filePath As String, grid As AsciiGrid, pixelType As rstPixelType)
            Me.FilePath = filePath : Me.Grid = grid : Me.PixelType = pixelType
        End Sub
        ''' <summary>The dataset in a file (its name with or without ".asc"); Nothing when there is none.</summary>
        Public Shared Function Open(filePath As String) As RasterDataset
            If Not File.Exists(filePath) AndAlso File.Exists(filePath & ".asc") Then filePath &= ".asc"
            If Not File.Exists(filePath) Then Return Nothing
            Dim g As AsciiGrid = AsciiGrid.Read(filePath)
            Return New RasterDataset(filePath, g, If(g.IsFloat, rstPixelType.PT_FLOAT, rstPixelType.PT_LONG)) With {.SpatialReference = PrjFile.Read(filePath)}
        End Function
        Public Sub Save()
            Grid.Write(FilePath)
        End Sub
        Public Property SpatialReference As ISpatialReference = New UnknownCoordinateSystem() Implements IGeoDataset.SpatialReference
        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Return Grid.Extent
            End Get
        End Property
        Public Function CreateFullRaster() As IRaster Implements IRasterDataset2.CreateFullRaster
            Return New Raster(Me)
        End Function
        Public ReadOnly Property Item(index As Integer) As IRasterBand Implements IRasterBandCollection.Item
            Get
                If index <> 0 Then Throw New ArgumentOutOfRangeException(NameOf(index))
                Return New RasterBand(Me)
            End Get
        End Property
        Public ReadOnly Property Count As Integer Implements IRasterBandCollection.Count
            Get
                Return 1
            End Get
        End Property
        Public ReadOnly Property Present As Boolean Implements IRasterPyramid.Present, IRasterPyramid2.Present
            Get
                Return m_pyramids
            End Get
        End Property
        ''' <summary>An ASCII grid has no pyramids to build; the dataset only records the request.</summary>
        Public Sub Create() Implements IRasterPyramid.Create, IRasterPyramid2.Create
            m_pyramids = True
        End Sub
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return New RasterWorkspace(Path.GetDirectoryName(Path.GetFullPath(FilePath)))
            End Get
        End Property
        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return Path.GetFileName(FilePath)
            End Get
        End Property
        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return BrowseName
            End Get
        End Property
        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return File.Exists(FilePath)
        End Function
        Public Sub Delete() Implements IDataset.Delete
            File.Delete(FilePath)
        End Sub
        ''' <summary>The value of a cell, Nothing when it is no-data or outside the grid.</summary>
        Friend Function CellValue(col As Integer, row As Integer) As Object
            If col < 0 OrElse row < 0 OrElse col >= Grid.NCols OrElse row >= Grid.NRows Then Return Nothing
            Dim v As Double = Grid.Values(row, col)
            If v = Grid.NoData OrElse Double.IsNaN(v) Then Return Nothing
            Return v
        End Function
    End Class
    Public Class RasterDatasetClass
        Inherits RasterDataset
        Public Sub New(filePath As String, grid As AsciiGrid, pixelType As rstPixelType)
            MyBase.New(filePath, grid, pixelType)
        End Sub
    End Class

    ''' <summary>What a raster and a band tell of their dataset: size, cells, extent, no-data.</summary>
    Public MustInherit Class RasterPropsBase
        Implements IRasterProps, IGeoDataset
        Public ReadOnly Dataset As RasterDataset
        Protected Sub New(dataset As RasterDataset)
            Me.Dataset = dataset
        End Sub
        ''' <summary>Setting it changes the cells that held the old value, and saves the dataset.</summary>
        Public Property NoDataValue As Object Implements IRasterProps.NoDataValue
            Get
                Return New Double() {Dataset.Grid.NoData}
            End Get
            Set(value As Object)
                Dim v As Double = If(TypeOf value Is Array, CDbl(CType(value, Array).GetValue(0)), CDbl(value))
                Dim g As AsciiGrid = Dataset.Grid
                For r As Integer = 0 To g.NRows - 1
                    For c As Integer = 0 To g.NCols - 1
                        If g.Values(r, c) = g.NoData Then g.Values(r, c) = v
                    Next
                Next
                g.NoData = v
                Dataset.Save()
            End Set
        End Property
        Public ReadOnly Property PixelType As rstPixelType Implements IRasterProps.PixelType
            Get
                Return Dataset.PixelType
            End Get
        End Property
        Public ReadOnly Property Width As Integer Implements IRasterProps.Width
            Get
                Return Dataset.Grid.NCols
            End Get
        End Property
        Public ReadOnly Property Height As Integer Implements IRasterProps.Height
            Get
                Return Dataset.Grid.NRows
            End Get
        End Property
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IRasterProps.SpatialReference, IGeoDataset.SpatialReference
            Get
                Return Dataset.SpatialReference
            End Get
        End Property
        Public ReadOnly Property Extent As IEnvelope Implements IRasterProps.Extent, IGeoDataset.Extent
            Get
                Return Dataset.Extent
            End Get
        End Property
        Public ReadOnly Property MeanCellSize As IPnt Implements IRasterProps.MeanCellSize
            Get
                Dim p As New PntClass()
                p.SetCoords(Dataset.Grid.CellSize, Dataset.Grid.CellSize)
                Return p
            End Get
        End Property
        ''' <summary>A block of the given size: X columns, Y rows.</summary>
        Protected Function NewBlock(size As IPnt) As PixelBlock
            Return New PixelBlock(CInt(size.X), CInt(size.Y), Dataset.Grid.NoData)
        End Function
    End Class

    ''' <summary>The full raster of a dataset: reads pixel blocks.</summary>
    Public Class Raster
        Inherits RasterPropsBase
        Implements IRaster, IRasterBandCollection
        Public Sub New(dataset As RasterDataset)
            MyBase.New(dataset)
        End Sub
        Public Function CreatePixelBlock(size As IPnt) As IPixelBlock Implements IRaster.CreatePixelBlock
            Return NewBlock(size)
        End Function
        Public Sub Read(tlc As IPnt, block As IPixelBlock) Implements IRaster.Read
            CType(block, PixelBlock).Fill(Dataset, CInt(tlc.X), CInt(tlc.Y))
        End Sub
        Public ReadOnly Property Item(index As Integer) As IRasterBand Implements IRasterBandCollection.Item
            Get
                Return Dataset.Item(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer Implements IRasterBandCollection.Count
            Get
                Return Dataset.Count
            End Get
        End Property
    End Class

    ''' <summary>The one band of a dataset: its statistics and its raw pixels (blocks written to the file).</summary>
    Public Class RasterBand
        Inherits RasterPropsBase
        Implements IRasterBand, IRawPixels
        Public Sub New(dataset As RasterDataset)
            MyBase.New(dataset)
        End Sub
        ''' <summary>The statistics of the band's cells as they are now.</summary>
        Public ReadOnly Property Statistics As IRasterStatistics Implements IRasterBand.Statistics
            Get
                Return New RasterStatistics(Dataset.Grid)
            End Get
        End Property
        Public Sub ComputeStatsAndHist() Implements IRasterBand.ComputeStatsAndHist
        End Sub
        ''' <summary>The pixel cache: nothing is cached here, so it is a token only.</summary>
        Public Function AcquireCache() As Object Implements IRawPixels.AcquireCache
            Return New PixelCache()
        End Function
        Private Class PixelCache
            Implements stdole.IUnknown
        End Class
        Public Sub ReturnCache(cache As Object) Implements IRawPixels.ReturnCache
        End Sub
        Public Function CreateRawPixelBlock(size As IPnt) As IPixelBlock3 Implements IRawPixels.CreatePixelBlock
            Return NewBlock(size)
        End Function
        ''' <summary>Writes plane 0 of the block into the cells from tlc (column, row) on, and saves.</summary>
        Public Sub Write(tlc As IPnt, block As IPixelBlock) Implements IRawPixels.Write
            Dim data As Array = CType(CType(block, IPixelBlock3).PixelData(0), Array)
            Dim g As AsciiGrid = Dataset.Grid
            For x As Integer = 0 To block.Width - 1
                For y As Integer = 0 To block.Height - 1
                    Dim c As Integer = CInt(tlc.X) + x, r As Integer = CInt(tlc.Y) + y
                    If c < g.NCols AndAlso r < g.NRows AndAlso c >= 0 AndAlso r >= 0 Then g.Values(r, c) = Convert.ToDouble(data.GetValue(x, y))
                Next
            Next
            Dataset.Save()
        End Sub
    End Class

    ''' <summary>Minimum, maximum and mean of the cells that are not no-data.</summary>
    Public Class RasterStatistics
        Implements IRasterStatistics
        Private ReadOnly m_grid As AsciiGrid
        Public Sub New(grid As AsciiGrid)
            m_grid = grid
            Recalculate()
        End Sub
        Public Property Minimum As Double Implements IRasterStatistics.Minimum
        Public Property Maximum As Double Implements IRasterStatistics.Maximum
        Public Property Mean As Double Implements IRasterStatistics.Mean
        Public Sub Recalculate() Implements IRasterStatistics.Recalculate
            Dim n As Integer, sum As Double
            Minimum = Double.MaxValue : Maximum = Double.MinValue
            For Each v As Double In m_grid.Values
                If v = m_grid.NoData OrElse Double.IsNaN(v) Then Continue For
                n += 1 : sum += v
                Minimum = Math.Min(Minimum, v) : Maximum = Math.Max(Maximum, v)
            Next
            If n = 0 Then Minimum = 0 : Maximum = 0
            Mean = If(n = 0, 0, sum / n)
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geodatabase
    ''' <summary>
    ''' A block of cells, X columns by Y rows: plane 0 holds the values as doubles indexed (column,
    ''' row); a no-data cell read from a raster holds the no-data value and GetVal gives Nothing for it.
    ''' </summary>
    Public Class PixelBlock
        Implements IPixelBlock3
        Private m_data As Double(,)
        Private m_mask As Boolean(,)
        Public Sub New(width As Integer, height As Integer, noData As Double)
            ReDim m_data(width - 1, height - 1)
            ReDim m_mask(width - 1, height - 1)
            For x As Integer = 0 To width - 1
                For y As Integer = 0 To height - 1
                    m_data(x, y) = noData
                Next
            Next
        End Sub
        Public ReadOnly Property Width As Integer Implements IPixelBlock.Width
            Get
                Return m_data.GetLength(0)
            End Get
        End Property
        Public ReadOnly Property Height As Integer Implements IPixelBlock.Height
            Get
                Return m_data.GetLength(1)
            End Get
        End Property
        Friend Sub Fill(ds As DataSourcesRaster.RasterDataset, col As Integer, row As Integer)
            For x As Integer = 0 To Width - 1
                For y As Integer = 0 To Height - 1
                    Dim v As Object = ds.CellValue(col + x, row + y)
                    m_mask(x, y) = v IsNot Nothing
                    m_data(x, y) = If(v Is Nothing, ds.Grid.NoData, CDbl(v))
                Next
            Next
        End Sub
        Public Function GetVal(plane As Integer, x As Integer, y As Integer) As Object Implements IPixelBlock.GetVal
            If plane <> 0 Then Throw New ArgumentOutOfRangeException(NameOf(plane))
            If Not m_mask(x, y) Then Return Nothing
            Return m_data(x, y)
        End Function
        ''' <summary>Setting a plane takes the values of the array given; every cell then counts as data.</summary>
        Public Property PixelData(plane As Integer) As Object Implements IPixelBlock3.PixelData
            Get
                Return m_data
            End Get
            Set(value As Object)
                Dim a As Array = CType(value, Array)
                For x As Integer = 0 To Width - 1
                    For y As Integer = 0 To Height - 1
                        m_data(x, y) = Convert.ToDouble(a.GetValue(x, y))
                        m_mask(x, y) = True
                    Next
                Next
            End Set
        End Property
        Public ReadOnly Property PixelDataByRef(plane As Integer) As Object Implements IPixelBlock3.PixelDataByRef
            Get
                Return m_data
            End Get
        End Property
    End Class
End Namespace
