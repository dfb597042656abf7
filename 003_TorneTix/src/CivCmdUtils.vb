' Converts between multileaders and Civil 3D general note labels in both directions, and renumbers
' the line and curve tags shown by general segment labels. NoteCommands asks for a direction,
' rebuilds each selected object as the other type and erases the source. TagControl scans the
' whole drawing once for tag-mode labels and fills lookup dictionaries. It then loops over a
' keyword menu that reports, zooms, edits parameters or renumbers. Every renumbering goes through
' TagRenumberHelper, which sets the document's tag starting numbers and runs the tag-number
' command on an ordered list of labels. The last choices and parameters are kept under the
' registry subkeys "LabNotCon" and "LabTagCon" and become the next defaults.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports DotNetSupp
Imports System.Windows.Forms

Module CivCmdUtils
    ''' <summary>
    ''' Forward turns each selected multileader into a note label: the first leader's first vertex
    ''' becomes the anchor, the MText location becomes the label location, and the text becomes the
    ''' override. Reverse turns each selected note label into a multileader from its anchor to its
    ''' label location. Both directions copy the layer and then erase the source object.
    ''' </summary>
    Public Sub NoteCommands()
        '------------------------------------------------------------------------------------------------------------
        'Purpose:   Convert Multileaders to Note Labels and vice versa
        'Date:      03/31/2018
        '------------------------------------------------------------------------------------------------------------
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        '---------------------------
        Dim SubKey As String = "LabNotCon"
        Dim SelKeywords As PromptKeywordOptions
        SelKeywords = New PromptKeywordOptions(vbCrLf & "DS> Option: ")
        SelKeywords.Keywords.Add("Forward")
        SelKeywords.Keywords.Add("Reverse")
        ' The last direction used is read from "PriOpt"; "Forward" is the default when nothing is
        ' stored.
        SelKeywords.Keywords.Default = GenRegistry.RegGetValue("C3DTools", SubKey, "PriOpt", "Forward")
        ' AllowNone lets Enter accept the default keyword, so both the OK and the Keyword statuses
        ' are treated as a choice below.
        SelKeywords.AllowNone = True
        Dim PomResult As PromptResult

        PomResult = SupExtEditor.ActEdt.GetKeywords(SelKeywords)
        If PomResult.Status = PromptStatus.OK Or PomResult.Status = PromptStatus.Keyword Then
            ' The choice is saved before any selection, so it becomes the next default even if the
            ' selection is then cancelled.
            GenRegistry.RegPutValue("C3DTools", SubKey, "PriOpt", PomResult.StringResult)
            '         ***
            Select Case PomResult.StringResult
                Case "Forward"
                    '
                    '       Forward:    MultiLeaders to Note Labels
                    '
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select MultiLeaders to Convert ...", True)
                    Dim MLeFil As List(Of TypedValue)
                    MLeFil = New List(Of TypedValue)
                    ' The DXF start-name filter limits the selection to multileaders.
                    MLeFil.Add(New TypedValue(DxfCode.Start, "MULTILEADER"))
                    Dim SelFil As SelectionFilter
                    SelFil = New SelectionFilter(MLeFil.ToArray)
                    Dim Selset As PromptSelectionResult
                    Selset = SupExtEditor.ActEdt.GetSelection(SelFil)
                    ' The selection's Value is tested, not its Status, so a cancelled or empty
                    ' pick simply does nothing.
                    If Selset.Value IsNot Nothing Then
                        Dim CivDoc As CivilDocument
                        CivDoc = CivilApplication.ActiveDocument
                        Using TR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim NteSty As ObjectId
                            ' The first general note label style and the first marker style in the
                            ' drawing's collections are used for every new label, whatever style
                            ' the source used.
                            NteSty = CivDoc.Styles.LabelStyles.GeneralNoteLabelStyles(0)
                            Dim MrkSty As ObjectId
                            MrkSty = CivDoc.Styles.MarkerStyles(0)
                            For Each Oid As ObjectId In Selset.Value.GetObjectIds
                                Dim Mle As MLeader
                                ' Opened for write because the multileader is erased at the end of
                                ' its loop pass.
                                Mle = Oid.GetObject(OpenMode.ForWrite)
                                Using Mlt As MText = Mle.MText
                                    ' Continue For also skips the Erase below, so a multileader
                                    ' without MText content is left in the drawing unchanged.
                                    If Mlt Is Nothing Then Continue For
                                    Dim NteOid As ObjectId
                                    ' The first vertex of leader 0, where the arrow sits, becomes
                                    ' the note label's anchor point.
                                    NteOid = NoteLabel.Create(Mle.GetFirstVertex(0), NteSty, MrkSty)
                                    Dim Nte As NoteLabel
                                    Nte = NteOid.GetObject(OpenMode.ForWrite)
                                    Nte.LayerId = Mle.LayerId
                                    ' The label text is moved to where the multileader's text was,
                                    ' so the leader spans the same two points as before.
                                    Nte.LabelLocation = Mlt.Location
                                    ' The MText's Text, not its formatted Contents, is written as
                                    ' the override of the label's first text component.
                                    Nte.SetTextComponentOverride(Nte.GetTextComponentIds()(0), Mlt.Text)
                                End Using
                                ' The source is erased only after its replacement exists, and both
                                ' actions happen in the same transaction.
                                Mle.Erase()
                            Next
                            ' Without this commit the new labels and the erasures are all rolled
                            ' back when the Using block ends.
                            TR.Commit()
                        End Using
                    End If
                    '
                    '       Reverse:    Note Labels to MultiLeaders
                    '
                Case "Reverse"
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select GeneralNoteLabels to Convert ...", True)
                    Dim NteFil As List(Of TypedValue)
                    NteFil = New List(Of TypedValue)
                    ' The filter limits the selection to general note labels.
                    NteFil.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_NOTE_LABEL"))
                    Dim SelFil As SelectionFilter
                    SelFil = New SelectionFilter(NteFil.ToArray)
                    Dim Selset As PromptSelectionResult
                    Selset = SupExtEditor.ActEdt.GetSelection(SelFil)
                    If Selset.Value IsNot Nothing Then
                        Dim SelKey As PromptKeywordOptions
                        SelKey = New PromptKeywordOptions(vbCrLf & "DS> Option: ")
                        SelKey.Keywords.Add("Contents")
                        SelKey.Keywords.Add("Template")
                        ' The Contents or Template choice is asked only after a non-empty
                        ' selection, and its default comes from "RevOpt".
                        SelKey.Keywords.Default = GenRegistry.RegGetValue("C3DTools", SubKey, "RevOpt", "Contents")
                        SelKey.AllowNone = True
                        Dim RetRes As PromptResult
                        RetRes = SupExtEditor.ActEdt.GetKeywords(SelKey)
                        If RetRes.Status = PromptStatus.OK Or RetRes.Status = PromptStatus.Keyword Then
                            GenRegistry.RegPutValue("C3DTools", SubKey, "RevOpt", RetRes.StringResult)

                            Using TR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                Dim BlkTbl As BlockTableRecord
                                ' Model space is opened for write so the new multileaders can be
                                ' appended to it.
                                BlkTbl = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                For Each Oid As ObjectId In Selset.Value.GetObjectIds
                                    Dim Nte As NoteLabel
                                    Nte = Oid.GetObject(OpenMode.ForWrite)
                                    Dim StrTxtPnt As Point3d
                                    ' The anchor becomes the leader's start point and the label
                                    ' location becomes its text end, which reverses the Forward
                                    ' mapping.
                                    StrTxtPnt = Nte.AnchorInfo.Location
                                    Dim EndTxtPnt As Point3d
                                    EndTxtPnt = Nte.LabelLocation
                                    Dim TxtStrVal As String
                                    ' "???" remains as the text only if the answer matches neither
                                    ' keyword.
                                    TxtStrVal = "???"
                                    Select Case RetRes.StringResult
                                        Case "Contents"
                                            ' Contents uses the string that CivCommon.TextString
                                            ' returns for the label, while Template keeps the raw
                                            ' override stored on its first text component.
                                            TxtStrVal = CivCommon.TextString(Nte)
                                        Case "Template"
                                            TxtStrVal = Nte.GetTextComponentOverride(Nte.GetTextComponentIds()(0))
                                    End Select
                                    Dim MLeOid As ObjectId
                                    ' The multileader is drawn from StrTxtPnt to EndTxtPnt and
                                    ' carries TxtStrVal as its text.
                                    MLeOid = SupExtBlockRec.AddMleader(BlkTbl, StrTxtPnt, EndTxtPnt, TxtStrVal)
                                    Dim MLe As MLeader
                                    MLe = MLeOid.GetObject(OpenMode.ForWrite)
                                    ' The colour index and the layer are copied from the note
                                    ' label, which is erased afterwards.
                                    MLe.ColorIndex = Nte.ColorIndex
                                    MLe.LayerId = Nte.LayerId
                                    Nte.Erase()
                                Next
                                TR.Commit()
                            End Using
                        End If
                    End If
                    '
            End Select
            '         ***
        End If
        '---------------------------
    End Sub


    ''' <summary>
    ''' Scans every general segment label in the drawing and keeps those whose line label style has
    ''' display mode value 1. It reads each kept label's tag text, such as "L12" or "C3", and
    ''' records counts, the highest line and curve numbers, and lookups by id, by text and by sorted
    ''' key. It then loops over a menu until a renumbering runs, the user exits, or a prompt is not
    ''' answered with OK.
    ''' </summary>
    Public Sub TagControl()
        '------------------------------------------------------------------------------------------------------------
        'Purpose:   Tag Renumbering Control
        'Date:      06/08/2015
        '------------------------------------------------------------------------------------------------------------
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        '---------------------------
        '   Default Values
        '---------------------------
        Dim SubKey As String = "LabTagCon"
        Dim LinBeg As Integer
        ' The starting numbers default to 1, and the reverse flag defaults to "Yes" when the
        ' registry holds nothing.
        LinBeg = GenRegistry.RegGetValue("C3DTools", SubKey, "LinBeg", 1)
        Dim CrvBeg As Integer
        CrvBeg = GenRegistry.RegGetValue("C3DTools", SubKey, "CrvBeg", 1)
        Dim RevSel As String
        RevSel = GenRegistry.RegGetValue("C3DTools", SubKey, "RevSel", "Yes")
        '---------------------------
        Dim StarT As Date
        StarT = Now
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Tag Information ... ", False)
        GenSystem.DoEvents()
        '---------------------------
        Dim NoteFilter As List(Of TypedValue)
        NoteFilter = New List(Of TypedValue)
        ' The key is the tag's first letter plus its number padded to eight digits, so "L2" sorts
        ' before "L10". This map drives the row order of the Details report.
        Dim TagNams As SortedDictionary(Of String, ObjectId)
        TagNams = New SortedDictionary(Of String, ObjectId)
        ' Tag text maps to label id; the Zoom option uses it to find a tag by the name typed.
        Dim TagName As Dictionary(Of String, ObjectId)
        TagName = New Dictionary(Of String, ObjectId)
        ' Label id maps to tag text (used by Details) and label id maps to anchor point (used by
        ' Details, Follow and Zoom).
        Dim TagValu As Dictionary(Of ObjectId, String)
        TagValu = New Dictionary(Of ObjectId, String)
        Dim TagLoca As Dictionary(Of ObjectId, Point3d)
        TagLoca = New Dictionary(Of ObjectId, Point3d)
        '            ***
        Dim LinCnt As Integer
        ' The highest line and curve numbers start at 0; each renumbering first moves labels above
        ' them, so the new numbers cannot clash with tags already in place.
        Dim LinHig As Integer
        Dim CrvCnt As Integer
        Dim CrvHig As Integer
        '---------------------------
        NoteFilter.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_SEGMENT_LABEL"))
        Dim SelFil As SelectionFilter
        SelFil = New SelectionFilter(NoteFilter.ToArray)
        '---------------------------
        Dim SelSet As PromptSelectionResult
        ' SelectAll takes every general segment label in the drawing without asking the user to
        ' pick.
        SelSet = SupExtEditor.ActEdt.SelectAll(SelFil)
        '---------------------------
        If SelSet.Status = PromptStatus.OK Then
            Dim OIDs2Dlt As List(Of ObjectId)
            ' Holds every label that passes the style test, in SelectAll order; it is the full set
            ' that each renumbering acts on.
            OIDs2Dlt = New List(Of ObjectId)
            '---------------------------
            Using TR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each Oid As ObjectId In SelSet.Value.GetObjectIds
                    Dim GSL As GeneralSegmentLabel
                    GSL = Oid.GetObject(OpenMode.ForRead)
                    Dim LSty As LabelStyle
                    LSty = GSL.LineLabelStyleId.GetObject(OpenMode.ForRead)
                    ' Only labels whose line label style has a display mode value of 1 are kept;
                    ' all others are ignored completely.
                    If LSty.Properties.Label.DisplayMode.Value = 1 Then
                        Dim EntDbo As DBObjectCollection
                        EntDbo = New DBObjectCollection
                        ' Exploding the label gives a block reference, and exploding that
                        ' reference again gives its MText, which holds the tag text.
                        GSL.Explode(EntDbo)
                        If EntDbo.Count > 0 Then
                            Using BloRef As BlockReference = DirectCast(EntDbo(0), BlockReference)
                                Dim DbLst2 As DBObjectCollection
                                DbLst2 = New DBObjectCollection
                                BloRef.Explode(DbLst2)
                                For Each Obj As Object In DbLst2
                                    If TypeOf (Obj) Is MText Then
                                        Dim StrVal As String
                                        StrVal = TryCast(Obj, MText).Text
                                        Dim IntVal As Integer
                                        ' The number is the text after the first character. For
                                        ' example, "L12" gives 12 and "C3" gives 3.
                                        IntVal = GenStrings.ToInteger(StrVal.Substring(1))
                                        ' Text that starts with another letter is still stored in
                                        ' the dictionaries below but is not counted toward the
                                        ' line or curve figures.
                                        If StrVal.StartsWith("L") Then
                                            LinCnt = LinCnt + 1
                                            LinHig = Math.Max(LinHig, IntVal)
                                        ElseIf StrVal.StartsWith("C") Then
                                            CrvCnt = CrvCnt + 1
                                            CrvHig = Math.Max(CrvHig, IntVal)
                                        End If
                                        ' The tag text is the key, so of two labels with the same
                                        ' text only the last one is kept here.
                                        TagName(StrVal) = Oid        'NameValDic
                                        TagValu.Add(Oid, StrVal)        'ValuNamDic
                                        TagLoca.Add(Oid, GSL.AnchorInfo.Location)
                                        Dim TagStr As String
                                        ' The number is left-padded with zeros to eight digits, so
                                        ' 7 becomes "00000007" and the sort key becomes
                                        ' "L00000007".
                                        TagStr = StrDup(8 - IntVal.ToString.Length, "0") & IntVal.ToString
                                        TagNams(StrVal.Substring(0, 1) & TagStr) = Oid        'Tag Selection Order Sorted List
                                    End If
                                    ' The exploded objects are not in the database, so each one is
                                    ' disposed here.
                                    Obj.Dispose()
                                Next
                            End Using
                        End If
                        ' The id is added whether or not the explode produced anything, so each
                        ' label that passes the style test takes part in renumbering.
                        OIDs2Dlt.Add(Oid)
                    End If
                Next
                TR.Commit()
            End Using
            '---------------------------
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Tag Information ... " & (Now.Subtract(StarT).TotalSeconds).ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()
            '---------------------------
            Dim Answer As Boolean
            Answer = False
            ' Details, Parameters and Zoom return to this menu. All, Follow, Selection, eXit, or a
            ' non-OK answer end the loop.
            Do Until Answer = True
                '---------------------------
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Starting Line:(" & LinBeg & "), Starting Curve:(" & CrvBeg & "), Reverse Selection:(" & RevSel & ") ...", True)
                '---------------------------
                Dim OptMth As PromptKeywordOptions
                OptMth = New PromptKeywordOptions(vbCrLf & "DS> Method:")
                OptMth.Keywords.Add("All")
                OptMth.Keywords.Add("Details")
                OptMth.Keywords.Add("Follow")
                OptMth.Keywords.Add("Parameters")
                OptMth.Keywords.Add("Selection")
                OptMth.Keywords.Add("eXit")
                OptMth.Keywords.Add("Zoom")
                ' The last method chosen, stored under "PriOpt", becomes the default.
                OptMth.Keywords.Default = GenRegistry.RegGetValue("C3DTools", SubKey, "PriOpt", "All")
                OptMth.AllowNone = True
                Dim Method As PromptResult
                Method = SupExtEditor.ActEdt.GetKeywords(OptMth)
                If Method.Status = PromptStatus.OK Then
                    '           ***
                    Select Case Method.StringResult
                        Case "All"
                            '               *** Use the Numerical Ordering of the Selection Set
                            If RevSel = "Yes" Then
                                ' Reverse works on the list in place, so the labels are numbered
                                ' from the last one SelectAll returned.
                                OIDs2Dlt.Reverse()
                            End If
                            ' First pass: every label moves above the current highest numbers to
                            ' free the low range. Second pass: the labels are numbered from the
                            ' chosen starts in list order. For example, with L40 as the highest
                            ' tag and a start of 1, the labels become L41, L42 and so on, and then
                            ' L1, L2 and so on.
                            TagRenumberHelper(OIDs2Dlt, LinHig + 1, CrvHig + 1)
                            TagRenumberHelper(OIDs2Dlt, LinBeg, CrvBeg)
                            Answer = True
                        Case "Details"
                            Dim LinLst As List(Of String)
                            LinLst = New List(Of String)
                            Dim CrvLst As List(Of String)
                            CrvLst = New List(Of String)
                            Dim RetRes As KeyValuePair(Of ObjectId, String)
                            ' Tag texts are split by their first letter, and the numeric parts are
                            ' passed on to be shown as ranges.
                            For Each RetRes In TagValu
                                If RetRes.Value.StartsWith("L") Then
                                    LinLst.Add(RetRes.Value.Substring(1))
                                ElseIf RetRes.Value.StartsWith("C") Then
                                    CrvLst.Add(RetRes.Value.Substring(1))
                                End If
                            Next
                            '           ***
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Line Tags: " & Points.RangeString(LinLst), True)
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Curve Tags: " & Points.RangeString(CrvLst), True)
                            '           ***
                            Dim RowRes As KeyValuePair(Of String, ObjectId)
                            Using PmoDgd As DataGridView = New DataGridView
                                PmoDgd.AllowUserToAddRows = False
                                PmoDgd.RowHeadersVisible = False
                                PmoDgd.Columns.Add("COL000", "Label")
                                PmoDgd.Columns.Add("COL001", "Location")
                                PmoDgd.Columns.Add("COL002", "ObjectId")
                                PmoDgd.Tag = "Tag Label Report"
                                ' Rows follow the sorted keys, so the report lists line tags, then
                                ' curve tags, each in numeric order.
                                For Each RowRes In TagNams
                                    PmoDgd.Rows.Add(TagValu(RowRes.Value),
                                            SupExtPoint3d.ToStringXY(TagLoca(RowRes.Value), "F2"),
                                            SupExtObjectId.AsString(RowRes.Value))
                                Next
                                SupExtDataGrid.PromptOutput(PmoDgd)
                            End Using
                        ' Labels whose anchors lie on the picked object are numbered from the
                        ' chosen starts in their order along it. All other labels get numbers
                        ' above the old highest.
                        Case "Follow"
                            Dim EntOptLin As PromptEntityOptions
                            EntOptLin = New PromptEntityOptions(vbLf & "DS> Select Linear Object:")
                            Dim LinRes As PromptEntityResult
                            LinRes = SupExtEditor.ActEdt.GetEntity(EntOptLin)
                            If LinRes.Status = PromptStatus.OK Then
                                Dim LocLst As List(Of ObjectId)
                                LocLst = New List(Of ObjectId)

                                Using TR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    Dim LinEnt As Autodesk.AutoCAD.DatabaseServices.Entity
                                    LinEnt = LinRes.ObjectId.GetObject(OpenMode.ForRead)
                                    Dim LinCur As Autodesk.AutoCAD.DatabaseServices.Curve
                                    ' The picked entity is used as a Curve for the projection and
                                    ' distance calls below.
                                    LinCur = LinEnt
                                    Dim PtsLst As List(Of Point3d)
                                    PtsLst = SupExtEntity.Points(LinEnt, -1)
                                    ' The collected tags whose anchors lie on the line, in their order along it.
                                    For Each Oid As ObjectId In OIDs2Dlt
                                        ' An anchor counts as lying on the curve when its closest
                                        ' point, with no extension past the ends, is less than
                                        ' 0.001 drawing units away.
                                        If LinCur.GetClosestPointTo(TagLoca(Oid), False).DistanceTo(TagLoca(Oid)) < 0.001 Then
                                            LocLst.Add(Oid)
                                        End If
                                    Next
                                    ' Sorting by the distance along the curve of each anchor's
                                    ' projection orders the tags from the curve's start. For
                                    ' example, tags at distances 50 and 10 end up as the 10 tag
                                    ' first, then the 50 tag.
                                    LocLst = LocLst.OrderBy(Function(Oid) LinCur.GetDistAtPoint(LinCur.GetClosestPointTo(TagLoca(Oid), False))).ToList
                                    TR.Commit()
                                End Using
                                If RevSel = "Yes" Then
                                    OIDs2Dlt.Reverse()
                                    ' With reversing on, the followed tags are numbered from the
                                    ' curve's end instead of its start.
                                    LocLst.Reverse()
                                End If
                                ' For example, take five line labels with L40 as the highest, two
                                ' of them on the curve, and a start of 1. The first pass gives L41
                                ' to L45. The second gives the two on the curve L1 and L2. The
                                ' third gives the other three L41 to L43.
                                TagRenumberHelper(OIDs2Dlt, LinHig + 1, CrvHig + 1)
                                TagRenumberHelper(LocLst, LinBeg, CrvBeg)
                                For Each Oid As ObjectId In LocLst
                                    OIDs2Dlt.Remove(Oid)
                                Next
                                TagRenumberHelper(OIDs2Dlt, LinHig + 1, CrvHig + 1)
                                Answer = True
                            Else
                                ' Cancelling the pick also ends the menu loop, without any
                                ' renumbering.
                                Answer = True
                            End If
                        Case "Parameters"
                            Dim PmoInt As PromptIntegerOptions
                            PmoInt = New PromptIntegerOptions(vbCrLf & "DS> Starting Line Number:")
                            PmoInt.DefaultValue = LinBeg
                            PmoInt.AllowNone = True
                            Dim LinVal As PromptIntegerResult
                            LinVal = SupExtEditor.ActEdt.GetInteger(PmoInt)
                            ' The new values are stored and used only if all three prompts return
                            ' OK; the menu then repeats with them shown in its status line.
                            If LinVal.Status = PromptStatus.OK Then
                                Dim PmoBeg As PromptIntegerOptions
                                PmoBeg = New PromptIntegerOptions(vbCrLf & "DS> Starting Curve Number:")
                                PmoBeg.DefaultValue = CrvBeg
                                PmoBeg.AllowNone = True
                                Dim CrvVal As PromptIntegerResult
                                CrvVal = SupExtEditor.ActEdt.GetInteger(PmoBeg)
                                If CrvVal.Status = PromptStatus.OK Then
                                    Dim PmoSel As PromptKeywordOptions
                                    PmoSel = New PromptKeywordOptions(vbLf & "DS> Reverse Selection:")
                                    PmoSel.Keywords.Add("Yes")
                                    PmoSel.Keywords.Add("No")
                                    PmoSel.AllowNone = True
                                    PmoSel.Keywords.Default = RevSel
                                    Dim CrvSel As PromptResult
                                    CrvSel = SupExtEditor.ActEdt.GetKeywords(PmoSel)
                                    If CrvSel.Status = PromptStatus.OK Then
                                        GenRegistry.RegPutValue("C3DTools", SubKey, "LinBeg", LinVal.Value)
                                        LinBeg = LinVal.Value
                                        GenRegistry.RegPutValue("C3DTools", SubKey, "CrvBeg", CrvVal.Value)
                                        CrvBeg = CrvVal.Value
                                        GenRegistry.RegPutValue("C3DTools", SubKey, "RevSel", CrvSel.StringResult)
                                        RevSel = CrvSel.StringResult
                                    End If
                                End If
                            End If
                        ' The picked labels, in pick order, are numbered from the chosen starts.
                        ' Every other collected label is numbered above the old highest, just as
                        ' in Follow.
                        Case "Selection"
                            Dim SelTyp As New List(Of TypedValue)
                            SelTyp.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_SEGMENT_LABEL"))
                            Dim SelFlt As New SelectionFilter(SelTyp.ToArray)
                            Dim SelRes As PromptSelectionResult
                            SelRes = SupExtEditor.ActEdt.GetSelection(SelFlt)
                            If SelRes.Status = PromptStatus.OK Then
                                Dim LocLst As List(Of ObjectId)
                                ' The list is built from the picked ids as returned, not from the
                                ' label list collected at the start.
                                LocLst = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
                                If RevSel = "Yes" Then
                                    OIDs2Dlt.Reverse()
                                    LocLst.Reverse()
                                End If
                                TagRenumberHelper(OIDs2Dlt, LinHig + 1, CrvHig + 1)
                                TagRenumberHelper(LocLst, LinBeg, CrvBeg)
                                For Each Oid As ObjectId In LocLst
                                    OIDs2Dlt.Remove(Oid)
                                Next
                                TagRenumberHelper(OIDs2Dlt, LinHig + 1, CrvHig + 1)
                                Answer = True
                                Answer = True
                            End If
                        Case "eXit"
                            Answer = True
                        Case "Zoom"
                            Dim PmoStr As PromptStringOptions
                            PmoStr = New PromptStringOptions(vbCrLf & "DS> Tag Name:")
                            Dim ZumRes As PromptResult
                            ZumRes = SupExtEditor.ActEdt.GetString(PmoStr)
                            If ZumRes.Status = PromptStatus.OK Then
                                ' The typed name must match a collected tag text exactly, because
                                ' the dictionary's default string comparison is case-sensitive.
                                If TagName.ContainsKey(ZumRes.StringResult) Then
                                    Dim ZumVal As Point3d
                                    ZumVal = TagLoca(TagName(ZumRes.StringResult))
                                    SupExtEditor.ZoomCenter(SupExtEditor.ActEdt, ZumVal, 0)
                                Else
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Tag (" & ZumRes.StringResult & ") Not Found !!!", True)
                                End If
                            End If
                    End Select
                    '           ***
                    GenRegistry.RegPutValue("C3DTools", SubKey, "PriOpt", Method.StringResult)
                Else
                    ' Any status other than OK, such as a cancel, ends the loop.
                    Answer = True
                End If
            Loop
        Else
            ' Reached when SelectAll does not return OK, for example when the drawing has no
            ' general segment labels.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Line/Curve Tags Found !!!", True)
        End If
        '---------------------------
    End Sub
    ''' <summary>
    ''' Writes the line and curve starting numbers into the document's tag renumbering settings. It
    ''' then runs "_EDITTAGNUMBERS" on the ids in the order given, with command echo off. The
    ''' settings are not restored afterwards, so the drawing keeps the last starting numbers passed
    ''' in.
    ''' </summary>
    Private Sub TagRenumberHelper(ByVal OidLst As List(Of ObjectId), ByVal LinBeg As Integer, ByVal CrvBeg As Integer)
        '------------------------------------------------------------------------------------------------------------
        'Purpose:   Tag Renumbering Helper
        'Date:      06/08/2015
        '------------------------------------------------------------------------------------------------------------
        Using TR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim CivDoc As CivilDocument
            CivDoc = CivilApplication.ActiveDocument
            CivDoc.Settings.TagSettings.Renumbering.LinesStartingNumber = LinBeg
            CivDoc.Settings.TagSettings.Renumbering.CurvesStartingNumber = CrvBeg
            '---------------------------
            Dim OldEcho As Object = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CMDECHO")
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("CMDECHO", 0)
            Using ReqBuf As ResultBuffer = New ResultBuffer
                ReqBuf.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_EDITTAGNUMBERS"))
                For Each Oid As ObjectId In OidLst
                    ' The ids are queued in list order, and that order is what the callers vary to
                    ' control which tag gets which number.
                    ReqBuf.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ObjectId, Oid))
                Next
                ' The empty string acts like pressing Enter, which ends the command's object
                ' selection.
                ReqBuf.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, String.Empty))
                SupExtEditor.RunCommand(ReqBuf)
            End Using
            ' CMDECHO is restored to the value it had before this helper ran.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("CMDECHO", OldEcho)
            '---------------------------
            TR.Commit()
        End Using
        '-------------------------------------------------------------------------------
    End Sub

End Module
