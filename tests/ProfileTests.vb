Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports FenlaNia
Imports FenlaNia.ZalsaZo
Imports SurfaceTools

''' <summary>
''' Profiles and lines of sight from the start: the surface chosen in the combo, a line drawn on
''' the map view with a tool (pixels, through the view's display transformation), then the profile
''' window, its chart and layer list. None of these paths asks for the licence.
''' </summary>
Public Class ProfileTests
    Private ReadOnly m_dir As String = NewFolder()

    ''' <summary>A 21 x 21 grid of 10-unit cells from (0, 0): height 100, a ridge of 150 in column 10.</summary>
    Private Function Ridge() As String
        Dem(m_dir, "ridge.asc", 21, Function(c, r) If(c = 10, 150.0, 100.0))
        Return IO.Path.Combine(m_dir, "ridge.asc")
    End Function

    ''' <summary>
    ''' The start with the data given and the first surface chosen in the combo; samples every 5
    ''' units, sight from 1 unit above the ground to the ground, no earth curvature.
    ''' </summary>
    Private Function Start(ParamArray paths() As String) As ArcMap.MainForm
        My.Settings.SampleDistance = 5
        My.Settings.VisObserverOffset = 1
        My.Settings.VisTargetOffset = 0
        My.Settings.VisEarthCurv = False
        Dim main As New ArcMap.MainForm()
        main.Run(main.CommandOf(GetType(ETS_SurfaceLayerCombo)))
        For Each p As String In paths
            main.AddData(p)
        Next
        AppGlobals.Session.cbSURFACEPROFILELAYER.SelectedIndex = 0
        Return main
    End Function

    ''' <summary>The pixel of the map view at a map position.</summary>
    Private Shared Function Pixel(main As ArcMap.MainForm, x As Double, y As Double) As System.Drawing.Point
        Dim sx, sy As Integer
        CType(main.Map, IActiveView).ScreenDisplay.DisplayTransformation.FromMapPoint(Pt(x, y), sx, sy)
        Return New System.Drawing.Point(sx, sy)
    End Function

    ''' <summary>Presses, moves and releases the left button with a tool, from one map position to another.</summary>
    Private Shared Sub Drag(main As ArcMap.MainForm, tool As ESRI.ArcGIS.SystemUI.ITool, x0 As Double, y0 As Double, x1 As Double, y1 As Double)
        Dim p0 = Pixel(main, x0, y0), p1 = Pixel(main, x1, y1)
        tool.OnMouseDown(1, 0, p0.X, p0.Y)
        tool.OnMouseMove(1, 0, p1.X, p1.Y)
        tool.OnMouseUp(1, 0, p1.X, p1.Y)
    End Sub

    ''' <summary>
    ''' Presses the left button on the map view and drags to another place, where it is released
    ''' while the tool follows the pointer (a rubber band follows what the view reports).
    ''' </summary>
    Private Shared Sub Track(main As ArcMap.MainForm, tool As ESRI.ArcGIS.SystemUI.ITool, x0 As Double, y0 As Double, x1 As Double, y1 As Double)
        Dim display = CType(CType(main.Map, IActiveView).ScreenDisplay, ScreenDisplay)
        Dim p0 = Pixel(main, x0, y0), p1 = Pixel(main, x1, y1)
        display.PointerPosition = p0 : display.PointerButtons = 1
        Dim release As New Timer() With {.Interval = 100}
        AddHandler release.Tick, Sub()
                                     release.Stop()
                                     display.PointerPosition = p1 : display.PointerButtons = 0
                                 End Sub
        release.Start()
        tool.OnMouseDown(1, 0, p0.X, p0.Y)
    End Sub

    ''' <summary>Runs an action while closing every message box it shows; returns how many there were.</summary>
    Private Shared Function Quietly(run As Action) As Integer
        Return Boxes(run).Count
    End Function

    ''' <summary>Closes the profile window (its clean-up question answered by closing it).</summary>
    Private Shared Sub CloseProfile()
        Dim f As frmETS_Profile = AppGlobals.ProfileForm
        If f IsNot Nothing AndAlso Not f.IsDisposed Then Quietly(Sub() f.Close())
        AppGlobals.ProfileForm = Nothing
    End Sub

    <Fact>
    Public Sub ComboFollowsTheMapsSurfaceLayers()
        Using main = Start(Ridge())
            Dim combo = AppGlobals.Session.cbSURFACEPROFILELAYER
            Assert.Equal({"ridge.asc"}, combo.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray())
            Assert.Equal("ridge.asc", AppGlobals.ProfileName)
            ' The start hosts the combo on its tool control bar.
            Assert.Contains(main.Controls.OfType(Of ToolStrip)().Single(Function(s) s.Name = "ToolControls").Items.OfType(Of ToolStripControlHost)(), Function(h) h.Control Is combo)
            main.Map.DeleteLayer(main.Map.Layer(0))
            Assert.Empty(combo.Items)
            Assert.Equal("", AppGlobals.ProfileName)
        End Using
    End Sub

    <Fact>
    Public Sub CrossSectionLineDrawnOnTheMapGivesTheSurfaceProfile()
        Using main = Start(Ridge())
            Dim tool = CType(main.CommandOf(GetType(ETS_DrawCrossSecLine)), ESRI.ArcGIS.SystemUI.ITool)
            main.Run(CType(tool, ESRI.ArcGIS.SystemUI.ICommand))
            Assert.Same(tool, main.CurrentTool)
            Try
                Track(main, tool, 15, 105, 195, 105)
                Dim f = AppGlobals.ProfileForm
                Assert.NotNull(f)
                Dim prof = CType(f.cControl.ColProfiles("ridge.asc"), Profile)
                ' Every 5 units along the line; the ridge column (100 to 110) stands 50 higher.
                Assert.Equal(CSng(f.pPolyline.Length), prof.MaxStationing, 1)
                Assert.InRange(prof.pointList.Count, 36, 38)
                Assert.Equal(100.0F, prof.pointList(0).Height)
                Assert.Equal(150.0F, prof.pointList.Single(Function(p) Math.Abs(p.Station - 90) < 3).Height)
                Assert.Equal({100.0, 150.0}, {prof.MinHeight, prof.MaxHeight})
                ' The line is drawn on the map, and the layer list shows the surface.
                Assert.Contains(CType(main.Map, Map).Elements, Function(el) TypeOf el Is ILineElement)
                Assert.Equal("ridge.asc", f.ProfileTree.Items(0).Text)
            Finally
                CloseProfile()
            End Try
        End Using
    End Sub

    ''' <summary>The visibility runs of the line-of-sight window: (description, first station, last station).</summary>
    Private Shared Function Runs(f As frmETS_Profile) As List(Of Tuple(Of String, Single, Single))
        Return f.cControl.visCollection.Cast(Of sVisibility)().Select(Function(v) Tuple.Create(v.Description, v.pList.First().X, v.pList.Last().X)).ToList()
    End Function

    ''' <summary>The line elements of the group the line of sight is drawn on the map as.</summary>
    Private Shared Function SightLines(main As ArcMap.MainForm) As List(Of IElement)
        Dim group = CType(main.Map, Map).Elements.OfType(Of GroupElementClass)().Single(Function(g) CType(g, IElementProperties).Name = StringTable.vj(100743))
        Return group.Elements.Cast(Of IElement)().ToList()
    End Function

    <Fact>
    Public Sub LineOfSightOverARidgeSeesUpToTheRidgeAndNotBeyond()
        Using main = Start(Ridge())
            Dim tool = CType(main.CommandOf(GetType(ETS_DrawVisLine)), ESRI.ArcGIS.SystemUI.ITool)
            main.Run(CType(tool, ESRI.ArcGIS.SystemUI.ICommand))
            Try
                Drag(main, tool, 15, 105, 195, 105)
                Dim f = AppGlobals.ProfileForm
                Assert.Equal(StringTable.GetString(46723), f.DisplayType)
                ' Seen from 1 unit above the ground up to the ridge top, hidden behind it.
                Dim r = Runs(f)
                Assert.Equal({"NFill", "Fill"}, r.Select(Function(x) x.Item1).ToArray())
                Assert.InRange(r(0).Item3, 90, 100)
                Assert.Equal(CSng(f.pPolyline.Length), r(1).Item3, 1)
                ' Both parts are drawn on the map along the line, with the observer and target marks.
                Dim lines = SightLines(main)
                Assert.Equal(2, lines.Count)
                Assert.Equal(15.0, CType(lines(0).Geometry, IPolyline).FromPoint.X, 0)
                Assert.InRange(CType(lines(1).Geometry, IPolyline).FromPoint.X, 100, 115)
                Assert.Equal(195.0, CType(lines(1).Geometry, IPolyline).ToPoint.X, 0)
                Dim names = CType(main.Map, Map).Elements.Select(Function(el) CType(el, IElementProperties).Name).ToList()
                Assert.Contains(StringTable.GetString(48215), names)
                Assert.Contains(StringTable.GetString(48256), names)
                ' A line starting off the surface is refused with a message and opens nothing.
                CloseProfile()
                Assert.Equal(1, Quietly(Sub() Drag(main, tool, -50, 105, 195, 105)))
                Assert.Null(AppGlobals.ProfileForm)
            Finally
                CloseProfile()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ObserverThenTargetGiveTheLineOfSight()
        Using main = Start(Ridge())
            Dim observer = CType(main.CommandOf(GetType(ETS_DrawVisObserver)), ESRI.ArcGIS.SystemUI.ITool)
            Dim target = CType(main.CommandOf(GetType(ETS_DrawVisTarget)), ESRI.ArcGIS.SystemUI.ITool)
            AppGlobals.StartPoint = Nothing : AppGlobals.EndPoint = Nothing
            Try
                main.Run(CType(observer, ESRI.ArcGIS.SystemUI.ICommand))
                Dim p = Pixel(main, 195, 55)
                observer.OnMouseDown(1, 0, p.X, p.Y)
                Assert.Null(AppGlobals.ProfileForm)
                main.Run(CType(target, ESRI.ArcGIS.SystemUI.ICommand))
                p = Pixel(main, 15, 55)
                target.OnMouseDown(1, 0, p.X, p.Y)
                Dim f = AppGlobals.ProfileForm
                Assert.Equal(StringTable.GetString(46723), f.DisplayType)
                Assert.Equal({"NFill", "Fill"}, Runs(f).Select(Function(x) x.Item1).ToArray())
                Assert.Equal(2, SightLines(main).Count)
                ' The observer moved to the target's side of the ridge sees all the way, in the same window.
                main.Run(CType(observer, ESRI.ArcGIS.SystemUI.ICommand))
                p = Pixel(main, 75, 55)
                observer.OnMouseDown(1, 0, p.X, p.Y)
                Assert.Same(f, AppGlobals.ProfileForm)
                Assert.Equal({"NFill"}, Runs(f).Select(Function(x) x.Item1).Distinct().ToArray())
                Assert.Single(SightLines(main))
            Finally
                CloseProfile()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ProfileGraphicFollowsTheChosenGraphic()
        Using main = Start(Ridge())
            Dim graphic As New LineElementClass()
            CType(graphic, IElement).Geometry = Line(15, 105, 195, 105)
            CType(main.Map, IGraphicsContainer).AddElement(graphic, 0)
            Dim tool = CType(main.CommandOf(GetType(ETS_ProfileGraphic)), ESRI.ArcGIS.SystemUI.ITool)
            Try
                main.Run(CType(tool, ESRI.ArcGIS.SystemUI.ICommand))
                Assert.Same(tool, main.CurrentTool)
                Dim p = Pixel(main, 105, 105)
                tool.OnMouseDown(1, 0, p.X, p.Y)
                Dim f = AppGlobals.ProfileForm
                Assert.Equal(StringTable.GetString(47629), f.DisplayType)
                Assert.Equal(150.0, CType(f.cControl.ColProfiles("ridge.asc"), Profile).MaxHeight)
                ' The chosen graphic moved off the ridge: the profile follows it.
                CType(graphic, IElement).Geometry = Line(15, 55, 95, 55)
                CType(main.Map, IGraphicsContainer).UpdateElement(graphic)
                Assert.Equal(80.0, f.pPolyline.Length, 3)
                Assert.Equal(100.0, CType(f.cControl.ColProfiles("ridge.asc"), Profile).MaxHeight)
                ' A click on no graphic changes nothing.
                p = Pixel(main, 105, 5)
                tool.OnMouseDown(1, 0, p.X, p.Y)
                Assert.Equal(80.0, f.pPolyline.Length, 3)
                ' The tool stays available after the first use.
                Assert.True(CType(tool, ESRI.ArcGIS.SystemUI.ICommand).Enabled)
            Finally
                CloseProfile()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ProfileFeatureStopsAtItsHiddenLayerTypeText()
        Shapes(m_dir, "road", False, {CType(Line(15, 105, 195, 105), IGeometry)}, "NAME", {"road"})
        Using main = Start(Ridge(), IO.Path.Combine(m_dir, "road.shp"))
            AppGlobals.Session.cbSURFACEPROFILELAYER.Text = "road.shp"
            ' The chosen layer's type is compared with a numbered text: the tool stays off.
            Dim cmd = main.CommandOf(GetType(ETS_ProfileFeature))
            Assert.False(cmd.Enabled)
            main.Run(cmd)
            Assert.Null(main.CurrentTool)
            Dim p = Pixel(main, 105, 105)
            CType(cmd, ESRI.ArcGIS.SystemUI.ITool).OnMouseDown(1, 0, p.X, p.Y)
            Assert.Null(AppGlobals.ProfileForm)
        End Using
    End Sub

    ''' <summary>Sends a mouse event to a control, as the window system does.</summary>
    Private Shared Sub Mouse(c As Control, kind As String, at As System.Drawing.Point, Optional delta As Integer = 0)
        Dim args As New MouseEventArgs(If(kind = "MouseWheel", MouseButtons.None, MouseButtons.Left), 1, at.X, at.Y, delta)
        GetType(Control).GetMethod("On" & kind, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {args})
    End Sub
    Private Shared Sub ChartDrag(c As Control, a As System.Drawing.Point, b As System.Drawing.Point)
        Mouse(c, "MouseDown", a) : Mouse(c, "MouseMove", b) : Mouse(c, "MouseUp", b)
    End Sub
    ''' <summary>The chart pixel of a station and height.</summary>
    Private Shared Function At(c As chartControl, station As Double, height As Double) As System.Drawing.Point
        Dim d = c.chartPane
        Return New System.Drawing.Point(CInt(d.scaleX * station + d.pxLeft + d.offsetX), CInt(-d.scaleY * height + d.pxTop + d.paneHeight + d.offsetY))
    End Function

    <Fact>
    Public Sub ChartToolsZoomPanMeasureIdentifyAndLabel()
        Using main = Start(Ridge())
            Try
                SurfaceLayerTools.ET_ShowLineProfile(Line(15, 105, 195, 105), StringTable.GetString(47629))
                Dim f = AppGlobals.ProfileForm
                Dim c = f.cControl
                Application.DoEvents()
                Dim fit As Double = c.chartPane.scaleX
                Dim mid = At(c, 90, 125)
                ' Zoom in and out by a click: the station under the pointer stays under it.
                f.ZoomInMenuItem.PerformClick()
                Mouse(c, "MouseDown", mid) : Mouse(c, "MouseUp", mid)
                Assert.Equal(2 * fit, c.chartPane.scaleX, 6)
                Assert.Equal(90.0, c.ChartPointAt(mid).X, 0)
                f.ZoomOutMenuItem.PerformClick()
                Mouse(c, "MouseDown", mid) : Mouse(c, "MouseUp", mid)
                Assert.Equal(fit, c.chartPane.scaleX, 6)
                ' A box dragged with zoom in fills the pane.
                f.ZoomInMenuItem.PerformClick()
                ChartDrag(c, At(c, 45, 140), At(c, 135, 110))
                Assert.Equal(2 * fit, c.chartPane.scaleX, 1)
                f.toolStripButtonZoomAll.PerformClick()
                Assert.Equal(fit, c.chartPane.scaleX, 6)
                ' Pan moves the chart with the pointer; the wheel zooms one step.
                f.PanMenuItem.PerformClick()
                ChartDrag(c, mid, New System.Drawing.Point(mid.X + 30, mid.Y))
                Assert.Equal(30.0F, c.chartPane.offsetX)
                Mouse(c, "MouseWheel", mid, 120)
                Assert.Equal(fit * 1.1, c.chartPane.scaleX, 4)
                f.toolStripButtonZoomAll.PerformClick()
                ' The zoom step keeps the middle of the pane in place.
                f.toolStripButtonZoomIn3x.PerformClick()
                Assert.Equal(90.0, c.ChartPointAt(mid).X, 0.2)
                f.toolStripButtonZoomAll.PerformClick()
                ' Measure: the distance along the line between two places of the chart.
                f.ToolsMenuMeasureItem.PerformClick()
                ChartDrag(c, At(c, 45, 100), At(c, 135, 100))
                Assert.Equal(90.0, Double.Parse(f.ScaleTextBox.Text), 0)
                ' Identify marks the place on the map.
                f.ToolsMenuIdentifyItem.PerformClick()
                Mouse(c, "MouseDown", mid) : Mouse(c, "MouseUp", mid)
                Dim mark = CType(main.Map, Map).Elements.Single(Function(el) CType(el, IElementProperties).Name = "Analysing Profile")
                Assert.Equal(105.0, CType(mark.Geometry, IPoint).X, 0)
                ' A call-out added at the ridge, then removed by a click on it.
                c.Tool = StringTable.GetString(45903)
                Mouse(c, "MouseDown", mid) : Mouse(c, "MouseUp", mid)
                Dim labels = CType(c.ColLabelPoints("ridge.asc"), List(Of profPoint))
                Assert.Equal(150.0F, labels.Single().Height)
                c.Tool = StringTable.GetString(45914)
                Dim onLabel = At(c, labels(0).Station, labels(0).Height)
                Mouse(c, "MouseDown", onLabel) : Mouse(c, "MouseUp", onLabel)
                Assert.Empty(labels)
                ' No call-out just before a gap in the surface, where no height can be had.
                Dem(m_dir, "gap.asc", 21, Function(col, r) If(col = 12, Double.NaN, 100.0))
                main.AddData(IO.Path.Combine(m_dir, "gap.asc"))
                CloseProfile()
                AppGlobals.Session.cbSURFACEPROFILELAYER.Text = "gap.asc"
                SurfaceLayerTools.ET_ShowLineProfile(Line(17, 105, 195, 105), StringTable.GetString(47629))
                c = AppGlobals.ProfileForm.cControl
                c.AddLabelPointsAt(102) : c.AddLabelPointsAt(105)
                Assert.False(c.ColLabelPoints.Contains("gap.asc"))
            Finally
                CloseProfile()
            End Try
        End Using
    End Sub

    ''' <summary>The root rows of the layer list, top first.</summary>
    Private Shared Function Rows(f As frmETS_Profile) As String()
        Return f.ProfileTree.Items.Cast(Of BrightIdeasSoftware.OLVListItem)().Where(Function(i) f.ProfileTree.GetParent(i.RowObject) Is Nothing).Select(Function(i) i.Text).ToArray()
    End Function
    Private Shared Function Row(f As frmETS_Profile, name As String) As BrightIdeasSoftware.OLVListItem
        Return f.ProfileTree.Items.Cast(Of BrightIdeasSoftware.OLVListItem)().First(Function(i) i.Text = name)
    End Function
    Private Shared Sub Invoke(c As Control, method As String, args As EventArgs)
        c.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {args})
    End Sub

    <Fact>
    Public Sub LayerListAddsSurfacesAndFeatureCrossingsAndIsReorderedChecksAndRemoves()
        Dem(m_dir, "tilt.asc", 21, Function(c, r) 100.0 + c)
        Shapes(m_dir, "lake", False, {CType(Square(50, 0, 80, 210), IGeometry)}, "NAME", {"lake"})
        Using main = Start(Ridge(), IO.Path.Combine(m_dir, "tilt.asc"), IO.Path.Combine(m_dir, "lake.shp"))
            AppGlobals.Session.cbSURFACEPROFILELAYER.Text = "ridge.asc"
            Try
                SurfaceLayerTools.ET_ShowLineProfile(Line(15, 105, 195, 105), StringTable.GetString(47629))
                Dim f = AppGlobals.ProfileForm
                ' Add Surface offers the surfaces not yet on the chart.
                WhenShown(Of frmETS_AddSurface)(Sub() f.tsbAddSurface.PerformClick(),
                    Sub(d)
                        Assert.Equal({"tilt.asc"}, d.cmbSurf.Items.Cast(Of String)().ToArray())
                        d.cmdOK.PerformClick()
                    End Sub)
                Assert.Equal(119.0, CType(f.cControl.ColProfiles("tilt.asc"), Profile).MaxHeight, 0)
                ' Add Layer: the polygons the line crosses, on the chosen surface.
                WhenShown(Of frmETS_AddLayer)(Sub() f.tsbAddLayer.PerformClick(),
                    Sub(d)
                        d.cmbLay.SelectedItem = "lake"
                        d.cmbSurface.SelectedItem = "ridge.asc"
                        d.FieldsListCombo.SelectedItem = "NAME"
                        d.AddWizard.cmdFinish.PerformClick()
                    End Sub)
                Dim lake = CType(f.cControl.ColProfiles("lake"), pInter)
                Assert.Equal("lake", lake.pointList.Single().Description)
                Assert.Equal({35.0F, 65.0F}, {lake.pointList(0).startStation, lake.pointList(0).endStation})
                Assert.Equal({"lake", "tilt.asc", "ridge.asc"}, Rows(f))
                ' The check box hides a layer on the chart.
                Dim box = Row(f, "tilt.asc").Bounds
                Invoke(f.ProfileTree, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, box.X + 8, box.Y + box.Height \ 2, 0))
                Assert.False(CType(f.cControl.ColSymbology("tilt.asc"), profileSymbology).visible)
                ' Right click on a row, Remove.
                Row(f, "tilt.asc").Selected = True
                Invoke(f.ProfileTree, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, box.X + 40, box.Y + 2, 0))
                f.miRemoveProfile.PerformClick()
                Assert.Equal({"lake", "ridge.asc"}, Rows(f))
                Assert.False(f.cControl.ColProfiles.Contains("tilt.asc"))
                ' A row dragged above another moves there, and the chart draws in the new order.
                Dim target = Row(f, "lake").Bounds
                Dim data As New DataObject("BrightIdeasSoftware.ModelObjects", New ArrayList({Row(f, "ridge.asc").RowObject}))
                Dim screen = f.ProfileTree.PointToScreen(New System.Drawing.Point(target.X + 20, target.Y + 2))
                Invoke(f.ProfileTree, "OnDragDrop", New DragEventArgs(data, 0, screen.X, screen.Y, DragDropEffects.Move, DragDropEffects.Move))
                Assert.Equal({"ridge.asc", "lake"}, Rows(f))
                Assert.Equal({"ridge.asc", "lake"}, f.cControl.colNames.Select(Function(l) l.pName).ToArray())
                ' New data on the map keeps the profiles; a layer taken off the map leaves the chart.
                main.AddData(IO.Path.Combine(m_dir, "tilt.asc"))
                Assert.Equal({"ridge.asc", "lake"}, Rows(f))
                Dim layers = Enumerable.Range(0, main.Map.LayerCount).Select(Function(i) main.Map.Layer(i)).ToList()
                main.Map.DeleteLayer(layers.First(Function(l) l.Name = "lake"))
                Assert.Equal({"ridge.asc"}, Rows(f))
                ' A layer renamed in the table of contents is renamed in the window.
                layers.First(Function(l) l.Name = "ridge.asc").Name = "ridge"
                main.Document.UpdateContents()
                Assert.Equal({"ridge"}, Rows(f))
                Assert.True(f.cControl.ColProfiles.Contains("ridge"))
                ' Symbology of a surface, from the row's menu.
                Row(f, "ridge").Selected = True
                WhenShown(Of frmETS_ProfileOptions)(Sub() f.miSymbol.PerformClick(),
                    Sub(d)
                        Assert.Equal("ridge", d.txtName.Text)
                        d.nudLineWidth.Value = 3
                        d.cmdOK.PerformClick()
                    End Sub)
                Assert.Equal(3.0F, CType(f.cControl.ColSymbology("ridge"), profileSymbology).line.width)
            Finally
                CloseProfile()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SampleDistanceAndLineOfSightOptionsRecompute()
        Using main = Start(Ridge())
            Try
                SurfaceLayerTools.ET_ShowLineProfile(Line(15, 105, 195, 105), StringTable.GetString(47629))
                Dim f = AppGlobals.ProfileForm
                WhenShown(Of frmETS_SampleDistance)(Sub() f.cmdSampleDistance.PerformClick(),
                    Sub(d)
                        Assert.Equal("180.00", d.txtPline.Text)
                        d.txtSampleDistance.Text = "10"
                        Assert.Equal("19", d.txtTotNodes.Text)
                        d.cmdOK.PerformClick()
                    End Sub)
                Assert.Equal(19, CType(f.cControl.ColProfiles("ridge.asc"), Profile).pointList.Count)
                ' A distance of 0 is refused.
                WhenShown(Of frmETS_SampleDistance)(Sub() f.cmdSampleDistance.PerformClick(),
                    Sub(d)
                        d.txtSampleDistance.Text = "0"
                        d.cmdOK.PerformClick()
                        Assert.Equal(1, MessagesSeen)
                        Assert.True(d.Visible)
                    End Sub)
                Assert.Equal(10.0, My.Settings.SampleDistance)
                CloseProfile()

                ' An observer and targets 60 units above the ground see over the ridge.
                SurfaceLayerTools.ET_ShowLineProfile(Line(15, 105, 195, 105), StringTable.GetString(46723))
                f = AppGlobals.ProfileForm
                Assert.Contains("Fill", Runs(f).Select(Function(x) x.Item1))
                Try
                    WhenShown(Of frmETS_LosOptions)(Sub() f.cmdLosOptions.PerformClick(),
                        Sub(d)
                            d.txtObserverOffset.Text = "60"
                            d.txtTargetOffset.Text = "60"
                            d.cmdOK.PerformClick()
                        End Sub)
                    Assert.Equal({"NFill"}, Runs(f).Select(Function(x) x.Item1).Distinct().ToArray())
                    ' A rotation step of 0 is refused and nothing changes.
                    WhenShown(Of frmETS_LosOptions)(Sub() f.cmdLosOptions.PerformClick(),
                        Sub(d)
                            d.txtRotationAngle.Text = "0"
                            d.cmdOK.PerformClick()
                            Assert.Equal(1, MessagesSeen)
                        End Sub)
                    Assert.Equal(60.0, My.Settings.VisObserverOffset)
                Finally
                    ' OK stored the settings; the stored ones go back to what they were.
                    My.Settings.VisObserverOffset = 1
                    My.Settings.VisTargetOffset = 0
                    My.Settings.Save()
                End Try
            Finally
                CloseProfile()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TinAndPolygonZTinSurfacesGiveProfilesToo()
        ' Both surfaces are the plane z = 100 + x over the square 0..200.
        Dim tin As String = IO.Path.Combine(m_dir, "plane")
        IO.Directory.CreateDirectory(tin)
        IO.File.WriteAllLines(IO.Path.Combine(tin, "tin.txt"), {"NODES 4", "0 0 100", "200 0 300", "200 200 300", "0 200 100", "TRIANGLES 2", "0 1 2", "0 2 3"})
        Dim corners = {Pt(0, 0, 100), Pt(200, 0, 300), Pt(200, 200, 300), Pt(0, 200, 100)}
        Dim triangles = {New Integer() {0, 1, 2}, New Integer() {0, 2, 3}}.Select(Function(t)
                                                                                   Dim ring As New Polygon() With {.ZAware = True}
                                                                                   For Each k In {t(0), t(1), t(2), t(0)}
                                                                                       ring.AddPoint(corners(k))
                                                                                   Next
                                                                                   Return CType(ring, IGeometry)
                                                                               End Function).ToArray()
        Shapes(m_dir, "tri", True, triangles, "T", {1, 2})
        Using main = Start(tin, IO.Path.Combine(m_dir, "tri.shp"))
            Dim combo = AppGlobals.Session.cbSURFACEPROFILELAYER
            Assert.Equal({"plane", "tri"}, combo.Items.Cast(Of Object)().Select(Function(o) o.ToString()).OrderBy(Function(n) n).ToArray())
            Dim tool = CType(main.CommandOf(GetType(ETS_DrawCrossSecLine)), ESRI.ArcGIS.SystemUI.ITool)
            For Each surface As String In {"plane", "tri"}
                combo.Text = surface
                main.Run(CType(tool, ESRI.ArcGIS.SystemUI.ICommand))
                Try
                    Track(main, tool, 20, 100, 180, 100)
                    Dim prof = CType(AppGlobals.ProfileForm.cControl.ColProfiles(surface), Profile)
                    Dim x0 As Double = AppGlobals.ProfileForm.pPolyline.FromPoint.X
                    Assert.Equal(100 + x0, prof.pointList.First().Height, 2)
                    Assert.Equal(100 + x0 + prof.MaxStationing, prof.pointList.Last().Height, 2)
                Finally
                    CloseProfile()
                End Try
            Next
        End Using
    End Sub
End Class
