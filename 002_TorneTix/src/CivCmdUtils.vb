' Provides two Civil 3D commands that rewrite annotation in the active drawing. NoteCommands
' converts multileaders into general note labels, or the reverse. It carries over layer, position
' and text, and erases each source object. TagControl gathers every general segment label shown as
' a tag and indexes its tag name, object and anchor point. It then loops over a keyword menu to
' report tags, zoom to them or renumber them through TagRenumberHelper, which sets the document's
' starting tag numbers and runs the edit tag numbers command. Prompt choices and starting numbers
' persist in the registry under the C3DTools key between runs.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports DotNetSupp
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms

Module CivCmdUtils

    ''' <summary>
    ''' Asks for a direction and stores it in the registry as the next default. Forward replaces
    ''' selected multileaders with general note labels. Reverse replaces selected general note
    ''' labels with multileaders, taking the text either from the label's contents or from its first
    ''' text component override.
    ''' </summary>
    Public Sub NoteCommands()
        ':::::::::::::::::::::::::::::::::::::::
        SetCommandHelp(ActEdt, "")
        ':::::::::::::::::::::::::::::::::::::::
        Dim RegSec As String = "LabNotCon"

        ':::::::::::::::::::::::::::::::::::::::
        Dim OptionsKey As New PromptKeywordOptions(vbCrLf & "DS> Option: ")
        OptionsKey.Keywords.Add("Forward")
        OptionsKey.Keywords.Add("Reverse")
        ' The last accepted keyword, stored under PriOpt, becomes the default; Forward is used
        ' when nothing is stored yet.
        OptionsKey.Keywords.Default = RegGetValue("C3DTools", RegSec, "PriOpt", "Forward")
        OptionsKey.AllowNone = True
        Dim ResultKey As PromptResult
        ResultKey = ActEdt.GetKeywords(OptionsKey)
        ' Both OK and None pass, so pressing Enter still proceeds. A result matching neither
        ' keyword falls through the Select Case and converts nothing.
        If ResultKey.Status = PromptStatus.OK Or ResultKey.Status = PromptStatus.None Then
            RegPutValue("C3DTools", RegSec, "PriOpt", ResultKey.StringResult)
            Select Case ResultKey.StringResult
                Case "Forward"
                    '::::::::::::::::::::::::::::::::::::::::::::::::::
                    EchoString(ActEdt, "DS> Select MultiLeaders to Convert ...", True)

                    Dim FilterList As New List(Of TypedValue)
                    FilterList.Add(New TypedValue(DxfCode.Start, "MULTILEADER"))
                    Dim DxfFilter As New SelectionFilter(FilterList.ToArray)
                    Dim Selection As PromptSelectionResult = ActEdt.GetSelection(DxfFilter)
                    ' A null Value means the selection was cancelled or empty, so no transaction
                    ' is started.
                    If Not Selection.Value Is Nothing Then
                        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
                        Using trn As Transaction = ActDbs.TransactionManager.StartTransaction
                            ' Every new label takes the drawing's first general note label style
                            ' and first marker style.
                            Dim IdTextStyle As ObjectId = civDoc.Styles.LabelStyles.GeneralNoteLabelStyles.Item(0)
                            Dim IdMarkerStyle As ObjectId = civDoc.Styles.MarkerStyles.Item(0)
                            For Each CurId As ObjectId In Selection.Value.GetObjectIds
                                Dim Leader As MLeader = CurId.GetObject(OpenMode.ForWrite)
                                Using MText As MText = Leader.MText
                                    ' Leaders with no MText content are skipped before Erase, so
                                    ' they stay in the drawing unchanged.
                                    If MText Is Nothing Then Continue For
                                    Dim ObjId As ObjectId = NoteLabel.Create(Leader.GetFirstVertex(0), IdTextStyle, IdMarkerStyle)
                                    Dim FirmLabel As NoteLabel = ObjId.GetObject(OpenMode.ForWrite)
                                    FirmLabel.LayerId = Leader.LayerId
                                    FirmLabel.LabelLocation = MText.Location
                                    ' The MText text overrides only the first text component of
                                    ' the label.
                                    FirmLabel.SetTextComponentOverride(FirmLabel.GetTextComponentIds(0), MText.Text)
                                End Using
                                ' If anything throws before Commit, disposing the transaction
                                ' rolls back every label created and every erase made so far.
                                Leader.Erase()
                            Next CurId
                            trn.Commit()
                        End Using
                    End If
                Case "Reverse"
                    '::::::::::::::::::::::::::::::::::::::::::::::::::
                    EchoString(ActEdt, "DS> Select GeneralNoteLabels to Convert ...", True)

                    Dim FilterList As New List(Of TypedValue)
                    FilterList.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_NOTE_LABEL"))
                    Dim DxfFilter As New SelectionFilter(FilterList.ToArray)
                    Dim Selection As PromptSelectionResult = ActEdt.GetSelection(DxfFilter)
                    If Not Selection.Value Is Nothing Then
                        ' The content source is asked for only after a selection exists, and it is
                        ' remembered under RevOpt.
                        Dim ContentValKey As New PromptKeywordOptions(vbCrLf & "DS> Option: ")
                        ContentValKey.Keywords.Add("Contents")
                        ContentValKey.Keywords.Add("Template")
                        ContentValKey.Keywords.Default = RegGetValue("C3DTools", RegSec, "RevOpt", "Contents")
                        ContentValKey.AllowNone = True
                        Dim ContentResKey As PromptResult
                        ContentResKey = ActEdt.GetKeywords(ContentValKey)
                        If ContentResKey.Status = PromptStatus.OK Or ContentResKey.Status = PromptStatus.None Then
                            RegPutValue("C3DTools", RegSec, "RevOpt", ContentResKey.StringResult)
                            Using trn As Transaction = ActDbs.TransactionManager.StartTransaction
                                Dim ModelSpace As BlockTableRecord = ActDbs.ModelSpace(OpenMode.ForWrite)
                                For Each ObjId As ObjectId In Selection.Value.GetObjectIds
                                    Dim FirmLabel As NoteLabel = ObjId.GetObject(OpenMode.ForWrite)
                                    Dim PosAnc As Point3d = FirmLabel.AnchorInfo.Location
                                    Dim PosLoc As Point3d = FirmLabel.LabelLocation
                                    ' This placeholder remains only if the result matches neither
                                    ' keyword.
                                    Dim NoteTxt As String = "???"
                                    Select Case ContentResKey.StringResult
                                        Case "Contents"
                                            ' Contents takes the text computed by
                                            ' CivCommon.TextString; Template takes the stored
                                            ' override of the first text component.
                                            NoteTxt = CivCommon.TextString(FirmLabel)
                                        Case "Template"
                                            NoteTxt = FirmLabel.GetTextComponentOverride(FirmLabel.GetTextComponentIds(0))
                                    End Select
                                    ' The new leader runs from the label's anchor to its text
                                    ' location, mirroring how Forward placed the label.
                                    Dim NewLead As MLeader = ModelSpace.AddMleader(PosAnc, PosLoc, NoteTxt).GetObject(OpenMode.ForWrite)
                                    ' Only the color index and the layer carry over from the label
                                    ' to the leader.
                                    NewLead.ColorIndex = FirmLabel.ColorIndex
                                    NewLead.LayerId = FirmLabel.LayerId
                                    FirmLabel.Erase()
                                Next ObjId
                                trn.Commit()
                            End Using
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Collects the tag-mode segment labels once, then repeats a keyword menu until a renumbering
    ''' choice, eXit or a non-OK prompt ends it. Details, Parameters and Zoom return to the menu;
    ''' All, Follow and Selection renumber and then finish.
    ''' </summary>
    Public Sub TagControl()
        '::::::::::::::::::::::::::::::::::::::::::
        SetCommandHelp(ActEdt, "")
        '::::::::::::::::::::::::::::::::::::::::::
        Dim RegSec As String = "LabTagCon"

        '::::::::::::::::::::::::::::::::::::::::::
        Dim LinBeg As Integer = RegGetValue("C3DTools", RegSec, "LinBeg", 1)
        Dim CrvBeg As Integer = RegGetValue("C3DTools", RegSec, "CrvBeg", 1)
        Dim RevSel As String = RegGetValue("C3DTools", RegSec, "RevSel", "Yes")

        '::::::::::::::::::::::::::::::::::::::::::
        Dim StrDat As Date = Now
        EchoString(ActEdt, "DS> Collecting Tag Information ... ", False)
        GenSystem.DoEvents()

        '::::::::::::::::::::::::::::::::::::::::::
        Dim nLinCnt As Integer
        Dim nCrvCnt As Integer
        ' Highest line and curve numbers found. The renumbering passes start one above them to
        ' move every tag out of the target range.
        Dim nLinMax As Integer
        Dim nCrvMax As Integer

        '::::::::::::::::::::::::::::::::::::::::::
        Dim FilterList As New List(Of TypedValue)
        ' The four maps share keys. TagNamDic maps a tag name such as L12 to its label, and
        ' OidNamDic and PosNamDic map the label to its name and anchor point. TagOidDic holds
        ' zero-padded keys so that its sorted order is numeric within each letter.
        Dim TagOidDic As New SortedDictionary(Of String, ObjectId)
        Dim TagNamDic As New Dictionary(Of String, ObjectId)
        Dim OidNamDic As New Dictionary(Of ObjectId, String)
        Dim PosNamDic As New Dictionary(Of ObjectId, Point3d)

        '::::::::::::::::::::::::::::::::::::::::::'Populate Label OidLst
        FilterList.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_SEGMENT_LABEL"))
        Dim DxfFilter As New SelectionFilter(FilterList.ToArray)
        ' SelectAll scans the whole drawing without asking the user to pick; only a status of OK
        ' continues.
        Dim Selection As PromptSelectionResult = ActEdt.SelectAll(DxfFilter)
        If Selection.Status = PromptStatus.OK Then
            Dim Coll As New List(Of ObjectId)
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each LabOid As ObjectId In Selection.Value.GetObjectIds
                    Dim Label As GeneralSegmentLabel = LabOid.GetObject(OpenMode.ForRead)
                    Dim LabSty As LabelStyle = Label.LineLabelStyleId.GetObject(OpenMode.ForRead)
                    ' Labels whose line label style does not display as a tag are ignored entirely
                    ' and never renumbered.
                    If LabSty.Properties.Label.DisplayMode.Value = LabelDisplayModeType.Tag Then
                        Dim exp As New DBObjectCollection
                        ' Exploding the label yields a block reference, and exploding that exposes
                        ' the tag text as MText; the tag name is read from there.
                        Label.Explode(exp)
                        If exp.Count > 0 Then
                            Using blk As BlockReference = exp(0)
                                Dim bc As New DBObjectCollection
                                blk.Explode(bc)
                                For Each obj As Object In bc
                                    If TypeOf obj Is MText Then
                                        Dim TagNam As String = CType(obj, MText).Text
                                        ' Everything after the first character is read as the
                                        ' number, e.g. L12 gives 12 and C3 gives 3.
                                        Dim TagNum As Integer = TagNam.Substring(1).ToInteger
                                        ' Names starting with other letters are still recorded
                                        ' below but do not raise either maximum.
                                        If TagNam.StartsWith("L") Then
                                            nLinCnt += 1
                                            nLinMax = Math.Max(nLinMax, TagNum)
                                        ElseIf TagNam.StartsWith("C") Then
                                            nCrvCnt += 1
                                            nCrvMax = Math.Max(nCrvMax, TagNum)
                                        End If
                                        ' Dictionary.Add throws on a repeated key, so two labels
                                        ' showing the same tag name, or one label yielding two
                                        ' MText objects, stop the scan.
                                        TagNamDic.Add(TagNam, LabOid)
                                        OidNamDic.Add(LabOid, TagNam)
                                        PosNamDic.Add(LabOid, Label.AnchorInfo.Location)
                                        ' Pads the number to eight digits. 12 has length 2, so six
                                        ' zeros are prepended and L12 becomes L00000012, which
                                        ' sorts after L00000009 as a string.
                                        Dim TagPos As String = StrDup(8 - TagNum.ToString.Length, "0") & TagNum.ToString
                                        TagOidDic.Add(TagNam.Substring(0, 1) & TagPos, LabOid)
                                    End If

                                    ' Each exploded piece is a new object outside the database, so
                                    ' it is disposed once inspected.
                                    obj.Dispose()
                                Next
                            End Using
                        End If
                        ' Coll keeps every tag-mode label in scan order and is the list the menu
                        ' choices renumber.
                        Coll.Add(LabOid)
                    End If
                Next LabOid
                Trans.Commit()
            End Using

            EchoString(ActEdt, "DS> Collecting Tag Information ... " & Now.Subtract(StrDat).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()

            ' Ended is set by eXit, by a non-OK prompt, or after a renumbering choice completes.
            Dim Ended As Boolean = False
            While Ended = False
                EchoString(ActEdt, "DS> Starting Line:(" & LinBeg & "), Starting Curve:(" & CrvBeg & "), Reverse Selection:(" & RevSel & ") ...", True)
                Dim TagVecKey As New PromptKeywordOptions(vbCrLf & "DS> Method:")
                TagVecKey.Keywords.Add("All")
                TagVecKey.Keywords.Add("Details")
                TagVecKey.Keywords.Add("Follow")
                TagVecKey.Keywords.Add("Parameters")
                TagVecKey.Keywords.Add("Selection")
                TagVecKey.Keywords.Add("eXit")
                TagVecKey.Keywords.Add("Zoom")
                ' The menu default is the last chosen keyword, stored under PriOpt.
                TagVecKey.Keywords.Default = RegGetValue("C3DTools", RegSec, "PriOpt", "All")
                TagVecKey.AllowNone = True
                Dim ResultKey As PromptResult = ActEdt.GetKeywords(TagVecKey)
                ' Any status other than OK, such as a cancel, ends the loop.
                If ResultKey.Status = PromptStatus.OK Then
                    Select Case ResultKey.StringResult
                        Case "All"
                            ' Reverse mutates Coll in place, so renumbering follows the reverse of
                            ' scan order.
                            If RevSel = "Yes" Then Coll.Reverse()
                            ' The first pass moves every tag above the old maximum, then the
                            ' second numbers them from the chosen starts. E.g. for line tags L1 to
                            ' L5, the first pass gives L6 to L10, freeing L1 to L5 for the second
                            ' pass to assign in Coll order.
                            TagRenumberHelper(Coll, nLinMax + 1, nCrvMax + 1)
                            TagRenumberHelper(Coll, LinBeg, CrvBeg)
                            Ended = True
                        Case "Details"
                            '================================================================================
                            Dim LinLst As New List(Of String)
                            Dim CrvLst As New List(Of String)
                            ' Builds the line and curve number lists for the range summary, with
                            ' the letter prefix removed.
                            For Each DicKey As KeyValuePair(Of ObjectId, String) In OidNamDic
                                If DicKey.Value.StartsWith("L") Then
                                    LinLst.Add(DicKey.Value.Substring(1))
                                ElseIf DicKey.Value.StartsWith("C") Then
                                    CrvLst.Add(DicKey.Value.Substring(1))
                                End If
                            Next DicKey
                            EchoString(ActEdt, "DS> Line Tags: " & Points.RangeString(LinLst), True)
                            EchoString(ActEdt, "DS> Curve Tags: " & Points.RangeString(CrvLst), True)
                            '================================================================================
                            Using TagDataGrid As New DataGridView
                                TagDataGrid.AllowUserToAddRows = False
                                TagDataGrid.RowHeadersVisible = False
                                TagDataGrid.Columns.Add("COL000", "Label")
                                TagDataGrid.Columns.Add("COL001", "Location")
                                TagDataGrid.Columns.Add("COL002", "ObjectId")
                                TagDataGrid.Tag = "Tag Label Report"
                                ' Rows follow TagOidDic's padded keys, so all C tags come before L
                                ' tags and each group is in numeric order.
                                For Each DicKey As KeyValuePair(Of String, ObjectId) In TagOidDic
                                    ' Location shows only the anchor's X and Y, to two decimals.
                                    TagDataGrid.Rows.Add(OidNamDic(DicKey.Value), PosNamDic(DicKey.Value).ToStringXY("F2"), DicKey.Value.AsString)
                                Next DicKey
                                PromptOutput(TagDataGrid)
                            End Using
                            '================================================================================
                        Case "Follow"
                            Dim PicOpt As New PromptEntityOptions(vbLf & "DS> Select Linear Object:")
                            Dim PicRes As PromptEntityResult = ActEdt.GetEntity(PicOpt)
                            If Not PicRes.Status = PromptStatus.OK Then
                                Ended = True
                            Else
                                Dim Renum As New List(Of ObjectId)
                                Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                                    Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = PicRes.ObjectId.GetObject(OpenMode.ForRead)
                                    ' The picked entity is used as a Curve for the distance tests
                                    ' below.
                                    Dim Cur As Autodesk.AutoCAD.DatabaseServices.Curve = Ent
                                    Dim Vrtx3d As Point3dCollection = Ent.Points(-1)
                                    ' The collected tags whose anchors lie on the line, in their order along it.
                                    For Each ObjId As ObjectId In Coll
                                        ' A tag counts as lying on the curve when its anchor is
                                        ' within 0.001 drawing units of the closest point, with
                                        ' the curve not extended.
                                        If Cur.GetClosestPointTo(PosNamDic(ObjId), False).DistanceTo(PosNamDic(ObjId)) < 0.001 Then
                                            Renum.Add(ObjId)
                                        End If
                                    Next ObjId
                                    ' Sorts by distance from the curve's start, so the tag nearest
                                    ' the start is renumbered first. E.g. anchors at 40, 5 and 120
                                    ' along the curve are ordered 5, 40, 120.
                                    Renum = Renum.OrderBy(Function(ObjId) Cur.GetDistAtPoint(Cur.GetClosestPointTo(PosNamDic(ObjId), False))).ToList
                                    Trans.Commit()
                                End Using
                                ' Reversing both lists makes Yes number the followed tags starting
                                ' from the curve's end.
                                If RevSel = "Yes" Then
                                    Coll.Reverse()
                                    Renum.Reverse()
                                End If
                                ' Uses three passes: lift every tag above the old maximum, number
                                ' the followed tags from the starts, then renumber the rest from
                                ' one above the maximum again. E.g. with a maximum of L10, LinBeg
                                ' 1 and three line tags on the curve, those become L1 to L3 and
                                ' the others restart at L11.
                                TagRenumberHelper(Coll, nLinMax + 1, nCrvMax + 1)
                                TagRenumberHelper(Renum, LinBeg, CrvBeg)
                                ' Removal matches by ObjectId, leaving Coll with only the tags
                                ' that are not on the curve.
                                For Each ObjId As ObjectId In Renum
                                    Coll.Remove(ObjId)
                                Next ObjId
                                TagRenumberHelper(Coll, nLinMax + 1, nCrvMax + 1)
                                Ended = True
                            End If
                        Case "eXit"
                            Ended = True
                        Case "Parameters"
                            ' Parameters only updates the settings and returns to the menu.
                            Dim LinVal As New PromptIntegerOptions(vbCrLf & "DS> Starting Line Number:")
                            LinVal.DefaultValue = LinBeg
                            LinVal.AllowNone = True
                            Dim LinRes As PromptIntegerResult = ActEdt.GetInteger(LinVal)
                            If LinRes.Status = PromptStatus.OK Then
                                Dim CrvVal As New PromptIntegerOptions(vbCrLf & "DS> Starting Curve Number:")
                                CrvVal.DefaultValue = CrvBeg
                                CrvVal.AllowNone = True
                                Dim CrvRes As PromptIntegerResult = ActEdt.GetInteger(CrvVal)
                                If CrvRes.Status = PromptStatus.OK Then
                                    Dim RevKey As New PromptKeywordOptions(vbLf & "DS> Reverse Selection:")
                                    RevKey.Keywords.Add("Yes")
                                    RevKey.Keywords.Add("No")
                                    RevKey.AllowNone = True
                                    RevKey.Keywords.Default = RevSel
                                    Dim RevRes As PromptResult = ActEdt.GetKeywords(RevKey)
                                    ' The values are saved and applied only when all three prompts
                                    ' return OK; any other status, including None, keeps the
                                    ' previous values.
                                    If RevRes.Status = PromptStatus.OK Then
                                        RegPutValue("C3DTools", RegSec, "LinBeg", LinRes.Value)
                                        LinBeg = LinRes.Value
                                        RegPutValue("C3DTools", RegSec, "CrvBeg", CrvRes.Value)
                                        CrvBeg = CrvRes.Value
                                        RegPutValue("C3DTools", RegSec, "RevSel", RevRes.StringResult)
                                        RevSel = RevRes.StringResult
                                    End If
                                End If
                            End If
                        Case "Selection"
                            '================================================================================
                            '================================================================================
                            '================================================================================
                            Dim FilterList2 As New List(Of TypedValue)
                            FilterList2.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_SEGMENT_LABEL"))
                            Dim DxfFilter2 As New SelectionFilter(FilterList2.ToArray)
                            Dim Selection2 As PromptSelectionResult = ActEdt.GetSelection(DxfFilter2)
                            If Selection2.Status = PromptStatus.OK Then
                                ' The order of the picked labels sets the new numbering order.
                                Dim OidLst2 As New List(Of ObjectId)(Selection2.Value.GetObjectIds)
                                If RevSel = "Yes" Then
                                    Coll.Reverse()
                                    OidLst2.Reverse()
                                End If
                                TagRenumberHelper(Coll, nLinMax + 1, nCrvMax + 1)
                                TagRenumberHelper(OidLst2, LinBeg, CrvBeg)
                                ' Picked labels not in Coll, such as non-tag labels, are not found
                                ' by Remove, yet they were still passed to the renumbering above.
                                For Each ObjId As ObjectId In OidLst2
                                    Coll.Remove(ObjId)
                                Next ObjId
                                TagRenumberHelper(Coll, nLinMax + 1, nCrvMax + 1)
                                Ended = True
                                Ended = True
                            End If
                            '================================================================================
                            '================================================================================
                            '================================================================================
                        Case "Zoom"
                            Dim NamKey As New PromptStringOptions(vbCrLf & "DS> Tag Name:")
                            Dim NamRes As PromptResult = ActEdt.GetString(NamKey)
                            If NamRes.Status = PromptStatus.OK Then
                                ' The lookup uses the default case-sensitive comparison, so l12
                                ' does not match L12.
                                If TagNamDic.ContainsKey(NamRes.StringResult) Then
                                    Dim TagPnt As Point3d = PosNamDic(TagNamDic(NamRes.StringResult))
                                    ZoomCenter(ActEdt, TagPnt, 0)
                                Else
                                    EchoString(ActEdt, "DS> Tag (" & NamRes.StringResult & ") Not Found !!!", True)
                                End If
                            End If
                    End Select
                    ' Stored after every OK choice, eXit included, so the next run offers it as
                    ' the default.
                    RegPutValue("C3DTools", RegSec, "PriOpt", ResultKey.StringResult)
                Else
                    Ended = True
                End If
            End While
        Else
            EchoString(ActEdt, "DS> No Line/Curve Tags Found !!!", True)
        End If

    End Sub
    ''' <summary>
    ''' Renumbers the given labels in list order. It sets the document's tag starting numbers and
    ''' runs the edit tag numbers command with each label as input. The settings keep these starting
    ''' numbers after the call.
    ''' </summary>
    Private Sub TagRenumberHelper(ByVal OidLst As List(Of ObjectId), ByVal LinBeg As Integer, ByVal CrvBeg As Integer)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
            CivDoc.Settings.TagSettings.Renumbering.LinesStartingNumber = LinBeg
            CivDoc.Settings.TagSettings.Renumbering.CurvesStartingNumber = CrvBeg
            ' With CMDECHO at 0 the command's prompts stay off the command line; it is set to 1
            ' again afterwards.
            SetSystemVariable("CMDECHO", 0)
            Using csvResult As New ResultBuffer
                ' In the result buffer, 5005 marks a string and 5006 an entity name. The buffer
                ' holds the command name, then one entry per label, then an empty string that ends
                ' object selection.
                csvResult.Add(New TypedValue(5005, "_EDITTAGNUMBERS"))
                For Each ObjId As ObjectId In OidLst
                    csvResult.Add(New TypedValue(5006, ObjId))
                Next ObjId
                csvResult.Add(New TypedValue(5005, ""))
                RunCommand(csvResult)
            End Using
            SetSystemVariable("CMDECHO", 1)
            ' Commit keeps the changed starting-number settings in the document.
            Trans.Commit()
        End Using
    End Sub

End Module
