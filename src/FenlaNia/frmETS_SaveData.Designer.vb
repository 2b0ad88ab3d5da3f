Namespace FenlaNia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_SaveData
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
        Me.lblSurface = New System.Windows.Forms.Label
        Me.cmbSurface = New System.Windows.Forms.ComboBox
        Me.lbSurfaces = New System.Windows.Forms.ListBox
        Me.cmdExport = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.FileSaveDialog = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        '
        'lblSurface
        '
        Me.lblSurface.AutoSize = True
        Me.lblSurface.Location = New System.Drawing.Point(12, 15)
        Me.lblSurface.Name = "lblSurface"
        Me.lblSurface.TabIndex = 0
        Me.lblSurface.Text = "Profile to export:"
        '
        'cmbSurface
        '
        Me.cmbSurface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSurface.FormattingEnabled = True
        Me.cmbSurface.Location = New System.Drawing.Point(12, 34)
        Me.cmbSurface.Name = "cmbSurface"
        Me.cmbSurface.Size = New System.Drawing.Size(260, 21)
        Me.cmbSurface.TabIndex = 1
        '
        'lbSurfaces
        '
        Me.lbSurfaces.FormattingEnabled = True
        Me.lbSurfaces.Location = New System.Drawing.Point(12, 34)
        Me.lbSurfaces.Name = "lbSurfaces"
        Me.lbSurfaces.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbSurfaces.Size = New System.Drawing.Size(260, 95)
        Me.lbSurfaces.TabIndex = 2
        Me.lbSurfaces.Visible = False
        '
        'cmdExport
        '
        Me.cmdExport.Enabled = False
        Me.cmdExport.Location = New System.Drawing.Point(116, 145)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Size = New System.Drawing.Size(75, 23)
        Me.cmdExport.TabIndex = 3
        Me.cmdExport.Text = "Export..."
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(197, 145)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        '
        'FileSaveDialog
        '
        Me.FileSaveDialog.DefaultExt = "csv"
        Me.FileSaveDialog.Filter = "CSV Files(*.csv)|*.csv|Text Files(*.txt)|*.txt"
        Me.FileSaveDialog.Title = "Export Profile Data"
        '
        'frmETS_SaveData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(284, 180)
        Me.Controls.Add(Me.lblSurface)
        Me.Controls.Add(Me.cmbSurface)
        Me.Controls.Add(Me.lbSurfaces)
        Me.Controls.Add(Me.cmdExport)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_SaveData"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export Profile Data"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSurface As System.Windows.Forms.Label
    Friend WithEvents cmbSurface As System.Windows.Forms.ComboBox
    Friend WithEvents lbSurfaces As System.Windows.Forms.ListBox
    Friend WithEvents cmdExport As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents FileSaveDialog As System.Windows.Forms.SaveFileDialog
End Class
End Namespace
