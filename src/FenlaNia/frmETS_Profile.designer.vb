Namespace FenlaNia
Partial Class frmETS_Profile
    Inherits System.Windows.Forms.Form

    '''<summary>Windows Form Designer generated code</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmETS_Profile))
        Me.MainMenu = New System.Windows.Forms.MenuStrip
        Me.FileMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FileSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.OpenMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RefreshMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolbarSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.RedoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LegendMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ProfileMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.SettingsMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.CloseMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ZoomInMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ZoomOutMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImportMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RefreshMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.CloseMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.ContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExitMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ReportMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportPdfMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GridMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolBar = New System.Windows.Forms.ToolStrip
        Me.NewButton = New System.Windows.Forms.ToolStripButton
        Me.OpenButton = New System.Windows.Forms.ToolStripButton
        Me.SaveButton = New System.Windows.Forms.ToolStripButton
        Me.PrintButton = New System.Windows.Forms.ToolStripButton
        Me.MenuSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.ZoomInButton2 = New System.Windows.Forms.ToolStripButton
        Me.ZoomOutButton2 = New System.Windows.Forms.ToolStripButton
        Me.ButtonSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.ZoomInButton = New System.Windows.Forms.ToolStripButton
        Me.PanButton = New System.Windows.Forms.ToolStripButton
        Me.ScaleTextBox = New System.Windows.Forms.ToolStripTextBox
        Me.ZoomOutButton = New System.Windows.Forms.ToolStripButton
        Me.ResetZoomButton = New System.Windows.Forms.ToolStripButton
        Me.SecondSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.StatusLabel = New System.Windows.Forms.ToolStripLabel
        Me.SecondToolBar = New System.Windows.Forms.ToolStrip
        Me.MovePointButton = New System.Windows.Forms.ToolStripButton
        Me.AddPointButton = New System.Windows.Forms.ToolStripButton
        Me.UndoButton = New System.Windows.Forms.ToolStripButton
        Me.ProfileButton = New System.Windows.Forms.ToolStripButton
        Me.DeletePointButton = New System.Windows.Forms.ToolStripButton
        Me.AnimateButton = New System.Windows.Forms.ToolStripButton
        Me.ThirdToolBar = New System.Windows.Forms.ToolStrip
        Me.SelectButton = New System.Windows.Forms.ToolStripButton
        Me.ClearButton = New System.Windows.Forms.ToolStripButton
        Me.ExpandButton = New System.Windows.Forms.ToolStripButton
        Me.CollapseButton = New System.Windows.Forms.ToolStripButton
        Me.PrintPreviewButton = New System.Windows.Forms.ToolStripButton
        Me.ProfileToolButton = New System.Windows.Forms.ToolStripButton
        Me.ExtentButton = New System.Windows.Forms.ToolStripButton
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog
        Me.ProfileTree = New BrightIdeasSoftware.TreeListView
        Me.ProfileColumn = New BrightIdeasSoftware.OLVColumn
        Me.ExitMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MainMenu.SuspendLayout()
        Me.ContextMenu.SuspendLayout()
        Me.ToolBar.SuspendLayout()
        Me.SecondToolBar.SuspendLayout()
        Me.ThirdToolBar.SuspendLayout()
        CType(Me.ProfileTree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.Dock = System.Windows.Forms.DockStyle.None
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenuItem, Me.CloseMenuItem, Me.ViewMenuItem, Me.ToolsMenuItem})
        Me.MainMenu.Location = New System.Drawing.Point(200, 0)
        Me.MainMenu.Name = "MainMenu1"
        Me.MainMenu.Size = New System.Drawing.Size(284, 24)
        Me.MainMenu.TabIndex = 1
        Me.MainMenu.Text = "MainMenu1"
        '
        'FileMenuItem
        '
        Me.FileMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveMenuItem, Me.FileSeparator, Me.OpenMenuItem, Me.RefreshMenuItem2, Me.ExportMenuItem, Me.ToolbarSeparator, Me.RedoMenuItem, Me.LegendMenuItem, Me.MenuSeparator2, Me.ProfileMenuItem, Me.ExportMenuItem2, Me.PrintMenuItem2, Me.ExitMenuItem2, Me.SettingsMenuItem2})
        Me.FileMenuItem.Name = "FileMenuItem"
        Me.FileMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileMenuItem.Text = "File"
        '
        'SaveMenuItem
        '
        Me.SaveMenuItem.Name = "NewMenu"
        Me.SaveMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.SaveMenuItem.Text = "New Empty Project..."
        '
        'FileSeparator
        '
        Me.FileSeparator.Name = "ToolStripSeparator7"
        Me.FileSeparator.Size = New System.Drawing.Size(256, 6)
        '
        'OpenMenuItem
        '
        Me.OpenMenuItem.Name = "SaveAsMenuItem"
        Me.OpenMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.OpenMenuItem.Text = "Save Project As..."
        '
        'RefreshMenuItem2
        '
        Me.RefreshMenuItem2.Name = "OpenMenuItem"
        Me.RefreshMenuItem2.Size = New System.Drawing.Size(259, 22)
        Me.RefreshMenuItem2.Text = "Open Project..."
        '
        'ExportMenuItem
        '
        Me.ExportMenuItem.Name = "SaveMenuItem"
        Me.ExportMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.ExportMenuItem.Text = "Save Project"
        '
        'ToolbarSeparator
        '
        Me.ToolbarSeparator.Name = "ToolStripSeparator8"
        Me.ToolbarSeparator.Size = New System.Drawing.Size(256, 6)
        '
        'RedoMenuItem
        '
        Me.RedoMenuItem.Name = "PrintMenuItem"
        Me.RedoMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.RedoMenuItem.Text = "Print...."
        '
        'LegendMenuItem
        '
        Me.LegendMenuItem.Name = "PrintPreviewMenuItem"
        Me.LegendMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.LegendMenuItem.Text = "Print Preview"
        '
        'MenuSeparator2
        '
        Me.MenuSeparator2.Name = "ToolStripSeparator9"
        Me.MenuSeparator2.Size = New System.Drawing.Size(256, 6)
        '
        'ProfileMenuItem
        '
        Me.ProfileMenuItem.Name = "ToolStripSeparator10"
        Me.ProfileMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.ProfileMenuItem.Text = "ToolStripSeparator10, DoNotDelete"
        '
        'ExportMenuItem2
        '
        Me.ExportMenuItem2.Name = "ToolStripSeparator11"
        Me.ExportMenuItem2.Size = New System.Drawing.Size(259, 22)
        Me.ExportMenuItem2.Text = "ToolStripSeparator11, DoNotDelete"
        '
        'PrintMenuItem2
        '
        Me.PrintMenuItem2.Name = "ToolStripSeparator12"
        Me.PrintMenuItem2.Size = New System.Drawing.Size(259, 22)
        Me.PrintMenuItem2.Text = "ToolStripSeparator12, DoNotDelete"
        '
        'SettingsMenuItem2
        '
        Me.SettingsMenuItem2.Name = "QuitMenuItem"
        Me.SettingsMenuItem2.Size = New System.Drawing.Size(259, 22)
        Me.SettingsMenuItem2.Text = "Exit"
        '
        'CloseMenuItem
        '
        Me.CloseMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZoomInMenuItem, Me.ZoomOutMenuItem, Me.PrintMenuItem})
        Me.CloseMenuItem.Name = "ViewMenu"
        Me.CloseMenuItem.Size = New System.Drawing.Size(58, 20)
        Me.CloseMenuItem.Text = "View"
        '
        'ZoomInMenuItem
        '
        Me.ZoomInMenuItem.Name = "ZoomInMenuItem"
        Me.ZoomInMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.ZoomInMenuItem.Text = "Zoom In"
        '
        'ZoomOutMenuItem
        '
        Me.ZoomOutMenuItem.Name = "ZoomOutMenuItem"
        Me.ZoomOutMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.ZoomOutMenuItem.Text = "Zoom Out"
        '
        'PrintMenuItem
        '
        Me.PrintMenuItem.Name = "PanMenuItem"
        Me.PrintMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.PrintMenuItem.Text = "Pan"
        '
        'ViewMenuItem
        '
        Me.ViewMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpMenuItem, Me.AboutMenuItem})
        Me.ViewMenuItem.Name = "HelpMenu"
        Me.ViewMenuItem.Size = New System.Drawing.Size(42, 20)
        Me.ViewMenuItem.Text = "Help"
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.Name = "ContentsMenuItem"
        Me.HelpMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.HelpMenuItem.Text = "ET Surface Online User's Guide"
        '
        'AboutMenuItem
        '
        Me.AboutMenuItem.Name = "AboutMenuItem"
        Me.AboutMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.AboutMenuItem.Text = "About ET Surface"
        '
        'ToolsMenuItem
        '
        Me.ToolsMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportMenuItem, Me.RefreshMenuItem, Me.SettingsMenuItem, Me.ViewMenuItem2, Me.CloseMenuItem2})
        Me.ToolsMenuItem.Name = "ToolsMenu"
        Me.ToolsMenuItem.Size = New System.Drawing.Size(49, 20)
        Me.ToolsMenuItem.Text = "Tools"
        '
        'ImportMenuItem
        '
        Me.ImportMenuItem.Name = "ToolStripLabel"
        Me.ImportMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.ImportMenuItem.Text = "Data"
        '
        'RefreshMenuItem
        '
        Me.RefreshMenuItem.Name = "AddCallOutMenu"
        Me.RefreshMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.RefreshMenuItem.Text = "Add Call Outs"
        '
        'SettingsMenuItem
        '
        Me.SettingsMenuItem.Name = "RemoveCallOutsMenu"
        Me.SettingsMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.SettingsMenuItem.Text = "Remove Call Outs"
        '
        'ViewMenuItem2
        '
        Me.ViewMenuItem2.Name = "ToolsMenuIdentifyItem"
        Me.ViewMenuItem2.Size = New System.Drawing.Size(250, 22)
        Me.ViewMenuItem2.Text = "Query Data Info"
        '
        'CloseMenuItem2
        '
        Me.CloseMenuItem2.Name = "ToolsMenuMeasureItem"
        Me.CloseMenuItem2.Size = New System.Drawing.Size(250, 22)
        Me.CloseMenuItem2.Text = "Measure Tool"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.Filter = "Text Files(*.txt)|*.txt"
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.Filter = "Text Files(*.txt)|*.txt"
        '
        'ContextMenu
        '
        Me.ContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitMenuItem, Me.HelpMenuItem2, Me.ReportMenuItem, Me.ExportPdfMenuItem, Me.GridMenuItem})
        Me.ContextMenu.Name = "cmxMainMenu"
        Me.ContextMenu.Size = New System.Drawing.Size(185, 114)
        '
        'ExitMenuItem
        '
        Me.ExitMenuItem.Name = "cmxStatic"
        Me.ExitMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.ExitMenuItem.Text = "Stationing"
        '
        'HelpMenuItem2
        '
        Me.HelpMenuItem2.CheckOnClick = True
        Me.HelpMenuItem2.Name = "cmxDynamic"
        Me.HelpMenuItem2.Size = New System.Drawing.Size(184, 22)
        Me.HelpMenuItem2.Text = "Chart Dynamically"
        '
        'ReportMenuItem
        '
        Me.ReportMenuItem.Name = "cmxCutMode"
        Me.ReportMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.ReportMenuItem.Text = "Pick Cut Points"
        '
        'ExportPdfMenuItem
        '
        Me.ExportPdfMenuItem.Checked = True
        Me.ExportPdfMenuItem.CheckOnClick = True
        Me.ExportPdfMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ExportPdfMenuItem.Name = "cmxFillMode"
        Me.ExportPdfMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.ExportPdfMenuItem.Text = "Only Show Fill Areas"
        '
        'GridMenuItem
        '
        Me.GridMenuItem.Name = "cmxSelectMode"
        Me.GridMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.GridMenuItem.Text = "Select Station Features"
        '
        'ToolBar
        '
        Me.ToolBar.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewButton, Me.OpenButton, Me.SaveButton, Me.PrintButton, Me.MenuSeparator, Me.ZoomInButton2, Me.ZoomOutButton2, Me.ButtonSeparator, Me.ZoomInButton, Me.PanButton, Me.ScaleTextBox, Me.ZoomOutButton, Me.ResetZoomButton, Me.SecondSeparator, Me.StatusLabel})
        Me.ToolBar.Location = New System.Drawing.Point(392, 0)
        Me.ToolBar.Name = "StandardToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(350, 25)
        Me.ToolBar.TabIndex = 18
        Me.ToolBar.Text = "ToolStrip2"
        '
        'NewButton
        '
        Me.NewButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewButton.Image = SurfaceTools.Images.ZoomInTool_B_16
        Me.NewButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewButton.Name = "tspZoomIn"
        Me.NewButton.Size = New System.Drawing.Size(23, 22)
        Me.NewButton.Text = "Zoom In"
        '
        'OpenButton
        '
        Me.OpenButton.CheckOnClick = True
        Me.OpenButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenButton.Image = SurfaceTools.Images.ZoomOutTool_B_16
        Me.OpenButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenButton.Name = "tspZoomOut"
        Me.OpenButton.Size = New System.Drawing.Size(23, 22)
        Me.OpenButton.Text = "Zoom Out"
        '
        'SaveButton
        '
        Me.SaveButton.CheckOnClick = True
        Me.SaveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveButton.Image = SurfaceTools.Images.PanTool16
        Me.SaveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveButton.Name = "tspPan"
        Me.SaveButton.Size = New System.Drawing.Size(23, 22)
        Me.SaveButton.Text = "Pan"
        '
        'PrintButton
        '
        Me.PrintButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrintButton.Image = SurfaceTools.Images.ZoomFullExtent16
        Me.PrintButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintButton.Name = "tspZoomFull"
        Me.PrintButton.Size = New System.Drawing.Size(23, 22)
        Me.PrintButton.Text = "Full Profile"
        '
        'MenuSeparator
        '
        Me.MenuSeparator.Name = "ToolStripSeparator5"
        Me.MenuSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'ZoomInButton2
        '
        Me.ZoomInButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomInButton2.Image = SurfaceTools.Images.ZoomFixedZoomIn_B_16
        Me.ZoomInButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZoomInButton2.Name = "tspZoomInFixed"
        Me.ZoomInButton2.Size = New System.Drawing.Size(23, 22)
        Me.ZoomInButton2.Text = "Zoom In Fixed"
        Me.ZoomInButton2.ToolTipText = "Zoom In Fixed"
        '
        'ZoomOutButton2
        '
        Me.ZoomOutButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomOutButton2.Image = SurfaceTools.Images.ZoomFixedZoomOut_B_16
        Me.ZoomOutButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZoomOutButton2.Name = "tspZoomOutFixed"
        Me.ZoomOutButton2.Size = New System.Drawing.Size(23, 22)
        Me.ZoomOutButton2.Text = "Zoom Out Fixed"
        '
        'ButtonSeparator
        '
        Me.ButtonSeparator.Name = "ToolStripSeparator1"
        Me.ButtonSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'ZoomInButton
        '
        Me.ZoomInButton.CheckOnClick = True
        Me.ZoomInButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomInButton.Image = SurfaceTools.Images.IdentifyTool16
        Me.ZoomInButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZoomInButton.Name = "tspInfo"
        Me.ZoomInButton.Size = New System.Drawing.Size(23, 22)
        Me.ZoomInButton.Text = "Info Tool"
        '
        'PanButton
        '
        Me.PanButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PanButton.Image = SurfaceTools.Images.MeasureTool16
        Me.PanButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PanButton.Name = "tspMResult"
        Me.PanButton.Size = New System.Drawing.Size(23, 22)
        Me.PanButton.Text = "Measure Tool"
        '
        'ScaleTextBox
        '
        Me.ScaleTextBox.Name = "ToolStripTextBox1"
        Me.ScaleTextBox.Size = New System.Drawing.Size(60, 25)
        Me.ScaleTextBox.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ScaleTextBox.Visible = False
        '
        'ZoomOutButton
        '
        Me.ZoomOutButton.CheckOnClick = True
        Me.ZoomOutButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ZoomOutButton.Image = SurfaceTools.Images.LabelPoint
        Me.ZoomOutButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ZoomOutButton.Name = "tspAddCallOut"
        Me.ZoomOutButton.Size = New System.Drawing.Size(23, 22)
        Me.ZoomOutButton.Text = "Add Call Out"
        '
        'ResetZoomButton
        '
        Me.ResetZoomButton.CheckOnClick = True
        Me.ResetZoomButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ResetZoomButton.Image = SurfaceTools.Images.RemoveLabel
        Me.ResetZoomButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ResetZoomButton.Name = "tspRemoveCallOut"
        Me.ResetZoomButton.Size = New System.Drawing.Size(23, 22)
        Me.ResetZoomButton.Text = "Remove Call Outs"
        '
        'SecondSeparator
        '
        Me.SecondSeparator.Name = "tspScaleSpacer"
        Me.SecondSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = False
        Me.StatusLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.StatusLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.StatusLabel.Name = "tspScaleLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(90, 22)
        Me.StatusLabel.Text = "1: 1,000"
        '
        'SecondToolBar
        '
        Me.SecondToolBar.Dock = System.Windows.Forms.DockStyle.None
        Me.SecondToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MovePointButton, Me.AddPointButton, Me.UndoButton, Me.ProfileButton, Me.DeletePointButton, Me.AnimateButton})
        Me.SecondToolBar.Location = New System.Drawing.Point(742, 0)
        Me.SecondToolBar.Name = "tsRotation"
        Me.SecondToolBar.Size = New System.Drawing.Size(150, 25)
        Me.SecondToolBar.TabIndex = 19
        Me.SecondToolBar.Text = "ToolStrip1"
        '
        'MovePointButton
        '
        Me.MovePointButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MovePointButton.Image = SurfaceTools.Images.RotB360
        Me.MovePointButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MovePointButton.Name = "tspRotateCounter"
        Me.MovePointButton.Size = New System.Drawing.Size(23, 22)
        Me.MovePointButton.Text = "Rotate Counter Clock"
        '
        'AddPointButton
        '
        Me.AddPointButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddPointButton.Image = CType(resources.GetObject("tspRotateNegative90.Image"), System.Drawing.Image)
        Me.AddPointButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddPointButton.Name = "tspRotateNegative90"
        Me.AddPointButton.Size = New System.Drawing.Size(23, 22)
        Me.AddPointButton.Text = "Rotate 90 Left"
        '
        'UndoButton
        '
        Me.UndoButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.UndoButton.Image = SurfaceTools.Images.imgPause
        Me.UndoButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.UndoButton.Name = "tspPauseForDisplay"
        Me.UndoButton.Size = New System.Drawing.Size(23, 22)
        Me.UndoButton.Text = "Pause Display"
        '
        'ProfileButton
        '
        Me.ProfileButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ProfileButton.Image = CType(resources.GetObject("tspRotate90.Image"), System.Drawing.Image)
        Me.ProfileButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ProfileButton.Name = "tspRotate90"
        Me.ProfileButton.Size = New System.Drawing.Size(23, 22)
        Me.ProfileButton.Text = "Rotate 90 Right"
        '
        'DeletePointButton
        '
        Me.DeletePointButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DeletePointButton.Image = SurfaceTools.Images.RotF360
        Me.DeletePointButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DeletePointButton.Name = "tspRotateClock"
        Me.DeletePointButton.Size = New System.Drawing.Size(23, 22)
        Me.DeletePointButton.Text = "Rotate Clock Wise"
        '
        'AnimateButton
        '
        Me.AnimateButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AnimateButton.Image = SurfaceTools.Images.RecalcExtent
        Me.AnimateButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AnimateButton.Name = "tspExtent"
        Me.AnimateButton.Size = New System.Drawing.Size(23, 22)
        Me.AnimateButton.Text = "Full Display"
        '
        'ThirdToolBar
        '
        Me.ThirdToolBar.Dock = System.Windows.Forms.DockStyle.None
        Me.ThirdToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectButton, Me.ClearButton, Me.ExpandButton, Me.CollapseButton, Me.PrintPreviewButton, Me.ProfileToolButton, Me.ExtentButton})
        Me.ThirdToolBar.Location = New System.Drawing.Point(770, 0)
        Me.ThirdToolBar.Name = "tsData"
        Me.ThirdToolBar.Size = New System.Drawing.Size(173, 25)
        Me.ThirdToolBar.TabIndex = 22
        Me.ThirdToolBar.Text = "ToolStrip1"
        '
        'SelectButton
        '
        Me.SelectButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SelectButton.Image = SurfaceTools.Images.imgMoveFirst
        Me.SelectButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SelectButton.Name = "tspData_MoveFirst"
        Me.SelectButton.Size = New System.Drawing.Size(23, 22)
        Me.SelectButton.Text = "Move First"
        '
        'ClearButton
        '
        Me.ClearButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ClearButton.Image = SurfaceTools.Images.imgMovePrevious
        Me.ClearButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ClearButton.Name = "tspData_MovePrevious"
        Me.ClearButton.Size = New System.Drawing.Size(23, 22)
        Me.ClearButton.Text = "Move Previous"
        '
        'ExpandButton
        '
        Me.ExpandButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExpandButton.Image = SurfaceTools.Images.imgPause
        Me.ExpandButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExpandButton.Name = "tspData_Pause"
        Me.ExpandButton.Size = New System.Drawing.Size(23, 22)
        Me.ExpandButton.Text = "Pause Display"
        '
        'CollapseButton
        '
        Me.CollapseButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.CollapseButton.Image = SurfaceTools.Images.imgMoveNext
        Me.CollapseButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CollapseButton.Name = "tspData_MoveNext"
        Me.CollapseButton.Size = New System.Drawing.Size(23, 22)
        Me.CollapseButton.Text = "Move Next"
        '
        'PrintPreviewButton
        '
        Me.PrintPreviewButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrintPreviewButton.Image = SurfaceTools.Images.imgMoveLast
        Me.PrintPreviewButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintPreviewButton.Name = "tspData_MoveLast"
        Me.PrintPreviewButton.Size = New System.Drawing.Size(23, 22)
        Me.PrintPreviewButton.Text = "Move Last"
        '
        'ProfileToolButton
        '
        Me.ProfileToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ProfileToolButton.Image = SurfaceTools.Images.imgStop
        Me.ProfileToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ProfileToolButton.Name = "tspData_Stop"
        Me.ProfileToolButton.Size = New System.Drawing.Size(23, 22)
        Me.ProfileToolButton.Text = "Stop"
        '
        'ExtentButton
        '
        Me.ExtentButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExtentButton.Image = SurfaceTools.Images.RecalcExtent
        Me.ExtentButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExtentButton.Name = "tspDataExtent"
        Me.ExtentButton.Size = New System.Drawing.Size(23, 22)
        Me.ExtentButton.Text = "Full Display"
        '
        'SaveDialog
        '
        Me.SaveDialog.Title = "Save AVI As"
        '
        'ProfileTree
        '
        Me.ProfileTree.AllColumns.Add(Me.ProfileColumn)
        Me.ProfileTree.CheckBoxes = True
        Me.ProfileTree.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ProfileColumn})
        Me.ProfileTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.ProfileTree.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProfileTree.FullRowSelect = True
        Me.ProfileTree.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ProfileTree.Location = New System.Drawing.Point(0, 0)
        Me.ProfileTree.MultiSelect = False
        Me.ProfileTree.Name = "Tree"
        Me.ProfileTree.OwnerDraw = True
        Me.ProfileTree.RowHeight = 25
        Me.ProfileTree.SelectColumnsOnRightClick = False
        Me.ProfileTree.ShowGroups = False
        Me.ProfileTree.ShowImagesOnSubItems = True
        Me.ProfileTree.ShowItemToolTips = True
        Me.ProfileTree.ShowSortIndicators = False
        Me.ProfileTree.Size = New System.Drawing.Size(200, 517)
        Me.ProfileTree.TabIndex = 20
        Me.ProfileTree.TriStateCheckBoxes = True
        Me.ProfileTree.UseCompatibleStateImageBehavior = False
        Me.ProfileTree.UseTranslucentSelection = True
        Me.ProfileTree.View = System.Windows.Forms.View.Details
        Me.ProfileTree.VirtualMode = True
        '
        'ProfileColumn
        '
        Me.ProfileColumn.AspectName = "pName"
        Me.ProfileColumn.FillsFreeSpace = True
        Me.ProfileColumn.IsEditable = False
        Me.ProfileColumn.MaximumWidth = 196
        Me.ProfileColumn.MinimumWidth = 196
        Me.ProfileColumn.Text = "Name"
        Me.ProfileColumn.Width = 196
        '
        'ExitMenuItem2
        '
        Me.ExitMenuItem2.Name = "tspClearPoints"
        Me.ExitMenuItem2.Size = New System.Drawing.Size(259, 22)
        Me.ExitMenuItem2.Text = "Clear Cut Points"
        '
        'frmETS_Profile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ClientSize = New System.Drawing.Size(1050, 517)
        Me.Controls.Add(Me.ProfileTree)
        Me.Controls.Add(Me.MainMenu)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.SecondToolBar)
        Me.Controls.Add(Me.ThirdToolBar)
        Me.Name = "frmETS_Profile"
        Me.Text = "Profile View"
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.ContextMenu.ResumeLayout(False)
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.SecondToolBar.ResumeLayout(False)
        Me.SecondToolBar.PerformLayout()
        Me.ThirdToolBar.ResumeLayout(False)
        Me.ThirdToolBar.PerformLayout()
        CType(Me.ProfileTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents ContextMenu As System.Windows.Forms.ContextMenuStrip
    Private WithEvents ExitMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents HelpMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ExportPdfMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents GridMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents NewButton As System.Windows.Forms.ToolStripButton
    Private WithEvents OpenButton As System.Windows.Forms.ToolStripButton
    Private WithEvents SaveButton As System.Windows.Forms.ToolStripButton
    Private WithEvents PrintButton As System.Windows.Forms.ToolStripButton
    Private WithEvents ZoomInButton2 As System.Windows.Forms.ToolStripButton
    Private WithEvents ZoomOutButton2 As System.Windows.Forms.ToolStripButton
    Private WithEvents ZoomInButton As System.Windows.Forms.ToolStripButton
    Private WithEvents PanButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ScaleTextBox As System.Windows.Forms.ToolStripTextBox
    Private WithEvents ZoomOutButton As System.Windows.Forms.ToolStripButton
    Private WithEvents ResetZoomButton As System.Windows.Forms.ToolStripButton
    Private WithEvents MovePointButton As System.Windows.Forms.ToolStripButton
    Private WithEvents AddPointButton As System.Windows.Forms.ToolStripButton
    Private WithEvents UndoButton As System.Windows.Forms.ToolStripButton
    Private WithEvents ProfileButton As System.Windows.Forms.ToolStripButton
    Private WithEvents DeletePointButton As System.Windows.Forms.ToolStripButton
    Private WithEvents AnimateButton As System.Windows.Forms.ToolStripButton
    Private WithEvents SelectButton As System.Windows.Forms.ToolStripButton
    Private WithEvents ClearButton As System.Windows.Forms.ToolStripButton
    Private WithEvents ExpandButton As System.Windows.Forms.ToolStripButton
    Private WithEvents CollapseButton As System.Windows.Forms.ToolStripButton
    Private WithEvents PrintPreviewButton As System.Windows.Forms.ToolStripButton
    Private WithEvents ProfileToolButton As System.Windows.Forms.ToolStripButton
    Private WithEvents ExtentButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog
    Private WithEvents ProfileColumn As BrightIdeasSoftware.OLVColumn

End Class
End Namespace
