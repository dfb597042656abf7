Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Drag jig of FigPrjSur: the cursor picks a spot beside the base curve; the nearest point of the
''' curve (found in plan on its flattened copy) is the reference point, and a line from it toward
''' the cursor at the given percent slope, up where the surface lies above the reference point and
''' down where it lies below, is carried to its intersection with the surface.
''' </summary>
Public Class ProjectJig
    Inherits EntityJig

    Public PrjCrvObj As Curve
    Public PrjCrvFlt As Curve
    Public PrjSurNam As String = ""
    Public PrjUseSlp As Double
    Public PrjRefPnt As Point3d
    Public PrjUsePnt As Point3d
    Private PrjCurPnt As Point3d

    Public Sub New(ByVal PrjLin As Line)
        MyBase.New(PrjLin)
    End Sub

    ''' <summary>
    ''' Runs the drag; OK once a point is picked and the projection reaches the surface.
    ''' </summary>
    Public Function Run() As PromptStatus
        Dim DrgRes As PromptResult = SupExtEditor.ActEdt.Drag(Me)
        If DrgRes.Status = PromptStatus.OK Then
            If Not Project() Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Projection Does Not Reach The Surface !!!", True)
                Return PromptStatus.Error
            End If
        End If
        Return DrgRes.Status
    End Function

    Protected Overrides Function Sampler(ByVal Prompts As JigPrompts) As SamplerStatus
        Dim PntOpt As New JigPromptPointOptions(vbLf & "DS> Projection Side:")
        PntOpt.UserInputControls = UserInputControls.Accept3dCoordinates
        Dim PntRes As PromptPointResult = Prompts.AcquirePoint(PntOpt)
        If PntRes.Status <> PromptStatus.OK Then Return SamplerStatus.Cancel
        If PntRes.Value.IsEqualTo(PrjCurPnt) Then Return SamplerStatus.NoChange
        PrjCurPnt = PntRes.Value
        Return SamplerStatus.OK
    End Function

    Protected Overrides Function Update() As Boolean
        Project()
        Dim PrjLin As Line = CType(Entity, Line)
        PrjLin.StartPoint = PrjRefPnt
        PrjLin.EndPoint = PrjUsePnt
        Return True
    End Function

    ''' <summary>
    ''' Sets PrjRefPnt and PrjUsePnt from the last cursor point; False when the slope line misses
    ''' the surface.
    ''' </summary>
    Private Function Project() As Boolean
        Dim FltPnt As Point3d = PrjCrvFlt.GetClosestPointTo(New Point3d(PrjCurPnt.X, PrjCurPnt.Y, 0.0#), False)
        ' The flattened copy shares the plan geometry; the base curve point seen straight down
        ' from it is the 3D reference point.
        PrjRefPnt = PrjCrvObj.GetClosestPointTo(FltPnt, Vector3d.ZAxis, False)
        Dim HorVec As New Vector3d(PrjCurPnt.X - PrjRefPnt.X, PrjCurPnt.Y - PrjRefPnt.Y, 0.0#)
        If HorVec.Length = 0.0# Then
            PrjUsePnt = PrjRefPnt
            Return False
        End If
        HorVec = HorVec.GetNormal
        Dim SurElv As Double = Surfaces.ElevAtPoint(New Point3d(PrjCurPnt.X, PrjCurPnt.Y, 0.0#), PrjSurNam)
        Dim SlpVal As Double = Math.Abs(PrjUseSlp) / 100.0#
        If SurElv <> -32767.0 AndAlso SurElv < PrjRefPnt.Z Then SlpVal = -SlpVal
        Dim DirPnt As Point3d = PrjRefPnt + New Vector3d(HorVec.X, HorVec.Y, SlpVal)
        Dim IntPnt As Point3d = Surfaces.Intersection(PrjSurNam, PrjRefPnt, DirPnt)
        ' Surfaces.Intersection gives the origin when the ray misses.
        If IntPnt.IsEqualTo(Point3d.Origin) Then
            PrjUsePnt = PrjRefPnt
            Return False
        End If
        PrjUsePnt = IntPnt
        Return True
    End Function

End Class
