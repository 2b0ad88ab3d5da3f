Imports SurfaceTools

Namespace FenlaNia
''' <summary>Parameter names of ETS_GPContourToRaster (imported there).</summary>
Public NotInheritable Class ETS_Constants
    Private Sub New()
    End Sub
    Public Const CN_InputContourLayer As String = "in_contours"
    Public Const CN_OutputRaster As String = "out_raster"
    Public Const CN_HeightField As String = "height_field"
    Public Const CN_CellSize As String = "cell_size"
End Class

''' <summary>
''' Texts and names of ETS_GPContourToRaster. BlnGvNo and BlnGvYes are the results of
''' RasterHelpers.ETG_IsValidRasterName for a free name and for an existing raster.
''' </summary>
Public NotInheritable Class ETS_Res_Strings
    Private Sub New()
    End Sub
    Public Const ToolGPContourToRasterCaption As String = "Contour to Raster"
    Public Const ToolGPContourToRasterName As String = "ETS_ContourToRaster"
    Public Const CHMFileName As String = "\FenlaNia.chm"
    Public Const MetadataFileGPContourToRaster As String = "ETContourToRaster.xml"
    Public Const UIContourLayer As String = "Input contour layer"
    Public Const SA_OutputRaster As String = "Output raster"
    Public Const UIContourField As String = "Height field"
    Public Const SA_CellSize As String = "Cell size"
    Public Const ETS_CATALOG As String = "DBQ="
    Public Const BlnGvNo As String = cFALSE
    Public Shared ReadOnly Property BlnGvYes As String = StringTable.vj(91207)
    Public Const OutputRasterExists As String = "The output raster already exists."
    Public Const GPoutFCTOOLTIP As String = " has an error in the name: "
    Public Const NotNumericalValue As String = " is not a number."
    Public Const Erroroccured As String = "An error occurred: "
    Public Const ErrReturning As String = "."
    Public Const RasterDatasetDeleteERR As String = "Cannot delete the existing raster: "
    Public Const Contours2Raster_Beg As String = "Started"
    Public Const Contours2Raster_End As String = "----------------------------------------"
    Public Const SettingsFile As String = "FenlaNia.settings"
    Public Const GeostatFeatureNotAvailable As String = "This function is not available."
    Public Const ERRCreateraster As String = "Cannot create the raster in "
    Public Const QuitErr As String = "Quit with error: "
    Public Const Execute As String = ": execution failed: "
End Class

''' <summary>Class ids ETS_GPContourToRaster gives its parameter controls.</summary>
Public NotInheritable Class ETS_Geoprocessing
    Private Sub New()
    End Sub
    ''' <summary>The field control, as the other tools use it for their field parameters.</summary>
    Public Const ClsID_RasterFormatDialog As String = "{3BDB6C3A-7D86-11D4-9BCC-00C04F4A9264}"
End Class
End Namespace
