' Stand-in for the ESRI ArcObjects ADF base classes (ESRI.ArcGIS.ADF.BaseClasses) and component
' category registration (ESRI.ArcGIS.ADF.CATIDs): only what the project calls, written from its
' callers (see the README). The category registry is kept in memory for the ArcMap stand-in; it also
' calls the classes' register and unregister functions, as COM registration of an assembly does
' (Mono's RegistrationServices does not), for the start and the extension's installer.
Imports ESRI.ArcGIS.SystemUI

Namespace ESRI.ArcGIS.ADF.CATIDs
    ''' <summary>
    ''' Component categories: each registration as (category, key), in order. The key is the class's
    ''' registry key text as the caller wrote it; each entry is attributed to the class whose register
    ''' function made the call (ClassEntries).
    ''' </summary>
    Public Class ComponentCategory
        Public Shared ReadOnly Registrations As New List(Of KeyValuePair(Of String, String))
        Public Shared Sub Register(category As String, regKey As String)
            Registrations.Add(New KeyValuePair(Of String, String)(category, regKey))
        End Sub
        Public Shared Sub Unregister(category As String, regKey As String)
            Registrations.RemoveAll(Function(r) r.Key = category AndAlso r.Value = regKey)
        End Sub

        ''' <summary>The entries each class made in its register function when it last ran.</summary>
        Public Shared ReadOnly ClassEntries As New Dictionary(Of Type, List(Of KeyValuePair(Of String, String)))

        ''' <summary>The public classes of an assembly that have a register function (ComRegisterFunction).</summary>
        Public Shared Function ClassesOf(asm As Reflection.Assembly) As List(Of Type)
            Return asm.GetTypes().Where(Function(t) FunctionOf(t, GetType(Runtime.InteropServices.ComRegisterFunctionAttribute)) IsNot Nothing).ToList()
        End Function

        ''' <summary>
        ''' What COM registration of an assembly does for these categories (Mono's
        ''' RegistrationServices registers nothing): calls each class's register function with its
        ''' type, and notes the entries each class made. False when a register function failed.
        ''' </summary>
        Public Shared Function RegisterClasses(asm As Reflection.Assembly) As Boolean
            Dim ok As Boolean = True
            For Each t As Type In ClassesOf(asm)
                Dim before As Integer = Registrations.Count
                ok = CallFunction(t, GetType(Runtime.InteropServices.ComRegisterFunctionAttribute)) And ok
                ClassEntries(t) = Registrations.Skip(before).ToList()
            Next
            Return ok
        End Function

        ''' <summary>Calls each class's unregister function (ComUnregisterFunction), as unregistering the assembly does.</summary>
        Public Shared Function UnregisterClasses(asm As Reflection.Assembly) As Boolean
            Dim ok As Boolean = True
            For Each t As Type In ClassesOf(asm)
                If FunctionOf(t, GetType(Runtime.InteropServices.ComUnregisterFunctionAttribute)) IsNot Nothing Then
                    ok = CallFunction(t, GetType(Runtime.InteropServices.ComUnregisterFunctionAttribute)) And ok
                End If
            Next
            Return ok
        End Function

        ''' <summary>Whether an entry the class made in the category is still registered.</summary>
        Public Shared Function IsRegistered(t As Type, category As String) As Boolean
            Dim entries As List(Of KeyValuePair(Of String, String)) = Nothing
            Return ClassEntries.TryGetValue(t, entries) AndAlso entries.Any(Function(e) e.Key = category AndAlso Registrations.Contains(e))
        End Function

        Private Shared Function FunctionOf(t As Type, attribute As Type) As Reflection.MethodInfo
            Return t.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static).FirstOrDefault(Function(m) m.GetCustomAttributes(attribute, False).Length > 0)
        End Function

        Private Shared Function CallFunction(t As Type, attribute As Type) As Boolean
            Try
                FunctionOf(t, attribute).Invoke(Nothing, New Object() {t})
                Return True
            Catch ex As Exception
                Console.Error.WriteLine(attribute.Name.Replace("Attribute", "") & " " & t.FullName & ": " & If(ex.InnerException, ex).Message)
                Return False
            End Try
        End Function
    End Class
    Public Class MxCommands
        Public Shared Sub Register(regKey As String)
            ComponentCategory.Register("MxCommands", regKey)
        End Sub
        Public Shared Sub Unregister(regKey As String)
            ComponentCategory.Unregister("MxCommands", regKey)
        End Sub
    End Class
    Public Class MxCommandBars
        Public Shared Sub Register(regKey As String)
            ComponentCategory.Register("MxCommandBars", regKey)
        End Sub
        Public Shared Sub Unregister(regKey As String)
            ComponentCategory.Unregister("MxCommandBars", regKey)
        End Sub
    End Class
    Public Class GPFunctionFactories
        Public Shared Sub Register(regKey As String)
            ComponentCategory.Register("GPFunctionFactories", regKey)
        End Sub
        Public Shared Sub Unregister(regKey As String)
            ComponentCategory.Unregister("GPFunctionFactories", regKey)
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.ADF.BaseClasses
    ''' <summary>A command: its texts and state in protected fields, set by the subclass.</summary>
    Public MustInherit Class BaseCommand
        Implements ICommand
        Protected m_bitmap As System.Drawing.Bitmap
        Protected m_caption As String = ""
        Protected m_category As String = ""
        Protected m_checked As Boolean
        Protected m_enabled As Boolean = True
        Protected m_helpFile As String = ""
        Protected m_helpID As Integer
        Protected m_message As String = ""
        Protected m_name As String = ""
        Protected m_toolTip As String = ""

        Public Overridable ReadOnly Property Bitmap As Integer Implements ICommand.Bitmap
            Get
                Return If(m_bitmap Is Nothing, 0, m_bitmap.GetHbitmap().ToInt32())
            End Get
        End Property
        ''' <summary>The command's image, for the host's buttons.</summary>
        Public ReadOnly Property BitmapImage As System.Drawing.Bitmap
            Get
                Return m_bitmap
            End Get
        End Property
        Public Overridable ReadOnly Property Caption As String Implements ICommand.Caption
            Get
                Return m_caption
            End Get
        End Property
        Public Overridable ReadOnly Property Category As String Implements ICommand.Category
            Get
                Return m_category
            End Get
        End Property
        Public Overridable ReadOnly Property Checked As Boolean Implements ICommand.Checked
            Get
                Return m_checked
            End Get
        End Property
        Public Overridable ReadOnly Property Enabled As Boolean Implements ICommand.Enabled
            Get
                Return m_enabled
            End Get
        End Property
        Public Overridable ReadOnly Property HelpContextID As Integer Implements ICommand.HelpContextID
            Get
                Return m_helpID
            End Get
        End Property
        Public Overridable ReadOnly Property HelpFile As String Implements ICommand.HelpFile
            Get
                Return m_helpFile
            End Get
        End Property
        Public Overridable ReadOnly Property Message As String Implements ICommand.Message
            Get
                Return m_message
            End Get
        End Property
        Public Overridable ReadOnly Property Name As String Implements ICommand.Name
            Get
                Return m_name
            End Get
        End Property
        Public Overridable ReadOnly Property Tooltip As String Implements ICommand.Tooltip
            Get
                Return m_toolTip
            End Get
        End Property
        Public MustOverride Sub OnCreate(hook As Object) Implements ICommand.OnCreate
        Public Overridable Sub OnClick() Implements ICommand.OnClick
        End Sub
    End Class

    ''' <summary>A map tool: a command that takes the map view's mouse and key events while active.</summary>
    Public MustInherit Class BaseTool
        Inherits BaseCommand
        Implements ITool
        Protected m_cursor As System.Windows.Forms.Cursor
        Protected m_deactivate As Boolean = True

        Public Overridable ReadOnly Property Cursor As Integer Implements ITool.Cursor
            Get
                Return If(m_cursor Is Nothing, 0, m_cursor.Handle.ToInt32())
            End Get
        End Property
        ''' <summary>The tool's cursor, for the host's map view.</summary>
        Public ReadOnly Property CursorObject As System.Windows.Forms.Cursor
            Get
                Return m_cursor
            End Get
        End Property
        Public Overridable Function Deactivate() As Boolean Implements ITool.Deactivate
            Return m_deactivate
        End Function
        Public Overridable Function OnContextMenu(X As Integer, Y As Integer) As Boolean Implements ITool.OnContextMenu
            Return False
        End Function
        Public Overridable Sub OnDblClick() Implements ITool.OnDblClick
        End Sub
        Public Overridable Sub OnKeyDown(keyCode As Integer, Shift As Integer) Implements ITool.OnKeyDown
        End Sub
        Public Overridable Sub OnKeyUp(keyCode As Integer, Shift As Integer) Implements ITool.OnKeyUp
        End Sub
        Public Overridable Sub OnMouseDown(Button As Integer, Shift As Integer, X As Integer, Y As Integer) Implements ITool.OnMouseDown
        End Sub
        Public Overridable Sub OnMouseMove(Button As Integer, Shift As Integer, X As Integer, Y As Integer) Implements ITool.OnMouseMove
        End Sub
        Public Overridable Sub OnMouseUp(Button As Integer, Shift As Integer, X As Integer, Y As Integer) Implements ITool.OnMouseUp
        End Sub
        Public Overridable Sub Refresh(hDC As Integer) Implements ITool.Refresh
        End Sub
    End Class

    ''' <summary>A toolbar: the ProgIds of its items in order, with a separator flag before each.</summary>
    Public MustInherit Class BaseToolbar
        Public ReadOnly Items As New List(Of KeyValuePair(Of String, Boolean))
        Private m_group As Boolean
        Protected Sub AddItem(progId As String)
            Items.Add(New KeyValuePair(Of String, Boolean)(progId, m_group))
            m_group = False
        End Sub
        Protected Sub BeginGroup()
            m_group = True
        End Sub
        Public MustOverride ReadOnly Property Caption As String
        Public MustOverride ReadOnly Property Name As String
    End Class

    ''' <summary>A menu: the same item list as a toolbar.</summary>
    Public MustInherit Class BaseMenu
        Inherits BaseToolbar
    End Class
End Namespace

Namespace ESRI.ArcGIS.SystemUI
    Public Interface ICommand
        ReadOnly Property Bitmap As Integer
        ReadOnly Property Caption As String
        ReadOnly Property Category As String
        ReadOnly Property Checked As Boolean
        ReadOnly Property Enabled As Boolean
        ReadOnly Property HelpContextID As Integer
        ReadOnly Property HelpFile As String
        ReadOnly Property Message As String
        ReadOnly Property Name As String
        ReadOnly Property Tooltip As String
        Sub OnClick()
        Sub OnCreate(hook As Object)
    End Interface
    Public Interface ITool
        ReadOnly Property Cursor As Integer
        Function Deactivate() As Boolean
        Function OnContextMenu(X As Integer, Y As Integer) As Boolean
        Sub OnDblClick()
        Sub OnKeyDown(keyCode As Integer, Shift As Integer)
        Sub OnKeyUp(keyCode As Integer, Shift As Integer)
        Sub OnMouseDown(Button As Integer, Shift As Integer, X As Integer, Y As Integer)
        Sub OnMouseMove(Button As Integer, Shift As Integer, X As Integer, Y As Integer)
        Sub OnMouseUp(Button As Integer, Shift As Integer, X As Integer, Y As Integer)
        Sub Refresh(hDC As Integer)
    End Interface
End Namespace
