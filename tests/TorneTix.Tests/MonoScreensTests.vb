Imports WF = System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn

''' <summary>Screens under Mono's WinForms and System.Drawing, opened as their commands open them, at their designed
''' size, and driven to their result.</summary>
Public Class MonoScreensTests

    Private Shared Function Ctl(Of T As WF.Control)(ByVal Frm As WF.Control, ByVal Name As String) As T
        Return CType(Frm.Controls.Find(Name, True)(0), T)
    End Function

    Private Shared Function ToolItem(Of T As WF.ToolStripItem)(ByVal Frm As WF.Control, ByVal Name As String) As T
        Return CType(Frm.Controls.Find("BotBar", True).Cast(Of WF.ToolStrip)().Single().Items(Name), T)
    End Function

    ''' <summary>A drawing with alignment "Main", a line 0,0 -> 100,0 (stations 0 to 100).</summary>
    Private Shared Function LineAlignment() As ObjectId
        Dim Doc As Document = TestHost.NewDrawing()
        FormDriver.Clear()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim AliOid As ObjectId = Autodesk.Civil.DatabaseServices.Alignment.Create(CivilApplication.ActiveDocument, "Main", "", "0", "Standard", "Standard")
            CType(Tr.GetObject(AliOid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Alignment).Entities.AddFixedLine(New Point3d(0, 0, 0), New Point3d(100, 0, 0))
            Tr.Commit()
            Return AliOid
        End Using
    End Function

    ' AliSmpFig, Add on alignment Main (stations 0 to 100): station 35 alone, then 20 to 50 step 30 (20 and 50): the station
    ' column is sorted after each add and reads 0+20.00, 0+35.00, 0+50.00.
    <Fact>
    Public Sub AliSmpFigAddsAndSortsStations()
        LineAlignment()
        Dim Sta As String() = Nothing
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    ToolItem(Of WF.ToolStripTextBox)(F, "AddBeg").Text = "35"
                                    ToolItem(Of WF.ToolStripTextBox)(F, "AddEnd").Text = ""
                                    ToolItem(Of WF.ToolStripButton)(F, "AddPrc").PerformClick()
                                    ToolItem(Of WF.ToolStripTextBox)(F, "AddBeg").Text = "20"
                                    ToolItem(Of WF.ToolStripTextBox)(F, "AddEnd").Text = "50"
                                    ToolItem(Of WF.ToolStripTextBox)(F, "AddInc").Text = "30"
                                    ToolItem(Of WF.ToolStripButton)(F, "AddPrc").PerformClick()
                                    Dim Grd As WF.DataGridView = Ctl(Of WF.DataGridView)(F, "StaGrd")
                                    Sta = Grd.Rows.Cast(Of WF.DataGridViewRow).Where(Function(R) Not R.IsNewRow).Select(Function(R) R.Cells(0).FormattedValue.ToString()).ToArray()
                                End Sub)
        Application.ShowModalDialog(New TorneTix.AliSample())
        Assert.Equal({"0+20.00", "0+35.00", "0+50.00"}, Sta)
    End Sub

    ' SecAutLbl: two section polylines tagged with the alignment, at station 50 (drawn first) and 20, are listed sorted by
    ' station, each row with its own surface, offset range (left of the line negative) and elevation range:
    ' 0+20.00 EG -10..12 99..101 and 0+50.00 FG -5..5 90..91.
    <Fact>
    Public Sub SecAutLblListsTwoSectionsSortedByStation()
        Dim AliOid As ObjectId = LineAlignment()
        Dim Db As Database = AliOid.Database
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Rat As RegAppTable = CType(Tr.GetObject(Db.RegAppTableId, OpenMode.ForWrite), RegAppTable)
            Dim Rar As New RegAppTableRecord() With {.Name = "DSMW_SECSRC"}
            Rat.Add(Rar)
            Tr.AddNewlyCreatedDBObject(Rar, True)
            Dim Ms As BlockTableRecord = CType(Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite), BlockTableRecord)
            For Each Sec As Object() In {New Object() {"FG", "0+50.00", New Point3d(50, 5, 90), New Point3d(50, -5, 91)},
                                         New Object() {"EG", "0+20.00", New Point3d(20, 10, 101), New Point3d(20, 0, 100), New Point3d(20, -12, 99)}}
                Dim Ply As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(Sec.Skip(2).Cast(Of Point3d)().ToArray()), False)
                Ms.AppendEntity(Ply)
                Tr.AddNewlyCreatedDBObject(Ply, True)
                Ply.XData = New ResultBuffer(New TypedValue(1001, "DSMW_SECSRC"), New TypedValue(1000, "SEC"), New TypedValue(1005, AliOid.Handle),
                                             New TypedValue(1000, Sec(0)), New TypedValue(1000, Sec(1)))
            Next
            Tr.Commit()
        End Using
        Dim Rows As String() = Nothing
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Dim Grd As WF.DataGridView = Ctl(Of WF.DataGridView)(F, "SecGrd")
                                    Rows = Grd.Rows.Cast(Of WF.DataGridViewRow).Select(Function(R) String.Join(" ", Enumerable.Range(1, 6).Select(Function(I) R.Cells(I).FormattedValue.ToString()))).ToArray()
                                End Sub)
        Application.ShowModalDialog(New TorneTix.SecAutoLabel())
        Assert.Equal({"0+20.00 EG -10.00 12.00 99.00 101.00", "0+50.00 FG -5.00 5.00 90.00 91.00"}, Rows)
    End Sub

    ' PntCnvBlk on a drawing with two COGO points and no block: the dialog lists only "*" (any block); Select (ALL) tells
    ' that the 2 objects found were filtered out (no insert), OK stays off and no point is added.
    <Fact>
    Public Sub PntCnvBlkWithoutBlocksFindsNone()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(1, 2, 3), "A", False)
        CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(4, 5, 6), "B", False)
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Assert.Equal({"*"}, Ctl(Of WF.ListBox)(F, "BlkLst").Items.Cast(Of String)().ToArray())
                                    Ctl(Of WF.Button)(F, "BlkSel").PerformClick()
                                    Assert.False(Ctl(Of WF.Button)(F, "Accept").Enabled)
                                End Sub)
        Application.ShowModalDialog(New TorneTix.PntConvBlock())
        Assert.Contains("DS> Select Blocks to process..." & vbLf & "Select objects: ALL" & vbLf & "2 found, 2 were filtered out.", TestHost.Output.ToString())
        Assert.Equal(2, CivilApplication.ActiveDocument.CogoPoints.Count)
    End Sub

End Class
