' Stand-in for Civil 3D's ActiveX application (AeccXUiLand.AeccApplication), reached late-bound through AcadApplication.GetInterfaceObject.
Imports System.Xml.Linq
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AECC.Interop.UiLand

    ''' <summary>The Civil 3D application object: its active document's surfaces.</summary>
    Public Class AeccApplication
        Public ReadOnly Property ActiveDocument As New AeccDocument
    End Class

    Public Class AeccDocument
        Public ReadOnly Property Surfaces As New AeccSurfaces
    End Class

    Public Class AeccSurfaces
        ''' <summary>
        ''' Each LandXML surface becomes a TIN surface of its name in the active drawing, built on its points (P: northing
        ''' easting elevation) and faces (F: three point ids), each face's sides kept as breaklines, no triangle where the file
        ''' has no face (a file of points alone is triangulated whole). Returns the (last) surface made.
        ''' </summary>
        Public Function ImportXML(ByVal FileName As String) As Civil.DatabaseServices.TinSurface
            Dim Sur As Civil.DatabaseServices.TinSurface = Nothing
            Dim Doc As XDocument = XDocument.Load(FileName)
            For Each SurEl As XElement In Doc.Descendants().Where(Function(E) E.Name.LocalName = "Surface")
                Dim Col As New Point3dCollection
                Dim Ids As New Dictionary(Of String, Point3d)
                For Each PEl As XElement In SurEl.Descendants().Where(Function(E) E.Name.LocalName = "P")
                    Dim Nez As Double() = PEl.Value.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(S) Double.Parse(S, Globalization.CultureInfo.InvariantCulture)).ToArray()
                    Col.Add(New Point3d(Nez(1), Nez(0), Nez(2)))
                    Ids(CStr(PEl.Attribute("id"))) = Col(Col.Count - 1)
                Next
                Dim Faces As New List(Of Point3d())
                For Each FEl As XElement In SurEl.Descendants().Where(Function(E) E.Name.LocalName = "F")
                    Dim Abc As Point3d() = FEl.Value.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(S) Ids(S)).ToArray()
                    Faces.Add(New Point3d() {Abc(0), Abc(1), Abc(2), Abc(0)})
                Next
                Sur = MakeTin(CStr(SurEl.Attribute("name")), If(CStr(SurEl.Attribute("desc")), ""), Col, Faces)
            Next
            Return Sur
        End Function

        Private Shared Function MakeTin(ByVal Name As String, ByVal Description As String, ByVal Points As Point3dCollection, ByVal Faces As List(Of Point3d())) As Civil.DatabaseServices.TinSurface
            Dim Id = Civil.DatabaseServices.TinSurface.Create(Name, AutoCAD.DatabaseServices.ObjectId.Null)
            Dim Sur As Civil.DatabaseServices.TinSurface = CType(Id.Target, Civil.DatabaseServices.TinSurface)
            Sur.Description = Description
            For Each F As Point3d() In Faces
                Sur.Breaklines.Add(Civil.DatabaseServices.Flat.FromPoints(F))
            Next
            Sur.AddVertices(Points)
            If Faces.Count = 0 Then Return Sur
            ' The surface is the file's faces only: a triangle that fills the hull where the file has no face is hidden.
            Dim Key As Func(Of IEnumerable(Of Point3d), String) = Function(Ps) String.Join(";", Ps.Take(3).Select(Function(P) Math.Round(P.X, 6) & "," & Math.Round(P.Y, 6)).OrderBy(Function(S) S))
            Dim Own As New HashSet(Of String)(Faces.Select(Key))
            For Each T As Integer() In Sur.Tris.ToList()
                Dim Tri As Point3d() = T.Select(Function(I) Sur.Pts(I)).ToArray()
                If Not Own.Contains(Key(Tri)) Then Sur.Boundaries.Add(New Civil.DatabaseServices.SurfaceBoundaryData() With {.Kind = Civil.SurfaceBoundaryType.Hide, .Points = Tri})
            Next
            Sur.Build()
            Return Sur
        End Function
    End Class

End Namespace
