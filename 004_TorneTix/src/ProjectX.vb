' Wraps a GeoCoordinateTransformer between two named coordinate systems and applies it to single
' points, coordinate triples, point lists and drawing entities. The constructor also stores a unit
' scale between the source and target units, which TransformObjects passes on when it writes
' points back. Dispose releases the transformer.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices
Public Class ProjectX
    Implements IDisposable
    Public Property TruPrj As Boolean = True
    Dim TrnObj As GeoCoordinateTransformer = Nothing
    Dim AvgScl As Double = 1.0
    ''' <summary>
    ''' Both coordinate systems are created from the transformer's own source and target ids, so the
    ''' scale always matches the transformer. The Using blocks release them once the scale is
    ''' computed.
    ''' </summary>
    Public Sub New(SrcNam As String, TarNam As String)
        TrnObj = GeoCoordinateTransformer.Create(SrcNam, TarNam)
        Using SrcCrd As GeoCoordinateSystem = GeoCoordinateSystem.Create(TrnObj.SourceCSid)
            Using TarCrd As GeoCoordinateSystem = GeoCoordinateSystem.Create(TrnObj.TargetCSid)
                AvgScl = SupExtUnits.UnitScale(SrcCrd.Unit, TarCrd.Unit)
            End Using
        End Using
    End Sub

    Public Function ToLatLon(WldPnt As Point3d) As Point3d
        Dim LatPnt As Point3d = WldPnt
        LatPnt = TrnObj.TransformPoint(WldPnt)
        Return LatPnt
    End Function
    ''' <summary>
    ''' Converts the whole list in one TransformPoints call and returns a new list, leaving the
    ''' input unchanged.
    ''' </summary>
    Public Function ToLatLon(WldPts As List(Of Point3d)) As List(Of Point3d)
        Dim LatPts As New List(Of Point3d)
        LatPts = SupExtPntCollection.ToList3D(TrnObj.TransformPoints(SupExtPntCollection.ToCollection(WldPts)))
        Return LatPts
    End Function
    ''' <summary>
    ''' Writes results back into the caller's list by index, which relies on the transformed
    ''' collection having one point for each input point.
    ''' </summary>
    Public Sub TransformList(ByRef PntLst As List(Of Point3d))
        Dim NewPnts As Point3dCollection = TrnObj.TransformPoints(SupExtPntCollection.ToCollection(PntLst))
        For i As Integer = 0 To PntLst.Count - 1
            PntLst(i) = NewPnts(i)
        Next
    End Sub
    ''' <summary>
    ''' Opens each entity for write, even on locked layers, and sends its extracted points through
    ''' TransformList. Entities with no points are skipped. Only ids whose SetPoints call reports
    ''' success are returned.
    ''' </summary>
    Public Function TransformObjects(OidLst As List(Of ObjectId)) As List(Of ObjectId)
        Dim TrnOid As New List(Of ObjectId)
        For Each OrgOid As ObjectId In OidLst
            Using OrgEnt As Entity = OrgOid.GetObject(OpenMode.ForWrite, False, True)
                Dim OrgPts As List(Of Point3d) = SupExtTransform.GetPoints(OrgEnt.ObjectId)
                If OrgPts.Count > 0 Then
                    TransformList(OrgPts)
                    If SupExtTransform.SetPoints(OrgEnt.ObjectId, OrgPts, AvgScl) Then
                        TrnOid.Add(OrgOid)
                    End If
                End If
            End Using
        Next
        Return TrnOid
    End Function
    ''' <summary>
    ''' Wraps the point in a one-element list so it goes through the same collection path as
    ''' TransformList.
    ''' </summary>
    Public Sub TransformPoint(ByRef TrnPnt As Point3d)
        Dim PntLst As New List(Of Point3d)
        PntLst.Add(TrnPnt)
        TransformList(PntLst)
        TrnPnt = PntLst(0)
    End Sub
    Public Sub TransformXYZ(ByRef HorVal As Double, ByRef VerVal As Double, ByRef ElvVal As Double)
        Dim LatPnt As Point3d
        Dim OrgPnt As New Point3d(HorVal, VerVal, ElvVal)
        LatPnt = TrnObj.TransformPoint(OrgPnt)
        HorVal = LatPnt.X
        VerVal = LatPnt.Y
        ElvVal = LatPnt.Z
    End Sub
    Public Function UnitScale() As Double           'We still use unit scale due to the Call
        Return AvgScl
    End Function
#Region "IDisposable Support"
    Private Property Disposed As Boolean = False        ' To detect redundant calls IDisposable
    ''' <summary>
    ''' The transformer is disposed only on an explicit Dispose call. The flag is set on either
    ''' path, so a second call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(Disposing As Boolean)
        If Not _Disposed Then
            If Disposing Then
                If TrnObj IsNot Nothing Then TrnObj.Dispose()
            End If
        End If
        _Disposed = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
