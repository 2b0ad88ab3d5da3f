Namespace FenlaNia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_SampleDistance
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
        Me.lblPline = New System.Windows.Forms.Label
        Me.txtPline = New System.Windows.Forms.TextBox
        Me.lblSampleDistance = New System.Windows.Forms.Label
        Me.txtSampleDistance = New System.Windows.Forms.TextBox
        Me.lblNodes = New System.Windows.Forms.Label
        Me.txtTotNodes = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblPline
        '
        Me.lblPline.AutoSize = True
        Me.lblPline.Location = New System.Drawing.Point(12, 15)
        Me.lblPline.Name = "lblPline"
        Me.lblPline.TabIndex = 0
        Me.lblPline.Text = "Profile line length:"
        '
        'txtPline
        '
        Me.txtPline.Location = New System.Drawing.Point(140, 12)
        Me.txtPline.Name = "txtPline"
        Me.txtPline.ReadOnly = True
        Me.txtPline.Size = New System.Drawing.Size(120, 20)
        Me.txtPline.TabIndex = 1
        Me.txtPline.TabStop = False
        Me.txtPline.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSampleDistance
        '
        Me.lblSampleDistance.AutoSize = True
        Me.lblSampleDistance.Location = New System.Drawing.Point(12, 41)
        Me.lblSampleDistance.Name = "lblSampleDistance"
        Me.lblSampleDistance.TabIndex = 2
        Me.lblSampleDistance.Text = "Sample distance:"
        '
        'txtSampleDistance
        '
        Me.txtSampleDistance.Location = New System.Drawing.Point(140, 38)
        Me.txtSampleDistance.Name = "txtSampleDistance"
        Me.txtSampleDistance.Size = New System.Drawing.Size(120, 20)
        Me.txtSampleDistance.TabIndex = 3
        Me.txtSampleDistance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblNodes
        '
        Me.lblNodes.AutoSize = True
        Me.lblNodes.Location = New System.Drawing.Point(12, 67)
        Me.lblNodes.Name = "lblNodes"
        Me.lblNodes.TabIndex = 4
        Me.lblNodes.Text = "Number of samples:"
        '
        'txtTotNodes
        '
        Me.txtTotNodes.Location = New System.Drawing.Point(140, 64)
        Me.txtTotNodes.Name = "txtTotNodes"
        Me.txtTotNodes.ReadOnly = True
        Me.txtTotNodes.Size = New System.Drawing.Size(120, 20)
        Me.txtTotNodes.TabIndex = 5
        Me.txtTotNodes.TabStop = False
        Me.txtTotNodes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(104, 100)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(185, 100)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        '
        'frmETS_SampleDistance
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(274, 135)
        Me.Controls.Add(Me.lblPline)
        Me.Controls.Add(Me.txtPline)
        Me.Controls.Add(Me.lblSampleDistance)
        Me.Controls.Add(Me.txtSampleDistance)
        Me.Controls.Add(Me.lblNodes)
        Me.Controls.Add(Me.txtTotNodes)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_SampleDistance"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Sample Distance"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPline As System.Windows.Forms.Label
    Friend WithEvents txtPline As System.Windows.Forms.TextBox
    Friend WithEvents lblSampleDistance As System.Windows.Forms.Label
    Friend WithEvents txtSampleDistance As System.Windows.Forms.TextBox
    Friend WithEvents lblNodes As System.Windows.Forms.Label
    Friend WithEvents txtTotNodes As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
