Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' Asks for the station at which label points are added to the chart. The caller shows the line
''' length in lblProfileLength and reads txtLocation after OK.
''' </summary>
Public Class frmETS_AddLabel

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' OK closes the dialog only for a number from 0 to the line length. When lblProfileLength holds
    ''' no number, only the lower bound is checked.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim dStation As Double
            Dim dLength As Double
            If Not Double.TryParse(txtLocation.Text, dStation) OrElse dStation < 0 Then
                MsgBox("The station must be a number of 0 or more.", MsgBoxStyle.OkOnly)
                txtLocation.Focus()
                Exit Sub
            End If
            If Double.TryParse(lblProfileLength.Text, dLength) AndAlso dStation > dLength Then
                MsgBox("The station must not be beyond the end of the profile (" & lblProfileLength.Text & ").", MsgBoxStyle.OkOnly)
                txtLocation.Focus()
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
