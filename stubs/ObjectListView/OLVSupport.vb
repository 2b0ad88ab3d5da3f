' Stand-in for the ObjectListView control library (namespace BrightIdeasSoftware), written from the
' project's callers; see ObjectListView.vb. This file holds the small types around the two controls:
' the column and row types, the callback delegates, the model filter, the event arguments, the drag
' source and drop sink, and the row decorations that frmETS_Profile draws on its tree.
Imports System.Drawing.Drawing2D
Imports System.Reflection

Namespace BrightIdeasSoftware

    Public Delegate Function CanExpandGetterDelegate(ByVal model As Object) As Boolean
    Public Delegate Function ChildrenGetterDelegate(ByVal model As Object) As IEnumerable
    Public Delegate Function ImageGetterDelegate(ByVal rowObject As Object) As Object
    Public Delegate Function CheckStateGetterDelegate(ByVal rowObject As Object) As CheckState
    Public Delegate Function CheckStatePutterDelegate(ByVal rowObject As Object, ByVal newValue As CheckState) As CheckState
    Public Delegate Function CellToolTipGetterDelegate(ByVal column As OLVColumn, ByVal modelObject As Object) As String

    ''' <summary>
    ''' Decides which model objects are shown when the list's UseFiltering is on.
    ''' </summary>
    Public Interface IModelFilter
        Function Filter(ByVal modelObject As Object) As Boolean
    End Interface

    ''' <summary>
    ''' Something drawn over a whole row after its cells.
    ''' </summary>
    Public Interface IDecoration
        Sub Draw(ByVal olv As ObjectListView, ByVal g As Graphics, ByVal r As Rectangle)
    End Interface

    Public Enum DropTargetLocation
        None
        Background
        Item
        AboveItem
        BelowItem
    End Enum

    ''' <summary>
    ''' A column whose cell text is the AspectName member of the row's model object (a property, a
    ''' field or a method without arguments, found by reflection) and whose image comes from
    ''' ImageGetter or the ImageAspectName member. A name the model lacks gives an empty cell.
    ''' </summary>
    Public Class OLVColumn
        Inherits ColumnHeader

        Public Property AspectName As String
        Public Property ImageAspectName As String
        Public Property ImageGetter As ImageGetterDelegate
        Public Property IsEditable As Boolean = True
        ' -1 leaves the width free on that side.
        Public Property MinimumWidth As Integer = -1
        Public Property MaximumWidth As Integer = -1
        Public Property FillsFreeSpace As Boolean

        Friend Function GetText(ByVal model As Object) As String
            Dim value As Object = GetMember(model, AspectName)
            If value Is Nothing Then Return String.Empty
            Return value.ToString()
        End Function

        ''' <summary>
        ''' An Image, an index or a key into the list's SmallImageList, or Nothing.
        ''' </summary>
        Friend Function GetImage(ByVal model As Object) As Object
            If ImageGetter IsNot Nothing Then Return ImageGetter(model)
            Return GetMember(model, ImageAspectName)
        End Function

        ''' <summary>
        ''' Writes an edited cell text back to the AspectName property or field.
        ''' </summary>
        Friend Sub PutValue(ByVal model As Object, ByVal text As String)
            If model Is Nothing OrElse String.IsNullOrEmpty(AspectName) Then Exit Sub
            Try
                Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance
                Dim prop As PropertyInfo = model.GetType().GetProperty(AspectName, flags)
                If prop IsNot Nothing AndAlso prop.CanWrite Then
                    prop.SetValue(model, Convert.ChangeType(text, prop.PropertyType), Nothing)
                    Exit Sub
                End If
                Dim field As FieldInfo = model.GetType().GetField(AspectName, flags)
                If field IsNot Nothing Then field.SetValue(model, Convert.ChangeType(text, field.FieldType))
            Catch ex As Exception
                ' A text that does not convert to the member's type leaves the value as it was.
            End Try
        End Sub

        Friend Function Clamp(ByVal width As Integer) As Integer
            If MaximumWidth >= 0 AndAlso width > MaximumWidth Then width = MaximumWidth
            If MinimumWidth >= 0 AndAlso width < MinimumWidth Then width = MinimumWidth
            Return width
        End Function

        Private Shared Function GetMember(ByVal model As Object, ByVal name As String) As Object
            If model Is Nothing OrElse String.IsNullOrEmpty(name) Then Return Nothing
            Try
                Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance
                Dim t As Type = model.GetType()
                Dim prop As PropertyInfo = t.GetProperty(name, flags)
                If prop IsNot Nothing AndAlso prop.GetIndexParameters().Length = 0 Then Return prop.GetValue(model, Nothing)
                Dim field As FieldInfo = t.GetField(name, flags)
                If field IsNot Nothing Then Return field.GetValue(model)
                Dim method As MethodInfo = t.GetMethod(name, flags, Nothing, Type.EmptyTypes, Nothing)
                If method IsNot Nothing Then Return method.Invoke(model, Nothing)
            Catch ex As Exception
            End Try
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' A row of an ObjectListView: the model object it shows, its check state and its decorations.
    ''' </summary>
    Public Class OLVListItem
        Inherits ListViewItem

        ' The three-state check mark; ListViewItem.Checked follows it (True only when Checked).
        Friend CheckValue As CheckState

        Public Sub New(ByVal model As Object)
            MyBase.New()
            RowObject = model
        End Sub

        Public ReadOnly Property RowObject As Object
        Public Property Decoration As IDecoration
        Public ReadOnly Property Decorations As New List(Of IDecoration)
    End Class

#Region "Event arguments"

    Public Class CellClickEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal item As OLVListItem, ByVal clickCount As Integer)
            Me.Item = item
            Me.ClickCount = clickCount
        End Sub

        ''' <summary>The row clicked, or Nothing below the last row.</summary>
        Public ReadOnly Property Item As OLVListItem
        ''' <summary>1 for a click, 2 for a double click.</summary>
        Public ReadOnly Property ClickCount As Integer
    End Class

    Public Class CellRightClickEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal item As OLVListItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As OLVListItem
        ''' <summary>A menu set here is shown at the mouse.</summary>
        Public Property MenuStrip As ContextMenuStrip
    End Class

    Public Class CellEditEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal column As OLVColumn, ByVal item As OLVListItem, ByVal cellBounds As Rectangle)
            Me.Column = column
            Me.ListViewItem = item
            Me.CellBounds = cellBounds
        End Sub

        Public ReadOnly Property Column As OLVColumn
        Public ReadOnly Property ListViewItem As OLVListItem
        ''' <summary>The cell's rectangle in the list's client coordinates.</summary>
        Public ReadOnly Property CellBounds As Rectangle
        ''' <summary>True stops the list's own text editor.</summary>
        Public Property Cancel As Boolean
    End Class

    Public Class FormatRowEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal item As OLVListItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As OLVListItem

        Public ReadOnly Property Model As Object
            Get
                Return Item.RowObject
            End Get
        End Property
    End Class

    Public Class FormatCellEventArgs
        Inherits FormatRowEventArgs

        Friend Sub New(ByVal item As OLVListItem, ByVal columnIndex As Integer)
            MyBase.New(item)
            Me.ColumnIndex = columnIndex
        End Sub

        Public ReadOnly Property ColumnIndex As Integer

        ''' <summary>The cell; its BackColor and ForeColor show because UseCellFormatEvents is on.</summary>
        Public ReadOnly Property SubItem As ListViewItem.ListViewSubItem
            Get
                Return Item.SubItems(ColumnIndex)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Where a drag is over the list. DropTargetIndex is the row index of DropTargetItem, -1 when
    ''' there is none.
    ''' </summary>
    Public Class OlvDropEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal targetItem As OLVListItem, ByVal location As DropTargetLocation)
            DropTargetItem = targetItem
            DropTargetLocation = location
            DropTargetIndex = If(targetItem Is Nothing, -1, targetItem.Index)
        End Sub

        Public ReadOnly Property DropTargetItem As OLVListItem
        Public ReadOnly Property DropTargetLocation As DropTargetLocation
        Public ReadOnly Property DropTargetIndex As Integer
        ''' <summary>None until a ModelCanDrop handler allows the drop.</summary>
        Public Property Effect As DragDropEffects = DragDropEffects.None
    End Class

    Public Class ModelDropEventArgs
        Inherits OlvDropEventArgs

        Friend Sub New(ByVal sourceModels As IList, ByVal targetItem As OLVListItem, ByVal location As DropTargetLocation)
            MyBase.New(targetItem, location)
            Me.SourceModels = sourceModels
            If targetItem IsNot Nothing Then TargetModel = targetItem.RowObject
        End Sub

        ''' <summary>The model objects being dragged.</summary>
        Public ReadOnly Property SourceModels As IList
        ''' <summary>The model of the row under the mouse, Nothing over the background.</summary>
        Public ReadOnly Property TargetModel As Object
    End Class

#End Region

#Region "Drag and drop"

    ''' <summary>
    ''' Set as a list's DragSource, lets its selected rows be dragged; the drag carries their models.
    ''' </summary>
    Public Class SimpleDragSource
    End Class

    ''' <summary>
    ''' Set as a list's DropSink, says where model objects may be dropped. Over a row, CanDropOnItem
    ''' takes the middle half of it and CanDropBetween the rest (above or below the row).
    ''' </summary>
    Public Class SimpleDropSink
        Public Property CanDropBetween As Boolean
        Public Property CanDropOnItem As Boolean = True
        Public Property CanDropOnSubItem As Boolean
        Public Property CanDropOnBackground As Boolean
        ''' <summary>The colour of the line or frame that marks the drop place.</summary>
        Public Property FeedbackColor As Color = Color.FromArgb(180, Color.MediumBlue)
    End Class

#End Region

#Region "Decorations"

    ''' <summary>
    ''' A (rounded) frame around the row, filled with FillBrush and drawn with BorderPen. BoundsPadding
    ''' grows (or, negative, shrinks) the row's rectangle; CornerRounding is the corner diameter.
    ''' </summary>
    Public Class RowBorderDecoration
        Implements IDecoration

        Public Property BorderPen As Pen
        Public Property BoundsPadding As Size
        Public Property CornerRounding As Single
        Public Property FillBrush As Brush

        Public Sub Draw(ByVal olv As ObjectListView, ByVal g As Graphics, ByVal r As Rectangle) Implements IDecoration.Draw
            Dim bounds As Rectangle = r
            bounds.Inflate(BoundsPadding)
            If bounds.Width <= 0 OrElse bounds.Height <= 0 Then Exit Sub
            Dim oldMode As SmoothingMode = g.SmoothingMode
            g.SmoothingMode = SmoothingMode.AntiAlias
            Using path As GraphicsPath = RoundedRectangle(bounds, CornerRounding)
                If FillBrush IsNot Nothing Then g.FillPath(FillBrush, path)
                If BorderPen IsNot Nothing Then g.DrawPath(BorderPen, path)
            End Using
            g.SmoothingMode = oldMode
        End Sub

        Private Shared Function RoundedRectangle(ByVal r As Rectangle, ByVal diameter As Single) As GraphicsPath
            Dim path As New GraphicsPath()
            Dim d As Single = Math.Min(diameter, Math.Min(r.Width, r.Height))
            If d <= 0 Then
                path.AddRectangle(r)
            Else
                path.AddArc(r.X, r.Y, d, d, 180, 90)
                path.AddArc(r.Right - d, r.Y, d, d, 270, 90)
                path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
                path.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
                path.CloseFigure()
            End If
            Return path
        End Function
    End Class

    ''' <summary>
    ''' An image drawn in the row at the given alignment, scaled down to the row height if taller.
    ''' </summary>
    Public Class ImageDecoration
        Implements IDecoration

        Private ReadOnly _image As Image
        Private ReadOnly _alignment As ContentAlignment

        Public Sub New(ByVal image As Image, ByVal alignment As ContentAlignment)
            _image = image
            _alignment = alignment
        End Sub

        Public Sub Draw(ByVal olv As ObjectListView, ByVal g As Graphics, ByVal r As Rectangle) Implements IDecoration.Draw
            If _image Is Nothing Then Exit Sub
            g.DrawImage(_image, ImagePlacement.Place(_image.Size, r, _alignment))
        End Sub
    End Class

    Friend Module ImagePlacement

        ''' <summary>
        ''' The rectangle for an image of the given size inside area: scaled down (keeping its shape)
        ''' to fit the height less a pixel each side, then placed at the alignment, 2 pixels in from a
        ''' side edge.
        ''' </summary>
        Friend Function Place(ByVal size As Size, ByVal area As Rectangle, ByVal align As ContentAlignment) As Rectangle
            Dim h As Integer = Math.Min(size.Height, Math.Max(0, area.Height - 2))
            Dim w As Integer = If(size.Height = 0, 0, size.Width * h \ size.Height)
            Dim x As Integer
            Dim y As Integer
            If (align And (ContentAlignment.TopLeft Or ContentAlignment.MiddleLeft Or ContentAlignment.BottomLeft)) <> 0 Then
                x = area.Left + 2
            ElseIf (align And (ContentAlignment.TopCenter Or ContentAlignment.MiddleCenter Or ContentAlignment.BottomCenter)) <> 0 Then
                x = area.Left + (area.Width - w) \ 2
            Else
                x = area.Right - w - 2
            End If
            If (align And (ContentAlignment.TopLeft Or ContentAlignment.TopCenter Or ContentAlignment.TopRight)) <> 0 Then
                y = area.Top + 1
            ElseIf (align And (ContentAlignment.BottomLeft Or ContentAlignment.BottomCenter Or ContentAlignment.BottomRight)) <> 0 Then
                y = area.Bottom - h - 1
            Else
                y = area.Top + (area.Height - h) \ 2
            End If
            Return New Rectangle(x, y, w, h)
        End Function

    End Module

#End Region

End Namespace
