' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.GeoAnalyst: only the types and members that the
' project calls, written from its callers (see the README).
Imports System.IO
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.GeoAnalyst
    Public Interface ITransformationOp
        Function Resample(inRaster As IGeoDataset, newCellSize As Double, resampleType As esriGeoAnalysisResampleEnum) As IGeoDataset
    End Interface
    ''' <summary>Raster transformations; the results are temporary rasters in the temp folder.</summary>
    Public Class RasterTransformationOp
        Implements ITransformationOp
        ''' <summary>
        ''' The raster (a raster or a raster dataset) at a new cell size over the same lower left
        ''' corner: each new cell takes the bilinear mean of the four old cell centres around its
        ''' centre (the nearest data cells where some are no-data), and no-data off the old cells.
        ''' </summary>
        Public Function Resample(inRaster As IGeoDataset, newCellSize As Double, resampleType As esriGeoAnalysisResampleEnum) As IGeoDataset Implements ITransformationOp.Resample
            Dim src As AsciiGrid = If(TypeOf inRaster Is RasterDataset, CType(inRaster, RasterDataset), CType(inRaster, RasterPropsBase).Dataset).Grid
            Dim g As New AsciiGrid() With {.XLL = src.XLL, .YLL = src.YLL, .CellSize = newCellSize, .NoData = src.NoData, .IsFloat = True,
                                           .NCols = Math.Max(1, CInt(Math.Round(src.NCols * src.CellSize / newCellSize))),
                                           .NRows = Math.Max(1, CInt(Math.Round(src.NRows * src.CellSize / newCellSize)))}
            ReDim g.Values(g.NRows - 1, g.NCols - 1)
            For r As Integer = 0 To g.NRows - 1
                For c As Integer = 0 To g.NCols - 1
                    ' The new centre in old cell units, columns from the west and rows from the north.
                    Dim x As Double = ((c + 0.5) * newCellSize) / src.CellSize - 0.5
                    Dim y As Double = (src.NRows * src.CellSize - g.NRows * newCellSize + (r + 0.5) * newCellSize) / src.CellSize - 0.5
                    Dim c0 As Integer = CInt(Math.Floor(x)), r0 As Integer = CInt(Math.Floor(y))
                    Dim sum, weight As Double
                    For Each k In {0, 1, 2, 3}
                        Dim cc As Integer = Math.Min(Math.Max(c0 + k Mod 2, 0), src.NCols - 1), rr As Integer = Math.Min(Math.Max(r0 + k \ 2, 0), src.NRows - 1)
                        Dim w As Double = (1 - Math.Abs(x - (c0 + k Mod 2))) * (1 - Math.Abs(y - (r0 + k \ 2)))
                        If src.Values(rr, cc) <> src.NoData AndAlso w > 0 Then sum += w * src.Values(rr, cc) : weight += w
                    Next
                    g.Values(r, c) = If(weight > 0 AndAlso x > -0.5 AndAlso y > -0.5 AndAlso x < src.NCols - 0.5 AndAlso y < src.NRows - 0.5, sum / weight, src.NoData)
                Next
            Next
            Dim file As String = Path.Combine(Path.GetTempPath(), "resample_" & Guid.NewGuid().ToString("N") & ".asc")
            Dim ds As New RasterDataset(file, g, rstPixelType.PT_FLOAT) With {.SpatialReference = inRaster.SpatialReference}
            ds.Save()
            Return ds
        End Function
    End Class
    Public Enum esriGeoAnalysisResampleEnum
        esriGeoAnalysisResampleBilinear = 0
    End Enum
End Namespace
