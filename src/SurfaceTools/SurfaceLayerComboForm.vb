Namespace SurfaceTools
''' <summary>
''' Holder of the surface layer picker: SurfaceLayerTools.ETS_PopulateSurfaceLayersCombo fills
''' cboSurfaceLayer with the raster and TIN layers of the map, keeping the user's choice when a
''' layer still carries that name. The form itself is never shown; the toolbar hosts the combo.
''' </summary>
Public Class SurfaceLayerComboForm

End Class
End Namespace
