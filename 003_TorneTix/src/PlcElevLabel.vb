' Labels lightweight polylines with their elevation by building one text-bearing complex linetype
' per elevation value and assigning it to each polyline. The user fills the shared id list either
' with every polyline on a chosen layer or by picking on screen. Accept then formats each
' elevation, clears out same-named linetypes (moving their users to Continuous), writes those
' definitions to a temporary .lin file, loads it and sets each polyline's linetype and scale.
' Dialog values are read from the registry on load and written back on close, so they carry over
' between runs.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenDateTime

Public Class PlcElevLabel
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Polylines to label; each selection replaces the whole list, and Accept only closes the form
    ''' while it is empty.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Help topic key handed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PlcLabElv"

    Private Sub Accept_Click(ByVal sender As Object,
                         ByVal e As System.EventArgs) Handles Accept.Click

        If OidLst.Count > 0 Then
            SpcFrm.Enabled = False
            Dim NamLst As New List(Of String)
            SelLab.Text = "(" & OidLst.Count & ") Objects Selected"
            ' The format string is also the linetype name, e.g. NumDec "2" gives "0.00" so
            ' elevation 123.456 becomes "123.46", while "0" gives "123".
            Dim NumFmt As String = IIf(NumDec.Text = "0", "0", "0." & StrDup(GenStrings.ToInteger(NumDec.Text), "0"))
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each Oid As ObjectId In OidLst
                    Dim Obj As Polyline = Oid.GetObject(OpenMode.ForWrite)
                    ' NamLst collects the formatted elevations that become the linetype names
                    ' written and loaded below.
                    GenStrings.CheckAdd(NamLst, Obj.Elevation.ToString(NumFmt))
                    ' Switching the targets to Continuous first keeps them off any record erased
                    ' below; Plinegen runs the pattern through vertices so labels are not cut at
                    ' short segments.
                    Obj.Linetype = "Continuous"
                    Obj.Plinegen = True
                Next

                Dim LneCsl As ObjectId = SymbolUtilityServices.GetLinetypeContinuousId(ActDbs)
                Dim LtyTbl As LinetypeTable = ActDbs.LinetypeTableId.GetObject(OpenMode.ForWrite, False)
                ' Process through the Linetype table for all matches
                For Each Oid As ObjectId In LtyTbl
                    Dim LtyRec As LinetypeTableRecord = Trans.GetObject(Oid, OpenMode.ForWrite, False)
                    If Not LtyRec.IsErased Then
                        ' Only records whose name matches one of the new elevation names are
                        ' replaced; other linetypes are left alone.
                        If NamLst.Contains(LtyRec.Name) Then
                            Dim FilLst As New List(Of TypedValue)
                            ' Start "*" matches any entity type, so every entity in the drawing
                            ' using this linetype is moved to Continuous before the record is
                            ' erased.
                            FilLst.Add(New TypedValue(DxfCode.Start, "*"))
                            FilLst.Add(New TypedValue(DxfCode.LinetypeName, LtyRec.Name))
                            Dim SelFlt As New SelectionFilter(FilLst.ToArray)
                            Dim PlcRes As PromptSelectionResult = ActEdt.SelectAll(SelFlt)
                            If PlcRes.Status = PromptStatus.OK Then
                                For Each Oid1 As ObjectId In PlcRes.Value.GetObjectIds()
                                    Dim Obj As Entity = Oid1.GetObject(OpenMode.ForWrite)
                                    Obj.LinetypeId = LneCsl
                                Next
                            End If
                            ' Renaming before erasing means the erased record no longer carries
                            ' the elevation name that the reloaded linetype will use.
                            LtyRec.Name = DateTimeKey(Nothing)
                            LtyRec.Erase()
                        End If
                    End If
                Next Oid

                ' Fixed file name in the temp folder; the writer overwrites it instead of
                ' appending.
                Dim TmpNam As String = IO.Path.GetTempPath & "tempfile.lin"
                Using writer As New IO.StreamWriter(TmpNam, False, System.Text.Encoding.Default)
                    For Each StrTyp As String In NamLst
                        Dim StrCmd As String = ""
                        ' With the defaults and name "123" the line is
                        ' A,3.000,-0.135,["123",Standard,S=0.100,R=0.000,X=-0.100,Y=-0.050],-0.240:
                        ' dash, gap, embedded text in the chosen style, then a trailing gap.
                        StrCmd &= "A,"
                        StrCmd &= RunLen.Text
                        StrCmd &= ","
                        StrCmd &= "-" & GapVal.Text
                        StrCmd &= ",["
                        StrCmd &= Chr(34)
                        StrCmd &= StrTyp
                        StrCmd &= Chr(34)
                        StrCmd &= ","
                        StrCmd &= StyLst.Text
                        StrCmd &= ","
                        StrCmd &= "S=" & SclVal.Text
                        StrCmd &= ","
                        StrCmd &= "R=" & RotVal.Text
                        StrCmd &= ","
                        StrCmd &= "X=-" & XofVal.Text
                        StrCmd &= ","
                        StrCmd &= "Y=-" & YofVal.Text
                        StrCmd &= "]"
                        StrCmd &= ","
                        ' Trailing gap scales with text length: 3 characters times WidVal 0.080
                        ' gives -0.240, leaving room for the label.
                        StrCmd &= "-" & Format(Len(StrTyp) * WidVal.Text, "0.000")
                        ' Header line gives the linetype name (the elevation string) and its
                        ' description.
                        writer.WriteLine("*" & StrTyp & ",-----" & StrTyp & "-----")
                        writer.WriteLine(StrCmd)
                    Next
                    writer.Close()
                End Using
                ' Actions to execute in current drawing
                ActDbs.LoadLineTypeFile("*", TmpNam)
                ' Delete the temporary file
                IO.File.Delete(TmpNam)

                For Each Oid As ObjectId In OidLst
                    Dim Obj As Polyline = Oid.GetObject(OpenMode.ForWrite)
                    With Obj
                        ' Uses the same formatted string as the header line, so each polyline gets
                        ' the definition for its own elevation.
                        .Linetype = Obj.Elevation.ToString(NumFmt)
                        ' ObjScl sets the per-object linetype scale, separate from the S= text
                        ' scale inside the definition.
                        .LinetypeScale = ToDouble(ObjScl.Text)
                    End With
                Next
                Trans.Commit()
            End Using
            SpcFrm.Enabled = True
        End If
        ' Runs whether or not anything was selected, so Accept always ends the dialog.
        ActEdt.UpdateScreen()
        Me.Close()
    End Sub
    Private Sub Cancel_Click(ByVal sender As Object,
                              ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object,
                                 ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Each control's text is stored under its own control name, the same value names
        ' MainForm_Load reads back.
        RegPutValue("C3DTools", "PlcLabElv", NameOf(RunLen), RunLen.Text)
        RegPutValue("C3DTools", "PlcLabElv", NameOf(ObjScl), ObjScl.Text)
        RegPutValue("C3DTools", "PlcLabElv", NameOf(GapVal), GapVal.Text)
        RegPutValue("C3DTools", "PlcLabElv", NameOf(WidVal), WidVal.Text)
        RegPutValue("C3DTools", "PlcLabElv", NameOf(SclVal), SclVal.Text)
        RegPutValue("C3DTools", "PlcLabElv", NameOf(RotVal), RotVal.Text)
        RegPutValue("C3DTools", "PlcLabElv", NameOf(XofVal), XofVal.Text)
        RegPutValue("C3DTools", "PlcLabElv", NameOf(YofVal), YofVal.Text)
        RegPutValue("C3DTools", "PlcLabElv", NameOf(StyLst), StyLst.Text)
        RegPutValue("C3DTools", "PlcLabElv", NameOf(NumDec), NumDec.Text)
    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object,
                              ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object,
                              ByVal e As System.EventArgs) Handles MyBase.Load

        ' Matches the dialog colours to the editor's theme.
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)

        ' The product prefix is added to the title only outside the debugger.
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        RunLen.Text = RegGetValue("C3DTools", "PlcLabElv", NameOf(RunLen), "3.000")
        ObjScl.Text = RegGetValue("C3DTools", "PlcLabElv", NameOf(ObjScl), "1.000")
        GapVal.Text = RegGetValue("C3DTools", "PlcLabElv", NameOf(GapVal), "0.135")
        WidVal.Text = RegGetValue("C3DTools", "PlcLabElv", NameOf(WidVal), "0.080")
        SclVal.Text = RegGetValue("C3DTools", "PlcLabElv", NameOf(SclVal), "0.100")
        RotVal.Text = RegGetValue("C3DTools", "PlcLabElv", NameOf(RotVal), "0.000")
        XofVal.Text = RegGetValue("C3DTools", "PlcLabElv", NameOf(XofVal), "0.100")
        YofVal.Text = RegGetValue("C3DTools", "PlcLabElv", NameOf(YofVal), "0.050")
        NumDec.Text = RegGetValue("C3DTools", "PlcLabElv", NameOf(NumDec), "0")

        ' Populate form with layers and styles
        Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Picking a layer from this list fires SelLay_SelectedIndexChanged, which selects that
            ' layer's polylines.
            SelLay.Items.AddRange(LayerList(ActDbs, False).ToArray)
            ' Style names fill the list whose text goes into the style field of each generated
            ' linetype.
            StyLst.Items.AddRange(KeyArray(StyleDictionary(ActDbs, False)))
            acTrans.Commit()
        End Using

        ' The saved style is restored only if it still exists in this drawing; otherwise the first
        ' style is used.
        Dim StyKey As String = RegGetValue("C3DTools", "PlcLabElv", NameOf(StyLst), "Standard")
        If StyLst.Items.Contains(StyKey) Then
            StyLst.Text = StyKey
        Else
            StyLst.SelectedIndex = 0
        End If

        ' KeyPreview lets MainForm_KeyDown see Escape even when a child control has focus.
        Me.KeyPreview = True
        Me.IsInit = False
    End Sub

    Private Sub SelLay_SelectedIndexChanged(ByVal sender As System.Object,
                                      ByVal e As System.EventArgs) Handles SelLay.SelectedIndexChanged
        Dim FilLst As New List(Of TypedValue)
        FilLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        FilLst.Add(New TypedValue(DxfCode.LayerName, SelLay.Text))
        Dim OptFlt As New SelectionFilter(FilLst.ToArray)
        ' Finds every lightweight polyline on the chosen layer without user picking; if none is
        ' found the previous list and label stay unchanged.
        Dim PlcRes As PromptSelectionResult = ActEdt.SelectAll(OptFlt)
        If PlcRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(PlcRes.Value.GetObjectIds())
            SelLab.Text = "(" & OidLst.Count & ") Objects Selected"
        End If
    End Sub
    Private Sub SelPol_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles SelPol.Click

        ' The form is hidden so the user can pick in the drawing, then shown again after the
        ' prompt ends.
        ActEdt.FormHide(Me, False)

        Dim FilLst As New List(Of TypedValue)
        FilLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        EchoString(ActEdt, "DS> Select Objects ...", True)
        Dim OptFlt As New SelectionFilter(FilLst.ToArray)
        ' Interactive pick limited to lightweight polylines; a cancelled or empty pick keeps the
        ' earlier selection.
        Dim PlcRes As PromptSelectionResult = ActEdt.GetSelection(OptFlt)
        If PlcRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(PlcRes.Value.GetObjectIds())
            SelLab.Text = "(" & OidLst.Count & ") Objects Selected"
        End If

        ActEdt.FormShow(Me, False)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)

    End Sub
End Class
