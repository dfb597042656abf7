' Runs a dialog that inserts a point table into model space of the active drawing. On load it
' fills the alignment, template and point group lists and restores the last title from the
' registry. Choosing a template shows a preview bitmap rendered from that template drawing. Accept
' asks for an upper-left point, inserts the template as a block scaled by the drawing text size,
' explodes it, and tags the single resulting table with DSCT_UPDATE xdata before handing it to the
' update command.
Imports System.Drawing
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp

Public Class PntInqTable

    ''' <summary>
    ''' AliInf is set only by picking an alignment on screen; ObjKey is both the registry subkey and
    ''' the help topic.
    ''' </summary>
    Dim AliInf As Alignments.AlignInfo = Nothing, ObjKey As String = "PntInqTbl"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' The form is hidden first so the user can pick a point in the drawing.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        ' Do it via the AutoCAD command line rather than the DS> dialog

        Dim PP = New PromptPointOptions(vbCrLf + "DS> Table Insertion (Upper Left):")
        Dim PR As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PP)
        If PR.Status = PromptStatus.OK Then

            ' Insert Point Table block

            Dim TblOid As ObjectId = ObjectId.Null

            Using ATrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                Dim BtnTxt As String = TplLst.Text

                ' The block name is the template file name without extension, the same names
                ' listed on load.
                SupExtDatabase.BlockLoad(SupExtDatabase.ActDbs, MapDefault.GenDatFol, BtnTxt)

                Dim AMsBtr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                Dim ABlkTbl As BlockTable = SupExtDatabase.ActDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                Dim BBlkBtr As BlockTableRecord = ABlkTbl.Item(BtnTxt).GetObject(OpenMode.ForWrite, False)

                Dim BtnRef As New BlockReference(PR.Value, ABlkTbl.Item(BtnTxt))

                BtnRef.SetDatabaseDefaults()
                ' Uniform scale by the drawing text size, e.g. Textsize 2.5 draws the table at 2.5
                ' times its template size.
                BtnRef.ScaleFactors = New Autodesk.AutoCAD.Geometry.Scale3d(SupExtDatabase.ActDbs.Textsize, SupExtDatabase.ActDbs.Textsize, SupExtDatabase.ActDbs.Textsize)

                ' The last id before anything is appended marks where the new objects start, so
                ' the exploded entities can be found afterwards.
                Dim LasLoc As ObjectId = SupExtDatabase.LastObjectId(SupExtDatabase.ActDbs)

                AMsBtr.AppendEntity(BtnRef)
                ATrans.AddNewlyCreatedDBObject(BtnRef, True)

                ' Exploding copies the template contents into model space; the reference is erased
                ' so only those entities remain.
                BtnRef.ExplodeToOwnerSpace()
                BtnRef.Erase()

                Dim AOidCol As New ObjectIdCollection()

                AOidCol.Add(BBlkBtr.ObjectId)
                ' Purge keeps only ids that are not referenced, so a count of 1 means the
                ' definition is unused and can be erased without leaving the template block
                ' behind.
                SupExtDatabase.ActDbs.Purge(AOidCol)

                If AOidCol.Count = 1 Then BBlkBtr.Erase()

                ' Collects every object created after LasLoc, which is the explode output.
                Dim AOidLst = SupExtDatabase.NewObjectIds(SupExtDatabase.ActDbs, LasLoc, Nothing)

                ' Populate Add Xdata

                If AOidLst.Count = 1 Then

                    ' Xdata is written only when the explode produced exactly one object;
                    ' otherwise nothing is tagged but the transaction still commits.
                    TblOid = AOidLst(0)

                    Dim ATblObj As Table = TblOid.GetObject(OpenMode.ForWrite)

                    SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, "DSCT_UPDATE")

                    Dim ResBuf As New ResultBuffer()

                    ResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))

                    ' Fixed order after the app name: marker PT1, then alignment name, point group
                    ' name and title.
                    ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "PT1"))
                    ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, AliLst.Text))
                    ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, GrpLst.Text))
                    ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, TitTxt.Text))

                    ATblObj.XData = ResBuf

                    If TblOid.IsValid Then

                        Dim OidCol As ObjectIdCollection = SupExtObjectId.ToList(TblOid)
                        ' The update runs on the new table inside the open transaction, before
                        ' Commit.
                        AppCommand.ObjectUpdate(OidCol)

                    End If

                End If

                ATrans.Commit()

            End Using

        End If

        ' The form closes whether or not a point was picked.
        Me.Close()

    End Sub

    Private Sub AliLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AliLst.SelectedIndexChanged

        Dim Tit As String = "Point Table"

        ' The title gets the literal placeholder [AliNam], not the name itself, and only when an
        ' alignment is entered.
        If AliLst.Text.Length > 0 Then Tit += " - Alignment [AliNam]"

        For Each Val As String In TplLst.Items

            ' Picks the first template whose name ends in ALI in any case, e.g. PntTblAli.
            If Val.ToUpper.EndsWith("ALI") Then

                TplLst.Text = Val

                Exit For

            End If

        Next

        TitTxt.Text = Tit

    End Sub

    Private Sub AliPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliPik.Click

        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        Dim EntOpt As New PromptEntityOptions(Chr(10) + "DS> Select Alignment: ")

        EntOpt.SetRejectMessage(Chr(10) + "DS> Selection Error !")

        Dim EntRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntOpt)

        If EntRes.Status = PromptStatus.OK Then

            Dim SelOid As ObjectId = EntRes.ObjectId

            Using ATrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                AliInf = Alignments.GetInfo(SelOid)

                ' The list text changes only for a valid horizontal alignment, though AliInf keeps
                ' the result either way.
                If AliInf.HorOid.IsValid Then

                    AliLst.Text = AliInf.AliNam

                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Alignment: " + AliInf.AliNam + " (" + AliInf.BegSta.ToString("0.00") + " > " + AliInf.EndSta.ToString("0.00") + ")", True)

                End If

            End Using

        End If

        ' The form is shown again whatever the selection outcome.
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Runs on every close, including Cancel and after Accept, so the title is remembered.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TitTxt", TitTxt.Text)

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then Me.Text = "C3DTools " + Me.Text

        TitTxt.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "TitTxt", "Point Table")

        Using ATrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim AliBts As List(Of String) = Alignments.GetList

            If AliBts.Count > 0 Then AliLst.Items.AddRange(AliBts.ToArray)

            ' Templates are drawings in the data folder matching PntTbl*.dwg; PntTblStd is
            ' preselected when present.
            For Each TblBlk As String In Directory.GetFiles(MapDefault.GenDatFol, "PntTbl*.dwg")

                Dim FilNam As String = Path.GetFileNameWithoutExtension(TblBlk)

                TplLst.Items.Add(FilNam)

            Next

            If TplLst.Items.Contains("PntTblStd") Then TplLst.Text = "PntTblStd"

            Dim GrpBts As List(Of String) = Points.GroupNames

            If GrpBts.Count > 0 Then GrpLst.Items.AddRange(GrpBts.ToArray)

            ' Selects the first point group.
            GrpLst.SelectedIndex = 0

            ATrans.Commit()

        End Using

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

    Private Sub TplLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TplLst.SelectedIndexChanged

        Dim PrvPth As String = MapDefault.GenDatFol + "\" + TplLst.Text + ".dwg"

        Dim PrvBmp As Bitmap = SupExtEditor.DwgBitmap(PrvPth, 1.0F)

        Dim OldImg As Image = PreImg.Image

        If PrvBmp IsNot Nothing Then

            PreImg.SizeMode = PictureBoxSizeMode.CenterImage

            ' Copying into a new bitmap lets the rendered source be disposed at once.
            Dim SclBmp As New Bitmap(PrvBmp.Width, PrvBmp.Height)

            Dim SclGrp As Graphics = Graphics.FromImage(SclBmp)

            SclGrp.DrawImage(PrvBmp, 0, 0)

            SclGrp.Dispose()

            PrvBmp.Dispose()

            PreImg.Image = SclBmp

        Else

            PreImg.Image = Nothing

        End If

        ' The old image is disposed only after the new one is assigned, so the picture box never
        ' shows a disposed image.
        If OldImg IsNot Nothing Then OldImg.Dispose()

    End Sub

End Class
