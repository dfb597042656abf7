' Prompts for a 3D polyline, feature line, line or spline and rewrites its vertex elevations by
' one of four methods, or reports its per-segment grades in a grid. The chosen method is
' remembered in the registry, and the vertices are read once into a list of Vertex3d. Any
' elevation method changes only that list between two snapped vertices; the list's elevations are
' then written back to the entity. OSMODE, and OSNAPZ for the plane method, are switched for the
' picks and set back to their saved values. Temporary markers are drawn while the command runs and
' cleared before the transaction commits.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp
Imports System.Drawing
Imports System.Windows.Forms
Imports Acd = Autodesk.AutoCAD.DatabaseServices

Partial Module FigCmdUtils
    Public Sub Grade()
        'The Grade function assigns elevations to figure vertices by interpolating
        'between the end-elevations of the figure.  The elevations can be assigned
        'based on a grade or percent slope from fixed selected start and end
        'elevations along the figure; the elevations can be assigned by projecting
        'the figure to a line defined by a start and end selected points; or, the
        'elevations can be projected from a plane defined by a start point and
        'plane slope direction and percent slope.
        SetCommandHelp(ActEdt, "")

        ' The allowed classes limit the pick to the entity kinds GenFigures.GetData is given
        ' below; anything else gets the reject message and the prompt repeats.
        Dim Prp As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions("" & vbLf & "DS> Select Figure: ")
        Prp.SetRejectMessage("" & vbLf & "DS> Selection Error !")
        Prp.AddAllowedClass(GetType(Polyline3d), True)
        Prp.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.FeatureLine), True)
        Prp.AddAllowedClass(GetType(Line), True)
        Prp.AddAllowedClass(GetType(Polyline3d), True)
        Prp.AddAllowedClass(GetType(Spline), True)
        Dim Pbr As Autodesk.AutoCAD.EditorInput.PromptEntityResult = ActEdt.GetEntity(Prp)
        If (Pbr.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then Exit Sub
        Dim IdFig As ObjectId = Pbr.ObjectId

        ' Keyword case matters only for the capital letters shown to the user; every later test
        ' upper-cases StringResult, so "proJect" is matched as "PROJECT".
        Dim Pko As New Autodesk.AutoCAD.EditorInput.PromptKeywordOptions("" & vbCrLf & "DS> Method ")
        Pko.Keywords.Add("Elevations")
        Pko.Keywords.Add("Grade")
        Pko.Keywords.Add("Plane")
        Pko.Keywords.Add("proJect")
        Pko.Keywords.Add("Report")
        ' The last method used is read back as the default, so pressing Enter repeats the previous
        ' choice.
        Pko.Keywords.Default = GenRegistry.RegGetValue("C3DTools", "FigGrdElv", "PrcMth", "Elevations")
        Dim Pkr As Autodesk.AutoCAD.EditorInput.PromptResult = ActEdt.GetKeywords(Pko)
        ' A keyword answer and a plain OK both go on; anything else, such as a cancel, ends the
        ' command before any transaction is opened.
        If (Pkr.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK And Pkr.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword) Then Exit Sub
        GenRegistry.RegPutValue("C3DTools", "FigGrdElv", "PrcMth", Pkr.StringResult)

        Dim Db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using Trx As Transaction = Db.TransactionManager.StartTransaction
            Dim EntFig As Acd.Entity = Trx.GetObject(IdFig, OpenMode.ForWrite)
            ' Vers is the single working copy of the vertices; every branch below edits its Point
            ' elevations by index and then sends Vertex3dList.Elevations(Vers) back to the entity.
            Dim Vers As List(Of Vertex3d) = GenFigures.GetData(EntFig)
            Dim Indx As Integer = 0
            ' Each vertex gets a plus marker and its list index, so the user can see which
            ' vertices the start and end picks will cover.
            Dim Txsz As Double = TextSize(ActEdt()) * 0.75
            For Each Vert As Vertex3d In Vers
                DrawPlus(ActEdt, Vert.Point, 8)
                DrawText(ActEdt, SupExtPoint3d.North(Vert.Point, Txsz).East(Txsz), Indx.ToString, Txsz, 0, 4)
                Indx += 1
            Next Vert
            Dim BegFig As Point3d
            Dim EndFig As Point3d
            Dim Osmod As Short
            ' Report needs no start or end picks and goes straight to the grid in the Else branch.
            If StrComp(Pkr.StringResult.ToUpper, "REPORT") <> 0 Then
                'Get the beginning and ending points from the user in case they want to
                'limit the elevation assignment to just the selected vertices.

                Osmod = Core.Application.GetSystemVariable("OSMODE")
                EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
                ' OSMODE 1 is Endpoint snap, so picks land exactly on vertices and the IndexOf
                ' lookups below can find them.
                Core.Application.SetSystemVariable("OSMODE", 1)
                Dim Bgo As New PromptPointOptions("" & vbCrLf & "DS> Figure Start Point (Enter for Beginning): ")
                Bgo.AllowNone = True
                Dim Bgr As PromptPointResult = ActEdt.GetPoint(Bgo)
                If (Bgr.Status = PromptStatus.OK) Then
                    BegFig = Bgr.Value
                Else
                    ' Pressing Enter (AllowNone) falls back to the first vertex, so the default
                    ' range is the whole figure.
                    BegFig = Vers(0).Point
                End If
                If SupExtPoint3d.IsValid(BegFig) Then
                    DrawTriangle(ActEdt, BegFig, 10)

                    Dim Ndo As New PromptPointOptions("" & vbCrLf & "DS> Figure Ending Point (Enter for Last): ")
                    Ndo.AllowNone = True
                    Dim Ndr As PromptPointResult = ActEdt.GetPoint(Ndo)
                    If (Ndr.Status = PromptStatus.OK) Then
                        EndFig = Ndr.Value
                    Else
                        EndFig = Vers(Vers.Count - 1).Point
                    End If
                    If SupExtPoint3d.IsValid(EndFig) Then
                        DrawTriangle(ActEdt, EndFig, 10)

                        ' Both picks must coincide with vertices of the figure; IndexOf gives -1
                        ' for a point that does not, and the whole method is then skipped with the
                        ' message below.
                        Dim Begx As Integer = Vertex3dList.IndexOf(Vers, BegFig)
                        Dim Endx As Integer = Vertex3dList.IndexOf(Vers, EndFig)
                        EchoString(ActEdt, String.Format("DS> Begin Index: {0}, Ending Index: {1}", Begx, Endx), True)
                        If Begx > -1 AndAlso Endx > -1 Then

                            Select Case Pkr.StringResult.ToUpper

                                Case "ELEVATIONS", "PROJECT"
                                    'The Project option creates a line from the first
                                    'and last points in the elevation list and projects
                                    'the points in the list onto that line.

                                    Dim Sdo As New PromptDoubleOptions("" & vbCrLf & "DS> Starting Elevation:")
                                    Sdo.AllowNone = True
                                    ' The defaults are the picked points' own Z values, so
                                    ' pressing Enter keeps the existing end elevations.
                                    Sdo.DefaultValue = BegFig.Z
                                    Dim Sdr As PromptDoubleResult = ActEdt.GetDouble(Sdo)
                                    If Sdr.Status = PromptStatus.OK Then
                                        Dim Edo As New PromptDoubleOptions("" & vbCrLf & "DS> Ending Elevation:")
                                        Edo.AllowNone = True
                                        Edo.DefaultValue = EndFig.Z
                                        Dim Edr As PromptDoubleResult = ActEdt.GetDouble(Edo)
                                        If Edr.Status = PromptStatus.OK Then

                                            ' The typed elevations are applied to the picked
                                            ' points first, so the swap below moves each elevation
                                            ' together with its point.
                                            BegFig.SetElevAbsolute(Sdr.Value)
                                            EndFig.SetElevAbsolute(Edr.Value)

                                            ' After the swap Begx is not greater than Endx, so the
                                            ' loops below can always step forward.
                                            If Begx > Endx Then GenSystem.SwapWith(BegFig, EndFig) : GenSystem.SwapWith(Begx, Endx)

                                            If StrComp(Pkr.StringResult.ToUpper, "ELEVATIONS") = 0 Then
                                                ' The end vertex is set here because the
                                                ' interpolation loop below stops at Endx - 1.
                                                Vers.Item(Begx).Point.SetElevAbsolute(BegFig.Z)
                                                Vers.Item(Endx).Point.SetElevAbsolute(EndFig.Z)

                                                Dim DltElv As Double = (EndFig.Z - BegFig.Z)
                                                Dim ChnLen As Double = 0
                                                ' ChnLen is the length along the figure from Begx to
                                                ' Endx, segment by segment using each start vertex's
                                                ' bulge. If Begx equals Endx the loop is empty, and
                                                ' so is the next one, so no division by zero occurs.
                                                For Indx = Begx To Endx - 1
                                                    ChnLen += SupExtMath.Distance(Vers(Indx).Point, Vers(Indx + 1).Point, Vers(Indx).Bulge)
                                                Next
                                                Dim PntLen As Double = 0
                                                For Indx = Begx To Endx - 1
                                                    ' Each vertex takes the fraction of chain length
                                                    ' reached so far. Example: segments 10, 20 and 10
                                                    ' (ChnLen 40), start 100, end 104: vertices get 100,
                                                    ' 100 + 4 × 10/40 = 101, and 100 + 4 × 30/40 = 103,
                                                    ' and the end vertex keeps 104.
                                                    Dim Pct As Double = PntLen / ChnLen
                                                    Dim DltElvPnt As Double = DltElv * Pct
                                                    Dim ElvPnt As Double = BegFig.Z + DltElvPnt
                                                    Vers.Item(Indx).Point.SetElevAbsolute(ElvPnt)
                                                    PntLen += SupExtMath.Distance(Vers(Indx).Point, Vers(Indx + 1).Point, Vers(Indx).Bulge)
                                                Next

                                            ElseIf StrComp(Pkr.StringResult.ToUpper, "PROJECT") = 0 Then
                                                ' The temporary Line runs between the two picked
                                                ' points at their typed elevations; each vertex in
                                                ' the range is snapped to it and takes the Z of the
                                                ' snapped point. The Line is disposed without being
                                                ' added to the drawing.
                                                Using Lin As New Line(BegFig, EndFig)
                                                    For Indx = Begx To Endx
                                                        Dim Pt As Point3d = SupExtLine.SnapPoint(Lin, Vers(Indx).Point)
                                                        Vers.Item(Indx).Point.SetElevAbsolute(Pt.Z)
                                                    Next
                                                End Using
                                            End If

                                            GenFigures.SetElevList(EntFig, Vertex3dList.Elevations(Vers))
                                        End If
                                    End If

                                Case "GRADE"

                                    Dim Sdo As New PromptDoubleOptions("" & vbCrLf & "DS> Starting Elevation:")
                                    Sdo.AllowNone = True
                                    Sdo.DefaultValue = BegFig.Z
                                    Dim Sdr As PromptDoubleResult = ActEdt.GetDouble(Sdo)
                                    If Sdr.Status = PromptStatus.OK Then

                                        ' The default slope is the existing rise over the straight
                                        ' distance between the two picked points, expressed in
                                        ' percent.
                                        Dim Len As Double = SupExtMath.Distance(BegFig, EndFig, False)
                                        Dim Dlt As Double = (EndFig.Z - BegFig.Z)

                                        Dim Pdo As New PromptDoubleOptions("" & vbCrLf & "DS> Percent Slope:")
                                        Pdo.DefaultValue = (Dlt / Len) * 100
                                        Dim Pdr As PromptDoubleResult = ActEdt.GetDouble(Pdo)
                                        If Pdr.Status = PromptStatus.OK Then

                                            Dim Pct As Double = Pdr.Value
                                            ' Slp holds a running elevation, not a slope: it
                                            ' starts at the typed starting elevation and grows by
                                            ' each segment's length times the percent.
                                            Dim Slp As Double = Sdr.Value

                                            ' The grade runs from the first picked vertex toward
                                            ' the second, whichever direction that is along the
                                            ' figure; there is no swap here. Example: start 100,
                                            ' 2%, segments 10 and 20 give 100, 100.2 and 100.6.
                                            If Begx < Endx Then
                                                For Indx = Begx To Endx
                                                    Vers.Item(Indx).Point.SetElevAbsolute(Slp)
                                                    If Indx < Endx Then
                                                        Dim Seg As Double = SupExtMath.Distance(Vers(Indx).Point, Vers(Indx + 1).Point, Vers(Indx).Bulge)
                                                        Slp += Seg * (Pct / 100)
                                                    End If
                                                Next
                                            Else
                                                For Indx = Begx To Endx Step -1
                                                    Vers.Item(Indx).Point.SetElevAbsolute(Slp)
                                                    If Indx > Endx Then
                                                        ' Walking backward, the segment between Indx - 1 and
                                                        ' Indx is measured with the bulge of Indx - 1, the
                                                        ' vertex where that segment begins.
                                                        Dim Seg As Double = SupExtMath.Distance(Vers(Indx).Point, Vers(Indx - 1).Point, Vers(Indx - 1).Bulge)
                                                        Slp += Seg * (Pct / 100)
                                                    End If
                                                Next
                                            End If

                                            GenFigures.SetElevList(EntFig, Vertex3dList.Elevations(Vers))
                                        End If
                                    End If

                                Case "PLANE"

                                    ' OSNAPZ is forced to 0 so the plane picks keep the Z of the
                                    ' snapped geometry. The saved value is put back after this
                                    ' Case, whether or not the prompts succeeded.
                                    Dim Cos As Short = Core.Application.GetSystemVariable("OSNAPZ")
                                    If Cos = 1 Then
                                        EchoString(ActEdt, "DS> OSNAPZ set to 0 (Use Z-value of picked point) ...", True)
                                        Core.Application.SetSystemVariable("OSNAPZ", 0)
                                    End If

                                    Dim Pno As New PromptPointOptions("" & vbCrLf & "DS> Plane Start: ")
                                    Dim Pnr As PromptPointResult = ActEdt.GetPoint(Pno)
                                    If Pnr.Status = PromptStatus.OK Then
                                        DrawSquare(ActEdt, Pnr.Value, 10)
                                        EchoString(ActEdt, "", True)
                                        EchoString(ActEdt, "DS> Plane Start Elevation: " & Pnr.Value.Z.ToString("0.000"), True)

                                        Dim Pdo As New PromptPointOptions("" & vbCrLf & "DS> Plane Direction: ")
                                        Pdo.UseBasePoint = True
                                        Pdo.BasePoint = Pnr.Value
                                        Dim Pdr As PromptPointResult = ActEdt.GetPoint(Pdo)
                                        If Pdr.Status = PromptStatus.OK Then
                                            DrawSquare(ActEdt, Pdr.Value, 10)

                                            Dim PStr As Point3d = Pnr.Value
                                            Dim PDir As Point3d = Pdr.Value

                                            Dim Len As Double = SupExtMath.Distance(PStr, PDir, False)
                                            Dim Dlt As Double = (PDir.Z - PStr.Z)
                                            Dim Pdo1 As New PromptDoubleOptions("" & vbCrLf & "DS> Percent Slope:")
                                            ' The default percent is the slope between the two
                                            ' picked points; accepting it leaves the direction
                                            ' point's elevation as picked.
                                            Pdo1.DefaultValue = (Dlt / Len * 100)
                                            Dim Pdr1 As PromptDoubleResult = ActEdt.GetDouble(Pdo1)
                                            If Pdr1.Status = PromptStatus.OK Then

                                                Dim Pct As Double = Pdr1.Value
                                                ' The direction point is raised or lowered so the
                                                ' plane rises Len × Pct/100 over the picked
                                                ' distance. Example: Len 50 and 4% put PDir 2 units
                                                ' above the plane start.
                                                PDir.SetElevAbsolute(PStr.Z + Len * (Pct / 100))
                                                Dim Azm As Double = SupExtMath.Azimuth(PStr, PDir)
                                                ' PntL and PntR sit half the picked distance to
                                                ' either side of PDir, at right angles to the
                                                ' direction and at PDir's elevation. The plane
                                                ' through PStr, PntL and PntR therefore slopes along
                                                ' the picked direction and is level across it.
                                                Dim PntL As Point3d = SupExtMath.PntPolar(PDir, Azm + 270, Len * 0.5, PDir.Z)
                                                Dim PntR As Point3d = SupExtMath.PntPolar(PDir, Azm + 90, Len * 0.5, PDir.Z)

                                                ' The plane gives each vertex its elevation
                                                ' independently, so the swap only lets the loop
                                                ' below run forward.
                                                If Begx > Endx Then
                                                    GenSystem.SwapWith(BegFig, EndFig)
                                                    GenSystem.SwapWith(Begx, Endx)
                                                End If
                                                For Indx = Begx To Endx
                                                    Dim Pnt As Point3d = Vers(Indx).Point
                                                    ' PntA and PntB form a vertical line through the
                                                    ' vertex; Pnt is passed as the last argument to
                                                    ' RayPlaneIntersect, and its Z afterwards becomes
                                                    ' the vertex elevation.
                                                    Dim PntA As Point3d = New Point3d(Pnt.X, Pnt.Y, 32000)
                                                    Dim PntB As Point3d = New Point3d(Pnt.X, Pnt.Y, 30000)
                                                    SupExtMath.RayPlaneIntersect(PntA, PntB, PStr, PntL, PntR, Pnt)
                                                    Vers.Item(Indx).Point.SetElevAbsolute(Pnt.Z)
                                                Next
                                                GenFigures.SetElevList(EntFig, Vertex3dList.Elevations(Vers))
                                            End If
                                        End If
                                    End If
                                    Core.Application.SetSystemVariable("OSNAPZ", Cos)
                            End Select
                        Else
                            EchoString(ActEdt, "DS> One or more picked points are not vertices of selected figure !!!", True)
                        End If
                    End If
                End If
                Core.Application.SetSystemVariable("OSMODE", Osmod)
            Else
                EchoString(ActEdt, "DS> Collecting Points ... ", False)
                ' All survey points are gathered so that each vertex lying on one can be labelled
                ' in the Comment column.
                Dim PntLst As List(Of SurveyPoint) = Points.GetAll()
                EchoString(ActEdt, "DS> Collecting Points ... Done.", True)
                Using Dvw As New DataGridView
                    Dvw.AllowUserToAddRows = False
                    Dvw.RowHeadersVisible = False
                    Dvw.Columns.Add("COL001", "Station")
                    Dvw.Columns.Add("COL002", "Elevation")
                    Dvw.Columns.Add("COL003", "Grade")
                    Dvw.Columns.Add("COL004", "Slope")
                    Dvw.Columns.Add("COL005", "Ratio")
                    Dvw.Columns.Add("COL006", "H-Dist")
                    Dvw.Columns.Add("COL007", "V-Dist")
                    Dvw.Columns.Add("COL008", "S-Dist")
                    Dvw.Columns.Add("COL009", "Comment")
                    Dim TotHDist As Double
                    Dim PrevHDist As Double
                    Dim PrevElev As Double
                    ' Cndx flags whether a previous vertex exists. It starts at 0, and after the
                    ' first vertex the column loop below leaves it at 8, then it is incremented.
                    ' It stays above 0 for every later vertex, so a segment row is added before
                    ' each vertex except the first.
                    Dim Cndx As Integer = 0
                    For Indx = 0 To Vers.Count - 1
                        Dim [Rem] As String = ""
                        Dim Indr As Integer
                        Dim Perd As SurveyPoint
                        If PntLst.Count > 0 Then
                            Indr = PointList.IndexOf(PntLst, Vers.Item(Indx).Point)
                            If Indr > -1 Then
                                Perd = PntLst.Item(Indr)
                                ' The comment is the matched SurveyPoint's Point value, followed
                                ' by its raw description in parentheses when GenStrings.IsValid
                                ' accepts it.
                                [Rem] = Perd.Point
                                If GenStrings.IsValid(Perd.RawDescription) Then [Rem] = [Rem] & " (" & Perd.RawDescription & ")"
                            End If
                        End If
                        Dim Pnt As Point3d = Vers.Item(Indx).Point
                        Dim Cel As Double = Pnt.Z
                        If Cndx > 0 Then
                            ' TotHDist is the running station along the figure. DltH is this
                            ' segment's share of it, since PrevHDist is the station of the
                            ' previous vertex.
                            TotHDist += SupExtMath.Distance(Vers(Indx - 1).Point, Vers(Indx).Point, Vers(Indx - 1).Bulge)
                            Dim DltH As Double = TotHDist - PrevHDist
                            Dim DltV As Double = Cel - PrevElev
                            Dim FulS As Double = Math.Sqrt((Math.Pow(DltH, 2) + Math.Pow(DltV, 2)))
                            ' Example: DltH 20 and DltV 0.5 give grade 2.5%, slope about 1.43°,
                            ' ratio 40:1 and S-Dist about 20.006.
                            Dim Grad As Double = CDbl(IIf(DltH > 0, (DltV / DltH) * 100, 0))
                            Dim Slp As Double = CDbl(IIf(DltH > 0, GenConvert.Rad2Deg(Math.Atan(DltV / DltH)), 0))
                            ' A ratio of 9999 or more is shown as INF:1. When DltV is 0 the ratio
                            ' is set to 0 and shows as 0:1.
                            Dim Rat As Double = CDbl(IIf(DltV <> 0, Math.Abs(DltH) / Math.Abs(DltV), 0))
                            Dim SGrd As String = Format(Grad, "0.0") & "%"
                            Dim SSlp As String = Format(Slp, "0.00") & "°"
                            Dim SRat As String = CStr(IIf(Rat < 9999, Format(Rat, "0") & ":1", "INF:1"))
                            Dim SHDt As String = Format(DltH, "0.00")
                            Dim SVDt As String = Format(DltV, "0.00")
                            Dim SSDt As String = Format(FulS, "0.000")
                            ' Segment rows carry only the between-vertex columns; their Station,
                            ' Elevation and Comment cells are greyed. The vertex rows below grey
                            ' the opposite columns, so the grid alternates vertex and segment
                            ' rows.
                            Dvw.Rows.Add("", "", SGrd, SSlp, SRat, SHDt, SVDt, SSDt, "")

                            Dvw.Item(0, Dvw.Rows.Count - 1).Style.BackColor = Color.Gainsboro
                            Dvw.Item(1, Dvw.Rows.Count - 1).Style.BackColor = Color.Gainsboro
                            Dvw.Item(8, Dvw.Rows.Count - 1).Style.BackColor = Color.Gainsboro
                        End If
                        Dim STot As String = Format(TotHDist, "0.00")
                        Dim SCel As String = Format(Cel, "##,###.000")
                        Dvw.Rows.Add(STot, SCel, "", "", "", "", "", "", [Rem])

                        For Cndx = 2 To 7 : Dvw.Item(Cndx, Dvw.Rows.Count - 1).Style.BackColor = Color.Gainsboro : Next
                        PrevHDist = TotHDist
                        PrevElev = Cel
                        Cndx += 1
                    Next
                    ' The grid is shown to the user from here and disposed after PromptOutput
                    ' returns, when the Using block ends.
                    PromptOutput(Dvw)
                End Using
            End If
            ' The markers drawn for the picks are cleared on every path, including cancelled
            ' prompts. The commit follows, so the transaction also ends normally when no
            ' elevations were written.
            DrawClear(ActEdt)
            Trx.Commit()
        End Using
    End Sub

End Module
