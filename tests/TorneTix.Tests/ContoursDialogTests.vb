Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>The Contours area, its table and file jobs (PlcVolCal, PlcShpRed): one test a job, then the rules they rest on.</summary>
Public Class ContoursDialogTests

    ''' <summary>A closed square of the given side, its lower left corner at 0,0, at the elevation.</summary>
    Private Shared Function Square(ByVal Doc As Document, ByVal Side As Double, ByVal Elev As Double) As ObjectId
        ' The four corners go in as flat x,y pairs, counterclockwise from 0,0. The True argument
        ' closes the outline. The elevation is then written and committed in a separate
        ' transaction, so the dialog reads it from the database.
        Dim Oid As ObjectId = FiguresTests.AddPoly(Doc, True, 0, 0, Side, 0, Side, Side, 0, Side)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            CType(T.GetObject(Oid, OpenMode.ForWrite), Polyline).Elevation = Elev
            T.Commit()
        End Using
        Return Oid
    End Function

    Private Shared Function Row(ByVal Grd As DataGridView, ByVal Idx As Integer) As Double()
        ' Every cell of the row becomes a Double. A cell with no value becomes 0.0, so the blank
        ' columns of the lowest contour compare equal to the zeros in the expected arrays. CDbl
        ' throws on any cell holding text that is not numeric.
        Return Grd.Rows(Idx).Cells.Cast(Of DataGridViewCell)().Select(Function(C) If(C.Value Is Nothing, 0.0, CDbl(C.Value))).ToArray()
    End Function

    ' PlcVolCal: group POND of a 10 x 10 square at 100 and a 20 x 20 square at 102, average-area method: the rows are
    ' 100 (area 100) and 102 (area 400, mean 250, thick 2, depth 2, volume 500, cumulative 500).
    <Fact>
    Public Sub StageStorageFromContourGroup()
        Dim Doc As Document = TestHost.NewDrawing("Add", "POND", "ALL")
        Square(Doc, 10, 100)
        Square(Doc, 20, 102)
        ' The contour group command runs only after both squares have been drawn and elevated, so
        ' they exist in the drawing when it runs.
        PlcCmdUtils.ContourGroup()
        Dim Rows As New List(Of Double())
        ' The handler has to be registered before ShowModalDialog, because that call blocks until
        ' the form closes. The handler fills Rows through the closure, and the asserts read Rows
        ' once the modal call returns.
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As PlcVolumes = CType(F, PlcVolumes)
                                    ' The method is assigned before the group is selected, so the
                                    ' table is built by the average-area method.
                                    Frm.TbrMth.Text = "ContourArea"
                                    Frm.GrpLst.SelectedIndex = Frm.GrpLst.Items.IndexOf("POND")
                                    For I As Integer = 0 To Frm.WrkGrd.Rows.Count - 1
                                        ' The grid's trailing new-row placeholder is skipped.
                                        ' Without this check it would add an all-zero third row
                                        ' and break the count of 2.
                                        If Not Frm.WrkGrd.Rows(I).IsNewRow Then Rows.Add(Row(Frm.WrkGrd, I))
                                    Next
                                    Frm.Close()
                                End Sub)
        Using Dlg As New PlcVolumes()
            AcApp.ShowModalDialog(Dlg)
        End Using
        Assert.Equal(2, Rows.Count)
        Assert.Equal({100.0, 100.0, 0, 0, 0, 0, 0}, Rows(0))
        ' The second row traces as follows: mean (100 + 400) / 2 = 250, thickness 102 - 100 = 2,
        ' volume 250 * 2 = 500, cumulative 0 + 500 = 500. The first row holds zeros because there
        ' is no lower contour.
        Assert.Equal({102.0, 400.0, 250.0, 2.0, 2.0, 500.0, 500.0}, Rows(1))
        ' Group POOL: at 102 the 20 x 20 square holds a 3 x 3 island, and a separate 10 x 10 outline lies beside it: the 102
        ' area is 400 - 9 + 100 = 491 (the disjoint outline is added, the island subtracted).
        Doc = TestHost.NewDrawing("Add", "POOL", "ALL")
        Square(Doc, 10, 100)
        Square(Doc, 20, 102)
        ' The island spans 5..8 on both axes, inside the 20 x 20 square. The separate outline
        ' spans x 30..40, past the square's right edge at 20. Each one gets elevation 102 in its
        ' own committed transaction.
        For Each Oid As ObjectId In {FiguresTests.AddPoly(Doc, True, 5, 5, 8, 5, 8, 8, 5, 8), FiguresTests.AddPoly(Doc, True, 30, 0, 40, 0, 40, 10, 30, 10)}
            Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
                CType(T.GetObject(Oid, OpenMode.ForWrite), Polyline).Elevation = 102
                T.Commit()
            End Using
        Next
        PlcCmdUtils.ContourGroup()
        Dim Are As Object = Nothing
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As PlcVolumes = CType(F, PlcVolumes)
                                    Frm.TbrMth.Text = "ContourArea"
                                    Frm.GrpLst.SelectedIndex = Frm.GrpLst.Items.IndexOf("POOL")
                                    ' The indexer takes column 1, row 1. That is the area cell of
                                    ' the second row, the one at 102.
                                    Are = Frm.WrkGrd(1, 1).Value
                                    Frm.Close()
                                End Sub)
        Using Dlg As New PlcVolumes()
            AcApp.ShowModalDialog(Dlg)
        End Using
        ' The final argument compares to 6 decimal places.
        Assert.Equal(491.0, CDbl(Are), 6)
    End Sub

    ' PlcVolCal reached from the spill-point report (UseGrp): the group named there is read on load.
    <Fact>
    Public Sub StageStorageGroupGivenByCaller()
        Dim Doc As Document = TestHost.NewDrawing("Add", "BASIN", "ALL")
        Square(Doc, 10, 50)
        Square(Doc, 10, 51)
        PlcCmdUtils.ContourGroup()
        Dim Cum As Object = Nothing
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As PlcVolumes = CType(F, PlcVolumes)
                                    ' The last column of row 1 is the cumulative volume. The two
                                    ' 10 x 10 squares have equal areas of 100 one unit apart, so
                                    ' the mean area is 100 and the volume is 100 * 1 = 100. No
                                    ' method is set here.
                                    Cum = Frm.WrkGrd(Frm.WrkGrd.ColumnCount - 1, 1).Value
                                    Frm.Close()
                                End Sub)
        ' UseGrp is set in the initializer, before the form is shown. The handler selects neither
        ' a group nor a method.
        Using Dlg As New PlcVolumes() With {.UseGrp = "BASIN"}
            AcApp.ShowModalDialog(Dlg)
        End Using
        Assert.Equal(100.0, CDbl(Cum))
    End Sub

    ' PlcVolCal, true-volume method run twice on squares at 100 and 102: the table is filled and no temporary surface
    ' is left in the drawing.
    <Fact>
    Public Sub TrueVolumeLeavesNoSurfaces()
        Dim Doc As Document = TestHost.NewDrawing("Add", "TANK", "ALL")
        Square(Doc, 10, 100)
        Square(Doc, 20, 102)
        PlcCmdUtils.ContourGroup()
        Dim Rows As Integer = 0
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As PlcVolumes = CType(F, PlcVolumes)
                                    Frm.TbrMth.Text = "TrueVolume"
                                    Frm.GrpLst.SelectedIndex = Frm.GrpLst.Items.IndexOf("TANK")
                                    ' The method is switched away and back after the group is
                                    ' chosen. This makes the true-volume table build twice, and
                                    ' the final assert then shows that neither build leaves a
                                    ' Surface behind.
                                    Frm.TbrMth.Text = "ContourArea"
                                    Frm.TbrMth.Text = "TrueVolume"
                                    ' The count leaves out the new-row placeholder, as the first
                                    ' test does.
                                    Rows = Frm.WrkGrd.Rows.Cast(Of DataGridViewRow)().Count(Function(R) Not R.IsNewRow)
                                    Frm.Close()
                                End Sub)
        Using Dlg As New PlcVolumes()
            AcApp.ShowModalDialog(Dlg)
        End Using
        Assert.Equal(2, Rows)
        Assert.Empty(FiguresTests.AllOf(Of Autodesk.Civil.DatabaseServices.Surface)(Doc))
    End Sub

    Private Shared Function TempDir() As String
        ' The "N" format gives 32 hex digits with no hyphens. Each call therefore gets its own
        ' folder, so two files both named contours.shp can exist at once.
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "drw-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Return Dir
    End Function

    ' PlcShpRed: a polyline shapefile of two contours with ELEV 100 and 105, major interval 10, layers MAJ/MIN: two
    ' polylines at 100 (MAJ) and 105 (MIN) with the file's vertices.
    <Fact>
    Public Sub ShapefileContours()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fil As String = IO.Path.Combine(TempDir(), "contours.shp")
        Using Shp As New ShapeFile
            Shp.Create(Fil, ShapeSupport.ShapeType.Polyline)
            Shp.AddField("ELEV", "N", 10, 0)
            Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(0, 0, 0), New Point3d(10, 0, 0), New Point3d(10, 5, 0)}})
            Shp.WriteData(New Dictionary(Of String, String) From {{"ELEV", "100"}})
            Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(0, 2, 0), New Point3d(8, 2, 0)}})
            Shp.WriteData(New Dictionary(Of String, String) From {{"ELEV", "105"}})
        End Using
        ' The stored LayTog and ConInt settings are read first, with defaults True and 100.0. The
        ' Finally block puts them back, so the values this test sets in the dialog do not outlast
        ' it.
        Dim Tog As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PlcShpRed", "LayTog", True)
        Dim Con As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PlcShpRed", "ConInt", 100.0)
        Try
            ' The file answer is queued before the dialog opens. ShpSel's click then receives this
            ' path in place of a user's choice.
            FormDriver.AnswerNextFileDialog(Fil)
            FormDriver.OnNextDialog(Sub(F)
                                        Dim Frm As PlcShapeRead = CType(F, PlcShapeRead)
                                        Frm.ShpSel.PerformClick()
                                        Frm.LayTog.Checked = True
                                        ' With an interval of 10, 100 is a multiple of 10 and 105
                                        ' leaves 5. The assert at the end therefore expects MAJ
                                        ' for 100 and MIN for 105.
                                        Frm.ConInt.Value = 10
                                        Frm.MajLst.Text = "MAJ"
                                        Frm.MinLst.Text = "MIN"
                                        Frm.Accept.PerformClick()
                                    End Sub)
            Using Dlg As New PlcShapeRead()
                AcApp.ShowModalDialog(Dlg)
            End Using
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PlcShpRed", "LayTog", Tog)
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PlcShpRed", "ConInt", Con)
        End Try
        Dim Lst As List(Of Polyline) = FiguresTests.AllOf(Of Polyline)(Doc)
        Assert.Equal({100.0, 105.0}, Lst.Select(Function(P) P.Elevation).ToArray())
        Assert.Equal({"MAJ", "MIN"}, Lst.Select(Function(P) P.Layer).ToArray())
        ' Only the first polyline's vertices are checked, as 2D points. The file's Z of 0 is not
        ' compared.
        Assert.Equal({New Point2d(0, 0), New Point2d(10, 0), New Point2d(10, 5)}, Enumerable.Range(0, Lst(0).NumberOfVertices).Select(Function(I) Lst(0).GetPoint2dAt(I)).ToArray())
    End Sub

    ' PlcShpRed: a shapefile with field ELEV picked, then in the same dialog another with field Z (105): only <Z> is listed,
    ' so it is the elevation field and the contour is drawn at 105 (not a lookup of the first file's ELEV).
    <Fact>
    Public Sub ShapefileChosenAgain()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fils As New List(Of String)
        For Each Fld As String In {"ELEV", "Z"}
            Fils.Add(IO.Path.Combine(TempDir(), "contours.shp"))
            Using Shp As New ShapeFile
                Shp.Create(Fils.Last, ShapeSupport.ShapeType.Polyline)
                Shp.AddField(Fld, "N", 10, 0)
                Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(0, 0, 0), New Point3d(10, 0, 0)}})
                Shp.WriteData(New Dictionary(Of String, String) From {{Fld, "105"}})
            End Using
        Next
        ' Answers are consumed in the order they are queued. The first ShpSel click gets the ELEV
        ' file and the second gets the Z file.
        FormDriver.AnswerNextFileDialog(Fils(0))
        FormDriver.AnswerNextFileDialog(Fils(1))
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As PlcShapeRead = CType(F, PlcShapeRead)
                                    Frm.ShpSel.PerformClick()
                                    Frm.ShpSel.PerformClick()
                                    Frm.Accept.PerformClick()
                                End Sub)
        Using Dlg As New PlcShapeRead()
            AcApp.ShowModalDialog(Dlg)
        End Using
        ' Exactly one polyline must exist, at 105, taken from the second file's Z field.
        Assert.Equal({105.0}, FiguresTests.AllOf(Of Polyline)(Doc).Select(Function(P) P.Elevation).ToArray())
    End Sub

    ' PlcShpRed with a shapefile of points: "does not contain polylines" and nothing is drawn.
    <Fact>
    Public Sub ShapefileOfPointsRefused()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fil As String = IO.Path.Combine(TempDir(), "points.shp")
        Using Shp As New ShapeFile
            Shp.Create(Fil, ShapeSupport.ShapeType.Point)
            Shp.AddField("ELEV", "N", 10, 0)
            Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(1, 2, 0)}})
            Shp.WriteData(New Dictionary(Of String, String) From {{"ELEV", "100"}})
        End Using
        FormDriver.AnswerNextFileDialog(Fil)
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As PlcShapeRead = CType(F, PlcShapeRead)
                                    Frm.ShpSel.PerformClick()
                                    Frm.Accept.PerformClick()
                                    ' Close follows Accept, so the modal call returns whether or
                                    ' not Accept closed the form after refusing the file.
                                    Frm.Close()
                                End Sub)
        Using Dlg As New PlcShapeRead()
            AcApp.ShowModalDialog(Dlg)
        End Using
        ' Out returns the captured command-line text, where the refusal message is expected.
        Assert.Contains("Shape File Does Not Contain Polylines", FiguresTests.Out())
        Assert.Empty(FiguresTests.AllOf(Of Polyline)(Doc))
    End Sub

End Class
