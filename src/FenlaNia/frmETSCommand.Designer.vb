Namespace FenlaNia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETSCommand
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
        Me.pnlToolControl = New System.Windows.Forms.Panel
        Me.btnWizards = New System.Windows.Forms.Button
        Me.pnlToolControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlToolControl
        '
        Me.pnlToolControl.Controls.Add(Me.btnWizards)
        Me.pnlToolControl.Location = New System.Drawing.Point(0, 0)
        Me.pnlToolControl.Name = "pnlToolControl"
        Me.pnlToolControl.Size = New System.Drawing.Size(24, 24)
        Me.pnlToolControl.TabIndex = 0
        '
        'btnWizards
        '
        Me.btnWizards.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnWizards.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWizards.FlatAppearance.BorderSize = 0
        Me.btnWizards.Location = New System.Drawing.Point(0, 0)
        Me.btnWizards.Name = "btnWizards"
        Me.btnWizards.Size = New System.Drawing.Size(24, 24)
        Me.btnWizards.TabIndex = 0
        '
        'frmETSCommand
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(24, 24)
        Me.Controls.Add(Me.pnlToolControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmETSCommand"
        Me.ShowInTaskbar = False
        Me.Text = "frmETSCommand"
        Me.pnlToolControl.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlToolControl As System.Windows.Forms.Panel
    Friend WithEvents btnWizards As System.Windows.Forms.Button
End Class
End Namespace
