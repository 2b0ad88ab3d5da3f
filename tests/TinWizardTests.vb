Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports FenlaNia
Imports SurfaceTools

''' <summary>
''' The TIN and 3D feature wizards, behind the licence gate, on a map holding the test's data. Every
''' wizard takes its output from the output prompt (ETHelperFunctions.PromptForFeatureClass,
''' PromptForTinWorkspace or ET_CreateTextFile), which stops at hidden texts (the workspace kind,
''' the factory's ProgId, the separator and the extension are numbered texts), so no output is ever
''' set and Finish stays off (frmETS_Visibility's first page has it on from the start: see the last
''' test). Three wizards stop sooner, at their layer list, whose layer type is a hidden text:
''' frmTinVolume, frmMultipatchToFromPolygon and frmMultiplyOffsetZs. Each test opens its wizard on
''' the map, makes the page's choices as far as the wizard goes, then calls behind the gate what
''' Finish calls next with the arguments it would pass (read from the page), adds the result to the
''' map as Finish does, shows the result box and checks the output.
''' </summary>
Public Class TinWizardTests
    Private ReadOnly m_dir As String = NewFolder()

    ''' <summary>The start with a map holding the data given (TIN folders, shapefiles) from the test's folder; a file that fails is reported on stdout.</summary>
    Private Function MapWith(ParamArray names() As String) As ArcMap.MainForm
        Dim main As New ArcMap.MainForm()
        For Each n In names
            main.AddData(Out(n), True)
        Next
        Return main
    End Function
    Private Function Out(name As String) As String
        Return IO.Path.Combine(m_dir, name)
    End Function

    ''' <summary>
    ''' The pyramid over 0..40 x 0..40, apex (20, 20) at 10, base at 0, as an Esri TIN of its five
    ''' points in m_dir\name: four faces of slope 0.5, a volume of 16000 / 3 above its base.
    ''' </summary>
    Private Sub EsriPyramid(name As String)
        EsriTin(m_dir, name, 0, 0, 0, 40, 0, 0, 40, 40, 0, 0, 40, 0, 20, 20, 10)
    End Sub
    ''' <summary>The plane z = x / 4 over 0..40 x 0..40 as an Esri TIN in m_dir\name.</summary>
    Private Sub EsriRamp(name As String)
        EsriTin(m_dir, name, 0, 0, 0, 40, 0, 10, 40, 40, 10, 0, 40, 0, 20, 20, 5)
    End Sub
    ''' <summary>
    ''' The same pyramid as a PolygonZ TIN, m_dir\name.shp, one face per feature, with the fields that
    ''' make it one for the layer lists (ELEV, FORMLINE).
    ''' </summary>
    Private Function PolygonZPyramid(name As String) As IFeatureClass
        Dim corners = {Pt(0, 0, 0), Pt(40, 0, 0), Pt(40, 40, 0), Pt(0, 40, 0)}
        Dim faces As New List(Of IGeometry)
        For k As Integer = 0 To 3
            Dim p As New Polygon() With {.ZAware = True}
            For Each v In {corners(k), corners((k + 1) Mod 4), Pt(20, 20, 10), corners(k)}
                p.AddPoint(v)
            Next
            faces.Add(p)
        Next
        Return Shapes(m_dir, name, True, faces.ToArray(), "ELEV", {0.0, 0.0, 0.0, 0.0}, "FORMLINE", {0, 0, 0, 0})
    End Function
    ''' <summary>A number field of each row.</summary>
    Private Shared Function Values(rows As List(Of IFeature), field As String) As Double()
        Return rows.Select(Function(r) Math.Round(CDbl(r.Value(r.Fields.FindField(field))), 4)).ToArray()
    End Function
    Private Shared Sub Pick(combo As ComboBox, item As String)
        combo.SelectedIndex = combo.Items.IndexOf(item)
        Assert.Equal(item, combo.Text)
    End Sub
    Private Shared Function Items(combo As ComboBox) As String()
        Return combo.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
    End Function

    ''' <summary>Creates a wizard on the map: its lists fill with no message and it shows.</summary>
    Private Shared Function Opened(Of T As Form)(create As Func(Of T)) As T
        Dim wizard As T = Nothing
        Assert.Empty(Boxes(Sub() wizard = create()))
        Assert.False(wizard.IsDisposed)
        wizard.Show()
        Return wizard
    End Function
    ''' <summary>Creates a wizard on the map: its layer list is empty, it says so (caption given) and closes.</summary>
    Private Shared Sub StopsAtItsLayerList(Of T As Form)(create As Func(Of T), caption As String)
        Dim wizard As T = Nothing
        Assert.Equal({caption}, Boxes(Sub() wizard = create()).ToArray())
        Assert.True(wizard.IsDisposed)
    End Sub
    ''' <summary>The page is filled but its output is empty (only the output prompt sets it): Finish is off.</summary>
    Private Shared Sub WaitsForItsOutput(wizard As ETwizard.Wizard, output As TextBox)
        Assert.Equal("", output.Text)
        Assert.False(wizard.cmdFinish.Enabled)
    End Sub

    ''' <summary>
    ''' What Finish does after its checks, behind the licence gate: the computing (compute gives the
    ''' new feature class, TIN or True; Nothing or False for none), the result added to the map (by
    ''' add, else as a feature layer), and the result box (title given) showing okText or failText
    ''' through the message box the wizard writes to (box). Returns the text the box showed.
    ''' </summary>
    Private Shared Function Finish(main As ArcMap.MainForm, title As String, compute As Func(Of Object), box As Func(Of ProgressForm, TextBox),
                                   okText As String, failText As Func(Of String), Optional add As Action(Of Object) = Nothing) As String
        ' The engine the wizard's constructor makes (some make it only once their list is filled).
        If AppGlobals.CoreEngine Is Nothing Then AppGlobals.CoreEngine = New ETS40_92.ETS_CoreClass()
        RegistryHelper._valueTypes(5) = 14
        Try
            Assert.Equal(28, 2 * RegistryHelper._valueTypes(5) + RegistryHelper._valueTypes(2) + RegistryHelper._valueTypes(9) + 2 * RegistryHelper._valueTypes(8))
            Dim result As Object = compute()
            Dim progress As New ProgressForm With {.Text = title}
            If result IsNot Nothing AndAlso Not Equals(result, False) Then
                If add Is Nothing Then LayerFunctions.ET_AddLayerToMap(CType(result, IFeatureClass), main.Map) Else add(result)
                box(progress).Text = okText
            Else
                box(progress).Text = failText()
            End If
            Dim shown As String = Nothing
            WhenShown(Of ProgressForm)(Sub() progress.ShowDialog(), Sub(f) shown = f.txtMsg.Text)
            Return shown
        Finally
            RegistryHelper._valueTypes(5) = 0
        End Try
    End Function

    Private Shared Function FC(layerName As String) As IFeatureClass
        Return LayerFunctions.ET_getLayer(layerName).FeatureClass
    End Function
    Private Shared Function EsriTinOf(layerName As String) As ITin
        Return CType(LayerFunctions.ET_GetTinLayer(layerName).Dataset, ITin)
    End Function

    <Fact>
    Public Sub VisibilityTellsWhichTargetsTheObserverSees()
        EsriPyramid("pyr")
        Shapes(m_dir, "obs", False, {CType(Pt(2, 20), IGeometry)}, "OFFSET", {1.0})
        Shapes(m_dir, "tgt", False, {CType(Pt(38, 20), IGeometry), Pt(2, 30)}, "OFFSET", {1.0, 1.0})
        Using main = MapWith("pyr", "obs.shp", "tgt.shp"), wizard = Opened(Function() New frmETS_Visibility())
            ' Point layers for the observers, the Esri TIN (and PolygonZ TINs) for the surface.
            Assert.Equal({"obs", "tgt"}, Items(wizard.cmbLay).OrderBy(Function(s) s).ToArray())
            Assert.Equal({"pyr"}, Items(wizard.cmbTINLay))
            Pick(wizard.cmbLay, "obs")
            ' The targets are the other point layers; each layer's numeric fields are its offsets.
            Assert.Equal({"tgt"}, Items(wizard.cmbLay1))
            Pick(wizard.cmbLay1, "tgt")
            Pick(wizard.cmbObserverOffset, "OFFSET")
            Pick(wizard.cmbTargetOffset, "OFFSET")
            Pick(wizard.cmbTINLay, "pyr")
            ' No output: Next (to the options page) stays off. (Finish is on from the start on this page.)
            Assert.Equal("", wizard.txtResult.Text)
            Assert.False(wizard.WizardControl.cmdNext.Enabled)
            ' Finish: the Esri TIN branch, no curvature (the second page's defaults).
            Assert.Equal(ET.ET_ESRI_TIN, LayerFunctions.ET_SurfaceLayerType(wizard.cmbTINLay.Text))
            Assert.False(wizard.CurvCheckBox.Checked)
            Dim msg As String = ""
            Dim shown = Finish(main, wizard.Text, Function() AppGlobals.CoreEngine.VisibilityEsriTin(EsriTinOf("pyr"), FC("obs"), FC("tgt"), Out("sight.shp"),
                                   wizard.cmbObserverOffset.Text, wizard.cmbTargetOffset.Text, False, 0, 1, msg), Function(f) f.StatusLabel, ET.ET_STR_ENDED, Function() msg)
            Assert.Equal(ET.ET_STR_ENDED, shown)
            Assert.Equal("sight", main.Map.Layer(0).Name)
            ' The apex hides the far side; along the foot of the pyramid the target is seen.
            Dim sight = Rows(FC("sight"), msg)
            Assert.Equal({0.0, 1.0}, Values(sight, "TARGET_FID"))
            Assert.Equal({0.0, 1.0}, Values(sight, StringTable.GetString(44577)))
        End Using
    End Sub

    <Fact>
    Public Sub VolumeForPolygonsMeasuresTheSurfaceUnderEachPolygon()
        PolygonZPyramid("pz")
        Shapes(m_dir, "lot", False, {CType(Square(0, 0, 20, 20), IGeometry)}, "LEVEL", {2.0})
        Using main = MapWith("pz.shp", "lot.shp"), wizard = Opened(Function() New frmETS_VolumeForPolygons("cmdVolUnder"))
            Assert.Equal(My.Resources._14, wizard.Text)
            ' Polygon layers for the polygons (the PolygonZ TIN is one too); the TINs for the surface.
            Assert.Contains("lot", Items(wizard.cmbLay))
            Assert.Equal({"pz"}, Items(wizard.cmbTINLay))
            Pick(wizard.cmbLay, "lot")
            Assert.Equal({"LEVEL"}, Items(wizard.cmbLevelFields))
            Pick(wizard.cmbTINLay, "pz")
            wizard.LevelTextBox.Text = "0"
            WaitsForItsOutput(wizard.WizardControl, wizard.txtResult)
            ' Finish: the PolygonZ TIN branch, the level typed and no level field.
            Assert.Equal(LayerType.lay_ETTIN, LayerFunctions.ET_SurfaceLayerType(wizard.cmbTINLay.Text))
            Dim msg As String = ""
            Dim shown = Finish(main, wizard.Text, Function() AppGlobals.CoreEngine.VolumeOfPolygonsETTin(FC("lot"), FC("pz"), Out("vol.shp"), CDbl(wizard.LevelTextBox.Text), "", msg),
                               Function(f) f.lblMessage, My.Resources._42, Function() msg)
            Assert.Equal(My.Resources._42, shown)
            ' A quarter of the pyramid: a quarter of its volume and of its surface.
            Dim vol = Rows(FC("vol"), msg)
            Assert.Equal({0.0, 400.0, Math.Round(400 * Math.Sqrt(1.25), 4), Math.Round(16000 / 12, 4), 0.0},
                         {"LEVEL", "AREA2D", "AREA3D", "VOLABOVE", "VOLBELOW"}.Select(Function(f) Values(vol, f)(0)).ToArray())
            Assert.Equal("vol", main.Map.Layer(0).Name)
        End Using
    End Sub

    <Fact>
    Public Sub FeaturesTo3DDrapesALineOnTheTin()
        EsriRamp("ramp")
        Shapes(m_dir, "road", False, {CType(Line(4, 10, 36, 10), IGeometry)}, "ID", {1})
        Using main = MapWith("ramp", "road.shp"), wizard = Opened(Function() New frmFeaturesTo3D())
            Assert.Equal({"road"}, Items(wizard.cmbLay))
            Assert.Equal({"ramp"}, Items(wizard.cmbTINLay))
            Pick(wizard.cmbLay, "road")
            Pick(wizard.cmbTINLay, "ramp")
            ' A TIN needs no sampling distance.
            Assert.False(wizard._txtSample.Visible)
            WaitsForItsOutput(wizard.Wizard1, wizard.txtResult)
            Assert.Equal(cTINLayer, LayerFunctions.ET_SurfaceLayerType(wizard.cmbTINLay.Text))
            Dim msg As String = ""
            Dim shown = Finish(main, wizard.Text, Function() AppGlobals.CoreEngine.FeaturesTo3DEsriTin(FC("road"), EsriTinOf("ramp"), Out("road3d.shp"), wizard._chkVertices.Checked, msg),
                               Function(f) f.labDescription, ETTextCompleted, Function() msg)
            Assert.Equal(ETTextCompleted, shown)
            ' Every vertex on the plane z = x / 4, the line's ends and where it crosses the TIN's edges.
            Dim v = Xyz(Rows(FC("road3d"), msg)(0).Shape)
            Assert.Equal({4.0, 10, 1}, v.Take(3).ToArray())
            Assert.Equal({36.0, 10, 9}, v.Skip(v.Length - 3).ToArray())
            Assert.All(Enumerable.Range(0, v.Length \ 3), Sub(i) Assert.Equal(v(3 * i) / 4, v(3 * i + 2), 9))
        End Using
    End Sub

    <Fact>
    Public Sub MultipatchFromPolygonsStopsAtItsLayerType()
        EsriRamp("ramp")
        Shapes(m_dir, "roof", False, {CType(Square(10, 10, 30, 30), IGeometry)}, "NAME", {"a"})
        Using main = MapWith("ramp", "roof.shp")
            ' The polygon list's layer type is a hidden text that ET_GetProjectedFL does not know.
            StopsAtItsLayerList(Function() New frmMultipatchToFromPolygon(StringTable.GetString(115919)), StringTable.GetString(208))
            ' Finish would stop again: it compares the surface type with hidden texts.
            Assert.NotEqual(StringTable.GetString(49491), LayerFunctions.ET_SurfaceLayerType("ramp"))
            Dim msg As String = ""
            Dim shown = Finish(main, StringTable.GetString(130428), Function() AppGlobals.CoreEngine.PolygonToMultipatchEsriTin(FC("roof"), EsriTinOf("ramp"), Out("mp.shp"), msg),
                               Function(f) f.labMessage, StringTable.GetString(87972), Function() msg)
            Assert.Equal(StringTable.GetString(87972), shown)
            Dim row = Rows(FC("mp"), msg)(0)
            Assert.Equal(esriGeometryType.esriGeometryMultiPatch, row.Shape.GeometryType)
            Assert.Equal("a", CStr(row.Value(row.Fields.FindField("NAME"))))
            Assert.Equal("mp", main.Map.Layer(0).Name)
        End Using
    End Sub

    <Fact>
    Public Sub OffsetZStopsAtItsLayerType()
        Shapes(m_dir, "pipe", True, {LineZ(0, 0, 1, 10, 0, 3)}, "ID", {1})
        Using main = MapWith("pipe.shp")
            ' The Z-aware list's layer type is a hidden text that ET_GetZMFeatureLayers does not know.
            StopsAtItsLayerList(Function() New frmMultiplyOffsetZs(ET_Text(117144)), ET_Text(208))
            Dim msg As String = ""
            Dim shown = Finish(main, ET_Text(16688), Function() AppGlobals.CoreEngine.OffsetZ(FC("pipe"), Out("raised.shp"), 2.5, msg),
                               Function(f) f.StatusLabel, ET_Text(87972), Function() msg)
            Assert.Equal(ET_Text(87972), shown)
            Assert.Equal({0.0, 0, 3.5, 10, 0, 5.5}, Xyz(Rows(FC("raised"), msg)(0).Shape))
        End Using
    End Sub

    <Fact>
    Public Sub PolygonZToEsriTinRebuildsTheTriangles()
        PolygonZPyramid("pz")
        Using main = MapWith("pz.shp"), wizard = Opened(Function() New frmPolygonZToESRITINWizard())
            Assert.Equal({"pz"}, Items(wizard.cmbLay))
            Pick(wizard.cmbLay, "pz")
            Assert.True(wizard.txtResult.Visible)
            WaitsForItsOutput(wizard.MainWizard, wizard.txtResult)
            ' Finish builds the TIN at the workspace the prompt gives (the TIN's own folder) and adds it by its name.
            Dim shown = Finish(main, wizard.Text, Function() PathSettings.CreateTinFromPolygonZ(FC("pz"), Out("esri"), String.Empty),
                               Function(f) f.lblFinish, m_SUCCESS_COMPLETED, Function() m_COMPLETED_NOOUTPUT,
                               Sub(t)
                                   Dim layer As ITinLayer = New TinLayerClass()
                                   layer.Dataset = t
                                   CType(layer, ILayer).Name = "esri"
                                   main.Map.AddLayer(CType(layer, ILayer))
                               End Sub)
            Assert.Equal(m_SUCCESS_COMPLETED, shown)
            ' The new TIN: the pyramid's five nodes, its apex at 10.
            Dim tin As ITin = EsriTinOf("esri")
            Assert.Equal(5, CType(tin, ITinAdvanced).NodeCount)
            Assert.Equal(10.0, CType(tin, ISurface).GetElevation(Pt(20, 20)), 9)
        End Using
    End Sub

    <Fact>
    Public Sub TinToEdgesWritesTheEdgesAndTheNodes()
        PolygonZPyramid("pz")
        Using main = MapWith("pz.shp"), wizard = Opened(Function() New frmTIN2EdgesNodes("T2e"))
            Assert.Equal({"pz"}, Items(wizard.cmbLay))
            ' The output types, edges first and chosen.
            Assert.Equal({Message(455), Message(462), Message(477), Message(486)}, Items(wizard.TypeCombo))
            Assert.Equal(Message(455), wizard.TypeCombo.Text)
            Pick(wizard.cmbLay, "pz")
            Pick(wizard.TypeCombo, Message(477))
            wizard.ZCheck.Checked = True
            WaitsForItsOutput(wizard.SurfaceWizard, wizard.txtResult)
            ' Finish: the PolygonZ TIN branch, the type and the 3D box as chosen.
            Assert.Equal("TINNODE", LayerFunctions.ET_SurfaceLayerType(wizard.cmbLay.Text))
            Dim msg As String = ""
            Dim shown = Finish(main, wizard.Text, Function() PathSettings.ET_Surface2EdgesNodes(FC("pz"), Out("edges.shp"), wizard.ZCheck.Checked, wizard.TypeCombo.Text, msg),
                               Function(f) f.richResult, Message(1532), Function() msg)
            Assert.Equal(Message(1532), shown)
            ' Four faces: eight edges (four to the apex), and the five nodes beside them.
            Dim edges = Rows(FC("edges"), msg)
            Assert.Equal(8, edges.Count)
            Assert.Equal(4, edges.Where(Function(e) Xyz(e.Shape).Contains(10.0)).Count())
            Assert.Equal(5, Rows(FeatureClass.Open(Out("edges_nodes.shp")), msg).Count)
            Assert.Equal("edges", main.Map.Layer(0).Name)
        End Using
    End Sub

    <Fact>
    Public Sub TinVolumeStopsAtItsLayerType()
        EsriPyramid("pyr")
        Using main = MapWith("pyr")
            ' The surface list's layer type is a hidden text that ET_GfenlaNiaLayers does not know.
            StopsAtItsLayerList(Function() New frmTinVolume(), ET_GetTipText(208))
            ' Finish: the Esri TIN branch (the surface type the list function gives), the level typed.
            Assert.Equal("TIN", LayerFunctions.ET_SurfaceLayerType("pyr"))
            Dim minZ, maxZ, volume, area As Double, msg As String = ""
            Dim shown = Finish(main, ET_GetTipText(156860), Function() AppGlobals.CoreEngine.VolumeOfEsriTin(EsriTinOf("pyr"), 0, minZ, maxZ, volume, area, msg),
                               Function(f) f.statuslbl, "Calculation Successful.", Function() msg, Sub(r) Assert.Equal(True, r))
            Assert.Equal("Calculation Successful.", shown)
            Assert.Equal({0, 10, Math.Round(16000 / 3, 6), Math.Round(1600 * Math.Sqrt(1.25), 6)}, {minZ, maxZ, volume, area}.Select(Function(x) Math.Round(x, 6)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub BuildTinTriangulatesThePointsAtTheirHeights()
        Shapes(m_dir, "spots", False, {CType(Pt(0, 0), IGeometry), Pt(40, 0), Pt(40, 40), Pt(0, 40), Pt(20, 20)}, "NAME", {"a", "b", "c", "d", "e"}, "HEIGHT", {0.0, 0.0, 0.0, 0.0, 10.0})
        ' Every layer is in a projected (or no) coordinate system: the wizard opens with no warning.
        Using main = MapWith("spots.shp"), wizard = Opened(Function() New frmBuildTINWizard_Old())
            Assert.False(wizard.WizardControl.cmdFinish.Enabled)
            Assert.Equal({"spots"}, Items(wizard.cmbLay))
            Pick(wizard.cmbLay, "spots")
            ' The numeric fields are the heights offered.
            Assert.Equal({"HEIGHT"}, Items(wizard.cmbZ).Where(Function(s) s <> "FID").ToArray())
            Pick(wizard.cmbZ, "HEIGHT")
            WaitsForItsOutput(wizard.WizardControl, wizard.txtResult)
            Dim msg As String = ""
            Dim shown = Finish(main, wizard.Text, Function() AppGlobals.CoreEngine.BuildETTin(FC("spots"), Out("ettin.shp"), wizard.cmbZ.Text, msg),
                               Function(f) f.txtMsg, modETPF.ETPF_WizardIDs.id_252, Function() msg)
            Assert.Equal(modETPF.ETPF_WizardIDs.id_252, shown)
            ' The pyramid's four faces, each with the apex at 10 and carrying a point's name.
            Dim faces = Rows(FC("ettin"), msg)
            Assert.Equal(4, faces.Count)
            Assert.All(faces, Sub(f) Assert.Contains(10.0, Xyz(f.Shape)))
            ' Built as a PolygonZ TIN, it is not yet one for the surface lists (no ELEV, FORMLINE).
            Assert.Equal("NOSURFACE", LayerFunctions.ET_SurfaceLayerType("ettin"))
        End Using
    End Sub

    <Fact>
    Public Sub TinWizardsSayWhenTheMapHoldsNoSurface()
        Shapes(m_dir, "lot", False, {CType(Square(0, 0, 20, 20), IGeometry)}, "ID", {1})
        Using main = MapWith("lot.shp")
            StopsAtItsLayerList(Function() New frmPolygonZToESRITINWizard(), m_AppNameTXT)
            StopsAtItsLayerList(Function() New frmTIN2EdgesNodes("T2p"), Project2)
            StopsAtItsLayerList(Function() New frmFeaturesTo3D(), RequiredFieldsMissing)
            ' The polygon list is filled; the surface list is empty.
            StopsAtItsLayerList(Function() New frmETS_VolumeForPolygons("cmdCutFill"), g_sCaption)
        End Using
    End Sub

    <Fact>
    Public Sub VisibilityFinishedOnItsFirstPageHasNoOutputToWrite()
        EsriPyramid("pyr")
        Shapes(m_dir, "obs", False, {CType(Pt(2, 20), IGeometry)}, "OFFSET", {1.0})
        Shapes(m_dir, "tgt", False, {CType(Pt(38, 20), IGeometry)}, "OFFSET", {1.0})
        Using main = MapWith("pyr", "obs.shp", "tgt.shp"), wizard = Opened(Function() New frmETS_Visibility())
            Pick(wizard.cmbLay, "obs")
            Pick(wizard.cmbLay1, "tgt")
            Pick(wizard.cmbTINLay, "pyr")
            ' The same list function's line filter takes none of the point layers.
            Assert.Equal(0, LayerFunctions.ET_GetProjectedFL("ET_Lines", False).Count)
            ' Finish is on from the start on the first page: behind the gate it runs to the core,
            ' which has no output to write; the box says why and nothing joins the map.
            Assert.True(wizard.WizardControl.cmdFinish.Enabled)
            Dim shown As String = Nothing
            RegistryHelper._valueTypes(5) = 14
            Try
                WhenShown(Of ProgressForm)(Sub() wizard.WizardControl.cmdFinish.PerformClick(), Sub(f) shown = f.txtMsg.Text)
            Finally
                RegistryHelper._valueTypes(5) = 0
            End Try
            Assert.Contains("could not be created", shown)
            Assert.True(wizard.IsDisposed)
            Assert.Equal(3, main.Map.LayerCount)
        End Using
    End Sub
End Class
