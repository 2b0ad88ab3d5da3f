' Stand-in for the ESRI ArcObjects event interfaces and the Editor coclass: only the events that
' the project handles, written from its callers (see the README).
Namespace ESRI.ArcGIS.Carto
    Public Delegate Sub IGraphicsContainerEvents_ElementAddedEventHandler(Element As IElement)
    Public Delegate Sub IGraphicsContainerEvents_ElementDeletedEventHandler(Element As IElement)
    Public Delegate Sub IGraphicsContainerEvents_ElementUpdatedEventHandler(Element As IElement)
    ''' <summary>A graphics container's events: an element added to it, deleted from it or updated in it.</summary>
    Public Interface IGraphicsContainerEvents_Event
        Event ElementAdded As IGraphicsContainerEvents_ElementAddedEventHandler
        Event ElementDeleted As IGraphicsContainerEvents_ElementDeletedEventHandler
        Event ElementUpdated As IGraphicsContainerEvents_ElementUpdatedEventHandler
    End Interface
    Public Delegate Sub IActiveViewEvents_ItemAddedEventHandler(Item As Object)
    Public Delegate Sub IActiveViewEvents_ItemDeletedEventHandler(Item As Object)
    Public Delegate Sub IActiveViewEvents_ContentsChangedEventHandler()
    ''' <summary>The map's events: a layer added or removed, the table of contents changed.</summary>
    Public Interface IActiveViewEvents_Event
        Event ItemAdded As IActiveViewEvents_ItemAddedEventHandler
        Event ItemDeleted As IActiveViewEvents_ItemDeletedEventHandler
        Event ContentsChanged As IActiveViewEvents_ContentsChangedEventHandler
    End Interface
    Public Interface IMapEvents_Event
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Framework
    Public Delegate Sub IDocumentEvents_ActiveViewChangedEventHandler()
    ''' <summary>The document's events: the focus map or active view was replaced.</summary>
    Public Interface IDocumentEvents_Event
        Event ActiveViewChanged As IDocumentEvents_ActiveViewChangedEventHandler
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Editor
    Public Delegate Sub IEditEvents_OnStopEditingEventHandler(save As Boolean)
    Public Delegate Sub IEditEvents_OnStartEditingEventHandler()
    Public Delegate Sub IEditEvents_OnCurrentLayerChangedEventHandler()
    ''' <summary>The editor: its state and the start-editing, stop-editing and current-layer events.</summary>
    Public Class Editor
        Public Event OnStopEditing As IEditEvents_OnStopEditingEventHandler
        Public Event OnStartEditing As IEditEvents_OnStartEditingEventHandler
        Public Event OnCurrentLayerChanged As IEditEvents_OnCurrentLayerChangedEventHandler
        ''' <summary>Ends the edit session, raising OnStopEditing.</summary>
        Public Sub StopEditing(saveChanges As Boolean)
            RaiseEvent OnStopEditing(saveChanges)
        End Sub
        ''' <summary>Starts an edit session, raising OnStartEditing.</summary>
        Public Sub StartEditing(ParamArray args() As Object)
            RaiseEvent OnStartEditing()
        End Sub
        ''' <summary>Changes the target layer, raising OnCurrentLayerChanged.</summary>
        Public Sub SetCurrentLayer(ParamArray args() As Object)
            RaiseEvent OnCurrentLayerChanged()
        End Sub
    End Class
End Namespace
