' Converts between Civil 3D general note labels and multileaders, and renumbers the line and curve
' tags shown by general segment labels. NoteCommands asks for a direction, then rebuilds each
' selected object as the other kind and erases the source, all inside one transaction. TagControl
' first scans every multiline segment label in the drawing, storing each tag's text, number and
' anchor in shared lists and dictionaries. It then loops on a method prompt that reports, zooms,
' edits the starting numbers or renumbers. Every renumbering goes through TagRenumberHelper, which
' sets the drawing's starting tag numbers and runs EDITTAGNUMBERS on a list of labels. Prompt
' choices and parameters are remembered in the registry under C3DTools.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Module CivCmdUtils
    Public Sub NoteCommands()
        SetCommandHelp(ActEdt, "")
        Dim RegCmd As String = "LabNotCon"
        Dim PrmKey As New PromptKeywordOptions(vbCrLf & "DS> Option: ")
        PrmKey.Keywords.Add("Forward")
        PrmKey.Keywords.Add("Reverse")
        ' The default keyword is the last choice stored as PriOpt under LabNotCon, falling back to
        ' Forward when nothing is stored yet.
        PrmKey.Keywords.Default = RegGetValue("C3DTools", RegCmd, "PriOpt", "Forward")
        PrmKey.AllowNone = True
        Dim Result As PromptResult = ActEdt.GetKeywords(PrmKey)
        If Result.Status = PromptStatus.None Or Result.Status = PromptStatus.OK Then
            ' The choice is written back before branching, so the next run offers it as the
            ' default.
            RegPutValue("C3DTools", RegCmd, "PriOpt", Result.StringResult)
            Select Case Result.StringResult
                Case "Forward"
                    EchoString(ActEdt, "DS> Select MultiLeaders to Convert ...", True)
                    Dim Type As New List(Of TypedValue)
                    Type.Add(New TypedValue(DxfCode.Start, "MULTILEADER"))
                    Dim Filter As New SelectionFilter(Type.ToArray)
                    Dim Select1 As PromptSelectionResult = ActEdt.GetSelection(Filter)
                    ' A cancelled or empty selection leaves Value as Nothing, and the drawing is
                    ' left unchanged.
                    If Not Select1.Value Is Nothing Then
                        Dim CivDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                            ' Index 0 takes the first general note label style and the first
                            ' marker style in the drawing, and every new label uses them whatever
                            ' the leader looked like.
                            Dim NoteLabelStyleId As ObjectId = CivDoc.Styles.LabelStyles.GeneralNoteLabelStyles(0)
                            Dim MarkerStyleId As ObjectId = CivDoc.Styles.MarkerStyles(0)
                            For Each MldOid As ObjectId In Select1.Value.GetObjectIds
                                Dim MLeader As MLeader = MldOid.GetObject(OpenMode.ForWrite)
                                Using MText As MText = MLeader.MText
                                    Dim GnlOid As ObjectId = Autodesk.Civil.DatabaseServices.NoteLabel.Create(MLeader.GetFirstVertex(0), NoteLabelStyleId, MarkerStyleId)
                                    Dim GnlLbl As Autodesk.Civil.DatabaseServices.NoteLabel = GnlOid.GetObject(OpenMode.ForWrite)
                                    GnlLbl.LayerId = MLeader.LayerId
                                    ' The label text moves to the MText location, and the MText's
                                    ' text becomes the override of the label's first text
                                    ' component.
                                    GnlLbl.LabelLocation = MText.Location
                                    GnlLbl.SetTextComponentOverride(GnlLbl.GetTextComponentIds()(0), MText.Text)
                                End Using
                                ' The leader is erased only after its label exists. Because all
                                ' leaders share one transaction, a failure on any of them before
                                ' Commit rolls back the whole batch.
                                MLeader.Erase()
                            Next
                            Trans.Commit()
                        End Using
                    End If
                Case "Reverse"
                    EchoString(ActEdt, "DS> Select GeneralNoteLabels to Convert ...", True)
                    Dim Type As New List(Of TypedValue)
                    Type.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_NOTE_LABEL"))
                    Dim Filter As New SelectionFilter(Type.ToArray)
                    Dim Select1 As PromptSelectionResult = ActEdt.GetSelection(Filter)
                    If Not Select1.Value Is Nothing Then
                        Dim PrmKey2 As New PromptKeywordOptions(vbCrLf & "DS> Option: ")
                        PrmKey2.Keywords.Add("Contents")
                        PrmKey2.Keywords.Add("Template")
                        ' The second choice is remembered separately as RevOpt, with Contents as
                        ' its first-run default.
                        PrmKey2.Keywords.Default = RegGetValue("C3DTools", RegCmd, "RevOpt", "Contents")
                        PrmKey2.AllowNone = True
                        Dim Result2 As PromptResult = ActEdt.GetKeywords(PrmKey2)
                        If Result2.Status = PromptStatus.None Or Result2.Status = PromptStatus.OK Then
                            RegPutValue("C3DTools", RegCmd, "RevOpt", Result2.StringResult)
                            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                                ' Model space is opened for write because AddMleader is handed
                                ' this block record, so new leaders always go into model space.
                                Dim BlkRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                                For Each LblOid As ObjectId In Select1.Value.GetObjectIds
                                    Dim GnlLbl As Autodesk.Civil.DatabaseServices.NoteLabel = LblOid.GetObject(OpenMode.ForWrite)
                                    ' The anchor point and the label position are passed to
                                    ' AddMleader along with the text.
                                    Dim CentPt As Point3d = GnlLbl.AnchorInfo.Location
                                    Dim TextPt As Point3d = GnlLbl.LabelLocation
                                    ' The placeholder stays only if the answer is neither Contents
                                    ' nor Template.
                                    Dim TextStr As String = "???"
                                    If Result2.StringResult = "Contents" Then
                                        ' Contents takes the text that TextString returns.
                                        ' Template reads the first text component's override,
                                        ' which is the same slot Forward writes.
                                        TextStr = TextString(GnlLbl)
                                    ElseIf Result2.StringResult = "Template" Then
                                        TextStr = GnlLbl.GetTextComponentOverride(GnlLbl.GetTextComponentIds()(0))
                                    End If
                                    Dim MleadOid As ObjectId = AddMleader(BlkRec, CentPt, TextPt, TextStr)
                                    Dim MLeader As MLeader = MleadOid.GetObject(OpenMode.ForWrite)
                                    ' The label's color index and layer are copied before the
                                    ' label is erased, inside the same transaction as the new
                                    ' leader.
                                    MLeader.ColorIndex = GnlLbl.ColorIndex
                                    MLeader.LayerId = GnlLbl.LayerId
                                    GnlLbl.Erase()
                                Next
                                Trans.Commit()
                            End Using
                        End If
                    End If
            End Select
        End If
    End Sub
    Public Sub TagControl()
        SetCommandHelp(ActEdt, "")
        Const RegCmd As String = "LabTagCon"
        ' Stored defaults are line start 1, curve start 1 and reverse selection Yes. They are
        ' shown on every pass of the method loop.
        Dim TagLinBeg As Integer = RegGetValue("C3DTools", RegCmd, "LinBeg", 1)
        Dim TagCrvBeg As Integer = RegGetValue("C3DTools", RegCmd, "CrvBeg", 1)
        Dim TagRevSel As String = RegGetValue("C3DTools", RegCmd, "RevSel", "Yes")
        Dim Time01 As Date = Now
        EchoString(ActEdt, "DS> Collecting Tag Information ... ", False)
        ' Yields so the message shows before the drawing-wide scan starts.
        DoEvents()
        Dim CurLin As Integer
        Dim CurLinMax As Integer
        Dim CurCrv As Integer
        Dim CurCrvMax As Integer
        Dim LblTypeLst As New List(Of TypedValue)
        Dim LblLocLst As List(Of ObjectId)
        ' LblOidDic feeds the sorted report. LblCtlDic maps tag text to a label for Zoom.
        ' LblTextDic and LblLocDic map each label to its tag text and anchor.
        Dim LblOidDic As New SortedDictionary(Of String, ObjectId)
        Dim LblCtlDic As New Dictionary(Of String, ObjectId)
        Dim LblTextDic As New Dictionary(Of ObjectId, String)
        Dim LblLocDic As New Dictionary(Of ObjectId, Point3d)
        LblTypeLst.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_SEGMENT_LABEL"))
        Dim LblTypeSel As New SelectionFilter(LblTypeLst.ToArray)
        ' SelectAll scans the whole drawing with no pick, so the collected list covers every
        ' segment label.
        Dim LblLocSel As PromptSelectionResult = ActEdt.SelectAll(LblTypeSel)
        If LblLocSel.Status = PromptStatus.OK Then
            LblLocLst = New List(Of ObjectId)
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each LblOid As ObjectId In LblLocSel.Value.GetObjectIds
                    Dim GnlLbl As Autodesk.Civil.DatabaseServices.GeneralSegmentLabel = LblOid.GetObject(OpenMode.ForRead)
                    Dim LblStyle As Autodesk.Civil.DatabaseServices.Styles.LabelStyle = GnlLbl.LineLabelStyleId.GetObject(OpenMode.ForRead)
                    ' Only labels whose line label style is Multiline are read and collected.
                    ' Every method except Selection ignores the others.
                    If LblStyle.Properties.Label.DisplayMode.Value = Autodesk.Civil.DatabaseServices.Styles.LabelDisplayModeType.Multiline Then
                        Dim DbObjCol01 As New DBObjectCollection
                        ' The label is exploded into an in-memory collection. The first object is
                        ' used as a block reference and exploded again to reach its MText.
                        GnlLbl.Explode(DbObjCol01)
                        If DbObjCol01.Count > 0 Then
                            Using BlkRef As BlockReference = DbObjCol01(0)
                                Dim DbObjCol02 As New DBObjectCollection
                                BlkRef.Explode(DbObjCol02)
                                For Each DbObj As Object In DbObjCol02
                                    If TypeOf DbObj Is MText Then
                                        Dim Txt01 As String = CType(DbObj, MText).Text
                                        ' The number is the text after the first character. For
                                        ' example, "C14" gives prefix "C" and number 14.
                                        Dim Txt02 As Integer = ToInteger(Txt01.Substring(1))
                                        If Txt01.StartsWith("L") Then
                                            CurLin += 1
                                            ' These maxima hold the highest line and curve numbers
                                            ' found. One above each is used as a temporary range
                                            ' during renumbering.
                                            CurLinMax = Math.Max(CurLinMax, Txt02)
                                        ElseIf Txt01.StartsWith("C") Then
                                            CurCrv += 1
                                            CurCrvMax = Math.Max(CurCrvMax, Txt02)
                                        End If
                                        ' A repeated tag text keeps the last label found for Zoom.
                                        ' Each label may carry only one MText.
                                        LblCtlDic(Txt01) = LblOid
                                        LblTextDic.Add(LblOid, Txt01)
                                        LblLocDic.Add(LblOid, GnlLbl.AnchorInfo.Location)
                                        ' Pads the number to eight digits so keys sort by number
                                        ' within each prefix. The key for "L7" starts "L00000007"
                                        ' and sorts before "L00000012". "C" keys sort ahead of "L"
                                        ' keys, so the report lists curves first. The label's id
                                        ' ends the key so repeated tag texts each keep a row.
                                        Dim TxtDup As String = StrDup(8 - Txt02.ToString.Length, "0") & Txt02.ToString
                                        LblOidDic.Add(Txt01.Substring(0, 1) & TxtDup & AsString(LblOid), LblOid)
                                    End If
                                    DbObj.Dispose()
                                Next
                            End Using
                        End If
                        ' Every multiline label joins the renumbering list, whether or not an
                        ' MText was found in it.
                        LblLocLst.Add(LblOid)
                    End If
                Next
                Trans.Commit()
            End Using
            ' Reports the scan time in seconds since Time01.
            EchoString(ActEdt, "DS> Collecting Tag Information ... " & Now.Subtract(Time01).TotalSeconds.ToString("0.0000 Seconds"), True)
            DoEvents()
            Dim ExitFlg As Boolean = False
            ' Parameters, Details and Zoom leave ExitFlg False, so the prompt returns. All, eXit
            ' and a completed Follow or Selection end the loop.
            While ExitFlg = False
                EchoString(ActEdt, "DS> Starting Line:(" & TagLinBeg & "), Starting Curve:(" & TagCrvBeg & "), Reverse Selection:(" & TagRevSel & ") ...", True)
                Dim PrmKey As New PromptKeywordOptions(vbCrLf & "DS> Method:")
                PrmKey.Keywords.Add("All")
                PrmKey.Keywords.Add("Details")
                PrmKey.Keywords.Add("Follow")
                PrmKey.Keywords.Add("Parameters")
                PrmKey.Keywords.Add("Selection")
                PrmKey.Keywords.Add("eXit")
                PrmKey.Keywords.Add("Zoom")
                PrmKey.Keywords.Default = RegGetValue("C3DTools", RegCmd, "PriOpt", "All")
                PrmKey.AllowNone = True
                Dim Result As PromptResult = ActEdt.GetKeywords(PrmKey)
                ' Any status other than OK ends the loop without saving a choice.
                If Result.Status = PromptStatus.OK Then
                    Select Case Result.StringResult
                        Case "All"
                            If TagRevSel = "Yes" Then
                                ' The list is reversed in place, so the tags are numbered from the
                                ' other end of the collected order.
                                LblLocLst.Reverse()
                            End If
                            ' The first pass moves every collected tag above the highest number
                            ' found, clearing the low range. The second pass then numbers them
                            ' again from the chosen starts.
                            TagRenumberHelper(LblLocLst, CurLinMax + 1, CurCrvMax + 1)
                            TagRenumberHelper(LblLocLst, TagLinBeg, TagCrvBeg)
                            ExitFlg = True
                        Case "Details"
                            ' The prefix letter is stripped, so "L7" adds "7" to the line list for
                            ' RangeString.
                            Dim CurLst As New List(Of String)
                            Dim CurCtl As New List(Of String)
                            For Each KvPair01 As KeyValuePair(Of ObjectId, String) In LblTextDic
                                If KvPair01.Value.StartsWith("L") Then
                                    CurLst.Add(KvPair01.Value.Substring(1))
                                ElseIf KvPair01.Value.StartsWith("C") Then
                                    CurCtl.Add(KvPair01.Value.Substring(1))
                                End If
                            Next
                            EchoString(ActEdt, "DS> Line Tags: " & RangeString(CurLst), True)
                            EchoString(ActEdt, "DS> Curve Tags: " & RangeString(CurCtl), True)
                            Using Dgv01 As New System.Windows.Forms.DataGridView
                                Dgv01.AllowUserToAddRows = False
                                Dgv01.RowHeadersVisible = False
                                Dgv01.Columns.Add("COL000", "Label")
                                Dgv01.Columns.Add("COL001", "Location")
                                Dgv01.Columns.Add("COL002", "ObjectId")
                                Dgv01.Tag = "Tag Label Report"
                                ' Rows follow LblOidDic's key order: curves before lines, each in
                                ' numeric order.
                                For Each KvPair01 As KeyValuePair(Of String, ObjectId) In LblOidDic
                                    ' The location is the label anchor's X and Y with two
                                    ' decimals.
                                    Dgv01.Rows.Add(LblTextDic.Item(KvPair01.Value), ToStringXY(LblLocDic.Item(KvPair01.Value), "F2"), AsString(KvPair01.Value))
                                Next
                                PromptOutput(Dgv01)
                            End Using
                        Case "Follow"
                            Dim FigOpt As New PromptEntityOptions(vbLf & "DS> Select Linear Object:")
                            Dim FigEnt As PromptEntityResult = ActEdt.GetEntity(FigOpt)
                            If FigEnt.Status = PromptStatus.OK Then
                                Dim TagFigLst As New List(Of ObjectId)
                                Dim EntCrv As Entity
                                Dim Crv01 As Curve
                                Dim Pts01 As List(Of Point3d)
                                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                                    EntCrv = FigEnt.ObjectId.GetObject(OpenMode.ForRead)
                                    ' The picked entity is used as a curve for closest-point and
                                    ' distance-along queries.
                                    Crv01 = CType(EntCrv, Curve)
                                    Pts01 = SupExtEntity.Points(EntCrv, -1)
                                    ' The collected tags whose anchors lie on the line, in their order along it.
                                    For Each LblOid As ObjectId In LblLocLst
                                        ' A tag counts as on the curve when its anchor is within
                                        ' 0.001 drawing units of the curve, with the curve not
                                        ' extended.
                                        If Crv01.GetClosestPointTo(LblLocDic(LblOid), False).DistanceTo(LblLocDic(LblOid)) < 0.001 Then
                                            TagFigLst.Add(LblOid)
                                        End If
                                    Next
                                    ' Tags are sorted by distance along the curve to their closest
                                    ' points. ToList runs the sort while the transaction still
                                    ' holds the curve open.
                                    TagFigLst = TagFigLst.OrderBy(Function(LblOid) Crv01.GetDistAtPoint(Crv01.GetClosestPointTo(LblLocDic(LblOid), False))).ToList
                                    Trans.Commit()
                                End Using
                                ' Both lists are reversed, so the tags on the curve are numbered
                                ' from its far end.
                                If TagRevSel = "Yes" Then
                                    LblLocLst.Reverse()
                                    TagFigLst.Reverse()
                                End If
                                ' Three passes run here. If the highest line number is 20 and five
                                ' lines are collected, two of them on the curve, and numbering
                                ' counts up by one: pass one gives L21 to L25, pass two gives the
                                ' curve tags L1 and L2, and pass three gives the other three L21
                                ' to L23.
                                TagRenumberHelper(LblLocLst, CurLinMax + 1, CurCrvMax + 1)
                                TagRenumberHelper(TagFigLst, TagLinBeg, TagCrvBeg)
                                For Each LblOid As ObjectId In TagFigLst
                                    LblLocLst.Remove(LblOid)
                                Next
                                TagRenumberHelper(LblLocLst, CurLinMax + 1, CurCrvMax + 1)
                                ExitFlg = True
                            Else
                                ExitFlg = True
                            End If
                        Case "Parameters"
                            Dim LinNum As New PromptIntegerOptions(vbCrLf & "DS> Starting Line Number:")
                            LinNum.DefaultValue = TagLinBeg
                            LinNum.AllowNone = True
                            Dim LinRes As PromptIntegerResult = ActEdt.GetInteger(LinNum)
                            ' The values are saved and applied only when all three prompts return
                            ' OK. Stopping at any prompt keeps the old values.
                            If LinRes.Status = PromptStatus.OK Then
                                Dim CrvNum As New PromptIntegerOptions(vbCrLf & "DS> Starting Curve Number:")
                                CrvNum.DefaultValue = TagCrvBeg
                                CrvNum.AllowNone = True
                                Dim CrvRes As PromptIntegerResult = ActEdt.GetInteger(CrvNum)
                                If CrvRes.Status = PromptStatus.OK Then
                                    Dim RevSel As New PromptKeywordOptions(vbLf & "DS> Reverse Selection:")
                                    RevSel.Keywords.Add("Yes")
                                    RevSel.Keywords.Add("No")
                                    RevSel.AllowNone = True
                                    RevSel.Keywords.Default = TagRevSel
                                    Dim RevChs As PromptResult = ActEdt.GetKeywords(RevSel)
                                    If RevChs.Status = PromptStatus.OK Then
                                        ' The registry and the in-memory values are updated
                                        ' together, so the status line shows the new settings on
                                        ' the next loop.
                                        RegPutValue("C3DTools", RegCmd, "LinBeg", LinRes.Value)
                                        TagLinBeg = LinRes.Value
                                        RegPutValue("C3DTools", RegCmd, "CrvBeg", CrvRes.Value)
                                        TagCrvBeg = CrvRes.Value
                                        RegPutValue("C3DTools", RegCmd, "RevSel", RevChs.StringResult)
                                        TagRevSel = RevChs.StringResult
                                    End If
                                End If
                            End If
                        Case "Selection"
                            Dim CurTyp As New List(Of TypedValue)
                            CurTyp.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_SEGMENT_LABEL"))
                            Dim CurFil As New SelectionFilter(CurTyp.ToArray)
                            Dim CurSel As PromptSelectionResult = ActEdt.GetSelection(CurFil)
                            If CurSel.Status = PromptStatus.OK Then
                                ' Picked labels need not be multiline ones from the scan. Removing
                                ' an id that is not in LblLocLst does nothing.
                                Dim TagSelLst As New List(Of ObjectId)(CurSel.Value.GetObjectIds)
                                If TagRevSel = "Yes" Then
                                    LblLocLst.Reverse()
                                    TagSelLst.Reverse()
                                End If
                                TagRenumberHelper(LblLocLst, CurLinMax + 1, CurCrvMax + 1)
                                ' Picked tags are numbered from the chosen starts. The remaining
                                ' collected tags are then renumbered above the old maxima,
                                ' following the same three-pass pattern as Follow.
                                TagRenumberHelper(TagSelLst, TagLinBeg, TagCrvBeg)
                                For Each LblOid As ObjectId In TagSelLst
                                    LblLocLst.Remove(LblOid)
                                Next
                                TagRenumberHelper(LblLocLst, CurLinMax + 1, CurCrvMax + 1)
                                ExitFlg = True
                                ExitFlg = True
                            End If
                        Case "eXit"
                            ExitFlg = True
                        Case "Zoom"
                            Dim CtrOpt As New PromptStringOptions(vbCrLf & "DS> Tag Name:")
                            Dim CtrRes As PromptResult = ActEdt.GetString(CtrOpt)
                            If CtrRes.Status = PromptStatus.OK Then
                                ' The lookup needs the exact tag text, such as "L12". The
                                ' dictionary's default comparer is case-sensitive.
                                If LblCtlDic.ContainsKey(CtrRes.StringResult) Then
                                    Dim CtrPnt As Point3d = LblLocDic(LblCtlDic(CtrRes.StringResult))
                                    ZoomCenter(ActEdt, CtrPnt, 0)
                                Else
                                    EchoString(ActEdt, "DS> Tag (" & CtrRes.StringResult & ") Not Found !!!", True)
                                End If
                            End If
                    End Select
                    ' The method is remembered after every handled keyword, including eXit, so the
                    ' next run offers it as the default.
                    RegPutValue("C3DTools", RegCmd, "PriOpt", Result.StringResult)
                Else
                    ExitFlg = True
                End If
            End While
        Else
            ' Reached when the drawing-wide scan returns no segment labels.
            EchoString(ActEdt, "DS> No Line/Curve Tags Found !!!", True)
        End If
    End Sub
    ''' <summary>Renumbers collection of label tags.</summary>
    Private Sub TagRenumberHelper(ByVal OidLst As List(Of ObjectId), ByVal LinBeg As Integer, ByVal CrvBeg As Integer)
        ' The transaction wraps the settings change, and Commit keeps the new starting numbers in
        ' the drawing's tag settings.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim CivDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
            ' The starting numbers are drawing settings, set here before the command runs, so each
            ' call numbers from its own LinBeg and CrvBeg.
            CivDoc.Settings.TagSettings.Renumbering.LinesStartingNumber = LinBeg
            CivDoc.Settings.TagSettings.Renumbering.CurvesStartingNumber = CrvBeg
            ' Command echo is silenced for the run. The Finally block restores the saved value
            ' even if RunCommand throws.
            Dim OldEcho As Object = Core.Application.GetSystemVariable("CMDECHO")
            Core.Application.SetSystemVariable("CMDECHO", 0)
            Try
                Using Rb01 As New ResultBuffer
                    ' The buffer holds the command name as a string entry (5005), then each label
                    ' as an entity name entry (5006).
                    Rb01.Add(New TypedValue(5005, "_EDITTAGNUMBERS"))
                    For Each LblOid As ObjectId In OidLst
                        Rb01.Add(New TypedValue(5006, LblOid))
                    Next
                    ' The empty string ends object selection like pressing Enter. With an empty
                    ' list, the command gets only its name and this terminator.
                    Rb01.Add(New TypedValue(5005, ""))
                    RunCommand(Rb01)
                End Using
            Finally
                Core.Application.SetSystemVariable("CMDECHO", OldEcho)
            End Try
            Trans.Commit()
        End Using
    End Sub
End Module
