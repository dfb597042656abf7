#Region " Imports "

Imports System.ComponentModel
Imports DotNetSupp
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenTables
Imports DotNetSupp.GenVariables
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

#End Region

Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

#Region " Class Composition "

#End Region

#Region " Form Event Methods "

    Private Sub MainForm_Load _
    (sender As System.Object, e As System.EventArgs) _
    Handles MyBase.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' The product prefix is added to the title only when no debugger is attached.
        If Not Debugger.IsAttached Then Text = "C3DTools " & Text
        ' -----------------------------------------------------------------------------------------------

        ' Font Face & Size
        For Each TypFac As FontFamily In FontFamily.Families
            FntNam.Items.Add(TypFac.Name)
        Next

        ' Splitter
        SplCon.SplitterDistance = _
        GenRegistry.RegGetValue _
        ("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)

        ' Multi State
        ParMul.Checked = CBool _
        (GenRegistry.RegGetValue _
        ("C3DTools", ObjKey, "ParMul", False))

        ' Bearing Tolerance
        TolVal.Value = CDec _
        (GenRegistry.RegGetValue _
        ("C3DTools", ObjKey, "TolVal", 0.0))

        ' Editor Font
        FntNam.Text = CStr _
        (GenRegistry.RegGetValue _
        ("C3DTools", ObjKey, "FntNam", "Times New Roman"))

        FntSiz.Text = CStr _
        (GenRegistry.RegGetValue _
        ("C3DTools", ObjKey, "FntSiz", "11.0"))

        ' The editor font is changed only when both a face name and a size are present. The
        ' settings editor then shares the same font.
        If FntNam.Text.Length > 0 AndAlso FntSiz.Text.Length > 0 Then

            RtfBox.Font = New Font _
            (FntNam.Text, _
             GenStrings.ToSingle(FntSiz.Text), _
             FontStyle.Regular)
            SetRtb.Font = RtfBox.Font

        End If

        ' Puts proprty values into form variables.
        VariablesGet()

        ' Put the LegSetClass fields into the Property Grid.
        PrpFieldsSet()

        ' -----------------------------------------------------------------------------------------------

        ' Converts the variable values to masks for units and course formating
        Dim UseCom As Boolean = CBool(VarDic("UseCom"))
        ' These lookups need VariablesGet to have filled VarDic first. A missing key throws here.
        Dim PrcDis As Integer = CInt(VarDic("PrcDis"))
        Dim PrcCrd As Integer = CInt(VarDic("PrcCrd"))
        Dim PrcAr1 As Integer = CInt(VarDic("PrcAr1"))
        Dim PrcAr2 As Integer = CInt(VarDic("PrcAr2"))

        ' With UseCom true and PrcDis 2 the mask is "#,##0.00", so 1234.5 prints as "1,234.50".
        ' Without commas it is "0.00", printing "1234.50".
        DisMsk = IIf(UseCom, "#,##0.", "0.") & StrDup(PrcDis, "0")
        CrdMsk = IIf(UseCom, "#,##0.", "0.") & StrDup(PrcCrd, "0")
        Ar1Msk = IIf(UseCom, "#,##0.", "0.") & StrDup(PrcAr1, "0")
        Ar2Msk = IIf(UseCom, "#,##0.", "0.") & StrDup(PrcAr2, "0")

        ' -----------------------------------------------------------------------------------------------

        Dim IsMet As Boolean = False
        Dim TrnCnt As Integer
        ' The transaction only reads drawing data and is never committed.
        Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            If AliLst.Visible Then
                ' Alignment list loaded first.
                Dim AliNams As List(Of String) = Alignments.GetList
                ' With no alignments, the tolerance controls are disabled along with the alignment
                ' list.
                If Not AliNams.Count = 0 Then
                    AliLst.Items.AddRange(AliNams.ToArray)
                    AliLst.SelectedIndex = 0
                Else
                    AliLbl.Enabled = False
                    AliLst.Enabled = False
                    TolLbl.Enabled = False
                    TolVal.Enabled = False
                End If
            End If

            If ParLst.Visible Then
                ' Parcels list loaded second.
                Dim ParNam As List(Of String) = Parcels.List
                If Not ParNam.Count = 0 Then ParLst.Items.AddRange(ParNam.ToArray)
            End If

            ' Collects description data if needed
            IsMet = False
            Dim BndMrk As New List(Of String) From _
            {"LinSeg", _
             "CrvTan", _
             "CrvCom", _
             "CrvRev", _
             "CrvNon"}

            For Each BndVar As String In BndMrk
                ' The marker test is case-insensitive. Point descriptions are collected only when
                ' some boundary template actually uses [PNTDESC].
                If VarDic(BndVar).ToString.ToUpper.Contains("[PNTDESC]") Then IsMet = True
            Next

            If IsMet Then CollectDesc()
            ' -----------------------------------------------------------------------------------------------
        End Using

        ' Gives property grid the class of legal set.
        PrpGrd.SelectedObject = LegSet

        ' Processes default form.
        TplTyp.SelectedIndex = 0
        ClosureFill(Nothing)

        ' Hides set panel and sets editor visable
        SetLyo.Visible = False
        ' The editor panel fills the form once the settings layout is hidden.
        RtfPan.Dock = DockStyle.Fill
        RtfPan.Visible = True
        RtfBox.Focus()
        KeyPreview = True

        ' Form initialed and update controls as needed.
        IsInit = False

    End Sub

    Private Sub ParLst_SelectedIndexChanged _
    (sender As System.Object, e As System.EventArgs) _
    Handles ParLst.SelectedIndexChanged

        ' ParMul_CheckedChanged sets IsInit while it changes the selection in code. This guard
        ' keeps each of those changes from reprocessing a parcel.
        If IsInit Then Exit Sub

        ' Only single-select mode processes on selection change. Multi-select output is built by
        ' the ParPrc button.
        If Not ParLst.SelectionMode = SelectionMode.One Then Exit Sub
        If Not GenStrings.IsValid(ParLst.Text) Then Exit Sub

        Using ParTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim ObjInf As Parcels.ParcelInfo = Parcels.GetData(ParLst.Text, False)

            ' Clears any reference polyline left from a geometry or polyline pick, so it is not
            ' paired with this parcel.
            RefPln = Nothing
            BndPln = ObjInf.PlnObj

            ParNam = ObjInf.ParNam
            ParDes = ObjInf.DesVal

            ProcessPair()

        End Using

    End Sub

    Private Sub ParPrc_Click _
    (sender As System.Object, e As System.EventArgs) _
    Handles ParPrc.Click

        ParNam = ""
        RefPln = Nothing
        Dim LegBld As String = ""
        ClosureFill(Nothing)
        PrcClo = False

        ' Bundles each parcel selected and adds to the next one to make html body.
        Using ParTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", ParLst.Items.Count)
            ' Progress is bumped for every item, selected or not, to match the count given to
            ' ProgressInit.
            For LnCnt As Integer = 0 To ParLst.Items.Count - 1

                If ParLst.GetSelected(LnCnt) Then

                    Dim ObjInf As Parcels.ParcelInfo = Parcels.GetData(CStr(ParLst.Items(LnCnt)), False)

                    BndPln = ObjInf.PlnObj

                    ' The site name is included only when the parcel belongs to a named site.
                    If ObjInf.SitNam.Length > 0 Then
                        LegBld &= "Site: " & ObjInf.SitNam & ",  Parcel: " & ObjInf.ParNam & vbCrLf & vbCrLf
                    Else
                        LegBld &= "Parcel: " & ObjInf.ParNam & vbCrLf & vbCrLf
                    End If

                    ' Prepares the header and footer for the parcel body.
                    VarDic("BegTpl") = VarDic("BndBeg")
                    VarDic("EndTpl") = VarDic("BndEnd")
                    ' BegTpl is copied fresh from BndBeg on every pass. Otherwise the first
                    ' parcel's area, once substituted into the template, would carry into every
                    ' later parcel.
                    VarDic("BegTpl") = AreaParse(BndPln.Area, CStr(VarDic("BegTpl")))

                    Dim PrcTxt As String = Poly2String(BndPln, True)

                    PrcTxt += " " & AreaParse(BndPln.Area, CStr(VarDic("EndTpl")))

                    LegBld &= PrcTxt & vbCrLf & vbCrLf

                End If
                ' ----------------------------------------------------------------
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        End Using

        ' PrcClo stays False while the parcels are read and becomes True only after the whole
        ' batch is built.
        PrcClo = True

        ' Arranging the header, body, and footer into the html document.
        Dim BldDoc As String = ""

        BldDoc &= "<html><body>"
        BldDoc &= "<p>" & HeaderFooter(CStr(VarDic("Header"))) & "</p>"
        BldDoc &= "<p>" & LegBld & "</p>"
        BldDoc &= "<p>" & HeaderFooter(CStr(VarDic("Footer"))) & "</p>"
        BldDoc &= "</body></html>"

        ' DoEvents lets the wait cursor paint before the editor content is loaded.
        Me.Cursor = Cursors.WaitCursor
        GenSystem.DoEvents()
        SetEditorContent(BldDoc)
        Me.Cursor = Cursors.Default
        GenSystem.DoEvents()

        ' Disables the toolbar button.
        TbrRev.Enabled = False
        GenSystem.DoEvents()

    End Sub

    Private Sub ParMul_CheckedChanged _
    (sender As System.Object, e As System.EventArgs) _
    Handles ParMul.CheckedChanged

        ' Sets the initialize boolean.
        IsInit = True

        ParLst.TopIndex = 0
        ParLst.SelectedIndex = -1

        ' Determines if the selection mode for the parcel list should be one or multi.
        If ParMul.Checked Then
            ParLst.SelectionMode = SelectionMode.MultiExtended
        Else
            ParLst.SelectionMode = SelectionMode.One
        End If

        ' Sets the visable range of items for ease of selection.
        For RefCnt As Integer = 0 To ParLst.Items.Count - 1
            ' In multi mode every parcel starts selected. In single mode this clears all
            ' selections.
            ParLst.SetSelected(RefCnt, ParMul.Checked)
        Next

        ' Batch processing is only available in multi-select mode.
        ParPrc.Enabled = ParMul.Checked
        PrcClo = False

        ClosureFill(Nothing)
        RtfBox.Clear()

        ' Initialization process complete.
        IsInit = False

    End Sub

    Private Sub RtfBox_KeyDown _
    (ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles RtfBox.KeyDown

        ' Ctrl+A selects the whole editor text.
        If e.Control And e.KeyCode = Keys.A Then
            RtfBox.SelectAll()
        End If

    End Sub

    Private Sub SelGeo_Click _
    (sender As System.Object, e As System.EventArgs) _
    Handles SelGeo.Click

        ' Clears a parcel name left from the parcel list, since drawn geometry has none.
        ParNam = ""

        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        ' Sets the type of geometry that is selectable for bounding the legal.
        Dim SelFilLst As New List(Of TypedValue)
        ' Only ARC and LINE entities can be picked as boundary or reference geometry.
        SelFilLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE"))
        Dim SelFil As New SelectionFilter(SelFilLst.ToArray)

        Dim PlnFrm As New PromptSelectionOptions
        PlnFrm.MessageForAdding = "DS> Select Boundary Geometry:"

        Dim PlnRes As PromptSelectionResult = _
        SupExtEditor.ActEdt.GetSelection(PlnFrm, SelFil)

        If PlnRes.Status = PromptStatus.OK Then

            ' Sets the system variable to endpoint.
            Dim OldOsm As Integer = _
            CInt(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("OSMODE"))
            ' OSMODE 1 snaps to endpoints only. The value 513 set after the origin pick adds
            ' nearest (512) to endpoint (1).
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("OSMODE", 1)

            ' Gets the point for the origin of the legal description.
            Dim OrgOpt As New PromptPointOptions(vbCrLf & "DS> Origin Point of Legal Description:")
            Dim OrgRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(OrgOpt)

            If OrgRes.Status = PromptStatus.OK Then

                ' Sets the system variable to endpoint and nearest.
                Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("OSMODE", 513)

                ' Gets the point for direction of the legal description.
                Dim CalOpt As New PromptPointOptions(vbCrLf & "DS> Second Point to Define Direction:") With {.UseBasePoint = True}
                CalOpt.BasePoint = OrgRes.Value
                Dim CalRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(CalOpt)

                If CalRes.Status = PromptStatus.OK Then

                    ' Collect the id collection of the primary and reference polylines.
                    Dim AllRef As New List(Of ObjectId)(PlnRes.Value.GetObjectIds)
                    Dim RefIds As New List(Of ObjectId)

                    Dim SubOpt As New PromptSelectionOptions
                    SubOpt.MessageForAdding = "DS> Select Reference Geometry:"
                    Dim SubRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SubOpt, SelFil)

                    ' The reference selection is optional. A cancelled or empty pick leaves RefIds
                    ' empty and RefPln unset.
                    If SubRes.Status = PromptStatus.OK Then
                        RefIds = New List(Of ObjectId)(SubRes.Value.GetObjectIds)
                    End If

                    Using SelTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        ' Sets the global bounding date polyline and reference lines.
                        BndPln = SupExtObjectId.ToPolyline(AllRef)
                        ' RefPln is assigned only when reference geometry was picked. Otherwise it
                        ' is cleared so no reference from an earlier selection remains.
                        RefPln = Nothing
                        If RefIds.Count > 0 Then RefPln = SupExtObjectId.ToPolyline(RefIds)
                    End Using

                    ' Moves the start vertex of the bounding polyline to origin if needed.
                    If Not OrgRes.Value.Equals(BndPln.StartPoint) Then SupExtPolyline.SetOrigin(BndPln, OrgRes.Value)

                    ' Used to test for valid directional information.
                    Dim CalAng As Double = SupExtMath.Azimuth(OrgRes.Value, CalRes.Value)
                    ' Needs at least two vertices in BndPln, since it reads the vertex at index 1.
                    Dim FstSeg As Double = SupExtMath.Azimuth(BndPln.StartPoint, BndPln.GetPoint3dAt(1))

                    ' Any second point whose azimuth from the origin differs from the first
                    ' segment's azimuth by more than 1e-8 reverses the boundary. The pick must
                    ' therefore lie on the first segment's bearing to keep the current direction.
                    If Not GenDouble.FuzzEqual(CalAng, FstSeg, 0.00000001) Then BndPln.ReverseCurve()

                    ' Tests to see if the reference polyline start needs to be reversed to start at origin.
                    If Not RefPln Is Nothing Then If Not OrgRes.Value.Equals(RefPln.EndPoint) Then RefPln.ReverseCurve()

                    ' Using both the bounding polyline and the reference in one call now.
                    ProcessPair()

                End If

            End If

            ' The saved OSMODE is restored whether the point prompts succeeded or were cancelled.
            ' This only runs when the boundary selection itself was accepted.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("OSMODE", OldOsm)

        End If

        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

    Private Sub SelPln_Click _
    (sender As System.Object, e As System.EventArgs) _
    Handles SelPln.Click

        ParNam = ""
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        ' Gets the bounding primary polyline.
        Dim PlnPrm As New PromptEntityOptions(vbCrLf & "DS> Select Primary Polyline:")
        PlnPrm.SetRejectMessage("Selection Error !!!")
        PlnPrm.AddAllowedClass(GetType(Polyline), True)
        PlnPrm.AllowNone = False
        Dim PlnRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PlnPrm)

        If PlnRes.Status = PromptStatus.OK Then
            ' Gets the bounding secondary polyline if any.
            Dim RefPlnId As ObjectId = ObjectId.Null
            Dim DetOpt As New PromptEntityOptions _
            (vbCrLf & "DS> Select Reference Polyline (Enter to Bypass): ")
            DetOpt.SetRejectMessage("Selection Error !!!")
            DetOpt.AddAllowedClass(GetType(Polyline), True)
            DetOpt.AllowNone = True

            Dim DetRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(DetOpt)
            If DetRes.Status = PromptStatus.OK Then RefPlnId = DetRes.ObjectId

            ' The form is shown again before processing so the result appears in the editor.
            SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

            Using PlnTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' Sets the global bounding date polyline and reference lines.
                BndPln = DirectCast(PlnRes.ObjectId.GetObject(OpenMode.ForRead), Polyline)
                RefPln = Nothing
                ' RefPlnId stays Null when the reference prompt is bypassed with Enter, leaving
                ' RefPln Nothing.
                If RefPlnId.IsValid Then RefPln = DirectCast(RefPlnId.GetObject(OpenMode.ForRead), Polyline)

                ' Starts the process of creating the legal description.
                ProcessPair()

                ' Enables the split cell for processing.
                TbrRev.Enabled = True
            End Using

        Else
            ' The cancel path must show the form too, because it was hidden before prompting.
            SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

        End If

    End Sub

    Private Sub ShoHlp_Click _
    (sender As System.Object, e As System.EventArgs) _
    Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

#End Region

End Class
