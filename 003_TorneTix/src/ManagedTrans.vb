Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' The point translation SupExtEditor asks of acedTrans, computed in managed code. A coordinate system
''' is given as a result buffer holding one value: a code (0 WCS, 1 UCS, 2 DCS of the current view,
''' 3 PSDCS) or a normal vector (that plane's ECS). With Disp nonzero the point is a
''' displacement and is turned only, not moved. Returns 5100 (RTNORM), or -5001 (RTERROR) for a code it
''' cannot read.
''' </summary>
Public Module ManagedTrans

    Public Const RtNorm As Integer = 5100
    Public Const RtError As Integer = -5001

    Public Function Trans(ByVal Pnt As Double(), ByVal FromRb As IntPtr, ByVal ToRb As IntPtr, ByVal Disp As Integer, ByVal Res As Double()) As Integer
        Dim FromMtx As Matrix3d, ToMtx As Matrix3d
        If Not ToWorld(ResultBuffer.Create(FromRb, False), FromMtx) Then Return RtError
        If Not ToWorld(ResultBuffer.Create(ToRb, False), ToMtx) Then Return RtError
        Dim CnvMtx As Matrix3d = ToMtx.Inverse() * FromMtx
        If Disp <> 0 Then
            Dim CnvVec As Vector3d = New Vector3d(Pnt(0), Pnt(1), Pnt(2)).TransformBy(CnvMtx)
            Res(0) = CnvVec.X : Res(1) = CnvVec.Y : Res(2) = CnvVec.Z
        Else
            Dim CnvPnt As Point3d = New Point3d(Pnt(0), Pnt(1), Pnt(2)).TransformBy(CnvMtx)
            Res(0) = CnvPnt.X : Res(1) = CnvPnt.Y : Res(2) = CnvPnt.Z
        End If
        Return RtNorm
    End Function

    ''' <summary>
    ''' The matrix from the coordinate system named in CodBuf to the WCS.
    ''' </summary>
    Public Function ToWorld(ByVal CodBuf As ResultBuffer, ByRef RetMtx As Matrix3d) As Boolean
        RetMtx = Matrix3d.Identity
        If CodBuf Is Nothing Then Return False
        Dim CodVal() As TypedValue = CodBuf.AsArray
        If CodVal.Length <> 1 Then Return False
        Select Case CodVal(0).TypeCode
            Case LispDataType.Int16, LispDataType.Int32
                Select Case CInt(CodVal(0).Value)
                    Case 0
                        RetMtx = Matrix3d.Identity
                    Case 1
                        RetMtx = Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem
                    Case 2, 3
                        ' The host has no paper space viewports here, so the paper space display
                        ' coordinates are those of the current view.
                        Dim CurViw As ViewTableRecord = Application.DocumentManager.MdiActiveDocument.Editor.GetCurrentView()
                        RetMtx = Matrix3d.Rotation(-CurViw.ViewTwist, CurViw.ViewDirection, CurViw.Target) *
                                 Matrix3d.Displacement(CurViw.Target - Point3d.Origin) *
                                 PlaneAxes(CurViw.ViewDirection)
                    Case Else
                        Return False
                End Select
            Case LispDataType.Point3d
                Dim NrmPnt As Point3d = CType(CodVal(0).Value, Point3d)
                Dim NrmVec As New Vector3d(NrmPnt.X, NrmPnt.Y, NrmPnt.Z)
                If NrmVec.IsZeroLength Then Return False
                RetMtx = PlaneAxes(NrmVec)
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' The axes the arbitrary axis rule gives a normal: X is the world Y (near the Z axis) or the world
    ''' Z crossed with the normal, Y the normal crossed with X.
    ''' </summary>
    Public Function PlaneAxes(ByVal NrmVec As Vector3d) As Matrix3d
        Dim AxsZ As Vector3d = NrmVec.GetNormal()
        Dim AxsX As Vector3d
        If Math.Abs(AxsZ.X) < 1.0 / 64.0 AndAlso Math.Abs(AxsZ.Y) < 1.0 / 64.0 Then
            AxsX = Vector3d.YAxis.CrossProduct(AxsZ).GetNormal()
        Else
            AxsX = Vector3d.ZAxis.CrossProduct(AxsZ).GetNormal()
        End If
        Dim AxsY As Vector3d = AxsZ.CrossProduct(AxsX).GetNormal()
        Return Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis, Vector3d.ZAxis,
                                              Point3d.Origin, AxsX, AxsY, AxsZ)
    End Function

End Module
