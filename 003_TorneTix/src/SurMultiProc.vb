Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Imports CivDbs = Autodesk.Civil.DatabaseServices

''' <summary>
''' Multi-surface processing (command SurMulPrc): combines the checked surfaces node by node on a
''' grid over the area they share (Highest, Lowest, Average, or Difference of the first two) and
''' makes a new TIN surface of the results.
''' </summary>
Public Class SurMultiProc

    ''' <summary>
    ''' Key under which this form's settings are stored in the registry and under which its help
    ''' topic is shown.
    ''' </summary>
    Private ObjKey As String = "SurMulPrc"

    ''' <summary>
    ''' The combined points: at each node of the interval grid over the extents all surfaces
    ''' share, the operation's value of their elevations (0 Highest, 1 Lowest, 2 Average,
    ''' 3 first minus second). A node where any surface has no elevation is left out.
    ''' </summary>
    Public Shared Function Combine(ByVal SurLst As List(Of CivDbs.Surface), ByVal OpeInd As Integer, ByVal GrdInt As Double) As List(Of Point3d)
        Dim RtnLst As New List(Of Point3d)
        ' With no surfaces or a grid interval of zero or less, an empty list is returned; a step
        ' of zero or less would never move the node loops forward.
        If SurLst.Count = 0 OrElse GrdInt <= 0 Then Return RtnLst
        ' Difference reads ElvLst(0) and ElvLst(1), so it is refused unless exactly two surfaces
        ' are given.
        If OpeInd = 3 AndAlso SurLst.Count <> 2 Then Return RtnLst
        ' The shared area starts unbounded and each surface narrows it: the largest minimum and
        ' the smallest maximum win. X ranges of 0–100 and 40–150 leave 40–100. If the ranges do
        ' not overlap, MinX ends above MaxX and the loops below add no points.
        Dim MinX As Double = Double.MinValue, MinY As Double = Double.MinValue
        Dim MaxX As Double = Double.MaxValue, MaxY As Double = Double.MaxValue
        For Each SurObj As CivDbs.Surface In SurLst
            Dim SurPrp As CivDbs.GeneralSurfaceProperties = SurObj.GetGeneralProperties
            MinX = Math.Max(MinX, SurPrp.MinimumCoordinateX) : MinY = Math.Max(MinY, SurPrp.MinimumCoordinateY)
            MaxX = Math.Min(MaxX, SurPrp.MaximumCoordinateX) : MaxY = Math.Min(MaxY, SurPrp.MaximumCoordinateY)
        Next
        ' Nodes start at the shared minimum corner and step by GrdInt. With MinX 40, MaxX 100 and
        ' GrdInt 25, X takes 40, 65 and 90. The 1e-9 slack lets a node that reaches the maximum
        ' after rounding, such as 100 with GrdInt 20, still count.
        Dim NodX As Double = MinX
        While NodX <= MaxX + 0.000000001
            Dim NodY As Double = MinY
            While NodY <= MaxY + 0.000000001
                Dim ElvLst As New List(Of Double)
                For Each SurObj As CivDbs.Surface In SurLst
                    ' A surface with no elevation at the node throws here. The first throw ends
                    ' the loop, so ElvLst stays shorter than SurLst and the node is skipped below.
                    Try
                        ElvLst.Add(SurObj.FindElevationAtXY(NodX, NodY))
                    Catch ex As Exception
                        Exit For
                    End Try
                Next
                If ElvLst.Count = SurLst.Count Then
                    Dim NodZ As Double
                    ' With elevations 12 and 9, Highest gives 12, Lowest 9, Average 10.5 and
                    ' Difference 3 (the first surface in the list minus the second).
                    Select Case OpeInd
                        Case 0 : NodZ = ElvLst.Max
                        Case 1 : NodZ = ElvLst.Min
                        Case 2 : NodZ = ElvLst.Average
                        Case Else : NodZ = ElvLst(0) - ElvLst(1)
                    End Select
                    RtnLst.Add(New Point3d(NodX, NodY, NodZ))
                End If
                NodY += GrdInt
            End While
            NodX += GrdInt
        End While
        Return RtnLst
    End Function

    ''' <summary>
    ''' The checks run in order and each failing one overwrites Errs, so only the last failing
    ''' message shows. With no surface checked and a blank name, only "Name the New Surface!"
    ''' appears.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim Errs As String = ""
        If SurLst.CheckedItems.Count = 0 Then Errs = "Check the Surfaces to Process!"
        If OpeLst.SelectedIndex = 3 AndAlso SurLst.CheckedItems.Count <> 2 Then Errs = "Difference Takes Two Surfaces!"
        If IsInvalid(NewNam.Text) Then Errs = "Name the New Surface!"
        If Surfaces.GetNameDict().ContainsKey(NewNam.Text) Then Errs = "Surface [" & NewNam.Text & "] Exists!"
        If Errs <> "" Then
            MsgBox(Errs, MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Dim NewPts As List(Of Point3d)
        ' The surfaces are opened read-only inside a transaction only while they are sampled. The
        ' returned points are plain values and are used after the transaction ends.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim SrfLst As New List(Of CivDbs.Surface)
            ' Surfaces are added in checked-list order, which decides which surface is first for
            ' Difference.
            For Each SurNam As String In SurLst.CheckedItems
                SrfLst.Add(Surfaces.GetObjectId(SurNam).GetObject(OpenMode.ForRead))
            Next
            NewPts = Combine(SrfLst, OpeLst.SelectedIndex, CDbl(GrdInt.Value))
            Trans.Commit()
        End Using
        ' A TIN needs at least three points. Fewer points, including none when the surfaces do not
        ' overlap, leave the dialog open.
        If NewPts.Count < 3 Then
            MsgBox("The Surfaces Share Too Few Points!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        ' Only a successful QuickMakeTin is echoed. Either way, the dialog then closes with OK.
        If Surfaces.QuickMakeTin(NewPts, NewNam.Text) Then
            EchoString(ActEdt, "DS> Surface [" & NewNam.Text & "] Created from (" & NewPts.Count & ") Points", True)
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Settings are saved on every close, Cancel included, and Load reads them back.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("C3DTools", ObjKey, NameOf(OpeLst), OpeLst.SelectedIndex)
        RegPutValue("C3DTools", ObjKey, NameOf(GrdInt), GrdInt.Value.ToString)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' When nothing is stored yet, the defaults are Highest (index 0) and a grid interval of
        ' 10.
        OpeLst.SelectedIndex = RegGetValue("C3DTools", ObjKey, NameOf(OpeLst), 0)
        GrdInt.Value = CDec(RegGetValue("C3DTools", ObjKey, NameOf(GrdInt), 10.0))
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each SurPar As KeyValuePair(Of String, String) In Surfaces.GetNameDict()
                SurLst.Items.Add(SurPar.Key)
            Next
            Trans.Commit()
        End Using
        ' The default name carries a DateTimeKey suffix, so it is unlikely to hit the
        ' existing-name check in Accept_Click.
        NewNam.Text = "Combined-" & DotNetSupp.GenDateTime.DateTimeKey(Nothing)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
