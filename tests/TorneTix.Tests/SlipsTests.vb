Imports WF = System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Inv = System.Globalization.CultureInfo

' Slips that gave wrong results (issue 21): each job run as its command runs it, behind the licence check, on input
' made by hand, asserting the value worked out by hand. Two alignments for the list dialogs: "Avenue" runs 100 east
' from (0,0) in site S1, "North" runs 100 east from (0,100) in site S2; "North" is listed second ("S2 | North").
Public Class SlipsTests

    ''' <summary>A control or tool strip item of the form, by its designer name.</summary>
    Private Shared Function Ctl(Of T)(ByVal Frm As Object, ByVal Name As String) As T
        Dim Flg As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim Prp As Reflection.PropertyInfo = Frm.GetType().GetProperty(Name, Flg)
        Return CType(If(Prp IsNot Nothing, Prp.GetValue(Frm), Frm.GetType().GetField(Name, Flg).GetValue(Frm)), T)
    End Function

    Private Shared Sub Click(ByVal Frm As Object, ByVal Name As String)
        Dim Itm As Object = Ctl(Of Object)(Frm, Name)
        If TypeOf Itm Is WF.ToolStripItem Then CType(Itm, WF.ToolStripItem).PerformClick() Else CType(Itm, WF.Button).PerformClick()
    End Sub

    ''' <summary>A new drawing with "Avenue" (site S1, y = 0) and "North" (site S2, y = 100); returns North's id.</summary>
    Private Shared Function TwoAlignments() As ObjectId
        Dim Doc As Document = TestHost.NewDrawing()
        FormDriver.Clear()
        Dim NorOid As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
            For Each Ali As Tuple(Of String, String, Double) In {Tuple.Create("Avenue", "S1", 0.0), Tuple.Create("North", "S2", 100.0)}
                Autodesk.Civil.DatabaseServices.Site.Create(CivDoc, Ali.Item2)
                NorOid = Autodesk.Civil.DatabaseServices.Alignment.Create(CivDoc, Ali.Item1, Ali.Item2, "0", "Standard", "Standard")
                CType(Tr.GetObject(NorOid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Alignment).Entities.AddFixedLine(New Point3d(0, Ali.Item3, 0), New Point3d(100, Ali.Item3, 0))
            Next
            Tr.Commit()
        End Using
        Return NorOid
    End Function

    ' 1. AliBlkPlc: "North" picked; block MK at station 50, offset 10 (right) goes to (50, 90), not onto "Avenue" (50, -10).
    <Fact>
    Public Sub AliBlkPlcPlacesOnThePickedAlignment()
        Dim NorOid As ObjectId = TwoAlignments()
        AlignmentTests.AddBlockDef(NorOid.Database, "MK")
        HostIO.Feed({NorOid.Handle.ToString()})
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Click(F, "AliPik")
                                    Ctl(Of WF.DataGridView)(F, "WrkGrd").Rows.Add("MK", "50", "10", "1", "0", "SIGNS", "")
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.AliBlkPlace())
        Assert.Equal(New Point3d(50, 90, 0), Assert.Single(ImagesTests.ModelEntities(Of BlockReference)(NorOid.Database)).Position)
    End Sub

    ' 1. AliSmpFig: "North" picked; figure EP of its site S2 runs at y = 104 from z 5 to 7: at station 50 it lies 4 left, elevation 6.
    <Fact>
    Public Sub AliSmpFigSamplesThePickedAlignment()
        Dim NorOid As ObjectId = TwoAlignments()
        Dim PlyOid As ObjectId = ImagesTests.AddEntity(NorOid.Database, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 104, 5), New Point3d(100, 104, 7)}), False))
        Using Tr As Transaction = NorOid.Database.TransactionManager.StartTransaction
            FeatureLine.Create("EP", PlyOid, CType(Tr.GetObject(NorOid, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment).SiteId)
            Tr.Commit()
        End Using
        HostIO.Feed({NorOid.Handle.ToString()})
        Dim OfsElv As String = ""
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Click(F, "AliPik")
                                    Ctl(Of WF.ToolStripTextBox)(F, "SrcDis").Text = "50"
                                    Dim Grd As WF.DataGridView = Ctl(Of WF.DataGridView)(F, "StaGrd")
                                    Grd.Rows.Add("50")
                                    Click(F, "StaPrc")
                                    OfsElv = CStr(Grd("_EP_Ofs", 0).Value) & "|" & CStr(Grd("_EP_Elv", 0).Value)
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.AliSample())
        Assert.Equal("4.000|6.000", OfsElv)
    End Sub

    ''' <summary>COGO points (x, y, z, description) in the active drawing.</summary>
    Private Shared Sub AddCogos(ParamArray Pts As Object()())
        Using Tr As Transaction = AcApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            For Each P As Object() In Pts
                CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(CDbl(P(0)), CDbl(P(1)), CDbl(P(2))), CStr(P(3)), False)
            Next
            Tr.Commit()
        End Using
    End Sub

    ' 1. PntAddDif: "North" picked; over EG (flat at 100) point 1 at (50, 104, 97) lies at station 50, offset 4 left (-4) of North.
    <Fact>
    Public Sub PntAddDifStationsOnThePickedAlignment()
        Dim NorOid As ObjectId = TwoAlignments()
        Using Tr As Transaction = NorOid.Database.TransactionManager.StartTransaction
            Dim Sur As TinSurface = Tr.GetObject(TinSurface.Create(NorOid.Database, "EG"), OpenMode.ForWrite)
            Sur.AddVertices(New Point3dCollection({New Point3d(0, 0, 100), New Point3d(100, 0, 100), New Point3d(100, 200, 100), New Point3d(0, 200, 100)}))
            Tr.Commit()
        End Using
        AddCogos({50, 104, 97, "MH"})
        HostIO.Feed({NorOid.Handle.ToString()})
        Dim StaOfs As String = ""
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.ComboBox)(F, "SurNam").Text = "EG"
                                    Ctl(Of WF.ComboBox)(F, "GrpLst").Text = "_All Points"
                                    Click(F, "AliPik")
                                    Click(F, "CalGrd")
                                    Dim Grd As WF.DataGridView = Ctl(Of WF.DataGridView)(F, "WrkGrd")
                                    StaOfs = Grd.Columns("ColSta").Visible & "|" & CDbl(Grd("ColSta", 0).Value).ToString("0.000", Inv.InvariantCulture) & "|" & CDbl(Grd("ColOfs", 0).Value).ToString("0.000", Inv.InvariantCulture)
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.PntAddDiff())
        Assert.Equal("True|50.000|-4.000", StaOfs)
    End Sub

    ' 1. PntInqCmp: "North" picked; point 1 at (50, 104) and point 2 at (50.3, 104.4) within radius 1 are listed by station and offset
    ' on North: 50.000, -4.000 and 50.300, -4.400.
    <Fact>
    Public Sub PntInqCmpStationsOnThePickedAlignment()
        Dim NorOid As ObjectId = TwoAlignments()
        AddCogos({50, 104, 1, "A"}, {50.3, 104.4, 1.5, "B"})
        HostIO.Feed({NorOid.Handle.ToString()})
        Dim Rows As New List(Of String)
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.TextBox)(F, "FndRad").Text = "1"
                                    Ctl(Of WF.ComboBox)(F, "GrpLst").Text = "_All Points"
                                    Click(F, "AliPik")
                                    Click(F, "GenRep")
                                    Dim Grd As WF.DataGridView = Ctl(Of WF.DataGridView)(F, "WrkGrd")
                                    Rows = Grd.Rows.Cast(Of WF.DataGridViewRow).Where(Function(R) Not R.IsNewRow).Select(Function(R) CStr(R.Cells(1).Value) & "|" & CStr(R.Cells(2).Value)).ToList()
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.PntInqCompare())
        Assert.Equal({"50.000|-4.000", "50.300|-4.400"}, Rows.ToArray())
    End Sub

    ' 1. AliSetPrp: "Avenue" renamed to "north" while "North" exists: refused (Name Already Exists), the name stays Avenue.
    <Fact>
    Public Sub AliSetPrpRefusesAnExistingName()
        Dim NorOid As ObjectId = TwoAlignments()
        Dim AveOid As ObjectId = CivilApplication.ActiveDocument.GetAlignmentIds().Cast(Of ObjectId).First(Function(I) I <> NorOid)
        HostIO.Feed({AveOid.Handle.ToString()})
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.TextBox)(F, "AliNam").Text = "north"
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.AliProperties())
        Assert.Contains("Name Already Exists", TestHost.Output.ToString())
        Using Tr As Transaction = AveOid.Database.TransactionManager.StartTransaction
            Assert.Equal("Avenue", CType(Tr.GetObject(AveOid, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment).Name)
        End Using
    End Sub
End Class
