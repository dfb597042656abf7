Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports System.Windows.Forms
Imports TorneTix

''' <summary>Legends (legal descriptions and legend tables): one test a job, then the rules they rest on.</summary>
Public Class LegendsTests

    ' ParWrtDes: a closed 100 x 100 square from 1000,1000 is written out as calls; the closure is perfect.
    <Fact>
    Public Sub WriteLegalDescription()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Pid As ObjectId = ParcelsTests.AddPoly(Doc, True, 1000, 1000, 1100, 1000, 1100, 1100, 1000, 1100)
        Dim Txt As String = "", Rat As String = ""
        FormDriver.Drive(New ParLegWriter(), Sub(F As ParLegWriter)
                                                 HostIO.Feed(ParcelsTests.H(Pid), "")
                                                 F.SelPln.PerformClick()
                                                 Txt = F.RtfBox.Text
                                                 Rat = F.CloRat.Text
                                             End Sub)
        Assert.Contains("N:1000.00, E:1000.00", Txt)
        Assert.Contains("bearing of N 90°00'00"" E a distance of 100.00 feet", Txt)
        Assert.Contains("bearing of S 0°00'00"" E a distance of 100.00 feet to the point of beginning", Txt)
        Assert.Contains("containing 10000.00 square feet or 0.230 acres", Txt)
        Assert.Equal("1/Infinity", Rat)
    End Sub

    ' ParRedTxt: the writer's text of a square read back gives four calls, and "to drawing" draws a closed 4-vertex polyline.
    <Fact>
    Public Sub ReadLegalDescription()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Pid As ObjectId = ParcelsTests.AddPoly(Doc, True, 1000, 1000, 1100, 1000, 1100, 1100, 1000, 1100)
        Dim Txt As String = ""
        FormDriver.Drive(New ParLegWriter(), Sub(F As ParLegWriter)
                                                 HostIO.Feed(ParcelsTests.H(Pid), "")
                                                 F.SelPln.PerformClick()
                                                 Txt = F.RtfBox.Text
                                             End Sub)
        Dim Rows As Integer = 0
        HostIO.Feed("0,0")
        FormDriver.Drive(New ParLegReader(), Sub(F As ParLegReader)
                                                 F.RtfBox.Text = Txt
                                                 F.TbrRed.PerformClick()
                                                 Rows = F.CalGrd.Rows.Count
                                                 F.TbrAcd.PerformClick()
                                             End Sub)
        Assert.Equal(4, Rows)
        Dim Plns As List(Of Polyline) = ParcelsTests.Ents(Of Polyline)(Doc)
        Assert.Equal(2, Plns.Count)
        Assert.Equal(10000.0, Math.Round(Plns.Last().Area, 3))
    End Sub

    ''' <summary>Appends a lightweight polyline through X, Y, bulge triples to model space.</summary>
    Private Shared Function AddArcPoly(ByVal Doc As Document, ByVal Closed As Boolean, ParamArray XYB As Double()) As ObjectId
        Dim Pln As New Polyline()
        For I As Integer = 0 To XYB.Length - 1 Step 3
            Pln.AddVertexAt(I \ 3, New Point2d(XYB(I), XYB(I + 1)), XYB(I + 2), 0, 0)
        Next
        Pln.Closed = Closed
        Return ParcelsTests.AddEnt(Doc, Pln)
    End Function

    ' ParWrtDes, curves after curves: a round parcel of two half circles, 1000,1000 to 1100,1000 and back (bulges 1), whose
    ' closing call is the curve before the first: both calls are compound tangent curves, none non-tangent. A closed outline
    ' 2000,2000 -> 2100,2000 (half circle, centre 2050,2000) -> 2100,2100 (half circle, centre 2100,2050) -> 2000,2100 -> back:
    ' the radii meet at 90 degrees at 2100,2000, so the second curve is non-tangent, not compound.
    <Fact>
    Public Sub WriteLegalDescriptionCurveAfterCurve()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Rnd As ObjectId = AddArcPoly(Doc, True, 1000, 1000, 1, 1100, 1000, 1)
        Dim Knk As ObjectId = AddArcPoly(Doc, True, 2000, 2000, 1, 2100, 2000, 1, 2100, 2100, 0, 2000, 2100, 0)
        Dim Txt As New List(Of String)
        For Each Pid As ObjectId In {Rnd, Knk}
            FormDriver.Drive(New ParLegWriter(), Sub(F As ParLegWriter)
                                                     HostIO.Feed(ParcelsTests.H(Pid), "")
                                                     F.SelPln.PerformClick()
                                                     Txt.Add(F.RtfBox.Text)
                                                 End Sub)
        Next
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(Txt(0), "compound tangent curve").Count)
        Assert.DoesNotContain("non-tangent", Txt(0))
        Assert.Contains("non-tangent curve", Txt(1))
        Assert.DoesNotContain("compound", Txt(1))
    End Sub

    ''' <summary>Adds linetype records (name, comments) and one line in each linetype to model space.</summary>
    Private Shared Sub AddLinetypeLines(ByVal Doc As Document, ByVal Y As Double, ParamArray NamCom As String())
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ltt As LinetypeTable = CType(T.GetObject(Doc.Database.LinetypeTableId, OpenMode.ForWrite), LinetypeTable)
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            For I As Integer = 0 To NamCom.Length - 1 Step 2
                If Not Ltt.Has(NamCom(I)) Then
                    Dim Rec As New LinetypeTableRecord() With {.Name = NamCom(I), .Comments = NamCom(I + 1)}
                    Ltt.Add(Rec)
                    T.AddNewlyCreatedDBObject(Rec, True)
                End If
                Dim Lin As New Line(New Point3d(0, Y + I, 0), New Point3d(50, Y + I, 0)) With {.Linetype = NamCom(I)}
                Spc.AppendEntity(Lin)
                T.AddNewlyCreatedDBObject(Lin, True)
            Next
            T.Commit()
        End Using
    End Sub

    ''' <summary>The legend table of model space: Name=Description, row by row below the title and headers.</summary>
    Private Shared Function LegendRows(ByVal Doc As Document) As List(Of String)
        Dim Rows As New List(Of String)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Tbl As Table = ParcelsTests.Ents(Of Table)(Doc).Single()
            Dim NamCol As Integer = -1, DesCol As Integer = -1
            For C As Integer = 0 To Tbl.Columns.Count - 1
                If Tbl.Columns(C).Name = "Name" Then NamCol = C
                If Tbl.Columns(C).Name = "Description" Then DesCol = C
            Next
            For R As Integer = 2 To Tbl.Rows.Count - 1
                Rows.Add(CStr(Tbl.Cells(R, NamCol).Value) & "=" & CStr(Tbl.Cells(R, DesCol).Value))
            Next
            T.Commit()
        End Using
        Return Rows
    End Function

    ' GenLtpLeg: lines drawn in FENCE and GAS; a new legend at 0,0 lists each linetype used and its comment, tagged LL1, with its sample blocks;
    ' the data rows start below the title and header rows, so the headers (row 1) stay.
    <Fact>
    Public Sub LinetypeLegendPlaced()
        Dim Doc As Document = TestHost.NewDrawing("0,0")
        AddLinetypeLines(Doc, 0, "FENCE", "Fence ---x---", "GAS", "Gas line")
        GenLegends.LtypeLegend()
        Dim Rows As List(Of String) = LegendRows(Doc)
        Assert.Contains("FENCE=Fence ---x---", Rows)
        Assert.Contains("GAS=Gas line", Rows)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Tbl As Table = ParcelsTests.Ents(Of Table)(Doc).Single()
            Assert.Equal("LL1", CStr(Tbl.GetXDataForApplication("DSCT_UPDATE").AsArray()(1).Value))
            Assert.Equal({"Example", "Name", "Description"}, {CStr(Tbl.Cells(1, 0).Value), CStr(Tbl.Cells(1, 1).Value), CStr(Tbl.Cells(1, 2).Value)})
            Dim Bt As BlockTable = CType(T.GetObject(Doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Assert.True(Bt.Has("ZLT-FENCE"))
            Assert.True(Bt.Has("ZLT-GAS"))
            T.Commit()
        End Using
    End Sub

    ' LL1 update: once the legend exists, a line in WATER is drawn; the command run again refreshes the same table with WATER, asking nothing.
    <Fact>
    Public Sub LinetypeLegendUpdated()
        Dim Doc As Document = TestHost.NewDrawing("0,0")
        AddLinetypeLines(Doc, 0, "FENCE", "Fence ---x---")
        GenLegends.LtypeLegend()
        Assert.DoesNotContain("WATER=Water main", LegendRows(Doc))
        AddLinetypeLines(Doc, 10, "WATER", "Water main")
        GenLegends.LtypeLegend()
        Assert.Contains("Updating Existing Linetype Table ... Done.", TestHost.Output.ToString())
        Dim Rows As List(Of String) = LegendRows(Doc)
        Assert.Contains("FENCE=Fence ---x---", Rows)
        Assert.Contains("WATER=Water main", Rows)
    End Sub

    ''' <summary>The data rows of the symbol table of model space (those with a count): Name=Count=Description.</summary>
    Private Shared Function SymbolRows(ByVal Doc As Document) As List(Of String)
        Dim Rows As New List(Of String)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Tbl As Table = ParcelsTests.Ents(Of Table)(Doc).Single()
            Dim Col As New Dictionary(Of String, Integer)
            For C As Integer = 0 To Tbl.Columns.Count - 1
                Col(Tbl.Columns(C).Name) = C
            Next
            For R As Integer = 1 To Tbl.Rows.Count - 1
                If Not IsNumeric(Tbl.Cells(R, Col("Count")).Value) Then Continue For
                Rows.Add(CStr(Tbl.Cells(R, Col("Name")).Value) & "=" & CStr(Tbl.Cells(R, Col("Count")).Value) & "=" & CStr(Tbl.Cells(R, Col("Description")).Value))
            Next
            T.Commit()
        End Using
        Return Rows
    End Function

    ''' <summary>Blocks TREE (comment "Oak tree", a circle, 3 inserts) and POLE ("Power pole", 1 insert) in model space.</summary>
    Private Shared Sub AddBlockInserts(ByVal Doc As Document)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = CType(T.GetObject(Doc.Database.BlockTableId, OpenMode.ForWrite), BlockTable)
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            For Each NamCom As String() In {New String() {"TREE", "Oak tree"}, New String() {"POLE", "Power pole"}}
                Dim Rec As New BlockTableRecord() With {.Name = NamCom(0), .Comments = NamCom(1)}
                Dim Bid As ObjectId = Bt.Add(Rec)
                T.AddNewlyCreatedDBObject(Rec, True)
                Dim Cir As New Circle(Point3d.Origin, Vector3d.ZAxis, 1)
                Rec.AppendEntity(Cir)
                T.AddNewlyCreatedDBObject(Cir, True)
                For I As Integer = 1 To If(NamCom(0) = "TREE", 3, 1)
                    Dim Ref As New BlockReference(New Point3d(I * 10, 0, 0), Bid)
                    Spc.AppendEntity(Ref)
                    T.AddNewlyCreatedDBObject(Ref, True)
                Next
            Next
            T.Commit()
        End Using
    End Sub

    ' GenSymLeg: blocks TREE (comment "Oak tree", 3 inserts) and POLE (1 insert) in model space; points off, Add at 0,0:
    ' one table tagged ST1 with a row per block: name, count, description.
    <Fact>
    Public Sub SymbolLegendPlaced()
        Dim Doc As Document = TestHost.NewDrawing()
        AddBlockInserts(Doc)
        Dim Old As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "GenSymLeg", "IncPnt", "Yes")
        HostIO.Feed("Points", "Add", "0,0")
        Try
            GenLegends.SymbolLegend()
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "GenSymLeg", "IncPnt", Old)
        End Try
        Assert.Equal({"POLE=1=Power pole", "TREE=3=Oak tree"}, SymbolRows(Doc).ToArray())
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal("ST1", CStr(ParcelsTests.Ents(Of Table)(Doc).Single().GetXDataForApplication("DSCT_UPDATE").AsArray()(1).Value))
            T.Commit()
        End Using
    End Sub

    ' Symbol legend rules: Edit of a block that does not exist says so; List with filter "T*" lists TREE and its description, not POLE;
    ' Enter ends the command; and with the table placed, Update recounts the inserts (a fourth TREE) in the same table.
    <Fact>
    Public Sub SymbolLegendOptions()
        Dim Doc As Document = TestHost.NewDrawing("Edit", "NOPE", "List", "T*", "")
        AddBlockInserts(Doc)
        GenLegends.SymbolLegend()
        Dim Out As String = TestHost.Output.ToString()
        Assert.Contains("DS> Block Name [NOPE] Not Found !!!", Out)
        Assert.Matches("TREE\s+Oak tree", Out)
        Assert.DoesNotContain("Power pole", Out)
        Assert.Empty(ParcelsTests.Ents(Of Table)(Doc))
        Dim Old As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "GenSymLeg", "IncPnt", "Yes")
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "GenSymLeg", "IncPnt", "No")
        Try
            HostIO.Feed("Add", "0,0")
            GenLegends.SymbolLegend()
            Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
                Dim Bt As BlockTable = CType(T.GetObject(Doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
                Dim Ref As New BlockReference(New Point3d(90, 0, 0), Bt("TREE"))
                Spc.AppendEntity(Ref)
                T.AddNewlyCreatedDBObject(Ref, True)
                T.Commit()
            End Using
            HostIO.Feed("Update", "")
            GenLegends.SymbolLegend()
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "GenSymLeg", "IncPnt", Old)
        End Try
        Assert.Contains("DS> Updating Existing Symbol Table ... Done.", TestHost.Output.ToString())
        Assert.Equal({"POLE=1=Power pole", "TREE=4=Oak tree"}, SymbolRows(Doc).ToArray())
    End Sub

    ' GenSymLeg List "*" then Save onto an existing legend.csv: blocks HYDRANT "Fire hydrant", BENCH "Park bench" and LAMP
    ' (no description) give both grid columns, sorted by name.
    <Fact>
    Public Sub SymbolLegendListSaves()
        Dim Doc As Document = TestHost.NewDrawing("List", "*", "Save")
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = CType(T.GetObject(Doc.Database.BlockTableId, OpenMode.ForWrite), BlockTable)
            For Each NamCom As String() In {New String() {"HYDRANT", "Fire hydrant"}, New String() {"BENCH", "Park bench"}, New String() {"LAMP", ""}}
                Dim Rec As New BlockTableRecord() With {.Name = NamCom(0), .Comments = NamCom(1)}
                Bt.Add(Rec)
                T.AddNewlyCreatedDBObject(Rec, True)
            Next
            T.Commit()
        End Using
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath(), "legend.csv")
        IO.File.WriteAllText(Fil, "old")
        FormDriver.AnswerNextFileDialog(Fil)
        Dim OutOpt As String = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "TblOut", "List")
        Try
            GenLegends.SymbolLegend()
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "TblOut", OutOpt)
        End Try
        Assert.Equal({"Name,Description", "BENCH,Park bench", "HYDRANT,Fire hydrant", "LAMP,"}, IO.File.ReadAllLines(Fil))
    End Sub

End Class
