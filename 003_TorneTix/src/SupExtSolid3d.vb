' Turns a Solid3d into triangles by exporting it as a binary STL file in the temp folder and
' reading the facets back. StlOutCapable decides from the host product and version whether the
' export is tried. When it is not tried or no file appears, the list comes back empty.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports System.IO
Public Module SupExtSolid3d
#Region "ToTriangles"
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToTriangles(ByVal SolObj As Solid3d) As List(Of Triangle)
        Dim TriLst As New List(Of Triangle)

        If StlOutCapable() Then

            ' Unique name in the temp folder, so each call uses its own file. Deleting
            ' first keeps a stale file from being read if the export writes nothing.
            Dim TmpFil As String = Path.GetTempPath & System.Guid.NewGuid().ToString("N") & ".stl"
            File.Delete(TmpFil)

            ' The False argument asks for binary rather than ASCII output, which the reader below
            ' depends on.
            SolObj.StlOut(TmpFil, False)

            If File.Exists(TmpFil) Then

                Dim pntx, pnty, pntz As Single

                Using sr As BinaryReader = New BinaryReader(File.Open(TmpFil, FileMode.Open, FileAccess.Read))
                    ' skip header
                    sr.BaseStream.Seek(80, SeekOrigin.Begin)
                    ' After the 80-byte header comes a 32-bit triangle count, then 50 bytes per
                    ' facet: a 12-byte normal, three vertices of three 4-byte floats and a 2-byte
                    ' attribute field.
                    Dim ntri As Integer = sr.ReadInt32

                    ' Read triangles
                    Dim jj As Integer
                    For jj = 0 To ntri - 1 'how many triangles there are
                        ' The facet normal is skipped, so only vertex positions are kept.
                        sr.BaseStream.Seek(12, SeekOrigin.Current)

                        ' Read points
                        Dim PrfPts As New List(Of Point3d)
                        For ss As Short = 1 To 3
                            pntx = sr.ReadSingle()
                            pnty = sr.ReadSingle()
                            pntz = sr.ReadSingle()
                            PrfPts.Add(New Point3d(pntx, pnty, pntz))
                        Next
                        TriLst.Add(New Triangle(PrfPts(0), PrfPts(1), PrfPts(2), 0))

                        sr.BaseStream.Seek(2, SeekOrigin.Current)
                    Next
                    sr.Close()
                End Using

                File.Delete(TmpFil)
            End If
        End If
        Return TriLst
    End Function
#End Region

#Region "StlOutCapable"
    Public Function StlOutCapable() As Boolean

        ' AutoCAD passes at any version, ProductEnum.BricsCAD from major version 20 and
        ' ProductEnum.IntelliCAD from major version 10. For example, major 19 on BricsCAD returns
        ' False.
        If ProductType(ActEdt) = ProductEnum.AutoCAD Then
            Return True
        ElseIf ProductType(ActEdt) = ProductEnum.BricsCAD AndAlso Not VersionTrue(ActEdt).Major < 20 Then
            Return True
        ElseIf ProductType(ActEdt) = ProductEnum.IntelliCAD AndAlso Not VersionTrue(ActEdt).Major < 10 Then
            Return True
        Else : Return False
        End If

    End Function
#End Region

End Module
