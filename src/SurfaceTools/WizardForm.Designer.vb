Namespace SurfaceTools
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WizardForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._picLogo = New System.Windows.Forms.PictureBox
        Me._btnExpand = New System.Windows.Forms.Button
        Me._pnlWizards = New System.Windows.Forms.Panel
        Me._dgvWizards = New System.Windows.Forms.DataGridView
        Me._wizName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me._wizRun = New System.Windows.Forms.DataGridViewImageColumn
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn
        Me._bndBasic = New System.Windows.Forms.Button
        Me._bndSurface = New System.Windows.Forms.Button
        Me._bndGeoproc = New System.Windows.Forms.Button
        Me._bndPoints = New System.Windows.Forms.Button
        Me._bndPolylines = New System.Windows.Forms.Button
        Me._bndPolygons = New System.Windows.Forms.Button
        Me._bnd3DChars = New System.Windows.Forms.Button
        Me._bndLinref = New System.Windows.Forms.Button
        Me._bndConvert = New System.Windows.Forms.Button
        Me._bndMisc = New System.Windows.Forms.Button
        Me._grpGo = New System.Windows.Forms.GroupBox
        Me._btnGo = New System.Windows.Forms.Button
        Me._grpHelp = New System.Windows.Forms.GroupBox
        Me._btnAbout = New System.Windows.Forms.Button
        Me._btnSettings = New System.Windows.Forms.Button
        Me._btnLog = New System.Windows.Forms.Button
        Me._btnRegister = New System.Windows.Forms.Button
        Me._btnRequest = New System.Windows.Forms.Button
        Me._pnlHelp = New System.Windows.Forms.Panel
        Me._helpBrowser = New System.Windows.Forms.WebBrowser
        CType(Me._picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._pnlWizards.SuspendLayout()
        CType(Me._dgvWizards, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._grpGo.SuspendLayout()
        Me._grpHelp.SuspendLayout()
        Me._pnlHelp.SuspendLayout()
        Me.SuspendLayout()
        '
        '_picLogo
        '
        Me._picLogo.Location = New System.Drawing.Point(4, 4)
        Me._picLogo.Name = "_picLogo"
        Me._picLogo.Size = New System.Drawing.Size(136, 48)
        Me._picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._picLogo.TabIndex = 0
        Me._picLogo.TabStop = False
        '
        '_btnExpand
        '
        Me._btnExpand.Location = New System.Drawing.Point(144, 14)
        Me._btnExpand.Name = "_btnExpand"
        Me._btnExpand.Size = New System.Drawing.Size(28, 28)
        Me._btnExpand.TabIndex = 1
        '
        '_pnlWizards
        '
        Me._pnlWizards.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._pnlWizards.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._pnlWizards.Controls.Add(Me._dgvWizards)
        Me._pnlWizards.Controls.Add(Me._bndMisc)
        Me._pnlWizards.Controls.Add(Me._bndConvert)
        Me._pnlWizards.Controls.Add(Me._bndLinref)
        Me._pnlWizards.Controls.Add(Me._bnd3DChars)
        Me._pnlWizards.Controls.Add(Me._bndPolygons)
        Me._pnlWizards.Controls.Add(Me._bndPolylines)
        Me._pnlWizards.Controls.Add(Me._bndPoints)
        Me._pnlWizards.Controls.Add(Me._bndGeoproc)
        Me._pnlWizards.Controls.Add(Me._bndSurface)
        Me._pnlWizards.Controls.Add(Me._bndBasic)
        Me._pnlWizards.Location = New System.Drawing.Point(4, 56)
        Me._pnlWizards.Name = "_pnlWizards"
        Me._pnlWizards.Size = New System.Drawing.Size(168, 335)
        Me._pnlWizards.TabIndex = 2
        '
        '_dgvWizards
        '
        Me._dgvWizards.AllowUserToAddRows = False
        Me._dgvWizards.AllowUserToDeleteRows = False
        Me._dgvWizards.AllowUserToResizeRows = False
        Me._dgvWizards.BackgroundColor = System.Drawing.SystemColors.Window
        Me._dgvWizards.ColumnHeadersVisible = False
        Me._dgvWizards.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me._wizName, Me._wizRun})
        Me._dgvWizards.Dock = System.Windows.Forms.DockStyle.Fill
        Me._dgvWizards.MultiSelect = False
        Me._dgvWizards.Name = "_dgvWizards"
        Me._dgvWizards.ReadOnly = True
        Me._dgvWizards.RowHeadersVisible = False
        Me._dgvWizards.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me._dgvWizards.TabIndex = 10
        '
        '_wizName
        '
        Me._wizName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me._wizName.HeaderText = "Wizard"
        Me._wizName.Name = "_wizName"
        Me._wizName.ReadOnly = True
        '
        '_wizRun
        '
        Me._wizRun.HeaderText = "Run"
        Me._wizRun.Name = "_wizRun"
        Me._wizRun.ReadOnly = True
        Me._wizRun.Width = 28
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.HeaderText = "Run"
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Width = 28
        '
        '_bndBasic
        '
        Me._bndBasic.Dock = System.Windows.Forms.DockStyle.Top
        Me._bndBasic.Name = "_bndBasic"
        Me._bndBasic.Size = New System.Drawing.Size(166, 24)
        Me._bndBasic.TabIndex = 0
        Me._bndBasic.Tag = 1
        Me._bndBasic.Text = "Basic"
        Me._bndBasic.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_bndSurface
        '
        Me._bndSurface.Dock = System.Windows.Forms.DockStyle.Top
        Me._bndSurface.Name = "_bndSurface"
        Me._bndSurface.Size = New System.Drawing.Size(166, 24)
        Me._bndSurface.TabIndex = 1
        Me._bndSurface.Tag = 2
        Me._bndSurface.Text = "Surface"
        Me._bndSurface.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_bndGeoproc
        '
        Me._bndGeoproc.Dock = System.Windows.Forms.DockStyle.Top
        Me._bndGeoproc.Name = "_bndGeoproc"
        Me._bndGeoproc.Size = New System.Drawing.Size(166, 24)
        Me._bndGeoproc.TabIndex = 2
        Me._bndGeoproc.Tag = 3
        Me._bndGeoproc.Text = "Geoprocessing"
        Me._bndGeoproc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_bndPoints
        '
        Me._bndPoints.Dock = System.Windows.Forms.DockStyle.Top
        Me._bndPoints.Name = "_bndPoints"
        Me._bndPoints.Size = New System.Drawing.Size(166, 24)
        Me._bndPoints.TabIndex = 3
        Me._bndPoints.Tag = 4
        Me._bndPoints.Text = "Points"
        Me._bndPoints.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_bndPolylines
        '
        Me._bndPolylines.Dock = System.Windows.Forms.DockStyle.Top
        Me._bndPolylines.Name = "_bndPolylines"
        Me._bndPolylines.Size = New System.Drawing.Size(166, 24)
        Me._bndPolylines.TabIndex = 4
        Me._bndPolylines.Tag = 5
        Me._bndPolylines.Text = "Polylines"
        Me._bndPolylines.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_bndPolygons
        '
        Me._bndPolygons.Dock = System.Windows.Forms.DockStyle.Top
        Me._bndPolygons.Name = "_bndPolygons"
        Me._bndPolygons.Size = New System.Drawing.Size(166, 24)
        Me._bndPolygons.TabIndex = 5
        Me._bndPolygons.Tag = 6
        Me._bndPolygons.Text = "Polygons"
        Me._bndPolygons.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_bnd3DChars
        '
        Me._bnd3DChars.Dock = System.Windows.Forms.DockStyle.Top
        Me._bnd3DChars.Name = "_bnd3DChars"
        Me._bnd3DChars.Size = New System.Drawing.Size(166, 24)
        Me._bnd3DChars.TabIndex = 6
        Me._bnd3DChars.Tag = 7
        Me._bnd3DChars.Text = "3D characteristics"
        Me._bnd3DChars.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_bndLinref
        '
        Me._bndLinref.Dock = System.Windows.Forms.DockStyle.Top
        Me._bndLinref.Name = "_bndLinref"
        Me._bndLinref.Size = New System.Drawing.Size(166, 24)
        Me._bndLinref.TabIndex = 7
        Me._bndLinref.Tag = 8
        Me._bndLinref.Text = "Linear referencing"
        Me._bndLinref.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_bndConvert
        '
        Me._bndConvert.Dock = System.Windows.Forms.DockStyle.Top
        Me._bndConvert.Name = "_bndConvert"
        Me._bndConvert.Size = New System.Drawing.Size(166, 24)
        Me._bndConvert.TabIndex = 8
        Me._bndConvert.Tag = 9
        Me._bndConvert.Text = "Convert"
        Me._bndConvert.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_bndMisc
        '
        Me._bndMisc.Dock = System.Windows.Forms.DockStyle.Top
        Me._bndMisc.Name = "_bndMisc"
        Me._bndMisc.Size = New System.Drawing.Size(166, 24)
        Me._bndMisc.TabIndex = 9
        Me._bndMisc.Tag = 10
        Me._bndMisc.Text = "Miscellaneous"
        Me._bndMisc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_grpGo
        '
        Me._grpGo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._grpGo.Controls.Add(Me._btnGo)
        Me._grpGo.Location = New System.Drawing.Point(4, 395)
        Me._grpGo.Name = "_grpGo"
        Me._grpGo.Size = New System.Drawing.Size(168, 50)
        Me._grpGo.TabIndex = 3
        Me._grpGo.TabStop = False
        Me._grpGo.Text = "Run"
        '
        '_btnGo
        '
        Me._btnGo.Location = New System.Drawing.Point(8, 18)
        Me._btnGo.Name = "_btnGo"
        Me._btnGo.Size = New System.Drawing.Size(152, 24)
        Me._btnGo.TabIndex = 0
        Me._btnGo.Text = "Go"
        '
        '_grpHelp
        '
        Me._grpHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._grpHelp.Controls.Add(Me._btnAbout)
        Me._grpHelp.Controls.Add(Me._btnSettings)
        Me._grpHelp.Controls.Add(Me._btnLog)
        Me._grpHelp.Controls.Add(Me._btnRegister)
        Me._grpHelp.Controls.Add(Me._btnRequest)
        Me._grpHelp.Location = New System.Drawing.Point(4, 447)
        Me._grpHelp.Name = "_grpHelp"
        Me._grpHelp.Size = New System.Drawing.Size(168, 110)
        Me._grpHelp.TabIndex = 4
        Me._grpHelp.TabStop = False
        Me._grpHelp.Text = "Help"
        '
        '_btnAbout
        '
        Me._btnAbout.Location = New System.Drawing.Point(8, 18)
        Me._btnAbout.Name = "_btnAbout"
        Me._btnAbout.Size = New System.Drawing.Size(48, 24)
        Me._btnAbout.TabIndex = 0
        Me._btnAbout.Text = "About"
        '
        '_btnSettings
        '
        Me._btnSettings.Location = New System.Drawing.Point(60, 18)
        Me._btnSettings.Name = "_btnSettings"
        Me._btnSettings.Size = New System.Drawing.Size(48, 24)
        Me._btnSettings.TabIndex = 1
        Me._btnSettings.Text = "Settings"
        '
        '_btnLog
        '
        Me._btnLog.Location = New System.Drawing.Point(112, 18)
        Me._btnLog.Name = "_btnLog"
        Me._btnLog.Size = New System.Drawing.Size(48, 24)
        Me._btnLog.TabIndex = 2
        Me._btnLog.Text = "Log"
        '
        '_btnRegister
        '
        Me._btnRegister.Location = New System.Drawing.Point(8, 48)
        Me._btnRegister.Name = "_btnRegister"
        Me._btnRegister.Size = New System.Drawing.Size(152, 24)
        Me._btnRegister.TabIndex = 3
        Me._btnRegister.Text = "Register"
        '
        '_btnRequest
        '
        Me._btnRequest.Location = New System.Drawing.Point(8, 78)
        Me._btnRequest.Name = "_btnRequest"
        Me._btnRequest.Size = New System.Drawing.Size(152, 24)
        Me._btnRequest.TabIndex = 4
        Me._btnRequest.Text = "Request"
        '
        '_pnlHelp
        '
        Me._pnlHelp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._pnlHelp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._pnlHelp.Controls.Add(Me._helpBrowser)
        Me._pnlHelp.Location = New System.Drawing.Point(178, 4)
        Me._pnlHelp.Name = "_pnlHelp"
        Me._pnlHelp.Size = New System.Drawing.Size(402, 553)
        Me._pnlHelp.TabIndex = 5
        '
        '_helpBrowser
        '
        Me._helpBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me._helpBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me._helpBrowser.Name = "_helpBrowser"
        Me._helpBrowser.TabIndex = 0
        '
        'WizardForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 561)
        Me.Controls.Add(Me._picLogo)
        Me.Controls.Add(Me._btnExpand)
        Me.Controls.Add(Me._pnlWizards)
        Me.Controls.Add(Me._grpGo)
        Me.Controls.Add(Me._grpHelp)
        Me.Controls.Add(Me._pnlHelp)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "WizardForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Wizards"
        CType(Me._picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me._pnlWizards.ResumeLayout(False)
        CType(Me._dgvWizards, System.ComponentModel.ISupportInitialize).EndInit()
        Me._grpGo.ResumeLayout(False)
        Me._grpHelp.ResumeLayout(False)
        Me._pnlHelp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _btnRequest As System.Windows.Forms.Button
    Friend WithEvents DataGridViewImageColumn1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents _btnLog As System.Windows.Forms.Button
    Friend WithEvents _helpBrowser As System.Windows.Forms.WebBrowser
    Public WithEvents _picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents _pnlWizards As System.Windows.Forms.Panel
    Friend WithEvents _bndPoints As System.Windows.Forms.Button
    Friend WithEvents _bndConvert As System.Windows.Forms.Button
    Friend WithEvents _bndPolygons As System.Windows.Forms.Button
    Friend WithEvents _bndPolylines As System.Windows.Forms.Button
    Friend WithEvents _dgvWizards As System.Windows.Forms.DataGridView
    Friend WithEvents _grpGo As System.Windows.Forms.GroupBox
    Friend WithEvents _btnGo As System.Windows.Forms.Button
    Friend WithEvents _grpHelp As System.Windows.Forms.GroupBox
    Friend WithEvents _btnAbout As System.Windows.Forms.Button
    Friend WithEvents _btnRegister As System.Windows.Forms.Button
    Friend WithEvents _pnlHelp As System.Windows.Forms.Panel
    Friend WithEvents _bnd3DChars As System.Windows.Forms.Button
    Friend WithEvents _bndMisc As System.Windows.Forms.Button
    Friend WithEvents _bndLinref As System.Windows.Forms.Button
    Friend WithEvents _bndBasic As System.Windows.Forms.Button
    Friend WithEvents _bndGeoproc As System.Windows.Forms.Button
    Friend WithEvents _bndSurface As System.Windows.Forms.Button
    Friend WithEvents _wizName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _wizRun As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents _btnExpand As System.Windows.Forms.Button
    Friend WithEvents _btnSettings As System.Windows.Forms.Button
End Class
End Namespace
