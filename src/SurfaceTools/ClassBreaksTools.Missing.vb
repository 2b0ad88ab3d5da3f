Namespace SurfaceTools
''' <summary>
''' The rest of ClassBreaksTools.
''' </summary>
Partial Module ClassBreaksTools

    ''' <summary>
    ''' The function names of the geoprocessing tools, handed to the licence form.
    ''' </summary>
    Public Function nh() As String()
        Return NameFactory.ToolNames()
    End Function

End Module
End Namespace
