' Stand-in for the ArcMap program (the start): a main window that does ArcMap's part for the
' extension and no more - a map view with a table of contents, Add Data, the extension's toolbars
' built from their items by ProgId, and a Commands menu with every command and tool the extension
' registers; the Toolbox menu and the command line are in Toolbox.vb. See the README.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

Namespace ArcMap
    Public Module Program
        <STAThread>
        Public Sub Main(args As String())
            Application.EnableVisualStyles()
            ' As ArcMap does, an error in a command is reported and the program goes on.
            AddHandler Application.ThreadException, Sub(s, e)
                                                        Console.Error.WriteLine(e.Exception.ToString())
                                                        MessageBox.Show(e.Exception.Message, "ArcMap")
                                                    End Sub
            If args.Contains("--run") Then
                Environment.ExitCode = Toolbox.RunProcess(args)
                Return
            End If
            Dim main As New MainForm()
            For Each a As String In args
                main.AddData(a)
            Next
            Application.Run(main)
        End Sub
    End Module

    ''' <summary>The application object handed to commands in OnCreate.</summary>
    Public Class MxApplication
        Implements IApplication, IMxApplication
        Private ReadOnly m_form As MainForm
        Public Sub New(form As MainForm)
            m_form = form
        End Sub
        Public ReadOnly Property Document As IDocument = New MxDocument() Implements IApplication.Document
        Public ReadOnly Property hWnd As Integer Implements IApplication.hWnd
            Get
                Return m_form.Handle.ToInt32()
            End Get
        End Property
        ''' <summary>
        ''' This stub always returns Nothing, whatever the CLSID; ArcMap returns the loaded
        ''' extension object with that CLSID.
        ''' </summary>
        Public Function FindExtensionByCLSID(extensionCLSID As UID) As Object Implements IApplication.FindExtensionByCLSID
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' The extension's classes (those with a register function), found by ProgId, and those
    ''' registered in a category: a class is found there while an entry its register function made
    ''' is registered. The first start registers the classes, as the extension's setup does before
    ''' ArcMap first runs; the installer (ETSInstaller) unregisters and registers them again.
    ''' </summary>
    Public Class Extension
        Public ReadOnly Types As New List(Of Type)
        Public Sub New(asm As Assembly)
            Types.AddRange(ComponentCategory.ClassesOf(asm))
            If Not Types.Any(Function(t) ComponentCategory.ClassEntries.ContainsKey(t)) Then ComponentCategory.RegisterClasses(asm)
        End Sub
        Public Function Registered(category As String) As List(Of Type)
            Return Types.Where(Function(t) ComponentCategory.IsRegistered(t, category)).ToList()
        End Function
        Public Function ByProgId(progId As String) As Type
            Return Types.FirstOrDefault(Function(t) String.Equals(ProgIdOf(t), progId, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Shared Function ProgIdOf(t As Type) As String
            Dim a = CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
            Return If(a Is Nothing, t.FullName, a.Value)
        End Function
    End Class

    Public Class MainForm
        Inherits Form
        Public ReadOnly App As MxApplication
        Public ReadOnly Ext As Extension
        Public ReadOnly Commands As New Dictionary(Of Type, ICommand)
        Public ReadOnly Toolbox As Toolbox
        Public ReadOnly MapView As New MapPanel()
        Public ReadOnly Toc As New CheckedListBox()
        Public ReadOnly Status As New StatusStrip()
        Private ReadOnly m_statusLabel As New ToolStripStatusLabel()
        Private ReadOnly m_menu As New MenuStrip()
        Public CurrentTool As ITool

        Public Sub New()
            Text = "ArcMap"
            Width = 1000 : Height = 700
            App = New MxApplication(Me)
            Ext = New Extension(GetType(FenlaNia.FenlaNiaToolbar3).Assembly)

            Dim split As New SplitContainer() With {.Dock = DockStyle.Fill, .FixedPanel = FixedPanel.Panel1}
            AddHandler Load, Sub() split.SplitterDistance = 200
            Toc.Dock = DockStyle.Fill
            Toc.CheckOnClick = True
            MapView.Dock = DockStyle.Fill
            MapView.Owner = Me
            split.Panel1.Controls.Add(Toc)
            split.Panel2.Controls.Add(MapView)
            Controls.Add(split)
            Status.Items.Add(m_statusLabel)
            Controls.Add(Status)

            Dim fileMenu As New ToolStripMenuItem("File")
            fileMenu.DropDownItems.Add("Add Data...", Nothing, Sub() AddDataDialog())
            fileMenu.DropDownItems.Add("Exit", Nothing, Sub() Close())
            m_menu.Items.Add(fileMenu)
            ' As ArcMap's View menu: the map (data view) or the page layout (layout view).
            Dim viewMenu As New ToolStripMenuItem("View")
            viewMenu.DropDownItems.Add("Data View", Nothing, Sub() Document.ActiveView = CType(Map, IActiveView))
            viewMenu.DropDownItems.Add("Layout View", Nothing, Sub() Document.ActiveView = CType(Document.PageLayout, IActiveView))
            m_menu.Items.Add(viewMenu)
            m_menu.Items.Add(BuildCommandsMenu())
            Toolbox = New Toolbox(Me)
            m_menu.Items.Add(Toolbox.Menu())
            For Each tb As Type In Ext.Registered("MxCommandBars")
                Dim bar = CType(Activator.CreateInstance(tb), BaseToolbar)
                If TypeOf bar Is BaseMenu Then
                    Dim items = BuildToolbar(bar).Items.OfType(Of ToolStripItem)().ToList()
                    Dim menu As New ToolStripMenuItem(bar.Caption) With {.Name = bar.Name}
                    For Each i In items
                        menu.DropDownItems.Add(i)
                    Next
                    m_menu.Items.Add(menu)
                Else
                    Controls.Add(BuildToolbar(bar))
                End If
            Next
            Controls.Add(m_menu)
            MainMenuStrip = m_menu

            AddHandler CType(Document, MxDocument).ContentsChanged, Sub() RefreshToc()
            AddHandler CType(Map, Map).Invalidated, Sub()
                                                          RefreshToc()
                                                          MapView.Invalidate()
                                                      End Sub
            AddHandler CType(CType(Map, IActiveView).ScreenDisplay, ScreenDisplay).Drawn, Sub() MapView.Invalidate()
            AddHandler CType(Document.PageLayout, PageLayout).Invalidated, Sub() MapView.Invalidate()
            AddHandler CType(Document, MxDocument).ActiveViewChanged, Sub() MapView.Invalidate()
            AddHandler Toc.ItemCheck, Sub(s, e)
                                          Map.Layer(e.Index).Visible = (e.NewValue = CheckState.Checked)
                                          MapView.Invalidate()
                                      End Sub
        End Sub

        Public ReadOnly Property Document As IMxDocument
            Get
                Return CType(App.Document, IMxDocument)
            End Get
        End Property
        Public ReadOnly Property Map As IMap
            Get
                Return Document.FocusMap
            End Get
        End Property

        ''' <summary>The command object of a class, created once and given the application.</summary>
        Public Function CommandOf(t As Type) As ICommand
            Dim cmd As ICommand = Nothing
            If Not Commands.TryGetValue(t, cmd) Then
                cmd = CType(Activator.CreateInstance(t), ICommand)
                Commands(t) = cmd
                cmd.OnCreate(App)
            End If
            Return cmd
        End Function

        ''' <summary>
        ''' Runs a command as a click on its button: a tool becomes the map view's tool. A tool
        ''' control (a control the toolbar hosts) is put on the tool control bar instead, as
        ''' dragging it from ArcMap's Customize dialog onto a toolbar does.
        ''' </summary>
        Public Sub Run(cmd As ICommand)
            Try
                If Not cmd.Enabled Then Return
            Catch ex As Exception
                Console.Error.WriteLine(cmd.GetType().Name & " state: " & ex.Message)
            End Try
            If TypeOf cmd Is IToolControl Then
                ShowToolControl(CType(cmd, IToolControl))
                Return
            End If
            If TypeOf cmd Is ITool Then
                ' Deactivate's result is ignored here, so the clicked tool always becomes current;
                ' in ArcMap a current tool whose Deactivate returns False stays active.
                If CurrentTool IsNot Nothing AndAlso CurrentTool IsNot cmd Then CurrentTool.Deactivate()
                CurrentTool = CType(cmd, ITool)
                Dim bt = TryCast(cmd, BaseTool)
                MapView.Cursor = If(bt IsNot Nothing AndAlso bt.CursorObject IsNot Nothing, bt.CursorObject, Cursors.Cross)
            End If
            cmd.OnClick()
        End Sub

        ''' <summary>
        ''' Hosts a tool control's window on the tool control bar (made below the toolbars when first
        ''' needed), once; a control that refuses toolbars (OnDrop) is not hosted.
        ''' </summary>
        Private Sub ShowToolControl(tc As IToolControl)
            If Not tc.OnDrop(esriCmdBarType.esriCmdBarTypeToolbar) Then Return
            Dim ctl As Control = Control.FromHandle(New IntPtr(tc.hWnd))
            If ctl Is Nothing Then Return
            Dim bar = Controls.OfType(Of ToolStrip)().FirstOrDefault(Function(s) s.Name = "ToolControls")
            If bar Is Nothing Then
                bar = New ToolStrip() With {.Name = "ToolControls", .Text = "Tool Controls"}
                Controls.Add(bar)
                Controls.SetChildIndex(bar, 1)
            End If
            If bar.Items.OfType(Of ToolStripControlHost)().Any(Function(h) h.Control Is ctl) Then Return
            ' ArcMap shows the window at its own size; the strip would size it by its preferred size.
            ctl.MinimumSize = ctl.Size
            bar.Items.Add(New ToolStripControlHost(ctl))
        End Sub

        Private Function BuildCommandsMenu() As ToolStripMenuItem
            Dim menu As New ToolStripMenuItem("Commands")
            For Each t As Type In Ext.Registered("MxCommands").OrderBy(Function(x) x.Name)
                Dim cmd As ICommand
                Try
                    cmd = CommandOf(t)
                Catch ex As Exception
                    Console.Error.WriteLine("create " & t.FullName & ": " & If(ex.InnerException, ex).Message)
                    Continue For
                End Try
                If Not TypeOf cmd Is ICommand Then Continue For
                Dim cat As String = If(String.IsNullOrEmpty(cmd.Category), "Other", cmd.Category)
                Dim group = menu.DropDownItems.OfType(Of ToolStripMenuItem)().FirstOrDefault(Function(i) i.Text = cat)
                If group Is Nothing Then
                    group = New ToolStripMenuItem(cat)
                    menu.DropDownItems.Add(group)
                End If
                Dim item As New ToolStripMenuItem(If(String.IsNullOrEmpty(cmd.Caption), t.Name, cmd.Caption)) With {.Tag = cmd, .Name = t.Name}
                AddHandler item.Click, Sub() Run(cmd)
                group.DropDownItems.Add(item)
                AddHandler group.DropDownOpening, Sub()
                                                      Try
                                                          item.Enabled = cmd.Enabled
                                                          item.Checked = cmd.Checked
                                                      Catch ex As Exception
                                                          Console.Error.WriteLine(t.Name & " state: " & ex.Message)
                                                      End Try
                                                  End Sub
            Next
            Return menu
        End Function

        Private Function BuildToolbar(bar As BaseToolbar) As ToolStrip
            Dim strip As New ToolStrip() With {.Text = bar.Caption, .Name = bar.Name}
            For Each entry In bar.Items
                Dim t As Type = Ext.ByProgId(entry.Key)
                If t Is Nothing Then Continue For
                If entry.Value AndAlso strip.Items.Count > 0 Then strip.Items.Add(New ToolStripSeparator())
                Dim cmd As ICommand = CommandOf(t)
                If TypeOf cmd Is IToolControl Then
                    Dim ctl As Control = Control.FromHandle(New IntPtr(CType(cmd, IToolControl).hWnd))
                    If ctl IsNot Nothing Then strip.Items.Add(New ToolStripControlHost(ctl))
                    Continue For
                End If
                Dim button As New ToolStripButton(cmd.Caption) With {.Tag = cmd, .Name = t.Name, .ToolTipText = cmd.Tooltip}
                Dim bc = TryCast(cmd, BaseCommand)
                If bc IsNot Nothing AndAlso bc.BitmapImage IsNot Nothing Then button.Image = bc.BitmapImage : button.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                AddHandler button.Click, Sub() Run(cmd)
                strip.Items.Add(button)
            Next
            Return strip
        End Function

        Private Sub AddDataDialog()
            Using dlg As New OpenFileDialog() With {.Multiselect = True, .Title = "Add Data",
                .Filter = "All data|*.asc;*.txt;*.grd;*.shp|Rasters (ASCII grid)|*.asc;*.txt;*.grd|Shapefiles|*.shp|TIN (tin.txt)|tin.txt|All files|*.*"}
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                For Each f As String In dlg.FileNames
                    AddData(f)
                Next
            End Using
        End Sub

        ''' <summary>Adds a raster (ASCII grid), a shapefile or a TIN (its folder or tin.txt) to the focus map; quiet writes an error to stdout.</summary>
        Public Sub AddData(path As String, Optional quiet As Boolean = False)
            Try
                Dim layer As LayerBase
                If Directory.Exists(path) OrElse System.IO.Path.GetFileName(path).ToLowerInvariant() = "tin.txt" Then
                    Dim tin As New TinLayer()
                    tin.Open(If(Directory.Exists(path), path, System.IO.Path.GetDirectoryName(path)))
                    layer = tin
                ElseIf path.ToLowerInvariant().EndsWith(".shp") Then
                    Dim fl As New FeatureLayer()
                    fl.Open(path)
                    layer = fl
                Else
                    Dim rl As New RasterLayer()
                    rl.CreateFromFilePath(path)
                    layer = rl
                End If
                Map.AddLayer(layer)
                Document.UpdateContents()
            Catch ex As Exception
                If quiet Then Console.WriteLine("ERROR " & path & ": " & ex.Message) : Return
                MessageBox.Show(Me, path & ": " & ex.Message, "Add Data")
            End Try
        End Sub

        Private Sub RefreshToc()
            Toc.Items.Clear()
            For i As Integer = 0 To Map.LayerCount - 1
                Toc.Items.Add(Map.Layer(i).Name, Map.Layer(i).Visible)
            Next
        End Sub

        Public Sub ShowStatus(text As String)
            m_statusLabel.Text = text
        End Sub
    End Class

    ''' <summary>
    ''' The map view: draws the focus map's layers, then its graphic elements (the selected ones
    ''' framed), then what was drawn straight onto its screen display, and hands mouse and key
    ''' events to the tool.
    ''' </summary>
    Public Class MapPanel
        Inherits Panel
        Public Owner As MainForm
        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
            TabStop = True
        End Sub
        Private ReadOnly Property Transform As DisplayTransformation
            Get
                Return CType(CType(Owner.Map, IActiveView).ScreenDisplay.DisplayTransformation, DisplayTransformation)
            End Get
        End Property
        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            If Owner IsNot Nothing Then Transform.DeviceFrame = ClientSize : Invalidate()
        End Sub
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Owner Is Nothing Then Return
            If TypeOf Owner.Document.ActiveView Is PageLayout Then
                PaintLayout(e.Graphics, CType(Owner.Document.ActiveView, PageLayout))
                Return
            End If
            Dim t As DisplayTransformation = Transform
            t.DeviceFrame = ClientSize
            Dim toScreen As Func(Of Double, Double, PointF) =
                Function(x, y)
                    Dim p As New ESRI.ArcGIS.Geometry.Point()
                    p.PutCoords(x, y)
                    Dim sx, sy As Integer
                    t.FromMapPoint(p, sx, sy)
                    Return New PointF(sx, sy)
                End Function
            For i As Integer = Owner.Map.LayerCount - 1 To 0 Step -1
                Dim l = TryCast(Owner.Map.Layer(i), LayerBase)
                If l IsNot Nothing AndAlso l.Visible Then l.DrawOn(e.Graphics, toScreen)
            Next
            Dim view = TryCast(Owner.Map, ActiveView)
            If view Is Nothing Then Return
            For Each el As IElement In view.Elements
                GraphicsPainter.DrawElement(e.Graphics, toScreen, el)
            Next
            For Each el As IElement In view.SelectedElements
                GraphicsPainter.DrawSelection(e.Graphics, toScreen, el, view.ScreenDisplay)
            Next
            For Each d In CType(view.ScreenDisplay, ScreenDisplay).Drawings
                GraphicsPainter.DrawShape(e.Graphics, toScreen, d.Key, d.Value, Nothing)
            Next
        End Sub
        ''' <summary>
        ''' The layout view: a letter page (8.5 x 11 inches, the page's units) on grey, fitted to the
        ''' view, with the layout's graphic elements drawn on it in page units.
        ''' </summary>
        Private Sub PaintLayout(g As Graphics, layout As PageLayout)
            Dim t = CType(layout.ScreenDisplay.DisplayTransformation, DisplayTransformation)
            t.DeviceFrame = ClientSize
            If t.VisibleBounds Is Nothing Then
                Dim page As New ESRI.ArcGIS.Geometry.Envelope()
                page.PutCoords(-0.5, -0.5, 9.0, 11.5)
                t.VisibleBounds = page
            End If
            Dim toScreen As Func(Of Double, Double, PointF) =
                Function(x, y)
                    Dim p As New ESRI.ArcGIS.Geometry.Point()
                    p.PutCoords(x, y)
                    Dim sx, sy As Integer
                    t.FromMapPoint(p, sx, sy)
                    Return New PointF(sx, sy)
                End Function
            g.Clear(Color.LightGray)
            Dim p0 As PointF = toScreen(0, 11), p1 As PointF = toScreen(8.5, 0)
            g.FillRectangle(Brushes.White, p0.X, p0.Y, p1.X - p0.X, p1.Y - p0.Y)
            g.DrawRectangle(Pens.Black, p0.X, p0.Y, p1.X - p0.X, p1.Y - p0.Y)
            For Each el As IElement In layout.Elements
                GraphicsPainter.DrawElement(g, toScreen, el)
            Next
        End Sub
        Private Shared Function ButtonOf(b As MouseButtons) As Integer
            Return If(b = MouseButtons.Left, 1, If(b = MouseButtons.Right, 2, If(b = MouseButtons.Middle, 4, 0)))
        End Function
        Private Shared Function ShiftOf() As Integer
            Dim k As Keys = Control.ModifierKeys
            Return If((k And Keys.Shift) <> 0, 1, 0) Or If((k And Keys.Control) <> 0, 2, 0) Or If((k And Keys.Alt) <> 0, 4, 0)
        End Function
        ''' <summary>Tells the screen display where the pointer is and which buttons are held.</summary>
        Private Sub ReportPointer(e As MouseEventArgs, buttons As Integer)
            Dim d = CType(CType(Owner.Map, IActiveView).ScreenDisplay, ScreenDisplay)
            d.PointerPosition = e.Location
            d.PointerButtons = buttons
        End Sub
        Private ReadOnly Property HeldButtons As Integer
            Get
                Return CType(CType(Owner.Map, IActiveView).ScreenDisplay, ScreenDisplay).PointerButtons
            End Get
        End Property
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            ReportPointer(e, HeldButtons Or ButtonOf(e.Button))
            If Owner.CurrentTool IsNot Nothing Then Owner.CurrentTool.OnMouseDown(ButtonOf(e.Button), ShiftOf(), e.X, e.Y)
        End Sub
        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If Owner Is Nothing Then Return
            ReportPointer(e, HeldButtons)
            Dim p = Transform.ToMapPoint(e.X, e.Y)
            Owner.ShowStatus(String.Format("{0:0.###}, {1:0.###}", p.X, p.Y))
            If Owner.CurrentTool IsNot Nothing Then Owner.CurrentTool.OnMouseMove(ButtonOf(e.Button), ShiftOf(), e.X, e.Y)
        End Sub
        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            ReportPointer(e, HeldButtons And Not ButtonOf(e.Button))
            If Owner.CurrentTool IsNot Nothing Then Owner.CurrentTool.OnMouseUp(ButtonOf(e.Button), ShiftOf(), e.X, e.Y)
        End Sub
        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e)
            If Owner.CurrentTool IsNot Nothing Then Owner.CurrentTool.OnDblClick()
        End Sub
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If Owner.CurrentTool IsNot Nothing Then Owner.CurrentTool.OnKeyDown(CInt(e.KeyCode), ShiftOf())
        End Sub
        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            If Owner.CurrentTool IsNot Nothing Then Owner.CurrentTool.OnKeyUp(CInt(e.KeyCode), ShiftOf())
        End Sub
    End Class

    ''' <summary>
    ''' Draws graphic elements and display drawings with their symbols (SymbolGdi); a shape whose
    ''' symbol is missing or of another kind is drawn in black.
    ''' </summary>
    Public Module GraphicsPainter
        Public Sub DrawElement(g As Graphics, toScreen As Func(Of Double, Double, PointF), el As IElement)
            Try
                If TypeOf el Is GroupElementClass Then
                    For Each member As IElement In CType(el, GroupElementClass).Elements
                        DrawElement(g, toScreen, member)
                    Next
                ElseIf TypeOf el Is ITextElement Then
                    DrawShape(g, toScreen, CType(el, ITextElement).Symbol, el.Geometry, CType(el, ITextElement).Text)
                ElseIf TypeOf el Is IMarkerElement Then
                    DrawShape(g, toScreen, CType(el, IMarkerElement).Symbol, el.Geometry, Nothing)
                ElseIf TypeOf el Is ILineElement Then
                    DrawShape(g, toScreen, CType(el, ILineElement).Symbol, el.Geometry, Nothing)
                ElseIf TypeOf el Is IFillShapeElement Then
                    DrawShape(g, toScreen, CType(el, IFillShapeElement).Symbol, el.Geometry, Nothing)
                End If
            Catch ex As Exception
                Console.Error.WriteLine("draw element: " & ex.Message)
            End Try
        End Sub

        ''' <summary>Frames a selected element's bounds with a dashed line.</summary>
        Public Sub DrawSelection(g As Graphics, toScreen As Func(Of Double, Double, PointF), el As IElement, display As IScreenDisplay)
            Dim b As New ESRI.ArcGIS.Geometry.Envelope()
            el.QueryBounds(display, b)
            If b.IsEmpty Then Return
            Dim p0 As PointF = toScreen(b.XMin, b.YMax), p1 As PointF = toScreen(b.XMax, b.YMin)
            Using pen As New Pen(Color.DarkCyan) With {.DashStyle = Drawing2D.DashStyle.Dash}
                g.DrawRectangle(pen, p0.X, p0.Y, Math.Max(1, p1.X - p0.X), Math.Max(1, p1.Y - p0.Y))
            End Using
        End Sub

        ''' <summary>Draws text at a point, a marker on a point, or the lines or areas of a shape.</summary>
        Public Sub DrawShape(g As Graphics, toScreen As Func(Of Double, Double, PointF), symbol As Object, geometry As ESRI.ArcGIS.Geometry.IGeometry, text As String)
            Dim parts = GeometryParts.PartsOf(geometry)
            If parts.Count = 0 OrElse parts(0).Count = 0 Then Return
            Dim screen = parts.Select(Function(p) p.Select(Function(v) toScreen(v.X, v.Y)).ToArray()).ToList()
            Dim at As PointF = screen(0)(0)
            If text IsNot Nothing Then
                If TypeOf symbol Is ITextSymbol Then
                    SymbolGdi.DrawText(g, CType(symbol, ITextSymbol), text, at)
                Else
                    g.DrawString(text, SystemFonts.DefaultFont, Brushes.Black, at)
                End If
            ElseIf TypeOf geometry Is ESRI.ArcGIS.Geometry.IPoint Then
                If TypeOf symbol Is IMarkerSymbol Then
                    SymbolGdi.DrawMarker(g, CType(symbol, IMarkerSymbol), at)
                Else
                    g.FillEllipse(Brushes.Black, at.X - 4, at.Y - 4, 8, 8)
                End If
            Else
                Using path As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Alternate)
                    Dim area As Boolean = GeometryParts.IsArea(geometry)
                    For Each part In screen
                        If area AndAlso part.Length >= 3 Then
                            path.AddPolygon(part)
                        ElseIf Not area AndAlso part.Length >= 2 Then
                            path.StartFigure()
                            path.AddLines(part)
                        End If
                    Next
                    If path.PointCount = 0 Then Return
                    If (TypeOf symbol Is ILineSymbol OrElse TypeOf symbol Is IFillSymbol) AndAlso TypeOf symbol Is ISymbol Then
                        SymbolGdi.DrawShape(g, CType(symbol, ISymbol), path)
                    Else
                        g.DrawPath(Pens.Black, path)
                    End If
                End Using
            End If
        End Sub
    End Module
End Namespace
