' Stand-in for ESRI ArcObjects, namespace ESRI.ArcGIS.Display: only the types and members that the
' project calls, written from its callers (see the README).

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Display
    Public Class AlgorithmicColorRamp
    End Class
    Public Class CharacterMarkerSymbolClass
    End Class
    Public Class GradientFillSymbol
    End Class
    Public Interface IAlgorithmicColorRamp
        Property FromColor(ParamArray args() As Object) As Object
        Property ToColor(ParamArray args() As Object) As Object
        Property Algorithm(ParamArray args() As Object) As Object
        Property Size(ParamArray args() As Object) As Object
        Sub CreateRamp(ParamArray args() As Object)
        Property Color(ParamArray args() As Object) As Object
    End Interface
    Public Interface ICharacterMarkerSymbol
        Property Angle(ParamArray args() As Object) As Object
        Property CharacterIndex(ParamArray args() As Object) As Object
        Property Color(ParamArray args() As Object) As Object
        Property Font(ParamArray args() As Object) As Object
        Property Size(ParamArray args() As Object) As Object
        Property XOffset(ParamArray args() As Object) As Object
        Property YOffset(ParamArray args() As Object) As Object
    End Interface
    Public Interface IColor
        Property RGB(ParamArray args() As Object) As Object
    End Interface
    Public Interface IDisplay
    End Interface
    Public Interface IFillSymbol
        Property Outline(ParamArray args() As Object) As Object
    End Interface
    Public Interface IGradientFillSymbol
        Property ColorRamp(ParamArray args() As Object) As Object
        Property GradientAngle(ParamArray args() As Object) As Object
        Property GradientPercentage(ParamArray args() As Object) As Object
        Property IntervalCount(ParamArray args() As Object) As Object
        Property Style(ParamArray args() As Object) As Object
    End Interface
    Public Interface ILineSymbol
        Property Color(ParamArray args() As Object) As Object
        Property Width(ParamArray args() As Object) As Object
    End Interface
    Public Interface IMarkerSymbol
        Property Color(ParamArray args() As Object) As Object
    End Interface
    Public Interface INewLineFeedback
        Property Display(ParamArray args() As Object) As Object
        Sub Start(ParamArray args() As Object)
        Sub MoveTo(ParamArray args() As Object)
        Property [Stop](ParamArray args() As Object) As Object
    End Interface
    Public Interface INewPolygonFeedback
        Property Display(ParamArray args() As Object) As Object
        Sub Start(ParamArray args() As Object)
        Sub AddPoint(ParamArray args() As Object)
        Sub MoveTo(ParamArray args() As Object)
        Property [Stop](ParamArray args() As Object) As Object
        Property Refresh(ParamArray args() As Object) As Object
    End Interface
    Public Interface IRgbColor
        Property Red(ParamArray args() As Object) As Object
        Property Green(ParamArray args() As Object) As Object
        Property Blue(ParamArray args() As Object) As Object
        Property Transparency(ParamArray args() As Object) As Object
        Property RGB(ParamArray args() As Object) As Object
    End Interface
    Public Interface IRubberBand
        Property TrackNew(ParamArray args() As Object) As Object
    End Interface
    Public Interface ISimpleFillSymbol
        Property Color(ParamArray args() As Object) As Object
        Property Style(ParamArray args() As Object) As Object
        Property Outline(ParamArray args() As Object) As Object
    End Interface
    Public Interface ISimpleLineSymbol
        Property Color(ParamArray args() As Object) As Object
        Property Style(ParamArray args() As Object) As Object
        Property Width(ParamArray args() As Object) As Object
    End Interface
    Public Interface ISimpleMarkerSymbol
        Property Color(ParamArray args() As Object) As Object
        Property OutlineColor(ParamArray args() As Object) As Object
        Property Outline(ParamArray args() As Object) As Object
        Property OutlineSize(ParamArray args() As Object) As Object
        Property Size(ParamArray args() As Object) As Object
        Property Style(ParamArray args() As Object) As Object
    End Interface
    Public Interface ISymbol
    End Interface
    Public Interface ITextSymbol
        Property HorizontalAlignment(ParamArray args() As Object) As Object
        Property VerticalAlignment(ParamArray args() As Object) As Object
        Property Font(ParamArray args() As Object) As Object
        Property Size(ParamArray args() As Object) As Object
        Property Color(ParamArray args() As Object) As Object
        Sub GetTextSize(ParamArray args() As Object)
    End Interface
    Public Class NewLineFeedbackClass
    End Class
    Public Class NewPolygonFeedbackClass
    End Class
    Public Class RgbColor
    End Class
    Public Class RgbColorClass
    End Class
    Public Class RubberLineClass
    End Class
    Public Class SimpleFillSymbol
    End Class
    Public Class SimpleFillSymbolClass
    End Class
    Public Class SimpleLineSymbolClass
    End Class
    Public Class SimpleMarkerSymbolClass
    End Class
    Public Class TextSymbol
    End Class
    Public Class TextSymbolClass
    End Class
    Public Enum esriColorRampAlgorithm
        esriHSVAlgorithm = 0
    End Enum
    Public Enum esriGradientFillStyle
        esriGFSLinear = 0
    End Enum
    Public Enum esriScreenCache
        esriAllScreenCaches = 0
    End Enum
    Public Enum esriSimpleFillStyle
        esriSFSSolid = 0
        esriSFSHorizontal = 1
        esriSFSVertical = 2
        esriSFSForwardDiagonal = 3
        esriSFSBackwardDiagonal = 4
        esriSFSCross = 5
        esriSFSDiagonalCross = 6
    End Enum
    Public Enum esriSimpleLineStyle
        esriSLSSolid = 0
        esriSLSDash = 1
        esriSLSDot = 2
        esriSLSDashDot = 3
        esriSLSDashDotDot = 4
    End Enum
    Public Enum esriSimpleMarkerStyle
        esriSMSCircle = 0
        esriSMSSquare = 1
        esriSMSDiamond = 2
        esriSMSCross = 3
        esriSMSX = 4
    End Enum
    Public Enum esriTextHorizontalAlignment
        esriTHARight = 0
        esriTHALeft = 1
        esriTHACenter = 2
    End Enum
    Public Enum esriTextVerticalAlignment
        esriTVACenter = 0
        esriTVABottom = 1
        esriTVATop = 2
    End Enum
End Namespace
