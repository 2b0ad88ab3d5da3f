Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' Shows the log that LogModule writes. The text comes from LogModule.ET_ReadLog, so the dialog
''' reads the same file, and Clear goes through LogModule.ET_ClearLog, which leaves only the two
''' header lines.
''' </summary>
Public Class LogDialog

    Private Sub LogDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ShowLog()
    End Sub

    ''' <summary>
    ''' A missing or unreadable log shows an empty box. ET_ReadLog puts a newline before every line,
    ''' so the first one is dropped.
    ''' </summary>
    Private Sub ShowLog()
        Dim strLog As String = String.Empty

        If LogModule.ET_ReadLog(strLog) Then
            If strLog.StartsWith(vbNewLine) Then strLog = strLog.Substring(vbNewLine.Length)
            txtLog.Text = strLog
        Else
            txtLog.Text = String.Empty
        End If

        ' Show the end of the log, where the newest entries are.
        txtLog.SelectionStart = txtLog.TextLength
        txtLog.ScrollToCaret()
    End Sub

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        ' ET_ClearLog reports its own failures; the box is read again either way.
        LogModule.ET_ClearLog()
        ShowLog()
    End Sub

End Class
End Namespace
