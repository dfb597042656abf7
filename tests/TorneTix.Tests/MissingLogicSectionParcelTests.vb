Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports WF = System.Windows.Forms

''' <summary>Jobs that ended in an empty body (issue 19, items 3 and 4): the parcel manager and the section labels.</summary>
Public Class MissingLogicSectionParcelTests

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

    ' ParManDia, parcels A (0,0 to 10,10) and B (20,0 to 40,20) of site S1: A's description typed in the grid; Show on B zooms
    ' to its extents (view centre 30,10); B renamed C as Rename does it with the name its InputBox returns.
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
                                         Using Tm As Transaction = Doc.Database.TransactionManager.StartTransaction()
                                             Assert.True(Parcels.Rename("S1 | B", "S1 | C"))
                                             Tm.Commit()
                                         End Using
                                     End Sub)
        ShowDialog(New ParManager(), Sub(F As ParManager)
                                         For Each Row As WF.DataGridViewRow In F.ParGrd.Rows
                                             Listed.Add(CStr(Row.Cells(0).Value) & "=" & CStr(Row.Cells(2).Value))
                                         Next
                                     End Sub)
        Assert.Equal({"S1 | A=Corner lot", "S1 | C="}, Listed.ToArray())
        Assert.Equal(New Point3d(30, 10, 0), CType(Application.GetSystemVariable("VIEWCTR"), Point3d))
    End Sub

End Class
