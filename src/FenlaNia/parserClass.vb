''' <summary>
''' Edge types and log lines of ETS_GPEdgesEsriTIN, which imports this class from the root
''' namespace.
''' </summary>
Public NotInheritable Class parserClass
    Private Sub New()
    End Sub

    ''' <summary>The edge types the tool offers (code and label alike).</summary>
    Public Const STR_NODATA As String = "NODATA"
    Public Const STR_EDGE As String = "EDGE"
    Public Const STR_CLEAN As String = "CLEAN"
    Public Const STR_BREAK As String = "BREAK"

    ''' <summary>Field of the output that carries the edge type.</summary>
    Public Const STE_DESIGN_AREATYPE As String = "AreaType"

    ''' <summary>The log lines the tool writes around its run (SurfaceTools.eBoundary).</summary>
    Public Shared Function BOUNDARY(ByVal part As SurfaceTools.eBoundary) As String
        Select Case part
            Case SurfaceTools.eBoundary.MIDDLE : Return "Started"
            Case SurfaceTools.eBoundary.END_PROCESS : Return "Finished"
            Case Else : Return "----------------------------------------"
        End Select
    End Function
End Class
