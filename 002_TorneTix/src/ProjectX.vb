' Wraps a GeoCoordinateTransformer built from a source and a target coordinate system name and
' applies it to points, point lists, extents and drawing entities. The constructor also records
' the unit scale between the two systems, which TransformObjects passes to SetPoints when
' rewriting entity geometry. Point-level methods either return new values or overwrite their ByRef
' arguments in place. The transformer is released through Dispose, so an instance should be
' disposed once its transformations are done.
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports System.Runtime.InteropServices
Imports TorneTix.DotNetSupp
Imports TorneTix.DotNetSupp.ModErrorHandling
Imports TorneTix.ModComVariables

Public Class ProjectX : Implements IDisposable

    Public Sub New(ByVal SrcNam As String, ByVal TarNam As String)
        TrnObj = GeoCoordinateTransformer.Create(SrcNam, TarNam)
        ' The two coordinate systems are created only to read their units and are disposed
        ' straight away; only the transformer is kept.
        Using SrcCs As GeoCoordinateSystem = GeoCoordinateSystem.Create(TrnObj.SourceCSid)
            Using TrgCs As GeoCoordinateSystem = GeoCoordinateSystem.Create(TrnObj.TargetCSid)
                AvgScl = SupExtUnits.UnitScale(SrcCs.Unit, TrgCs.Unit)
            End Using
        End Using
    End Sub

    Public Function ToLatLon(ByVal WldPnt As Point3d) As Point3d
        Return TrnObj.TransformPoint(WldPnt)
    End Function

    Public Function ToLatLon(ByVal WldPts As List(Of Point3d)) As List(Of Point3d)
        Dim TrnLst As New List(Of Point3d)
        Dim PntCol As Point3dCollection = SupExtPntCollection.ToCollection(WldPts)
        ' The whole list is transformed in one batch call, and the result comes back as a new
        ' list.
        Dim TrnCol As Point3dCollection = TrnObj.TransformPoints(PntCol)
        TrnLst = ToList3D(TrnCol)
        Return TrnLst
    End Function

    Public Sub TransformList(ByRef PntLst As List(Of Point3d))
        Dim PntCol As Point3dCollection = TrnObj.TransformPoints(SupExtPntCollection.ToCollection(PntLst))
        ' Overwrites each element in place by index, which relies on TransformPoints returning one
        ' point per input in the same order.
        For PsCou As Integer = 0 To PntLst.Count - 1 Step 1
            PntLst(PsCou) = PntCol(PsCou)
        Next
    End Sub

    ''' <summary>
    ''' Only the two corners are transformed. The box is rebuilt with AddPoint because a transformed
    ''' minimum corner need not still be the minimum. Invalid extents are left as they are.
    ''' </summary>
    Public Sub TransformExtents(ByRef PrjExt As Extents3d)
        If PrjExt.IsValid Then
            Dim PntLst As New List(Of Point3d)
            PntLst.Add(PrjExt.MinPoint)
            PntLst.Add(PrjExt.MaxPoint)
            TransformList(PntLst)
            PrjExt = New Extents3d
            PrjExt.AddPoint(PntLst.Item(0))
            PrjExt.AddPoint(PntLst.Item(1))
        End If
    End Sub

    ''' <summary>
    ''' Returns only the ids whose entity yielded points and for which SetPoints reported success.
    ''' Erased objects are not opened, but entities on locked layers are opened for write anyway.
    ''' </summary>
    Public Function TransformObjects(ByVal OidLst As List(Of ObjectId)) As List(Of ObjectId)
        Dim ObjLst As New List(Of ObjectId)
        For Each ObjOid As ObjectId In OidLst
            Using AcEnt As Entity = ObjOid.GetObject(OpenMode.ForWrite, False, True)
                Dim PntLst As List(Of Point3d) = SupExtTransform.GetPoints(AcEnt.ObjectId)
                If PntLst.Count > 0 Then
                    TransformList(PntLst)
                    If SetPoints(AcEnt.ObjectId, PntLst, AvgScl) Then ObjLst.Add(ObjOid)
                End If
            End Using
        Next
        Return ObjLst
    End Function

    Public Sub TransformPoint(ByRef TrnPnt As Point3d)
        Dim PntLst As New List(Of Point3d)
        PntLst.Add(TrnPnt)
        TransformList(PntLst)
        TrnPnt = PntLst.Item(0)
    End Sub

    ''' <summary>
    ''' Applies the same transform as TransformPoint for callers that hold separate coordinates,
    ''' replacing all three values.
    ''' </summary>
    Public Sub TransformXYZ(ByRef HorVal As Double, ByRef VerVal As Double, ByRef ElvVal As Double)
        Dim OrgPnt As New Point3d(HorVal, VerVal, ElvVal)
        Dim TrnPnt As Point3d = TrnObj.TransformPoint(OrgPnt)
        HorVal = TrnPnt.X
        VerVal = TrnPnt.Y
        ElvVal = TrnPnt.Z
    End Sub

    Public Function UnitScale() As Double
        Return AvgScl
    End Function

    Private TrnObj As GeoCoordinateTransformer = Nothing

    Private AvgScl As Double = 1.0

    Public Property TruPrj As Boolean = True

#Region "IDisposable Support"
    Private Property Disposed As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal Disposing As Boolean)
        ' Repeated calls return at once, and the transformer is disposed only on the Disposing
        ' path.
        If Disposed Then Return
        If Disposing AndAlso TrnObj IsNot Nothing Then
            TrnObj.Dispose()
        End If
        Disposed = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
