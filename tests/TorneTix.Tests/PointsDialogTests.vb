Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn
Imports DotNetSupp
Imports System.Windows.Forms
Imports TorneTix

''' <summary>The dialogs of the Points area, opened as their commands open them and driven through their controls.</summary>
Public Class PointsDialogTests

    ''' <summary>Shows the dialog the way the command does (Application.ShowModalDialog) with the handler run once it is up, then disposes it.</summary>
    Private Shared Sub Drive(Of T As Form)(ByVal Dlg As T, ByVal Handler As Action(Of T))
        ' The handler is queued before ShowModalDialog because that call blocks until the dialog
        ' closes, so a handler registered afterwards would never drive the open form. The lambda
        ' casts the plain Form it is given back to T, which lets each test's handler reach the
        ' dialog's typed fields directly.
        FormDriver.OnNextDialog(Sub(F As Form) Handler(CType(F, T)))
        ' Using disposes the dialog once ShowModalDialog returns. That happens however the handler
        ' closed it, by Accept, Cancel or Close, and also when an exception escapes from the
        ' handler.
        Using Dlg
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dlg)
        End Using
    End Sub

    ''' <summary>The drawing's COGO points, by number.</summary>
    Private Shared Function Cogos(ByVal Doc As Document) As List(Of CogoPoint)
        ' Every point is opened for read inside one transaction, and the list is sorted by
        ' PointNumber afterwards. Tests can therefore index the result by position whatever order
        ' the collection yields its ids in.
        Dim Lst As New List(Of CogoPoint)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            For Each Oid As ObjectId In CivilApplication.ActiveDocument.CogoPoints
                Lst.Add(CType(T.GetObject(Oid, OpenMode.ForRead), CogoPoint))
            Next
            T.Commit()
        End Using
        ' Because of this sort, points created as 1, 2, 3 always come back as 1, 2, 3.
        ' ClusterToNewPoint relies on it to find the new point 4 at index 3.
        Return Lst.OrderBy(Function(P) P.PointNumber).ToList()
    End Function

    ''' <summary>Adds COGO points (x, y, z, description).</summary>
    Private Shared Function AddCogos(ByVal Doc As Document, ParamArray Pts As Object()()) As List(Of ObjectId)
        ' Each row is x, y, z, description. The x becomes the easting and the y the northing,
        ' which is why XY later prints the row {10, 5, 2, "B"} as "10,5,2". CDbl accepts the
        ' Integer and Double literals that the tests mix freely. Point numbers are left to the
        ' drawing; the tests count on them running 1, 2, 3 in row order.
        Dim Ids As New List(Of ObjectId)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            For Each P As Object() In Pts
                Ids.Add(CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(CDbl(P(0)), CDbl(P(1)), CDbl(P(2))), CStr(P(3)), False))
            Next
            ' The commit keeps the new points. Disposing the transaction without it would roll
            ' them back, and the dialogs opened later would find none.
            T.Commit()
        End Using
        Return Ids
    End Function

    ''' <summary>Appends entities to model space.</summary>
    Private Shared Function AddEnts(ByVal Doc As Document, ParamArray Ents As Entity()) As List(Of ObjectId)
        ' Model space is opened for write once. Each entity is appended and then registered with
        ' AddNewlyCreatedDBObject, the pair a new database object needs so that it is kept on
        ' commit. Ids come back in argument order, so ConvertTextAtNodes can reach the text
        ' through the second id.
        Dim Ids As New List(Of ObjectId)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            For Each E As Entity In Ents
                Ids.Add(Ms.AppendEntity(E)) : T.AddNewlyCreatedDBObject(E, True)
            Next
            T.Commit()
        End Using
        Return Ids
    End Function

    ''' <summary>A control of the form by name (for those the designer keeps private).</summary>
    Private Shared Function Ctl(Of T As Control)(ByVal Frm As Form, ByVal Name As String) As T
        ' Controls.Find with searchAllChildren True also searches nested panels and tab pages.
        ' Single throws when the name is missing or matches more than one control, so a renamed
        ' control fails the test loudly instead of yielding Nothing. The CType throws when the
        ' control is not a T.
        Return CType(Frm.Controls.Find(Name, True).Single(), T)
    End Function

    Private Shared Function XY(ByVal Pts As List(Of CogoPoint)) As String()
        ' Each point becomes "easting,northing,elevation" with at most three decimals and no
        ' trailing zeros. For example, 0.25 prints as "0.25", 10.0 as "10", and 5070.71068 as
        ' "5070.711", so a stored value finer than three decimals has to be checked separately.
        Return Pts.Select(Function(P) String.Format("{0:0.###},{1:0.###},{2:0.###}", P.Easting, P.Northing, P.Elevation)).ToArray()
    End Function

    ' PntAddSng: number 25 at N 100 E 200 Z 10 described MH is placed; the number then moves on to 26 and the cleared fields stay empty.
    <Fact>
    Public Sub AddSinglePoint()
        ' Every test in this class starts from a fresh drawing made by TestHost.NewDrawing. The
        ' strings some tests pass to it are the answers used by the selection and point prompts
        ' that their buttons raise.
        Dim Doc As Document = TestHost.NewDrawing()
        ' NxtNor starts as "x" rather than empty, so the final check that it is "" passes only if
        ' the handler ran and read back a field the dialog had cleared. NxtNum starts empty and
        ' must become "26".
        Dim NxtNum As String = "", NxtNor As String = "x"
        Drive(New PntAddDialog(), Sub(F)
                                      F.PntNum.Text = "25"
                                      F.PntNor.Text = "100" : F.PntEas.Text = "200"
                                      F.PntElv.Text = "10" : F.PntDes.Text = "MH"
                                      ' Process is clicked instead of an accept button. The
                                      ' handler then reads the number and northing fields right
                                      ' after the click, which shows what the dialog offers for
                                      ' the next point.
                                      F.Process.PerformClick()
                                      NxtNum = F.PntNum.Text : NxtNor = F.PntNor.Text
                                  End Sub)
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        ' Northing 100 and easting 200 were typed, and XY prints the easting first, so the single
        ' point reads "200,100,10".
        Assert.Equal({"200,100,10"}, XY(Pts))
        Assert.Equal(25UI, Pts(0).PointNumber)
        Assert.Equal("MH", Pts(0).RawDescription)
        Assert.Equal("26", NxtNum)
        Assert.Equal("", NxtNor)
    End Sub

    ' PntAddGrd: northings 0 to 10 every 5 and eastings 0 to 10 every 10 at elevation 7 give six points.
    <Fact>
    Public Sub AddGridPoints()
        Dim Doc As Document = TestHost.NewDrawing()
        Drive(New PntAddGrid(), Sub(F)
                                    ' Northing limits 0 to 10 with interval 5 give rows 0, 5 and
                                    ' 10. Easting limits 0 to 10 with interval 10 give columns 0
                                    ' and 10, so the grid should hold 3 × 2 = 6 points.
                                    F.LowNor.Text = "0" : F.HghNor.Text = "10" : F.IntVer.Text = "5"
                                    F.LowEas.Text = "0" : F.HghEas.Text = "10" : F.IntHor.Text = "10"
                                    F.PntElv.Text = "7" : F.PntDes.Text = "G"
                                    F.Accept.PerformClick()
                                End Sub)
        ' The strings are sorted ordinally, so "0,10,7" comes before "0,5,7" because '1' precedes
        ' '5'. The expected array is written in that sorted order, not in grid order.
        Assert.Equal({"0,0,7", "0,10,7", "0,5,7", "10,0,7", "10,10,7", "10,5,7"}, XY(Cogos(Doc)).OrderBy(Function(S) S).ToArray())
    End Sub

    ' PntAddGrd: a blank corner is refused with a message and nothing is made.
    <Fact>
    Public Sub AddGridNeedsCorners()
        Dim Doc As Document = TestHost.NewDrawing()
        Drive(New PntAddGrid(), Sub(F)
                                    ' Only the low northing is blanked while the high one is
                                    ' filled. This shows that one missing corner is enough to
                                    ' refuse, and the empty COGO list shows that no point was
                                    ' built first.
                                    F.LowNor.Text = "" : F.HghNor.Text = "10"
                                    F.Accept.PerformClick()
                                End Sub)
        Assert.Empty(Cogos(Doc))
        Assert.Contains("One or more fields are blank", TestHost.Output.ToString())
    End Sub

    ' PntAddObj: two crossing lines picked (ALL), end points and intersections, first number 1, description "MH 5+" with 6 excluded,
    ' elevation 12: the four ends and the crossing 5,0 (found twice, kept once) become points 1..5 described MH 5, MH 7, MH 8, MH 9, MH 10.
    <Fact>
    Public Sub AddPointsFromObjects()
        ' The queued answer "ALL" serves the selection that ObjSel starts, so both lines are
        ' picked and the result text reads "(2) Objects Selected".
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        ' The first line runs along X from 0,0 to 10,0 and the second along Y from 5,-5 to 5,5.
        ' They cross at 5,0, which is an end of neither line, so that point can only come from the
        ' intersection option. It is found once from each line and must be kept once.
        AddEnts(Doc, New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)), New Line(New Point3d(5, -5, 0), New Point3d(5, 5, 0)))
        Dim SelTxt As String = ""
        Try
            Drive(New PntAddObjects(), Sub(F)
                                           F.ObjSel.PerformClick()
                                           SelTxt = F.ObjRes.Text
                                           ' These controls are private to the designer and so are
                                           ' reached by name through Ctl. PrcEnd picks end points
                                           ' among the processing choices, and PtsInt adds
                                           ' intersections.
                                           Ctl(Of CheckBox)(F, "PtsAlo").Checked = True
                                           Ctl(Of RadioButton)(F, "PrcEnd").Checked = True
                                           Ctl(Of CheckBox)(F, "PtsInt").Checked = True
                                           F.BegNum.Text = "1" : F.IntNum.Text = "1"
                                           ' The description "MH 5+" numbers upward from 5, and
                                           ' the exclusion "6" skips 6. The five points therefore
                                           ' get MH 5, MH 7, MH 8, MH 9 and MH 10 in creation
                                           ' order.
                                           F.PntDes.Text = "MH 5+" : F.DesExc.Text = "6"
                                           F.PntElv.Text = "12"
                                           F.Accept.PerformClick()
                                       End Sub)
            Assert.Equal("(2) Objects Selected", SelTxt)
            Dim Pts As List(Of CogoPoint) = Cogos(Doc)
            ' Cogos sorts by number, so this also fixes the creation order. The four line ends
            ' come first, the first line's and then the second's, as points 1 to 4. The crossing
            ' comes last, as point 5.
            Assert.Equal({"0,0,12", "10,0,12", "5,-5,12", "5,5,12", "5,0,12"}, XY(Pts))
            Assert.Equal({1UI, 2UI, 3UI, 4UI, 5UI}, Pts.Select(Function(P) P.PointNumber).ToArray())
            Assert.Equal({"MH 5", "MH 7", "MH 8", "MH 9", "MH 10"}, Pts.Select(Function(P) P.RawDescription).ToArray())
        Finally
            ' The finally block writes a fixed value for each PntAddObj setting in the dictionary,
            ' including those the handler changed. A later test opening this dialog then starts
            ' from the same settings, even when an assertion here failed.
            For Each Kv As KeyValuePair(Of String, Object) In New Dictionary(Of String, Object) From {{"PtsAlo", True}, {"PrcVtx", True}, {"PrcEnd", False}, {"PrcGeo", False}, {"PrcInt", False}, {"PtsInt", False},
                                                                                                   {"PntDes", ""}, {"DesExc", ""}, {"IntDis", "10.0"}, {"DisDis", "1.0"}, {"IntNum", "1"}}
                GenRegistry.RegPutValue("C3DTools", "PntAddObj", Kv.Key, Kv.Value)
            Next
        End Try
    End Sub

    ' PntAddRad: about the hub 0,0 at 10, azimuths 0 to 90 every 90 give points due north and due east at elevation 5.
    <Fact>
    Public Sub AddRadialPoints()
        ' The queued "0,0" is the answer taken when HubPik asks for the hub point.
        Dim Doc As Document = TestHost.NewDrawing("0,0")
        Try
            Drive(New PntAddRadial(), Sub(F)
                                          F.HubPik.PerformClick()
                                          ' With a distance of 10 and azimuths 0 to 90 every 90,
                                          ' there are exactly two shots. Azimuth 0 gives E 10·sin
                                          ' 0 = 0 and N 10·cos 0 = 10, and azimuth 90 gives E 10
                                          ' and N 0. Both take elevation 5 through the
                                          ' fixed-elevation option.
                                          F.HorDis.Text = "10" : F.BegAzi.Text = "0" : F.EndAzi.Text = "90" : F.IncAng.Text = "90"
                                          F.OptFix.Checked = True : F.PntElv.Text = "5"
                                          F.Accept.PerformClick()
                                      End Sub)
            ' After the ordinal sort, "0,10,5" (due north) precedes "10,0,5" (due east).
            Assert.Equal({"0,10,5", "10,0,5"}, XY(Cogos(Doc)).OrderBy(Function(S) S).ToArray())
        Finally
            ' IncAng and HorDis are written back to 2.0 and 10.0 because the handler typed 90 and
            ' 10 into them.
            GenRegistry.RegPutValue("C3DTools", "PntAddRad", "IncAng", "2.0")
            GenRegistry.RegPutValue("C3DTools", "PntAddRad", "HorDis", "10.0")
        End Try
    End Sub

    ' PntAddRad: without a hub point nothing is made and the user is told.
    <Fact>
    Public Sub AddRadialNeedsHub()
        Dim Doc As Document = TestHost.NewDrawing()
        Try
            ' The handler only clicks Accept, so the hub was never picked.
            Drive(New PntAddRadial(), Sub(F) F.Accept.PerformClick())
            Assert.Empty(Cogos(Doc))
            ' The refusal is read from TestHost.Output, the text captured from the command line
            ' during the test.
            Assert.Contains("Hub Point Not Defined", TestHost.Output.ToString())
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntAddRad", "IncAng", "2.0")
            GenRegistry.RegPutValue("C3DTools", "PntAddRad", "HorDis", "10.0")
        End Try
    End Sub

    ''' <summary>A point file in the temporary folder with the given lines.</summary>
    Private Shared Function TmpFile(ByVal Name As String, ParamArray Lines As String()) As String
        ' Files are named "pts-" plus the given name in the temporary folder. WriteAllLines
        ' overwrites any earlier file, so every run starts from the lines given here. A call with
        ' no lines leaves an empty file, which ComparePointFilesNeedsPoints relies on.
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts-" & Name)
        IO.File.WriteAllLines(Fil, Lines)
        Return Fil
    End Function

    ' PntFilCmb: two .auf files added through the file dialog combine in order; the later file's point 2 wins.
    <Fact>
    Public Sub CombinePointFiles()
        TestHost.NewDrawing()
        Dim FilA As String = TmpFile("cmb-a.auf", "1,10,20,5,A", "2,11,21,6,B")
        Dim FilB As String = TmpFile("cmb-b.auf", "2,12,22,7,BB", "3,13,23,8,C")
        Dim OutFil As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts-cmb-out.auf")
        ' Output left by an earlier run is deleted first, so the check can only read what this run
        ' wrote.
        If IO.File.Exists(OutFil) Then IO.File.Delete(OutFil)
        Drive(New PntFileCombine(), Sub(F)
                                        ' Both names are queued before PrcAdd is clicked because
                                        ' the click opens the file dialog that takes them. A is
                                        ' listed before B, and that order decides which point 2
                                        ' wins.
                                        FormDriver.AnswerNextFileDialog(FilA, FilB)
                                        F.PrcAdd.PerformClick()
                                        F.OutFil.Text = OutFil
                                        F.Accept.PerformClick()
                                    End Sub)
        ' A's point 1 stays, B's point 2 (12,22,7,BB) replaces A's point 2 (11,21,6,B), and B's
        ' point 3 is added. The result is three lines in number order.
        Assert.Equal({"1,10,20,5,A", "2,12,22,7,BB", "3,13,23,8,C"}, IO.File.ReadAllLines(OutFil))
    End Sub

    ' PntFilCmp: against the primary file, point 2 has moved, point 1 is missing and point 3 was added.
    <Fact>
    Public Sub ComparePointFiles()
        TestHost.NewDrawing()
        Dim Pri As String = TmpFile("cmp-a.auf", "1,10,20,5,A", "2,11,21,6,B")
        Dim Sec As String = TmpFile("cmp-b.auf", "2,14,25,6,B", "3,13,23,8,C")
        Dim Sta As String = "", Rows As New List(Of String)
        Drive(New PntFileCompare(), Sub(F)
                                        F.PriFil.Text = Pri : F.SecFil.Text = Sec
                                        F.GenRep.PerformClick()
                                        Sta = F.StaLbl.Text
                                        For Each R As DataGridViewRow In F.WrkGrd.Rows
                                            ' Each real row is recorded as "number:status:column
                                            ' 5". For point 2 the northing goes from 11 to 14 and
                                            ' the easting from 21 to 25, so the shift is sqrt(3² +
                                            ' 4²) = 5, shown as "5.000". Missing and added points
                                            ' leave column 5 empty.
                                            If Not R.IsNewRow Then Rows.Add(CStr(R.Cells(0).Value) & ":" & CStr(R.Cells(1).Value) & ":" & CStr(R.Cells(5).Value))
                                        Next
                                    End Sub)
        ' The counts follow from the files. Point 2 is in both files but at another place, so it
        ' is moved. Point 1 is only in the primary, so it is missing. Point 3 is only in the
        ' secondary, so it is added. No point matches.
        Assert.Equal("Matching: 0  Moved: 1  Missing: 1  Added: 1", Sta)
        Assert.Equal({"1:Missing:", "2:Moved:5.000", "3:Added:"}, Rows.OrderBy(Function(R) R).ToArray())
    End Sub

    ' PntFilCmp: a primary file that gives no points stops the comparison and says so.
    <Fact>
    Public Sub ComparePointFilesNeedsPoints()
        TestHost.NewDrawing()
        ' TmpFile with no lines makes an empty file. The same path is given as primary and
        ' secondary, so the emptiness of the primary is what stops the comparison.
        Dim Pri As String = TmpFile("cmp-empty.auf")
        Dim Sta As String = ""
        Drive(New PntFileCompare(), Sub(F)
                                        F.PriFil.Text = Pri : F.SecFil.Text = Pri
                                        F.GenRep.PerformClick()
                                        Sta = F.StaLbl.Text
                                    End Sub)
        ' The status puts the file path in brackets, so the expected text is built from Pri.
        Assert.Equal("No Points Read [" & Pri & "]", Sta)
    End Sub

    ' PntFilCnv: an .auf file read and written again as .csv keeps number, northing, easting, elevation and description.
    <Fact>
    Public Sub ConvertPointFile()
        TestHost.NewDrawing()
        Dim Inp As String = TmpFile("cnv-in.auf", "7,100,200,10,MH", "8,110,210,11,CB")
        Dim OutFil As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts-cnv-out.csv")
        If IO.File.Exists(OutFil) Then IO.File.Delete(OutFil)
        Dim Shown As Integer
        Drive(New PntFileConvert(), Sub(F)
                                        F.InpFil.Text = Inp
                                        ' The grid is counted as soon as the input path is set,
                                        ' leaving out the new-row placeholder. The file's two
                                        ' lines must show as two rows.
                                        Shown = F.PntGrd.Rows.Cast(Of DataGridViewRow).Count(Function(R) Not R.IsNewRow)
                                        F.OutFil.Text = OutFil
                                        F.Accept.PerformClick()
                                    End Sub)
        Assert.Equal(2, Shown)
        ' The .csv must hold the same fields in the same order as the .auf input, line for line.
        Assert.Equal({"7,100,200,10,MH", "8,110,210,11,CB"}, IO.File.ReadAllLines(OutFil))
        ' The summary line counts the written points, (2), and names the output path.
        Assert.Contains("DS> Total of (2) Points Written to [" & OutFil & "]", TestHost.Output.ToString())
    End Sub

    ' PntFilTxt: the order P,E,N,Z,D read from the sample shows the sample's second column as easting, and is kept on Accept.
    <Fact>
    Public Sub TextFileColumnOrder()
        TestHost.NewDrawing()
        ' The current column order is saved first and restored in finally. Accept stores a new
        ' order in the shared MapDefault.PntTxtFmt, which other tests read.
        Dim Old As String = MapDefault.PntTxtFmt
        ' In the sample line "1,200,100,5,X", the order P,E,N,Z,D makes 200 the easting and 100
        ' the northing. An order with N before E would swap them, so the final checks show which
        ' order was applied.
        Dim Sample As String = TmpFile("txt-sample.csv", "1,200,100,5,X")
        Dim Enabled As Boolean
        Try
            Drive(New PntFileText(), Sub(F)
                                         F.InpFil.Text = Sample
                                         F.TxtFmt.Text = "P,E,N,Z,D"
                                         Enabled = F.Accept.Enabled
                                         F.Accept.PerformClick()
                                     End Sub)
            ' Enabled was read after a valid order was typed, so Accept must have been on when it
            ' was clicked.
            Assert.True(Enabled)
            Assert.Equal("P,E,N,Z,D", MapDefault.PntTxtFmt)
            ' The sample is read again after Accept stored the order, and its first point must
            ' show easting 200 and northing 100.
            Dim Pts As List(Of SurveyPoint) = PntFileRead(Sample)
            Assert.Equal(200.0, Pts(0).Easting)
            Assert.Equal(100.0, Pts(0).Northing)
        Finally
            MapDefault.PntTxtFmt = Old
        End Try
    End Sub

    ' PntFilTxt: a column order without an easting is refused (Accept off), and closing without Accept keeps the old order.
    <Fact>
    Public Sub TextFileColumnOrderRules()
        TestHost.NewDrawing()
        Dim Old As String = MapDefault.PntTxtFmt
        Dim Enabled As Boolean = True
        Try
            ' ColumnOrder returns "" for an order with no E and for one that names N twice. A
            ' valid order written in lower case and separated by spaces comes back in upper case
            ' and separated by commas, so "n e z p" gives "N,E,Z,P".
            Assert.Equal("", PntFileText.ColumnOrder("P,N,Z,D"))
            Assert.Equal("", PntFileText.ColumnOrder("P,N,N,E,Z"))
            Assert.Equal("N,E,Z,P", PntFileText.ColumnOrder("n e z p"))
            Drive(New PntFileText(), Sub(F)
                                         ' A valid order is typed first so that Accept is on. The
                                         ' order without an easting comes second, so the captured
                                         ' Enabled shows Accept being turned off by that value.
                                         F.TxtFmt.Text = "E,N,Z,D,P"
                                         F.TxtFmt.Text = "P,N,Z,D"
                                         Enabled = F.Accept.Enabled
                                         ' Cancel closes the dialog, and the stored order must
                                         ' still equal the one saved before the test.
                                         F.Cancel.PerformClick()
                                     End Sub)
            Assert.False(Enabled)
            Assert.Equal(Old, MapDefault.PntTxtFmt)
        Finally
            MapDefault.PntTxtFmt = Old
        End Try
    End Sub

    ' PntFilVue: an .auf file is listed with its count and the ranges of northing, easting and elevation.
    <Fact>
    Public Sub ViewPointFile()
        TestHost.NewDrawing()
        Dim Inp As String = TmpFile("vue.auf", "7,100,200,10,MH", "8,110,210,11,CB")
        Dim Sta As String = ""
        Drive(New PntFileView(), Sub(F)
                                     F.InpFil.Text = Inp
                                     Sta = F.StaLbl.Text
                                 End Sub)
        ' The ranges come from the two lines: northings 100 and 110, eastings 200 and 210, and
        ' elevations 10 and 11, each shown with three decimals.
        Assert.Equal("Points: 2  Northing: 100.000 - 110.000  Easting: 200.000 - 210.000  Elevation: 10.000 - 11.000", Sta)
    End Sub

    ' PntEdtTrn: translated by reference point 1 (0,0,0) onto target point 2 (10,5,2), every point moves by 10,5 and rises 2. The
    ' dialog opens 533 high, its rows at their designed heights (Parameters 269, Results 209, buttons 31, each +6 margin, +6 padding).
    <Fact>
    Public Sub TransformTranslate()
        Dim Doc As Document = TestHost.NewDrawing()
        ' Points 1, 2 and 3 are A at 0,0,0, B at 10,5,2 and C at 3,4,1.
        AddCogos(Doc, {0, 0, 0, "A"}, {10, 5, 2, "B"}, {3, 4, 1, "C"})
        Dim Hgt As Integer = 0
        Try
            Drive(New PntEditTransform(), Sub(F)
                                              ' The height is read as soon as the dialog shows,
                                              ' before any option changes. The rows add up to 269
                                              ' + 209 + 31 = 509. A margin of 6 for each of the
                                              ' three rows gives 527, and padding of 6 gives 533.
                                              Hgt = F.ClientSize.Height
                                              F.TrnOpt.Checked = True
                                              F.TrnRef.Text = "1" : F.TrnTar.Text = "2"
                                              F.TrnPrc.PerformClick()
                                              F.Accept.PerformClick()
                                          End Sub)
            ' Reference point 1 at 0,0,0 onto target point 2 at 10,5,2 gives a shift of 10,5,2 for
            ' every point. So 0,0,0 goes to 10,5,2, 10,5,2 goes to 20,10,4, and 3,4,1 goes to
            ' 13,9,3.
            Assert.Equal({"10,5,2", "20,10,4", "13,9,3"}, XY(Cogos(Doc)))
            Assert.Equal(533, Hgt)
        Finally
            ' MatOpt and TrnOpt are written back so the dialog opens with Match chosen again,
            ' since this handler switched to Translate.
            GenRegistry.RegPutValue("C3DTools", "PntTrnFrm", "MatOpt", True)
            GenRegistry.RegPutValue("C3DTools", "PntTrnFrm", "TrnOpt", False)
        End Try
    End Sub

    ' PntEdtTrn: scaled by 2 about point 1 at 1,1,0, the point at 3,2 goes to 5,3 (elevations kept).
    <Fact>
    Public Sub TransformScale()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {1, 1, 0, "A"}, {3, 2, 4, "B"})
        Try
            Drive(New PntEditTransform(), Sub(F)
                                              F.SclOpt.Checked = True
                                              ' Scaling by 2 about point 1 at 1,1: point 2 at 3,2
                                              ' is 2,1 away, which doubles to 4,2 and lands at
                                              ' 5,3. Point 1 is the centre and stays put.
                                              ' Elevations 0 and 4 are unchanged.
                                              F.SclPnt.Text = "1" : F.SclFac.Text = "2"
                                              F.SclPrc.PerformClick()
                                              F.Accept.PerformClick()
                                          End Sub)
            Assert.Equal({"1,1,0", "5,3,4"}, XY(Cogos(Doc)))
        Finally
            ' SclOpt is cleared and MatOpt set again, undoing the handler's choice of Scale.
            GenRegistry.RegPutValue("C3DTools", "PntTrnFrm", "MatOpt", True)
            GenRegistry.RegPutValue("C3DTools", "PntTrnFrm", "SclOpt", False)
        End Try
    End Sub

    ' PntEdtTrn: Match 1 (0,0), 2 (-10,0) onto 3 (0,5), 4 (0,-5): azimuth 270 to 180 is a clockwise turn of 270, scale 10/10, so
    ' each point's azimuth from 1 gains 270 about 3: 2 goes to 4 (0,-5), 3 (az 0, 5) to -5,5, 4 (az 180, 5) to 5,5, 5 (0,10) to -10,5.
    <Fact>
    Public Sub TransformMatch()
        Dim Doc As Document = TestHost.NewDrawing()
        ' The five points take numbers 1 to 5 in this order. These are the numbers typed into the
        ' source and target fields.
        AddCogos(Doc, {0, 0, 0, "A"}, {-10, 0, 0, "B"}, {0, 5, 0, "C"}, {0, -5, 0, "D"}, {0, 10, 0, "E"})
        Drive(New PntEditTransform(), Sub(F)
                                          F.MatOpt.Checked = True
                                          F.SrcPri.Text = "1" : F.SrcSec.Text = "2" : F.TarPri.Text = "3" : F.TarSec.Text = "4"
                                          F.MatPrc.PerformClick()
                                          F.Accept.PerformClick()
                                      End Sub)
        Assert.Equal({"0,5,0", "0,-5,0", "-5,5,0", "5,5,0", "-10,5,0"}, XY(Cogos(Doc)))
    End Sub

    ' PntEdtTrn: with no points in the drawing the dialog says so and closes.
    <Fact>
    Public Sub TransformNeedsPoints()
        TestHost.NewDrawing()
        ' No point was added, so Accept meets a drawing with no COGO points at all.
        Drive(New PntEditTransform(), Sub(F) F.Accept.PerformClick())
        Assert.Contains("No Points Found", TestHost.Output.ToString())
    End Sub

    ' PntEdtTrn: translated with _All Points, then the empty group G is chosen: Accept says Nothing to Process and moves no point.
    <Fact>
    Public Sub TransformGroupChangedBeforeAccept()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {0, 0, 0, "A"}, {10, 5, 2, "B"})
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            ' GroupAdd creates G with no members, and the transaction is committed on the same
            ' line.
            Points.GroupAdd("G") : T.Commit()
        End Using
        Try
            Drive(New PntEditTransform(), Sub(F)
                                              F.GrpLst.SelectedItem = "_All Points"
                                              F.TrnOpt.Checked = True
                                              F.TrnRef.Text = "1" : F.TrnTar.Text = "2"
                                              F.TrnPrc.PerformClick()
                                              ' The group is changed after TrnPrc has worked out
                                              ' the shift. The empty G is current when Accept is
                                              ' clicked, so "Nothing to Process" shows that Accept
                                              ' worked on the group chosen at that moment.
                                              F.GrpLst.SelectedItem = "G"
                                              F.Accept.PerformClick()
                                              ' Cancel follows Accept so that the modal dialog
                                              ' closes even though Accept found nothing to do.
                                              F.Cancel.PerformClick()
                                          End Sub)
            Assert.Contains("Nothing to Process", TestHost.Output.ToString())
            Assert.Equal({"0,0,0", "10,5,2"}, XY(Cogos(Doc)))
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntTrnFrm", "MatOpt", True)
            GenRegistry.RegPutValue("C3DTools", "PntTrnFrm", "TrnOpt", False)
        End Try
    End Sub

    ' PntCogBlk: with group _All Points chosen but no block, OK says Block Not Found and inserts nothing; the dialog stays open.
    <Fact>
    Public Sub CogoBlockWithoutBlock()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {1, 2, 3, "A"})
        Drive(New PntCogoBlock(), Sub(F)
                                      ' Only the group is chosen; BlkNam is never touched, so no
                                      ' block is named when OK is clicked.
                                      F.GrpLst.Text = "_All Points"
                                      F.Accept.PerformClick()
                                      ' Cancel is needed because OK leaves the dialog open after
                                      ' reporting the missing block.
                                      F.Cancel.PerformClick()
                                  End Sub)
        Assert.Contains("Block Not Found", TestHost.Output.ToString())
        ' FiguresTests.AllOf(Of BlockReference) must find no insert anywhere in the drawing.
        Assert.Empty(FiguresTests.AllOf(Of BlockReference)(Doc))
    End Sub

    ' PntEdtClu: points 1 and 2 lie 0.5 apart (radius 1): by default a new point 4 is made at their average 0.25,0,2.
    <Fact>
    Public Sub ClusterToNewPoint()
        Dim Doc As Document = TestHost.NewDrawing()
        ' Points 1 and 2, both described A, lie 0.5 apart, inside radius 1. Point 3 at 10,10 is
        ' far from both and forms no cluster.
        AddCogos(Doc, {0, 0, 1, "A"}, {0.5, 0, 3, "A"}, {10, 10, 0, "B"})
        Drive(New PntEditClusters(), Sub(F)
                                         F.FndRad.Text = "1"
                                         F.Accept.PerformClick()
                                     End Sub)
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({1UI, 2UI, 3UI, 4UI}, Pts.Select(Function(P) P.PointNumber).ToArray())
        ' The new point sits at the averages: easting (0 + 0.5) / 2 = 0.25, northing 0, and
        ' elevation (1 + 3) / 2 = 2. Being last by number, it is at index 3 once Cogos has sorted
        ' the list.
        Assert.Equal("0.25,0,2", XY(Pts)(3))
        Assert.Equal("A", Pts(3).RawDescription)
    End Sub

    ' PntEdtClu: keeping the lowest number, point 1 moves to the average and point 2 is erased; point 3 (alone) stays.
    <Fact>
    Public Sub ClusterKeepLowest()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {0, 0, 1, "A"}, {0.5, 0, 3, "A"}, {10, 10, 0, "B"})
        Drive(New PntEditClusters(), Sub(F)
                                         F.PntLow.Checked = True
                                         Dim DesMat As CheckBox = Ctl(Of CheckBox)(F, "DesMat")
                                         ' Toggling DesMat twice leaves its state as it was while
                                         ' raising CheckedChanged twice. Whatever the dialog does
                                         ' on that event therefore runs with the setting unchanged
                                         ' before Accept.
                                         DesMat.Checked = Not DesMat.Checked
                                         DesMat.Checked = Not DesMat.Checked
                                         F.Accept.PerformClick()
                                     End Sub)
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        ' Point 2 is erased and point 1 holds the cluster average of 0.25,0,2. Point 3 keeps
        ' 10,10,0.
        Assert.Equal({1UI, 3UI}, Pts.Select(Function(P) P.PointNumber).ToArray())
        Assert.Equal({"0.25,0,2", "10,10,0"}, XY(Pts))
    End Sub

    ' PntEdtClu: with descriptions made to match, the points A and B 0.5 apart are no cluster.
    <Fact>
    Public Sub ClusterDescriptionsMustMatch()
        Dim Doc As Document = TestHost.NewDrawing()
        ' The positions match the cluster tests, so distance alone would make a cluster; only the
        ' descriptions A and B differ.
        AddCogos(Doc, {0, 0, 1, "A"}, {0.5, 0, 3, "B"})
        ' Rows starts at -1, so a count of 0 proves the grid was read after DesMat was checked.
        Dim Rows As Integer = -1
        Drive(New PntEditClusters(), Sub(F)
                                         Ctl(Of CheckBox)(F, "DesMat").Checked = True
                                         Rows = F.WrkGrd.Rows.Cast(Of DataGridViewRow).Count(Function(R) Not R.IsNewRow)
                                     End Sub)
        Assert.Equal(0, Rows)
    End Sub

    ' PntEdtClu: after _All Points fills the grid with the cluster of points 1 and 2, choosing the group EMPTY (no points) empties it.
    <Fact>
    Public Sub ClusterEmptyGroupClearsGrid()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {0, 0, 1, "A"}, {0.5, 0, 3, "A"})
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            ' EMPTY is added through the Civil point-group collection and is given no members.
            CivilApplication.ActiveDocument.PointGroups.Add("EMPTY")
            T.Commit()
        End Using
        Dim Rows As New List(Of Integer)
        Drive(New PntEditClusters(), Sub(F)
                                         F.FndRad.Text = "1"
                                         ' Each group is chosen by its text, and the rows are
                                         ' counted straight after, so Rows(0) belongs to _All
                                         ' Points and Rows(1) to EMPTY.
                                         For Each GrpNam As String In {"_All Points", "EMPTY"}
                                             F.GrpLst.Text = GrpNam
                                             Rows.Add(F.WrkGrd.Rows.Cast(Of DataGridViewRow).Count(Function(R) Not R.IsNewRow))
                                         Next
                                         F.Cancel.PerformClick()
                                     End Sub)
        ' Only a positive count is required for _All Points, since the test does not fix how many
        ' rows one cluster fills.
        Assert.True(Rows(0) > 0)
        Assert.Equal(0, Rows(1))
    End Sub

    ' PntCnvBlk: an insert at 5,6 with attributes PNT 17, ELEV 12.5 and DESC MH becomes point 17 at 5,6,12.5 described MH; the insert is erased.
    <Fact>
    Public Sub ConvertBlocksToPoints()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        Dim RefId As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = CType(T.GetObject(Doc.Database.BlockTableId, OpenMode.ForWrite), BlockTable)
            ' Definition SP holds no attribute definitions. The three attributes are appended to
            ' the insert itself, so the insert alone carries PNT=17, ELEV=12.5 and DESC=MH.
            Dim Def As New BlockTableRecord() With {.Name = "SP"}
            Dim DefId As ObjectId = Bt.Add(Def) : T.AddNewlyCreatedDBObject(Def, True)
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Ref As New BlockReference(New Point3d(5, 6, 0), DefId)
            RefId = Ms.AppendEntity(Ref) : T.AddNewlyCreatedDBObject(Ref, True)
            For Each Att As String() In {({"PNT", "17"}), ({"ELEV", "12.5"}), ({"DESC", "MH"})}
                ' Each AttributeReference is built from position, text and tag, so Att(1) is the
                ' value and Att(0) the tag name.
                Dim Ar As New AttributeReference(New Point3d(5, 6, 0), Att(1), Att(0), ObjectId.Null)
                Ref.AttributeCollection.AppendAttribute(Ar) : T.AddNewlyCreatedDBObject(Ar, True)
            Next
            T.Commit()
        End Using
        Try
            Drive(New PntConvBlock(), Sub(F)
                                          F.BlkPnt.Text = "PNT" : F.BlkElv.Text = "ELEV" : F.BlkDes.Text = "DESC"
                                          F.BlkObt.Checked = True : F.BlkDel.Checked = True
                                          F.BlkSel.PerformClick()
                                          F.Accept.PerformClick()
                                      End Sub)
            Dim Pts As List(Of CogoPoint) = Cogos(Doc)
            Assert.Equal({"5,6,12.5"}, XY(Pts))
            Assert.Equal(17UI, Pts(0).PointNumber)
            Assert.Equal("MH", Pts(0).RawDescription)
            ' IsErased on the id saved when the insert was made shows that the insert itself was
            ' erased.
            Assert.True(RefId.IsErased)
        Finally
            ' The attribute tag settings go back to the MapDefault names and BlkObt goes back to
            ' off, undoing what the handler typed and checked.
            GenRegistry.RegPutValue("C3DTools", "PntCnvBlk", "BlkPnt", MapDefault.PntAttNam)
            GenRegistry.RegPutValue("C3DTools", "PntCnvBlk", "BlkElv", MapDefault.PntAttElv)
            GenRegistry.RegPutValue("C3DTools", "PntCnvBlk", "DesTag", MapDefault.PntAttDes)
            GenRegistry.RegPutValue("C3DTools", "PntCnvBlk", "BlkObt", False)
        End Try
    End Sub

    ' PntCnvBlk, Leader Tip: block LD holds a leader from 1,2 to 3,4; its insert at 10,20 becomes a point at the tip as drawn,
    ' 11,22,0.
    <Fact>
    Public Sub ConvertBlockAtLeaderTip()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = CType(T.GetObject(Doc.Database.BlockTableId, OpenMode.ForWrite), BlockTable)
            Dim Def As New BlockTableRecord() With {.Name = "LD"}
            Dim DefId As ObjectId = Bt.Add(Def) : T.AddNewlyCreatedDBObject(Def, True)
            Dim Ldr As New Leader()
            ' The first vertex of a leader is its arrowhead end, here 1,2 inside the block. The
            ' insert is placed at 10,20 with no rotation or scale, so the tip in the drawing is 10
            ' + 1, 20 + 2 = 11,22 at elevation 0.
            Ldr.AppendVertex(New Point3d(1, 2, 0)) : Ldr.AppendVertex(New Point3d(3, 4, 0))
            Def.AppendEntity(Ldr) : T.AddNewlyCreatedDBObject(Ldr, True)
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Ref As New BlockReference(New Point3d(10, 20, 0), DefId)
            Ms.AppendEntity(Ref) : T.AddNewlyCreatedDBObject(Ref, True)
            T.Commit()
        End Using
        Try
            Drive(New PntConvBlock(), Sub(F)
                                          F.BlkPos.Text = "Leader Tip"
                                          F.BlkSel.PerformClick()
                                          F.Accept.PerformClick()
                                      End Sub)
            Assert.Equal({"11,22,0"}, XY(Cogos(Doc)))
        Finally
            ' BlkPos goes back to 0 because the handler chose Leader Tip.
            GenRegistry.RegPutValue("C3DTools", "PntCnvBlk", "BlkPos", 0)
        End Try
    End Sub

    ' PntGrpMgr: group FIRE holds points 1 and 3 (HYD); chosen, its two rows are selected; Add Description Match MH* adds point 2
    ' to them; Accept keeps FIRE as 1-3.
    <Fact>
    Public Sub GroupManagerAddByDescription()
        Dim Doc As Document = TestHost.NewDrawing()
        ' Points 1 to 3 are described HYD, MH 1 and HYD, so only point 2 can match MH*.
        AddCogos(Doc, {0, 0, 0, "HYD"}, {1, 0, 0, "MH 1"}, {2, 0, 0, "HYD"})
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Points.GroupAdd("FIRE")
            ' GroupPointsSet takes the point numbers as strings.
            Points.GroupPointsSet("FIRE", New List(Of String) From {"1", "3"})
            T.Commit()
        End Using
        Dim Sel As Integer = -1
        Drive(New PntGroupMgr(), Sub(F)
                                     F.GrpLst.SelectedItem = "FIRE"
                                     ' The selected rows are counted right after FIRE is chosen;
                                     ' they must be its two members, 1 and 3.
                                     Sel = F.WrkGrd.SelectedRows.Count
                                     F.CmdLst.Text = "Add Description Match"
                                     ' "MH*" matches point 2's "MH 1". FIRE becomes 1, 2, 3, which
                                     ' GroupRange reports as the run "1-3".
                                     F.FldOne.Text = "MH*"
                                     F.CmdBeg.PerformClick()
                                     F.Accept.PerformClick()
                                 End Sub)
        Assert.Equal(2, Sel)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal("1-3", Points.GroupRange("FIRE"))
        End Using
    End Sub

    ' PntGrpMgr: group FIRE (points 1 and 3) copied as FIRE2 (answered in the InputBox): the copy is listed, no error is shown.
    <Fact>
    Public Sub GroupManagerCopiesGroup()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {0, 0, 0, "HYD"}, {1, 0, 0, "MH 1"}, {2, 0, 0, "HYD"})
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Points.GroupAdd("FIRE")
            Points.GroupPointsSet("FIRE", New List(Of String) From {"1", "3"})
            T.Commit()
        End Using
        Dim Listed As Boolean = False
        Drive(New PntGroupMgr(), Sub(F)
                                     F.GrpLst.SelectedItem = "FIRE"
                                     ' A second handler is queued inside the first so that it
                                     ' serves the input box GrpCpy opens. It fills the box's only
                                     ' TextBox and sets DialogResult to OK, which closes a modal
                                     ' form.
                                     FormDriver.OnNextDialog(Sub(Box As Form)
                                                                 Box.Controls.OfType(Of TextBox)().Single().Text = "FIRE2"
                                                                 Box.DialogResult = DialogResult.OK
                                                             End Sub)
                                     F.GrpCpy.PerformClick()
                                     ' The list is checked right after the copy, and Cancel then
                                     ' closes the manager.
                                     Listed = F.GrpLst.Items.Contains("FIRE2")
                                     F.Cancel.PerformClick()
                                 End Sub)
        Assert.True(Listed)
        Assert.DoesNotContain("Error Copying Group", TestHost.Output.ToString())
    End Sub

    ' PntGrpMgr: New TEMP (its name answered in the InputBox), Add All into it, then Cancel: the drawing keeps only _All Points.
    <Fact>
    Public Sub GroupManagerCancelDropsNewGroup()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {0, 0, 0, "HYD"}, {1, 0, 0, "MH 1"})
        Drive(New PntGroupMgr(), Sub(F)
                                     ' The same pattern serves the input box opened by GrpNew: it
                                     ' gets TEMP and closes with OK.
                                     FormDriver.OnNextDialog(Sub(Box As Form)
                                                                 Box.Controls.OfType(Of TextBox)().Single().Text = "TEMP"
                                                                 Box.DialogResult = DialogResult.OK
                                                             End Sub)
                                     F.GrpNew.PerformClick()
                                     F.CmdLst.Text = "Add All"
                                     F.CmdBeg.PerformClick()
                                     F.Cancel.PerformClick()
                                 End Sub)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            ' After Cancel the drawing holds only _All Points, so neither the new group TEMP nor
            ' its members survive.
            Assert.Equal({"_All Points"}, Points.GroupNames().ToArray())
        End Using
    End Sub

    ' PntGrpMgr: empty group G over points 1-4 at elevations 10-40: Add Number Range 2-3, Add Elevation Range 35-45 (point 4),
    ' Remove Number Range 3-3; Accept keeps G as 2,4.
    <Fact>
    Public Sub GroupManagerRanges()
        Dim Doc As Document = TestHost.NewDrawing()
        ' Points 1 to 4 sit at elevations 10, 20, 30 and 40.
        AddCogos(Doc, {0, 0, 10, "A"}, {1, 0, 20, "A"}, {2, 0, 30, "A"}, {3, 0, 40, "A"})
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Points.GroupAdd("G") : T.Commit()
        End Using
        Drive(New PntGroupMgr(), Sub(F)
                                     F.GrpLst.SelectedItem = "G"
                                     ' Each command is set with its two fields and run. Add Number
                                     ' Range 2-3 gives {2, 3}. Add Elevation Range 35-45 adds
                                     ' point 4 (elevation 40). Remove Number Range 3-3 leaves {2,
                                     ' 4}, which GroupRange prints as "2,4" because the numbers
                                     ' are not consecutive.
                                     For Each Cmd As String() In {({"Add Number Range", "2", "3"}), ({"Add Elevation Range", "35", "45"}), ({"Remove Number Range", "3", "3"})}
                                         F.CmdLst.Text = Cmd(0) : F.FldOne.Text = Cmd(1) : F.FldTwo.Text = Cmd(2)
                                         F.CmdBeg.PerformClick()
                                     Next
                                     F.Accept.PerformClick()
                                 End Sub)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal("2,4", Points.GroupRange("G"))
        End Using
    End Sub

    ' PntGrpMgr: group POLES holds 2 and 4; Add Description Match LP* (points 1 and 5), then Cancel: POLES stays 2,4.
    <Fact>
    Public Sub GroupManagerCancelKeepsMembers()
        Dim Doc As Document = TestHost.NewDrawing()
        ' Points 1 and 5 are LP 1 and LP 2, both matched by LP*. Points 2 and 4 are POLE, and
        ' point 3 is MH.
        AddCogos(Doc, {0, 0, 0, "LP 1"}, {1, 0, 0, "POLE"}, {2, 0, 0, "MH"}, {3, 0, 0, "POLE"}, {4, 0, 0, "LP 2"})
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Points.GroupAdd("POLES")
            Points.GroupPointsSet("POLES", New List(Of String) From {"2", "4"})
            T.Commit()
        End Using
        Drive(New PntGroupMgr(), Sub(F)
                                     F.GrpLst.SelectedItem = "POLES"
                                     F.CmdLst.Text = "Add Description Match"
                                     F.FldOne.Text = "LP*"
                                     F.CmdBeg.PerformClick()
                                     ' Cancel follows the add, so the final check shows POLES back
                                     ' at 2,4 rather than 1,2,4,5.
                                     F.Cancel.PerformClick()
                                 End Sub)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal("2,4", Points.GroupRange("POLES"))
        End Using
    End Sub

    ' PntCnvTxt: with no other geometry, the text 105.25 read as elevation becomes a point at its insertion 3,4. The dialog opens
    ' 403 high, its rows at their designed heights (Parameters 243, Select 24, After Processing 76, buttons 30, each +6 margin, +6 padding).
    <Fact>
    Public Sub ConvertTextElevation()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        ' The single text "105.25" at 3,4 with height 1 is the only entity in the drawing.
        AddEnts(Doc, New DBText() With {.Position = New Point3d(3, 4, 0), .TextString = "105.25", .Height = 1})
        Dim Hgt As Integer = 0
        Drive(New PntConvText(), Sub(F)
                                     ' The expected 403 is the row heights 243 + 24 + 76 + 30 =
                                     ' 373, plus a margin of 6 for each of the four rows (397),
                                     ' plus padding of 6.
                                     Hgt = F.ClientSize.Height
                                     F.OthNon.Checked = True : F.TxtEl1.Checked = True : F.TxtNot.Checked = True
                                     F.GeoSel.PerformClick()
                                     F.Accept.PerformClick()
                                 End Sub)
        Assert.Equal({"3,4,105.25"}, XY(Cogos(Doc)))
        Assert.Equal(403, Hgt)
    End Sub

    ' PntCnvTxt: a circle (node) at 10,10 takes the description MH of the text next to it; the text is erased.
    <Fact>
    Public Sub ConvertTextAtNodes()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        ' The circle at 10,10 has radius 0.2, and the text "MH" sits at 10.5,10, 0.5 away and so
        ' within MaxDis 2. Ids(1) is the text, checked for erasure at the end.
        Dim Ids As List(Of ObjectId) = AddEnts(Doc, New Circle(New Point3d(10, 10, 0), Vector3d.ZAxis, 0.2),
                                               New DBText() With {.Position = New Point3d(10.5, 10, 0), .TextString = "MH", .Height = 0.5})
        Drive(New PntConvText(), Sub(F)
                                     F.OthNod.Checked = True : F.TxtDes.Checked = True : F.TxtDel.Checked = True
                                     F.MaxDis.Text = "2"
                                     F.GeoSel.PerformClick()
                                     F.Accept.PerformClick()
                                 End Sub)
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({"10,10,0"}, XY(Pts))
        Assert.Equal("MH", Pts(0).RawDescription)
        Assert.True(Ids(1).IsErased)
    End Sub

    ' PntShpWrt / PntShpRed: the points written from group _All Points to a shapefile are read back into a new drawing with number, elevation and description.
    <Fact>
    Public Sub ShapeWriteAndRead()
        Dim Doc As Document = TestHost.NewDrawing()
        ' The points are numbered 1 and 2 with descriptions TREE and POLE.
        AddCogos(Doc, {10, 20, 30, "TREE"}, {11, 21, 31, "POLE"})
        Dim Shp As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts-shape.shp")
        Dim Cols As New List(Of String)
        Drive(New PntShapeWrite(), Sub(F)
                                       F.GrpLst.Text = "_All Points"
                                       For Each R As DataGridViewRow In F.FldGrd.Rows
                                           ' Every field row is included and its name collected.
                                           ' The reading side can then find the raw-description
                                           ' column by its RAW prefix without knowing its exact
                                           ' name.
                                           R.Cells("FldInc").Value = True
                                           Cols.Add(CStr(R.Cells("FldNam").Value))
                                       Next
                                       F.OutFil.Text = Shp
                                       F.Accept.PerformClick()
                                   End Sub)
        Assert.True(IO.File.Exists(Shp))
        ' A shapefile keeps its attribute table in a companion .dbf beside the .shp, so both files
        ' must exist.
        Assert.True(IO.File.Exists(IO.Path.ChangeExtension(Shp, ".dbf")))
        ' A second fresh drawing holds no points, so numbers 1 and 2 there can only come from the
        ' POINT field of the shapefile.
        Dim Doc2 As Document = TestHost.NewDrawing()
        Drive(New PntShapeRead(), Sub(F)
                                      ' The shapefile path is queued before ShpSel opens its file
                                      ' dialog.
                                      FormDriver.AnswerNextFileDialog(Shp)
                                      F.ShpSel.PerformClick()
                                      F.PntFld.Text = "POINT" : F.ElvFld.Text = "ELEVATION"
                                      F.DesFld.Text = Cols.First(Function(C) C.StartsWith("RAW"))
                                      F.Accept.PerformClick()
                                  End Sub)
        Dim Pts As List(Of CogoPoint) = Cogos(Doc2)
        Assert.Equal({"10,20,30", "11,21,31"}, XY(Pts))
        Assert.Equal({1UI, 2UI}, Pts.Select(Function(P) P.PointNumber).ToArray())
        Assert.Equal({"TREE", "POLE"}, Pts.Select(Function(P) P.RawDescription).ToArray())
    End Sub

    ' PntShpWrt: no output file named is refused with a message.
    <Fact>
    Public Sub ShapeWriteNeedsFile()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {10, 20, 30, "TREE"})
        Drive(New PntShapeWrite(), Sub(F)
                                       F.OutFil.Text = ""
                                       F.Accept.PerformClick()
                                   End Sub)
        Assert.Contains("No Output File Specified", TestHost.Output.ToString())
    End Sub

    ''' <summary>The grid's rows as "cell|cell|..." over the given columns.</summary>
    Private Shared Function GridRows(ByVal Grd As DataGridView, ParamArray Cols As Integer()) As List(Of String)
        ' The new-row placeholder is skipped, and the chosen columns of each row are joined with
        ' "|". Convert.ToString turns an empty cell (Nothing) into "", so a blank cell adds an
        ' empty segment instead of throwing.
        Return Grd.Rows.Cast(Of DataGridViewRow).Where(Function(R) Not R.IsNewRow).Select(Function(R) String.Join("|", Cols.Select(Function(C) System.Convert.ToString(R.Cells(C).Value)))).ToList()
    End Function

    ' PntInqCmp: point 2 lies 0.5 from point 1 (within radius 1): the pair is reported with its deltas, and labelled with the north and east differences.
    <Fact>
    Public Sub ComparePointsWithinRadius()
        Dim Doc As Document = TestHost.NewDrawing()
        ' Point 2 lies 0.3 east and 0.4 north of point 1, so 0.5 away horizontally (3-4-5), and it
        ' is 1.5 − 1 = 0.5 higher. Point 3 is far from both.
        AddCogos(Doc, {0, 0, 1, "A"}, {0.3, 0.4, 1.5, "B"}, {10, 10, 0, "C"})
        Dim Rows As New List(Of String), Stale As New List(Of String)
        Drive(New PntInqCompare(), Sub(F)
                                       F.FndRad.Text = "1"
                                       F.GrpLst.Text = "_All Points"
                                       F.GenRep.PerformClick()
                                       ' Columns 5, 6, 7 and 9 of the pair's row must read
                                       ' "0.300|0.400|0.500|0.500".
                                       Rows = GridRows(F.WrkGrd, 5, 6, 7, 9)
                                       ' TbrLab labels the reported pair. The insert it makes is
                                       ' checked after the dialog has closed.
                                       F.TbrLab.PerformClick()
                                       ' radius 0.1: no pair is that close, so the regenerated report is empty
                                       F.FndRad.Text = "0.1"
                                       F.GenRep.PerformClick()
                                       ' Column 0 is read after the second report. No pair lies
                                       ' within 0.1, so the list must be empty and no row of the
                                       ' first report may remain.
                                       Stale = GridRows(F.WrkGrd, 0)
                                   End Sub)
        Assert.Contains("0.300|0.400|0.500|0.500", Rows)
        Assert.Empty(Stale)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForRead), BlockTableRecord)
            ' Single requires exactly one insert in model space, the label made by TbrLab.
            Dim Ref As BlockReference = Ms.Cast(Of ObjectId).Select(Function(I) T.GetObject(I, OpenMode.ForRead)).OfType(Of BlockReference).Single()
            Dim Atts As List(Of String) = Ref.AttributeCollection.Cast(Of ObjectId).Select(Function(I) CType(T.GetObject(I, OpenMode.ForRead), AttributeReference)).Select(Function(A) A.Tag & "=" & A.TextString).ToList()
            ' The attributes are sorted by text. HORZ holds the east difference, 0.300 E, and VERT
            ' the north difference, 0.400 N.
            Assert.Equal({"HORZ=0.300 E", "VERT=0.400 N"}, Atts.OrderBy(Function(A) A).ToArray())
            ' The label sits at the pair's midpoint: (0 + 0.3) / 2, (0 + 0.4) / 2 and (1 + 1.5) /
            ' 2, which is 0.15, 0.2, 1.25. Each coordinate is rounded to six places before the
            ' ToString forms are compared, so floating-point noise cannot fail the test.
            Assert.Equal(New Point3d(0.15, 0.2, 1.25).ToString(), New Point3d(Math.Round(Ref.Position.X, 6), Math.Round(Ref.Position.Y, 6), Math.Round(Ref.Position.Z, 6)).ToString())
        End Using
    End Sub

    ' PntInqRep: the group's points are listed with their count, number range and elevation range.
    <Fact>
    Public Sub PointReport()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {10, 20, 30, "TREE"}, {11, 21, 31.5, "POLE"})
        Dim Sta As String = "", Rows As Integer
        Try
            Drive(New PntInqReport(), Sub(F)
                                          ' Clearing the selection with -1 first makes choosing
                                          ' _All Points a change every time, even when the
                                          ' remembered choice was already _All Points, so the
                                          ' list's change handling runs.
                                          F.GrpLst.SelectedIndex = -1
                                          F.GrpLst.SelectedItem = "_All Points"
                                          Sta = F.StaLbl.Text
                                          Rows = F.WrkGrd.Rows.Cast(Of DataGridViewRow).Count(Function(R) Not R.IsNewRow)
                                      End Sub)
            ' Two points numbered 1 and 2, with elevations 30 and 31.5 shown to three decimals.
            Assert.Equal("Points: 2  Numbers: 1-2  Elevation: 30.000 - 31.500", Sta)
            Assert.Equal(2, Rows)
        Finally
            ' The remembered group is cleared again after the test.
            GenRegistry.RegPutValue("C3DTools", "PntInqRep", "GrpLst", "")
        End Try
    End Sub

    ' PntInqStk: set up on point 1 with backsight point 2 (due north), point 3 due east lies at 90 degrees right, 10 away and 2 higher.
    <Fact>
    Public Sub StakeoutReport()
        Dim Doc As Document = TestHost.NewDrawing()
        ' The setup, point 1, is at 0,0. The backsight, point 2, is at 0,10, due north. Point 3 is
        ' at 10,0, due east and 2 higher.
        AddCogos(Doc, {0, 0, 10, "SETUP"}, {0, 10, 10, "BS"}, {10, 0, 12, "MH"})
        Dim Sta As String = "", Rows As New List(Of String), AngRgt As String = "", Azi As String = ""
        Try
            Drive(New PntInqStakeout(), Sub(F)
                                            F.OccPnt.Text = "1" : F.BakPnt.Text = "2"
                                            F.GrpLst.Text = "_All Points"
                                            F.GenRep.PerformClick()
                                            Sta = F.StaLbl.Text
                                            ' Columns 0, 7 and 8 of each row are taken. The
                                            ' expected rows show 10.000 and 0.000 for point 2, and
                                            ' 10.000 and 2.000 for point 3: the distance from the
                                            ' setup and the rise.
                                            Rows = GridRows(F.WrkGrd, 0, 7, 8)
                                            ' WrkGrd(6, 1) is column 6 of row 1, point 3's row,
                                            ' and column 5 of the same row is read next to it.
                                            ' With the backsight at azimuth 0, the angle right
                                            ' equals the azimuth, 90.
                                            AngRgt = System.Convert.ToString(F.WrkGrd(6, 1).Value) : Azi = System.Convert.ToString(F.WrkGrd(5, 1).Value)
                                        End Sub)
            Assert.Equal("Points: 2  Setup: 1  Backsight: 2", Sta)
            Assert.Equal({"2|10.000|0.000", "3|10.000|2.000"}, Rows.ToArray())
            Assert.Equal(Azi, AngRgt)
            Assert.StartsWith("90", AngRgt)
        Finally
            ' The setup and backsight fields are cleared in the stored settings after the test.
            GenRegistry.RegPutValue("C3DTools", "PntInqStk", "OccPnt", "")
            GenRegistry.RegPutValue("C3DTools", "PntInqStk", "BakPnt", "")
        End Try
    End Sub

    ' PntInqStk: an occupied point that does not exist stops the report and says so.
    <Fact>
    Public Sub StakeoutNeedsSetupPoint()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {0, 0, 10, "SETUP"})
        Dim Sta As String = ""
        Try
            Drive(New PntInqStakeout(), Sub(F)
                                            ' Only point 1 exists, so 99 cannot be found and the
                                            ' backsight is left blank.
                                            F.OccPnt.Text = "99" : F.BakPnt.Text = ""
                                            F.GenRep.PerformClick()
                                            Sta = F.StaLbl.Text
                                        End Sub)
            Assert.Equal("Occupied Point Not Found [99]", Sta)
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntInqStk", "OccPnt", "")
            GenRegistry.RegPutValue("C3DTools", "PntInqStk", "BakPnt", "")
        End Try
    End Sub

    ' PntFilHar: the COGO points of a saved drawing and the points of an .auf file are harvested into one CSV with the file each came from.
    <Fact>
    Public Sub HarvestPointsToCsv()
        Dim Src As Document = TestHost.NewDrawing()
        AddCogos(Src, {10, 20, 30, "TREE"})
        Dim Dwg As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts-harvest.dwg")
        ' An old copy is deleted so that SaveAs writes a fresh file holding only point 1.
        If IO.File.Exists(Dwg) Then IO.File.Delete(Dwg)
        Src.Database.SaveAs(Dwg, DwgVersion.Current)
        Dim Auf As String = TmpFile("harvest.auf", "7,100,200,10,MH")
        Dim Csv As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts-harvest.csv")
        If IO.File.Exists(Csv) Then IO.File.Delete(Csv)
        ' A new current drawing means the harvested points come from the two files, not from an
        ' open document.
        TestHost.NewDrawing()
        Try
            Drive(New PntFileHarvest(), Sub(F)
                                            ' SrcTab index 1 is the tab for file sources, and
                                            ' TarRun is turned off.
                                            F.SrcTab.SelectedIndex = 1 : F.TarRun.Checked = False
                                            ' Both files are queued before FilSel opens its file
                                            ' dialog.
                                            FormDriver.AnswerNextFileDialog(Dwg, Auf)
                                            F.FilSel.PerformClick()
                                            F.TarCsv.Checked = True
                                            F.TarFil.Text = Csv
                                            F.Accept.PerformClick()
                                        End Sub)
            Dim Lines As String() = IO.File.ReadAllLines(Csv)
            ' The header names the columns, and the trailing comma shows that at least one more
            ' column follows RawDescription.
            Assert.StartsWith("Point,Northing,Easting,Elevation,RawDescription,", Lines(0))
            ' The drawing's point reads 1,20,10,30,TREE. Its y of 20 is the northing and its x of
            ' 10 the easting, as given to AddCogos. The last column holds the source file, checked
            ' by containment.
            Assert.Contains(Lines, Function(L) L.StartsWith("1,20,10,30,TREE,") AndAlso L.Contains("pts-harvest.dwg"))
            Assert.Contains(Lines, Function(L) L.StartsWith("7,100,200,10,MH,") AndAlso L.Contains("pts-harvest.auf"))
            Assert.Contains("DS> Total of (2) points written to file.", TestHost.Output.ToString())
            ' A point described "TREE, OAK" keeps its description in one quoted column.
            Src = TestHost.NewDrawing()
            ' A description that contains a comma tests the CSV quoting. The GUID in the drawing's
            ' name keeps it unique per run, and the CSV takes the same name beside it.
            AddCogos(Src, {10, 20, 30, "TREE, OAK"})
            Dwg = IO.Path.Combine(IO.Path.GetTempPath(), "pts-comma-" & Guid.NewGuid().ToString("N") & ".dwg")
            Src.Database.SaveAs(Dwg, DwgVersion.Current)
            Csv = IO.Path.ChangeExtension(Dwg, ".csv")
            TestHost.NewDrawing()
            Drive(New PntFileHarvest(), Sub(F)
                                            F.SrcTab.SelectedIndex = 1 : F.TarRun.Checked = False
                                            FormDriver.AnswerNextFileDialog(Dwg)
                                            F.FilSel.PerformClick()
                                            F.TarCsv.Checked = True
                                            F.TarFil.Text = Csv
                                            F.Accept.PerformClick()
                                        End Sub)
            ' A field with a comma is enclosed in double quotes, so "TREE, OAK" stays one column.
            ' Lines(1) is the first data row after the header.
            Assert.StartsWith("1,20,10,30,""TREE, OAK"",", IO.File.ReadAllLines(Csv)(1))
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntFilHar", "SrcTab", 0)
        End Try
    End Sub

    ' PntFilHar status report: a file of points 1, 2 and 3 has no gap, so its free numbers are 4-2147483647; a file whose
    ' points are named A1 and 5 (one name not a number) lists 1-4 and 6-2147483647 free.
    <Fact>
    Public Sub HarvestStatusFreeRange()
        ' The first file uses numbers 1, 2 and 3 with no gap. The second names its points A1 and
        ' 5, so only 5 is a number.
        Dim Auf As String = TmpFile("status.auf", "1,100,200,10,MH", "2,110,200,10,MH", "3,120,200,10,MH")
        Dim Mix As String = TmpFile("mixed.auf", "A1,100,200,10,MH", "5,110,200,10,MH")
        Dim Htm As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts-status-" & Guid.NewGuid().ToString("N") & ".htm")
        TestHost.NewDrawing()
        Try
            Drive(New PntFileHarvest(), Sub(F)
                                            F.SrcTab.SelectedIndex = 1 : F.TarRun.Checked = False
                                            FormDriver.AnswerNextFileDialog(Auf, Mix)
                                            F.FilSel.PerformClick()
                                            F.TarSta.Checked = True
                                            F.TarFil.Text = Htm
                                            F.Accept.PerformClick()
                                        End Sub)
            Dim Txt As String = IO.File.ReadAllText(IO.Path.GetTempPath() + "tempfile.htm")
            ' 2147483647 is Int32.MaxValue, the top of the free range. With 1 to 3 used, the free
            ' numbers start at 4. In the mixed file A1 is not counted, so the free numbers are 1
            ' to 4 and 6 upward.
            Assert.Contains("&nbsp;4-2147483647&nbsp;", Txt)
            Assert.Contains("&nbsp;1-4,6-2147483647&nbsp;", Txt)
        Finally
            ' The source tab, TarSta and TarCsv go back to their earlier values because the
            ' handler switched the target to the status report.
            GenRegistry.RegPutValue("C3DTools", "PntFilHar", "SrcTab", 0)
            GenRegistry.RegPutValue("C3DTools", "PntFilHar", "TarSta", False)
            GenRegistry.RegPutValue("C3DTools", "PntFilHar", "TarCsv", True)
        End Try
    End Sub

    ' PntEdtSpr: in the spreadsheet, point 1's elevation edited to 9.5 is applied and point 2 marked for deletion is erased.
    <Fact>
    Public Sub SpreadsheetEditAndDelete()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {0, 0, 5, "A"}, {1, 1, 6, "B"})
        Drive(New PntEditSpread(), Sub(F)
                                       Dim Grd As DataGridView = F.WrkGrd
                                       Dim Rows As List(Of DataGridViewRow) = Grd.Rows.Cast(Of DataGridViewRow).Where(Function(R) Not R.IsNewRow).ToList()
                                       ' Rows are found by the point number in column 0, not by
                                       ' position, so the grid's order does not matter.
                                       Dim Row1 As DataGridViewRow = Rows.Single(Function(R) System.Convert.ToString(R.Cells(0).Value) = "1")
                                       Dim Row2 As DataGridViewRow = Rows.Single(Function(R) System.Convert.ToString(R.Cells(0).Value) = "2")
                                       ' Column 3 holds the elevation, which is edited from 5 to
                                       ' 9.5.
                                       Row1.Cells(3).Value = 9.5
                                       ' Only row 2 is selected before TbrDel, so only point 2 is
                                       ' marked for deletion.
                                       Grd.ClearSelection() : Row2.Selected = True
                                       F.TbrDel.PerformClick()
                                       F.Accept.PerformClick()
                                   End Sub)
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({1UI}, Pts.Select(Function(P) P.PointNumber).ToArray())
        Assert.Equal({"0,0,9.5"}, XY(Pts))
    End Sub

    ' PntEdtSpr, Select Number Range 2 to 3 with no row selected: the rows of points 2 and 3 become selected, point 1's does not,
    ' nor the row whose point name was edited to A1.
    <Fact>
    Public Sub SpreadsheetSelectNumberRange()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {0, 0, 5, "A"}, {1, 1, 6, "B"}, {2, 2, 7, "C"}, {3, 3, 8, "D"})
        Dim Sel As String() = Nothing
        Drive(New PntEditSpread(), Sub(F)
                                       Dim Grd As DataGridView = F.WrkGrd
                                       ' Point 4's name is edited to A1, which is not a number.
                                       ' The range selection must then neither pick that row nor
                                       ' fail on it.
                                       Grd.Rows.Cast(Of DataGridViewRow).Single(Function(R) System.Convert.ToString(R.Cells(0).Value) = "4").Cells(0).Value = "A1"
                                       ' The selection is cleared first so that only the range
                                       ' command selects rows.
                                       Grd.ClearSelection()
                                       F.ActLst.Text = "Select Number Range"
                                       F.ValOne.Text = "2" : F.ValTwo.Text = "3"
                                       F.CmdBeg.PerformClick()
                                       ' The selected rows' names are sorted so the check does not
                                       ' depend on grid order.
                                       Sel = Grd.Rows.Cast(Of DataGridViewRow).Where(Function(R) R.Selected).Select(Function(R) System.Convert.ToString(R.Cells(0).Value)).OrderBy(Function(V) V).ToArray()
                                       F.Cancel.PerformClick()
                                   End Sub)
        Assert.Equal({"2", "3"}, Sel)
    End Sub

    ' PntAddDif: over surface EG (flat at 100), point 1 at 5,5,97 differs by 3 (surface minus point); Accept makes point 2 at 5,5 with elevation 3.
    <Fact>
    Public Sub VerticalDifferencePoints()
        Dim Doc As Document = TestHost.NewDrawing()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Id As ObjectId = TinSurface.Create(Doc.Database, "EG")
            Dim Sur As TinSurface = CType(T.GetObject(Id, OpenMode.ForWrite), TinSurface)
            ' Four corners at elevation 100 make a flat square from 0,0 to 10,10. The point at 5,5
            ' lies inside it.
            Sur.AddVertices(New Point3dCollection({New Point3d(0, 0, 100), New Point3d(10, 0, 100), New Point3d(10, 10, 100), New Point3d(0, 10, 100)}))
            T.Commit()
        End Using
        AddCogos(Doc, {5, 5, 97, "MH"})
        Dim Dif As Double
        Try
            Drive(New PntAddDiff(), Sub(F)
                                        F.SurNam.Text = "EG" : F.GrpLst.Text = "_All Points"
                                        F.OutPts.Checked = True
                                        F.CalGrd.PerformClick()
                                        ' The difference is read from column ColDif, row 0, and is
                                        ' 100 − 97 = 3.
                                        Dif = CDbl(F.WrkGrd.Item("ColDif", 0).Value)
                                        F.Accept.PerformClick()
                                    End Sub)
            Assert.Equal(3.0, Dif, 6)
            Dim Pts As List(Of CogoPoint) = Cogos(Doc)
            ' New point 2 sits at 5,5 with elevation 3, the difference, and copies the description
            ' MH. Point 1 is unchanged.
            Assert.Equal({"5,5,97", "5,5,3"}, XY(Pts))
            Assert.Equal("MH", Pts(1).RawDescription)
        Finally
            ' OutPts goes back to on after the test.
            GenRegistry.RegPutValue("C3DTools", "PntAddDif", "OutPts", True)
        End Try
    End Sub

    ' PntAddDif: with no surface in the drawing the user is told and OK is turned off.
    <Fact>
    Public Sub VerticalDifferenceNeedsSurface()
        TestHost.NewDrawing()
        Dim AccOn As Boolean = True
        ' The handler only reads Accept.Enabled. With no surface at all, Accept must be off when
        ' the dialog is up.
        Drive(New PntAddDiff(), Sub(F) AccOn = F.Accept.Enabled)
        Assert.False(AccOn)
        Assert.Contains("No Surfaces Defined", TestHost.Output.ToString())
    End Sub

    ''' <summary>Description key set "Survey" with the given codes.</summary>
    Private Shared Sub AddKeys(ByVal Doc As Document, ParamArray Codes As String())
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            ' The set Survey is created, and each code is added to it as a key in the same
            ' transaction.
            Dim SetId As ObjectId = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(Doc.Database).Add("Survey")
            Dim KeySet As PointDescriptionKeySet = CType(T.GetObject(SetId, OpenMode.ForWrite), PointDescriptionKeySet)
            For Each Code As String In Codes
                KeySet.Add(Code)
            Next
            T.Commit()
        End Using
    End Sub

    ''' <summary>The codes of the drawing's description keys.</summary>
    Private Shared Function KeyCodes(ByVal Doc As Document) As List(Of String)
        Dim Lst As New List(Of String)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            ' Every key of every set is gathered. Erased ids are skipped, so a key the dialog
            ' deleted no longer counts. The codes are sorted before returning, so the order of
            ' sets and keys does not matter.
            For Each SetId As ObjectId In PointDescriptionKeySetCollection.GetPointDescriptionKeySets(Doc.Database)
                Dim KeySet As PointDescriptionKeySet = CType(T.GetObject(SetId, OpenMode.ForRead), PointDescriptionKeySet)
                For Each KeyId As ObjectId In KeySet.GetPointDescriptionKeyIds()
                    If Not KeyId.IsErased Then Lst.Add(CType(T.GetObject(KeyId, OpenMode.ForRead), PointDescriptionKey).Code)
                Next
            Next
        End Using
        Lst.Sort()
        Return Lst
    End Function

    ' PntDesKey: the keys MH* and TREE* are listed; TREE* deleted and the dialog accepted leaves MH* alone.
    <Fact>
    Public Sub DescriptionKeysDelete()
        Dim Doc As Document = TestHost.NewDrawing()
        AddKeys(Doc, "MH*", "TREE*")
        Dim Listed As New List(Of String)
        Drive(New PntDescKeys(), Sub(F)
                                     Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "WrkGrd")
                                     Dim Rows As List(Of DataGridViewRow) = Grd.Rows.Cast(Of DataGridViewRow).Where(Function(R) Not R.IsNewRow).ToList()
                                     ' Column 1 holds the code. Empty codes are dropped, so only
                                     ' real keys are compared.
                                     Listed = Rows.Select(Function(R) System.Convert.ToString(R.Cells(1).Value)).Where(Function(C) C <> "").OrderBy(Function(C) C).ToList()
                                     Grd.ClearSelection()
                                     ' Only TREE*'s row is selected, so TbrDel deletes only that
                                     ' key.
                                     Rows.Single(Function(R) System.Convert.ToString(R.Cells(1).Value) = "TREE*").Selected = True
                                     F.TbrDel.PerformClick()
                                     F.Accept.PerformClick()
                                 End Sub)
        Assert.Equal({"MH*", "TREE*"}, Listed.ToArray())
        Assert.Equal({"MH*"}, KeyCodes(Doc).ToArray())
    End Sub

    ' PntDesKey: a deletion made and then cancelled leaves both keys.
    <Fact>
    Public Sub DescriptionKeysCancel()
        Dim Doc As Document = TestHost.NewDrawing()
        AddKeys(Doc, "MH*", "TREE*")
        Drive(New PntDescKeys(), Sub(F)
                                     Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "WrkGrd")
                                     Grd.ClearSelection()
                                     Grd.Rows.Cast(Of DataGridViewRow).Single(Function(R) System.Convert.ToString(R.Cells(1).Value) = "TREE*").Selected = True
                                     F.TbrDel.PerformClick()
                                     ' Cancel follows the deletion, so both keys must remain in
                                     ' the drawing.
                                     F.Cancel.PerformClick()
                                 End Sub)
        Assert.Equal({"MH*", "TREE*"}, KeyCodes(Doc).ToArray())
    End Sub

    ' PntDesKey: the Group cell of key TREE* edited and left at its set "Survey", then OK: both keys MH* and TREE* stay.
    <Fact>
    Public Sub DescriptionKeysGroupUnchanged()
        Dim Doc As Document = TestHost.NewDrawing()
        AddKeys(Doc, "MH*", "TREE*")
        Drive(New PntDescKeys(), Sub(F)
                                     Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "WrkGrd")
                                     ' Column 0 of TREE*'s row is the Group cell. The edit goes
                                     ' through BeginEdit and EndEdit, typing Survey, the set the
                                     ' key already belongs to, so the grid raises its edit events
                                     ' as it would for a user.
                                     Grd.CurrentCell = Grd.Rows.Cast(Of DataGridViewRow).Single(Function(R) System.Convert.ToString(R.Cells(1).Value) = "TREE*").Cells(0)
                                     Grd.BeginEdit(True)
                                     Grd.EditingControl.Text = "Survey"
                                     Grd.EndEdit()
                                     F.Accept.PerformClick()
                                 End Sub)
        Assert.Equal({"MH*", "TREE*"}, KeyCodes(Doc).ToArray())
    End Sub

    ' PntDesKey Harvest: a drawing whose key TREE* applies a point style that drawing does not hold is harvested: TREE* is
    ' added to the current drawing's set "Survey".
    <Fact>
    Public Sub DescriptionKeysHarvestUnknownStyle()
        Dim Doc As Document = TestHost.NewDrawing()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim SetId As ObjectId = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(Doc.Database).Add("Survey")
            Dim KeyId As ObjectId = CType(T.GetObject(SetId, OpenMode.ForWrite), PointDescriptionKeySet).Add("TREE*")
            ' ApplyStyleId is turned on while no style is given to the key, so the key applies a
            ' point style the drawing does not hold.
            CType(T.GetObject(KeyId, OpenMode.ForWrite), PointDescriptionKey).ApplyStyleId = True
            T.Commit()
        End Using
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath(), "pdk_" & Guid.NewGuid().ToString("N") & ".dwg")
        Doc.Database.SaveAs(Fil, DwgVersion.Current)
        Dim Cur As Document = TestHost.NewDrawing()
        ' The saved file is queued before the dialog opens, to be taken when TbrHar asks for a
        ' drawing.
        FormDriver.AnswerNextFileDialog(Fil)
        Drive(New PntDescKeys(), Sub(F)
                                     F.TbrHar.PerformClick()
                                     F.Accept.PerformClick()
                                 End Sub)
        IO.File.Delete(Fil)
        ' The current drawing had no keys before, so TREE* alone shows the harvest took the key.
        Assert.Equal({"TREE*"}, KeyCodes(Cur).ToArray())
    End Sub

    ' PntDrwAut: with Generic Connect, the control row EP (3DPoly, open) joins the points coded EP into one 3D polyline; the tree is left out.
    <Fact>
    Public Sub AutoDrawConnectsCodes()
        Dim Doc As Document = TestHost.NewDrawing()
        ' Points 1, 2 and 4 are coded EP, and point 3 is a TREE in between.
        AddCogos(Doc, {0, 0, 1, "EP"}, {10, 0, 2, "EP"}, {5, 5, 0, "TREE"}, {10, 10, 3, "EP"})
        Try
            Drive(New PntAutoDraw(), Sub(F)
                                         F.OptGrp.Checked = True : F.GrpLst.Text = "_All Points"
                                         F.PrcMth.Text = "Generic Connect"
                                         ' Clearing the grid first makes the one added row the
                                         ' only control row. Its values fill the grid's columns in
                                         ' order.
                                         F.WrkGrd.Rows.Clear()
                                         F.WrkGrd.Rows.Add(True, "EP", "", "1", "3DPoly", "Open", False, "EDGE", "1", "Continuous", "edge of pavement")
                                         F.Accept.PerformClick()
                                     End Sub)
            Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
                Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForRead), BlockTableRecord)
                ' Single requires exactly one 3D polyline in model space.
                Dim Pl As Polyline3d = Ms.Cast(Of ObjectId).Select(Function(I) T.GetObject(I, OpenMode.ForRead)).OfType(Of Polyline3d).Single()
                Dim Vts As New List(Of String)
                For Each Vid As ObjectId In Pl
                    Dim V As PolylineVertex3d = CType(T.GetObject(Vid, OpenMode.ForRead), PolylineVertex3d)
                    ' Vertex coordinates are rounded to whole numbers for the comparison.
                    Vts.Add(String.Format("{0:0},{1:0},{2:0}", V.Position.X, V.Position.Y, V.Position.Z))
                Next
                ' The vertices follow point-number order, 0,0,1 then 10,0,2 then 10,10,3, with the
                ' tree at 5,5 left out.
                Assert.Equal({"0,0,1", "10,0,2", "10,10,3"}, Vts.ToArray())
                Assert.False(Pl.Closed)
            End Using
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntDrwAut", "PrcMth", "Generic Connect")
        End Try
    End Sub

    ' PntDrwAut: a polyline drawn by Generic Connect (row FN), then SDMS Figure Code from the group with no data file named and
    ' Delete Previous on: Data File Not Found, and the earlier polyline is still there.
    <Fact>
    Public Sub AutoDrawSdmsWithoutFileKeepsPrevious()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {0, 0, 0, "FN"}, {10, 0, 0, "FN"})
        Try
            ' The same handler runs twice, first with Generic Connect and then with SDMS Figure
            ' Code. Both times SvyFil is empty and DelOld is on.
            For Each Mth As String In {"Generic Connect", "SDMS Figure Code"}
                Drive(New PntAutoDraw(), Sub(F)
                                             F.OptGrp.Checked = True : F.GrpLst.Text = "_All Points"
                                             F.PrcMth.Text = Mth
                                             F.SvyFil.Text = "" : F.DelOld.Checked = True
                                             F.WrkGrd.Rows.Clear()
                                             F.WrkGrd.Rows.Add(True, "FN", "", "1", "2DPoly", "Open", False, "FENCE", "1", "Continuous", "fence")
                                             F.Accept.PerformClick()
                                             ' If Accept left the dialog open, as when the data
                                             ' file is missing, Cancel closes it so
                                             ' ShowModalDialog returns and the loop goes on.
                                             If F.Visible Then F.Cancel.PerformClick()
                                         End Sub)
            Next
            Assert.Contains("Data File Not Found", TestHost.Output.ToString())
            ' A single polyline means the first pass drew one and the failed second pass deleted
            ' nothing.
            Assert.Single(FiguresTests.AllOf(Of Polyline)(Doc))
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntDrwAut", "PrcMth", "Generic Connect")
        End Try
    End Sub

    ' PntDrwAut: with FBK Style Coding, the control row FN (2DPoly, Close) joins the points coded FN at 0,0, 10,0 and 10,10
    ' into one closed polyline.
    <Fact>
    Public Sub AutoDrawFbkRowClose()
        Dim Doc As Document = TestHost.NewDrawing()
        ' Three FN points form an L from 0,0 through 10,0 to 10,10.
        AddCogos(Doc, {0, 0, 0, "FN"}, {10, 0, 0, "FN"}, {10, 10, 0, "FN"})
        Try
            Drive(New PntAutoDraw(), Sub(F)
                                         F.OptGrp.Checked = True : F.GrpLst.Text = "_All Points"
                                         F.PrcMth.Text = "FBK Style Coding"
                                         F.WrkGrd.Rows.Clear()
                                         F.WrkGrd.Rows.Add(True, "FN", "", "1", "2DPoly", "Close", False, "FENCE", "1", "Continuous", "fence")
                                         F.Accept.PerformClick()
                                     End Sub)
            Dim Pl As Polyline = FiguresTests.AllOf(Of Polyline)(Doc).Single()
            Assert.Equal(3, Pl.NumberOfVertices)
            ' The polyline has three vertices and is closed, so the Close row joins 10,10 back to
            ' 0,0.
            Assert.True(Pl.Closed)
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntDrwAut", "PrcMth", "Generic Connect")
        End Try
    End Sub

    ' PntAddTrv: from start point 1 at N 5000 E 1000 Z 100, a level shot at azimuth 45 over 100 gives point 2 at
    ' N 5000 + 100·cos 45° = 5070.71068, E 1070.71068, Z 100; plotted, point 2 is stored with those values (not the 3-decimal
    ' text 5070.711).
    <Fact>
    Public Sub TraverseCoordinates()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Raw As String = ""
        Drive(New PntAddTraverse(), Sub(F)
                                        Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "WrkGrd")
                                        ' Rows.Add() returns the new row's index, and cells are
                                        ' then addressed by column name and that index.
                                        Dim R0 As Integer = Grd.Rows.Add()
                                        Grd("ShtCod", R0).Value = "SP" : Grd("StoPnt", R0).Value = "1"
                                        Grd("RawNor", R0).Value = "5000" : Grd("RawEas", R0).Value = "1000" : Grd("RawElv", R0).Value = "100"
                                        Grd("PntDes", R0).Value = "CP"
                                        Dim R1 As Integer = Grd.Rows.Add()
                                        Grd("ShtCod", R1).Value = "TR" : Grd("OccPnt", R1).Value = "1" : Grd("StoPnt", R1).Value = "2"
                                        ' Angle type AZ with 45, a blank vertical angle and
                                        ' heights of 0 make a level shot from point 1.
                                        Grd("AngTyp", R1).Value = "AZ" : Grd("HorAng", R1).Value = "45" : Grd("VerAng", R1).Value = ""
                                        Grd("SlpDis", R1).Value = "100" : Grd("InsHgt", R1).Value = "0" : Grd("RodHgt", R1).Value = "0"
                                        Grd("PntDes", R1).Value = "IP"
                                        F.CalCrd.PerformClick()
                                        ' The result is read to five decimals. The northing is
                                        ' 5000 + 100·cos 45° = 5000 + 70.71068 = 5070.71068, and
                                        ' the easting is 1000 + 70.71068 = 1070.71068.
                                        Raw = String.Format("{0:0.#####},{1:0.#####},{2:0.###}", CDbl(Grd("RawNor", R1).Value), CDbl(Grd("RawEas", R1).Value), CDbl(Grd("RawElv", R1).Value))
                                        ' PltBeg sits on a tab page, which is selected first,
                                        ' because Button.PerformClick does nothing for a button
                                        ' that is not visible.
                                        CType(F.PltBeg.Parent.Parent, TabControl).SelectedTab = CType(F.PltBeg.Parent, TabPage)
                                        F.PltBeg.PerformClick()
                                    End Sub)
        Assert.Equal("5070.71068,1070.71068,100", Raw)
        Dim Pnt2 As CogoPoint = Cogos(Doc).Single(Function(P) P.PointNumber = 2)
        ' The stored northing and easting are checked to five decimals, finer than XY's three.
        Assert.Equal(5070.71068, Pnt2.Northing, 5)
        Assert.Equal(1070.71068, Pnt2.Easting, 5)
    End Sub

    ' PntAddTrv: after a shot at azimuth 45 from point 1, a shot from point 2 with no angle type is not computed (its
    ' coordinates stay blank), rather than taking the previous row's azimuth.
    <Fact>
    Public Sub TraverseShotWithoutAngleType()
        TestHost.NewDrawing()
        ' Raw starts as "x", so an empty result proves the cell was read and was blank.
        Dim Raw As String = "x"
        Drive(New PntAddTraverse(), Sub(F)
                                        Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "WrkGrd")
                                        Dim R0 As Integer = Grd.Rows.Add()
                                        Grd("ShtCod", R0).Value = "SP" : Grd("StoPnt", R0).Value = "1"
                                        Grd("RawNor", R0).Value = "5000" : Grd("RawEas", R0).Value = "1000" : Grd("RawElv", R0).Value = "100"
                                        ' The first shot runs from 1 to 2 with AZ. The second runs
                                        ' from 2 to 3 with an empty angle type and the same 45 and
                                        ' 100.
                                        For Each Shot As String() In {New String() {"1", "2", "AZ"}, New String() {"2", "3", ""}}
                                            Dim R As Integer = Grd.Rows.Add()
                                            Grd("ShtCod", R).Value = "TR" : Grd("OccPnt", R).Value = Shot(0) : Grd("StoPnt", R).Value = Shot(1)
                                            Grd("AngTyp", R).Value = Shot(2) : Grd("HorAng", R).Value = "45" : Grd("VerAng", R).Value = ""
                                            Grd("SlpDis", R).Value = "100" : Grd("InsHgt", R).Value = "0" : Grd("RodHgt", R).Value = "0"
                                        Next
                                        F.CalCrd.PerformClick()
                                        ' Row 2 is the second shot, since row 0 is the start point
                                        ' and row 1 the first shot.
                                        Raw = CStr(Grd("RawNor", 2).Value)
                                    End Sub)
        Assert.Equal("", Raw)
    End Sub

    ' PntAddTrv, raw file read (Open): a PRJ file's last group, with no AC line after it, still gives its row (points 1 and 2);
    ' an SDR22 shot's slope distance is its 10-wide field, 100 (not 0 from a 16-wide cut into the vertical angle); a GSI
    ' record with a zero word 81 reads easting 0.000 (not an error).
    <Theory>
    <InlineData("raw.prj", "AC,OS|PN,1|XC,5000|YC,1000|ZC,100|AC,SS|PN,2|HZ,45.0000", "StoPnt", "1,2")>
    <InlineData("raw.sdr", "00NMSDR22 V03-05|09F100010002   100.000   90.0000   45.0000IP", "SlpDis", "100")>
    <InlineData("raw.gsi", "11....+00000001 81..10+00000000 82..10+00002000 83..10+00010000 ", "RawEas", "0.000")>
    Public Sub TraverseRawFileRead(ByVal Nam As String, ByVal Txt As String, ByVal Col As String, ByVal Expected As String)
        TestHost.NewDrawing()
        ' The GUID prefix gives each case a unique file name that still ends in the case's name
        ' and extension.
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & Nam)
        ' In the test data "|" stands for a line break, so each one becomes CRLF, and a final CRLF
        ' ends the last line.
        IO.File.WriteAllText(Fil, Txt.Replace("|", vbCrLf) & vbCrLf)
        Dim Got As String = ""
        ' The file is queued before the dialog opens, to be taken when TbrOpn asks for a raw file.
        FormDriver.AnswerNextFileDialog(Fil)
        Drive(New PntAddTraverse(), Sub(F)
                                        F.TbrOpn.PerformClick()
                                        Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "WrkGrd")
                                        ' The chosen column of every real row is joined with
                                        ' commas, and CStr gives "" for an empty cell.
                                        Got = String.Join(",", Grd.Rows.Cast(Of DataGridViewRow).Where(Function(R) Not R.IsNewRow).Select(Function(R) CStr(R.Cells(Col).Value)))
                                    End Sub)
        Assert.Equal(Expected, Got)
    End Sub

    ' PntCogBlk: group _All Points into block PB (its tags matched to the fields by name): one insert at each point, attributes filled;
    ' RAWDESCRIPTION and FULLDESCRIPTION take the point's raw and full description (no description keys: both the raw one),
    ' and the field FullDescription falls to the tag DESCRIPTION by name containment.
    <Theory>
    <InlineData("POINT ELEVATION", "TREE", "POLE", "10,20 POINT=1 ELEVATION=30", "11,21 POINT=2 ELEVATION=31.5")>
    <InlineData("POINT FULLDESCRIPTION RAWDESCRIPTION", "MH 3", "CB 9", "10,20 POINT=1 FULLDESCRIPTION=MH 3 RAWDESCRIPTION=MH 3", "11,21 POINT=2 FULLDESCRIPTION=CB 9 RAWDESCRIPTION=CB 9")>
    <InlineData("POINT ELEVATION RAWDESCRIPTION DESCRIPTION", "FH 12", "VLV", "10,20 POINT=1 ELEVATION=30 RAWDESCRIPTION=FH 12 DESCRIPTION=FH 12", "11,21 POINT=2 ELEVATION=31.5 RAWDESCRIPTION=VLV DESCRIPTION=VLV")>
    Public Sub CogoPointsToBlocks(ByVal Tags As String, ByVal Des1 As String, ByVal Des2 As String, ByVal Exp1 As String, ByVal Exp2 As String)
        Dim Doc As Document = TestHost.NewDrawing()
        ' Points 1 and 2 sit at 10,20,30 and 11,21,31.5 with the case's two descriptions.
        AddCogos(Doc, {10, 20, 30, Des1}, {11, 21, 31.5, Des2})
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = CType(T.GetObject(Doc.Database.BlockTableId, OpenMode.ForWrite), BlockTable)
            Dim BlkDef As New BlockTableRecord() With {.Name = "PB"}
            Bt.Add(BlkDef) : T.AddNewlyCreatedDBObject(BlkDef, True)
            ' Each space-separated tag becomes an attribute definition in block PB. Its prompt
            ' equals its tag and its default text is empty.
            For Each Tag As String In Tags.Split(" "c)
                Dim Att As New AttributeDefinition(Point3d.Origin, "", Tag, Tag, ObjectId.Null)
                BlkDef.AppendEntity(Att) : T.AddNewlyCreatedDBObject(Att, True)
            Next
            T.Commit()
        End Using
        Drive(New PntCogoBlock(), Sub(F)
                                      F.GrpLst.SelectedItem = "_All Points"
                                      F.BlkNam.SelectedItem = "PB"
                                      F.Accept.PerformClick()
                                  End Sub)
        Dim Got As New List(Of String)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForRead), BlockTableRecord)
            For Each Oid As ObjectId In Ms
                ' TryCast skips any model-space entity that is not an insert.
                Dim Br As BlockReference = TryCast(T.GetObject(Oid, OpenMode.ForRead), BlockReference)
                If Br Is Nothing Then Continue For
                Dim Txt As New List(Of String)
                For Each AttOid As ObjectId In Br.AttributeCollection
                    Dim Ar As AttributeReference = CType(T.GetObject(AttOid, OpenMode.ForRead), AttributeReference)
                    ' ELEVATION text is parsed and reformatted with "0.###", so "30.000" and "30"
                    ' both read as "30" and 31.5 as "31.5". The other tags are compared exactly as
                    ' written.
                    Txt.Add(Ar.Tag & "=" & If(Ar.Tag = "ELEVATION", CDbl(Ar.TextString).ToString("0.###"), Ar.TextString))
                Next
                ' Each insert becomes its position to three decimals followed by its tags in
                ' attribute order.
                Got.Add(String.Format("{0:0.###},{1:0.###} {2}", Br.Position.X, Br.Position.Y, String.Join(" ", Txt)))
            Next
            T.Commit()
        End Using
        ' After the ordinal sort "10,20 …" precedes "11,21 …", matching Exp1 then Exp2.
        Assert.Equal({Exp1, Exp2}, Got.OrderBy(Function(S) S).ToArray())
    End Sub

    ' PntDwgImp: a drawing saved with two COGO points, chosen through the file dialog, lists both points and its point groups (no accept button, so nothing imported).
    <Fact>
    Public Sub DwgImportListsPoints()
        Dim Src As Document = TestHost.NewDrawing()
        ' Explicit Object arrays of Doubles make points 1 and 2, described MH and TR.
        AddCogos(Src, New Object() {10.0, 20.0, 1.0, "MH"}, New Object() {30.0, 40.0, 2.0, "TR"})
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath(), "pdi-src.dwg")
        Src.Database.SaveAs(Fil, DwgVersion.Current)
        TestHost.NewDrawing()
        Drive(New PntDwgImport(), Sub(F)
                                      FormDriver.AnswerNextFileDialog(Fil)
                                      F.DwgSel.PerformClick()
                                      Assert.Equal(Fil, F.DwgFil.Text)
                                      Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "PntGrd")
                                      ' Column 1 of the point grid holds the numbers, which must
                                      ' be 1 and 2 in that order.
                                      Assert.Equal(New String() {"1", "2"}, Grd.Rows.Cast(Of DataGridViewRow)().Where(Function(R) Not R.IsNewRow).Select(Function(R) CStr(R.Cells(1).Value)).ToArray())
                                      Assert.Contains("_All Points", Ctl(Of ListBox)(F, "GrpLst").Items.Cast(Of String)())
                                      ' The dialog has no accept button, so Close ends it and
                                      ' ShowModalDialog returns without importing anything.
                                      F.Close()
                                  End Sub)
    End Sub

End Class
