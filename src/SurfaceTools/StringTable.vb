Namespace SurfaceTools
''' <summary>
''' The numbered text table. Every other name below is GetString itself (called as
''' StringTable.vj(n) and so on), which gives the id as text: the ids stay told apart, and no
''' table text is shipped. A class, not a module, so that short names such as str stay
''' qualified and never hide Microsoft.VisualBasic.Str.
''' </summary>
Public NotInheritable Class StringTable

    Private Sub New()
    End Sub

    ''' <summary>The text of entry id: the id itself.</summary>
    Public Shared Function GetString(ByVal id As Integer) As String
        Return CStr(id)
    End Function

    Public Shared ReadOnly vj As Func(Of Integer, String) = AddressOf GetString
    Public Shared ReadOnly ET_GetS As Func(Of Integer, String) = AddressOf GetString
    Public Shared ReadOnly ET_GetStringResource As Func(Of Integer, String) = AddressOf GetString
    Public Shared ReadOnly ET_GetText As Func(Of Integer, String) = AddressOf GetString
    Public Shared ReadOnly ET_ReadString As Func(Of Integer, String) = AddressOf GetString
    Public Shared ReadOnly ET_TextPrepare As Func(Of Integer, String) = AddressOf GetString
    Public Shared ReadOnly GetResString As Func(Of Integer, String) = AddressOf GetString
    Public Shared ReadOnly pgetString As Func(Of Integer, String) = AddressOf GetString
    Public Shared ReadOnly pub_Deutsch As Func(Of Integer, String) = AddressOf GetString
    Public Shared ReadOnly str As Func(Of Integer, String) = AddressOf GetString
    Public Shared ReadOnly ETSMessages40 As Func(Of Integer, String) = AddressOf GetString

End Class

''' <summary>The same numbered table under the name SurfaceGeometry uses.</summary>
Public NotInheritable Class ResourceStrings

    Private Sub New()
    End Sub

    Public Shared Function GetString(ByVal id As Integer) As String
        Return StringTable.GetString(id)
    End Function

End Class

''' <summary>The numbered lookup RasterOperations calls unqualified.</summary>
Public Module TextLookup

    Public Function ET_GetString(ByVal id As Integer) As String
        Return StringTable.GetString(id)
    End Function

End Module
End Namespace
