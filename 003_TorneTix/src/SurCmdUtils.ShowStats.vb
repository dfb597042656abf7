' Asks the user to pick a Civil 3D TIN, grid or volume surface and reads its statistics inside a
' transaction. It fills a two-column Field/Value DataGridView and passes the grid to
' SupExtDataGrid.PromptOutput. Every type gets general extents and elevations. TIN types add
' triangle figures and grid types add spacing, row and column counts. Only plain TinSurface and
' GridSurface go on to walk every triangle or cell to total 2D and 3D area and gather slopes. The
' grid is disposed as soon as PromptOutput returns.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Imports DotNetSupp

Partial Public Module SurCmdUtils

#Region "General Commands"
    Public Sub ShowStats()

        SetCommandHelp(ActEdt(), "")

        Dim PEO As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
        PEO.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Passing True makes these exact-class matches, so a picked entity must be one of the four
        ' listed classes itself, not merely derive from one.
        PEO.AddAllowedClass(GetType(TinSurface), True)
        PEO.AddAllowedClass(GetType(GridSurface), True)
        PEO.AddAllowedClass(GetType(TinVolumeSurface), True)
        PEO.AddAllowedClass(GetType(GridVolumeSurface), True)

        Dim PER As PromptEntityResult = ActEdt.GetEntity(PEO)

        ' Any status other than OK, such as a cancelled pick, ends the command before a
        ' transaction is opened.
        If PER.Status = PromptStatus.OK Then

            Dim XID As ObjectId = PER.ObjectId
            Dim XDB As Database = Application.DocumentManager.MdiActiveDocument.Database
            Dim DelObj As Boolean = CBool(IIf(Application.GetSystemVariable("DELOBJ") = 0, False, True))

            Using OpTrans As Transaction = XDB.TransactionManager.StartTransaction

                Dim BlkTab As BlockTable = XDB.BlockTableId.GetObject(OpenMode.ForWrite)
                Dim BlkTabRec As BlockTableRecord = OpTrans.GetObject(BlkTab(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                ' The surface is opened for read only, and every statistic below comes from this
                ' object while the transaction is still open.
                Dim Surf As Autodesk.Civil.DatabaseServices.Surface = OpTrans.GetObject(XID, OpenMode.ForRead)

                Using DGV As New System.Windows.Forms.DataGridView

                    DGV.AllowUserToAddRows = False
                    DGV.RowHeadersVisible = False

                    DGV.Columns.Add("COL001", "Field")
                    DGV.Columns.Add("COL002", "Value")

                    ' Tag carries the title text, the surface name followed by " Details", along
                    ' with the grid to PromptOutput.
                    DGV.Tag = Surf.Name & " Details"

                    ' The Select Case below compares this value against bare class names such as
                    ' "TinSurface", so any other string adds no type-specific rows.
                    Dim SurfType As String = GenStrings.SplitLast(Surf.GetType.ToString, "")

                    DGV.Rows.Add("Surface Name", Surf.Name)
                    DGV.Rows.Add("Surface Type", SurfType)

                    Dim GenSurfProps As GeneralSurfaceProperties = Surf.GetGeneralProperties

                    DGV.Rows.Add("Revision Number", GenSurfProps.RevisionNumber)
                    DGV.Rows.Add("Number of Points", GenSurfProps.NumberOfPoints)

                    DGV.Rows.Add("Minimum X Coordinate", GenSurfProps.MinimumCoordinateX.ToString("F4"))
                    DGV.Rows.Add("Minimum Y Coordinate", GenSurfProps.MinimumCoordinateY.ToString("F4"))
                    DGV.Rows.Add("Maximum X Coordinate", GenSurfProps.MaximumCoordinateX.ToString("F4"))
                    DGV.Rows.Add("Maximum Y Coordinate", GenSurfProps.MaximumCoordinateY.ToString("F4"))
                    DGV.Rows.Add("Minimimum Elevation", GenSurfProps.MinimumElevation.ToString("F4"))
                    DGV.Rows.Add("Maximimum Elevation", GenSurfProps.MaximumElevation.ToString("F4"))
                    DGV.Rows.Add("Mean Elevation", GenSurfProps.MeanElevation.ToString("F4"))

                    ' TIN and grid surfaces expose different property sets, so the type string
                    ' chooses which extra rows are added after the general ones.
                    Select Case SurfType

                        Case "TinSurface", "TinVolumeSurface"

                            Dim TINSurfProps As TinSurfaceProperties = Surf.GetTinProperties

                            DGV.Rows.Add("Number of Triangles", TINSurfProps.NumberOfTriangles)
                            DGV.Rows.Add("Maximum Triangle Area", TINSurfProps.MaximumTriangleArea.ToString("F4"))
                            DGV.Rows.Add("Minimum Triangle Area", TINSurfProps.MinimumTriangleArea.ToString("F4"))
                            DGV.Rows.Add("Maximum Triangle Length", TINSurfProps.MaximumTriangleLength.ToString("F4"))
                            DGV.Rows.Add("Minimum Triangle Length", TINSurfProps.MinimumTriangleLength.ToString("F4"))

                            ' TinVolumeSurface stops after the triangle property rows; only a
                            ' plain TinSurface has its triangles walked.
                            If SurfType = "TinSurface" Then

                                '   Calculate Area, Minimum and Maximum Slope of each Triangle

                                Dim XTINSurf As TinSurface = Surf

                                Dim AggArea2D As Double = 0.0
                                Dim AggArea3D As Double = 0.0

                                Dim Slopes As New List(Of Double)
                                Dim Areas As New List(Of Double)

                                For Each tinTri As TinSurfaceTriangle In XTINSurf.Triangles

                                    Dim Pt1 As Point3d = tinTri.Vertex1.Location
                                    Dim Pt2 As Point3d = tinTri.Vertex2.Location
                                    Dim Pt3 As Point3d = tinTri.Vertex3.Location

                                    Dim XTri As New Triangle(Pt1, Pt2, Pt3, 0)

                                    AggArea2D += XTri.Area2D
                                    AggArea3D += XTri.Area3D

                                    ' Areas and Slopes get one entry per triangle at the same
                                    ' index, so they stay parallel lists for the average below.
                                    Areas.Add(XTri.Area3D)
                                    Slopes.Add(XTri.Slope)

                                Next

                                ' TIN results use F4, four decimals, so a total of 1234.5 shows as
                                ' "1234.5000".
                                DGV.Rows.Add("2D Surface Area", AggArea2D.ToString("F4"))
                                DGV.Rows.Add("3D Surface Area", AggArea3D.ToString("F4"))
                                DGV.Rows.Add("Minimum Slope", GenDouble.Minimum(Slopes).ToString("F4"))
                                DGV.Rows.Add("Maximum Slope", GenDouble.Maximum(Slopes).ToString("F4"))
                                ' Average is given both lists, so each slope is paired with the 3D
                                ' area of the triangle it came from.
                                DGV.Rows.Add("Average Slope:", GenDouble.Average(Slopes, Areas).ToString("F4"))

                            End If


                        Case "GridSurface", "GridVolumeSurface"

                            Dim GridSurfProps As GridSurfaceProperties = Surf.GetGridProperties

                            ' Width and height are the surface's bounding extents from the general
                            ' properties, not counts stored on the grid.
                            Dim ProjectWidth As Double = GenSurfProps.MaximumCoordinateX - GenSurfProps.MinimumCoordinateX
                            Dim ProjectHeight As Double = GenSurfProps.MaximumCoordinateY - GenSurfProps.MinimumCoordinateY

                            ' The quotient plus one counts grid lines including both edges, and
                            ' the implicit conversion to Integer rounds half to even. A height of
                            ' 100 with spacing 10 gives 11 rows, while a height of 95 gives 10.5,
                            ' which rounds to 10. A zero spacing makes the quotient infinite, and
                            ' the conversion then throws an OverflowException.
                            Dim NumberOfRowsXX As Integer = (ProjectHeight / GridSurfProps.SpacingY) + 1
                            Dim NumberOfColsXX As Integer = (ProjectWidth / GridSurfProps.SpacingX) + 1

                            DGV.Rows.Add("Cell Height", GridSurfProps.SpacingY)
                            DGV.Rows.Add("Cell Width", GridSurfProps.SpacingX)
                            DGV.Rows.Add("Orientation", GridSurfProps.Orientation)
                            DGV.Rows.Add("Number of Rows", NumberOfRowsXX)
                            DGV.Rows.Add("Number of Columns", NumberOfColsXX)
                            DGV.Rows.Add("Overall Height", ProjectHeight)
                            DGV.Rows.Add("Overall Width", ProjectWidth)

                            '   Calculate Area, Minimum and Maximum Slope of each Cell

                            '   All Vertices in each cell should be at 90 degree angles
                            '   so the Cell can be bisected into two triangles and the
                            '   element length and lengths..

                            If SurfType = "GridSurface" Then

                                Dim XGSurf As GridSurface = Surf

                                Dim SurfArea2D, SurfArea3D As Double

                                Dim Slopes As New List(Of Double)

                                For Each GridCell As GridSurfaceCell In XGSurf.Cells

                                    ' Invalid cells are skipped, so they add neither area nor
                                    ' slopes to the totals.
                                    If GridCell.IsValid Then

                                        Dim Pt1 As Point3d = GridCell.BottomLeftVertex.Location
                                        Dim Pt2 As Point3d = GridCell.TopLeftVertex.Location
                                        Dim Pt3 As Point3d = GridCell.TopRightVertex.Location
                                        Dim Pt4 As Point3d = GridCell.BottomRightVertex.Location

                                        ' The cell is split along the diagonal from bottom-left to
                                        ' top-right. BL-TL-TR and TR-BR-BL share the edge Pt1–Pt3,
                                        ' and together they cover the quadrilateral once.
                                        Dim XTri1 As New Triangle(Pt1, Pt2, Pt3, 0)
                                        Dim XTri2 As New Triangle(Pt3, Pt4, Pt1, 0)

                                        SurfArea2D += XTri1.Area2D
                                        SurfArea2D += XTri2.Area2D

                                        SurfArea3D += XTri1.Area3D
                                        SurfArea3D += XTri2.Area3D

                                        ' Magnitudes are stored, so downhill and uphill facets
                                        ' count alike. Each valid cell adds two slopes: 3 valid
                                        ' cells give 6 entries.
                                        Slopes.Add(Math.Abs(XTri1.Slope))
                                        Slopes.Add(Math.Abs(XTri2.Slope))

                                    End If

                                Next

                                ' Grid results use the default ToString, so these values show full
                                ' precision rather than the four decimals used for TIN surfaces.
                                DGV.Rows.Add("2D Surface Area", SurfArea2D.ToString)
                                DGV.Rows.Add("3D Surface Area", SurfArea3D.ToString)
                                DGV.Rows.Add("Minimum Slope", GenDouble.Minimum(Slopes).ToString)
                                DGV.Rows.Add("Maximum Slope", GenDouble.Maximum(Slopes).ToString)
                                DGV.Rows.Add("Average Slope", GenDouble.Average(Slopes).ToString)
                                DGV.Rows.Add("Median Slope", GenDouble.Median(Slopes).ToString)

                            End If

                    End Select

                    ' PromptOutput receives the finished grid, whose rows are now complete.
                    SupExtDataGrid.PromptOutput(DGV)

                End Using

                ' Commit closes the transaction after all reads are done, since the surface was
                ' opened only for reading.
                OpTrans.Commit()

            End Using

        End If

    End Sub

#End Region

End Module
