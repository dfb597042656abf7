' Stand-in for the host's .NET API (Autodesk.AutoCAD.EditorInput): -LANDXMLIN run through Editor.Command, reading the alignments of a LandXML file.
Imports System.Globalization
Imports System.Xml.Linq
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Civ = Autodesk.Civil.DatabaseServices

Namespace Autodesk.AutoCAD.EditorInput

    Partial Public Class Editor

        ''' <summary>
        ''' -LANDXMLIN with FILEDIA 0: the file path is the answer. Each Alignment of the file becomes a siteless alignment on the
        ''' current layer with the first alignment style, stationed from staStart, of its CoordGeom's Line and Curve elements
        ''' (points as "northing easting"); each ProfAlign in it a layout profile of its PVIs ("station elevation").
        ''' </summary>
        Private Sub LandXmlIn(ByVal Args As List(Of Object))
            If Args.Count < 1 OrElse Not IO.File.Exists(Convert.ToString(Args(0))) Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "-LANDXMLIN: no such file")
            Dim Xml As XDocument = XDocument.Load(Convert.ToString(Args(0)))
            Dim Db As Database = Document.Database
            Dim Sty As Civ.Styles.StyleCollectionBase = CivilDocument.GetCivilDocument(Db).Styles.AlignmentStyles
            Using Tr As Transaction = Db.TransactionManager.StartTransaction()
                For Each AliXml As XElement In Xml.Descendants().Where(Function(E) E.Name.LocalName = "Alignment")
                    Dim AliId As ObjectId = Civ.Alignment.Create(Db, CStr(AliXml.Attribute("name")), ObjectId.Null, Db.Clayer, If(Sty.Count > 0, Sty(0), ObjectId.Null), ObjectId.Null)
                    Dim Ali As Civ.Alignment = CType(Tr.GetObject(AliId, OpenMode.ForWrite), Civ.Alignment)
                    If AliXml.Attribute("staStart") IsNot Nothing Then Ali.ReferencePointStation = Num(AliXml.Attribute("staStart").Value)
                    For Each Geo As XElement In AliXml.Descendants().Where(Function(E) E.Name.LocalName = "Line" OrElse E.Name.LocalName = "Curve")
                        Dim Beg As Point3d = Pnt(Geo, "Start"), Fin As Point3d = Pnt(Geo, "End")
                        If Geo.Name.LocalName = "Line" Then
                            Ali.Entities.AddFixedLine(Beg, Fin)
                        Else
                            ' The sweep from start to end about the centre, in the arc's own direction, tells a major arc.
                            Dim Ctr As Point3d = Pnt(Geo, "Center")
                            Dim Cw As Boolean = String.Equals(CStr(Geo.Attribute("rot")), "cw", StringComparison.OrdinalIgnoreCase)
                            Dim Swp As Double = Math.Atan2(Fin.Y - Ctr.Y, Fin.X - Ctr.X) - Math.Atan2(Beg.Y - Ctr.Y, Beg.X - Ctr.X)
                            If Cw Then Swp = -Swp
                            If Swp <= 0 Then Swp += 2 * Math.PI
                            Ali.Entities.AddFixedCurve(Beg, Fin, Num(Geo.Attribute("radius").Value), Cw, Swp > Math.PI)
                        End If
                    Next
                    For Each PrfXml As XElement In AliXml.Descendants().Where(Function(E) E.Name.LocalName = "ProfAlign")
                        Dim PrfId As ObjectId = Civ.Profile.CreateByLayout(CStr(PrfXml.Attribute("name")), AliId, Db.Clayer, ObjectId.Null, ObjectId.Null)
                        Dim Prf As Civ.Profile = CType(Tr.GetObject(PrfId, OpenMode.ForWrite), Civ.Profile)
                        For Each Pvi As XElement In PrfXml.Elements().Where(Function(E) E.Name.LocalName = "PVI")
                            Dim Val As String() = Pvi.Value.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                            Prf.PVIs.AddPVI(Num(Val(0)), Num(Val(1)))
                        Next
                    Next
                Next
                Tr.Commit()
            End Using
        End Sub

        Private Shared Function Num(ByVal Text As String) As Double
            Return Double.Parse(Text, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The plan point of a child element written as "northing easting".</summary>
        Private Shared Function Pnt(ByVal Geo As XElement, ByVal Name As String) As Point3d
            Dim Val As String() = Geo.Elements().First(Function(E) E.Name.LocalName = Name).Value.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Return New Point3d(Num(Val(1)), Num(Val(0)), 0)
        End Function

    End Class

End Namespace
