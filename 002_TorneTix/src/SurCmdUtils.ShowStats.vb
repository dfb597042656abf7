' Prompts for a Civil 3D TIN, grid or volume surface and shows its statistics as Field/Value rows
' in a DataGridView that is passed to SupExtDataGrid.PromptOutput. General properties are listed
' for every accepted kind. TIN and grid kinds then add their own property sets. For plain TIN and
' grid surfaces the code also walks each triangle or cell, builds Triangle objects, sums their 2D
' and 3D areas and collects slopes for DotNetSupp.GenDouble to reduce. All database reads happen
' inside one transaction, which stays open until the grid has been shown.
Imports System
Imports GlobalConstants
Imports DotNetSupp
Imports Pr = TorneTix.Profiles
Imports Ac = Autodesk.AutoCAD
Imports Gem = Autodesk.AutoCAD.Geometry
Imports Adb = Autodesk.AutoCAD.DatabaseServices
Imports Aui = Autodesk.AutoCAD.Internal
Imports Aed = Autodesk.AutoCAD.EditorInput
Imports Bg = TorneTix.Generic
Imports Cv = Autodesk.Civil
Imports Ag = DotNetSupp.GenArray
Imports Gx = DotNetSupp.GenAutoCad
Imports Lm = Autodesk.AutoCAD.LayerManager
Imports Ed = Autodesk.AutoCAD.EditorInput
Imports Wf = System.Windows.Forms
Imports Dg = System.Drawing
Imports Nt = Autodesk.AutoCAD.Gui
Imports Sg = DotNetSupp.GenString
Imports Me10 = TorneTix.My.Resources.Strings
Imports Gl = Autodesk.AutoCAD.DatabaseServices.Line
Imports Cf = DotNetSupp.CurrentProjectFile
Imports Sg2 = TorneTix.VB2CSharpConverted.Sg
Imports System.Windows.Forms

Partial Public Module SurCmdUtils

    Public Sub ShowStats()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'GET OBJECT TO USE AS SURFACE
        Dim ent_opt As New Aed.PromptEntityOptions(vbLf & "DS> Select Surface: ")
        Dim ent_res As Aed.PromptEntityResult
        ' AutoCAD requires the reject message to be set before AddAllowedClass is called, or that
        ' call throws, so this line must stay ahead of the four filters.
        ent_opt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Passing True asks for an exact class match, so only these four Civil surface classes can
        ' be picked; subclasses are rejected with the message above.
        ent_opt.AddAllowedClass(GetType(Cv.DatabaseServices.TinSurface), True)
        ent_opt.AddAllowedClass(GetType(Cv.DatabaseServices.GridSurface), True)
        ent_opt.AddAllowedClass(GetType(Cv.DatabaseServices.TinVolumeSurface), True)
        ent_opt.AddAllowedClass(GetType(Cv.DatabaseServices.GridVolumeSurface), True)
        ent_res = SupExtEditor.ActEdt.GetEntity(ent_opt)

        'CHECK PROMPT RESULTS
        If ent_res.Status <> Ed.PromptStatus.OK Then Exit Sub

        'OPEN CURRENT DRAWING DATABASE
        Dim an_obj_id As Adb.ObjectId = ent_res.ObjectId
        Dim aCurDb As Adb.Database = Ac.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim ans As Boolean = IIf(Ac.ApplicationServices.Core.Application.GetSystemVariable("DELOBJ") = 0, False, True)
        ' Every object opened below is valid only while this transaction lives, so all reads,
        ' including those made while the grid is built and shown, stay inside this block.
        Using aCTrx As Adb.Transaction = aCurDb.TransactionManager.StartTransaction()

            'OPEN BLOCK TABLE
            Dim acBlkTbl As Adb.BlockTable
            acBlkTbl = aCurDb.BlockTableId.GetObject(
                            Adb.OpenMode.ForWrite)

            'OPEN MODELSPACE BLOCK TABLE RECORD FOR WRITE
            Dim acBlkTblRec As Adb.BlockTableRecord
            acBlkTblRec = aCTrx.GetObject(acBlkTbl(Adb.BlockTableRecord.ModelSpace),
                                Adb.OpenMode.ForWrite)

            'GET THE SURFACE OBJECT
            Dim an_sur As Cv.DatabaseServices.Surface = CType(aCTrx.GetObject(an_obj_id, Adb.OpenMode.ForRead), Cv.DatabaseServices.Surface)

            'GET DATA GRID
            Using data_grid As New System.Windows.Forms.DataGridView
                ' Turning off the new-row line keeps the grid to the rows added here, with no
                ' blank editable row at the end.
                data_grid.AllowUserToAddRows = False
                data_grid.RowHeadersVisible = False
                data_grid.Columns.Add("COL001", "Field")
                data_grid.Columns.Add("COL002", "Value")
                ' The Tag carries a title made of the surface name plus " Details", e.g. "EG
                ' Details".
                data_grid.Tag = an_sur.Name + " Details"

                'GET SURFACE TYPE
                Dim sur_type As String = DotNetSupp.GenStrings.SplitLast(an_sur.GetType.ToString)

                'ADD SURFACE DETAILS TO DATA GRID
                data_grid.Rows.Add("Surface Name", an_sur.Name)
                data_grid.Rows.Add("Surface Type", sur_type)

                'SURFACE GENERAL PROTERTIES
                Dim sur_prop As Cv.DatabaseServices.GeneralSurfaceProperties = an_sur.GetGeneralProperties()
                data_grid.Rows.Add("Revision Number", sur_prop.RevisionNumber)
                data_grid.Rows.Add("Number of Points", sur_prop.NumberOfPoints)
                ' F4 gives four decimals in the current culture, e.g. 1234.5 becomes "1234.5000".
                data_grid.Rows.Add("Minimum X Coordinate", sur_prop.MinimumCoordinateX.ToString("F4"))
                data_grid.Rows.Add("Minimum Y Coordinate", sur_prop.MinimumCoordinateY.ToString("F4"))
                data_grid.Rows.Add("Maximum X Coordinate", sur_prop.MaximumCoordinateX.ToString("F4"))
                data_grid.Rows.Add("Maximum Y Coordinate", sur_prop.MaximumCoordinateY.ToString("F4"))
                data_grid.Rows.Add("Minimimum Elevation", sur_prop.MinimumElevation.ToString("F4"))
                data_grid.Rows.Add("Maximimum Elevation", sur_prop.MaximumElevation.ToString("F4"))
                data_grid.Rows.Add("Mean Elevation", sur_prop.MeanElevation.ToString("F4"))

                'CALCULATE ADDITIONAL PROPERTIES
                Dim sur_2d_area As Double = 0.0
                Dim sur_3d_area As Double = 0.0
                ' Volume TIN surfaces get the TIN property rows, but only a plain TinSurface gets
                ' the per-triangle walk below.
                If sur_type = "TinSurface" OrElse sur_type = "TinVolumeSurface" Then

                    'SURFACE TIN PROPERTIES
                    Dim sur_tin_prop As Cv.DatabaseServices.TinSurfaceProperties = an_sur.GetTinProperties()
                    data_grid.Rows.Add("Number of Triangles", sur_tin_prop.NumberOfTriangles)
                    data_grid.Rows.Add("Maximum Triangle Area", sur_tin_prop.MaximumTriangleArea.ToString("F4"))
                    data_grid.Rows.Add("Minimum Triangle Area", sur_tin_prop.MinimumTriangleArea.ToString("F4"))
                    data_grid.Rows.Add("Maximum Triangle Length", sur_tin_prop.MaximumTriangleLength.ToString("F4"))
                    data_grid.Rows.Add("Minimum Triangle Length", sur_tin_prop.MinimumTriangleLength.ToString("F4"))
                    If sur_type = "TinSurface" Then
                        ' This implicit downcast needs Option Strict Off; the type test just above
                        ' ensures the object really is a TinSurface.
                        Dim tin_sur As Cv.DatabaseServices.TinSurface = an_sur
                        Dim dtin_slope As New List(Of Double)
                        Dim ddtin_area_3d As New List(Of Double)
                        For Each tin_triangle As Cv.DatabaseServices.TinSurfaceTriangle In tin_sur.Triangles
                            Dim Vertex1 As Gem.Point3d = tin_triangle.Vertex1.Location
                            Dim Vertex2 As Gem.Point3d = tin_triangle.Vertex2.Location
                            Dim Vertex3 As Gem.Point3d = tin_triangle.Vertex3.Location
                            ' Each triangle's three vertex locations become one Triangle, and its
                            ' Area2D, Area3D and Slope feed the totals and lists.
                            Dim tin_tri As New Triangle(Vertex1, Vertex2, Vertex3, 0)
                            sur_2d_area += tin_tri.Area2D
                            sur_3d_area += tin_tri.Area3D
                            ' The area list is filled in step with the slope list, so index i in
                            ' both refers to the same triangle when both are passed to Average.
                            ddtin_area_3d.Add(tin_tri.Area3D)
                            dtin_slope.Add(tin_tri.Slope)
                        Next
                        data_grid.Rows.Add("2D Surface Area", sur_2d_area.ToString("F4"))
                        data_grid.Rows.Add("3D Surface Area", sur_3d_area.ToString("F4"))
                        data_grid.Rows.Add("Minimum Slope", DotNetSupp.GenDouble.Minimum(dtin_slope).ToString("F4"))
                        data_grid.Rows.Add("Maximum Slope", DotNetSupp.GenDouble.Maximum(dtin_slope).ToString("F4"))
                        ' Unlike the grid branch, slopes here are kept with their sign, and the
                        ' average also receives the matching 3D areas.
                        data_grid.Rows.Add("Average Slope:", DotNetSupp.GenDouble.Average(dtin_slope, ddtin_area_3d).ToString("F4"))
                    End If

                ElseIf sur_type = "GridSurface" OrElse sur_type = "GridVolumeSurface" Then

                    'SURFACE GRID PROPERTIES
                    Dim sur_grid_prop As Cv.DatabaseServices.GridSurfaceProperties = an_sur.GetGridProperties

                    'CHECK SURFACE DATA
                    Dim OverallWidth As Double = sur_prop.MaximumCoordinateX - sur_prop.MinimumCoordinateX
                    Dim OverallHeight As Double = sur_prop.MaximumCoordinateY - sur_prop.MinimumCoordinateY
                    ' CInt rounds to the nearest integer, with halves going to the even value.
                    ' Height 100 with spacing 10 gives 11 rows, but height 95 gives 10.5 and
                    ' rounds to 10. A zero spacing makes the quotient infinite, and CInt then
                    ' throws an OverflowException.
                    Dim NumberOfRows As Integer = CInt(OverallHeight / sur_grid_prop.SpacingY + 1)
                    Dim NumberOfCols As Integer = CInt(OverallWidth / sur_grid_prop.SpacingX + 1)
                    ' Spacing, orientation and the overall sizes are added without formatting, so
                    ' they show their default string form.
                    data_grid.Rows.Add("Cell Height", sur_grid_prop.SpacingY)
                    data_grid.Rows.Add("Cell Width", sur_grid_prop.SpacingX)
                    data_grid.Rows.Add("Orientation", sur_grid_prop.Orientation)
                    data_grid.Rows.Add("Number of Rows", NumberOfRows)
                    data_grid.Rows.Add("Number of Columns", NumberOfCols)
                    data_grid.Rows.Add("Overall Height", OverallHeight)
                    data_grid.Rows.Add("Overall Width", OverallWidth)
                    If sur_type = "GridSurface" Then
                        Dim grid_sur As Cv.DatabaseServices.GridSurface = an_sur
                        Dim dgrid_slope As New List(Of Double)
                        For Each gridCell As Cv.DatabaseServices.GridSurfaceCell In grid_sur.Cells
                            ' Cells that cannot be retrieved are skipped, so they add neither area
                            ' nor slope.
                            If gridCell.IsValid Then  'Check whether the cell can be retrieved
                                'Cell exists
                                Dim bottomLeftPointLocation As Gem.Point3d = gridCell.BottomLeftVertex.Location
                                Dim topLeftPointLocation As Gem.Point3d = gridCell.TopLeftVertex.Location
                                Dim topRightPointLocation As Gem.Point3d = gridCell.TopRightVertex.Location
                                Dim bottomRightPointLocation As Gem.Point3d = gridCell.BottomRightVertex.Location
                                ' The two triangles share the bottom-left to top-right diagonal,
                                ' so together they cover the cell exactly once.
                                Dim grid_tri1 As New Triangle(bottomLeftPointLocation, topLeftPointLocation, topRightPointLocation, 0)
                                Dim grid_tri2 As New Triangle(topRightPointLocation, bottomRightPointLocation, bottomLeftPointLocation, 0)
                                sur_2d_area += grid_tri1.Area2D
                                sur_2d_area += grid_tri2.Area2D
                                sur_3d_area += grid_tri1.Area3D
                                sur_3d_area += grid_tri2.Area3D
                                ' Absolute values are stored, two per valid cell, so the slope
                                ' list holds twice as many entries as there are valid cells, and
                                ' the average below is not area-weighted.
                                dgrid_slope.Add(Math.Abs(grid_tri1.Slope))
                                dgrid_slope.Add(Math.Abs(grid_tri2.Slope))
                            End If
                        Next gridCell
                        ' Plain ToString prints full double precision, unlike the four-decimal
                        ' values in the TIN branch.
                        data_grid.Rows.Add("2D Surface Area", sur_2d_area.ToString)
                        data_grid.Rows.Add("3D Surface Area", sur_3d_area.ToString)
                        data_grid.Rows.Add("Minimum Slope", DotNetSupp.GenDouble.Minimum(dgrid_slope).ToString)
                        data_grid.Rows.Add("Maximum Slope", DotNetSupp.GenDouble.Maximum(dgrid_slope).ToString)
                        data_grid.Rows.Add("Average Slope", DotNetSupp.GenDouble.Average(dgrid_slope).ToString)
                        data_grid.Rows.Add("Median Slope", DotNetSupp.GenDouble.Median(dgrid_slope).ToString)
                    End If
                End If

                'SHOW DETAILS
                SupExtDataGrid.PromptOutput(data_grid)

            End Using

            'COMMIT CHANGES
            aCTrx.Commit()
        End Using

    End Sub

End Module
