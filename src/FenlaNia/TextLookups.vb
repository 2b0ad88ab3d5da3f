Imports SurfaceTools

Namespace FenlaNia
''' <summary>
''' The numbered text lookups the wizard forms call unqualified. Each one is
''' StringTable.GetString, so it gives the id as text, never a table text.
''' </summary>
Public Module TextLookups

    Public ReadOnly ET_Text As Func(Of Integer, String) = AddressOf StringTable.GetString
    Public ReadOnly ET_GetTipText As Func(Of Integer, String) = AddressOf StringTable.GetString
    Public ReadOnly LoadResString As Func(Of Integer, String) = AddressOf StringTable.GetString
    Public ReadOnly Message As Func(Of Integer, String) = AddressOf StringTable.GetString

    ''' <summary>The tables ReadString reads from.</summary>
    Public Const m_ETS As String = "ETS"
    Public Const m_ETS_Labels As String = "ETS_Labels"
    Public Const m_ETS_Labels_Help As String = "ETS_Labels_Help"

    ''' <summary>Entry id of one of the tables above: the table name and the id, so the tables
    ''' stay told apart.</summary>
    Public Function ReadString(ByVal table As String, ByVal id As Integer) As String
        Return table & "." & StringTable.GetString(id)
    End Function

    ' The numbered texts ETS_GPModifyESRITIN reads by name.
    Public ReadOnly Property mod208 As String = StringTable.GetString(208)
    Public ReadOnly Property mod2617 As String = StringTable.GetString(2617)
    Public ReadOnly Property mod30062 As String = StringTable.GetString(30062)
    Public ReadOnly Property mod31004 As String = StringTable.GetString(31004)
    Public ReadOnly Property mod31078 As String = StringTable.GetString(31078)
    Public ReadOnly Property mod31097 As String = StringTable.GetString(31097)
    Public ReadOnly Property mod31898 As String = StringTable.GetString(31898)
    Public ReadOnly Property mod31913 As String = StringTable.GetString(31913)
    Public ReadOnly Property mod31948 As String = StringTable.GetString(31948)
    Public ReadOnly Property mod31965 As String = StringTable.GetString(31965)
    Public ReadOnly Property mod32034 As String = StringTable.GetString(32034)
    Public ReadOnly Property mod32037 As String = StringTable.GetString(32037)
    Public ReadOnly Property mod33611 As String = StringTable.GetString(33611)
    Public ReadOnly Property mod34339 As String = StringTable.GetString(34339)
    Public ReadOnly Property mod34360 As String = StringTable.GetString(34360)
    Public ReadOnly Property mod34500 As String = StringTable.GetString(34500)
    Public ReadOnly Property mod34634 As String = StringTable.GetString(34634)
    Public ReadOnly Property mod34665 As String = StringTable.GetString(34665)
    Public ReadOnly Property mod34702 As String = StringTable.GetString(34702)
    Public ReadOnly Property mod34739 As String = StringTable.GetString(34739)
    Public ReadOnly Property mod34762 As String = StringTable.GetString(34762)
    Public ReadOnly Property mod35022 As String = StringTable.GetString(35022)
    Public ReadOnly Property mod35854 As String = StringTable.GetString(35854)
    Public ReadOnly Property mod35901 As String = StringTable.GetString(35901)
    Public ReadOnly Property mod35930 As String = StringTable.GetString(35930)
    Public ReadOnly Property mod35959 As String = StringTable.GetString(35959)

End Module

''' <summary>Ids frmTinVolume hands to ET_GetTipText.</summary>
Public NotInheritable Class Constants
    Private Sub New()
    End Sub
    Public Const cERRMessageID As Integer = 87155
End Class
End Namespace
