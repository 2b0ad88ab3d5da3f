Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ETS40_92
''' <summary>ETS_Core: the Esri TIN as a raster.</summary>
Partial Public Class ETS_Core

    ''' <summary>
    ''' The TIN's heights as a new raster path\name in the format given: a grid of cells of cellSize
    ''' from the lower left corner of the TIN's extent, whole cells covering it, in the TIN's
    ''' spatial reference; each cell holds the height of the TIN (the plane of its triangle inside
    ''' the data area) at the cell's centre, and no-data where the centre is off the TIN or outside
    ''' its data area. Nothing, with the reason in msg, for no TIN, an empty TIN, a cell size not
    ''' above zero or an output that exists already.
    ''' </summary>
    Public Function EsriTIN2Raster(ByVal tin As ITin, ByVal path As String, ByVal name As String, ByVal format As String, _
                                   ByVal cellSize As Double, ByRef msg As String) As IRasterDataset2
        Try
            If tin Is Nothing OrElse tin.IsEmpty Then msg = " ETS_Core.EsriTIN2Raster: no input TIN, or a TIN without triangles" : Return Nothing
            Dim g As Grid = Grid.Over(tin.Extent, cellSize, CType(tin, IGeoDataset).SpatialReference, msg)
            If g Is Nothing Then Return Nothing
            Dim surface As ISurface = CType(tin, ISurface)
            Return WriteGrid(g, g.Map(Function(r, c) surface.GetElevation(g.Centre(r, c))), path, name, format, msg)
        Catch ex As Exception
            msg = " ETS_Core.EsriTIN2Raster: " & ex.Message
            Return Nothing
        End Try
    End Function

End Class
End Namespace
