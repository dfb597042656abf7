' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): members the map, image and plot files call (disposable wrappers, the layer filter tree).
Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public Class HyperLinkCollection
        Implements IDisposable
        ''' <summary>Nothing to release: the collection is a view of the entity's own list.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Partial Public Class LayoutManager
        Implements IDisposable
        ''' <summary>Nothing to release: the manager is shared.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public Class Database
        ''' <summary>The drawing's layer filters (root "All" and the groups under it); kept as set.</summary>
        Public Property LayerFilters As Autodesk.AutoCAD.LayerManager.LayerFilterTree = New Autodesk.AutoCAD.LayerManager.LayerFilterTree()
    End Class

End Namespace
