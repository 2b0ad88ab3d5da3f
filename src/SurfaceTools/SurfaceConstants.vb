Namespace SurfaceTools
''' <summary>
''' The plain constants the SurfaceTools modules use unqualified: log texts, raster name checks,
''' layer filters and the version text.
''' </summary>
Public Module SurfaceConstants

    ' LogModule: the log file in NameGenerator.SystemFolderPath and its lines.
    Public Const ET_LOG As String = "\FenlaNia.log"
    Public Const ET_LOG_SEP As String = " | "
    Public Const ET_LOG_SEP2 As String = " | "
    Public Const ET_STR_CREATELOG As String = "Log created: "
    Public Const ET_STR_CREATELG1 As String = "Message | Function | Date"
    Public Const ET_STR_WRITEPROT As String = "The log folder or the log file is write protected."
    Public Const ET_STR_READONLY As String = "The log file is read-only."
    Public Const ET_BD_ERROR_WRITELOG As String = "The log could not be written."
    Public Const ET_BD_ERROR_CLEANLOG As String = "The log could not be cleared."
    Public Const ET_BD_SENDMAIL As String = vbNewLine & "(Only the first 500 lines are shown.)"

    ' RasterHelpers.ETG_IsValidRasterName: cFALSE is the result for a valid name.
    Public Const cFALSE As String = "False"
    Public Const CSTR_PleaseEnterAFilenameThatIncludesAPath As String = "Please enter a file name that includes a path:"
    Public Const CSTR_TheNameOfTheGridIsLongerThan13CharactersFilename As String = "The name of the grid is longer than 13 characters: "
    Public Const CSTR_TheNameOfTheGridCannotContainSpacesFilename As String = "The name of the grid cannot contain spaces: "

    ' ClassBreaksTools: a breaks file line is "value,colour"; a colour that is no number is hex.
    Public Const g_sASCDelim As String = ","
    Public Const g_sBreakColors As String = "&H"
    Public ReadOnly Property ET18041 As String = StringTable.GetString(18041)

    ' SurfaceLayerTools: the filters of LayerFunctions.ET_GfenlaNiaLayers and ET_GetFeatureLayers.
    Public Const g_sRaster As String = "RASTER"
    Public Const g_sTin As String = "3DAnalyst.TIN"

    ' WebServiceTypeHelper: the function name its log entries carry.
    Public Const ETMsg As String = "WebServiceTypeHelper"

    ' GeoUtilities.ET_GetETSVersion
    Public Const ProductName As String = "FenlaNia"
    Public Const BuildVersion As String = "1.0"

End Module

Partial Module RasterTools
    ''' <summary>The function name RasterTools' log entries carry.</summary>
    Private Const msModule As String = "RasterTools"
    ''' <summary>Format of the temporary rasters ETG_ChangeDataType writes.</summary>
    Private Const cRaster As String = "GRID"
End Module
End Namespace
