Namespace FenlaNia
''' <summary>
''' What the profile window's symbology dialogs share.
''' </summary>
Friend Module OptionFormTools
    ''' <summary>
    ''' Fills a combo with names and selects the first one the test accepts, or the first entry
    ''' when none does.
    ''' </summary>
    Friend Sub FillCombo(ByVal combo As System.Windows.Forms.ComboBox, ByVal names() As String, ByVal isCurrent As Func(Of String, Boolean))
        combo.Items.Clear()
        combo.Items.AddRange(names)
        combo.SelectedIndex = 0
        For i As Integer = 0 To names.Length - 1
            If isCurrent(names(i)) Then
                combo.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub
End Module
End Namespace
