Namespace SurfaceTools
''' <summary>
''' The rest of WizardForm: the list of wizards the launcher offers.
''' </summary>
Partial Friend Class WizardForm

    ''' <summary>
    ''' The wizard dialogs the launcher starts, by class name.
    ''' </summary>
    Private Shared ReadOnly WizardClasses As String() = {
        "frmETG_RasterCalc", "frmETG_ChangeRasterType", "frmETG_ClipEraseRaster", "frmETG_ClipRasterEnvelope",
        "frmETG_CostDistanceWRaster", "frmETG_CostDistanceWSource", "frmETG_Curvature", "frmETG_EsriTINToRaster",
        "frmETG_RasterVolumePg", "frmETG_ReplaceNoData", "frmETG_SlopeAspectHill", "frmETG_Viewshed",
        "frmETS_Visibility", "frmETS_VolumeForPolygons", "frmFeaturesTo3D", "frmInterpolateContours",
        "frmMultipatchToFromPolygon", "frmMultiplyOffsetZs", "frmPolygonZToESRITINWizard", "frmTIN2EdgesNodes",
        "frmTinVolume", "frmZonalStatistics", "frmBuildTINWizard_Old"}

    ''' <summary>
    ''' Fills wizardPaths: each wizard's class name with the full name of its form class (in the
    ''' FenlaNia namespace), from which the launcher creates it.
    ''' </summary>
    Private Sub SetupWizards()
        wizardPaths.Clear()
        For Each sClass As String In WizardClasses
            wizardPaths(sClass) = "FenlaNia." & sClass
        Next
    End Sub

End Class
End Namespace
