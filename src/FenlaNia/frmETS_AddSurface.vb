Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' Lets the user pick one more surface for the profile chart. The caller hands in the names that
''' can still be added (profNames) and reads cmbSurf.Text after OK.
''' </summary>
Public Class frmETS_AddSurface

    ' The surfaces offered, filled into the combo when the dialog loads
    Public profNames As List(Of String)

    ''' <summary>
    ''' mainForm is the profile window that opens the dialog; the choice itself is read back by it.
    ''' </summary>
    Public Sub New(ByRef mainForm As frmETS_Profile)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The first name is preselected, so OK works straight away when there is only one choice.
    ''' </summary>
    Private Sub frmETS_AddSurface_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            cmbSurf.Items.Clear()
            If Not profNames Is Nothing Then
                For Each sName As String In profNames
                    cmbSurf.Items.Add(sName)
                Next
            End If
            If cmbSurf.Items.Count > 0 Then cmbSurf.SelectedIndex = 0
            cmdOK.Enabled = (cmbSurf.Text <> String.Empty)
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".Load", False)
        End Try
    End Sub

    Private Sub cmbSurf_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSurf.SelectedIndexChanged
        cmdOK.Enabled = (cmbSurf.Text <> String.Empty)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            LogModule.ET_WriteLogEntry("Error: " & ex.Message & GeoUtilities.ET_GetVerString(), Me.Name & ".cmdOK_Click", False)
        End Try
    End Sub

End Class
End Namespace
