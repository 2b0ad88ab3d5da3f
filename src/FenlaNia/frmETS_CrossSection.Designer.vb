Namespace FenlaNia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETS_CrossSection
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
        Me.lblCurProfileLenCaption = New System.Windows.Forms.Label
        Me.lblCurProfileLen = New System.Windows.Forms.Label
        Me.lblProfileLength = New System.Windows.Forms.Label
        Me.txtProfileLength = New System.Windows.Forms.TextBox
        Me.lblProfileHalfWidth = New System.Windows.Forms.Label
        Me.txtProfileHalfWidth = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblCurProfileLenCaption
        '
        Me.lblCurProfileLenCaption.AutoSize = True
        Me.lblCurProfileLenCaption.Location = New System.Drawing.Point(12, 15)
        Me.lblCurProfileLenCaption.Name = "lblCurProfileLenCaption"
        Me.lblCurProfileLenCaption.TabIndex = 0
        Me.lblCurProfileLenCaption.Text = "Current profile length:"
        '
        'lblCurProfileLen
        '
        Me.lblCurProfileLen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCurProfileLen.Location = New System.Drawing.Point(160, 12)
        Me.lblCurProfileLen.Name = "lblCurProfileLen"
        Me.lblCurProfileLen.Size = New System.Drawing.Size(120, 20)
        Me.lblCurProfileLen.TabIndex = 1
        Me.lblCurProfileLen.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblProfileLength
        '
        Me.lblProfileLength.AutoSize = True
        Me.lblProfileLength.Location = New System.Drawing.Point(12, 41)
        Me.lblProfileLength.Name = "lblProfileLength"
        Me.lblProfileLength.TabIndex = 2
        Me.lblProfileLength.Text = "Cross section length:"
        '
        'txtProfileLength
        '
        Me.txtProfileLength.Location = New System.Drawing.Point(160, 38)
        Me.txtProfileLength.Name = "txtProfileLength"
        Me.txtProfileLength.Size = New System.Drawing.Size(120, 20)
        Me.txtProfileLength.TabIndex = 3
        Me.txtProfileLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblProfileHalfWidth
        '
        Me.lblProfileHalfWidth.AutoSize = True
        Me.lblProfileHalfWidth.Location = New System.Drawing.Point(12, 67)
        Me.lblProfileHalfWidth.Name = "lblProfileHalfWidth"
        Me.lblProfileHalfWidth.TabIndex = 4
        Me.lblProfileHalfWidth.Text = "Cross section half width:"
        '
        'txtProfileHalfWidth
        '
        Me.txtProfileHalfWidth.Location = New System.Drawing.Point(160, 64)
        Me.txtProfileHalfWidth.Name = "txtProfileHalfWidth"
        Me.txtProfileHalfWidth.Size = New System.Drawing.Size(120, 20)
        Me.txtProfileHalfWidth.TabIndex = 5
        Me.txtProfileHalfWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(124, 100)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(205, 100)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        '
        'frmETS_CrossSection
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(294, 135)
        Me.Controls.Add(Me.lblCurProfileLenCaption)
        Me.Controls.Add(Me.lblCurProfileLen)
        Me.Controls.Add(Me.lblProfileLength)
        Me.Controls.Add(Me.txtProfileLength)
        Me.Controls.Add(Me.lblProfileHalfWidth)
        Me.Controls.Add(Me.txtProfileHalfWidth)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETS_CrossSection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Cross Section"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCurProfileLenCaption As System.Windows.Forms.Label
    Friend WithEvents lblCurProfileLen As System.Windows.Forms.Label
    Friend WithEvents lblProfileLength As System.Windows.Forms.Label
    Friend WithEvents txtProfileLength As System.Windows.Forms.TextBox
    Friend WithEvents lblProfileHalfWidth As System.Windows.Forms.Label
    Friend WithEvents txtProfileHalfWidth As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
End Namespace
