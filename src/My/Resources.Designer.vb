Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The project's string resources (My/Resources.resx, embedded as Resources.resources).
    ''' Named strings hold their plain values; the numbered ones (strNNNNN, _NN, L_NN) hold only
    ''' their number or their name.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property ETSExiting() As String
            Get
                Return ResourceManager.GetString("ETSExiting", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETSGeneralMustOverwriteMessage() As String
            Get
                Return ResourceManager.GetString("ETSGeneralMustOverwriteMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETSGeneralOverwriteMessage() As String
            Get
                Return ResourceManager.GetString("ETSGeneralOverwriteMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETSGeneralValidProductKey() As String
            Get
                Return ResourceManager.GetString("ETSGeneralValidProductKey", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETSLogFileName() As String
            Get
                Return ResourceManager.GetString("ETSLogFileName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETSNoLicenseFormName() As String
            Get
                Return ResourceManager.GetString("ETSNoLicenseFormName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETSPolygonAreaFieldName() As String
            Get
                Return ResourceManager.GetString("ETSPolygonAreaFieldName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETSPolygonZFieldName() As String
            Get
                Return ResourceManager.GetString("ETSPolygonZFieldName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_DisplayName() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_DisplayName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_MetaDataFile() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_MetaDataFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_Name() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_ParamAzimuth_DisplayName() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_ParamAzimuth_DisplayName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_ParamAzimuth_Name() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_ParamAzimuth_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_ParamInputPolygonFC_DisplayName() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_ParamInputPolygonFC_DisplayName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_ParamInputPolygonFC_Name() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_ParamInputPolygonFC_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_ParamOutputFC_DisplayName() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_ParamOutputFC_DisplayName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_ParamOutputFC_Name() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_ParamOutputFC_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_ParamZField_DisplayName() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_ParamZField_DisplayName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_ParamZField_Name() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_ParamZField_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_ParamZenith_DisplayName() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_ParamZenith_DisplayName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_ParamZenith_Name() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_ParamZenith_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZTIN_ZFieldControlCLSID() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZTIN_ZFieldControlCLSID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZ_BadZFieldMessage() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZ_BadZFieldMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZ_Execute_OldStyle_Message1() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZ_Execute_OldStyle_Message1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZ_Execute_ZTINCreationFailedMessage() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZ_Execute_ZTINCreationFailedMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZ_Parameter_MultiPolys() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZ_Parameter_MultiPolys", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZ_Parameter_SinglePoly() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZ_Parameter_SinglePoly", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZ_PolygonsHaveNoZMessage() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZ_PolygonsHaveNoZMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZ_ProcessingEndedLogfileMessage() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZ_ProcessingEndedLogfileMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZ_Validate_OldStyle_Message1() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZ_Validate_OldStyle_Message1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZ_Validate_OldStyle_Message2() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZ_Validate_OldStyle_Message2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_GPBuildPolygonZ_ZTINFCCreationMessageError() As String
            Get
                Return ResourceManager.GetString("ETS_GPBuildPolygonZ_ZTINFCCreationMessageError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_INFO() As String
            Get
                Return ResourceManager.GetString("ETS_INFO", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_OK() As String
            Get
                Return ResourceManager.GetString("ETS_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ETS_V1() As String
            Get
                Return ResourceManager.GetString("ETS_V1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FC_Polygon_38() As String
            Get
                Return ResourceManager.GetString("FC_Polygon_38", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FL_Polygon() As String
            Get
                Return ResourceManager.GetString("FL_Polygon", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FenlaNiaHelpFile() As String
            Get
                Return ResourceManager.GetString("FenlaNiaHelpFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FormZonalStatisticsText() As String
            Get
                Return ResourceManager.GetString("FormZonalStatisticsText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_ERR_1004_DELETING_DSET() As String
            Get
                Return ResourceManager.GetString("GP_ERR_1004_DELETING_DSET", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_ERR_1020_INVALID_NAME() As String
            Get
                Return ResourceManager.GetString("GP_ERR_1020_INVALID_NAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_ERR_1025_NOT_NUMERIC() As String
            Get
                Return ResourceManager.GetString("GP_ERR_1025_NOT_NUMERIC", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_ERR_1030_INVALID_RASTERLAYER() As String
            Get
                Return ResourceManager.GetString("GP_ERR_1030_INVALID_RASTERLAYER", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_ERR_1050_CREATING_RDATSET() As String
            Get
                Return ResourceManager.GetString("GP_ERR_1050_CREATING_RDATSET", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_ERR_1770_VALIDATE() As String
            Get
                Return ResourceManager.GetString("GP_ERR_1770_VALIDATE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_ERR_1772_EXECUTE() As String
            Get
                Return ResourceManager.GetString("GP_ERR_1772_EXECUTE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_ERR_PleaseRerun() As String
            Get
                Return ResourceManager.GetString("GP_ERR_PleaseRerun", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_FTR2RAST_CellHeight() As String
            Get
                Return ResourceManager.GetString("GP_FTR2RAST_CellHeight", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_FTR2RAST_Field_with_Distinct_Values() As String
            Get
                Return ResourceManager.GetString("GP_FTR2RAST_Field_with_Distinct_Values", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_FTR2RAST_Field_with_Values() As String
            Get
                Return ResourceManager.GetString("GP_FTR2RAST_Field_with_Values", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_FTR2RAST_Input_Features() As String
            Get
                Return ResourceManager.GetString("GP_FTR2RAST_Input_Features", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_FTR2RAST_Output_Raster_File() As String
            Get
                Return ResourceManager.GetString("GP_FTR2RAST_Output_Raster_File", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_FTR2RAST_Thin_Raster_File() As String
            Get
                Return ResourceManager.GetString("GP_FTR2RAST_Thin_Raster_File", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_FTYP_RASTERDATASET() As String
            Get
                Return ResourceManager.GetString("GP_FTYP_RASTERDATASET", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GP_FTYP_RASTERLAYER() As String
            Get
                Return ResourceManager.GetString("GP_FTYP_RASTERLAYER", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_112() As String
            Get
                Return ResourceManager.GetString("L_112", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_136() As String
            Get
                Return ResourceManager.GetString("L_136", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_138() As String
            Get
                Return ResourceManager.GetString("L_138", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_139() As String
            Get
                Return ResourceManager.GetString("L_139", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_143() As String
            Get
                Return ResourceManager.GetString("L_143", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_147_1() As String
            Get
                Return ResourceManager.GetString("L_147_1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_55() As String
            Get
                Return ResourceManager.GetString("L_55", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_56() As String
            Get
                Return ResourceManager.GetString("L_56", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_69() As String
            Get
                Return ResourceManager.GetString("L_69", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_76() As String
            Get
                Return ResourceManager.GetString("L_76", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_84() As String
            Get
                Return ResourceManager.GetString("L_84", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_85() As String
            Get
                Return ResourceManager.GetString("L_85", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_86() As String
            Get
                Return ResourceManager.GetString("L_86", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_88() As String
            Get
                Return ResourceManager.GetString("L_88", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_91() As String
            Get
                Return ResourceManager.GetString("L_91", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_92() As String
            Get
                Return ResourceManager.GetString("L_92", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property L_93() As String
            Get
                Return ResourceManager.GetString("L_93", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Log_App_No_License_Available() As String
            Get
                Return ResourceManager.GetString("Log_App_No_License_Available", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Log_Geoprocessing_Function_Start() As String
            Get
                Return ResourceManager.GetString("Log_Geoprocessing_Function_Start", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Log_Geoprocessing_Function_Stop() As String
            Get
                Return ResourceManager.GetString("Log_Geoprocessing_Function_Stop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ZonalStatisticsHelpText() As String
            Get
                Return ResourceManager.GetString("ZonalStatisticsHelpText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _100() As String
            Get
                Return ResourceManager.GetString("_100", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _1000() As String
            Get
                Return ResourceManager.GetString("_1000", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _116() As String
            Get
                Return ResourceManager.GetString("_116", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _117() As String
            Get
                Return ResourceManager.GetString("_117", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _123() As String
            Get
                Return ResourceManager.GetString("_123", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _127() As String
            Get
                Return ResourceManager.GetString("_127", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _14() As String
            Get
                Return ResourceManager.GetString("_14", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _15() As String
            Get
                Return ResourceManager.GetString("_15", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _18() As String
            Get
                Return ResourceManager.GetString("_18", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _20() As String
            Get
                Return ResourceManager.GetString("_20", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _22() As String
            Get
                Return ResourceManager.GetString("_22", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _23() As String
            Get
                Return ResourceManager.GetString("_23", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _24() As String
            Get
                Return ResourceManager.GetString("_24", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _25() As String
            Get
                Return ResourceManager.GetString("_25", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _26() As String
            Get
                Return ResourceManager.GetString("_26", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _42() As String
            Get
                Return ResourceManager.GetString("_42", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _43() As String
            Get
                Return ResourceManager.GetString("_43", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _44() As String
            Get
                Return ResourceManager.GetString("_44", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _46() As String
            Get
                Return ResourceManager.GetString("_46", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _47() As String
            Get
                Return ResourceManager.GetString("_47", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _48() As String
            Get
                Return ResourceManager.GetString("_48", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _49() As String
            Get
                Return ResourceManager.GetString("_49", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _66() As String
            Get
                Return ResourceManager.GetString("_66", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _97() As String
            Get
                Return ResourceManager.GetString("_97", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property help_TIN_diff() As String
            Get
                Return ResourceManager.GetString("help_TIN_diff", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str126794() As String
            Get
                Return ResourceManager.GetString("str126794", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str12801() As String
            Get
                Return ResourceManager.GetString("str12801", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str12838() As String
            Get
                Return ResourceManager.GetString("str12838", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str208() As String
            Get
                Return ResourceManager.GetString("str208", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str30327() As String
            Get
                Return ResourceManager.GetString("str30327", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31536() As String
            Get
                Return ResourceManager.GetString("str31536", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31887() As String
            Get
                Return ResourceManager.GetString("str31887", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str31948() As String
            Get
                Return ResourceManager.GetString("str31948", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32593() As String
            Get
                Return ResourceManager.GetString("str32593", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str32679() As String
            Get
                Return ResourceManager.GetString("str32679", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str33491() As String
            Get
                Return ResourceManager.GetString("str33491", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str49491() As String
            Get
                Return ResourceManager.GetString("str49491", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str55068() As String
            Get
                Return ResourceManager.GetString("str55068", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str55153() As String
            Get
                Return ResourceManager.GetString("str55153", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str87155() As String
            Get
                Return ResourceManager.GetString("str87155", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str87972() As String
            Get
                Return ResourceManager.GetString("str87972", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str88041() As String
            Get
                Return ResourceManager.GetString("str88041", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str88077() As String
            Get
                Return ResourceManager.GetString("str88077", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str89283() As String
            Get
                Return ResourceManager.GetString("str89283", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str89438() As String
            Get
                Return ResourceManager.GetString("str89438", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str89660() As String
            Get
                Return ResourceManager.GetString("str89660", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str90038() As String
            Get
                Return ResourceManager.GetString("str90038", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property str90047() As String
            Get
                Return ResourceManager.GetString("str90047", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Сетка() As String
            Get
                Return ResourceManager.GetString("Сетка", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
