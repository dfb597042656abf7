' This form samples an alignment at a list of stations and measures where each checked related
' figure crosses a line perpendicular to the alignment there. Choosing an alignment, either from
' AliLst or by picking one in the drawing, loads the shared AliInf, fills the info grid and the
' figure grid, and has BuildColumns give StaGrd one offset column and one elevation column per
' checked figure. Stations are typed, generated or loaded into StaGrd. StaPrc_Click then fills
' those columns and rebuilds the shared LinLst and PntLst. DrwLin_Click and DrwPnt_Click draw from
' those lists and are only enabled after processing, because BuildColumns and StaNew_Click disable
' them again.
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class AliSample

    '''' Instance Variables
    Private AliInf As Alignments.AlignInfo
    ''' <summary>
    ''' One cross line per processed station; StaPrc_Click refills it and DrwLin_Click draws it.
    ''' </summary>
    Private LinLst As New List(Of Segment)
    ''' <summary>
    ''' One pipe-delimited record per found crossing, laid out as name|X|Y|elevation|station|offset,
    ''' which DrwPnt_Click splits by index.
    ''' </summary>
    Private PntLst As New List(Of String)
    ''' <summary>
    ''' Registry subkey for the saved increment and search distance, and the key passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "AliSmpFig"

#Region " Toolbar Adds "

    ''' <summary>
    ''' With begin, end and increment filled, this generates a run of stations; with only begin
    ''' filled, it adds that single station. Either way the grid is sorted ascending on the station
    ''' column.
    ''' </summary>
    Private Sub AddPrc_Click(sender As Object, e As EventArgs) Handles AddPrc.Click

        If AddBeg.Text.Length > 0 AndAlso AddEnd.Text.Length > 0 AndAlso AddInc.Text.Length > 0 Then

            Dim BegSta As Double = DotNetSupp.GenStrings.ToDouble(AddBeg.Text)
            Dim EndSta As Double = DotNetSupp.GenStrings.ToDouble(AddEnd.Text)
            Dim IncLen As Double = DotNetSupp.GenStrings.ToDouble(AddInc.Text)
            ' A zero step would make the For loop below never finish. A negative step counts down
            ' only when the begin station is larger than the end station.
            If IncLen = 0 Then
                MsgBox("Increment must not be zero!", vbExclamation, Me.Text)
                Exit Sub
            End If

            ' With begin 0, end 800 and increment 50, this yields stations 0, 50, …, 800, each
            ' then filtered by the alignment range.
            For Station As Double = BegSta To EndSta Step IncLen
                ' Skips any station before the alignment start or whose distance from the start
                ' reaches its length.
                ' With BegSta 100 and TotLen 500, station 600 is skipped and 550 is kept. This
                ' requires an alignment to be loaded into AliInf first.
                If Station >= AliInf.BegSta AndAlso (Station - AliInf.BegSta) < AliInf.TotLen Then
                    ' The grid keeps its trailing new-row placeholder, so the row just added sits
                    ' at RowCount - 2. The result columns start as empty strings.
                    StaGrd.Rows.Add()
                    For i = 1 To StaGrd.ColumnCount - 1
                        StaGrd(i, StaGrd.RowCount - 2).Value = ""
                    Next
                    StaGrd(0, StaGrd.RowCount - 2).Value = Station
                End If
            Next
            SupExtDataGrid.Sort(StaGrd, 0, "A")

        ElseIf AddBeg.Text.Length > 0 AndAlso AddEnd.Text.Length = 0 Then

            ' A single station is added without the alignment range check and without blanking the
            ' result columns.
            StaGrd.Rows.Add()
            StaGrd(0, StaGrd.RowCount - 2).Value = DotNetSupp.GenStrings.ToDouble(AddBeg.Text)
            SupExtDataGrid.Sort(StaGrd, 0, "A")

        Else
            MsgBox("One or more fields are blank!", vbExclamation, Me.Text)
        End If

        StaGrd.CurrentCell = Nothing

    End Sub

#End Region

#Region " Form and Object Events "

    ''' <summary>
    ''' Lets the user pick the alignment in the drawing instead of the list. Its name is found by
    ''' matching the horizontal ObjectId against the alignment dictionary and written to AliLst,
    ''' which the rest of the form reads.
    ''' </summary>
    Private Sub AliPik_Click(sender As Object, e As EventArgs) Handles AliPik.Click

        Dim PtnOpt As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        PtnOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim PtnRes As Autodesk.AutoCAD.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PtnOpt)
        If PtnRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Dim Enm As Autodesk.AutoCAD.DatabaseServices.ObjectId = PtnRes.ObjectId
            Using SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                AliInf = Alignments.GetInfo(Enm)
                If AliInf.HorOid.IsValid Then
                    ' First throws if no dictionary entry has this ObjectId.
                    AliLst.Text = Alignments.GetDictionary.First(Function(Kvp) Kvp.Value = AliInf.HorOid).Key
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Alignment: " & AliInf.AliNam & " (" & _
                                            AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)
                End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Reloads everything that depends on the chosen alignment: the attribute grid, the
    ''' related-figure grid and the StaGrd result columns. The transaction stays open for the reads
    ''' made by the Alignments helpers.
    ''' </summary>
    Private Sub AliLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AliLst.SelectedIndexChanged

        Using SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            AliGrd.Rows.Clear()
            AliGrd.SuspendLayout()

            'get alignment information
            AliInf = Alignments.GetInfo(AliLst.Text)

            'add attributes to datagrid
            AliGrd.Rows.Add("Name:", AliInf.AliNam)
            AliGrd.Rows.Add("Site:", AliInf.AliSit)
            AliGrd.Rows.Add("BegSta:", AliInf.BegSta.ToString("N2"))
            AliGrd.Rows.Add("EndSta:", AliInf.EndSta.ToString("N2"))
            ' Length is EndSta minus BegSta; for example, 100 to 600 shows 500.00.
            AliGrd.Rows.Add("Length:", DotNetSupp.GenDouble.Subtract(AliInf.EndSta, AliInf.BegSta).ToString("N2"))
            AliGrd.Rows.Add("NumPts:", AliInf.NumPts.ToString())
            ' Northing is taken from Y and easting from X.
            AliGrd.Rows.Add("BegNor:", AliInf.BegPnt.Y.ToString("N2"))
            AliGrd.Rows.Add("BegEas:", AliInf.BegPnt.X.ToString("N2"))
            AliGrd.Rows.Add("EndNor:", AliInf.EndPnt.Y.ToString("N2"))
            AliGrd.Rows.Add("EndEas:", AliInf.EndPnt.X.ToString("N2"))
            AliGrd.Rows.Add("NorMin:", AliInf.ExtBox.MinPoint.Y.ToString("N2"))
            AliGrd.Rows.Add("NorMax:", AliInf.ExtBox.MaxPoint.Y.ToString("N2"))
            AliGrd.Rows.Add("EasMin:", AliInf.ExtBox.MinPoint.X.ToString("N2"))
            AliGrd.Rows.Add("EasMax:", AliInf.ExtBox.MaxPoint.X.ToString("N2"))
            AliGrd.Rows.Add("ElvMin:", AliInf.ExtBox.MinPoint.Z.ToString("N2"))
            AliGrd.Rows.Add("ElvMax:", AliInf.ExtBox.MaxPoint.Z.ToString("N2"))

            AliGrd.CurrentCell = Nothing
            AliGrd.ResumeLayout()

            FigGrd.Rows.Clear()

            Dim RelFig As New Dictionary(Of String, Autodesk.AutoCAD.DatabaseServices.ObjectId)(StringComparer.OrdinalIgnoreCase)
            RelFig = Alignments.RelatedFigures(AliInf.HorOid)

            For Each Key As KeyValuePair(Of String, Autodesk.AutoCAD.DatabaseServices.ObjectId) In RelFig
                ' Every figure starts checked, and the row Tag keeps its ObjectId so StaPrc_Click
                ' can open the figure later.
                Dim i As Integer = FigGrd.Rows.Add(True, Key.Key)
                FigGrd.Rows(i).Tag = Key.Value
            Next
            FigGrd.CurrentCell = Nothing

            ' Sorted by figure name, which also fixes the order of the result columns built next.
            SupExtDataGrid.Sort(FigGrd, 1, "A")

            ' Must follow the figure grid fill, because the columns come from the checked figure
            ' rows; any earlier results in StaGrd are discarded.
            BuildColumns()

        End Using

    End Sub

#End Region

#Region " Toolbar Buttons "

    ''' <summary>
    ''' Adds every stored cross line to model space inside one transaction, committing only after
    ''' all of them are added.
    ''' </summary>
    Private Sub DrwLin_Click(sender As Object, e As EventArgs) Handles DrwLin.Click

        If LinLst.Count > 0 Then

            Using Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                Using SpaceRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    For Each Item As Segment In LinLst
                        SupExtBlockRec.AddLine(SpaceRec, Item.BegPnt, Item.EndPnt)
                    Next
                End Using
                Trans.Commit()
            End Using

            SupExtEditor.Redraw(SupExtEditor.ActEdt, Nothing, 1)

            MsgBox("(" & LinLst.Count & ") Lines Drawn", vbInformation, Me.Text)

        Else
            MsgBox("No Lines Defined ... Process List First", vbExclamation, Me.Text)
        End If

    End Sub

    ''' <summary>
    ''' Turns each PntLst record into a survey point. Field 1 is easting, 2 northing, 3 elevation,
    ''' and the description is the formatted station followed by the offset. For example, a record
    ''' EP|1000|2000|50.5|1250|12.345 gives easting 1000, northing 2000, elevation 50.5 and a
    ''' description ending in 12.35.
    ''' </summary>
    Private Sub DrwPnt_Click(sender As Object, e As EventArgs) Handles DrwPnt.Click

        If PntLst.Count > 0 Then

            Dim Err As Boolean = False
            Dim PntAry As New List(Of SurveyPoint)

            Using Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                Dim SpaceRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                For Each Item As String In PntLst
                    Dim Arr = New List(Of String)(Item.Split("|"c))
                    Dim Pnt As New SurveyPoint
                    Pnt.Point = "<Auto>"
                    Pnt.Northing = DotNetSupp.GenStrings.ToDouble(Arr(2))
                    Pnt.Easting = DotNetSupp.GenStrings.ToDouble(Arr(1))
                    Pnt.Elevation = DotNetSupp.GenStrings.ToDouble(Arr(3))
                    Pnt.RawDescription = DotNetSupp.GenFormat.FmtStation(DotNetSupp.GenStrings.ToDouble(Arr(4)), 0) & " " & DotNetSupp.GenStrings.ToDouble(Arr(5)).ToString("N2")
                    ' Points go on whatever layer is current when the button is pressed.
                    Pnt.Layer = AcadApp.GetSystemVariable("CLAYER")
                    PntAry.Add(Pnt)
                Next
                ' Err is set when Points.Add returns a different number of results than the number
                ' of points it was given.
                Err = Not (Points.Add(PntAry, True, DotNetSupp.GenDateTime.DateTimeKey(Nothing)).Count = PntAry.Count)
                Trans.Commit()
                SupExtEditor.Redraw(SupExtEditor.ActEdt, Nothing, 1)
            End Using

            If Not Err Then
                MsgBox("(" & PntAry.Count & ") Points Drawn", vbInformation, Me.Text)
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Creating One or More Points !!!", True)
            End If

        Else
            MsgBox("No Points Defined ... Process List First", vbExclamation, Me.Text)
        End If

    End Sub

#End Region

#Region " Form Events "

    ''' <summary>
    ''' Persists the increment and search distance so MainForm_Load can restore them next time.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "AddInc", AddInc.Text)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "SrcDis", SrcDis.Text)
    End Sub

    ''' <summary>
    ''' This only sees Escape while a control has focus because KeyPreview is switched on in
    ''' MainForm_Load.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Order matters here: theme, title, saved settings, then the lists, and only then the first
    ''' alignment is selected, which triggers the full grid load.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If

        ' The title prefix is added only when no debugger is attached.
        If Diagnostics.Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text

        AddInc.Text = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "AddInc", "100.0")
        SrcDis.Text = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "SrcDis", "100.0")

        Using SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim AliLis As List(Of String) = Alignments.GetList()
            If AliLis.Count > 0 Then AliLst.Items.AddRange(AliLis.ToArray)
            ' "(Object)" is a fixed first entry; StaPrc_Click compares against this exact text to
            ' read elevation from the figure itself instead of a surface.
            ElvSrc.Items.Add("(Object)")
            ElvSrc.Items.AddRange(SupExtDictionary.KeyArray(Surfaces.GetNameDict))
            ElvSrc.SelectedIndex = 0
        End Using

        ' Setting the index raises SelectedIndexChanged, so the first alignment's grids and
        ' columns are built during load.
        If AliLst.Items.Count > 0 Then AliLst.SelectedIndex = 0

        ' use "KeyPreview" property to make True, so any Control+key shortcuts not handled by a control is caught by the Form's KeyDown event
        Me.KeyPreview = True

        '''
        '''    Development Hardcoded Values
        '''
        If Debugger.IsAttached Then
            ' Under the debugger these values override the increment just restored from the
            ' registry.
            AddBeg.Text = "0"
            AddEnd.Text = "800"
            AddInc.Text = "50"
        End If

    End Sub

    Private Sub MainForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Keeps the elevation source list 600 pixels narrower than the form.
        ElvSrc.Width = Me.Width - 600
    End Sub

    Private Sub StaCde_Click(sender As Object, e As EventArgs) Handles StaCde.Click
        SupExtDataGrid.ColumnDelete(StaGrd)
    End Sub

    ''' <summary>
    ''' Unchecks every figure. StaGrd's columns stay as they are until the next BuildColumns call.
    ''' </summary>
    Private Sub ObjClr_Click(sender As Object, e As EventArgs) Handles ObjClr.Click
        For i As Integer = 0 To FigGrd.RowCount - 1
            FigGrd(0, i).Value = False
        Next
    End Sub

    ''' <summary>
    ''' Commits a checkbox click at once so the cell already holds its new True/False value when
    ''' BuildColumns reads it.
    ''' </summary>
    Private Sub ObjGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles FigGrd.CurrentCellDirtyStateChanged
        If FigGrd.IsCurrentCellDirty Then
            FigGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
            BuildColumns()
        End If
    End Sub

    ''' <summary>
    ''' Figure row order sets the order of the result column pairs, so moving rows rebuilds them.
    ''' </summary>
    Private Sub ObjMdn_Click(sender As Object, e As EventArgs) Handles ObjMdn.Click
        SupExtDataGrid.MoveRowsDown(FigGrd)
        BuildColumns()
    End Sub

    Private Sub ObjMup_Click(sender As Object, e As EventArgs) Handles ObjMup.Click
        SupExtDataGrid.MoveRowsUp(FigGrd)
        BuildColumns()
    End Sub

    Private Sub ObjSet_Click(sender As Object, e As EventArgs) Handles ObjSet.Click
        For i As Integer = 0 To FigGrd.RowCount - 1
            FigGrd(0, i).Value = True
        Next
        ' Unlike clearing, checking all figures rebuilds the columns right away.
        BuildColumns()
    End Sub

    Private Sub StaAdd_Click(sender As Object, e As EventArgs) Handles StaAdd.Click
        SupExtDataGrid.RowAdd(StaGrd)
    End Sub

    Private Sub StaCpy_Click(sender As Object, e As EventArgs) Handles StaCpy.Click
        SupExtDataGrid.SendToClipboard(StaGrd)
    End Sub

    Private Sub StaDel_Click(sender As Object, e As EventArgs) Handles StaDel.Click
        SupExtDataGrid.RowDelete(StaGrd)
    End Sub

    Private Sub StaExl_Click(sender As Object, e As EventArgs) Handles StaExl.Click
        SupExtDataGrid.SendToExcel(StaGrd, False)
    End Sub

    Private Sub StaExp_Click(sender As Object, e As EventArgs) Handles StaExp.Click
        SupExtDataGrid.SendToFile(StaGrd)
    End Sub

    Private Sub StaLod_Click(sender As Object, e As EventArgs) Handles StaLod.Click
        SupExtDataGrid.FileLoad(StaGrd, "Alignment Sample Data (*.asd)", "")
    End Sub

    ''' <summary>
    ''' Clears the stations but keeps the columns; drawing is disabled because LinLst and PntLst no
    ''' longer match the grid.
    ''' </summary>
    Private Sub StaNew_Click(sender As Object, e As EventArgs) Handles StaNew.Click
        StaGrd.Rows.Clear()
        DrwLin.Enabled = False
        DrwPnt.Enabled = False
    End Sub

    ''' <summary>
    ''' Needs a named alignment, at least one figure row, and at least one station row; RowCount
    ''' &gt; 1 accounts for the placeholder row. Previous lines and points are discarded before
    ''' recomputing.
    ''' </summary>
    Private Sub StaPrc_Click(sender As Object, e As EventArgs) Handles StaPrc.Click

        If DotNetSupp.GenStrings.IsValid(AliLst.Text) Then


            If FigGrd.RowCount > 0 Then

                If StaGrd.RowCount > 1 Then

                    LinLst.Clear()
                    PntLst.Clear()

                    Dim MaxDis As Double = DotNetSupp.GenStrings.ToDouble(SrcDis.Text)

                    Using Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", StaGrd.RowCount - 2)

                        ' Distances along this polyline are measured from the alignment start,
                        ' hence the BegSta subtraction below.
                        Dim AliPln As Autodesk.AutoCAD.DatabaseServices.Polyline = Alignments.GetPolyLine(AliInf.HorOid)

                        For BegRow As Integer = 0 To StaGrd.RowCount - 2

                            ' A '+' in the station text is stripped before conversion; for
                            ' example, 12+50.00 becomes 1250. With BegSta 1000, the distance along
                            ' the polyline is 250.
                            Dim SrcSta As Double = StaGrd("_Station", BegRow).Value.ToString.Replace("+", "")
                            Dim SrcOfs As Double = (SrcSta - AliInf.BegSta)

                            Dim SrcPnt As Autodesk.AutoCAD.Geometry.Point3d = AliPln.GetPointAtDist(SrcOfs)

                            Dim SrcLin As New Autodesk.AutoCAD.DatabaseServices.Line
                            ' The travel direction is sampled 0.1 ahead at the start and 0.1
                            ' behind elsewhere, so the +90/+270 pair is swapped to keep the ends
                            ' on the same sides. Heading at azimuth 0, the start case puts
                            ' StartPoint at 270 and EndPoint at 90. The behind case sees azimuth
                            ' 180, giving 180+90 = 270 and 180+270, which is 90. The line is 2 ×
                            ' MaxDis long, centred on the station point.
                            If SrcOfs = 0 Then
                                Dim AzmPnt As Autodesk.AutoCAD.Geometry.Point3d = AliPln.GetPointAtDist(SrcOfs + 0.1)
                                SrcLin.StartPoint = SupExtMath.PntPolar(SrcPnt, SupExtMath.Azimuth(SrcPnt, AzmPnt) + 270,
                                                                        MaxDis, Double.MinValue)
                                SrcLin.EndPoint = SupExtMath.PntPolar(SrcPnt, SupExtMath.Azimuth(SrcPnt, AzmPnt) + 90,
                                                                        MaxDis, Double.MinValue)
                            Else
                                Dim AzmPnt As Autodesk.AutoCAD.Geometry.Point3d = AliPln.GetPointAtDist(SrcOfs - 0.1)
                                SrcLin.StartPoint = SupExtMath.PntPolar(SrcPnt, SupExtMath.Azimuth(SrcPnt, AzmPnt) + 90,
                                                                        MaxDis, Double.MinValue)
                                SrcLin.EndPoint = SupExtMath.PntPolar(SrcPnt, SupExtMath.Azimuth(SrcPnt, AzmPnt) + 270,
                                                                        MaxDis, Double.MinValue)
                            End If
                            SupExtPoint3d.SetElevAbsolute(SrcLin.StartPoint, 0)
                            SupExtPoint3d.SetElevAbsolute(SrcLin.EndPoint, 0)

                            ' Stored for DrwLin_Click whether or not any figure is crossed.
                            Dim SrcSeg As New Segment
                            SrcSeg.BegPnt = SrcLin.StartPoint
                            SrcSeg.EndPnt = SrcLin.EndPoint

                            LinLst.Add(SrcSeg)

                            ' Only checked figure rows are used, and their names must match
                            ' columns made by BuildColumns, so check states must not change
                            ' between building the columns and processing.
                            For ColNbr As Integer = 0 To FigGrd.RowCount - 1

                                If FigGrd(0, ColNbr).Value = True Then

                                    Dim ColNam As String = FigGrd(1, ColNbr).Value
                                    Dim FigOid As Autodesk.AutoCAD.DatabaseServices.ObjectId = FigGrd.Rows(ColNbr).Tag
                                    Dim IntPnt As New Autodesk.AutoCAD.Geometry.Point3dCollection
                                    Dim IntEnt As Autodesk.AutoCAD.DatabaseServices.Entity = FigOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                    Dim FigPnt As List(Of Vertex3d) = GenFigures.GetData(IntEnt)

                                    ' A temporary 2D polyline keeps the figure's bulges, so arcs
                                    ' intersect correctly. It is never added to the database and
                                    ' is disposed after the intersection.
                                    Using FigPln As New Autodesk.AutoCAD.DatabaseServices.Polyline(FigPnt.Count)
                                        '''
                                        '''     For figures the assumption is that it is flat so a 2d polyline is appropriate since we only care
                                        '''     about the horizontal intersection, this is because the start and end service stations need to match.
                                        For i = 0 To FigPnt.Count - 1
                                            FigPln.AddVertexAt(i, SupExtPoint3d.To2D(FigPnt(i).Point), FigPnt(i).Bulge, 0, 0)
                                        Next
                                        ' OnBothOperands keeps only points lying on both the
                                        ' figure and the finite cross line, so a figure farther
                                        ' than MaxDis across yields nothing.
                                        FigPln.IntersectWith(SrcLin, Autodesk.AutoCAD.DatabaseServices.Intersect.OnBothOperands, IntPnt, IntPtr.Zero, IntPtr.Zero)
                                    End Using

                                    ' If the figure crosses more than once, the crossing nearest
                                    ' the station point within MaxDis is used; none found leaves
                                    ' FndPnt invalid.
                                    Dim FndPnt As Autodesk.AutoCAD.Geometry.Point3d = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(IntPnt), SrcPnt, MaxDis)

                                    If SupExtPoint3d.IsValid(FndPnt) Then

                                        ' The offset recorded is this distance from the station
                                        ' point to the crossing.
                                        Dim OfsDst As Double = SupExtMath.Distance(SrcPnt, FndPnt, False)
                                        Dim FndElv As Double = 0

                                        If ElvSrc.Text = "(Object)" Then
                                            Dim CrvRef As Autodesk.AutoCAD.DatabaseServices.Curve = DirectCast(FigOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Curve)
                                            ' The parameter is found at the curve's point seen
                                            ' from above FndPnt, because FndPnt has the cross
                                            ' line's elevation. It is then applied to the original
                                            ' curve to read the real Z.
                                            Dim CrvPos As Double = CrvRef.GetParameterAtPoint(CrvRef.GetClosestPointTo(FndPnt, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, False))
                                            ' The parameter is rounded to 8 places and made
                                            ' positive before reuse; a tiny negative such as
                                            ' -0.000000001 becomes 0.
                                            CrvPos = System.Math.Abs(DotNetSupp.GenDouble.RoundTo(CrvPos, 8))
                                            FndElv = CrvRef.GetPointAtParameter(CrvPos).Z
                                        Else

                                            Dim SrcElv As Double = Surfaces.ElevAtPoint(FndPnt, ElvSrc.Text)
                                            ' Only surface values above -32000.0 are used;
                                            ' otherwise the elevation stays 0.
                                            If SrcElv > -32000.0 Then FndElv = SrcElv

                                        End If

                                        ' Written with three decimals into the columns named by
                                        ' BuildColumns for this figure.
                                        StaGrd("_" & ColNam & "_Ofs", BegRow).Value = Format(OfsDst, "0.000")
                                        StaGrd("_" & ColNam & "_Elv", BegRow).Value = Format(FndElv, "0.000")

                                        ' This field order is what DrwPnt_Click relies on when
                                        ' splitting the record.
                                        PntLst.Add(ColNam & "|" & FndPnt.X & "|" & FndPnt.Y & "|" & FndElv & "|" & SrcSta & "|" & OfsDst)

                                    End If

                                End If

                            Next ColNbr

                            ' The cross line was never added to the database, so it is disposed
                            ' here each pass.
                            SrcLin.Dispose()
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                        Next BegRow

                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        Trans.Commit()
                    End Using

                    StaGrd.CurrentCell = Nothing

                    ' Drawing is enabled only after a full pass, so LinLst and PntLst match the
                    ' grid.
                    DrwLin.Enabled = True
                    DrwPnt.Enabled = True


                Else
                    MsgBox("No Station Data Found", vbExclamation, Me.Text)
                End If

            Else
                MsgBox("No Related Figures Found", vbExclamation, Me.Text)
            End If

        Else
            MsgBox("Alignment Not Selected", vbExclamation, Me.Text)
        End If

    End Sub

    Private Sub StaPrt_Click(sender As Object, e As EventArgs) Handles StaPrt.Click
        SupExtDataGrid.SendToBrowser(StaGrd)
    End Sub

    Private Sub StaSav_Click(sender As Object, e As EventArgs) Handles StaSav.Click
        SupExtDataGrid.FileSave(StaGrd, "Alignment Sample Data (*.asd)")
    End Sub

    Private Sub StaWrd_Click(sender As Object, e As EventArgs) Handles StaWrd.Click
        SupExtDataGrid.SendToWord(StaGrd, False)
    End Sub

    Private Sub StaGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles StaGrd.CellEndEdit
        '''    CORRECT COLUMN VALUE IF CELL EDIT AND STATION COLUMN
        If e.ColumnIndex = 0 Then StaGrd(0, StaGrd.CurrentCell.RowIndex).Value = CDbl(StaGrd(0, StaGrd.CurrentCell.RowIndex).Value.ToString.Replace("+", ""))
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' The help topic is looked up by ObjKey.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

#End Region

    ''' <summary>
    ''' Removes every column except _Station, then adds an offset and an elevation column for each
    ''' checked figure in FigGrd order. For example, figure EP gives _EP_Ofs and _EP_Elv.
    ''' </summary>
    Private Sub BuildColumns()

        StaGrd.SuspendLayout()

        ' Runs backwards so removing a column does not shift the ones not yet visited.
        For i = StaGrd.ColumnCount - 1 To 0 Step -1
            If StaGrd.Columns(i).Name <> "_Station" Then StaGrd.Columns.Remove(StaGrd.Columns(i).Name)
        Next

        For i As Integer = 0 To FigGrd.RowCount - 1
            If FigGrd(0, i).Value = True Then
                Dim ColNam As String = FigGrd(1, i).Value
                StaGrd.Columns.Add("_" & ColNam & "_Ofs", ColNam & " Offset")
                StaGrd.Columns(StaGrd.ColumnCount - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                StaGrd.Columns.Add("_" & ColNam & "_Elv", ColNam & " Elevation")
                StaGrd.Columns(StaGrd.ColumnCount - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End If
        Next

        StaGrd.ResumeLayout()

        ' Any earlier results are gone with the old columns, so drawing waits for a new processing
        ' pass.
        DrwLin.Enabled = False
        DrwPnt.Enabled = False

    End Sub

End Class
