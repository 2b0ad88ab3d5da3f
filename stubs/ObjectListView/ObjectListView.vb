' Stand-in for the ObjectListView control library (namespace BrightIdeasSoftware), written from the
' project's callers: frmETS_AddLayer and frmETS_PointPointOptions (an ObjectListView of graph
' definitions, reordered by drag and drop, edited cell by cell and, in the second, filtered by
' pointFilter) and frmETS_Profile (a TreeListView of layer definitions with three-state check boxes,
' tooltips, images and row decorations). It holds only what they use, built on the WinForms ListView:
'   - SetObjects (or Roots) gives the model objects; each becomes an OLVListItem row whose cells are
'     the columns' aspects of it. BuildList, RefreshObject(s) and RefreshItem fill the rows again.
'   - The list draws its rows itself (OwnerDraw): indentation for tree levels, a check box in the
'     first column, the column's image, the text, then the row's decorations and the drop marker.
'   - Check boxes are the stand-in's own, so that they can show three states: a click asks
'     CheckStatePutter for the new state and raises the ListView's ItemChecked when Checked changes.
'   - CellClick, CellRightClick and CellEditStarting come from the ListView's mouse clicks, FormatRow
'     and FormatCell from filling a row, ModelCanDrop and ModelDropped from drag and drop of rows.
' VirtualMode is kept as a setting only: the rows are always real ListView items.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles

Namespace BrightIdeasSoftware

    ''' <summary>
    ''' A ListView that shows a list of model objects, one row each.
    ''' </summary>
    Public Class ObjectListView
        Inherits ListView
        Implements ISupportInitialize

        Public Enum CellEditActivateMode
            None = 0
            SingleClick = 1
        End Enum

        Private Const DragFormat As String = "BrightIdeasSoftware.ModelObjects"
        Private Const IndentWidth As Integer = 16
        Private Const CheckSize As Integer = 13

        Private _objects As IEnumerable
        Private _checkBoxes As Boolean
        Private _dropSink As SimpleDropSink
        ' True while the stand-in sets ListViewItem.Checked itself: the ListView's check events
        ' that this may raise are held back.
        Private _quiet As Boolean
        Private _fitting As Boolean
        Private _editor As TextBox
        Private _editItem As OLVListItem
        Private _editColumn As OLVColumn
        Private _dropItem As OLVListItem
        Private _dropWhere As DropTargetLocation

        Public Event CellClick As EventHandler(Of CellClickEventArgs)
        Public Event CellRightClick As EventHandler(Of CellRightClickEventArgs)
        Public Event CellEditStarting As EventHandler(Of CellEditEventArgs)
        Public Event FormatRow As EventHandler(Of FormatRowEventArgs)
        Public Event FormatCell As EventHandler(Of FormatCellEventArgs)
        Public Event ModelCanDrop As EventHandler(Of ModelDropEventArgs)
        Public Event ModelDropped As EventHandler(Of ModelDropEventArgs)

        Public Sub New()
            MyBase.New()
            OwnerDraw = True
        End Sub

#Region "Settings"

        Public ReadOnly Property AllColumns As New List(Of OLVColumn)
        Public Property CellEditActivation As CellEditActivateMode = CellEditActivateMode.None
        ''' <summary>Kept as a setting; rows take the height of the font or SmallImageList.</summary>
        Public Property RowHeight As Integer = -1
        ''' <summary>True raises FormatCell for each cell and lets a cell's own colours show.</summary>
        Public Property UseCellFormatEvents As Boolean
        Public Property UseFiltering As Boolean
        Public Property ModelFilter As IModelFilter
        ' The next five are kept as settings only; the stand-in's drawing does not depend on them.
        Public Property SelectColumnsOnRightClick As Boolean = True
        Public Property ShowImagesOnSubItems As Boolean
        Public Property ShowSortIndicators As Boolean = True
        Public Property TriStateCheckBoxes As Boolean
        Public Property UseTranslucentSelection As Boolean
        Public Property CheckStateGetter As CheckStateGetterDelegate
        Public Property CheckStatePutter As CheckStatePutterDelegate
        Public Property CellToolTipGetter As CellToolTipGetterDelegate
        Public Property DragSource As SimpleDragSource
        Public Shadows Property VirtualMode As Boolean

        Public Property DropSink As SimpleDropSink
            Get
                Return _dropSink
            End Get
            Set(ByVal value As SimpleDropSink)
                _dropSink = value
                AllowDrop = value IsNot Nothing
            End Set
        End Property

        Public Property IsSimpleDragSource As Boolean
            Get
                Return DragSource IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                DragSource = If(value, New SimpleDragSource(), Nothing)
            End Set
        End Property

        Public Property IsSimpleDropSink As Boolean
            Get
                Return DropSink IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                DropSink = If(value, New SimpleDropSink(), Nothing)
            End Set
        End Property

        ''' <summary>
        ''' The list draws and clicks its own check boxes; the ListView's stay off.
        ''' </summary>
        Public Shadows Property CheckBoxes As Boolean
            Get
                Return _checkBoxes
            End Get
            Set(ByVal value As Boolean)
                _checkBoxes = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' The index of the first selected row, -1 when none is selected.
        ''' </summary>
        Public ReadOnly Property SelectedIndex As Integer
            Get
                If SelectedIndices.Count = 0 Then Return -1
                Return SelectedIndices(0)
            End Get
        End Property

        Friend ReadOnly Property Objects As IEnumerable
            Get
                Return _objects
            End Get
        End Property

#End Region

#Region "Rows"

        ''' <summary>
        ''' Shows the given models. The collection is kept, so BuildList shows it again as it then is.
        ''' </summary>
        Public Overridable Sub SetObjects(ByVal collection As IEnumerable)
            _objects = collection
            BuildList()
        End Sub

        ''' <summary>
        ''' Makes the rows again from the models, keeping the selected models selected.
        ''' </summary>
        Public Sub BuildList()
            FinishCellEdit(False)
            Dim selected As New List(Of Object)
            For Each it As ListViewItem In SelectedItems
                Dim row As OLVListItem = TryCast(it, OLVListItem)
                If row IsNot Nothing Then selected.Add(row.RowObject)
            Next
            Dim rows As New List(Of OLVListItem)
            AddRows(rows)
            BeginUpdate()
            _quiet = True
            Try
                Items.Clear()
                Items.AddRange(rows.ToArray())
                For Each row As OLVListItem In rows
                    If selected.Contains(row.RowObject) Then row.Selected = True
                Next
            Finally
                _quiet = False
                EndUpdate()
            End Try
            FitColumns()
        End Sub

        Friend Overridable Sub AddRows(ByVal rows As List(Of OLVListItem))
            If _objects Is Nothing Then Exit Sub
            For Each model As Object In _objects
                If PassesFilter(model) Then rows.Add(MakeItem(model, 0))
            Next
        End Sub

        Friend Function PassesFilter(ByVal model As Object) As Boolean
            Return Not UseFiltering OrElse ModelFilter Is Nothing OrElse ModelFilter.Filter(model)
        End Function

        Friend Function MakeItem(ByVal model As Object, ByVal level As Integer) As OLVListItem
            Dim item As New OLVListItem(model)
            item.IndentCount = level
            item.UseItemStyleForSubItems = Not UseCellFormatEvents
            FillItem(item)
            Return item
        End Function

        ''' <summary>
        ''' Fills a row from its model: cell texts, check state, tooltip, then FormatRow and (with
        ''' UseCellFormatEvents) FormatCell for each cell.
        ''' </summary>
        Private Sub FillItem(ByVal item As OLVListItem)
            Dim model As Object = item.RowObject
            While item.SubItems.Count < Columns.Count
                item.SubItems.Add(String.Empty)
            End While
            For i As Integer = 0 To Columns.Count - 1
                Dim column As OLVColumn = TryCast(Columns(i), OLVColumn)
                item.SubItems(i).Text = If(column Is Nothing, String.Empty, column.GetText(model))
            Next
            If CheckStateGetter IsNot Nothing Then SetItemCheck(item, CheckStateGetter(model))
            If CellToolTipGetter IsNot Nothing AndAlso Columns.Count > 0 Then
                item.ToolTipText = CellToolTipGetter(TryCast(Columns(0), OLVColumn), model)
            End If
            item.Decorations.Clear()
            RaiseEvent FormatRow(Me, New FormatRowEventArgs(item))
            If UseCellFormatEvents Then
                For i As Integer = 0 To Columns.Count - 1
                    RaiseEvent FormatCell(Me, New FormatCellEventArgs(item, i))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Fills again every row that shows the given model.
        ''' </summary>
        Public Sub RefreshObject(ByVal model As Object)
            For Each it As ListViewItem In Items
                Dim row As OLVListItem = TryCast(it, OLVListItem)
                If row IsNot Nothing AndAlso Object.Equals(row.RowObject, model) Then FillItem(row)
            Next
            Invalidate()
        End Sub

        Public Sub RefreshObjects(ByVal models As IList)
            If models Is Nothing Then Exit Sub
            For Each model As Object In models
                RefreshObject(model)
            Next
        End Sub

        Public Sub RefreshItem(ByVal item As OLVListItem)
            If item Is Nothing Then Exit Sub
            FillItem(item)
            Invalidate()
        End Sub

#End Region

#Region "Check boxes"

        Private Sub SetItemCheck(ByVal item As OLVListItem, ByVal state As CheckState)
            item.CheckValue = state
            Dim wasQuiet As Boolean = _quiet
            _quiet = True
            Try
                item.Checked = (state = CheckState.Checked)
            Finally
                _quiet = wasQuiet
            End Try
        End Sub

        ''' <summary>
        ''' A click on a check box: asks for the opposite of Checked; CheckStatePutter, when set,
        ''' decides the state that results.
        ''' </summary>
        Private Sub ToggleCheck(ByVal item As OLVListItem)
            Dim wasChecked As Boolean = item.Checked
            Dim wanted As CheckState = If(item.CheckValue = CheckState.Checked, CheckState.Unchecked, CheckState.Checked)
            If CheckStatePutter IsNot Nothing Then wanted = CheckStatePutter(item.RowObject, wanted)
            SetItemCheck(item, wanted)
            Invalidate()
            If item.Checked <> wasChecked Then MyBase.OnItemChecked(New ItemCheckedEventArgs(item))
        End Sub

        Protected Overrides Sub OnItemCheck(ByVal ice As ItemCheckEventArgs)
            If Not _quiet Then MyBase.OnItemCheck(ice)
        End Sub

        Protected Overrides Sub OnItemChecked(ByVal e As ItemCheckedEventArgs)
            If Not _quiet Then MyBase.OnItemChecked(e)
        End Sub

#End Region

#Region "Columns"

        ''' <summary>
        ''' Keeps each column within its MinimumWidth and MaximumWidth, and gives the columns that
        ''' FillsFreeSpace an equal share of the width the others leave.
        ''' </summary>
        Private Sub FitColumns()
            If _fitting Then Exit Sub
            _fitting = True
            Try
                Dim usedWidth As Integer = 0
                Dim fillers As New List(Of OLVColumn)
                For Each header As ColumnHeader In Columns
                    Dim column As OLVColumn = TryCast(header, OLVColumn)
                    If column IsNot Nothing AndAlso column.FillsFreeSpace Then
                        fillers.Add(column)
                    Else
                        If column IsNot Nothing Then SetWidth(column, column.Clamp(column.Width))
                        usedWidth += header.Width
                    End If
                Next
                For Each column As OLVColumn In fillers
                    SetWidth(column, column.Clamp(Math.Max(0, (ClientSize.Width - usedWidth) \ fillers.Count)))
                Next
            Finally
                _fitting = False
            End Try
        End Sub

        Private Shared Sub SetWidth(ByVal column As ColumnHeader, ByVal width As Integer)
            If column.Width <> width Then column.Width = width
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            FitColumns()
        End Sub

        Protected Overrides Sub OnColumnWidthChanged(ByVal e As ColumnWidthChangedEventArgs)
            MyBase.OnColumnWidthChanged(e)
            FitColumns()
        End Sub

        ''' <summary>
        ''' The column under x in the given row, -1 right of the last column.
        ''' </summary>
        Private Function ColumnAt(ByVal row As ListViewItem, ByVal x As Integer) As Integer
            Dim right As Integer = row.Bounds.X
            For i As Integer = 0 To Columns.Count - 1
                right += Columns(i).Width
                If x < right Then Return i
            Next
            Return -1
        End Function

        Private Function CellBounds(ByVal row As ListViewItem, ByVal index As Integer) As Rectangle
            Dim b As Rectangle = row.Bounds
            Dim left As Integer = b.X
            For i As Integer = 0 To index - 1
                left += Columns(i).Width
            Next
            Return New Rectangle(left, b.Y, Columns(index).Width, b.Height)
        End Function

        Private Function CheckBoxBounds(ByVal row As ListViewItem, ByVal rowBounds As Rectangle) As Rectangle
            Return New Rectangle(rowBounds.X + 2 + row.IndentCount * IndentWidth,
                                 rowBounds.Y + (rowBounds.Height - CheckSize) \ 2, CheckSize, CheckSize)
        End Function

        ''' <summary>
        ''' The row whose band holds y (any x), or Nothing.
        ''' </summary>
        Private Function RowAt(ByVal y As Integer) As OLVListItem
            For Each it As ListViewItem In Items
                Dim b As Rectangle = it.Bounds
                If y >= b.Top AndAlso y < b.Bottom Then Return TryCast(it, OLVListItem)
            Next
            Return Nothing
        End Function

#End Region

#Region "Drawing"

        Protected Overrides Sub OnDrawColumnHeader(ByVal e As DrawListViewColumnHeaderEventArgs)
            e.DrawDefault = True
            MyBase.OnDrawColumnHeader(e)
        End Sub

        ''' <summary>
        ''' Draws the whole row: each cell, then the row's decorations and the drop marker.
        ''' </summary>
        Protected Overrides Sub OnDrawItem(ByVal e As DrawListViewItemEventArgs)
            If View <> View.Details Then
                e.DrawDefault = True
                Exit Sub
            End If
            Dim left As Integer = e.Bounds.X
            For i As Integer = 0 To Columns.Count - 1
                DrawCell(e.Graphics, e.Item, i, New Rectangle(left, e.Bounds.Y, Columns(i).Width, e.Bounds.Height))
                left += Columns(i).Width
            Next
            Dim row As OLVListItem = TryCast(e.Item, OLVListItem)
            If row Is Nothing Then Exit Sub
            Dim rowBounds As New Rectangle(e.Bounds.X, e.Bounds.Y, left - e.Bounds.X, e.Bounds.Height)
            If row.Decoration IsNot Nothing Then row.Decoration.Draw(Me, e.Graphics, rowBounds)
            For Each decoration As IDecoration In row.Decorations
                decoration.Draw(Me, e.Graphics, rowBounds)
            Next
            If row Is _dropItem AndAlso DropSink IsNot Nothing Then
                Using pen As New Pen(DropSink.FeedbackColor, 2)
                    Select Case _dropWhere
                        Case DropTargetLocation.AboveItem
                            e.Graphics.DrawLine(pen, rowBounds.Left, rowBounds.Top + 1, rowBounds.Right, rowBounds.Top + 1)
                        Case DropTargetLocation.BelowItem
                            e.Graphics.DrawLine(pen, rowBounds.Left, rowBounds.Bottom - 1, rowBounds.Right, rowBounds.Bottom - 1)
                        Case DropTargetLocation.Item
                            e.Graphics.DrawRectangle(pen, rowBounds.X + 1, rowBounds.Y + 1, rowBounds.Width - 2, rowBounds.Height - 2)
                    End Select
                End Using
            End If
        End Sub

        Protected Overrides Sub OnDrawSubItem(ByVal e As DrawListViewSubItemEventArgs)
            ' The cells are drawn with their row in OnDrawItem.
        End Sub

        Private Sub DrawCell(ByVal g As Graphics, ByVal item As ListViewItem, ByVal index As Integer, ByVal cell As Rectangle)
            If cell.Width <= 0 Then Exit Sub
            Dim row As OLVListItem = TryCast(item, OLVListItem)
            Dim column As OLVColumn = TryCast(Columns(index), OLVColumn)
            Dim subItem As ListViewItem.ListViewSubItem = If(index < item.SubItems.Count, item.SubItems(index), Nothing)
            Dim ownStyle As Boolean = Not item.UseItemStyleForSubItems AndAlso subItem IsNot Nothing
            Dim selected As Boolean = item.Selected AndAlso (FullRowSelect OrElse index = 0)
            Dim back As Color = If(selected, SystemColors.Highlight, If(ownStyle, subItem.BackColor, item.BackColor))
            Dim fore As Color = If(selected, SystemColors.HighlightText, If(ownStyle, subItem.ForeColor, item.ForeColor))

            Dim savedClip As Region = g.Clip
            g.SetClip(cell, CombineMode.Intersect)
            Using brush As New SolidBrush(back)
                g.FillRectangle(brush, cell)
            End Using
            Dim x As Integer = cell.X + 2
            If index = 0 Then
                x += item.IndentCount * IndentWidth
                If CheckBoxes AndAlso row IsNot Nothing Then
                    Dim box As Rectangle = CheckBoxBounds(item, cell)
                    CheckBoxRenderer.DrawCheckBox(g, box.Location, CheckGlyph(row.CheckValue))
                    x = box.Right + 3
                End If
            End If
            If column IsNot Nothing AndAlso row IsNot Nothing Then x = DrawCellImage(g, column.GetImage(row.RowObject), x, cell)
            If subItem IsNot Nothing Then
                Dim flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or
                    TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix
                If Columns(index).TextAlign = HorizontalAlignment.Center Then
                    flags = flags Or TextFormatFlags.HorizontalCenter
                ElseIf Columns(index).TextAlign = HorizontalAlignment.Right Then
                    flags = flags Or TextFormatFlags.Right
                End If
                TextRenderer.DrawText(g, subItem.Text, item.Font, Rectangle.FromLTRB(x, cell.Top, cell.Right - 2, cell.Bottom), fore, flags)
            End If
            If GridLines Then
                Using pen As New Pen(SystemColors.ControlLight)
                    g.DrawLine(pen, cell.Right - 1, cell.Top, cell.Right - 1, cell.Bottom - 1)
                    g.DrawLine(pen, cell.Left, cell.Bottom - 1, cell.Right - 1, cell.Bottom - 1)
                End Using
            End If
            g.Clip = savedClip
            savedClip.Dispose()
        End Sub

        ''' <summary>
        ''' Draws a cell's image (an Image, or an index or key into SmallImageList) at x, scaled down
        ''' to the row height; returns where the text starts.
        ''' </summary>
        Private Function DrawCellImage(ByVal g As Graphics, ByVal value As Object, ByVal x As Integer, ByVal cell As Rectangle) As Integer
            Dim images As ImageList = SmallImageList
            If TypeOf value Is String AndAlso images IsNot Nothing Then value = images.Images.IndexOfKey(CStr(value))
            Dim area As Rectangle = Rectangle.FromLTRB(x - 2, cell.Top, cell.Right, cell.Bottom)
            Dim place As Rectangle
            If TypeOf value Is Integer AndAlso images IsNot Nothing AndAlso CInt(value) >= 0 AndAlso CInt(value) < images.Images.Count Then
                place = ImagePlacement.Place(images.ImageSize, area, System.Drawing.ContentAlignment.MiddleLeft)
                images.Draw(g, place.X, place.Y, place.Width, place.Height, CInt(value))
            ElseIf TypeOf value Is Image Then
                place = ImagePlacement.Place(DirectCast(value, Image).Size, area, System.Drawing.ContentAlignment.MiddleLeft)
                g.DrawImage(DirectCast(value, Image), place)
            Else
                Return x
            End If
            Return place.Right + 3
        End Function

        Private Shared Function CheckGlyph(ByVal state As CheckState) As CheckBoxState
            Select Case state
                Case CheckState.Checked
                    Return CheckBoxState.CheckedNormal
                Case CheckState.Indeterminate
                    Return CheckBoxState.MixedNormal
                Case Else
                    Return CheckBoxState.UncheckedNormal
            End Select
        End Function

#End Region

#Region "Mouse"

        ''' <summary>
        ''' A left click toggles a check box, or raises CellClick and then (SingleClick) starts editing
        ''' the cell; a right click raises CellRightClick and shows the menu it gives.
        ''' </summary>
        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim row As OLVListItem = RowAt(e.Y)
            If e.Button = MouseButtons.Right Then
                Dim args As New CellRightClickEventArgs(row)
                RaiseEvent CellRightClick(Me, args)
                If args.MenuStrip IsNot Nothing Then args.MenuStrip.Show(Me, e.Location)
                Exit Sub
            End If
            If e.Button <> MouseButtons.Left Then Exit Sub
            If row IsNot Nothing AndAlso CheckBoxes Then
                Dim box As Rectangle = CheckBoxBounds(row, row.Bounds)
                box.Inflate(2, 2)
                If box.Contains(e.Location) Then
                    ToggleCheck(row)
                    Exit Sub
                End If
            End If
            RaiseEvent CellClick(Me, New CellClickEventArgs(row, 1))
            If row IsNot Nothing AndAlso CellEditActivation = CellEditActivateMode.SingleClick Then
                StartCellEdit(row, ColumnAt(row, e.X))
            End If
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            If e.Button = MouseButtons.Left Then RaiseEvent CellClick(Me, New CellClickEventArgs(RowAt(e.Y), 2))
        End Sub

#End Region

#Region "Cell editing"

        ''' <summary>
        ''' Raises CellEditStarting for an editable cell and, unless a handler cancels, puts a text box
        ''' over it. Enter or leaving the box writes the text to the model; Escape drops it.
        ''' </summary>
        Private Sub StartCellEdit(ByVal row As OLVListItem, ByVal index As Integer)
            If index < 0 Then Exit Sub
            Dim column As OLVColumn = TryCast(Columns(index), OLVColumn)
            If column Is Nothing OrElse Not column.IsEditable Then Exit Sub
            Dim args As New CellEditEventArgs(column, row, CellBounds(row, index))
            RaiseEvent CellEditStarting(Me, args)
            If args.Cancel Then Exit Sub
            FinishCellEdit(False)
            _editItem = row
            _editColumn = column
            _editor = New TextBox()
            _editor.Bounds = args.CellBounds
            _editor.Text = row.SubItems(index).Text
            AddHandler _editor.KeyDown, AddressOf EditorKeyDown
            AddHandler _editor.LostFocus, AddressOf EditorLostFocus
            Controls.Add(_editor)
            _editor.BringToFront()
            _editor.Focus()
            _editor.SelectAll()
        End Sub

        Private Sub EditorKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                e.Handled = True
                FinishCellEdit(True)
            ElseIf e.KeyCode = Keys.Escape Then
                e.Handled = True
                FinishCellEdit(False)
            End If
        End Sub

        Private Sub EditorLostFocus(ByVal sender As Object, ByVal e As EventArgs)
            FinishCellEdit(True)
        End Sub

        Private Sub FinishCellEdit(ByVal commit As Boolean)
            Dim editor As TextBox = _editor
            If editor Is Nothing Then Exit Sub
            _editor = Nothing
            RemoveHandler editor.LostFocus, AddressOf EditorLostFocus
            If commit Then
                _editColumn.PutValue(_editItem.RowObject, editor.Text)
                RefreshItem(_editItem)
            End If
            Controls.Remove(editor)
            editor.Dispose()
            _editItem = Nothing
            _editColumn = Nothing
        End Sub

#End Region

#Region "Drag and drop"

        ''' <summary>
        ''' Raises ItemDrag, then (with a DragSource) drags the models of the selected rows.
        ''' </summary>
        Protected Overrides Sub OnItemDrag(ByVal e As ItemDragEventArgs)
            MyBase.OnItemDrag(e)
            If DragSource Is Nothing Then Exit Sub
            Dim models As New ArrayList()
            For Each it As ListViewItem In SelectedItems
                Dim row As OLVListItem = TryCast(it, OLVListItem)
                If row IsNot Nothing Then models.Add(row.RowObject)
            Next
            Dim dragged As OLVListItem = TryCast(e.Item, OLVListItem)
            If dragged IsNot Nothing AndAlso Not models.Contains(dragged.RowObject) Then
                models.Clear()
                models.Add(dragged.RowObject)
            End If
            If models.Count = 0 Then Exit Sub
            DoDragDrop(New DataObject(DragFormat, models), DragDropEffects.Copy Or DragDropEffects.Move)
            ShowDropPlace(Nothing, DropTargetLocation.None)
        End Sub

        Protected Overrides Sub OnDragEnter(ByVal drgevent As DragEventArgs)
            MyBase.OnDragEnter(drgevent)
            drgevent.Effect = AskCanDrop(drgevent)
        End Sub

        Protected Overrides Sub OnDragOver(ByVal drgevent As DragEventArgs)
            MyBase.OnDragOver(drgevent)
            drgevent.Effect = AskCanDrop(drgevent)
        End Sub

        Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
            MyBase.OnDragLeave(e)
            ShowDropPlace(Nothing, DropTargetLocation.None)
        End Sub

        ''' <summary>
        ''' Raises ModelCanDrop once more for the drop place and, if a handler allowed it,
        ''' ModelDropped.
        ''' </summary>
        Protected Overrides Sub OnDragDrop(ByVal drgevent As DragEventArgs)
            MyBase.OnDragDrop(drgevent)
            ShowDropPlace(Nothing, DropTargetLocation.None)
            Dim args As ModelDropEventArgs = MakeDropArgs(drgevent)
            If args Is Nothing Then Exit Sub
            RaiseEvent ModelCanDrop(Me, args)
            If args.Effect <> DragDropEffects.None Then RaiseEvent ModelDropped(Me, args)
        End Sub

        Private Function AskCanDrop(ByVal drgevent As DragEventArgs) As DragDropEffects
            Dim args As ModelDropEventArgs = MakeDropArgs(drgevent)
            If args Is Nothing Then
                ShowDropPlace(Nothing, DropTargetLocation.None)
                Return DragDropEffects.None
            End If
            RaiseEvent ModelCanDrop(Me, args)
            Dim effect As DragDropEffects = args.Effect And drgevent.AllowedEffect
            If effect = DragDropEffects.None Then
                ShowDropPlace(Nothing, DropTargetLocation.None)
            Else
                ShowDropPlace(args.DropTargetItem, args.DropTargetLocation)
            End If
            Return effect
        End Function

        ''' <summary>
        ''' Where the drag is, by the DropSink's rules: over a row, on it or above or below it; below
        ''' the last row, below that row; elsewhere the background. Nothing when the drag carries no
        ''' models of this list kind or there is no DropSink.
        ''' </summary>
        Private Function MakeDropArgs(ByVal drgevent As DragEventArgs) As ModelDropEventArgs
            Dim sink As SimpleDropSink = DropSink
            If sink Is Nothing OrElse drgevent.Data Is Nothing OrElse Not drgevent.Data.GetDataPresent(DragFormat) Then Return Nothing
            Dim models As IList = TryCast(drgevent.Data.GetData(DragFormat), IList)
            Dim pt As Point = PointToClient(New Point(drgevent.X, drgevent.Y))
            Dim row As OLVListItem = RowAt(pt.Y)
            Dim where As DropTargetLocation = DropTargetLocation.None
            If row IsNot Nothing Then
                Dim b As Rectangle = row.Bounds
                Dim quarter As Integer = b.Height \ 4
                If sink.CanDropOnItem AndAlso (Not sink.CanDropBetween OrElse (pt.Y >= b.Top + quarter AndAlso pt.Y < b.Bottom - quarter)) Then
                    where = DropTargetLocation.Item
                ElseIf sink.CanDropBetween Then
                    where = If(pt.Y < b.Top + b.Height \ 2, DropTargetLocation.AboveItem, DropTargetLocation.BelowItem)
                End If
            ElseIf sink.CanDropBetween AndAlso Items.Count > 0 AndAlso pt.Y >= Items(Items.Count - 1).Bounds.Bottom Then
                row = TryCast(Items(Items.Count - 1), OLVListItem)
                where = DropTargetLocation.BelowItem
            ElseIf sink.CanDropOnBackground Then
                where = DropTargetLocation.Background
            End If
            If where = DropTargetLocation.None OrElse where = DropTargetLocation.Background Then row = Nothing
            Return New ModelDropEventArgs(models, row, where)
        End Function

        Private Sub ShowDropPlace(ByVal row As OLVListItem, ByVal where As DropTargetLocation)
            If row Is _dropItem AndAlso where = _dropWhere Then Exit Sub
            _dropItem = row
            _dropWhere = where
            Invalidate()
        End Sub

#End Region

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
