Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' Asks for the profile project file to open. The caller reads tbFileName after OK, which is only
''' possible for a file that exists.
''' </summary>
Public Class frmETS_OpenProject

    ' The profile window that opened the dialog; its file dialog is used for browsing
    Private cfMain As frmETS_Profile

    Public Sub New(ByRef mainForm As frmETS_Profile)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        cfMain = mainForm
    End Sub

    ''' <summary>
    ''' Browses with the profile window's own open dialog, so its filter and last folder are kept
    ''' between uses. A dialog of this form's own is used when the window has none.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            Dim fileDialog As System.Windows.Forms.OpenFileDialog = Nothing
            If Not cfMain Is Nothing Then fileDialog = cfMain.OpenFileDialog
            If fileDialog Is Nothing Then
                fileDialog = New System.Windows.Forms.OpenFileDialog
                fileDialog.Filter = "Text Files(*.txt)|*.txt|All Files(*.*)|*.*"
            End If
            If tbFileName.Text <> String.Empty Then fileDialog.FileName = tbFileName.Text
            If fileDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                tbFileName.Text = fileDialog.FileName
            End If
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".cmdBrowse_Click", False)
        End Try
    End Sub

    Private Sub tbFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFileName.TextChanged
        cmdOK.Enabled = (tbFileName.Text.Trim <> String.Empty)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            tbFileName.Text = tbFileName.Text.Trim
            If Not System.IO.File.Exists(tbFileName.Text) Then
                MsgBox("The file does not exist: " & tbFileName.Text, MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".cmdOK_Click", False)
        End Try
    End Sub

End Class
End Namespace
