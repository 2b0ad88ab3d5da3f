' Stand-in for the ObjectListView control library (namespace BrightIdeasSoftware), written from the
' project's callers; see ObjectListView.vb. This file holds the TreeListView that frmETS_Profile
' shows its layer definitions in.

Namespace BrightIdeasSoftware

    ''' <summary>
    ''' An ObjectListView whose rows are the Roots and, under each model that CanExpandGetter says
    ''' can expand, the models ChildrenGetter gives. The tree is shown fully expanded as a flat list,
    ''' each level indented one step further; GetParent tells which row a child row hangs from.
    ''' </summary>
    Public Class TreeListView
        Inherits ObjectListView

        ' Deeper levels are not shown, so a model that is its own descendant cannot loop.
        Private Const MaxDepth As Integer = 32

        Private ReadOnly _parents As New Dictionary(Of Object, Object)()

        Public Property CanExpandGetter As CanExpandGetterDelegate
        Public Property ChildrenGetter As ChildrenGetterDelegate
        Public Property TreeColumnRenderer As TreeRenderer = New TreeRenderer()

        ''' <summary>
        ''' The top-level models; setting them rebuilds the list, the same as SetObjects.
        ''' </summary>
        Public Property Roots As IEnumerable
            Get
                Return Objects
            End Get
            Set(ByVal value As IEnumerable)
                SetObjects(value)
            End Set
        End Property

        ''' <summary>
        ''' The model whose children include the given model, or Nothing for a root.
        ''' </summary>
        Public Function GetParent(ByVal model As Object) As Object
            Dim parent As Object = Nothing
            If model IsNot Nothing Then _parents.TryGetValue(model, parent)
            Return parent
        End Function

        Friend Overrides Sub AddRows(ByVal rows As List(Of OLVListItem))
            _parents.Clear()
            If Objects Is Nothing Then Exit Sub
            For Each model As Object In Objects
                AddBranch(rows, model, Nothing, 0)
            Next
        End Sub

        Private Sub AddBranch(ByVal rows As List(Of OLVListItem), ByVal model As Object, ByVal parent As Object, ByVal level As Integer)
            If model Is Nothing OrElse Not PassesFilter(model) Then Exit Sub
            If parent IsNot Nothing Then _parents(model) = parent
            rows.Add(MakeItem(model, level))
            If level >= MaxDepth OrElse CanExpandGetter Is Nothing OrElse ChildrenGetter Is Nothing Then Exit Sub
            If Not CanExpandGetter(model) Then Exit Sub
            Dim children As IEnumerable = ChildrenGetter(model)
            If children Is Nothing Then Exit Sub
            For Each child As Object In children
                AddBranch(rows, child, model, level + 1)
            Next
        End Sub

        ''' <summary>
        ''' How the tree column is drawn. The stand-in draws no connector lines whatever IsShowLines
        ''' says; it keeps the setting for the callers.
        ''' </summary>
        Public Class TreeRenderer
            Public Property IsShowLines As Boolean = True
        End Class

    End Class

End Namespace
