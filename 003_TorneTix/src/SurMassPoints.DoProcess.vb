' Runs the mass-points job for the form. Each file listed in PrcGrd is read and its points are
' kept by class or by the boundary extents. When the file's coordinate system differs from DwgCod,
' the points are reprojected. Every kept point is appended to one temporary binary file as a class
' byte followed by X, Y and Z doubles. The enabled filter routines then rework that file, and the
' remaining OutTot records are read back once into the chosen output: a cloud file, a TIN or grid
' file, a grid imported into the drawing, drawing points on class layers, or a Civil TIN surface.
' OutTot is the record count every reader relies on, and GenSystem.DoEvents after each status step
' lets the form and editor repaint.
Imports DotNetSupp

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class SurMassPoints
    Inherits System.Windows.Forms.Form

#Region "Properties"


#End Region

#Region "Control Methods"


#End Region

#Region "Data Processing"

    ''' <summary>
    ''' Reads PrcGrd, ClaGrd and the option controls, plus shared form state BndPts, BndExt, DwgCod,
    ''' OutFmt, FilOpt and BrkLst. On its normal path it ends with PrcAct False, the button text
    ''' back to "Start" and its temp file deleted.
    ''' </summary>
    Private Sub DoProcess()

        ' Raw is True only when none of the five filter options (boundary, distance, elevation,
        ' interval, factor) is checked, and then the whole filtering pass is skipped.
        Dim Raw As Boolean = False
        If Not BndApp.Checked Then
            If Not DisApp.Checked Then
                If Not ElvApp.Checked Then
                    If Not IntApp.Checked Then
                        If Not FacApp.Checked Then
                            Raw = True
                        End If
                    End If
                End If
            End If
        End If

        ' The grid row index doubles as the class code: row i checked means class i is kept. It is
        ' stored as Byte to match the class byte later compared against each LAS point's mapped
        ' classification.
        Dim lCodLst As New List(Of Byte)
        For i As Integer = 0 To ClaGrd.RowCount - 1
            If ClaGrd(0, i).Value = True Then lCodLst.Add(i)
        Next

        ' With a boundary in use, BndExt keeps its XY extent. Its Z range becomes the elevation
        ' window when elevation filtering is on, or is left unbounded so only XY counts. Example:
        ' ElvMin 100 and ElvMax 250 give a box from (minX, minY, 100) to (maxX, maxY, 250).
        If BndApp.Checked AndAlso BndPts.Count > 0 Then
            Dim KeyElvMin As Double = IIf(ElvApp.Checked, ElvMin.Value, Double.MinValue)
            Dim KeyElvMax As Double = IIf(ElvApp.Checked, ElvMax.Value, Double.MaxValue)
            Dim min As New Point3d(BndExt.MinPoint.X, BndExt.MinPoint.Y, KeyElvMin)
            Dim max As New Point3d(BndExt.MaxPoint.X, BndExt.MaxPoint.Y, KeyElvMax)
            BndExt = New Extents3d(min, max)
        Else
            ' Without a usable boundary the extents are reset with Initialize. How the later
            ' Overlaps and Encloses calls treat that reset box is decided by SupExtExtents3d.
            BndExt.Initialize()
        End If

        ' OutCld holds the mapped class of the current LAS point. OutTot counts records written to
        ' the temp file across all files and is the count every later reader consumes.
        Dim OutCld As Byte = 0
        Dim OutTot As UInteger = 0
        Dim StaTim As Date = Now
        ' GetTempFileName creates an empty file. The writer below reopens it with FileMode.Create,
        ' which truncates it, and the file is deleted at the end of the method.
        Dim LasFil As String = System.IO.Path.GetTempFileName()

        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading [" & PrcGrd.RowCount.ToString & "] File(s) ... ", False)
        GenSystem.DoEvents()

        ' Kept points from every file go into this one stream as a class byte then X, Y and Z
        ' doubles. Each reader later takes one byte and three doubles per record, in that order.
        Using BW As New System.IO.BinaryWriter(System.IO.File.Open(LasFil, System.IO.FileMode.Create))
            For i As Integer = 0 To PrcGrd.Rows.Count - 1

                ' Scrolls to and selects the row being processed, and DoEvents lets the grid
                ' repaint before the file is read.
                PrcGrd.FirstDisplayedScrollingRowIndex = i
                PrcGrd.Rows(i).Selected = True
                GenSystem.DoEvents()

                Dim FilNam As String = PrcGrd("FilNam", i).Value
                Dim PthNam As String = PrcGrd("PthNam", i).Value
                Dim CrdSys As String = PrcGrd("CrdSys", i).Value
                Dim FilNme As String = PthNam & "\" & FilNam

                ' PrcAct is checked before each file, and once it is False the loop exits. Records
                ' already written still go through filtering and output below.
                If PrcAct Then

                    Dim LasPts As Integer = 0
                    Dim TotPts As Integer = 0
                    Dim PtsStr = Now
                    Dim Project As ProjectX = Nothing
                    ' A ProjectX is made only when both codes are valid and differ, ignoring case;
                    ' otherwise points stay in the file's own coordinates. It is disposed once
                    ' this file is done.
                    If DotNetSupp.GenStrings.IsValid(CrdSys) AndAlso DotNetSupp.GenStrings.IsValid(DwgCod) Then
                        If Not CrdSys.ToUpper.Equals(DwgCod.ToUpper) Then Project = New ProjectX(CrdSys, DwgCod)
                    End If

                    StaLab.Text = FilNme
                    Select Case System.IO.Path.GetExtension(FilNme).ToUpper

                        Case ".LAS", ".LAZ"

                            OutCld = 0

                            Dim LazRed As New LASzip.Net.laszip
                            ' The header bounds are transformed like the points so the overlap
                            ' test compares in drawing coordinates. A file whose box misses
                            ' BndExt, or that opens with a non-zero LazErr, contributes no points
                            ' and its TotPts stays 0.
                            Dim LazErr As Integer = LazRed.open_reader(FilNme, True)
                            Dim BegPnt As New Point3d(LazRed.header.min_x, LazRed.header.min_y, LazRed.header.min_z)
                            Dim EndPnt As New Point3d(LazRed.header.max_x, LazRed.header.max_y, LazRed.header.max_z)
                            If Project IsNot Nothing Then
                                Project.TransformPoint(BegPnt)
                                Project.TransformPoint(EndPnt)
                            End If

                            If LazErr = 0 AndAlso SupExtExtents3d.Overlaps(BndExt, New Extents3d(BegPnt, EndPnt), True) Then

                                ' The legacy point count is used unless it is zero, in which case
                                ' the header's extended count is taken instead.
                                Dim LasTot As UInteger = LazRed.header.number_of_point_records
                                If LasTot = 0 Then LasTot = LazRed.header.extended_number_of_point_records

                                Dim LazPnt(2) As Double
                                For j As Integer = 0 To LasTot - 1

                                    LazRed.read_point()
                                    LazRed.get_coordinates(LazPnt)

                                    ' Each classification is mapped through
                                    ' CloudSupport.ClassValue and kept only when that value is a
                                    ' checked row index in lCodLst. LAS points are not tested one
                                    ' by one against BndExt here, so any boundary or elevation
                                    ' trimming of them is left to the filter pass.
                                    OutCld = CloudSupport.ClassValue(LazRed.point.classification)
                                    If lCodLst.Contains(OutCld) Then

                                        If Project IsNot Nothing Then Project.TransformXYZ(LazPnt(0), LazPnt(1), LazPnt(2))
                                        ' The record order (class, X, Y, Z) must match every
                                        ' reader in the output branches.
                                        Call GenBinary.WriteByte(BW, OutCld, 1)
                                        Call GenBinary.WriteDouble(BW, LazPnt(0), 1)
                                        Call GenBinary.WriteDouble(BW, LazPnt(1), 1)
                                        Call GenBinary.WriteDouble(BW, LazPnt(2), 1)

                                        ' Progress is kept-so-far over the file total, taken
                                        ' before the increment: with 1,000 records and 250 kept so
                                        ' far it reports 25.
                                        Call UpdatePerc(LasPts / LasTot * 100)
                                        LasPts += 1

                                    End If
                                Next


                                ' TotPts reports the file's record count, not how many were kept.
                                ' LasPts holds the kept count that is added to OutTot.
                                TotPts = LasTot

                            End If

                            ' The reader is closed whether or not the file qualified.
                            LazRed.close_reader()
                            LazRed = Nothing

                            OutTot += LasPts

                        Case Else

                            'read points
                            Dim ImpStr As Date = Now
                            Dim SurPts As New List(Of Point3d)
                            Dim InpFil As String = System.IO.Path.GetFileNameWithoutExtension(FilNme)
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Importing [" & InpFil & "] ... ", False)
                            GenSystem.DoEvents()
                            ' The extension is checked against each support class's import filters
                            ' in order: cloud, grid, then TIN. An unmatched extension leaves
                            ' SurPts empty, so the file adds nothing.
                            If GenSystem.ExtContains(CloudSupport.CldImportFilters, System.IO.Path.GetExtension(FilNme)) Then
                                Using CldObj As New CloudFile
                                    Call CldObj.Import(FilNme, False)
                                    SurPts = CldObj.Points(1)
                                End Using
                            ElseIf GenSystem.ExtContains(GridSupport.GrdImportFilters, System.IO.Path.GetExtension(FilNme)) Then
                                Dim GrdObj As New GridFile
                                Call GrdObj.Import(FilNme, False)
                                SurPts = GrdObj.Points(1)
                                GrdObj = Nothing
                            ElseIf GenSystem.ExtContains(TinSupport.TinImportFilters, System.IO.Path.GetExtension(FilNme)) Then
                                Dim TinObj As New TinFile
                                Call TinObj.Import(FilNme, False)
                                SurPts = TinObj.Points
                                TinObj = Nothing
                            End If
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Importing [" & InpFil & "] ... " & Now.Subtract(ImpStr).TotalSeconds.ToString("0.000 Seconds"), True)
                            GenSystem.DoEvents()

                            'evaluate points, inclusive of boundary
                            If SurPts.Count > 0 Then
                                Dim EvlStr = Now
                                Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating:", SurPts.Count)
                                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating [" & InpFil & "] ... ", False)
                                GenSystem.DoEvents()
                                ' Unlike LAS points, these are tested one by one against BndExt
                                ' (inclusive) after any reprojection, and no class filter applies.
                                ' Each is written with class byte 0, which the point output places
                                ' on the master layer.
                                For Each CurPnt As Point3d In SurPts
                                    If Project IsNot Nothing Then Project.TransformPoint(CurPnt)
                                    If SupExtExtents3d.Encloses(BndExt, CurPnt, True) Then
                                        Call GenBinary.WriteByte(BW, 0, 1)
                                        Call GenBinary.WriteDouble(BW, CurPnt.X, 1)
                                        Call GenBinary.WriteDouble(BW, CurPnt.Y, 1)
                                        Call GenBinary.WriteDouble(BW, CurPnt.Z, 1)
                                        LasPts += 1
                                    End If
                                    ' ProgressBump runs for every point, kept or not, so the bar
                                    ' reaches SurPts.Count.
                                    Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                Next
                                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating [" & InpFil & "] ... " & Now.Subtract(EvlStr).TotalSeconds.ToString("0.000 Seconds"), True)
                                Call GenSystem.DoEvents()
                                Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                            End If

                            ' TotPts is the imported count, whether the points were kept or not.
                            TotPts = SurPts.Count
                            OutTot += LasPts

                    End Select

                    ' Shows the file's source point count with thousands separators.
                    PrcGrd("TotPts", i).Value = TotPts.ToString("N0")
                    PrcGrd.Rows(i).Selected = False
                    If Project IsNot Nothing Then
                        Project.Dispose()
                        Project = Nothing
                    End If

                Else

                    Exit For

                End If

                ' Overall progress after each file: with 3 files, finishing the second gives
                ' CInt(2 / 3 * 100) = 67.
                GenForms.SetValue(OvrPro, CInt((i + 1) / PrcGrd.RowCount * 100))
                GenForms.SetValue(CurPro, 100)
                GenSystem.DoEvents()

            Next
            BW.Close()
        End Using

        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading [" & PrcGrd.RowCount.ToString & "] File(s) ...  " & Now.Subtract(StaTim).TotalSeconds.ToString("0.000 Seconds"), True)
        Call GenSystem.DoEvents()

        GenForms.SetValue(OvrPro, 100)

        ' An OutTot of zero here means no file yielded a record, which leads to the "No Qualifying
        ' Points Found" message.
        If OutTot > 0 Then

            'filter points (bnd,dis,int,ele,fac)
            If Not Raw Then
                'filter points

                Dim FltStr = Now
                StaLab.Text = "Filtering Points ..."
                Dim CurMsg As String = "DS> Filtering [" & OutTot.ToString("N0") & "] Points ... "
                Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), CurMsg, False)
                Call GenSystem.DoEvents()

                ' Filters run in a fixed order on the temp file, each given LasFil and OutTot:
                ' boundary, distance, elevations, factor, then throwout. The factor filter needs a
                ' selection past index 0 and the throwout filter a positive IntVal, so either
                ' option can be checked and still filter nothing.
                If BndApp.Checked AndAlso BndPts.Count > 0 Then Call FilterBoundary(LasFil, OutTot)
                If DisApp.Checked Then Call FilterDistance(LasFil, OutTot)
                If ElvApp.Checked Then Call FilterElevations(LasFil, OutTot)
                If FacApp.Checked AndAlso FacOpt.SelectedIndex > 0 Then Call FilterFactor(LasFil, OutTot)
                If IntApp.Checked AndAlso CDbl(IntVal.Value) > 0 Then Call FilterThrowout(LasFil, OutTot)

                Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), CurMsg & Now.Subtract(FltStr).TotalSeconds.ToString("0.000 Seconds"), True)
                Call GenSystem.DoEvents()

            End If

            'create output, record status, report messages
            LstPer = 0

            ' OutTot is tested again because the filter routines receive it. If they bring it to
            ' zero, the "No Qualifying Points Remain" message replaces any output.
            If OutTot > 0 Then

                If OutFil.Checked Then

                    ' An OutFmt of "CLD" copies records straight into a CloudFile and keeps the
                    ' class byte; any other OutFmt builds a triangulated surface first.
                    If OutFmt = "CLD" Then

                        'save points to cld file
                        Dim SavStr As Date = Now
                        StaLab.Text = "Saving Points ..."
                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Saving (" & OutTot.ToString("N0") & ") Points ...", False)
                        Call GenSystem.DoEvents()

                        Using CldFil As New CloudFile
                            Using BR As New System.IO.BinaryReader(System.IO.File.Open(LasFil, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                                For i As Integer = 0 To OutTot - 1
                                    Dim CP As New CloudSupport.CloudPoint
                                    ' Each cloud point gets S = 1 and the class byte read from its
                                    ' record.
                                    CP.S = 1
                                    CP.C = BR.ReadByte
                                    CP.X = BR.ReadDouble
                                    CP.Y = BR.ReadDouble
                                    CP.Z = BR.ReadDouble
                                    CldFil.Add(CP)
                                Next
                                BR.Close()
                            End Using

                            ' The cloud is exported to the ExtFil path only after all OutTot
                            ' records are added.
                            CldFil.Export(ExtFil.Text)
                        End Using
                        GenForms.SetValue(OutPro, 100)
                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Saving (" & OutTot.ToString("N0") & ") Points ... " & Now.Subtract(SavStr).TotalSeconds.ToString("0.000 Seconds"), True)
                        Call GenSystem.DoEvents()

                    Else


                        'create regular surface file
                        Dim FilStr As Date = Now
                        StaLab.Text = "Creating Surface File ..."
                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating Surface File ... ", False)
                        Call GenSystem.DoEvents()

                        Dim NewPts As New List(Of Point3d)
                        Using BR As New System.IO.BinaryReader(System.IO.File.Open(LasFil, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                            For i As Integer = 0 To OutTot - 1
                                ' The class byte is read and dropped to stay aligned with the
                                ' records, since surfaces use only X, Y and Z.
                                BR.ReadByte()
                                Dim XP As Double = BR.ReadDouble
                                Dim YP As Double = BR.ReadDouble
                                Dim ZP As Double = BR.ReadDouble
                                NewPts.Add(New Point3d(XP, YP, ZP))
                            Next
                            BR.Close()
                        End Using

                        Dim NewSur As New SurfaceModel.TinSurface
                        NewSur.SetPoints(NewPts)
                        ' Build runs after SetPoints and before ApplyBoundaries and the save,
                        ' because those steps work on the triangulated model.
                        NewSur.Build(True)

                        'Boundary Processing
                        If BndApp.Checked AndAlso BndPts.Count > 0 Then
                            Dim BndSet As New List(Of KeyValuePair(Of Integer, List(Of Point3d)))
                            ' The single boundary polygon BndPts is passed with key 1.
                            BndSet.Add(New KeyValuePair(Of Integer, List(Of Point3d))(1, BndPts))
                            NewSur.ApplyBoundaries(BndSet)
                        End If

                        ' Only "TIN" and "GRD" write a file here; any other OutFmt reaching this
                        ' branch builds the surface but saves nothing.
                        If OutFmt = "TIN" Then
                            NewSur.SaveFile(ExtFil.Text, 0)
                        ElseIf OutFmt = "GRD" Then
                            ' The grid spans the triangulated surface's extents with a cell size
                            ' of GrdSiz and is keyed by GenDateTime.DateTimeKey.
                            ' ApplyTriangulation fills it from the TIN before it is saved with
                            ' FilOpt.
                            Dim NewGrd As New SurfaceModel.GridSurface(GenDateTime.DateTimeKey(Nothing), New Extents3d(NewSur.Extents.MinPoint, NewSur.Extents.MaxPoint), CDbl(GrdSiz.Value))
                            NewGrd.PrjCod = Project.DwgCodeGet()
                            NewGrd.ApplyTriangulation(NewSur)
                            NewGrd.SaveFile(ExtFil.Text, FilOpt)
                            NewGrd = Nothing
                        End If
                        GenForms.SetValue(OutPro, 100)

                        'return memory
                        NewSur = Nothing
                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating Surface File ... " & Now.Subtract(FilStr).TotalSeconds.ToString("0.000 Seconds"), True)
                        Call GenSystem.DoEvents()

                    End If

                ElseIf OutGrd.Checked Then

                    ' Builds the same TIN and grid as the file branch, but saves the grid to a
                    ' temporary .asc file and imports it into the drawing under the GrdNam name.
                    Dim GrdStr As Date = Now
                    StaLab.Text = "Creating Surface File ..."
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating Surface File ... ", False)
                    Call GenSystem.DoEvents()

                    'create regular surface file
                    Dim NewPts As New List(Of Point3d)
                    Using BR As New System.IO.BinaryReader(System.IO.File.Open(LasFil, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                        For i As Integer = 0 To OutTot - 1
                            BR.ReadByte()
                            Dim XP As Double = BR.ReadDouble
                            Dim YP As Double = BR.ReadDouble
                            Dim ZP As Double = BR.ReadDouble
                            NewPts.Add(New Point3d(XP, YP, ZP))
                        Next
                        BR.Close()
                    End Using

                    Dim NewSur As New SurfaceModel.TinSurface
                    NewSur.SetPoints(NewPts)
                    NewSur.Build(True)

                    'Boundary Processing
                    If BndApp.Checked AndAlso BndPts.Count > 0 Then
                        Dim BndSet As New List(Of KeyValuePair(Of Integer, List(Of Point3d)))
                        BndSet.Add(New KeyValuePair(Of Integer, List(Of Point3d))(1, BndPts))
                        NewSur.ApplyBoundaries(BndSet)
                    End If

                    Dim NewGrd As New SurfaceModel.GridSurface(GenDateTime.DateTimeKey(Nothing), New Extents3d(NewSur.Extents.MinPoint, NewSur.Extents.MaxPoint), CDbl(GrdSiz.Value))
                    NewGrd.ApplyTriangulation(NewSur)
                    ' GetTempFileName creates its own empty file, so both that base file and the
                    ' derived .asc path are deleted after the import.
                    Dim TmpBas As String = System.IO.Path.GetTempFileName
                    Dim TmpFil As String = TmpBas & ".asc"
                    NewGrd.SaveFile(TmpFil, 0)
                    ' ImportGrid runs inside a transaction on the active database, which is
                    ' committed once the import returns.
                    Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Call Surfaces.ImportGrid(TmpFil, GrdNam.Text, "")
                        Trans.Commit()
                    End Using
                    System.IO.File.Delete(TmpFil)
                    System.IO.File.Delete(TmpBas)
                    NewGrd = Nothing

                    GenForms.SetValue(OutPro, 100)

                    'return memory
                    NewSur = Nothing
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating Surface File ... " & Now.Subtract(GrdStr).TotalSeconds.ToString("0.000 Seconds"), True)
                    Call GenSystem.DoEvents()


                ElseIf OutPts.Checked Then

                    'create new points
                    Dim LasPct As Integer = 0
                    Dim NewStr As Date = Now
                    StaLab.Text = "Creating Points ..."
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating (" & OutTot.ToString("N0") & ") Points ...", False)
                    Call GenSystem.DoEvents()
                    Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        ' Model space is opened for write inside the transaction so every new
                        ' point can be appended before the single commit.
                        Dim BlkTab As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                        'create layers for selected classes
                        Dim CodLst As New Dictionary(Of Byte, ObjectId)
                        ' One layer is made per checked class row, named from column 2 and
                        ' coloured from column 3, and keyed by the row index as the class code.
                        For i As Integer = 0 To ClaGrd.RowCount - 1
                            If ClaGrd(0, i).Value = True Then
                                Dim LayNam As String = ClaGrd(2, i).Value
                                Dim LayCol As String = ClaGrd(3, i).Value
                                Dim LayOid As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, LayNam, LayCol)
                                CodLst.Add(i, LayOid)
                            End If
                        Next

                        ' The master layer named in PntLay takes every point whose class is 0 or
                        ' has no class layer.
                        Dim MasLay As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, PntLay.Text, -1)
                        Using BRxx As New System.IO.BinaryReader(System.IO.File.Open(LasFil, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                            For i As Integer = 0 To OutTot - 1

                                Dim CL As Byte = BRxx.ReadByte
                                Dim XP As Double = BRxx.ReadDouble
                                Dim YP As Double = BRxx.ReadDouble
                                Dim ZP As Double = BRxx.ReadDouble

                                Using DP As New DBPoint
                                    DP.SetDatabaseDefaults()
                                    DP.Position = New Point3d(XP, YP, ZP)
                                    DP.LayerId = MasLay
                                    ' Colour index 256 is ByLayer, so each point shows its layer's
                                    ' colour.
                                    DP.ColorIndex = 256
                                    ' Class 0, which covers all points from non-LAS files, stays
                                    ' on the master layer. Other classes move to their class layer
                                    ' when one was made.
                                    If CL > 0 Then If CodLst.ContainsKey(CL) Then DP.LayerId = CodLst(CL)
                                    BlkTab.AppendEntity(DP)
                                    Trans.AddNewlyCreatedDBObject(DP, True)
                                End Using

                                ' The bar is set only when the whole percent changes. With 1,000
                                ' points, indices 500 to 504 all give 50, so only the first of
                                ' them updates it.
                                LasPct = CInt(i / OutTot * 100)
                                If Not LasPct = LstPer Then
                                    GenForms.SetValue(OutPro, LasPct)
                                    LstPer = LasPct
                                End If

                            Next
                            BRxx.Close()
                        End Using

                        GenForms.SetValue(OutPro, 100)
                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating (" & OutTot.ToString("N0") & ") Points, Committing ...", False)
                        Call GenSystem.DoEvents()
                        ' All points are committed in one transaction after the temp file has been
                        ' read through.
                        Trans.Commit()
                    End Using

                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating (" & OutTot.ToString("N0") & ") Points ... " & Now.Subtract(NewStr).TotalSeconds.ToString("0.000 Seconds"), True)
                    Call GenSystem.DoEvents()

                ElseIf OutTin.Checked Then

                    'create civil 3D surface
                    Dim TinStr As Date = Now

                    'extract data from temp file into memory
                    Dim PntLst As New List(Of Point3d)
                    StaLab.Text = "Preparing Data ..."
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Preparing Data (" & OutTot.ToString("N0") & ") Points ... ", False)
                    Call GenSystem.DoEvents()
                    Using BRxx As New System.IO.BinaryReader(System.IO.File.Open(LasFil, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                        For i As Integer = 0 To OutTot - 1
                            Dim CL As Byte = BRxx.ReadByte
                            Dim XP As Double = BRxx.ReadDouble
                            Dim YP As Double = BRxx.ReadDouble
                            Dim ZP As Double = BRxx.ReadDouble
                            PntLst.Add(New Point3d(XP, YP, ZP))
                        Next
                        BRxx.Close()
                    End Using

                    ' Duplicate points are purged before the list becomes TIN vertices. OutTot is
                    ' not changed, so the messages still show the count before purging.
                    Call SupExtPoint3d.PurgeDups(PntLst, False)
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Preparing Data (" & OutTot.ToString("N0") & ") Points ... " & Now.Subtract(TinStr).TotalSeconds.ToString("0.000 Seconds"), True)
                    Call GenSystem.DoEvents()

                    'begin transaction
                    Dim surStr As Date = Now
                    StaLab.Text = "Creating TinSurface ..."
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating TinSurface (" & OutTot.ToString("N0") & ") Points ... ", False)
                    Call GenSystem.DoEvents()
                    Dim CivDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                    Dim HostDwg As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                    Using HostTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = HostDwg.TransactionManager.StartTransaction()
                        ' The "Border Only" surface style is added to the document when absent, so
                        ' the lookup by that name on the next line finds it.
                        If Not Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.Styles.SurfaceStyles.Contains("Border Only") Then Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.Styles.SurfaceStyles.Add("Border Only")

                        Dim styeid As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.Styles.SurfaceStyles("Border Only")


                        ' TinSurface.Create returns the new surface's id, which is opened for
                        ' write to set its description and data.
                        Dim surcolid As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.Civil.DatabaseServices.TinSurface.Create(TinNam.Text, styeid)
                        Dim tinsur As Autodesk.Civil.DatabaseServices.TinSurface = CType(surcolid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.TinSurface)
                        tinsur.Description = "Imported Using AlreMex Mass Points Processor"
                        tinsur.AddVertices(SupExtPntCollection.ToCollection(PntLst))
                        If BrkLst.Count > 0 Then
                            Dim BrkPrm As Dictionary(Of String, Double) = Surfaces.BreaklineParms()
                            ' Breaklines from BrkLst are added with mid-ordinate, maximum
                            ' distance, weeding distance and weeding angle taken from
                            ' Surfaces.BreaklineParms. That dictionary must supply the keys
                            ' MidOrd, MaxDis, WedDis and WedAng.
                            Call tinsur.BreaklinesDefinition.AddStandardBreaklines(SupExtObjectId.ToCollection(BrkLst), BrkPrm("MidOrd"), BrkPrm("MaxDis"), BrkPrm("WedDis"), BrkPrm("WedAng"))
                        End If
                        ' Unlike the other outputs, this boundary is added whenever BndPts has
                        ' points, without checking BndApp. It is a data clip boundary with a
                        ' mid-ordinate distance of 0.1.
                        If BndPts.Count > 0 Then
                            tinsur.BoundariesDefinition.AddBoundaries(SupExtPntCollection.ToCollection(BndPts), 0.1, Autodesk.Civil.SurfaceBoundaryType.DataClip, True)
                        End If

                        'in debug, use contours and triangles
                        If System.Diagnostics.Debugger.IsAttached Then
                            ' Only under an attached debugger is the style switched to "Contours
                            ' and Triangles", and only when that style exists; otherwise "Border
                            ' Only" stays.
                            For Each CurId As Autodesk.AutoCAD.DatabaseServices.ObjectId In Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.Styles.SurfaceStyles
                                Dim SurSty As Autodesk.Civil.DatabaseServices.Styles.SurfaceStyle = CurId.GetObject(OpenMode.ForRead)
                                If SurSty.Name = "Contours and Triangles" Then
                                    tinsur.StyleId = CurId
                                    Exit For
                                End If
                            Next
                        End If

                        ' Rebuild runs after the vertices, breaklines and boundary are added, and
                        ' before the commit.
                        tinsur.Rebuild()
                        HostTrans.Commit()
                    End Using

                    GenForms.SetValue(OutPro, 100)
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating TinSurface (" & OutTot.ToString("N0") & ") Points ... " & Now.Subtract(surStr).TotalSeconds.ToString("0.000 Seconds"), True)
                    Call GenSystem.DoEvents()

                End If

            Else : MsgBox("No Qualifying Points Remain", MsgBoxStyle.Exclamation, Me.Text)
            End If

        Else : MsgBox("No Qualifying Points Found", MsgBoxStyle.Exclamation, Me.Text)
        End If

        ' These closing messages run on every normal path, including after either "no points"
        ' message.
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> MassPoints Process Complete !!!", True)
        Call GenSystem.DoEvents()
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "", True)
        Call GenSystem.DoEvents()
        Call SupExtEditor.ActEdt.UpdateScreen()

        StaLab.Text = "Ready"
        PrcTog.Text = "Start"
        ' The temp file is removed and PrcAct cleared last, leaving the form ready for another
        ' run.
        System.IO.File.Delete(LasFil)
        PrcAct = False

    End Sub

#End Region

End Class
