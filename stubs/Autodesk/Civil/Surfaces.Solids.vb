' Stand-in for the host's API (Autodesk.Civil.DatabaseServices): a surface's solids (one prism under each triangle).
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices

    Partial Public MustInherit Class Surface

        ''' <summary>Solids from the surface down to a fixed elevation, one under each triangle, added to model space.</summary>
        Public Function CreateSolidsAtFixedElevation(ByVal Elevation As Double, ByVal LayerName As String, ByVal Color As Autodesk.AutoCAD.Colors.Color) As ObjectIdCollection
            Return MakeSolids(Function(P As Point3d) Elevation, LayerName, Color)
        End Function

        ''' <summary>Solids from the surface down to a depth below it, one under each triangle, added to model space.</summary>
        Public Function CreateSolidsAtDepth(ByVal Depth As Double, ByVal LayerName As String, ByVal Color As Autodesk.AutoCAD.Colors.Color) As ObjectIdCollection
            Return MakeSolids(Function(P As Point3d) P.Z - Depth, LayerName, Color)
        End Function

        Private Function MakeSolids(ByVal BotElv As Func(Of Point3d, Double), ByVal LayerName As String, ByVal Color As Autodesk.AutoCAD.Colors.Color) As ObjectIdCollection
            Dim Ids As New ObjectIdCollection()
            For Each T As Integer() In Tris
                Dim Sol As New Solid3d()
                For Each I As Integer In T
                    Sol.Top.Add(Pts(I))
                    Sol.Bottom.Add(New Point3d(Pts(I).X, Pts(I).Y, BotElv(Pts(I))))
                Next
                Dim Id As ObjectId = AddToModel(Database, Sol)
                Sol.Layer = LayerName
                If Color IsNot Nothing Then Sol.Color = Color
                Ids.Add(Id)
            Next
            Return Ids
        End Function

    End Class

End Namespace
