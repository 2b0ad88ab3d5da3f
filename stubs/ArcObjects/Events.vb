' Stand-in for the ESRI ArcObjects event interfaces and the Editor coclass: only the events that
' the project handles, written from its callers (see the README).
Namespace ESRI.ArcGIS.Carto
    Public Delegate Sub IGraphicsContainerEvents_ElementEventHandler(Element As IElement)
    Public Interface IGraphicsContainerEvents_Event
        Event ElementAdded As IGraphicsContainerEvents_ElementEventHandler
        Event ElementDeleted As IGraphicsContainerEvents_ElementEventHandler
    End Interface
    Public Interface IActiveViewEvents_Event
    End Interface
    Public Interface IMapEvents_Event
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Framework
    Public Interface IDocumentEvents_Event
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Editor
    Public Delegate Sub IEditEvents_OnStopEditingEventHandler(save As Boolean)
    ''' <summary>The editor: its state and the stop-editing event.</summary>
    Public Class Editor
        Public Event OnStopEditing As IEditEvents_OnStopEditingEventHandler
        ''' <summary>Ends the edit session, raising OnStopEditing.</summary>
        Public Sub StopEditing(saveChanges As Boolean)
            RaiseEvent OnStopEditing(saveChanges)
        End Sub
    End Class
End Namespace
