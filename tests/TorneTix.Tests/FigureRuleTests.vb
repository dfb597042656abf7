Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports System.Windows.Forms
Imports TorneTix
Imports TorneTix.Tests.FiguresTests
Imports TorneTix.Tests.EntityDataTests

''' <summary>The rules and error paths the Figures, Entity data and Civil object jobs rest on.</summary>
Public Class FigureRuleTests

    Private Shared Sub Drive(Of T As Form)(ByVal Dlg As T, ByVal Handler As Action(Of T))
        FormDriver.Clear()
        FormDriver.OnNextDialog(Sub(F As Form) Handler(CType(F, T)))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dlg)
    End Sub

    ' Commands that need a closed figure refuse an open one and leave it as it was (FigAreSld); FigDrwDay refuses a closed one.
    <Fact>
    Public Sub ClosedAndOpenFiguresAreChecked()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Opn As ObjectId = AddPoly(Doc, False, 0, 0, 100, 0, 100, 100)
        HostIOFeed(H(Opn) & " 100,50")
        FigCmdUtils.AreaSlide()
        Assert.Contains("DS> Selected Object Is Not Closed !!!", Out())
        Assert.Equal({New Point2d(0, 0), New Point2d(100, 0), New Point2d(100, 100)}, Verts(Doc, Opn))
        AddPlaneTin(Doc, 100, 0, 0)
        Dim Cls As ObjectId = AddPoly3d(Doc, True, 0, 0, 110, 10, 0, 110, 10, 10, 110)
        HostIOFeed(H(Cls))
        FigCmdUtils.Daylight()
        Assert.Contains("DS> Selected Figure Closed !!!", Out())
    End Sub

    ' FigSegAdj: a flat segment has no grade to slide along, so Elevation is refused and the figure kept.
    <Fact>
    Public Sub FlatSegmentRefusesElevation()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 10, 10, 0, 10)
        HostIOFeed(H(Oid) & " 8,0", "Elevation")
        FigCmdUtils.Segment()
        Assert.Contains("Flat Segment, Elevation Option Not Applicable", Out())
        Assert.Equal(New Point3d(10, 0, 10), R(Verts3d(Doc, Oid).Last, 6))
    End Sub

    ' FigGeoAud Duplicates: a polyline with a repeated vertex is flagged, a clean one is not.
    <Fact>
    Public Sub AuditFindsDuplicateVertices()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Dup As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0, 10, 0, 20, 5)
        HostIOFeed(H(Dup), "Duplicates")
        FigCmdUtils.Audit()
        Assert.Contains("Use the GMCLEAR command", Out())
        Dim Cln As ObjectId = AddPoly(Doc, False, 0, 10, 10, 10, 20, 15)
        HostIOFeed(H(Cln), "Duplicates")
        FigCmdUtils.Audit()
        Assert.Contains("No errors detected", Out())
    End Sub

    ' A cancelled selection ends a command with the drawing unchanged (FigSegRev, FigClsOpt, FigVtxWed).
    <Fact>
    Public Sub CancelledSelectionChangesNothing()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0, 10, 5)
        HostIOFeed("*Cancel*")
        FigCmdUtils.Reverse()
        HostIOFeed("*Cancel*")
        FigCmdUtils.Close()
        HostIOFeed("*Cancel*")
        FigCmdUtils.Weed()
        Assert.Equal({New Point2d(0, 0), New Point2d(10, 0), New Point2d(10, 5)}, Verts(Doc, Oid))
        Assert.False(AllOf(Of Polyline)(Doc)(0).Closed)
    End Sub

    ' Entity data: a search that matches nothing says so and selects nothing; an object without data is Absent.
    <Fact>
    Public Sub EntityDataSearchesWithoutMatches()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim A As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        SetEntData(Doc, A, "Owner", "Smith")
        HostIOFeed("ALL", "Owner", "Brown")
        EntDataCmds.FindValue()
        Assert.Contains("DS> No Qualifying Figures Found !!!", Out())
        Dim B As ObjectId = AddPoly(Doc, False, 0, 5, 10, 5)
        HostIOFeed(H(B), "No")
        EntDataCmds.Delete()
        Assert.Contains("modified on 0 objects", Out())
    End Sub

    ' Entity data kinds: an extended-data key keeps its values under its own names, merges new ones in, and copies to another object whole.
    <Fact>
    Public Sub ExtendedDataMergesAndCopies()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim A As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        Dim B As ObjectId = AddPoly(Doc, False, 0, 5, 10, 5)
        SetEntData(Doc, A, "Owner", "Smith", "Lot", "7")
        SetEntData(Doc, A, "Lot", "8")
        Dim D As Dictionary(Of String, String) = GetEntData(Doc, A)
        Assert.Equal("Smith", D("Owner"))
        Assert.Equal("8", D("Lot"))
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.True(EntityData.CopyData(A, B))
            T.Commit()
        End Using
        Assert.Equal(D, GetEntData(Doc, B))
    End Sub

    ' Dialog rules: FigConCnt with no figure chosen, FigSubDiv with an open figure and FigLnkOfs with a zero offset each say why and change nothing.
    <Fact>
    Public Sub DialogsRefuseBadInput()
        Dim Doc As Document = TestHost.NewDrawing()
        AddPoly(Doc, True, 0, 0, 10, 0, 10, 10, 0, 10)
        Dim Opn As ObjectId = AddPoly(Doc, False, 0, 20, 10, 20, 10, 30)
        Drive(New FigContentCount(), Sub(F) F.CntGen.PerformClick())
        Assert.Contains("No Figures Selected", Out())
        HostIOFeed(H(Opn))
        Drive(New FigSubdivide(), Sub(F)
                                      F.FigSel.PerformClick()
                                      Assert.False(F.Accept.Enabled)
                                  End Sub)
        Assert.Contains("The Figure Must Be Closed", Out())
        HostIOFeed(H(Opn))
        Drive(New FigLinkOffsets(), Sub(F)
                                        F.BasSel.PerformClick()
                                        F.OfsGrd.Rows.Add(0.0, 0.0)
                                        F.Accept.PerformClick()
                                    End Sub)
        Assert.Contains("Invalid Offset In Row 1", Out())
        Assert.Equal(2, AllOf(Of Curve)(Doc).Count)
    End Sub

    ' CivNamRep: with neither names nor descriptions chosen there is nothing to do and no name changes.
    <Fact>
    Public Sub NameReplaceNeedsAToggle()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Sid As ObjectId = AddPlaneTin(Doc, 100, 0, 0)
        Dim Old As String
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Old = CType(T.GetObject(Sid, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface).Name
        End Using
        Drive(New CivObjReplace(), Sub(F)
                                       F.IncNam.Checked = False
                                       F.IncDes.Checked = False
                                       F.FndStr.Text = "Ground"
                                       F.RepStr.Text = "Base"
                                       F.PrcChg.PerformClick()
                                       Assert.Equal(0, F.PrcGrd.Rows.Cast(Of DataGridViewRow).Count(Function(Rw) Not Rw.IsNewRow))
                                       F.Cancel.PerformClick()
                                   End Sub)
        Assert.Contains("Name/Description Toggles Off, Nothing To Do", Out())
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal(Old, CType(T.GetObject(Sid, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface).Name)
        End Using
    End Sub

End Class
