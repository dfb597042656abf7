' A form that lists the boreholes found in the drawing and, on Accept, draws a strata column for
' each selected hole in model space within one transaction. Load fills WrkDic from
' GeoBoreSupport.CoresInDrawing, lists its keys in CorLst and restores the settings from the
' registry, so it must run before Accept, which looks each listed name up in WrkDic. For each
' hole, Accept reads the block's position and its layer rows, draws a rectangle per layer with an
' optional code label, and puts the hole's entities into one anonymous group. Closing the form in
' any way writes the settings back.
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Draws the layers of the selected boreholes as strata columns (a log of each hole): one closed
''' rectangle per layer, stacked down from the collar elevation, side by side from a picked base
''' point. Layer and colour come from the strata table, as for the cylinders.
''' </summary>
Public Class GeoBoreColumns

    ''' <summary>
    ''' Registry subkey under "C3DTools" and help key.
    ''' </summary>
    Private ObjKey As String = "GeoBorCol"

    ''' <summary>
    ''' Maps each hole name shown in CorLst to its block's ObjectId; the list items are exactly its
    ''' keys, so the lookup by item text in Accept finds an entry.
    ''' </summary>
    Private WrkDic As Dictionary(Of String, ObjectId)

    ''' <summary>
    ''' Column I (in list order) has its left edge at Base.X + I * (width + gap); an elevation E is
    ''' drawn at Base.Y + E * vertical scale, so the columns of several holes line up by elevation.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        If CorLst.SelectedItems.Count > 0 Then

            Dim ColWid As Double = GenStrings.ToDouble(DrwWid.Text)
            Dim ColGap As Double = GenStrings.ToDouble(DrwGap.Text)
            Dim VerScl As Double = GenStrings.ToDouble(DrwScl.Text)
            ' Only width and scale are checked; a zero gap is accepted and puts the columns edge
            ' to edge.
            If ColWid <= 0.0 Or VerScl <= 0.0 Then
                MsgBox("Column Width and Vertical Scale Must Be Positive!", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If

            ' The base point is picked with the form out of the way.
            FormHide(ActEdt, Me, False)
            Dim OptPnt As New PromptPointOptions(vbLf & "DS> Column Base Point: ")
            Dim ResPnt As PromptPointResult = ActEdt.GetPoint(OptPnt)
            Me.Visible = True
            ' A cancelled pick brings the form back and nothing is drawn.
            If ResPnt.Status <> PromptStatus.OK Then Exit Sub
            Dim BasPnt As Point3d = ResPnt.Value

            ' The strata table is read once and shared by every hole in the run.
            Dim WrkStrata As DataTable = GeoBoreSupport.StrataTableGet(MapDefault.GeoCstFil)
            ProgressInit(ActEdt, "Processing: ", CorLst.SelectedItems.Count)

            Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction

                Dim DocSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                ' Counts drawn columns, not list positions, so unselected items leave no empty
                ' slot: with items 0 and 2 selected, width 10 and gap 20, the second column's left
                ' edge is Base.X + 30.
                Dim ColIdx As Integer = 0

                ' Walking by index with GetSelected places the columns in the list's displayed,
                ' sorted order.
                For Item As Integer = 0 To CorLst.Items.Count - 1
                    If CorLst.GetSelected(Item) Then

                        Dim ColLst As New List(Of ObjectId)
                        Dim WrkKey As String = CorLst.Items(Item)
                        EchoString(ActEdt, "DS> Processing Borehole [" & WrkKey & "]" & StrDup(10, " "), False)

                        Dim WrkRef As BlockReference = WrkDic(WrkKey).GetObject(OpenMode.ForRead)
                        Dim WrkData As DataTable = GeoBoreSupport.GetBoreData(WrkDic(WrkKey))
                        ' Layers stack down from the collar (the block's insertion Z), one row at
                        ' a time, as GeoBoreCylinders does.
                        Dim WrkElev As Double = WrkRef.Position.Z
                        Dim ColLft As Double = BasPnt.X + ColIdx * (ColWid + ColGap)
                        ' The outline and label layer is the one named in the form; LayerAdd is
                        ' called again for each hole with the same name.
                        Dim LayPly As ObjectId = SupExtDatabase.LayerAdd(ActDbs, DrwLay.Text, -1)

                        ' The hole name sits above the column top.
                        If DrwLab.Checked Then
                            ' With ColLft 100, width 10, base Y 0, collar elevation 50 and scale
                            ' 2, the name point is (105, 102.5), a quarter of a width above the
                            ' column top.
                            Dim NamPnt As New Point3d(ColLft + ColWid * 0.5, BasPnt.Y + WrkElev * VerScl + ColWid * 0.25, 0.0)
                            Dim NamOid As ObjectId = AddMtext(DocSpc, NamPnt, 0.0, AttachmentPoint.BottomCenter, WrkKey)
                            CType(NamOid.GetObject(OpenMode.ForWrite), Entity).LayerId = LayPly
                            ColLst.Add(NamOid)
                        End If

                        For Item2 As Integer = 0 To WrkData.Rows.Count - 1
                            Dim WrkCode As String = WrkData.Rows(Item2).Item("Code").ToString
                            Dim WrkThik As Double = GenStrings.ToDouble(WrkData.Rows(Item2).Item("Thick").ToString)
                            ' With elevation 50, thickness 3, scale 2 and base Y 0, TopY is 100
                            ' and BotY is 94; the next layer then starts at 47.
                            Dim TopY As Double = BasPnt.Y + WrkElev * VerScl
                            Dim BotY As Double = BasPnt.Y + (WrkElev - WrkThik) * VerScl

                            Dim BoxPts As New List(Of Point3d) From {
                                New Point3d(ColLft, BotY, 0.0), New Point3d(ColLft + ColWid, BotY, 0.0),
                                New Point3d(ColLft + ColWid, TopY, 0.0), New Point3d(ColLft, TopY, 0.0)}
                            Dim BoxEnt As Polyline = AddLwPolyline(DocSpc, BoxPts, Nothing)
                            BoxEnt.Closed = True
                            ' This layer stays only when no strata row matches the code or the
                            ' matching row has no Layer value.
                            BoxEnt.LayerId = LayPly

                            ' The first strata row with the layer's code gives its colour and
                            ' layer, the same rule as the cylinders.
                            For Item3 As Integer = 0 To WrkStrata.Rows.Count - 1
                                ' The code match is an exact string comparison, so a code not in
                                ' the table keeps the default colour and the form's layer.
                                If WrkStrata.Rows(Item3).Item("Code").ToString = WrkCode Then
                                    If Not IsDBNull(WrkStrata.Rows(Item3).Item("Color")) Then
                                        BoxEnt.ColorIndex = SupExtColor.String2Index(WrkStrata.Rows(Item3).Item("Color"))
                                    End If
                                    If Not IsDBNull(WrkStrata.Rows(Item3).Item("Layer")) Then
                                        BoxEnt.LayerId = SupExtDatabase.LayerAdd(ActDbs, WrkStrata.Rows(Item3).Item("Layer"), -1)
                                    End If
                                    Exit For
                                End If
                            Next
                            ColLst.Add(BoxEnt.ObjectId)

                            ' The code is written beside the layer, at its middle.
                            If DrwLab.Checked Then
                                ' At 1.1 times the width, the label starts a tenth of a width to
                                ' the right of the column's right edge, for example 1 unit for a
                                ' width of 10.
                                Dim CodPnt As New Point3d(ColLft + ColWid * 1.1, (TopY + BotY) * 0.5, 0.0)
                                Dim CodOid As ObjectId = AddMtext(DocSpc, CodPnt, 0.0, AttachmentPoint.MiddleLeft, WrkCode)
                                CType(CodOid.GetObject(OpenMode.ForWrite), Entity).LayerId = LayPly
                                ColLst.Add(CodOid)
                            End If

                            ' Lowering the running elevation makes each layer's top equal to the
                            ' previous layer's bottom, so the boxes stack without gaps.
                            WrkElev -= WrkThik
                        Next

                        ' One group per hole, named after it, holds the name, boxes and code
                        ' labels, so the column can be selected as a unit.
                        Dim CorGrp As Group = SupExtGroup.GroupAddAnon(WrkKey)
                        SupExtGroup.AddObjectIds(CorGrp, ColLst.ToArray)
                        ColIdx += 1
                        ProgressBump(ActEdt)

                    End If
                Next

                ' The commit comes after every hole has been drawn; an exception before this point
                ' discards the whole run.
                Tx.Commit()
            End Using

            EchoString(ActEdt, "DS> Processing Boreholes ... Done." & StrDup(10, " "), True)
            ProgressStop(ActEdt)
            ' Closing raises FormClosing, which stores the current settings.
            Me.Close()

        Else
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Settings are saved on every close, including Cancel and Escape, so edits survive even
        ' when nothing is drawn.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwLay", DrwLay.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwWid", DrwWid.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwGap", DrwGap.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwScl", DrwScl.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwLab", DrwLab.Checked)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' The fallback values apply only when the registry has no stored entry yet.
        DrwLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwLay", "Columns")
        DrwWid.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwWid", "10.0")
        DrwGap.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwGap", "20.0")
        DrwScl.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwScl", "1.0")
        DrwLab.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwLab", True)
        ' KeyPreview lets the form receive Escape in KeyDown before the focused control does.
        Me.KeyPreview = True

        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction
            WrkDic = GeoBoreSupport.CoresInDrawing()
            For Each Item As KeyValuePair(Of String, ObjectId) In WrkDic
                CorLst.Items.Add(Item.Key)
            Next
            ' Sorting after adding reorders the display only; WrkDic is keyed by name, so order
            ' does not affect lookups.
            CorLst.Sorted = True
            Tx.Commit()
        End Using

        ' Every hole starts selected, so Accept right away draws them all.
        Call SelAll_Click(Nothing, Nothing)

    End Sub

    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        For Item As Integer = 0 To CorLst.Items.Count - 1
            CorLst.SetSelected(Item, True)
        Next
    End Sub

    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        For Item As Integer = 0 To CorLst.Items.Count - 1
            CorLst.SetSelected(Item, False)
        Next
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
