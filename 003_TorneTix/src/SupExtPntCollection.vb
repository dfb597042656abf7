Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' This module has function that extend the 3d Point collection.
''' </summary>
''' <remarks>Point2dCollection, Point3dCollection.</remarks>
Public Module SupExtPntCollection

    ''' <summary>
    ''' Convert a List of Point3d to a Point3DCollection.
    ''' </summary>
    ''' <param name="ChkLst">The List object to convert from.</param>
    ''' <returns>The Point3Dcollection if successful.</returns>
    ''' <remarks>Extends a List of Point3d.</remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToCollection(ByVal ChkLst As List(Of Point3d)) As Point3dCollection
        ' An empty list returns an empty collection rather than Nothing.
        If ChkLst.Count > 0 Then
            Return New Point3dCollection(ChkLst.ToArray)
        Else
            Return New Point3dCollection
        End If
    End Function

    ''' <summary>
    ''' Extends a collection to a List of Points in 2D format.
    ''' </summary>
    ''' <param name="ChkCol">From Point3DCollection.</param>
    ''' <returns>Point2DCollection.</returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function To2D(ByVal ChkCol As Point3dCollection) As Point2dCollection
        Dim RetCol As New Point2dCollection
        For Each ObjPt3 As Point3d In ChkCol
            ' Z is dropped, while point order and count are kept.
            RetCol.Add(New Point2d(ObjPt3.X, ObjPt3.Y))
        Next
        Return RetCol
    End Function

    ''' <summary>
    ''' Convert a Point2dCollection to a list.
    ''' </summary>
    ''' <param name="ChkCol">The collection.</param>
    ''' <returns>List (Point2d).</returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToList(ByVal ChkCol As Point2dCollection) As List(Of Point2d)
        ' Point order is kept, the same as in ToList3D below.
        Return New List(Of Point2d)(ChkCol.ToArray)
    End Function

    ''' <summary>
    ''' Convert a Point3dCollection to a list.
    ''' </summary>
    ''' <param name="ChkCol">The collection.</param>
    ''' <returns>List (Point3d).</returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToList3D(ByVal ChkCol As Point3dCollection) As List(Of Point3d)
        ' A separate list is returned, so adding to or removing from it does not change the
        ' collection.
        Dim RetLst As New List(Of Point3d)
        For Each ObjPt3 As Point3d In ChkCol
            RetLst.Add(ObjPt3)
        Next
        Return RetLst
    End Function

End Module
