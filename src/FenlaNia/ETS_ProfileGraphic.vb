Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesRaster
Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' The COM attributes tie this tool to the three GUIDs below; changing a GUID makes it a different
''' COM class, so references and registrations made under the old one no longer resolve.
''' </summary>
<ComClass(ETS_ProfileGraphic.ClassId, ETS_ProfileGraphic.InterfaceId, ETS_ProfileGraphic.EventsId), ProgId("FenlaNia.ETS_ProfileGraphic")> _
Public NotInheritable Class ETS_ProfileGraphic
    Inherits BaseTool

#Region "COM GUIDs"
    Public Const ClassId As String = "A4B72F13-A1F9-49be-8414-409523F14EEB"
    Public Const InterfaceId As String = "501D6273-5E5E-4c01-A965-E17FB25ADA90"
    Public Const EventsId As String = "7307CEBD-6ED4-47d7-8702-F67EF5444AC3"
#End Region

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs when the assembly is registered for COM; ComVisible(False) keeps it off the exposed COM
    ''' interface.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        'Required for ArcGIS Component Category Registrar support
        ETS_ProfileGraphic_RegisterFunction(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        'Required for ArcGIS Component Category Registrar support
        ETS_ProfileGraphic_UnregisterFunction(registerType)
    End Sub

    Private Shared Sub ETS_ProfileGraphic_RegisterFunction(ByVal registerType As Type)
        ' The registration key is string 1 with the class GUID filled in; unregistration must
        ' build the same key to remove what registration added.
        Dim regKey As String = String.Format(StringTable.GetString(1), registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ETS_ProfileGraphic_UnregisterFunction(ByVal registerType As Type)
        Dim regKey As String = String.Format(StringTable.GetString(1), registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#End Region

    Private m_pArcMapApplication As ESRI.ArcGIS.Framework.IApplication
    Private m_pMxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
    Private m_pMxMap As ESRI.ArcGIS.Carto.IMap
    Private m_enabled As Boolean = True
    Private m_pActiveView As ESRI.ArcGIS.Carto.IActiveView
    ''' <summary>
    ''' Because this is WithEvents, each assignment detaches from the previous container's events
    ''' and attaches to the new one.
    ''' </summary>
    Private WithEvents m_pGraphicsContainerEvents As ESRI.ArcGIS.Carto.IGraphicsContainerEvents_Event


    Public Sub New()
        MyBase.m_category = StringTable.GetString(208)
        MyBase.m_caption = StringTable.GetString(52337)
        MyBase.m_message = StringTable.GetString(52337)
        MyBase.m_toolTip = StringTable.GetString(52337)
        MyBase.m_name = StringTable.GetString(52386)
        MyBase.m_helpID = 1054
        MyBase.m_helpFile = StringTable.GetString(47797)
        MyBase.m_bitmap = Images.profile_graphic

        ' A cursor that fails to load is only logged, so the tool is still created and keeps
        ' whatever m_cursor the base class holds.
        Try
            Dim ms2 As New System.IO.MemoryStream(Images.cursorSelect)
            MyBase.m_cursor = New System.Windows.Forms.Cursor(ms2)
        Catch exc As Exception
            Dim sError As String = exc.Message & GeoUtilities.ET_GetVerString
            Dim sSource As String = StringTable.GetString(52423)
            LogModule.ET_WriteLogEntry(sError, sSource, False)
        End Try
    End Sub

#Region "Overridden BaseTool Class Methods"

    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try
            '*********************************************************
            '* Exery command must say, if it is enabled or disabled.
            '*********************************************************
            If hook IsNot Nothing Then
                ' Only an ArcMap application hook is stored; a Nothing hook leaves both the shared
                ' m_App and the enabled state untouched.
                If TypeOf hook Is IMxApplication Then
                    ETHelperFunctions.m_App = hook
                    MyBase.m_enabled = m_enabled
                Else
                    MyBase.m_enabled = False
                End If
            End If
        Catch exc As Exception
            Dim sError As String = exc.Message & GeoUtilities.ET_GetVerString
            Dim sSource As String = StringTable.GetString(51840)
            Dim blnLogWritten As Boolean = LogModule.ET_WriteLogEntry(sError, sSource, False)
        End Try
    End Sub

    ''' <summary>
    ''' The framework polls this often, and there is no Try here, so any exception propagates to the
    ''' caller.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            m_pArcMapApplication = ETHelperFunctions.m_App
            m_pMxDocument = m_pArcMapApplication.Document
            m_pActiveView = m_pMxDocument.ActiveView

            Dim pSurfaceLayers As New Collection
            Dim pMap As IMap

            ' TryCast gives Nothing in layout view, where the active view is a page layout rather
            ' than a map, so the tool is disabled there.
            pMap = TryCast(m_pActiveView, IMap)
            Select Case pMap Is Nothing
                Case False
                    Select Case AppGlobals.SelectedIndex
                        Case 0
                            ' Surface layers are queried only while SelectedIndex is 0.
                            pSurfaceLayers = LayerFunctions.ET_GfenlaNiaLayers(StringTable.GetString(47398), True, 0)
                            ' A Nothing result disables the tool and leaves SelectedIndex at 0, so
                            ' the next poll queries again.
                            Select Case pSurfaceLayers Is Nothing
                                Case True
                                    m_enabled = False
                                Case False
                                    'Check if some data exists at all
                                    AppGlobals.SelectedIndex = pSurfaceLayers.Count
                                    ' SelectedIndex now holds the layer count; for example, 3
                                    ' surface layers leave it at 3. Zero layers keep it at 0, so
                                    ' the next poll queries again.
                                    Select Case AppGlobals.SelectedIndex
                                        Case 0
                                            m_enabled = False
                                        Case Else
                                            m_enabled = True
                                    End Select
                            End Select
                        Case Else
                            Select Case AppGlobals.SelectedIndex
                                Case 0
                                    m_enabled = False
                                Case Else
                                    ' The Nothing test comes first so that IsDisposed is never
                                    ' read from a missing form; a disposed form counts as closed.
                                    Select Case AppGlobals.ProfileForm Is Nothing
                                        Case True
                                            m_enabled = True
                                        Case Else
                                            'Check if the profile form has been closed
                                            Select Case (AppGlobals.ProfileForm.IsDisposed)
                                                Case True
                                                    m_enabled = True
                                                Case False
                                                    ' The tool is disabled only while an open profile
                                                    ' form's DisplayType equals string 47723.
                                                    Select Case (AppGlobals.ProfileForm.DisplayType = StringTable.GetString(46723))
                                                        Case True
                                                            m_enabled = False
                                                        Case Else
                                                            m_enabled = True
                                                    End Select
                                            End Select
                                    End Select
                            End Select
                    End Select
                Case Else
                    m_enabled = False
            End Select

            Return m_enabled
        End Get
    End Property

    Public Overrides Sub OnClick()
        Try
            '*********************************************************
            '* Called only once, when the application that is hosting the command is launched. Some commands may also use OnClick() to initiate actions. Commands with child items and tools, implement OnClick() as a stub.
            '*********************************************************
            m_pArcMapApplication = ETHelperFunctions.m_App
            m_pMxDocument = m_pArcMapApplication.Document

            ' The focus map is stored as the active view even in layout view, because a map is
            ' itself an active view.
            m_pActiveView = m_pMxDocument.FocusMap 'Save as active view

            'Add the graphic event to this object to raise the event from this class
            m_pGraphicsContainerEvents = m_pMxDocument.FocusMap.BasicGraphicsLayer

        Catch exc As Exception
            ' Errors are shown and logged, never rethrown to the framework.
            Dim intMsg As MsgBoxResult = MsgBox(StringTable.GetString(51895) & exc.Message, MsgBoxStyle.OkOnly)
            Dim sError As String = exc.Message & GeoUtilities.ET_GetVerString
            Dim sSource As String = StringTable.GetString(51964)
            Dim blnLogWritten As Boolean = LogModule.ET_WriteLogEntry(sError, sSource, False)
        Finally
            ' RELEASE COM PTRS HERE.
            GeoUtilities.ETReleaseObject(m_pMxDocument)
        End Try
    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Dim posCol As IGraphicsContainer
        Dim pEle As IElement, pFeatureEle As IElement
        Dim pEleProps As IElementProperties2
        Dim pEnumElem As IEnumElement
        Dim pGeomColl As IGeometryCollection, pGeom As IGeometry
        Dim pRefreshEnv As IEnvelope
        Dim pGraphicsSelect As IGraphicsContainerSelect
        Dim pCustomPropertyObject As Object
        Dim pFLine As IPolyline
        Dim strCustomPropertyValue As String

        Try
            '*********************************************************
            '*Occurs when a mouse button is pressed while the mouse pointer is over an ArcMap display.
            '*"Button: 1 = left mouse button; 2 = right mouse button (Windows reversed) 3 = middle button
            '*X, Y as Long - Current location of the mouse pointer, in pixels.
            '*Shift - 1 = shift key is pressed. 2 = ctrl key is pressed. 4 = alt key is pressed.
            '* Travers all elements and remove the CustomProperty
            '******************************************************
            m_pArcMapApplication = ETHelperFunctions.m_App
            ' The document and map are fetched again on every click because the Finally block
            ' releases them.
            m_pMxDocument = m_pArcMapApplication.Document
            m_pMxMap = m_pMxDocument.FocusMap 'Save map as object
            m_pActiveView = m_pMxMap 'Save as active view

            'Identify a point on top of the graphic
            Dim pSelectPoint As IPoint = m_pActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)
            posCol = CType(m_pMxMap, IGraphicsContainer)
            ' SearchTolerance is in map units, which is the unit LocateElements expects for its
            ' tolerance.
            Dim snapTol As Double = m_pMxDocument.SearchTolerance
            pEnumElem = posCol.LocateElements(pSelectPoint, snapTol)
            ' With nothing within tolerance, the click beeps and leaves the selection and the
            ' active graphic unchanged.
            If pEnumElem Is Nothing Then
                Beep()
                Exit Sub
            End If

            'This is matching to the last graphic at the mouse. There could be a point under the line
            pEnumElem.Reset()
            ' Only the first element returned is used, and any other graphic within tolerance is
            ' ignored.
            pFeatureEle = pEnumElem.Next
            If pFeatureEle Is Nothing Then
                Beep()
                Exit Sub
            End If

            'Unselect the selected graphic
            pGraphicsSelect = m_pMxMap
            ' Clearing first leaves exactly one graphic selected. The selection changes before the
            ' geometry check, so a graphic rejected below still stays selected.
            pGraphicsSelect.UnselectAllElements()
            pGraphicsSelect.SelectElement(pFeatureEle)
            ' a small select adjustments
            pRefreshEnv = m_pActiveView.Extent
            m_pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, pRefreshEnv)
            pGeom = pFeatureEle.Geometry
            ' A polygon is profiled along its boundary. A polygon with one hole has a two-path
            ' boundary and is rejected.
            If pGeom.GeometryType = esriGeometryType.esriGeometryPolygon Then
                Dim pTopoOBoundary As ITopologicalOperator2 = CType(pGeom, ITopologicalOperator2)
                pFLine = CType(pTopoOBoundary.Boundary, IPolyline)
                pGeomColl = CType(pFLine, IGeometryCollection)
                If pGeomColl.GeometryCount > 1 Then
                    Dim intMsg As MsgBoxResult = MsgBox(StringTable.GetString(52017), MsgBoxStyle.OkOnly)
                    Exit Sub
                End If
            ElseIf pGeom.GeometryType = esriGeometryType.esriGeometryPolyline Then
                pFLine = CType(pGeom, IPolyline)
                pGeomColl = CType(pFLine, IGeometryCollection)
                ' A multipart line is rejected as well, so the profile always follows a single
                ' path.
                If pGeomColl.GeometryCount > 1 Then
                    Dim intMsg As MsgBoxResult = MsgBox(StringTable.GetString(52017), MsgBoxStyle.OkOnly)
                    Exit Sub
                End If
            Else
                ' Points, text and other geometry types are rejected here, before any marker is
                ' changed.
                MsgBox(StringTable.GetString(52102), MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            ' Traverse all elements and disable other active graphic.
            posCol.Reset()
            pEle = posCol.Next
            Do Until pEle Is Nothing
                pEleProps = pEle
                ' Unmarked elements return Nothing, and values are compared as strings.
                pCustomPropertyObject = pEleProps.CustomProperty
                If pCustomPropertyObject IsNot Nothing Then
                    strCustomPropertyValue = pCustomPropertyObject.ToString
                    Select Case strCustomPropertyValue
                        Case StringTable.GetString(47592)
                            'Remove the custom propert
                            pEleProps.CustomProperty = Nothing
                    End Select
                End If
                pEle = posCol.Next
            Loop

            ' Set the custom prop for active graphic
            pEleProps = pFeatureEle
            pEleProps.CustomProperty = StringTable.GetString(47592)

            'Update the graphic position
            SurfaceLayerTools.ET_UpdateProfileGraphic(pFLine, StringTable.GetString(47629))

        Catch exc As Exception
            ' Errors are shown and logged, never rethrown.
            Dim intMsg As MsgBoxResult = MsgBox(StringTable.GetString(51895) & exc.Message, MsgBoxStyle.OkOnly)
            Dim sError As String = exc.Message & GeoUtilities.ET_GetVerString
            Dim sSource As String = StringTable.GetString(52191)
            Dim blnLogWritten As Boolean = LogModule.ET_WriteLogEntry(sError, sSource, False)
        Finally
            ' RELEASE COM PTRS HERE.
            GeoUtilities.ETReleaseObject(m_pMxDocument)
            ' Both are fetched again at the next call, so releasing them here is safe.
            GeoUtilities.ETReleaseObject(m_pMxMap)
        End Try
    End Sub

#End Region

#Region "ETS Functions"
    ''' <summary>
    ''' Polygons are profiled along their boundary and polylines as they are; any other geometry
    ''' type exits without a message.
    ''' </summary>
    Private Sub ET_UpdateProfileGraphic(ByRef pElem As IElement)
        Dim pGeom As IGeometry, pFLine As IPolyline

        Try
            m_pArcMapApplication = ETHelperFunctions.m_App
            m_pMxDocument = m_pArcMapApplication.Document
            m_pMxMap = m_pMxDocument.FocusMap 'Save map as object

            'Get the geometry to see if the this will be a polyline or polygons for now, polygons are disabled as the focus is now the line
            ' changed to IPolyline and look at the boundary instead
            pGeom = pElem.Geometry
            ' Resetting pFLine makes every type not handled below fall through to the exit.
            pFLine = Nothing
            Select Case pGeom.GeometryType
                Case esriGeometryType.esriGeometryPolygon 'If polygon then take the boundary
                    Dim pTopoOper3 As ITopologicalOperator3 = pGeom
                    pFLine = pTopoOper3.Boundary
                Case esriGeometryType.esriGeometryPolyline  'If polyline then place them in
                    pFLine = pGeom
            End Select

            If pFLine Is Nothing Then
                Exit Sub
            End If

            'Project the line into the coordinate system of the map
            pFLine.SpatialReference = pGeom.SpatialReference
            ' The line takes the element's spatial reference first, because Project converts from
            ' the geometry's current reference into the map's.
            Dim pTargetSpatialReference As ISpatialReference = m_pMxMap.SpatialReference
            pFLine.Project(pTargetSpatialReference)

            'Calculate bounderies and update the profile box
            SurfaceLayerTools.ET_UpdateProfileGraphic(pFLine, StringTable.GetString(47629))

        Catch exc As Exception
            MsgBox(StringTable.GetString(51895) & exc.Message, MsgBoxStyle.OkOnly)
            Dim sError As String = exc.Message & GeoUtilities.ET_GetVerString
            Dim sSource As String = StringTable.GetString(52252)
            Dim blnLogWritten As Boolean = LogModule.ET_WriteLogEntry(sError, sSource, False)
        Finally
            ' RELEASE COM PTRS HERE.
            GeoUtilities.ETReleaseObject(m_pMxDocument)
            GeoUtilities.ETReleaseObject(m_pMxMap)
        End Try
    End Sub

    ''' <summary>
    ''' Only an element carrying the active-graphic marker updates the profile. Unmarked elements
    ''' and elements whose CustomProperty is Nothing are ignored.
    ''' </summary>
    Private Sub ET_CheckTemporaryGraphic(ByVal pElem As IElement) Handles m_pGraphicsContainerEvents.ElementUpdated
        Dim pEleProp As IElementProperties2, pCustomPropertyObject As Object
        Dim strCustomPropertyValue As String

        Try
            ' Set the custom prop for active graphic
            pEleProp = pElem
            pCustomPropertyObject = pEleProp.CustomProperty
            'A custom value have been added?
            If pCustomPropertyObject IsNot Nothing Then
                strCustomPropertyValue = pCustomPropertyObject.ToString

                Select Case strCustomPropertyValue
                    Case StringTable.GetString(47592)
                        'Calculate bounderies and update the profile box
                        ET_UpdateProfileGraphic(pElem)
                End Select
            End If

        Catch exc As Exception
            ' Any exception is dropped here with no message and no log entry, unlike the other
            ' handlers.
            Exit Sub
        End Try
    End Sub
#End Region

End Class
End Namespace
