Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' Asks for the two values of a cross-section run along the profile line: the cross-section length
''' (txtProfileLength) and its half width (txtProfileHalfWidth). lblCurProfileLen shows the length
''' of the current line. The caller reads both boxes after OK.
''' </summary>
Public Class frmETS_CrossSection

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' OK closes the dialog only when both values are numbers greater than 0.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            Dim dValue As Double
            If Not Double.TryParse(txtProfileLength.Text, dValue) OrElse dValue <= 0 Then
                MsgBox("The cross section length must be a number greater than 0.", MsgBoxStyle.OkOnly)
                txtProfileLength.Focus()
                Exit Sub
            End If
            If Not Double.TryParse(txtProfileHalfWidth.Text, dValue) OrElse dValue <= 0 Then
                MsgBox("The half width must be a number greater than 0.", MsgBoxStyle.OkOnly)
                txtProfileHalfWidth.Focus()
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
