' Converts selected AutoCAD block inserts into survey points through a Windows form. A selection
' filtered to inserts of the chosen block names fills OidLst, and Accept becomes usable only when
' that selection returned at least one id. Accept reads each insert in one transaction. Attributed
' inserts give their number, description and elevation by matching attribute tags against
' comma-separated tag lists. Inserts without attributes have the leaders and text in their block
' definition scanned instead. Points with a valid location are audited and added to the chosen
' point group, and the source inserts can then be erased. Tag lists and options are saved to the
' registry on close and read back on load.
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class PntConvBlock

    ''' <summary>
    ''' Replaced only by BlkSel_Click when a selection succeeds, and read by both passes of
    ''' Accept_Click.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Serves as both the registry subkey for saved settings and the help topic key.
    ''' </summary>
    Private ObjKey As String = "PntCnvBlk"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' Reading, erasing and posting all share this transaction, so anything that throws before
        ' T.Commit leaves the drawing unchanged when the Using block disposes it.
        Using T As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BtbKey As ObjectId
            BtbKey = ActDbs.BlockTableId
            Dim BtbRec As BlockTable
            BtbRec = BtbKey.GetObject(OpenMode.ForRead)
            ProgressInit(ActEdt(), "Processing:", OidLst.Count)
            Dim PntLst As New List(Of SurveyPoint)
            For Each BlkKey In OidLst
                Dim BrfRec As BlockReference
                ' The call does not open erased objects but does force-open inserts on locked
                ' layers, so such inserts are still read.
                BrfRec = BlkKey.GetObject(OpenMode.ForWrite, False, True)
                ' Stays "<Auto>" unless a matching attribute or a whole-number text supplies a
                ' number.
                Dim PntNum As String = "<Auto>"
                Dim BlkLxy As Point3d = BrfRec.Position
                Dim PntDes As String = ""
                If BrfRec.AttributeCollection.Count > 0 Then
                    Dim AtcCol As AttributeCollection
                    AtcCol = BrfRec.AttributeCollection
                    For Each AtcOid As ObjectId In AtcCol
                        Dim AtfRfc As AttributeReference
                        AtfRfc = T.GetObject(AtcOid, OpenMode.ForRead)
                        Dim AtbTag As String = AtfRfc.Tag
                        Dim AtbStr As String = AtfRfc.TextString
                        ' Matching tests whether the whole text box contains the tag, ignoring
                        ' case. With "NUM,PT" in the box, a tag "N" also matches because "NUM"
                        ' contains it. The point-number list is checked first and the description
                        ' list second, so a tag found in several lists is used only for the first
                        ' match.
                        If BlkPnt.Text.ToUpper.Contains(AtbTag.ToUpper) Then
                            PntNum = AtbStr
                        ElseIf BlkDes.Text.ToUpper.Contains(AtbTag.ToUpper) Then
                            PntDes = AtbStr
                        ElseIf BlkElv.Text.Equals("*") OrElse BlkElv.Text.ToUpper.Contains(AtbTag.ToUpper) Then
                            If BlkObt.Checked Then
                                ' The text is cleaned first and must then pass IsNumeric before
                                ' Val parses it into the elevation.
                                AtbStr = GenStrings.StripSpecial(GenStrings.StripAlpha(AtbStr), ".")
                                If IsNumeric(AtbStr) Then SupExtPoint3d.SetElevAbsolute(BlkLxy, Val(AtbStr))
                            End If
                        End If
                    Next AtcOid
                Else
                    ' An insert without attributes is read through its block definition, looked up
                    ' by the insert's name; BtbKey is reused here. Every insert of the same block
                    ' therefore yields the same text values, and only leader positions differ per
                    ' insert.
                    BtbKey = BtbRec.Item(BrfRec.Name)
                    Dim BdfRec As BlockTableRecord
                    BdfRec = BtbKey.GetObject(OpenMode.ForRead)
                    For Each BenKey As ObjectId In BdfRec
                        Dim BenCur As Entity
                        BenCur = T.GetObject(BenKey, OpenMode.ForRead)
                        If TypeOf BenCur Is Leader Then
                            ' A leader affects the location only in the leader position mode. Its
                            ' start point in block coordinates is mapped to world coordinates with
                            ' the insert's BlockTransform.
                            If BlkPos.Text.StartsWith("Leader") Then
                                Dim BldCur As Leader = BenCur
                                Dim LdrPnt As Point3d = BldCur.StartPoint.TransformBy(BrfRec.BlockTransform)
                                ' A zero Z in the definition keeps the current elevation and takes
                                ' only X and Y. For example, an insert at Z 10 with a leader start
                                ' of (2,3,0) gives a location at the transformed X,Y and Z 10. A
                                ' nonzero Z replaces the whole point, including any elevation set
                                ' by text scanned earlier.
                                If BldCur.StartPoint.Z.Equals(0) Then
                                    BlkLxy = New Point3d(LdrPnt.X, LdrPnt.Y, BlkLxy.Z)
                                Else : BlkLxy = LdrPnt
                                End If
                            End If
                        ElseIf SupExtEntity.HasText(BenCur) Then
                            Dim EndStr As String = SupExtEntity.GetText(BenCur, True)
                            ' Texts starting with "N=" or "E=" are ignored. Of the rest, a numeric
                            ' result containing "." becomes the elevation, a numeric result
                            ' without one becomes the point number, and anything else becomes the
                            ' description. Each field keeps the last text that set it, and the
                            ' description receives the stripped string.
                            If Not EndStr.Trim.StartsWith("N=") AndAlso Not EndStr.Trim.StartsWith("E=") Then
                                EndStr = GenStrings.StripNonNumber(EndStr, True)
                                If IsNumeric(EndStr) Then
                                    If EndStr.Contains(".") Then
                                        SupExtPoint3d.SetElevAbsolute(BlkLxy, GenStrings.ToDouble(EndStr))
                                    Else
                                        PntNum = EndStr
                                    End If
                                Else
                                    PntDes = EndStr
                                End If
                            End If
                        End If
                    Next BenKey
                End If
                ' Inserts whose location fails this check add no point but still advance the
                ' progress count.
                If SupExtPoint3d.IsValid(BlkLxy) Then
                    Dim SrvPnt As New SurveyPoint
                    SrvPnt.Point = PntNum
                    SrvPnt.Location = BlkLxy
                    SrvPnt.Layer = BrfRec.Layer
                    SrvPnt.RawDescription = PntDes
                    PntLst.Add(SrvPnt)
                End If
                ProgressBump(ActEdt)
            Next BlkKey
            ProgressStop(ActEdt)
            ' Deletion runs only after every insert has been read. An SRVPNO1 insert is not erased
            ' directly. Instead, each owning group that has exactly three members and a name not
            ' starting with "DSPG" has all its valid members erased, the insert included, and then
            ' the group itself. Without such a group the insert is left in place.
            If BlkDel.Checked Then
                For Each BlkOid In OidLst
                    Dim BlkBlk As BlockReference
                    BlkBlk = BlkOid.GetObject(OpenMode.ForWrite)
                    If BlkBlk.Name.ToUpper = "SRVPNO1" Then
                        For Each DdgOwn In GroupOwnerIds(BlkOid)
                            Dim DdgGRp As Group
                            DdgGRp = DdgOwn.GetObject(OpenMode.ForWrite)
                            If Not DdgGRp.Name.StartsWith("DSPG") And DdgGRp.NumEntities = 3 Then
                                For Each DdgOid In ObjectIds(DdgGRp)
                                    If DdgOid.IsValid Then
                                        Dim DdgCur As Entity = DdgOid.GetObject(OpenMode.ForWrite)
                                        DdgCur.Erase()
                                    End If
                                Next DdgOid
                                DdgGRp.Erase()
                            End If
                        Next DdgOwn
                    Else : BlkBlk.Erase()
                    End If
                Next
            End If
            ' DoEvents lets the message appear before the possibly long point posting.
            EchoString(ActEdt, "DS> Posting Points to Drawing ... ", False)
            GenSystem.DoEvents()
            ' The whole list is audited before being added to the point group named in PntGrp.
            PointList.Audit(PntLst)
            Points.Add(PntLst, False, PntGrp.Text)
            EchoString(ActEdt, "DS> Posting Points to Drawing ... Done.", True)
            GenSystem.DoEvents()
            T.Commit()
        End Using
        ' Closing here runs MainForm_FormClosing, which saves the settings.
        Me.Close()
    End Sub

    ''' <summary>
    ''' The three pick buttons add a tag taken from an attribute chosen in the drawing to the
    ''' matching tag list.
    ''' </summary>
    Private Sub BlkPar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlkPar.Click
        BlockSuppPick(BlkPnt)
    End Sub

    Private Sub BlkEar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlkEar.Click
        BlockSuppPick(BlkElv)
    End Sub

    Private Sub BlkDar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlkDar.Click
        BlockSuppPick(BlkDes)
    End Sub

    Private Sub BlkPik_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BlkPik.Click
        ' The chosen insert's block name is placed in BlkLst, so the next selection filters on
        ' that block.
        Dim PeoSym As New PromptEntityOptions(vbLf & "DS> Example Insert: ")
        PeoSym.SetRejectMessage(vbLf & "DS> Selection Error !")
        PeoSym.AddAllowedClass(GetType(BlockReference), True)
        Dim PerSym As PromptEntityResult = ActEdt.GetEntity(PeoSym)
        If PerSym.Status = PromptStatus.OK Then
            Dim BlkOid As ObjectId = PerSym.ObjectId
            Using T As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim BlkBrf As BlockReference
                BlkBrf = BlkOid.GetObject(OpenMode.ForRead)
                BlkLst.Text = BlkBrf.Name
                T.Commit()
            End Using
        End If
    End Sub

    Private Sub BlkSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlkSel.Click
        FormHide(ActEdt, Me, False)
        Dim DslTyp As New List(Of TypedValue)
        DslTyp.Add(New TypedValue(DxfCode.Start, "INSERT"))
        ' A single entry of "*" leaves only the INSERT filter, so any block matches. Several
        ' entries are wrapped in an <OR ... OR> group of block names.
        If BlkLst.SelectedItems.Count = 1 Then
            If BlkLst.Text <> "*" Then DslTyp.Add(New TypedValue(DxfCode.BlockName, SupExtBlockRec.BlockNames(BlkLst.Text)))
        Else
            DslTyp.Add(New TypedValue(DxfCode.Operator, "<OR"))
            For Each DslSnm As String In BlkLst.SelectedItems
                DslTyp.Add(New TypedValue(DxfCode.BlockName, SupExtBlockRec.BlockNames(DslSnm)))
            Next
            DslTyp.Add(New TypedValue(DxfCode.Operator, "OR>"))
        End If
        EchoString(ActEdt, "DS> Select Blocks to process...", True)
        Dim DslFlt As New SelectionFilter(DslTyp.ToArray)
        Dim DsoPsr As PromptSelectionResult = ActEdt.GetSelection(DslFlt)
        If DsoPsr.Status = PromptStatus.OK Then
            ' A cancelled or failed prompt keeps the previous list and Accept state.
            OidLst = New List(Of ObjectId)(DsoPsr.Value.GetObjectIds)
            Accept.Enabled = OidLst.Count > 0
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' This runs on every close, including Cancel and after Accept. The description tags are stored
    ''' under "DesTag".
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "BlkPnt", BlkPnt.Text)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "BlkElv", BlkElv.Text)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "DesTag", BlkDes.Text)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "BlkObt", BlkObt.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "BlkDel", BlkDel.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "BlkPos", BlkPos.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Saved values fall back to MapDefault tags and default options. "*" is added after the block
    ''' names and selected, so the initial selection accepts any insert. The first point group is
    ''' chosen when any exist.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        BlkPnt.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "BlkPnt", MapDefault.PntAttNam)
        BlkElv.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "BlkElv", MapDefault.PntAttElv)
        BlkDes.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "DesTag", MapDefault.PntAttDes)
        BlkObt.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "BlkObt", False)
        BlkDel.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "BlkDel", True)
        BlkPos.SelectedIndex = GenRegistry.RegGetValue("C3DTools", ObjKey, "BlkPos", 0)
        Using T As Transaction = ActDbs.TransactionManager.StartTransaction
            BlkLst.Items.AddRange(BlockList(ActDbs, False, False).ToArray)
            BlkLst.Items.Add("*")
            BlkLst.Text = "*"
            Dim PntGrpLst As List(Of String)
            PntGrpLst = Points.GroupNames
            If PntGrpLst.Count > 0 Then
                PntGrp.Items.AddRange(PntGrpLst.ToArray)
                PntGrp.Text = PntGrp.Items.Item(0)
            End If
            T.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' A nested pick lets the user select an attribute inside an insert. The tag is skipped when
    ''' the box already contains it as a substring; for example "NO" is not added to "PTNO".
    ''' Otherwise it is appended, and the list is sorted and rejoined: "NUM" plus "ELEV" gives
    ''' "ELEV,NUM", while an empty box gives ",ELEV".
    ''' </summary>
    Private Sub BlockSuppPick(ByRef TxtCon As System.Windows.Forms.TextBox)
        FormHide(ActEdt, Me, False)
        Dim PneOpt As New PromptNestedEntityOptions(vbCrLf & "Select Attribute:")
        Dim PneRes As PromptEntityResult = ActEdt.GetNestedEntity(PneOpt)
        If PneRes.Status = PromptStatus.OK Then
            Dim AtfOid As ObjectId = PneRes.ObjectId
            ' The transaction is only read from and is disposed without a commit.
            Using ActDbs.TransactionManager.StartTransaction
                Dim AtfCur As Entity
                AtfCur = AtfOid.GetObject(OpenMode.ForRead)
                If TypeOf AtfCur Is AttributeReference Then
                    Dim AtbCur As AttributeReference
                    AtbCur = AtfCur
                    Dim AtbTag As String = AtbCur.Tag.ToUpper
                    If Not TxtCon.Text.ToUpper.Contains(AtbTag) Then
                        TxtCon.Text &= "," & AtbTag
                        Dim BlkTxt As List(Of String) = New List(Of String)(TxtCon.Text.Split(","))
                        BlkTxt.Sort()
                        TxtCon.Text = Join(BlkTxt.ToArray, ",")
                    End If
                End If
            End Using
        End If
        FormShow(ActEdt, Me, False)
    End Sub

End Class
