Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports CivDbs = Autodesk.Civil.DatabaseServices

''' <summary>
''' Grade vectors (command SurGrdVec): at every node of a grid over the chosen surface a line of the
''' given length points down the steepest slope, optionally labelled with its grade, on a layer of
''' its own. Nodes off the surface and flat nodes get no vector.
''' </summary>
Public Class SurGradeVecs

    ''' <summary>
    ''' Key used as the registry section for the four form settings and as the help topic passed to
    ''' ShowHelp.
    ''' </summary>
    Private ObjKey As String = "SurGrdVec"

    ''' <summary>
    ''' The vectors for a surface: at each node (X, Y) of the interval grid over the surface's
    ''' extents, the downhill direction of the surface there, VecLen long in plan, its ends on the
    ''' surface (or, past the edge, on the slope). Item2 is the grade there (rise over run).
    ''' </summary>
    Public Shared Function GradeVectors(ByVal SurObj As CivDbs.Surface, ByVal GrdInt As Double, ByVal VecLen As Double) As List(Of Tuple(Of Line, Double))
        ' Returns an empty list when the interval or the length is zero or negative. The interval
        ' check also keeps the node loops below from never ending.
        Dim RtnLst As New List(Of Tuple(Of Line, Double))
        If GrdInt <= 0 OrElse VecLen <= 0 Then Return RtnLst
        Dim SurPrp As CivDbs.GeneralSurfaceProperties = SurObj.GetGeneralProperties
        ' The finite-difference step is one hundredth of the grid interval, so an interval of 10
        ' samples the surface 0.1 either side of each node.
        Dim DifStp As Double = GrdInt / 100
        Dim NodX As Double = SurPrp.MinimumCoordinateX
        ' Nodes start at the minimum corner and step by GrdInt. The 1e-9 tolerance lets a node
        ' that lands on the maximum after repeated additions still count: X from 0 to 20 at 10
        ' gives 0, 10 and 20.
        While NodX <= SurPrp.MaximumCoordinateX + 0.000000001
            Dim NodY As Double = SurPrp.MinimumCoordinateY
            While NodY <= SurPrp.MaximumCoordinateY + 0.000000001
                Dim NodZ, DzDx, DzDy As Double
                ' A node where no elevation can be found is skipped entirely.
                If SurfaceElevation(SurObj, NodX, NodY, NodZ) Then
                    ' The slope is taken across the node on both axes, or on the side that lies on
                    ' the surface at its edge.
                    DzDx = Difference(SurObj, NodX, NodY, NodZ, DifStp, 0)
                    DzDy = Difference(SurObj, NodX, NodY, NodZ, 0, DifStp)
                    ' Gradient magnitude as rise over run. DzDx 0.03 and DzDy 0.04 give 0.05, a 5%
                    ' grade.
                    Dim GrdVal As Double = Math.Sqrt(DzDx * DzDx + DzDy * DzDy)
                    ' Flat nodes are left out because the unit vector below would divide by zero.
                    If GrdVal > 0.000000001 Then
                        ' The unit vector points against the gradient, which is downhill. For the
                        ' 0.03 and 0.04 slopes it is (-0.6, -0.8).
                        Dim DirVec As New Vector3d(-DzDx / GrdVal, -DzDy / GrdVal, 0)
                        Dim EndX As Double = NodX + DirVec.X * VecLen
                        Dim EndY As Double = NodY + DirVec.Y * VecLen
                        Dim EndZ As Double
                        ' An end point off the surface is dropped along the node's own grade. With
                        ' grade 0.05 and length 5, it sits 0.25 below the node.
                        If Not SurfaceElevation(SurObj, EndX, EndY, EndZ) Then EndZ = NodZ - GrdVal * VecLen
                        ' The lines are not added to any database here; Accept_Click appends them.
                        RtnLst.Add(New Tuple(Of Line, Double)(New Line(New Point3d(NodX, NodY, NodZ), New Point3d(EndX, EndY, EndZ)), GrdVal))
                    End If
                End If
                NodY += GrdInt
            End While
            NodX += GrdInt
        End While
        Return RtnLst
    End Function

    ''' <summary>
    ''' Any exception from FindElevationAtXY counts as off the surface. Z is not assigned in that
    ''' case.
    ''' </summary>
    Private Shared Function SurfaceElevation(ByVal SurObj As CivDbs.Surface, ByVal X As Double, ByVal Y As Double, ByRef Z As Double) As Boolean
        Try
            Z = SurObj.FindElevationAtXY(X, Y)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' One of DX or DY is zero, so Stp is the other one. With points on both sides it takes the
    ''' central difference: 100.02 and 99.98 at step 0.1 give 0.04 / 0.2 = 0.2. With one side it
    ''' uses that side against the node. With neither side it returns 0, so that axis reads as flat.
    ''' </summary>
    Private Shared Function Difference(ByVal SurObj As CivDbs.Surface, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal DX As Double, ByVal DY As Double) As Double
        Dim Stp As Double = Math.Max(Math.Abs(DX), Math.Abs(DY))
        Dim ZPos, ZNeg As Double
        Dim HasPos As Boolean = SurfaceElevation(SurObj, X + DX, Y + DY, ZPos)
        Dim HasNeg As Boolean = SurfaceElevation(SurObj, X - DX, Y - DY, ZNeg)
        If HasPos AndAlso HasNeg Then Return (ZPos - ZNeg) / (2 * Stp)
        If HasPos Then Return (ZPos - Z) / Stp
        If HasNeg Then Return (Z - ZNeg) / Stp
        Return 0
    End Function

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If SurLst.SelectedIndex < 0 Then
            MsgBox("Select a Surface!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Dim VecCnt As Integer = 0
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim SurObj As CivDbs.Surface = Surfaces.GetObjectId(SurLst.Text).GetObject(OpenMode.ForRead)
            ' A blank layer name falls back to layer "0".
            Dim LayOid As ObjectId = SupExtDatabase.LayerAdd(ActDbs, IIf(LayNam.Text.Trim = "", "0", LayNam.Text.Trim), -1)
            Dim SpcRec As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
            ' Each returned line goes into model space and is registered with the transaction
            ' before the commit.
            For Each VecRec As Tuple(Of Line, Double) In GradeVectors(SurObj, CDbl(GrdInt.Value), CDbl(VecLen.Value))
                Dim NewLin As Line = VecRec.Item1
                NewLin.SetDatabaseDefaults()
                NewLin.LayerId = LayOid
                SpcRec.AppendEntity(NewLin)
                Trans.AddNewlyCreatedDBObject(NewLin, True)
                If GrdLab.Checked Then
                    ' The grade in percent at the middle of the vector, along it.
                    Dim NewTxt As New DBText
                    NewTxt.SetDatabaseDefaults()
                    NewTxt.LayerId = LayOid
                    ' Label height is one fifth of the vector length.
                    NewTxt.Height = CDbl(VecLen.Value) / 5
                    NewTxt.Position = NewLin.StartPoint + NewLin.StartPoint.GetVectorTo(NewLin.EndPoint) * 0.5
                    ' The rotation comes from the plan direction of the line, so the label reads
                    ' along the vector.
                    NewTxt.Rotation = New Vector2d(NewLin.EndPoint.X - NewLin.StartPoint.X, NewLin.EndPoint.Y - NewLin.StartPoint.Y).Angle
                    ' A grade of 0.05 is written as "5.00%".
                    NewTxt.TextString = (VecRec.Item2 * 100).ToString("0.00") & "%"
                    SpcRec.AppendEntity(NewTxt)
                    Trans.AddNewlyCreatedDBObject(NewTxt, True)
                End If
                VecCnt += 1
            Next
            Trans.Commit()
        End Using
        ' The count is of vectors; labels are not counted.
        EchoString(ActEdt, "DS> (" & VecCnt & ") Grade Vectors Drawn", True)
        ActEdt.UpdateScreen()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, Accept or Cancel, so the last values entered become the next
        ' defaults.
        RegPutValue("C3DTools", ObjKey, NameOf(GrdInt), GrdInt.Value.ToString)
        RegPutValue("C3DTools", ObjKey, NameOf(VecLen), VecLen.Value.ToString)
        RegPutValue("C3DTools", ObjKey, NameOf(GrdLab), GrdLab.Checked)
        RegPutValue("C3DTools", ObjKey, NameOf(LayNam), LayNam.Text)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' Saved values are restored here, with defaults of interval 10, length 5 and no labels.
        GrdInt.Value = CDec(RegGetValue("C3DTools", ObjKey, NameOf(GrdInt), 10.0))
        VecLen.Value = CDec(RegGetValue("C3DTools", ObjKey, NameOf(VecLen), 5.0))
        GrdLab.Checked = RegGetValue("C3DTools", ObjKey, NameOf(GrdLab), False)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' The surface list holds names, which Accept_Click turns back into an object through
            ' Surfaces.GetObjectId.
            For Each SurPar As KeyValuePair(Of String, String) In Surfaces.GetNameDict()
                SurLst.Items.Add(SurPar.Key)
            Next
            LayNam.Items.AddRange(SupExtDatabase.LayerList(ActDbs, False).ToArray)
            Trans.Commit()
        End Using
        If SurLst.Items.Count > 0 Then SurLst.SelectedIndex = 0
        ' Layer name default is GRADEVECTORS; any text may be typed, since Accept_Click creates
        ' the layer through LayerAdd.
        LayNam.Text = RegGetValue("C3DTools", ObjKey, NameOf(LayNam), "GRADEVECTORS")
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
