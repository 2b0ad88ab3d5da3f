Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports FenlaNia

Public Class ToolboxTests
    Private Shared Function ToolboxMenu(main As ArcMap.MainForm) As ToolStripMenuItem
        Return main.MainMenuStrip.Items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text = "Toolbox")
    End Function

    <Fact>
    Public Sub ToolboxListsEveryToolOfTheFactory()
        Using main As New ArcMap.MainForm()
            Dim expected = GetType(ETS_GPRasterSlope).Assembly.GetTypes().Where(Function(t) t.Name.StartsWith("ETS_GP") AndAlso GetType(IGPFunction).IsAssignableFrom(t)).Select(Function(t) t.Name).OrderBy(Function(n) n).ToList()
            Dim items = ToolboxMenu(main).DropDownItems.OfType(Of ToolStripMenuItem)().ToList()
            Assert.Equal(expected, items.Where(Function(i) i.Text <> "Command Line...").Select(Function(i) i.Name).OrderBy(Function(n) n).ToList())
            ' Each tool is found again by its function name.
            Assert.Equal(expected.Count, main.Toolbox.Tools.Select(Function(t) t.Name).Distinct().Count())
            Assert.IsType(Of ETS_GPRasterSlope)(main.Toolbox.Find(CType(New ETS_GPRasterSlope(), IGPFunction).Name))
        End Using
    End Sub

    <Fact>
    Public Sub CommandLineRunStopsAtTheLicence()
        Dim name As String = CType(New ETS_GPRasterSlope(), IGPFunction).Name
        Using main As New ArcMap.MainForm()
            main.AddData(TestData.Grid())
            Dim messages As New GPMessages()
            Assert.False(main.Toolbox.RunCommandLine(name & " fenlania_test_dem.asc """ & IO.Path.GetTempPath() & "slope out.asc"" #", messages))
            Assert.Equal({"ERROR " & name & ": the tool is not licensed."}, ArcMap.Toolbox.Lines(messages))
            ' The command line window runs the same way.
            WhenShown(Of ArcMap.CommandLineForm)(Sub() ToolboxMenu(main).DropDownItems.OfType(Of ToolStripMenuItem)().Last().PerformClick(),
                Sub(f)
                    f.Line.Text = "ETS_GPRasterSlope a b"
                    f.RunButton.PerformClick()
                    Assert.Contains("ERROR " & name & ": the tool is not licensed.", f.Output.Text)
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub DialogValidatesValuesAndOkStopsAtTheLicence()
        Using main As New ArcMap.MainForm()
            main.AddData(TestData.Grid())
            Dim item = ToolboxMenu(main).DropDownItems.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Name = "ETS_GPRasterSlope")
            WhenShown(Of ArcMap.ToolDialog)(Sub() item.PerformClick(),
                Sub(f)
                    Assert.IsType(Of ComboBox)(f.Inputs(2))
                    f.Inputs(0).Text = "fenlania_test_dem.asc"
                    f.Inputs(1).Text = IO.Path.Combine(IO.Path.GetTempPath(), "fenlania_slope.asc")
                    f.OkButton.PerformClick()
                    Assert.Equal("", f.MessageLabels(0).Text)
                    Assert.Equal(Color.Red, f.MessageLabels(2).ForeColor)
                    Assert.Contains("not licensed", f.Results.Text)
                End Sub)
        End Using
    End Sub
End Class
