' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Geometry: the straight line segment and the 2D
' transform interface that the profile window calls (cross section, line-of-sight rotation), written
' by hand from its callers (see the README).
Namespace ESRI.ArcGIS.Geometry
    Public Interface ILine
        Property FromPoint As IPoint
        Property ToPoint As IPoint
        ReadOnly Property Length As Double
        Sub PutCoords(fromPoint As IPoint, toPoint As IPoint)
    End Interface

    ''' <summary>Rotation of a geometry in place about a point, the angle in radians (counterclockwise).</summary>
    Public Interface ITransform2D
        Sub Rotate(Origin As IPoint, rotationAngle As Double)
    End Interface

    ''' <summary>A straight segment between two points.</summary>
    Public Class Line
        Implements ILine
        Public Property FromPoint As IPoint Implements ILine.FromPoint
        Public Property ToPoint As IPoint Implements ILine.ToPoint
        Public ReadOnly Property Length As Double Implements ILine.Length
            Get
                If FromPoint Is Nothing OrElse ToPoint Is Nothing Then Return 0
                Return Math.Sqrt((ToPoint.X - FromPoint.X) ^ 2 + (ToPoint.Y - FromPoint.Y) ^ 2)
            End Get
        End Property
        Public Sub PutCoords(fromPoint As IPoint, toPoint As IPoint) Implements ILine.PutCoords
            Me.FromPoint = fromPoint : Me.ToPoint = toPoint
        End Sub
    End Class
End Namespace
