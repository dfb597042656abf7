' Two commands for survey figures. The first toggles labelling overrules. When they are off, it
' loads the saved label options into the FigLabelOpt dialog. On OK it writes the options back to
' the C3DTools settings, registers or removes the shared AppOvrObj overrule for each chosen entity
' class, copies the options and a value-to-colour table onto AppOvrObj, and regenerates. When they
' are on, it only switches AppOvrObj off. The second lists survey points lying within a distance
' band of selected curves, with station and offset, can draw a line from each point to its curve,
' and remembers its prompt answers.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenDouble
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Imports TorneTix.SupExtEditor
Imports TorneTix.SupExtBlockRec
Imports TorneTix.SupExtDataGrid
Imports TorneTix.SupExtDatabase
Imports TorneTix.SupExtExtents3d
Imports TorneTix.SupExtPoint3d
Imports TorneTix.Points
Imports TorneTix.GenFigures
Imports Autodesk.Civil.DatabaseServices
Imports AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application

Partial Friend Module FigCmdUtils
    ''' <summary>
    ''' State carries over between runs through AppOvrObj: PrcActTog records whether labelling is on
    ''' and the Prc class flags record which entity classes are registered, so each branch reads
    ''' those flags before changing them.
    ''' </summary>
    Public Sub Overrules()
        ActEdt.SetCommandHelp("")
        ' Every dialog setting is stored under this one key, so the value names read below must
        ' match the names written back after OK.
        Dim CfgStr As String = "FigLabInf"
        If AppOvrObj.PrcActTog = False Then
            Using FigLabOpt As New FigLabelOpt
                With FigLabOpt
                    ' Each control starts from its saved value, or from the default given as the
                    ' last argument when nothing is saved yet; for example, feature lines and 3D
                    ' polylines start checked while arcs and lines start unchecked.
                    .LabArc.Checked = RegGetValue("C3DTools", CfgStr, "LabArc", False)
                    .LabLin.Checked = RegGetValue("C3DTools", CfgStr, "LabLin", False)
                    .LabFac.Checked = RegGetValue("C3DTools", CfgStr, "LabFac", False)
                    .LabFea.Checked = RegGetValue("C3DTools", CfgStr, "LabFea", True)
                    .LabPln.Checked = RegGetValue("C3DTools", CfgStr, "LabPln", False)
                    .LabPl3.Checked = RegGetValue("C3DTools", CfgStr, "LabPl3", True)
                    .DrwCol.Checked = RegGetValue("C3DTools", CfgStr, "DrwCol", False)
                    .DrwSeg.Checked = RegGetValue("C3DTools", CfgStr, "DrwSeg", True)
                    .DrwVtx.Checked = RegGetValue("C3DTools", CfgStr, "DrwVtx", True)
                    .MinLen.Value = RegGetValue("C3DTools", CfgStr, "MinLen", 0.0#)
                    .RefObj.Checked = RegGetValue("C3DTools", CfgStr, "RefObj", True)
                    .SegArr.Checked = RegGetValue("C3DTools", CfgStr, "SegArr", True)
                    .SegGrd.Checked = RegGetValue("C3DTools", CfgStr, "SegGrd", True)
                    .SegDis.Checked = RegGetValue("C3DTools", CfgStr, "SegDis", True)
                    .VtxTic.Checked = RegGetValue("C3DTools", CfgStr, "VtxTic", True)
                    .VtxSta.Checked = RegGetValue("C3DTools", CfgStr, "VtxSta", True)
                    .VtxElv.Checked = RegGetValue("C3DTools", CfgStr, "VtxElv", True)
                    .VtxLhl.Checked = RegGetValue("C3DTools", CfgStr, "VtxLhl", False)
                    .VtxOhl.Checked = RegGetValue("C3DTools", CfgStr, "VtxOhl", False)
                    ' The colour table is stored as a count plus one entry per row named Col000,
                    ' Col001 and so on, so a count of 3 reads Col000 to Col002.
                    Dim ColCnt As Integer = RegGetValue("C3DTools", CfgStr, "ColCnt", 0)
                    If ColCnt > 0 Then
                        For I As Integer = 0 To ColCnt - 1
                            Dim ColItm As String = RegGetValue("C3DTools", CfgStr, "Col" & Format(I, "000"), "")
                            ' Each entry holds four fields split on the broken-bar character, in
                            ' the order value, red, green, blue, for example "0.5¦255¦0¦0"; an
                            ' entry with fewer than four fields makes the Item calls throw.
                            Dim ColArr As New List(Of String)(ColItm.Split("¦"c))
                            .WrkGrd.Rows.Add(ColArr.Item(0), ColArr.Item(1), ColArr.Item(2), ColArr.Item(3))
                        Next I
                        ' With saved rows loaded, the form's GenSmp button is clicked on them;
                        ' otherwise the range fields are filled with defaults and RngBld is
                        ' clicked instead.
                        .GenSmp.PerformClick()
                    Else
                        ' These fields are filled before RngBld is clicked, so the click acts on
                        ' these values.
                        .MinVal.Text = "0.0"
                        .MaxVal.Text = "1.0"
                        .IntVal.Text = "0.1"
                        .RngMin.BackColor = System.Drawing.Color.FromArgb(96, 96, 96)
                        .RngMax.BackColor = System.Drawing.Color.FromArgb(192, 192, 192)
                        .RngBld.PerformClick()
                    End If
                    ' ShowModalDialog blocks until the dialog closes; settings, registrations and
                    ' AppOvrObj change only if it closes with OK.
                    AcadApplication.ShowModalDialog(FigLabOpt)
                    If .DialogResult = DialogResult.OK Then
                        RegPutValue("C3DTools", CfgStr, "LabArc", .LabArc.Checked)
                        RegPutValue("C3DTools", CfgStr, "LabLin", .LabLin.Checked)
                        RegPutValue("C3DTools", CfgStr, "LabFac", .LabFac.Checked)
                        RegPutValue("C3DTools", CfgStr, "LabFea", .LabFea.Checked)
                        RegPutValue("C3DTools", CfgStr, "LabPln", .LabPln.Checked)
                        RegPutValue("C3DTools", CfgStr, "LabPl3", .LabPl3.Checked)
                        RegPutValue("C3DTools", CfgStr, "DrwCol", .DrwCol.Checked)
                        RegPutValue("C3DTools", CfgStr, "DrwSeg", .DrwSeg.Checked)
                        RegPutValue("C3DTools", CfgStr, "DrwVtx", .DrwVtx.Checked)
                        RegPutValue("C3DTools", CfgStr, "MinLen", .MinLen.Value)
                        RegPutValue("C3DTools", CfgStr, "RefObj", .RefObj.Checked)
                        RegPutValue("C3DTools", CfgStr, "SegArr", .SegArr.Checked)
                        RegPutValue("C3DTools", CfgStr, "SegGrd", .SegGrd.Checked)
                        RegPutValue("C3DTools", CfgStr, "SegDis", .SegDis.Checked)
                        RegPutValue("C3DTools", CfgStr, "VtxTic", .VtxTic.Checked)
                        RegPutValue("C3DTools", CfgStr, "VtxSta", .VtxSta.Checked)
                        RegPutValue("C3DTools", CfgStr, "VtxElv", .VtxElv.Checked)
                        RegPutValue("C3DTools", CfgStr, "VtxLhl", .VtxLhl.Checked)
                        RegPutValue("C3DTools", CfgStr, "VtxOhl", .VtxOhl.Checked)
                        ' The last grid row is treated as the blank new-row entry and left out, so
                        ' a grid showing 4 data rows plus the blank one (RowCount 5) stores ColCnt
                        ' 4 and keys Col000 to Col003.
                        RegPutValue("C3DTools", CfgStr, "ColCnt", .WrkGrd.RowCount - 1)
                        For I As Integer = 0 To .WrkGrd.RowCount - 2
                            Dim KeyItem As String = "Col" & Format(I, "000")
                            ' Cells are joined in the same value, red, green, blue order that the
                            ' loading loop splits them back into.
                            Dim DatItem As String = .WrkGrd.Item(0, I).Value & "¦" & .WrkGrd.Item(1, I).Value & "¦" & .WrkGrd.Item(2, I).Value & "¦" & .WrkGrd.Item(3, I).Value
                            RegPutValue("C3DTools", CfgStr, KeyItem, DatItem)
                        Next
                        ' A class is registered only when newly checked and removed only when
                        ' newly unchecked, compared against the Prc flag from the last OK, so
                        ' AppOvrObj is never added twice for one class; the flags are updated only
                        ' after all six comparisons because these need the old values.
                        If .LabArc.Checked = True And AppOvrObj.PrcArcObj = False Then
                            Overrule.AddOverrule(RXClass.GetClass(GetType(Arc)), AppOvrObj, True)
                        ElseIf .LabArc.Checked = False And AppOvrObj.PrcArcObj = True Then
                            Overrule.RemoveOverrule(RXClass.GetClass(GetType(Arc)), AppOvrObj)
                        End If
                        If .LabLin.Checked = True And AppOvrObj.PrcLinObj = False Then
                            Overrule.AddOverrule(RXClass.GetClass(GetType(Line)), AppOvrObj, True)
                        ElseIf .LabLin.Checked = False And AppOvrObj.PrcLinObj = True Then
                            Overrule.RemoveOverrule(RXClass.GetClass(GetType(Line)), AppOvrObj)
                        End If
                        If .LabFac.Checked = True And AppOvrObj.PrcFacObj = False Then
                            Overrule.AddOverrule(RXClass.GetClass(GetType(Face)), AppOvrObj, True)
                        ElseIf .LabFac.Checked = False And AppOvrObj.PrcFacObj = True Then
                            Overrule.RemoveOverrule(RXClass.GetClass(GetType(Face)), AppOvrObj)
                        End If
                        If .LabPln.Checked = True And AppOvrObj.PrcPlnObj = False Then
                            Overrule.AddOverrule(RXClass.GetClass(GetType(Polyline)), AppOvrObj, True)
                        ElseIf .LabPln.Checked = False And AppOvrObj.PrcPlnObj = True Then
                            Overrule.RemoveOverrule(RXClass.GetClass(GetType(Polyline)), AppOvrObj)
                        End If
                        If .LabPl3.Checked = True And AppOvrObj.PrcPl3Obj = False Then
                            Overrule.AddOverrule(RXClass.GetClass(GetType(Polyline3d)), AppOvrObj, True)
                        ElseIf .LabPl3.Checked = False And AppOvrObj.PrcPl3Obj = True Then
                            Overrule.RemoveOverrule(RXClass.GetClass(GetType(Polyline3d)), AppOvrObj)
                        End If
                        If .LabFea.Checked = True And AppOvrObj.PrcFeaObj = False Then
                            Overrule.AddOverrule(RXClass.GetClass(GetType(FeatureLine)), AppOvrObj, True)
                        ElseIf .LabFea.Checked = False And AppOvrObj.PrcFeaObj = True Then
                            Overrule.RemoveOverrule(RXClass.GetClass(GetType(FeatureLine)), AppOvrObj)
                        End If
                        ' These options reach the drawing on the Regen at the end of this branch.
                        AppOvrObj.DrwSegCol = .DrwCol.Checked
                        AppOvrObj.DrwSegLbl = .DrwSeg.Checked
                        AppOvrObj.DrwSegArr = .SegArr.Checked
                        AppOvrObj.DrwSegGrd = .SegGrd.Checked
                        AppOvrObj.DrwSegDis = .SegDis.Checked
                        AppOvrObj.DrwVtxLbl = .DrwVtx.Checked
                        AppOvrObj.DrwVtxTic = .VtxTic.Checked
                        AppOvrObj.DrwVtxSta = .VtxSta.Checked
                        AppOvrObj.DrwVtxElv = .VtxElv.Checked
                        AppOvrObj.DrwVtxLhl = .VtxLhl.Checked
                        AppOvrObj.PrmMinLen = System.Convert.ToDouble(.MinLen.Value)
                        AppOvrObj.PrcRefObj = .RefObj.Checked
                        ' The class choices recorded here are what the next run's add/remove
                        ' comparisons read.
                        AppOvrObj.PrcArcObj = .LabArc.Checked
                        AppOvrObj.PrcFacObj = .LabFac.Checked
                        AppOvrObj.PrcLinObj = .LabLin.Checked
                        AppOvrObj.PrcPlnObj = .LabPln.Checked
                        AppOvrObj.PrcPl3Obj = .LabPl3.Checked
                        AppOvrObj.PrcFeaObj = .LabFea.Checked
                        ' The value-to-colour table is built from the same grid rows that were
                        ' saved. A duplicate value makes Dictionary.Add throw, as does a
                        ' non-numeric value in CDbl or a colour component outside 0 to 255 in
                        ' CByte.
                        Dim Dic As New Dictionary(Of Double, System.Drawing.Color)
                        If .WrkGrd.RowCount > 1 Then
                            For I As Integer = 0 To .WrkGrd.RowCount - 2
                                Dim Val As Double = CDbl(.WrkGrd.Item(0, I).Value)
                                Dim Red As Byte = CByte(.WrkGrd.Item(1, I).Value)
                                Dim Gre As Byte = CByte(.WrkGrd.Item(2, I).Value)
                                Dim Blu As Byte = CByte(.WrkGrd.Item(3, I).Value)
                                Dic.Add(Val, System.Drawing.Color.FromArgb(Red, Gre, Blu))
                            Next
                        End If
                        AppOvrObj.DrwSlpDic = Dic
                        ' The flag is set and Overrule.Overruling, AutoCAD's global switch for all
                        ' overrules, is enabled before Regen, so the redraw already uses the new
                        ' settings.
                        AppOvrObj.PrcActTog = True
                        Overrule.Overruling = True
                        ActEdt.Regen()
                    End If
                End With
            End Using
        Else
            ' The off branch only clears PrcActTog and regenerates. Registered overrules and the
            ' Prc class flags stay as they are, so the next OK still compares against what is
            ' registered.
            EchoString(ActEdt, "DS> Overrule Labels Turned Off", True)
            AppOvrObj.PrcActTog = False
            ActEdt.Regen()
        End If
    End Sub

    ''' <summary>
    ''' Each prompt must succeed in turn; cancelling any of them ends the command with nothing drawn
    ''' and no settings saved.
    ''' </summary>
    Public Sub PointReport()
        ActEdt.SetCommandHelp("")
        ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim SelTyp As New List(Of TypedValue)
        SelTyp.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SelFil As New SelectionFilter(SelTyp.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If SelRes.Status = PromptStatus.OK Then
            ' Points are chosen after the figures; an empty point list ends the command quietly.
            Dim PntLst As List(Of SurveyPoint) = SelectPoints("")
            If PntLst.Count > 0 Then
                Dim MinOpt As New PromptDistanceOptions(vbNewLine & "DS> Minimum Distance:")
                ' Defaults come from the previous completed run, or 0 and 5 on the first run.
                MinOpt.DefaultValue = RegGetValue("C3DTools", "FigPntRep", "MinDis", 0.0#)
                Dim MinRes As PromptDoubleResult = ActEdt.GetDistance(MinOpt)
                If MinRes.Status = PromptStatus.OK Then
                    Dim MaxOpt As New PromptDistanceOptions(vbNewLine & "DS> Maximum Distance:")
                    MaxOpt.DefaultValue = RegGetValue("C3DTools", "FigPntRep", "MaxDis", 5.0#)
                    Dim MaxRes As PromptDoubleResult = ActEdt.GetDistance(MaxOpt)
                    If MaxRes.Status = PromptStatus.OK Then
                        Dim DrwLin As New PromptKeywordOptions(vbNewLine & "DS> Draw Lines:")
                        DrwLin.Keywords.Add("Yes") : DrwLin.Keywords.Add("No")
                        ' The previous answer becomes the default keyword, or "No" the first time.
                        DrwLin.Keywords.Default = RegGetValue("C3DTools", "FigPntRep", "DrwLin", "No")
                        Dim DrwRes As PromptResult = ActEdt.GetKeywords(DrwLin)
                        ' A Keyword status is accepted besides OK, so either way of choosing the
                        ' keyword continues.
                        If DrwRes.Status = PromptStatus.OK Or DrwRes.Status = PromptStatus.Keyword Then
                            ' Model space is opened for write inside this transaction so connector
                            ' lines can be added; ObjectId.GetObject below also relies on this
                            ' being the top transaction.
                            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                                Dim BlkRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                                ' The grid is never placed on a form here; it only collects rows
                                ' for PromptOutput and is disposed afterwards.
                                Using DatGrd As New DataGridView
                                    ' With AllowUserToAddRows off, no blank new-row entry ends up
                                    ' in the output.
                                    DatGrd.AllowUserToAddRows = False : DatGrd.RowHeadersVisible = False
                                    DatGrd.Columns.Add("COL001", "Name") : DatGrd.Columns.Add("COL002", "Point")
                                    DatGrd.Columns.Add("COL003", "PntNorth") : DatGrd.Columns.Add("COL004", "PntEast")
                                    DatGrd.Columns.Add("COL005", "PntElev") : DatGrd.Columns.Add("COL006", "Distance")
                                    DatGrd.Columns.Add("COL007", "Offset") : DatGrd.Columns.Add("COL008", "FigNorth")
                                    DatGrd.Columns.Add("COL009", "FigEast") : DatGrd.Columns.Add("COL010", "Description")
                                    For Each ObjId As ObjectId In SelRes.Value.GetObjectIds
                                        Dim CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity = ObjId.GetObject(OpenMode.ForRead)
                                        ' A multiline or catchment passes the filter but is no curve, so it is passed over.
                                        If Not TypeOf CurEnt Is Curve Then Continue For
                                        ' The figure's bounding box, grown by the maximum
                                        ' distance, acts as a first filter: only points this box
                                        ' encloses are measured. For example, extents
                                        ' (0,0)-(100,50) with a maximum of 5 become
                                        ' (-5,-5)-(105,55).
                                        Dim EntExt As Extents3d = CurEnt.GeometricExtents.ExpandBy(MaxRes.Value)
                                        Dim FigTup As (Name As String, Desc As String) = GetNameDesc(CurEnt)
                                        Dim FigNam As String = FigTup.Name
                                        If FigNam.IsValid Then
                                            ' Each named figure gets a header row that carries
                                            ' only its name, followed by one row per reported
                                            ' point; a figure with no nearby points still gets its
                                            ' header row.
                                            DatGrd.Rows.Add(FigNam, "", "", "", "", "", "", "", "", "")
                                            Dim CurCur As Curve = CType(CurEnt, Curve)
                                            For Each Pnt As SurveyPoint In PntLst
                                                If EntExt.Encloses(Pnt.Location, True) Then
                                                    ' With extend set to False the foot point stays on
                                                    ' the curve itself, so past an end the distance is
                                                    ' measured to that end rather than to an extension.
                                                    Dim MinPnt As Point3d = CurCur.GetClosestPointTo(Pnt.Location, False)
                                                    Dim MinDis As Double = Pnt.Location.DistanceTo(MinPnt, False)
                                                    If MinDis.Between(MinRes.Value, MaxRes.Value) Then
                                                        Try
                                                            ' Converting to a parameter and back puts the foot
                                                            ' point exactly on the curve before the station is
                                                            ' taken. GetDistAtPoint then gives the length along
                                                            ' the curve from its start, reported as Distance,
                                                            ' while the gap to the point is reported as Offset.
                                                            Dim CurPrm As Double = CurCur.GetParameterAtPoint(MinPnt)
                                                            MinPnt = CurCur.GetPointAtParameter(CurPrm)
                                                            Dim MinDst As Double = CurCur.GetDistAtPoint(MinPnt)
                                                            ' Northing is Y and easting is X, both for the point
                                                            ' and for the foot on the figure.
                                                            DatGrd.Rows.Add("", Pnt.Point, Pnt.Northing.ToString("0.000"), Pnt.Easting.ToString("0.000"), Pnt.Elevation.ToString("0.00"), MinDst.ToString("0.000"), MinDis.ToString("0.000"), MinPnt.Y.ToString("0.000"), MinPnt.X.ToString("0.000"), Pnt.RawDescription)
                                                            If DrwRes.StringResult = "Yes" Then
                                                                ' One line per reported point, drawn from the point
                                                                ' to its foot on the figure and added to model
                                                                ' space.
                                                                BlkRec.AddLine(Pnt.Location, MinPnt)
                                                            End If
                                                        Catch PrmEx As Autodesk.AutoCAD.Runtime.Exception
                                                        End Try
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Next
                                    ' The report is handed over before Commit; the drawn lines are
                                    ' kept because the transaction is committed afterwards.
                                    PromptOutput(DatGrd)
                                    ActTrn.Commit()
                                End Using
                            End Using
                            ' Saving after the transaction means the answers are remembered only
                            ' when the report ran to completion.
                            RegPutValue("C3DTools", "FigPntRep", "MinDis", MinRes.Value)
                            RegPutValue("C3DTools", "FigPntRep", "MaxDis", MaxRes.Value)
                            RegPutValue("C3DTools", "FigPntRep", "DrwLin", DrwRes.StringResult)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Module
