Namespace FenlaNia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_SaveInLayer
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
        Me.lblLayerCaption = New System.Windows.Forms.Label
        Me.lblLayerFile = New System.Windows.Forms.Label
        Me.lblFields = New System.Windows.Forms.Label
        Me.lbFields = New System.Windows.Forms.ListBox
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblLayerCaption
        '
        Me.lblLayerCaption.AutoSize = True
        Me.lblLayerCaption.Location = New System.Drawing.Point(12, 15)
        Me.lblLayerCaption.Name = "lblLayerCaption"
        Me.lblLayerCaption.TabIndex = 0
        Me.lblLayerCaption.Text = "Output layer:"
        '
        'lblLayerFile
        '
        Me.lblLayerFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLayerFile.Location = New System.Drawing.Point(100, 12)
        Me.lblLayerFile.Name = "lblLayerFile"
        Me.lblLayerFile.Size = New System.Drawing.Size(172, 20)
        Me.lblLayerFile.TabIndex = 1
        Me.lblLayerFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFields
        '
        Me.lblFields.AutoSize = True
        Me.lblFields.Location = New System.Drawing.Point(12, 44)
        Me.lblFields.Name = "lblFields"
        Me.lblFields.TabIndex = 2
        Me.lblFields.Text = "Profiles to write:"
        '
        'lbFields
        '
        Me.lbFields.FormattingEnabled = True
        Me.lbFields.Location = New System.Drawing.Point(12, 62)
        Me.lbFields.Name = "lbFields"
        Me.lbFields.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbFields.Size = New System.Drawing.Size(260, 95)
        Me.lbFields.TabIndex = 3
        '
        'cmdSave
        '
        Me.cmdSave.Enabled = False
        Me.cmdSave.Location = New System.Drawing.Point(116, 170)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdSave.TabIndex = 4
        Me.cmdSave.Text = "Save"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(197, 170)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        '
        'frmETS_SaveInLayer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(284, 205)
        Me.Controls.Add(Me.lblLayerCaption)
        Me.Controls.Add(Me.lblLayerFile)
        Me.Controls.Add(Me.lblFields)
        Me.Controls.Add(Me.lbFields)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_SaveInLayer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Save Profile In Layer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblLayerCaption As System.Windows.Forms.Label
    Friend WithEvents lblLayerFile As System.Windows.Forms.Label
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents lbFields As System.Windows.Forms.ListBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
