Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Drags the radius of a circle about its fixed center: the radius is the distance from the center
''' to the cursor. The circle handed in is changed in place, so the caller reads its Radius back.
''' </summary>
Public Class CircleJig
    Inherits EntityJig

    Private CurPnt As Point3d

    Public Sub New(ByVal CrlEnt As Circle)
        MyBase.New(CrlEnt)
        CurPnt = CrlEnt.Center
    End Sub

    Protected Overrides Function Sampler(ByVal JigPmt As JigPrompts) As SamplerStatus
        Dim CrlEnt As Circle = CType(Entity, Circle)
        Dim JigOpt As New JigPromptPointOptions(vbLf & "DS> Radius: ")
        JigOpt.BasePoint = CrlEnt.Center
        JigOpt.UseBasePoint = True
        JigOpt.UserInputControls = UserInputControls.Accept3dCoordinates
        Dim PntRes As PromptPointResult = JigPmt.AcquirePoint(JigOpt)
        If PntRes.Status <> PromptStatus.OK Then Return SamplerStatus.Cancel
        ' A point on the center gives no circle.
        If PntRes.Value.IsEqualTo(CrlEnt.Center) Then Return SamplerStatus.NoChange
        CurPnt = PntRes.Value
        Return SamplerStatus.OK
    End Function

    Protected Overrides Function Update() As Boolean
        Dim CrlEnt As Circle = CType(Entity, Circle)
        Dim RadVal As Double = CrlEnt.Center.DistanceTo(CurPnt)
        If RadVal <= 0 Then Return False
        CrlEnt.Radius = RadVal
        Application.SetSystemVariable("MODEMACRO", "Radius: " & RadVal.ToString("0.000"))
        Return True
    End Function

End Class
