' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Geometry: the straight line segment and the 2D
' transform interface that the profile window calls (cross section, line-of-sight rotation), written
' by hand from its callers (see the README).
Namespace ESRI.ArcGIS.Geometry
    ''' <summary>A straight segment (ILine : ISegment : ICurve in ArcObjects).</summary>
    Public Interface ILine
        Inherits ICurve
        Sub PutCoords(fromPoint As IPoint, toPoint As IPoint)
    End Interface

    ''' <summary>Rotation of a geometry in place about a point, the angle in radians (counterclockwise).</summary>
    Public Interface ITransform2D
        Sub Rotate(Origin As IPoint, rotationAngle As Double)
    End Interface

    ''' <summary>A straight segment between two points (copies of them).</summary>
    Public Class Line
        Inherits SinglePartCurve
        Implements ILine
        Public Sub PutCoords(fromPoint As IPoint, toPoint As IPoint) Implements ILine.PutCoords
            Pts.Clear()
            Pts.Add(Vtx.Copy(fromPoint)) : Pts.Add(Vtx.Copy(toPoint))
        End Sub
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryLine
            End Get
        End Property
    End Class
End Namespace
