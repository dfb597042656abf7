' Draws annotation and symbols in model space from the data fields of selected lightweight
' polylines, using a grid of rules that can be saved to and loaded from a delimited control file.
' The user picks polylines with ObjSel, which fills OidLst and enables Accept. Accept_Click then
' works in one transaction: it can first clear output from an earlier run, then tests each enabled
' grid row against each polyline's fields, and creates hatches, block references or MText for the
' rows that match. Every created object is tagged with extended data under AppNam, and the next
' run's cleanup selects on that tag. Form load and close restore and save the control file path
' and two options in the registry, and LoadControl refills the grid from that file.
Imports System.IO
Imports System.Linq

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Entity
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports Microsoft.Win32

Imports DotNetSupp

Partial Public Class EntDataDraw

    ''' <summary>
    ''' Path of the control file last opened or saved. It is stored in the registry on close and
    ''' reloaded by MainForm_Load; an empty value means no file is loaded.
    ''' </summary>
    Private CurFil As String = ""
    Private IsInit As Boolean = True

    ''' <summary>
    ''' Polylines picked in ObjSel_Click, which Accept_Click walks. It stays empty until a selection
    ''' succeeds.
    ''' </summary>
    Private OidLst As List(Of ObjectId) = New List(Of ObjectId)
    ''' <summary>
    ''' Registered application name that tags every generated object. It is the only key the cleanup
    ''' pass in Accept_Click selects on.
    ''' </summary>
    Private AppNam As String = "DSMW_XDATADRAW"

    Private Const FrmCap As String = "Object Data Draw"
    ''' <summary>
    ''' Registry subkey for saved settings, also passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "EntDatDrw"

    Public Sub New()

        InitializeComponent()

        Return

    End Sub

    ''' <summary>
    ''' The whole draw runs in a single transaction, so nothing is kept if an exception escapes
    ''' before Commit. The form closes afterwards.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        Using ts As Transaction = ActDbs.TransactionManager.StartTransaction()

            Dim mSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

            If DelOld.Checked = True Then

                Dim flt As SelectionFilter = Nothing

                Dim XTypLst As List(Of TypedValue)

                XTypLst = New List(Of TypedValue)

                ' Matches entities that carry any string value under AppNam, which is how a later
                ' run finds the tags written at the end of this method.
                XTypLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
                XTypLst.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "*"))

                flt = New SelectionFilter(XTypLst.ToArray)

                Dim res As PromptSelectionResult

                res = ActEdt.SelectAll(New SelectionFilter(XTypLst.ToArray))

                If res.Value IsNot Nothing Then

                    Dim OldMrk As DateTime = Now

                    EchoString(ActEdt, "DS> Removing Old Objects ... ", False) : GenSystem.DoEvents()

                    ' The ids are copied into a new list before the loop because entities are
                    ' erased inside it.
                    For Each OldObj As ObjectId In New List(Of ObjectId)(res.Value.GetObjectIds)

                        Dim OldEnt As Autodesk.AutoCAD.DatabaseServices.Entity = OldObj.GetObject(OpenMode.ForWrite)

                        ' Tagged polylines are source geometry, so only their AppNam data is
                        ' dropped: a buffer that holds just the application name removes that
                        ' application's extended data. Every other tagged entity came from an
                        ' earlier run and is erased.
                        If OldObj.ObjectClass.Name = "AcDbPolyline" Then

                            Dim XDat As ResultBuffer = OldEnt.GetXDataForApplication(AppNam)

                            If XDat IsNot Nothing Then

                                Using XRes As New ResultBuffer

                                    XRes.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))

                                    OldEnt.XData = XRes

                                End Using

                            End If

                        Else

                            OldEnt.Erase()

                        End If

                    Next

                    EchoString(ActEdt, "DS> Removing Old Objects ... " & Now.Subtract(OldMrk).TotalSeconds.ToString("0.0000 Seconds"), True) : GenSystem.DoEvents()

                End If

            End If

            ' NewGeo collects every created object for tagging. Marked collects what is handed to
            ' ModelFloat; on the hatch path it also holds the source polylines, so each polyline
            ' gets at most one hatch.
            Dim NewGeo As List(Of ObjectId) = New List(Of ObjectId)
            Dim Marked As List(Of ObjectId) = New List(Of ObjectId)

            ProgressInit(ActEdt, "Processing: ", OidLst.Count)

            Dim PrcMrk As DateTime = Now

            ' Field values are read from the first table name that TableList returns, so every
            ' polyline is read against the same table.
            Dim TabLst As List(Of String) = TableList(Autodesk.AutoCAD.DatabaseServices.ObjectId.Null)

            EchoString(ActEdt, "DS> Evaluating Rules ... ", False) : GenSystem.DoEvents()

            For Each LspObj As ObjectId In OidLst

                Dim LspEnt As Autodesk.AutoCAD.DatabaseServices.Entity = LspObj.GetObject(OpenMode.ForRead)

                ' Polylines with no data fields are skipped entirely, even by rows whose rule is
                ' blank.
                Dim LspDic As Dictionary(Of String, String) = GetDataDict(LspObj, TabLst(0))

                If LspDic.Count > 0 Then

                    ' Each enabled grid row is one rule. Rows are tested in grid order, and
                    ' several rows can draw for the same polyline.
                    For Xct As Integer = 0 To PrcGrd.RowCount - 1

                        If PrcGrd.Item(0, Xct).Value = True Then

                            Dim LspMet As Boolean = False

                            Dim LspRul As String = PrcGrd.Item(1, Xct).Value : If LspRul Is Nothing Then LspRul = ""

                            ' The rule is upper-cased here, so the text comparisons below work on
                            ' upper-case values on both sides.
                            LspRul = LspRul.Trim.ToUpper

                            If LspRul.Length > 0 Then

                                ' A rule has the form FIELD OPERATOR VALUE, split on spaces.
                                ' Tokens past the third are joined back into the value, so "NAME
                                ' CO MAIN ST" becomes NAME, CO and "MAIN ST".
                                Dim RulLst As New List(Of String)(LspRul.Split(" "))

                                If RulLst.Count > 3 Then

                                    For Dct As Integer = 3 To RulLst.Count - 1

                                        RulLst.Item(2) = RulLst.Item(2) & " " & RulLst.Item(Dct)

                                    Next

                                    RulLst.Item(2) = RulLst.Item(2).Trim

                                    RulLst.RemoveRange(3, RulLst.Count - 3)

                                End If

                                ' Every field whose name matches the rule's first token is tested,
                                ' and any single match sets LspMet.
                                For Each kvp As KeyValuePair(Of String, String) In LspDic

                                    Dim LspFld As String = kvp.Key
                                    Dim LspTag As String = kvp.Value

                                    If LspFld.ToUpper = RulLst.Item(0).ToUpper Then

                                        Dim RulVal() As String

                                        ' A comma splits the value into bounds for the ><
                                        ' operator. For example, "AREA >< 10,20" gives RulVal 10
                                        ' and 20 and matches only values strictly between them.
                                        ' Other operators use just RulVal(0).
                                        If RulLst.Item(2).Contains(",") = True Then

                                            RulVal = RulLst.Item(2).Split(",")

                                        Else

                                            ReDim RulVal(0 To 0) : RulVal(0) = RulLst.Item(2)

                                        End If

                                        ' Numbers are compared only when both the field value and
                                        ' the first rule value are numeric; otherwise the
                                        ' upper-case strings are compared. So 9 against 10 is
                                        ' compared as numbers, but 9 against A is compared as
                                        ' text.
                                        If IsNumeric(LspTag) = True And IsNumeric(RulVal(0)) = True Then

                                            Select Case RulLst.Item(1)

                                                Case "="
                                                    If ToDouble(LspTag) = ToDouble(RulVal(0)) Then LspMet = True

                                                Case "<"
                                                    If ToDouble(LspTag) < ToDouble(RulVal(0)) Then LspMet = True

                                                Case "<="
                                                    If ToDouble(LspTag) <= ToDouble(RulVal(0)) Then LspMet = True

                                                Case ">"
                                                    If ToDouble(LspTag) > ToDouble(RulVal(0)) Then LspMet = True

                                                Case ">="
                                                    If ToDouble(LspTag) >= ToDouble(RulVal(0)) Then LspMet = True

                                                Case "<>"
                                                    If ToDouble(LspTag) <> ToDouble(RulVal(0)) Then LspMet = True

                                                Case "><"
                                                    If ToDouble(LspTag) > ToDouble(RulVal(0)) And ToDouble(LspTag) < ToDouble(RulVal(1)) Then LspMet = True

                                            End Select

                                        Else

                                            Select Case RulLst.Item(1)

                                                Case "="
                                                    If LspTag.ToUpper = RulVal(0).ToUpper Then LspMet = True

                                                Case "<"
                                                    If LspTag.ToUpper < RulVal(0).ToUpper Then LspMet = True

                                                Case "<="
                                                    If LspTag.ToUpper <= RulVal(0).ToUpper Then LspMet = True

                                                Case ">"
                                                    If LspTag.ToUpper > RulVal(0).ToUpper Then LspMet = True

                                                Case ">="
                                                    If LspTag.ToUpper >= RulVal(0).ToUpper Then LspMet = True

                                                Case "<>"
                                                    If LspTag.ToUpper <> RulVal(0).ToUpper Then LspMet = True

                                                Case "><"
                                                    If LspTag.ToUpper > RulVal(0).ToUpper And LspTag.ToUpper < RulVal(1).ToUpper Then LspMet = True

                                                ' CO, IS, EW and SW test contains, equals, ends with
                                                ' and starts with. They exist only in this text
                                                ' branch, so they never match when both sides are
                                                ' numeric.
                                                Case "CO"
                                                    If LspTag.ToUpper.Contains(RulVal(0).ToUpper) Then LspMet = True

                                                Case "IS"
                                                    If LspTag.ToUpper = RulVal(0).ToUpper Then LspMet = True

                                                Case "EW"
                                                    If LspTag.ToUpper.EndsWith(RulVal(0).ToUpper) Then LspMet = True

                                                Case "SW"
                                                    If LspTag.ToUpper.StartsWith(RulVal(0).ToUpper) Then LspMet = True

                                            End Select

                                        End If

                                    End If

                                Next

                            Else

                                ' A blank rule matches every polyline that has data.
                                LspMet = True

                            End If

                            If LspMet = True Then

                                Dim LspTyp As String = PrcGrd.Item(2, Xct).Value
                                Dim LspVal As String = PrcGrd.Item(3, Xct).Value
                                Dim LspScl As String = PrcGrd.Item(4, Xct).Value
                                Dim LspRot As String = PrcGrd.Item(5, Xct).Value
                                Dim LspLay As String = PrcGrd.Item(6, Xct).Value
                                Dim LspClr As String = PrcGrd.Item(7, Xct).Value
                                Dim LspLtp As String = PrcGrd.Item(8, Xct).Value

                                ' These are the source polyline's vertices, used for the area, the
                                ' centroid and the {ANGLE} rotation. Nothing is drawn unless the
                                ' column 3 value is non-empty.
                                Dim LspPnt As List(Of Point3d) = SupExtEntity.Points(LspEnt, 0)

                                If GenStrings.IsValid(LspVal) = True Then

                                    ' Column 2 picks the kind of output; any other value draws
                                    ' nothing.
                                    Select Case LspTyp.ToUpper

                                        Case "HATCH"

                                            ' A hatch needs a positive polygon area. A polyline
                                            ' already in Marked is skipped, so only the first
                                            ' matching HATCH row hatches it. AddHatch gets the
                                            ' upper-cased column 3 value and the size as a number.
                                            If SupExtPoint3d.Area(LspPnt) > 0 Then

                                                If Marked.Contains(LspObj) = False Then

                                                    Dim HatObj As ObjectId = mSpc.AddHatch(LspObj, LspVal.ToUpper, ToDouble(LspScl), False)

                                                    If HatObj.IsValid = True Then

                                                        Dim NewHat As Hatch = HatObj.GetObject(OpenMode.ForWrite)

                                                        ' The layer id comes from LayerAdd, using the name
                                                        ' in column 6.
                                                        NewHat.LayerId = LayerAdd(ActDbs, LspLay, -1)

                                                        ' The color is applied only when one is given;
                                                        ' otherwise the hatch keeps its default.
                                                        If GenStrings.IsValid(LspClr) = True Then NewHat.ColorIndex = GenStrings.ToInteger(LspClr)

                                                        NewGeo.Add(NewHat.ObjectId)

                                                        Marked.Add(LspObj)

                                                    End If

                                                End If

                                            End If

                                        Case "INSERT"

                                            Dim bTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)

                                            ' The block named in column 3 is looked up in the
                                            ' block table and inserted at the polyline's centroid.
                                            Using bRef As New BlockReference(SupExtPoint3d.Centroid(LspPnt, SupExtPoint3d.CentroidMethod.Standard), bTbl(LspVal))

                                                bRef.SetDatabaseDefaults()

                                                Dim LspSiz As Double = 1

                                                ' The size is either a literal number or a bracketed
                                                ' field name whose value is used, e.g. "[WIDTH]"
                                                ' takes the WIDTH field. A blank size keeps scale 1,
                                                ' and a bracketed name that is not among the fields
                                                ' throws.
                                                If GenStrings.IsValid(LspScl) = True Then

                                                    If LspScl.Length > 2 And LspScl.StartsWith("[") = True And LspScl.EndsWith("]") Then

                                                        LspSiz = LspDic.Item(Mid(LspScl, 2, Len(LspScl) - 2))

                                                    Else

                                                        LspSiz = CDbl(LspScl)

                                                    End If

                                                End If

                                                bRef.ScaleFactors = New Scale3d(LspSiz, LspSiz, LspSiz)

                                                If LspRot.Length > 0 Then

                                                    ' {ANGLE} aligns the output with the polyline's
                                                    ' first segment, and with fewer than two vertices
                                                    ' the rotation is left unchanged. Any other value is
                                                    ' read as degrees and converted to radians.
                                                    If LspRot = "{ANGLE}" Then

                                                        If LspPnt.Count >= 2 Then

                                                            bRef.Rotation = AngleMath(LspPnt.Item(0), LspPnt.Item(1))

                                                        End If

                                                    Else

                                                        bRef.Rotation = Deg2Rad(ToDouble(LspRot))

                                                    End If

                                                End If

                                                bRef.LayerId = LayerAdd(ActDbs, LspLay, -1)

                                                bRef.ColorIndex = String2Index(LspClr)

                                                ' The new object must be appended to model space and
                                                ' registered with the transaction so it is kept when
                                                ' the transaction commits.
                                                mSpc.AppendEntity(bRef)

                                                ts.AddNewlyCreatedDBObject(bRef, True)

                                                NewGeo.Add(bRef.ObjectId)

                                            End Using

                                        Case "MTEXT"

                                            ' Each [FIELD] token, with the field name in upper
                                            ' case, is replaced by that field's value. For
                                            ' example, "Lot [LOT_NO]" with LOT_NO 12 gives "Lot
                                            ' 12". A token written in lower case is left as it is.
                                            Dim LspTxt As String = LspVal

                                            For Each kvp As KeyValuePair(Of String, String) In LspDic

                                                Dim LspFld As String = "[" & kvp.Key.ToUpper & "]"
                                                Dim LspTag As String = kvp.Value

                                                LspTxt = LspTxt.Replace(LspFld, LspTag)

                                            Next

                                            Dim mTxt As MText = New MText

                                            ' The alignment list is zero based while attachment
                                            ' values start at 1, so index 4, the saved default,
                                            ' gives attachment 5.
                                            mTxt.Attachment = MtxAli.SelectedIndex + 1

                                            mTxt.Location = SupExtPoint3d.Centroid(LspPnt, SupExtPoint3d.CentroidMethod.AlwaysInside)

                                            ' The height defaults to 1. The size column can give a
                                            ' number or a bracketed field name.
                                            mTxt.TextHeight = 1

                                            If GenStrings.IsValid(LspScl) = True Then

                                                If LspScl.Length > 2 And LspScl.StartsWith("[") = True And LspScl.EndsWith("]") Then

                                                    mTxt.TextHeight = LspDic.Item(Mid(LspScl, 2, Len(LspScl) - 2))

                                                Else

                                                    mTxt.TextHeight = ToDouble(LspScl)

                                                End If

                                            End If

                                            If GenStrings.IsValid(LspRot) = True Then

                                                If LspRot = "{ANGLE}" Then

                                                    If LspPnt.Count >= 2 Then

                                                        mTxt.Rotation = AngleMath(LspPnt.Item(0), LspPnt.Item(1))

                                                    End If

                                                Else

                                                    ' A bracketed field value is assigned as it is,
                                                    ' without the degree conversion that literal values
                                                    ' get.
                                                    If LspRot.Length > 2 And LspRot.StartsWith("[") = True And LspRot.EndsWith("]") Then

                                                        mTxt.Rotation = LspDic.Item(Mid(LspRot, 2, Len(LspRot) - 2))

                                                    Else

                                                        mTxt.Rotation = Deg2Rad(ToDouble(LspRot))

                                                    End If

                                                End If

                                            End If

                                            mTxt.Contents = LspTxt

                                            If GenStrings.IsValid(LspLay) = True Then

                                                ' A bracketed layer takes its name from the field
                                                ' and is set by name, while a literal name goes
                                                ' through LayerAdd. A blank layer leaves the
                                                ' default.
                                                If LspLay.Length > 2 And LspLay.StartsWith("[") = True And LspLay.EndsWith("]") Then

                                                    mTxt.Layer = LspDic.Item(Mid(LspLay, 2, Len(LspLay) - 2))

                                                Else

                                                    mTxt.LayerId = LayerAdd(ActDbs, LspLay, -1)

                                                End If

                                            End If

                                            ' A blank color falls back to 256, which is ByLayer.
                                            If LspClr.Length > 0 Then

                                                mTxt.ColorIndex = String2Index(LspClr)

                                            Else

                                                mTxt.ColorIndex = 256

                                            End If

                                            mSpc.AppendEntity(mTxt)

                                            ts.AddNewlyCreatedDBObject(mTxt, True)

                                            NewGeo.Add(mTxt.ObjectId)

                                            ' Here the text objects, not their source polylines,
                                            ' are collected for floating.
                                            Marked.Add(mTxt.ObjectId)

                                    End Select

                                End If

                            End If

                        End If

                    Next

                End If

                ' Progress advances once per polyline, matching the total given to ProgressInit.
                ProgressBump(ActEdt)

            Next

            EchoString(ActEdt, "DS> Evaluating Rules ... " & Now.Subtract(PrcMrk).TotalSeconds.ToString("0.0000 Seconds"), True) : GenSystem.DoEvents()

            ProgressStop(ActEdt)

            Dim TagMrk As DateTime = Now

            EchoString(ActEdt, "DS> Marking New Objects ... ", False) : GenSystem.DoEvents()

            ' The application name is registered before any extended data uses it. The single
            ' buffer, with the value "2.0", is then assigned to every new object.
            RegAppAdd(ActDbs, AppNam)

            Using xRes As New ResultBuffer

                xRes.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
                xRes.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "2.0"))

                For Each newObj As ObjectId In NewGeo

                    Dim newEnt As Autodesk.AutoCAD.DatabaseServices.Entity = newObj.GetObject(OpenMode.ForWrite)

                    newEnt.XData = xRes

                Next

            End Using

            EchoString(ActEdt, "DS> Marking New Objects ... " & Now.Subtract(TagMrk).TotalSeconds.ToString("0.0000 Seconds"), True) : GenSystem.DoEvents()

            ' SORTENTS is set and duplicates are removed from Marked before ModelFloat receives
            ' it. This step runs only when something was collected.
            If Marked.Count > 0 Then

                Dim FloMrk As DateTime = Now

                EchoString(ActEdt, "DS> Floating Appropriate Objects ... ", False) : GenSystem.DoEvents()

                Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("SORTENTS", 127)

                SupExtObjectId.PurgeDups(Marked)

                ModelFloat(ActDbs, Marked)

                EchoString(ActEdt, "DS> Floating Appropriate Objects ... " & Now.Subtract(FloMrk).TotalSeconds.ToString("0.0000 Seconds"), True) : GenSystem.DoEvents()

            End If

            ' Commit keeps both the cleanup and the new geometry. The regen after the transaction
            ' redraws the results.
            ts.Commit()

        End Using

        ActEdt.Regen()

        Me.Close()

        Return

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Me.Close() : Return

    End Sub

    Private Sub ClpCut_Click(sender As Object, e As EventArgs) Handles ClpCut.Click

        SupExtDataGrid.Cut(PrcGrd) : Return

    End Sub

    Private Sub ClpCpy_Click(sender As Object, e As EventArgs) Handles ClpCpy.Click

        SupExtDataGrid.Copy(PrcGrd) : Return

    End Sub

    Private Sub ClpPst_Click(sender As Object, e As EventArgs) Handles ClpPst.Click

        SupExtDataGrid.Paste(PrcGrd) : Return

    End Sub

    Private Sub ExpTbl_Click(sender As Object, e As EventArgs) Handles ExpTbl.Click

        SupExtDataGrid.SendToTable(PrcGrd) : Return

    End Sub

    Private Sub ExpWrd_Click(sender As Object, e As EventArgs) Handles ExpWrd.Click

        SupExtDataGrid.SendToWord(PrcGrd, False) : Return

    End Sub

    Private Sub ExpExl_Click(sender As Object, e As EventArgs) Handles ExpExl.Click

        SupExtDataGrid.SendToExcel(PrcGrd, False) : Return

    End Sub

    ''' <summary>
    ''' Saves the control file path, the cleanup option and the text alignment so MainForm_Load can
    ''' restore them.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        RegPutValue("C3DTools", ObjKey, "CurFil", CurFil)
        RegPutValue("C3DTools", ObjKey, "DelOld", DelOld.Checked)
        RegPutValue("C3DTools", ObjKey, "MtxAli", MtxAli.SelectedIndex)

        Return

    End Sub

    ''' <summary>
    ''' Settings are read back, defaulting to cleanup on and alignment index 4, and a saved control
    ''' file is reloaded into the grid. Accept stays disabled until ObjSel makes a selection.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) = True Then SetDark(Me, AppUseBlu)

        If Debugger.IsAttached = False Then Text = "C3DTools " & Text

        CurFil = RegGetValue("C3DTools", ObjKey, "CurFil", "")
        DelOld.Checked = RegGetValue("C3DTools", ObjKey, "DelOld", True)
        MtxAli.SelectedIndex = RegGetValue("C3DTools", ObjKey, "MtxAli", 4)

        IsInit = False

        If GenStrings.IsValid(CurFil) Then LoadControl()

        Accept.Enabled = False

        ObjSel.Focus()

        Return

    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ObjSel.Focus()

        Return

    End Sub

    ''' <summary>
    ''' Only lightweight polylines can be picked. A cancelled or failed selection keeps the previous
    ''' list and button state.
    ''' </summary>
    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click

        Dim XTypLst As List(Of TypedValue)

        XTypLst = New List(Of TypedValue)

        XTypLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))

        Dim flt As SelectionFilter = New SelectionFilter(XTypLst.ToArray)

        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(flt)

        If selRes.Status = PromptStatus.OK Then

            OidLst = New List(Of ObjectId)(selRes.Value.GetObjectIds)

            ObjRes.Text = "(" & Format(OidLst.Count, "") & ") Objects Selected"

            Accept.Enabled = True : Accept.Focus()

        End If

        Return

    End Sub

    Private Sub PrtDat_Click(sender As Object, e As EventArgs) Handles PrtDat.Click

        SupExtDataGrid.SendToBrowser(PrcGrd) : Return

    End Sub

    ''' <summary>
    ''' Commits each edit at once, so a checkbox click reaches the cell value that Accept_Click
    ''' reads without the user having to leave the cell.
    ''' </summary>
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged

        If PrcGrd.IsCurrentCellDirty Then PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)

        Return

    End Sub

    ''' <summary>
    ''' Fills a new row with the toggle on and empty text, so later reads of its cells see strings
    ''' rather than nothing.
    ''' </summary>
    Private Sub PrcGrd_DefaultValuesNeeded(sender As Object, e As DataGridViewRowEventArgs) Handles PrcGrd.DefaultValuesNeeded

        With e.Row

            .Cells("PrcTog").Value = True
            .Cells("PrcRul").Value = ""
            .Cells("PrcDrw").Value = ""
            .Cells("PrcOpt").Value = ""
            .Cells("PrcSiz").Value = ""
            .Cells("PrcRot").Value = ""
            .Cells("PrcLay").Value = ""
            .Cells("PrcCol").Value = ""
            .Cells("PrcLtp").Value = ""
            .Cells("PrcDes").Value = ""

        End With

        Return

    End Sub

    Private Sub RowAdd_Click(sender As Object, e As EventArgs) Handles RowAdd.Click

        SupExtDataGrid.RowAdd(PrcGrd)

        ' Rows added by the button get the same defaults: enabled, with every other column empty.
        PrcGrd.Item(0, PrcGrd.RowCount - 1).Value = True

        For Xct As Integer = 1 To PrcGrd.Columns.Count - 1

            PrcGrd.Item(Xct, PrcGrd.RowCount - 1).Value = ""

        Next

        Return

    End Sub

    Private Sub RowDel_Click(sender As Object, e As EventArgs) Handles RowDel.Click

        SupExtDataGrid.RowDelete(PrcGrd) : Return

    End Sub

    Private Sub RowDwn_Click(sender As Object, e As EventArgs) Handles RowDwn.Click

        SupExtDataGrid.MoveRowsDown(PrcGrd) : Return

    End Sub

    Private Sub RowIns_Click(sender As Object, e As EventArgs) Handles RowIns.Click

        SupExtDataGrid.RowInsert(PrcGrd) : Return

    End Sub

    Private Sub RowUpp_Click(sender As Object, e As EventArgs) Handles RowUpp.Click

        SupExtDataGrid.MoveRowsUp(PrcGrd) : Return

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey) : Return

    End Sub

    ''' <summary>
    ''' Clears the grid and the path, so the next close saves an empty path and no file is loaded
    ''' when the form reopens.
    ''' </summary>
    Private Sub TblNew_Click(sender As Object, e As EventArgs) Handles TblNew.Click

        PrcGrd.Rows.Clear()
        Me.Text = FrmCap
        CurFil = ""

        Return

    End Sub

    Private Sub TblOpn_Click(sender As Object, e As EventArgs) Handles TblOpn.Click

        Dim OpnDlg As OpenFileDialog = New OpenFileDialog()

        OpnDlg.Filter = "XData Control File (*.xdc)|*.xdc"
        OpnDlg.Title = "Select Data File"

        If OpnDlg.ShowDialog() = DialogResult.OK Then

            CurFil = OpnDlg.FileName : LoadControl()

            Me.Focus()

        End If

        Return

    End Sub

    Private Sub TblSav_Click(sender As Object, e As EventArgs) Handles TblSav.Click

        If PrcGrd.RowCount > 0 Then

            Dim SavDlg As SaveFileDialog = New SaveFileDialog()

            SavDlg.Filter = "XData Control File (*.xdc)|*.xdc"
            SavDlg.Title = "Specify Output File"
            ' With overwrite prompting off, an existing file is replaced without asking, since the
            ' writer does not append.
            SavDlg.OverwritePrompt = False

            If SavDlg.ShowDialog() = DialogResult.OK Then

                CurFil = SavDlg.FileName

                ' Encoding.Default uses the system's ANSI code page, the same encoding LoadControl
                ' reads with.
                Using OutDat As StreamWriter = New StreamWriter(CurFil, False, System.Text.Encoding.Default)

                    ' The file is a header line, the row count, a column name line starting with
                    ' "*", then one line per row. Each row's first field is Y or N for the toggle
                    ' and the rest are trimmed cell text, separated by ChrW(166) with none after
                    ' the last field.
                    OutDat.WriteLine("AlreMex XDC 2.0") : OutDat.WriteLine(PrcGrd.RowCount.ToString)
                    OutDat.WriteLine("*" & ChrW(166) & "Rule" & ChrW(166) & "Draw" & ChrW(166) & "Option" & ChrW(166) & "Size" & ChrW(166) & "Rotate" & ChrW(166) & "Layer" & ChrW(166) & "Color" & ChrW(166) & "Linetype" & ChrW(166) & "Description")

                    For PrcRow As Integer = 0 To PrcGrd.RowCount - 1

                        For PrcCol As Integer = 0 To PrcGrd.ColumnCount - 1 : If PrcCol = 0 Then OutDat.Write(IIf(PrcGrd.Item(PrcCol, PrcRow).Value = True, "Y", "N")) Else OutDat.Write(If(CStr(PrcGrd.Item(PrcCol, PrcRow).Value), "").Trim)

                            OutDat.Write(IIf(PrcCol < PrcGrd.ColumnCount - 1, ChrW(166), ""))

                        Next

                        OutDat.WriteLine()

                    Next

                    OutDat.Close()

                End Using

                Me.Text = "Object Data Draw" & " - [" & CurFil & "]"

            End If

        Else

            EchoString(ActEdt, "DS> Input Grid Contains No Records", True)

        End If

        Return

    End Sub

    ''' <summary>
    ''' Replaces the grid with the rows of CurFil. Nothing happens when the path is empty or the
    ''' file is missing, and a file whose first line lacks the expected header leaves the grid
    ''' empty.
    ''' </summary>
    Private Sub LoadControl()

        If CurFil.Length > 0 Then

            If File.Exists(CurFil) Then

                PrcGrd.Rows.Clear()

                PrcGrd.SuspendLayout()

                Using iFle As StreamReader = New StreamReader(CurFil, System.Text.Encoding.Default)

                    Dim iLin As String = iFle.ReadLine

                    If iLin.StartsWith("AlreMex XDC") Then

                        Dim RecCnt As Integer = GenStrings.ToInteger(iFle.ReadLine)

                        If RecCnt > 0 Then

                            ' All rows are added up front, then the column name line is skipped
                            ' before RecCnt records are read.
                            PrcGrd.Rows.Add(RecCnt) : Dim iRec As String = iFle.ReadLine

                            For RecNum As Integer = 0 To RecCnt - 1

                                iRec = iFle.ReadLine

                                Dim iLst As List(Of String) = New List(Of String)(iRec.Split(ChrW(166)))

                                For Dct As Integer = 0 To iLst.Count - 1

                                    If Dct = 0 Then

                                        PrcGrd.Item(Dct, RecNum).Value = IIf(iLst(0) = "Y", True, False)

                                    Else

                                        PrcGrd.Item(Dct, RecNum).Value = "" ' Fix bug adding DEFAULT values for missing columns

                                        ' Files whose header ends in "1.0" have no rotate column,
                                        ' so fields from index 5 on shift one column right and
                                        ' column 5 stays blank. For example, the old layer field
                                        ' at index 5 lands in column 6.
                                        If iLin.EndsWith("1.0") = True Then

                                            If Dct < 5 Then PrcGrd.Item(Dct, RecNum).Value = iLst(Dct).Trim Else PrcGrd.Item(Dct + 1, RecNum).Value = iLst(Dct).Trim

                                        Else

                                            PrcGrd.Item(Dct, RecNum).Value = iLst(Dct).Trim

                                        End If

                                    End If

                                Next

                            Next

                        Else

                            EchoString(ActEdt, "DS> Control File Contains No Records", True)

                        End If

                    End If

                    iFle.Close()

                End Using

                PrcGrd.ResumeLayout()

                ' Column sizing is set after layout resumes, and clearing CurrentCell leaves no
                ' cell selected.
                PrcGrd.Columns(0).Width = 24
                PrcGrd.Columns(7).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                PrcGrd.Columns(9).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

                PrcGrd.CurrentCell = Nothing

                Me.Text = "Object Data Draw" & " - [" & CurFil & "]"

                GenSystem.DoEvents()

            End If

        End If

        Return

    End Sub

End Class
