Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports CivDbs = Autodesk.Civil.DatabaseServices

''' <summary>
''' Make solid (command SurSolMak): solids between the chosen surface and a fixed elevation or a
''' depth below it, on a layer of their own; the counterpart of SurSolSpl, which makes surfaces of a
''' solid.
''' </summary>
Public Class SurMakeSolid

    ''' <summary>
    ''' The same key names the registry section for saved settings and the help topic.
    ''' </summary>
    Private ObjKey As String = "SurSolMak"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If SurLst.SelectedIndex < 0 Then
            MsgBox("Select a Surface!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        ' The positive check applies only in depth mode, so a fixed elevation may be zero or
        ' negative.
        If BotDep.Checked AndAlso BotVal.Value <= 0 Then
            MsgBox("The Depth Must be Above Zero!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Dim SolIds As ObjectIdCollection
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' A blank layer name falls back to layer "0".
            Dim LayStr As String = IIf(LayNam.Text.Trim = "", "0", LayNam.Text.Trim)
            SupExtDatabase.LayerAdd(ActDbs, LayStr, -1)
            Dim SurObj As CivDbs.Surface = Surfaces.GetObjectId(SurLst.Text).GetObject(OpenMode.ForRead)
            ' ByLayer colour makes the solids take the colour of their layer.
            Dim SolCol As Autodesk.AutoCAD.Colors.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByLayer, 256)
            ' BotVal is read as an elevation or as a depth, depending on which option is checked.
            If BotElv.Checked Then
                SolIds = SurObj.CreateSolidsAtFixedElevation(CDbl(BotVal.Value), LayStr, SolCol)
            Else
                SolIds = SurObj.CreateSolidsAtDepth(CDbl(BotVal.Value), LayStr, SolCol)
            End If
            Trans.Commit()
        End Using
        EchoString(ActEdt, "DS> (" & SolIds.Count & ") Solids Created", True)
        ActEdt.UpdateScreen()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BotOpt_CheckedChanged(sender As Object, e As EventArgs) Handles BotElv.CheckedChanged, BotDep.CheckedChanged
        ' The value label follows the chosen option.
        ValLbl.Text = IIf(BotElv.Checked, "Elevation:", "Depth:")
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Settings are saved on every close, including Cancel.
        RegPutValue("C3DTools", ObjKey, NameOf(BotElv), BotElv.Checked)
        RegPutValue("C3DTools", ObjKey, NameOf(LayNam), LayNam.Text)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        BotElv.Checked = RegGetValue("C3DTools", ObjKey, NameOf(BotElv), True)
        ' BotDep is set to the opposite of BotElv, and the handler is then called directly so the
        ' label matches the restored choice.
        BotDep.Checked = Not BotElv.Checked
        BotOpt_CheckedChanged(Nothing, Nothing)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each SurPar As KeyValuePair(Of String, String) In Surfaces.GetNameDict()
                SurLst.Items.Add(SurPar.Key)
            Next
            LayNam.Items.AddRange(SupExtDatabase.LayerList(ActDbs, False).ToArray)
            Trans.Commit()
        End Using
        ' The first surface is preselected when any exist, so Accept works without a pick.
        If SurLst.Items.Count > 0 Then SurLst.SelectedIndex = 0
        ' The text is set after the layer list fills, with "SURFACESOLIDS" as the default.
        LayNam.Text = RegGetValue("C3DTools", ObjKey, NameOf(LayNam), "SURFACESOLIDS")
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
