' Prompts the user to pick a Civil 3D surface, reads its statistics inside a transaction and shows
' them as Field/Value rows in a DataGridView that is handed to SupExtDataGrid.PromptOutput.
' General properties are listed for every surface the prompt accepts. The class name then picks a
' branch that adds TIN or grid properties. For plain TIN and grid surfaces, but not volume
' surfaces, the code also walks each triangle or valid cell. It builds each facet as a Triangle to
' total the 2D and 3D area and to collect slopes for the minimum, maximum and average, plus the
' median for grids.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.Civil
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports CivilDB = Autodesk.Civil.DatabaseServices

Partial Public Module SurCmdUtils

    Public Sub ShowStats()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim promptEntity As New PromptEntityOptions("" & vbLf & "DS> Select Surface: ")
        promptEntity.SetRejectMessage("" & vbLf & "DS> Selection Error !")
        ' Passing True makes each allowed class an exact match, so only these four surface classes
        ' can be picked, and any other entity gets the reject message.
        promptEntity.AddAllowedClass(GetType(CivilDB.TinSurface), True)
        promptEntity.AddAllowedClass(GetType(CivilDB.GridSurface), True)
        promptEntity.AddAllowedClass(GetType(CivilDB.TinVolumeSurface), True)
        promptEntity.AddAllowedClass(GetType(CivilDB.GridVolumeSurface), True)

        ' A cancel or any other non-OK status ends the command before a transaction is opened.
        Dim PromptRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(promptEntity)
        'check status now
        If PromptRes.Status <> PromptStatus.OK Then Exit Sub

        Dim SurfId As ObjectId = PromptRes.ObjectId

        Dim db As Database = AcadApp.DocumentManager.MdiActiveDocument.Database
        Dim EraseObj As Boolean = IIf(AcadApp.GetSystemVariable("DELOBJ") = 0, False, True)


        ' Everything is read from the surface inside this transaction, which is committed only
        ' after the grid has been filled and passed to PromptOutput.
        Using AcTrans As Transaction = db.TransactionManager.StartTransaction

            ' Open the Block table 
            Dim AcBlkTbl As BlockTable = db.BlockTableId.GetObject(OpenMode.ForWrite)
            Dim AcBlkTblRcd As BlockTableRecord = AcTrans.GetObject(AcBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)


            ' The surface is opened for read only, because the statistics never modify it.
            Dim CurSurf As CivilDB.Surface = AcTrans.GetObject(SurfId, OpenMode.ForRead)
            ' The Using block disposes the grid when it ends, which is after PromptOutput has
            ' returned.
            Using DataGridView1 As New DataGridView
                With DataGridView1
                    .AllowUserToAddRows = False
                    .RowHeadersVisible = False
                    .Columns.Add("COL001", "Field")
                    .Columns.Add("COL002", "Value")
                End With

                DataGridView1.Tag = CurSurf.Name & " Details"


                ' The Select Case blocks below compare SurfCls against bare class names such as
                ' TinSurface, so the branches depend on this call yielding that short form; any
                ' other string matches no case and only the general rows appear.
                Dim SurfCls As String = DotNetSupp.GenStrings.SplitLast((CurSurf).GetType.ToString, "")

                DataGridView1.Rows.Add("Surface Name", CurSurf.Name)
                DataGridView1.Rows.Add("Surface Type", SurfCls)
                Dim GenProp As CivilDB.GeneralSurfaceProperties = CurSurf.GetGeneralProperties

                DataGridView1.Rows.Add("Revision Number", GenProp.RevisionNumber)
                DataGridView1.Rows.Add("Number of Points", GenProp.NumberOfPoints)
                DataGridView1.Rows.Add("Minimum X Coordinate", GenProp.MinimumCoordinateX.ToString("F4"))
                DataGridView1.Rows.Add("Minimum Y Coordinate", GenProp.MinimumCoordinateY.ToString("F4"))
                DataGridView1.Rows.Add("Maximum X Coordinate", GenProp.MaximumCoordinateX.ToString("F4"))
                DataGridView1.Rows.Add("Maximum Y Coordinate", GenProp.MaximumCoordinateY.ToString("F4"))
                DataGridView1.Rows.Add("Minimimum Elevation", GenProp.MinimumElevation.ToString("F4"))
                DataGridView1.Rows.Add("Maximimum Elevation", GenProp.MaximumElevation.ToString("F4"))
                DataGridView1.Rows.Add("Mean Elevation", GenProp.MeanElevation.ToString("F4"))

                ' Volume surfaces get the TIN or grid property rows but match nothing in the inner
                ' Select Case, so area and slope rows are computed only for TinSurface and
                ' GridSurface.
                Select Case SurfCls

                    Case "TinSurface", "TinVolumeSurface"

                        ' The Surface variable is converted to Object so that GetTinProperties is
                        ' bound late, at run time; the outer case has already limited the object
                        ' to a TIN or TIN volume surface.
                        Dim TinProp As CivilDB.TinSurfaceProperties = CType(CurSurf, Object).GetTinProperties

                        DataGridView1.Rows.Add("Number of Triangles", TinProp.NumberOfTriangles)
                        DataGridView1.Rows.Add("Maximum Triangle Area", TinProp.MaximumTriangleArea.ToString("F4"))
                        DataGridView1.Rows.Add("Minimum Triangle Area", TinProp.MinimumTriangleArea.ToString("F4"))
                        DataGridView1.Rows.Add("Maximum Triangle Length", TinProp.MaximumTriangleLength.ToString("F4"))
                        DataGridView1.Rows.Add("Minimum Triangle Length", TinProp.MinimumTriangleLength.ToString("F4"))


                        Select Case SurfCls

                            Case "TinSurface"


                                ' This narrowing conversion happens at run time, and the inner
                                ' case has already confirmed the class is TinSurface.
                                Dim TinSurf As CivilDB.TinSurface = CurSurf

                                Dim SlpList As New List(Of Double)
                                Dim Area3DList As New List(Of Double)


                                Dim Tot2DArea As Double = 0.0
                                Dim Tot3DArea As Double = 0.0
                                ' Each triangle adds exactly one entry to SlpList and one to
                                ' Area3DList, so the two lists stay index-aligned when both are
                                ' passed to Average below.
                                For Each Tri As CivilDB.TinSurfaceTriangle In TinSurf.Triangles
                                    Dim P1 As Point3d = Tri.Vertex1.Location
                                    Dim P2 As Point3d = Tri.Vertex2.Location
                                    Dim P3 As Point3d = Tri.Vertex3.Location

                                    Dim NewTri As New Triangle(P1, P2, P3, 0)
                                    Tot2DArea += NewTri.Area2D
                                    Tot3DArea += NewTri.Area3D

                                    Area3DList.Add(NewTri.Area3D)
                                    SlpList.Add(NewTri.Slope)
                                Next

                                DataGridView1.Rows.Add("2D Surface Area", Tot2DArea.ToString("F4"))
                                DataGridView1.Rows.Add("3D Surface Area", Tot3DArea.ToString("F4"))
                                DataGridView1.Rows.Add("Minimum Slope", DotNetSupp.GenDouble.Minimum(SlpList).ToString("F4"))
                                DataGridView1.Rows.Add("Maximum Slope", DotNetSupp.GenDouble.Maximum(SlpList).ToString("F4"))
                                DataGridView1.Rows.Add("Average Slope:", DotNetSupp.GenDouble.Average(SlpList, Area3DList).ToString("F4"))

                        End Select


                    Case "GridSurface", "GridVolumeSurface"

                        Dim GridProp As CivilDB.GridSurfaceProperties = CType(CurSurf, Object).GetGridProperties

                        ' The spans come from the general properties, that is, from the X/Y
                        ' extents of the surface points rather than from the grid settings.
                        Dim TotalWidth As Double = GenProp.MaximumCoordinateX - GenProp.MinimumCoordinateX
                        Dim TotalHeight As Double = GenProp.MaximumCoordinateY - GenProp.MinimumCoordinateY

                        ' Rows and columns are computed as span divided by spacing, plus one,
                        ' which counts grid lines rather than gaps. For example, a width of 100
                        ' with a spacing of 10 gives 100/10+1 = 11 columns. CInt rounds halves to
                        ' the even integer, so a width of 95 gives 10.5, which becomes 10.
                        Dim TotalRows As Integer = CInt(TotalHeight / GridProp.SpacingY + 1)
                        Dim TotalCols As Integer = CInt(TotalWidth / GridProp.SpacingX + 1)

                        DataGridView1.Rows.Add("Cell Height", GridProp.SpacingY)
                        DataGridView1.Rows.Add("Cell Width", GridProp.SpacingX)
                        DataGridView1.Rows.Add("Orientation", GridProp.Orientation)
                        DataGridView1.Rows.Add("Number of Rows", TotalRows)
                        DataGridView1.Rows.Add("Number of Columns", TotalCols)
                        DataGridView1.Rows.Add("Overall Height", TotalHeight)
                        DataGridView1.Rows.Add("Overall Width", TotalWidth)

                        Select Case SurfCls

                            Case "GridSurface"


                                Dim GrdSurf As CivilDB.GridSurface = CurSurf
                                Dim SlpList As New List(Of Double)

                                Dim Tot2DArea As Double = 0.0
                                Dim Tot3DArea As Double = 0.0
                                For Each Cell As CivilDB.GridSurfaceCell In GrdSurf.Cells

                                    ' Invalid cells are skipped entirely, so they add no area and
                                    ' no slope entries.
                                    If Cell.IsValid = False Then Continue For
                                    Dim P1 As Point3d = Cell.BottomLeftVertex.Location
                                    Dim P2 As Point3d = Cell.TopLeftVertex.Location
                                    Dim P3 As Point3d = Cell.TopRightVertex.Location
                                    Dim P4 As Point3d = Cell.BottomRightVertex.Location

                                    ' Each four-corner cell is split along its bottom-left to
                                    ' top-right diagonal into two triangles, P1-P2-P3 and
                                    ' P3-P4-P1, so both area totals gain the contribution of both
                                    ' halves.
                                    Dim Tri As New Triangle(P1, P2, P3, 0)
                                    Dim Tri2 As New Triangle(P3, P4, P1, 0)

                                    Tot2DArea += Tri.Area2D
                                    Tot2DArea += Tri2.Area2D

                                    Tot3DArea += Tri.Area3D
                                    Tot3DArea += Tri2.Area3D

                                    ' Grid slopes are stored as absolute values, so a negative
                                    ' Triangle slope counts by its magnitude in the minimum,
                                    ' maximum, average and median. The TIN branch adds slopes
                                    ' unchanged.
                                    SlpList.Add(Math.Abs(Tri.Slope))
                                    SlpList.Add(Math.Abs(Tri2.Slope))

                                Next

                                ' These rows use the default ToString formatting, whereas the TIN
                                ' branch formats its values to four decimals with "F4".
                                DataGridView1.Rows.Add("2D Surface Area", Tot2DArea.ToString)
                                DataGridView1.Rows.Add("3D Surface Area", Tot3DArea.ToString)
                                DataGridView1.Rows.Add("Minimum Slope", DotNetSupp.GenDouble.Minimum(SlpList).ToString)
                                DataGridView1.Rows.Add("Maximum Slope", DotNetSupp.GenDouble.Maximum(SlpList).ToString)
                                DataGridView1.Rows.Add("Average Slope", DotNetSupp.GenDouble.Average(SlpList).ToString)
                                DataGridView1.Rows.Add("Median Slope", DotNetSupp.GenDouble.Median(SlpList).ToString)


                        End Select
                End Select



                ' The filled grid is passed on for output, with its title carried in Tag.
                SupExtDataGrid.PromptOutput(DataGridView1)

            End Using

            AcTrans.Commit()

        End Using

    End Sub

End Module
