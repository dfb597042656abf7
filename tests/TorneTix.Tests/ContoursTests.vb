Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>The Contours area: one test a job (what the command calls, behind the licence check), then the rules they rest on.</summary>
Public Class ContoursTests

    ''' <summary>Contour polylines along y = 1, 2, … from x 0 to 10 at the given elevations, on layer CONT; returns their ids.</summary>
    Private Shared Function Contours(ByVal Doc As Document, ParamArray Elevs As Double()) As List(Of ObjectId)
        Dim Ids As New List(Of ObjectId)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            SupExtDatabase.LayerAdd(Doc.Database, "CONT", -1)
            T.Commit()
        End Using
        For I As Integer = 0 To Elevs.Length - 1
            Dim Oid As ObjectId = FiguresTests.AddPoly(Doc, False, 0, I + 1, 10, I + 1)
            Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
                Dim Pl As Polyline = CType(T.GetObject(Oid, OpenMode.ForWrite), Polyline)
                Pl.Elevation = Elevs(I) : Pl.Layer = "CONT"
                T.Commit()
            End Using
            Ids.Add(Oid)
        Next
        Return Ids
    End Function

    Private Shared Function Plines(ByVal Doc As Document) As List(Of Polyline)
        Return FiguresTests.AllOf(Of Polyline)(Doc)
    End Function

    ' PlcSetElv: interval 2, layers MAJ/MIN, a fence from 5,0 to 5,10 across three contours, first elevation 8: 8, 10, 12; 10 is major.
    <Fact>
    Public Sub SetElevationsAlongFence()
        Dim Dir As String = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PlcSetElv", "PrcDir", "Up"))
        Dim Lines As New List(Of String)
        If Dir <> "Up" Then Lines.Add("Direction")
        Lines.AddRange({"Interval", "2", "Layers", "MAJ", "MIN", "5,0", "5,10", "8"})
        Dim Doc As Document = TestHost.NewDrawing(Lines.ToArray())
        Contours(Doc, 0, 0, 0)
        PlcCmdUtils.SetElevations()
        Dim Lst As List(Of Polyline) = Plines(Doc)
        Assert.Equal({8.0, 10.0, 12.0}, Lst.Select(Function(P) P.Elevation).ToArray())
        Assert.Equal({"MIN", "MAJ", "MIN"}, Lst.Select(Function(P) P.Layer).ToArray())
        ' A fourth contour over the second in plan, at elevation 5: the fence meets both at the same distance, 2, and they
        ' take 10 and 12 between the first's 8 and the third's 14.
        Doc = TestHost.NewDrawing("Interval", "2", "Layers", "MAJ", "MIN", "5,0", "5,10", "8")
        Contours(Doc, 0, 0, 0)
        Dim Dup As ObjectId = FiguresTests.AddPoly(Doc, False, 0, 2, 10, 2)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            CType(T.GetObject(Dup, OpenMode.ForWrite), Polyline).Elevation = 5
            T.Commit()
        End Using
        PlcCmdUtils.SetElevations()
        Lst = Plines(Doc)
        Assert.Equal({8.0, 14.0}, {Lst(0).Elevation, Lst(2).Elevation})
        Assert.Equal({10.0, 12.0}, {Lst(1).Elevation, Lst(3).Elevation}.OrderBy(Function(E) E).ToArray())
    End Sub

    ' PlcSetElv: interval 0.2 (major 1), first elevation 100 across six contours: 100 and 101 (reached by five additions of
    ' 0.2, 101.00000000000001 in doubles) are major, the four between minor. Interval 0 (no major interval) sets all six to
    ' 100 on the minor layer.
    <Theory>
    <InlineData("0.2", "MAJ MIN MIN MIN MIN MAJ")>
    <InlineData("0", "MIN MIN MIN MIN MIN MIN")>
    Public Sub SetElevationsFractionalInterval(ByVal Interval As String, ByVal Layers As String)
        Dim Dir As String = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PlcSetElv", "PrcDir", "Up"))
        Dim Lines As New List(Of String)
        If Dir <> "Up" Then Lines.Add("Direction")
        Lines.AddRange({"Interval", Interval, "Layers", "MAJ", "MIN", "5,0", "5,10", "100"})
        Dim Doc As Document = TestHost.NewDrawing(Lines.ToArray())
        Contours(Doc, 0, 0, 0, 0, 0, 0)
        PlcCmdUtils.SetElevations()
        Assert.Equal(Layers.Split(" "c), Plines(Doc).Select(Function(P) P.Layer).ToArray())
    End Sub

    ' PlcGrpCmd Add: two contours grouped as "POND" make the group DSCG_POND holding both; Ungroup removes it again.
    <Fact>
    Public Sub ContourGroupAddAndUngroup()
        Dim Doc As Document = TestHost.NewDrawing("Add", "POND", "ALL")
        Dim Ids As List(Of ObjectId) = Contours(Doc, 100, 101)
        PlcCmdUtils.ContourGroup()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Dic As DBDictionary = CType(T.GetObject(Doc.Database.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
            Assert.True(Dic.Contains("DSCG_POND"))
            Dim Grp As Group = CType(T.GetObject(Dic.GetAt("DSCG_POND"), OpenMode.ForRead), Group)
            Assert.Equal(Ids, Grp.GetAllEntityIds().ToList())
            T.Commit()
        End Using
        HostIO.Feed("Ungroup", "POND")
        PlcCmdUtils.ContourGroup()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Dic As DBDictionary = CType(T.GetObject(Doc.Database.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
            Assert.False(Dic.Contains("DSCG_POND"))
            T.Commit()
        End Using
        Assert.Equal(2, Plines(Doc).Count)
    End Sub

    ' PlcDelInt: contours 98 to 102 on layer CONT with index interval 5: only the 100 contour is left.
    <Fact>
    Public Sub DeleteIntermediateContours()
        Dim Doc As Document = TestHost.NewDrawing()
        Contours(Doc, 98, 99, 100, 101, 102)
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As PlcIntermediate = CType(F, PlcIntermediate)
                                    Frm.IdxInt.Value = 5
                                    Frm.SelLay.Text = "CONT"
                                    Frm.SelLay.SelectedIndex = Frm.SelLay.Items.IndexOf("CONT")
                                    Frm.Accept.PerformClick()
                                End Sub)
        AcApp.ShowModalDialog(New PlcIntermediate())
        Assert.Equal({100.0}, Plines(Doc).Select(Function(P) P.Elevation).ToArray())
        Assert.Contains("(4) Intermediate Contours Deleted", FiguresTests.Out())
    End Sub

    ' PlcLayInd: contours 98 to 102 picked with Select, index interval 5: the 100 contour goes to IDX, the others to INT.
    <Fact>
    Public Sub IndexContourLayers()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        Contours(Doc, 98, 99, 100, 101, 102)
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As PlcIndexLayer = CType(F, PlcIndexLayer)
                                    Frm.IdxInt.Value = 5
                                    Frm.SelPol.PerformClick()
                                    Frm.LayMaj.Text = "IDX"
                                    Frm.LayMin.Text = "INT"
                                    Frm.Accept.PerformClick()
                                End Sub)
        AcApp.ShowModalDialog(New PlcIndexLayer())
        Assert.Equal({"INT", "INT", "IDX", "INT", "INT"}, Plines(Doc).Select(Function(P) P.Layer).ToArray())
    End Sub

    ' PlcEdtElv: two contours read into the grid, their elevation cells raised by 5 with Add and saved: 100 -> 105, 101 -> 106.
    <Fact>
    Public Sub EditElevationsInGrid()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        Contours(Doc, 100, 101)
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As PlcElevEdit = CType(F, PlcElevEdit)
                                    Frm.TbrSel.PerformClick()
                                    Frm.WrkGrd.ClearSelection()
                                    For Each Row As DataGridViewRow In Frm.WrkGrd.Rows
                                        If Not Row.IsNewRow Then Row.Cells(3).Selected = True
                                    Next
                                    Frm.TbrCmd.Text = "Add"
                                    Frm.TbrVal.Text = "5"
                                    Frm.TbrPrc.PerformClick()
                                    Frm.TbrSav.PerformClick()
                                    Frm.Close()
                                End Sub)
        AcApp.ShowModalDialog(New PlcElevEdit())
        Assert.Equal({105.0, 106.0}, Plines(Doc).Select(Function(P) P.Elevation).ToArray())
    End Sub

    ' PlcLabElv: the contours of layer CONT at 100 and 105 each get a linetype named by their elevation, carrying that text.
    <Fact>
    Public Sub LabelContourElevations()
        Dim Doc As Document = TestHost.NewDrawing()
        Contours(Doc, 100, 105)
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As PlcElevLabel = CType(F, PlcElevLabel)
                                    Frm.NumDec.Text = "0"
                                    Frm.SelLay.SelectedIndex = Frm.SelLay.Items.IndexOf("CONT")
                                    Frm.Accept.PerformClick()
                                End Sub)
        AcApp.ShowModalDialog(New PlcElevLabel())
        Assert.Equal({"100", "105"}, Plines(Doc).Select(Function(P) P.Linetype).ToArray())
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ltt As LinetypeTable = CType(T.GetObject(Doc.Database.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
            Assert.True(Ltt.Has("100") AndAlso Ltt.Has("105"))
            T.Commit()
        End Using
    End Sub

End Class
