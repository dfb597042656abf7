Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports WF = System.Windows.Forms

''' <summary>The parcel manager (ParManDia) and the section labels (SecAutLbl).</summary>
Public Class ParcelManagerAndSectionLabelTests

    Private Shared Sub ShowDialog(Of T As WF.Form)(ByVal Dlg As T, ByVal Handler As Action(Of T))
        FormDriver.Clear()
        FormDriver.OnNextDialog(Sub(F As WF.Form) Handler(CType(F, T)))
        Application.ShowModalDialog(Dlg)
    End Sub

    Private Shared Sub SelectRow(ByVal Grd As WF.DataGridView, ByVal Row As Integer)
        Grd.ClearSelection()
        Grd.CurrentCell = Grd(0, Row)
        Grd.Rows(Row).Selected = True
    End Sub

    ' ParManDia, Polylines tab: two closed 10 x 10 polylines numbered from 1 with prefix "S1 | " become parcels S1 | 0001 and
    ' S1 | 0002, each holding its polyline and a new label (2 objects). A line added to 0001 makes 3 and Audit reports it; removed
    ' again, 2. Deleting 0002 with its objects (Yes) erases the parcel, its polyline and its label.
    <Fact>
    Public Sub ManagerMakesParcelsFromPolylines()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim P1 As ObjectId = ParcelsTests.AddPoly(Doc, True, 0, 0, 10, 0, 10, 10, 0, 10)
        Dim P2 As ObjectId = ParcelsTests.AddPoly(Doc, True, 20, 0, 30, 0, 30, 10, 20, 10)
        Dim Lin As ObjectId = ParcelsTests.AddEnt(Doc, New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)))
        Dim Rows As New List(Of String), Counts As New List(Of Integer)
        ShowDialog(New ParManager(), Sub(F As ParManager)
                                         F.PlnPre.Text = "S1 | "
                                         F.PlnBeg.Text = "1"
                                         F.PlnNum.Checked = True
                                         F.PlnPad.Checked = True
                                         F.PlnLbl.Checked = True
                                         HostIO.Feed(ParcelsTests.H(P1) & " " & ParcelsTests.H(P2))
                                         F.PlnSel.PerformClick()
                                         F.PlnPrc.PerformClick()
                                         For Each Row As WF.DataGridViewRow In F.ParGrd.Rows
                                             Rows.Add(CStr(Row.Cells(0).Value) & "=" & CStr(Row.Cells(1).Value))
                                         Next
                                         SelectRow(F.ParGrd, 0)
                                         HostIO.Feed(ParcelsTests.H(Lin))
                                         F.ObjAdd.PerformClick()
                                         Counts.Add(CInt(F.ParGrd(1, 0).Value))
                                         F.ParAud.PerformClick()
                                         HostIO.Feed(ParcelsTests.H(Lin))
                                         F.ObjRem.PerformClick()
                                         Counts.Add(CInt(F.ParGrd(1, 0).Value))
                                         SelectRow(F.ParGrd, 1)
                                         FormDriver.AnswerNextMessageBox(WF.DialogResult.Yes)
                                         F.ParDel.PerformClick()
                                         Rows.Add(F.ParGrd.RowCount.ToString)
                                         F.PlnPre.Text = ""
                                     End Sub)
        Assert.Equal({"S1 | 0001=2", "S1 | 0002=2", "1"}, Rows.ToArray())
        Assert.Equal({3, 2}, Counts.ToArray())
        Assert.Contains("S1 | 0001 has 1 undesireable line/arc segments with a polyline!", TestHost.Output.ToString())
        Assert.Equal(New Dictionary(Of String, Double) From {{"S1|0001", 100.0}}, ParcelsTests.ParcelAreas(Doc).ToDictionary(Function(K) K.Key, Function(K) K.Value))
        Assert.Equal({P1}, ParcelsTests.Ents(Of Polyline)(Doc).Select(Function(P) P.ObjectId).ToArray())
        Assert.Equal({"S1 | 0001"}, ParcelsTests.Ents(Of MText)(Doc).Select(Function(M) M.Contents).ToArray())
        Assert.Single(ParcelsTests.Ents(Of Line)(Doc))
    End Sub

    ' ParManDia, Polylines tab, numbered with labels: each label goes to Centroid(AlwaysInside). Lot 1 (0,0)(10,0)(10,30)(30,30)
    ' (30,0)(100,0)(100,20)(40,20)(40,40)(100,40)(100,60)(0,60): the box centre (50,30) lies in the east notch (x 40..100, y 20..40);
    ' the ray west along y 30 crosses x 40, runs along the south notch's roof 30..10 (inside above and beside it, so both its ends
    ' bound the inside) and crosses x 0: 40, 30, 10, 0, label halfway between the nearest two, (35,30), not (20,30) on the roof.
    ' Lot 2, its mirror moved 200 east, (200,0)(300,0)(300,20)(240,20)(240,40)(300,40)(300,60)(230,60)(230,30)(210,30)(210,60)
    ' (200,60), has the north notch's floor on y 30 (inside below it): 240, 230, 210, 200, label (235,30). Lot 3 (600,0)(660,0)
    ' (660,10)(610,10)(610,50)(615,50)(615,30)(625,30)(625,50)(660,50)(660,60)(600,60): centre (630,30) in the gap, the ray west
    ' runs along the hanging block's foot 625..615 (inside above, outside beside it: no crossing) and crosses 610 and 600: (605,30).
    <Fact>
    Public Sub ManagerLabelsLotsInside()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim P1 As ObjectId = ParcelsTests.AddPoly(Doc, True, 0, 0, 10, 0, 10, 30, 30, 30, 30, 0, 100, 0, 100, 20, 40, 20, 40, 40, 100, 40, 100, 60, 0, 60)
        Dim P2 As ObjectId = ParcelsTests.AddPoly(Doc, True, 200, 0, 300, 0, 300, 20, 240, 20, 240, 40, 300, 40, 300, 60, 230, 60, 230, 30, 210, 30, 210, 60, 200, 60)
        Dim P3 As ObjectId = ParcelsTests.AddPoly(Doc, True, 600, 0, 660, 0, 660, 10, 610, 10, 610, 50, 615, 50, 615, 30, 625, 30, 625, 50, 660, 50, 660, 60, 600, 60)
        ShowDialog(New ParManager(), Sub(F As ParManager)
                                         F.PlnBeg.Text = "1"
                                         F.PlnNum.Checked = True
                                         F.PlnLbl.Checked = True
                                         HostIO.Feed(ParcelsTests.H(P1) & " " & ParcelsTests.H(P2) & " " & ParcelsTests.H(P3))
                                         F.PlnSel.PerformClick()
                                         F.PlnPrc.PerformClick()
                                     End Sub)
        Assert.Equal({"0001=(35,30,0)", "0002=(235,30,0)", "0003=(605,30,0)"}, ParcelsTests.Ents(Of MText)(Doc).Select(Function(M) M.Contents & "=" & M.Location.ToString()).ToArray())
    End Sub

    ' ParManDia, parcels A (0,0 to 10,10) and B (20,0 to 40,20) of site S1: A's description typed in the grid; Show on B zooms
    ' to its extents (view centre 30,10); Rename on B, its InputBox answered "S1 | C", renames it C.
    <Fact>
    Public Sub ManagerEditsParcels()
        Dim Doc As Document = TestHost.NewDrawing()
        ParcelsTests.AddParcel(Doc, "S1|A", 0, 0, 10, 0, 10, 10, 0, 10)
        ParcelsTests.AddParcel(Doc, "S1|B", 20, 0, 40, 0, 40, 20, 20, 20)
        Dim Listed As New List(Of String)
        ShowDialog(New ParManager(), Sub(F As ParManager)
                                         SelectRow(F.ParGrd, 0)
                                         F.ParGrd.CurrentCell = F.ParGrd(2, 0)
                                         F.ParGrd.BeginEdit(False)
                                         F.ParGrd.EditingControl.Text = "Corner lot"
                                         F.ParGrd.EndEdit()
                                         HostIO.Feed("")
                                         SelectRow(F.ParGrd, 1)
                                         F.ParSho.PerformClick()
                                         SelectRow(F.ParGrd, 1)
                                         FormDriver.OnNextDialog(Sub(Box As WF.Form)
                                                                     Box.Controls.OfType(Of WF.TextBox)().Single().Text = "S1 | C"
                                                                     Box.DialogResult = WF.DialogResult.OK
                                                                 End Sub)
                                         F.ParRen.PerformClick()
                                     End Sub)
        ShowDialog(New ParManager(), Sub(F As ParManager)
                                         For Each Row As WF.DataGridViewRow In F.ParGrd.Rows
                                             Listed.Add(CStr(Row.Cells(0).Value) & "=" & CStr(Row.Cells(2).Value))
                                         Next
                                     End Sub)
        Assert.Equal({"S1 | A=Corner lot", "S1 | C="}, Listed.ToArray())
        Assert.Equal(New Point3d(30, 10, 0), CType(Application.GetSystemVariable("VIEWCTR"), Point3d))
    End Sub

    ' SecAutLbl: alignment Main (east along X from 0,0); sections tagged DSMW_SECSRC: EG at 0+20.00 (by handle; offsets -10, 0, 12,
    ' elevations 101, 100, 99), FG at 0+20.00 (by name; -5 and 5 at 100.5), EG at 0+40.00 (by name; -20, 0, 8 at 103, 102, 104).
    ' Text height 1, intervals 10 / 2, exaggeration 5, Grid Left 15, point 100,0: limits 20 / 20 (farthest offsets 20 and 12
    ' rounded up to 10), one block a station at 100,0 and 160,0. Station 20: grid 98 to 102 (5 vertical, 3 horizontal lines),
    ' EG (colour 1) and FG (colour 2) at offset / 98 + (elevation - 98) x 5, the label 0+20.00.
    <Fact>
    Public Sub SectionLabelsDrawEachStation()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Db As Database = Doc.Database
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim AliOid As ObjectId = Autodesk.Civil.DatabaseServices.Alignment.Create(Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument, "Main", "", "0", "Standard", "Standard")
            CType(Tr.GetObject(AliOid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Alignment).Entities.AddFixedLine(New Point3d(0, 0, 0), New Point3d(100, 0, 0))
            Dim Rat As RegAppTable = Tr.GetObject(Db.RegAppTableId, OpenMode.ForWrite)
            Dim Rar As New RegAppTableRecord() With {.Name = "DSMW_SECSRC"}
            Rat.Add(Rar)
            Tr.AddNewlyCreatedDBObject(Rar, True)
            Dim Ms As BlockTableRecord = Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite)
            For Each Sec As Object() In {New Object() {New TypedValue(1005, AliOid.Handle), "EG", "0+20.00", New Point3d(20, 10, 101), New Point3d(20, 0, 100), New Point3d(20, -12, 99)},
                                         New Object() {New TypedValue(1000, "Main"), "FG", "0+20.00", New Point3d(20, 5, 100.5), New Point3d(20, -5, 100.5)},
                                         New Object() {New TypedValue(1000, "Main"), "EG", "0+40.00", New Point3d(40, 20, 103), New Point3d(40, 0, 102), New Point3d(40, -8, 104)}}
                Dim Ply As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(Sec.Skip(3).Cast(Of Point3d)().ToArray()), False)
                Ms.AppendEntity(Ply)
                Tr.AddNewlyCreatedDBObject(Ply, True)
                Ply.XData = New ResultBuffer(New TypedValue(1001, "DSMW_SECSRC"), New TypedValue(1000, "SEC"), CType(Sec(0), TypedValue),
                                             New TypedValue(1000, Sec(1)), New TypedValue(1000, Sec(2)))
            Next
            Tr.Commit()
        End Using
        Dim Listed As Integer = 0
        Dim Dlg As New SecAutoLabel()
        ShowDialog(Dlg, Sub(F As SecAutoLabel)
                                           Listed = F.SecGrd.RowCount
                                           F.TxtHgt.Text = "1"
                                           F.HorInt.Text = "10"
                                           F.VerInt.Text = "2"
                                           F.VerScl.Text = "5"
                                           F.GrdLft.Text = "15"
                                           HostIO.Feed("100,0")
                                           F.Accept.PerformClick()
                                       End Sub)
        Assert.Equal(3, Listed)
        Dim Refs As List(Of BlockReference) = ParcelsTests.Ents(Of BlockReference)(Doc)
        Assert.Equal({"SecAutLbl Main 20.00@100,0", "SecAutLbl Main 40.00@160,0"}, Refs.Select(Function(R) R.Name & "@" & R.Position.X & "," & R.Position.Y).ToArray())
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Blk As BlockTableRecord = Tr.GetObject(Refs(0).BlockTableRecord, OpenMode.ForRead)
            Dim Ents As List(Of Entity) = Blk.Cast(Of ObjectId)().Select(Function(I) CType(Tr.GetObject(I, OpenMode.ForRead), Entity)).ToList()
            Assert.Equal(8, Ents.OfType(Of Line)().Count())
            Assert.Equal({"1: -10,113 0,108 12,103", "2: -5,110.5 5,110.5"}, Ents.OfType(Of Polyline)().Select(Function(P) P.ColorIndex & ":" &
                         String.Concat(Enumerable.Range(0, P.NumberOfVertices).Select(Function(V) " " & Math.Round(P.GetPoint2dAt(V).X, 6) & "," & Math.Round(P.GetPoint2dAt(V).Y, 6)))).ToArray())
            Assert.Contains("0+20.00", Ents.OfType(Of MText)().Select(Function(M) M.Contents))
            Tr.Commit()
        End Using
    End Sub

End Class
