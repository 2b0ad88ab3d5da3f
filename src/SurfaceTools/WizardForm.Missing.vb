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

    ''' <summary>
    ''' Marks the category button whose Tag is iIndex as the active one (imgBtn25); the other
    ''' category buttons get imgBtn15.
    ''' </summary>
    Private Sub ActivateButton(ByVal iIndex As Integer)
        For Each ctl As Control In _pnlWizards.Controls
            Dim btn As Button = TryCast(ctl, Button)
            If btn Is Nothing OrElse btn.Tag Is Nothing Then Continue For
            If CInt(btn.Tag) = iIndex Then btn.BackgroundImage = imgBtn25 Else btn.BackgroundImage = imgBtn15
        Next
        currentIndex = iIndex
    End Sub

    ''' <summary>
    ''' Shows the wizards of a category in the grid, one row each with its name and run image. The
    ''' wizard list carries no categories, so every category shows all the wizards.
    ''' </summary>
    Private Sub ShowCategory(ByVal sCategory As String)
        currentCategory = sCategory
        _dgvWizards.Rows.Clear()
        For Each sName As String In wizardPaths.Keys
            _dgvWizards.Rows.Add(sName, imgBtn15)
        Next
    End Sub

End Class
End Namespace
