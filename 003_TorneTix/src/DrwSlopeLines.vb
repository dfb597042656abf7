Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry

''' <summary>
''' Slope lines (command DrwSlpLin): ticks between the top and the bottom of a slope. At every
''' interval along the top curve a line runs to the nearest point of the bottom curve; every
''' second line is shortened by the short line ratio.
''' </summary>
Public Class DrwSlopeLines
    ''' <summary>
    ''' A dialog that draws slope ticks between two picked curves. SelTop and SelBot store the ids
    ''' of the top and bottom curves, and Accept refuses to run until both are set. Accept opens
    ''' both curves in one transaction, gets the lines from SlopeLines, and appends them to model
    ''' space on the chosen layer. The interval, ratio and layer are read from the registry on load
    ''' and written back on every close.
    ''' </summary>
    Private IsInit As Boolean = True
    Private ObjKey As String = "DrwSlpLin"
    ''' <summary>
    ''' Each id stays Null until a pick succeeds. A cancelled pick keeps the earlier id.
    ''' </summary>
    Private TopOid As ObjectId = ObjectId.Null
    Private BotOid As ObjectId = ObjectId.Null

    ''' <summary>
    ''' The slope lines from the top curve to the bottom curve: one at the top's start and one every
    ''' IntVal along it; lines 2, 4, … reach ShoRat of the way only.
    ''' </summary>
    Public Shared Function SlopeLines(ByVal TopCrv As Curve, ByVal BotCrv As Curve, ByVal IntVal As Double, ByVal ShoRat As Double) As List(Of Line)
        Dim RtnLst As New List(Of Line)
        ' A zero or negative interval would never move CurDst forward, so nothing is drawn.
        If IntVal <= 0 Then Return RtnLst
        ' The curve's length is its distance at the end parameter.
        Dim TopLen As Double = TopCrv.GetDistanceAtParameter(TopCrv.EndParam)
        Dim LinInd As Integer = 0
        Dim CurDst As Double = 0
        ' The small tolerance lets a length that is an exact multiple of IntVal still get its end
        ' line. With TopLen 4 and IntVal 2, lines start at 0, 2 and 4. With TopLen 5 they start at
        ' 0, 2 and 4, and the end at 5 gets no line.
        While CurDst <= TopLen + 0.000000001
            ' The clamp keeps a distance that the tolerance let slightly past the end on the
            ' curve.
            Dim BegPnt As Point3d = TopCrv.GetPointAtDist(Math.Min(CurDst, TopLen))
            ' False means no extension, so the foot of the line always lies on the bottom curve
            ' itself.
            Dim EndPnt As Point3d = BotCrv.GetClosestPointTo(BegPnt, False)
            ' Odd indexes are the second, fourth and later lines. With ShoRat 0.5, the line at
            ' distance 2 stops halfway to the bottom.
            If LinInd Mod 2 = 1 Then EndPnt = BegPnt + BegPnt.GetVectorTo(EndPnt) * ShoRat
            ' Where the curves touch or cross, the line would have no length, so it is skipped.
            If BegPnt.DistanceTo(EndPnt) > Tolerance.Global.EqualPoint Then RtnLst.Add(New Line(BegPnt, EndPnt))
            LinInd += 1
            ' The distance is recomputed from the index rather than added up, so rounding error
            ' does not build up over many intervals.
            CurDst = LinInd * IntVal
        End While
        Return RtnLst
    End Function

    Private Sub Accept_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles Accept.Click
        If TopOid.IsNull OrElse BotOid.IsNull Then
            MsgBox("Select the Top and the Bottom of the Slope First", vbExclamation + vbOKOnly, Me.Text)
            Exit Sub
        End If
        Dim LinCnt As Integer = 0
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim TopCrv As Curve = Trans.GetObject(TopOid, OpenMode.ForRead)
            Dim BotCrv As Curve = Trans.GetObject(BotOid, OpenMode.ForRead)
            ' A blank layer name falls back to layer "0".
            Dim LayOid As ObjectId = LayerAdd(ActDbs, IIf(LayNam.Text.Trim = "", "0", LayNam.Text.Trim), -1)
            Dim SpcRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            ' Lines are appended in the order SlopeLines returns them, from the top curve's start
            ' onward.
            For Each NewLin As Line In SlopeLines(TopCrv, BotCrv, CDbl(SlpInt.Value), CDbl(ShoRat.Value))
                NewLin.SetDatabaseDefaults()
                NewLin.LayerId = LayOid
                SpcRec.AppendEntity(NewLin)
                Trans.AddNewlyCreatedDBObject(NewLin, True)
                LinCnt += 1
            Next
            Trans.Commit()
        End Using
        EchoString(ActEdt, "DS> (" & LinCnt & ") Slope Lines Drawn", True)
        ActEdt.UpdateScreen()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object,
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This runs on Cancel as well as on Accept, so edited values are kept even when nothing is
        ' drawn.
        RegPutValue("C3DTools", ObjKey, NameOf(SlpInt), SlpInt.Value.ToString)
        RegPutValue("C3DTools", ObjKey, NameOf(ShoRat), ShoRat.Value.ToString)
        RegPutValue("C3DTools", ObjKey, NameOf(LayNam), LayNam.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object,
                              ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' The saved values, or the defaults 2 and 0.5, are restored before the dialog is shown.
        SlpInt.Value = CDec(RegGetValue("C3DTools", ObjKey, NameOf(SlpInt), 2.0))
        ShoRat.Value = CDec(RegGetValue("C3DTools", ObjKey, NameOf(ShoRat), 0.5))
        Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            LayNam.Items.AddRange(LayerList(ActDbs, False).ToArray)
            acTrans.Commit()
        End Using
        ' The saved layer name is set after the list is filled. A name that is not in the list is
        ' still kept as typed text.
        LayNam.Text = RegGetValue("C3DTools", ObjKey, NameOf(LayNam), "SLOPELINES")
        Me.IsInit = False
    End Sub

    ''' <summary>
    ''' Picks one curve with the dialog hidden; Null when the pick is cancelled.
    ''' </summary>
    Private Function PickCurve(ByVal PrmStr As String) As ObjectId
        ' The dialog is hidden during the pick so the drawing can be clicked, then shown again
        ' whatever the result.
        FormHide(ActEdt, Me, False)
        Dim EntOpt As New PromptEntityOptions(vbCrLf & PrmStr)
        EntOpt.SetRejectMessage(vbCrLf & "DS> Must be a Curve!")
        EntOpt.AddAllowedClass(GetType(Curve), False)
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)
        FormShow(ActEdt, Me, False)
        If EntRes.Status = PromptStatus.OK Then Return EntRes.ObjectId
        Return ObjectId.Null
    End Function

    Private Sub SelTop_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles SelTop.Click
        Dim PckOid As ObjectId = PickCurve("DS> Select Top of Slope: ")
        If Not PckOid.IsNull Then
            TopOid = PckOid
            ' The label shows the DXF class name of the picked entity.
            TopLab.Text = "Top: " & PckOid.ObjectClass.DxfName
        End If
    End Sub

    Private Sub SelBot_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles SelBot.Click
        Dim PckOid As ObjectId = PickCurve("DS> Select Bottom of Slope: ")
        If Not PckOid.IsNull Then
            BotOid = PckOid
            BotLab.Text = "Bottom: " & PckOid.ObjectClass.DxfName
        End If
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
