Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports TorneTix.Tests.FiguresTests

''' <summary>Entity data: one test a job (what the command calls, behind the licence check), then the rules they rest on.</summary>
Public Class EntityDataTests

    Private Const XdKey As String = "XD¦DSMW_XDATA"

    ''' <summary>Writes name/value pairs to an object's extended-data table, as the program's own writer does.</summary>
    Friend Shared Sub SetEntData(ByVal Doc As Document, ByVal Oid As ObjectId, ParamArray NamVal As String())
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Dic As New Dictionary(Of String, String)
            For I As Integer = 0 To NamVal.Length - 1 Step 2
                Dic.Add(NamVal(I), NamVal(I + 1))
            Next
            EntityData.SetDataDict(Oid, XdKey, Dic)
            T.Commit()
        End Using
    End Sub

    Friend Shared Function GetEntData(ByVal Doc As Document, ByVal Oid As ObjectId) As Dictionary(Of String, String)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Dic As Dictionary(Of String, String) = EntityData.GetDataDict(Oid, XdKey)
            T.Commit()
            Return Dic
        End Using
    End Function

    ' EntDatCpy: the source's data (Owner=Smith) lands on the target.
    <Fact>
    Public Sub CopyData()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Src As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        Dim Tar As ObjectId = AddPoly(Doc, False, 0, 5, 10, 5)
        SetEntData(Doc, Src, "Owner", "Smith")
        HostIOFeed(H(Src), H(Tar))
        EntDataCmds.Copy()
        Assert.Equal("Smith", GetEntData(Doc, Tar)("Owner"))
    End Sub

    ' EntDatDel No: the field stays with an empty value; Yes: the table goes.
    <Fact>
    Public Sub DeleteData()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        SetEntData(Doc, Oid, "Owner", "Smith")
        HostIOFeed(H(Oid), "No")
        EntDataCmds.Delete()
        Assert.Equal("", GetEntData(Doc, Oid)("Owner"))
        Assert.Contains("modified on 1 objects", Out())
        HostIOFeed(H(Oid), "Yes")
        EntDataCmds.Delete()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Empty(EntityData.TableList(Oid))
        End Using
    End Sub

    ' EntDatElv: the field ELEV (12.5) chosen from the list sets the object's elevation.
    <Fact>
    Public Sub ElevateFromField()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        SetEntData(Doc, Oid, "ELEV", "12.5", "NAME", "A")
        HostIOFeed(H(Oid), "1")
        EntDataCmds.Elevate()
        Assert.Equal(12.5, AllOf(Of Polyline)(Doc)(0).Elevation)
        Assert.Contains("Total of (1) Objects Elevated", Out())
    End Sub

    ' EntDatExp: a two-segment polyline with data explodes into two lines that both carry it.
    <Fact>
    Public Sub ExplodeKeepsData()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0, 10, 10)
        SetEntData(Doc, Oid, "Owner", "Smith")
        HostIOFeed(H(Oid))
        EntDataCmds.Explode()
        Dim Lns As List(Of Line) = AllOf(Of Line)(Doc)
        Assert.Equal(2, Lns.Count)
        Assert.Empty(AllOf(Of Polyline)(Doc))
        Assert.All(Lns, Sub(L) Assert.Equal("Smith", GetEntData(Doc, L.ObjectId)("Owner")))
    End Sub

    ' EntDatBrk: a 100 long polyline broken between 40 and 60 leaves two pieces, both with the data.
    <Fact>
    Public Sub BreakKeepsData()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 100, 0)
        SetEntData(Doc, Oid, "Owner", "Smith")
        HostIOFeed(H(Oid), "40,0", "60,0")
        EntDataCmds.Break()
        Dim Pcs As List(Of Curve) = AllOf(Of Curve)(Doc)
        Assert.Equal(3, Pcs.Count)
        Assert.All(Pcs, Sub(C) Assert.Equal("Smith", GetEntData(Doc, C.ObjectId)("Owner")))
    End Sub

    ' EntDatFnd: of two objects, the one whose Owner contains "smi" is selected.
    <Fact>
    Public Sub FindValueSelects()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim A As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        Dim B As ObjectId = AddPoly(Doc, False, 0, 5, 10, 5)
        SetEntData(Doc, A, "Owner", "Smith")
        SetEntData(Doc, B, "Owner", "Jones")
        HostIOFeed("ALL", "Own*", "smi")
        EntDataCmds.FindValue()
        Assert.Equal({A}, Doc.Editor.SelectImplied().Value.GetObjectIds())
        Assert.Contains("Total of (1) Figures Selected", Out())
    End Sub

    ' EntDatFnd: one object whose two fields Owner (Smith) and OwnerWas (Smithers) both contain "smi" counts once.
    <Fact>
    Public Sub FindValueCountsObjectOnce()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim A As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        SetEntData(Doc, A, "Owner", "Smith", "OwnerWas", "Smithers")
        HostIOFeed("ALL", "Own*", "smi")
        EntDataCmds.FindValue()
        Assert.Equal({A}, Doc.Editor.SelectImplied().Value.GetObjectIds())
        Assert.Contains("Total of (1) Figures Selected", Out())
    End Sub

    ' EntDatLit Present/Absent: of two objects one carries data.
    <Fact>
    Public Sub HighlightPresentAbsent()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim A As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        AddPoly(Doc, False, 0, 5, 10, 5)
        AddPoly(Doc, False, 0, 9, 10, 9)
        SetEntData(Doc, A, "Owner", "Smith")
        HostIOFeed("Present", "ALL")
        EntDataCmds.Highlight()
        Assert.Contains("DS> 1 Qualifying Objects Found.", Out())
        HostIOFeed("Absent", "ALL")
        EntDataCmds.Highlight()
        Assert.Contains("DS> 2 Qualifying Objects Found.", Out())
    End Sub

    ' EntDatMan on an object data table: table PARCELS (OWNER) written for A (Smith), written back for B (Jones), then field
    ' OWNER renamed to HOLDER: A reads HOLDER=Smith and B HOLDER=Jones.
    <Fact>
    Public Sub ObjectDataWriteBackAndRename()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim A As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        Dim B As ObjectId = AddPoly(Doc, False, 0, 5, 10, 5)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            For Each Row As Object() In {New Object() {A, "Smith"}, New Object() {B, "Jones"}}
                Dim Tbl As New System.Data.DataTable()
                Tbl.Columns.Add("Handle") : Tbl.Columns.Add("OWNER")
                Tbl.Rows.Add(CType(Row(0), ObjectId).Handle.Value.ToString("X"), Row(1))
                Assert.True(EntityData.SetDataTable("OD¦PARCELS", Tbl))
            Next
            EntityData.FieldRename("OD¦PARCELS", "OWNER", "HOLDER")
            Assert.Equal("Smith", EntityData.GetDataDict(A, "OD¦PARCELS")("HOLDER"))
            Assert.Equal("Jones", EntityData.GetDataDict(B, "OD¦PARCELS")("HOLDER"))
        End Using
    End Sub

    ' EntDatCnv: the extended-data table converted to a property set (old kept): the object's property set holds Owner=Smith.
    <Fact>
    Public Sub ConvertToPropertySet()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        SetEntData(Doc, Oid, "Owner", "Smith")
        HostIOFeed("1", "Propset", "No")
        EntDataCmds.Convert()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Contains("PS¦DSMW_XDATA", EntityData.TableList(Oid))
            Assert.Equal("Smith", EntityData.GetDataDict(Oid, "PS¦DSMW_XDATA")("Owner"))
            Assert.Equal("Smith", EntityData.GetDataDict(Oid, XdKey)("Owner"))
        End Using
    End Sub

End Class
