Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' Licence request box of the floating mode (ETSRequest). It shows the key and the value that the
''' licence form hands back for this computer, for the user to send to the vendor, and can write
''' them to a Registration.dat file. It only reads what IsLicensed returns; it changes no licence
''' state.
''' </summary>
Public Class RequestForm

    ''' <summary>
    ''' ETSRequest creates the shared licence form before it opens this box; it is created here as
    ''' well when missing, the same way.
    ''' </summary>
    Private Sub RequestForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strKey As String = String.Empty
        Dim strVal As String = String.Empty

        Try
            If AppGlobals.GenerationForm Is Nothing Then AppGlobals.GenerationForm = New ETS40_92.STE_GenFRClass
            AppGlobals.GenerationForm.IsLicensed(strKey, strVal)
        Catch ex As Exception
            LogModule.ET_WriteLogEntry(ex.Message, "RequestForm", False)
        End Try

        txtKey.Text = strKey
        txtValue.Text = strVal
        SaveButton.Enabled = (strKey <> String.Empty Or strVal <> String.Empty)
    End Sub

    ''' <summary>
    ''' Writes the key and the value, one per line, to the file the user picks.
    ''' </summary>
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        If SaveDialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

        Try
            System.IO.File.WriteAllText(SaveDialog.FileName, "Key=" & txtKey.Text & vbCrLf & "Value=" & txtValue.Text & vbCrLf)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

End Class
End Namespace
