Namespace SurfaceTools
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SurfaceLayerComboForm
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
        Me.cboSurfaceLayer = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'cboSurfaceLayer
        '
        Me.cboSurfaceLayer.FormattingEnabled = True
        Me.cboSurfaceLayer.Location = New System.Drawing.Point(0, 0)
        Me.cboSurfaceLayer.Name = "cboSurfaceLayer"
        Me.cboSurfaceLayer.Size = New System.Drawing.Size(160, 21)
        Me.cboSurfaceLayer.Sorted = False
        Me.cboSurfaceLayer.TabIndex = 0
        '
        'SurfaceLayerComboForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(160, 21)
        Me.Controls.Add(Me.cboSurfaceLayer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "SurfaceLayerComboForm"
        Me.ShowInTaskbar = False
        Me.Text = "SurfaceLayerComboForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboSurfaceLayer As System.Windows.Forms.ComboBox
End Class
End Namespace
