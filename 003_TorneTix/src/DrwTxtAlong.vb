Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenRegistry

''' <summary>
''' Text drawn along an object (command DrwTxtAlo). The characters are single DBTexts set one after
''' the other along the curve, inside an anonymous block whose reference carries the "TAO" update
''' xdata, so AppCommand.ObjectUpdate rebuilds the text when the block is updated.
''' </summary>
Public Class DrwTxtAlong

    ''' <summary>
    ''' The label properties of DrwTxtAlongForm, in the order they are kept in the "TAO" xdata.
    ''' </summary>
    Public Class TextParameters
        ''' <summary>The text drawn.</summary>
        Public Property DrwStr As String = ""
        ''' <summary>0 = Top (above the curve), 1 = Bottom (below the curve).</summary>
        Public Property LinPos As Int16 = 0
        ''' <summary>Gap added between two characters.</summary>
        Public Property SpcFac As Single = 0.05
        ''' <summary>Text height.</summary>
        Public Property TxtHgt As Single = 2.0
        ''' <summary>Text style of the characters.</summary>
        Public Property TxtSty As ObjectId = ObjectId.Null
        ''' <summary>0 = along the curve's direction, 1 = reversed.</summary>
        Public Property TxtRev As Int16 = 0
        ''' <summary>Distance between the curve and the text.</summary>
        Public Property VerOfs As Single = 0.5
    End Class

    ''' <summary>
    ''' Width of one character as a share of the text height.
    ''' </summary>
    Private Const ChrWid As Double = 0.8

    ''' <summary>
    ''' Characters along a curve, starting at the curve point nearest InsPnt. Each character is
    ''' rotated to the curve direction at its middle and set VerOfs above (Top) or below (Bottom)
    ''' the curve. Reversed text runs toward the curve's start. Characters that would fall past an
    ''' end of the curve are left out; spaces only advance.
    ''' </summary>
    Public Shared Function Text(ByVal CrvObj As Curve, ByVal InsPnt As Point3d, ByVal TxtPar As TextParameters) As List(Of DBText)
        Dim RtnLst As New List(Of DBText)
        If CrvObj Is Nothing OrElse TxtPar Is Nothing OrElse String.IsNullOrEmpty(TxtPar.DrwStr) Then Return RtnLst

        Dim CrvLen As Double = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)
        Dim BegDst As Double = CrvObj.GetDistAtPoint(CrvObj.GetClosestPointTo(InsPnt, False))
        Dim DirSgn As Double = IIf(TxtPar.TxtRev = 1, -1.0, 1.0)
        Dim ChrAdv As Double = TxtPar.TxtHgt * ChrWid
        Dim CurDst As Double = BegDst

        For Each ChrVal As Char In TxtPar.DrwStr
            Dim MidDst As Double = CurDst + DirSgn * ChrAdv / 2
            Dim EndDst As Double = CurDst + DirSgn * ChrAdv
            If MidDst < 0 OrElse MidDst > CrvLen OrElse EndDst < -0.000001 OrElse EndDst > CrvLen + 0.000001 Then Exit For

            If Not Char.IsWhiteSpace(ChrVal) Then
                Dim MidPnt As Point3d = CrvObj.GetPointAtDist(MidDst)
                Dim DirVec As Vector3d = CrvObj.GetFirstDerivative(CrvObj.GetParameterAtDistance(MidDst)).GetNormal * DirSgn
                ' Left of the reading direction is up; Bottom text hangs its full height below.
                Dim UpVec As Vector3d = Vector3d.ZAxis.CrossProduct(DirVec)
                Dim UpDst As Double = IIf(TxtPar.LinPos = 1, -(TxtPar.VerOfs + TxtPar.TxtHgt), TxtPar.VerOfs)
                Dim ChrPos As Point3d = MidPnt - DirVec * (ChrAdv / 2) + UpVec * UpDst

                Dim ChrTxt As New DBText
                ChrTxt.SetDatabaseDefaults()
                ChrTxt.TextString = ChrVal.ToString
                ChrTxt.Height = TxtPar.TxtHgt
                If Not TxtPar.TxtSty.IsNull Then ChrTxt.TextStyleId = TxtPar.TxtSty
                ChrTxt.Position = ChrPos
                ChrTxt.Rotation = Math.Atan2(DirVec.Y, DirVec.X)
                RtnLst.Add(ChrTxt)
            End If
            CurDst = EndDst + DirSgn * TxtPar.SpcFac
        Next

        Return RtnLst
    End Function

    ''' <summary>
    ''' Command DrwTxtAlo: pick a curve and the start point on it, set the label properties in
    ''' DrwTxtAlongForm, and draw the text as a block tagged for the "TAO" update.
    ''' </summary>
    Public Shared Sub ObjectText()
        Const ObjKey As String = "DrwTxtAlo"
        Dim ActEdt As Editor = SupExtEditor.ActEdt
        Dim ActDbs As Database = SupExtDatabase.ActDbs

        Dim EntOpt As New PromptEntityOptions(vbCrLf & "DS> Select Object: ")
        EntOpt.SetRejectMessage(vbCrLf & "DS> Must be a Curve!")
        EntOpt.AddAllowedClass(GetType(Curve), False)
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)
        If EntRes.Status <> PromptStatus.OK Then Exit Sub

        Dim PntOpt As New PromptPointOptions(vbCrLf & "DS> Text Start Point: ")
        PntOpt.AllowNone = True
        Dim PntRes As PromptPointResult = ActEdt.GetPoint(PntOpt)
        Dim InsPnt As Point3d = EntRes.PickedPoint
        If PntRes.Status = PromptStatus.OK Then
            InsPnt = PntRes.Value
        ElseIf PntRes.Status <> PromptStatus.None Then
            Exit Sub
        End If

        Dim TxtPar As New TextParameters
        Using TxtFrm As New DrwTxtAlongForm
            Dim StyDic As Dictionary(Of String, ObjectId)
            Using DsTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                StyDic = SupExtDatabase.StyleDictionary(ActDbs, False)
                DsTrn.Commit()
            End Using
            TxtFrm.TxtSty.Items.AddRange(SupExtDictionary.KeyArray(StyDic))
            Dim StyKey As String = RegGetValue("C3DTools", ObjKey, "TxtSty", "STANDARD").ToUpper
            If TxtFrm.TxtSty.Items.Contains(StyKey) Then
                TxtFrm.TxtSty.Text = StyKey
            ElseIf TxtFrm.TxtSty.Items.Count > 0 Then
                TxtFrm.TxtSty.SelectedIndex = 0
            End If
            TxtFrm.TxtStr.Text = RegGetValue("C3DTools", ObjKey, "TxtStr", "")
            TxtFrm.TxtHgt.Value = CDec(RegGetValue("C3DTools", ObjKey, "TxtHgt", CDbl(TxtFrm.TxtHgt.Value)))
            TxtFrm.SpcFac.Value = CDec(RegGetValue("C3DTools", ObjKey, "SpcFac", CDbl(TxtFrm.SpcFac.Value)))
            TxtFrm.VerOfs.Value = CDec(RegGetValue("C3DTools", ObjKey, "VerOfs", CDbl(TxtFrm.VerOfs.Value)))
            TxtFrm.LinPos.SelectedIndex = CInt(RegGetValue("C3DTools", ObjKey, "LinPos", 0))
            TxtFrm.TxtRev.Checked = CBool(RegGetValue("C3DTools", ObjKey, "TxtRev", False))

            If Application.ShowModalDialog(TxtFrm) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            If TxtFrm.TxtStr.Text.Trim = "" Then Exit Sub

            TxtPar.DrwStr = TxtFrm.TxtStr.Text
            TxtPar.LinPos = CShort(Math.Max(0, TxtFrm.LinPos.SelectedIndex))
            TxtPar.SpcFac = CSng(TxtFrm.SpcFac.Value)
            TxtPar.TxtHgt = CSng(TxtFrm.TxtHgt.Value)
            If StyDic.ContainsKey(TxtFrm.TxtSty.Text) Then TxtPar.TxtSty = StyDic(TxtFrm.TxtSty.Text)
            TxtPar.TxtRev = CShort(IIf(TxtFrm.TxtRev.Checked, 1, 0))
            TxtPar.VerOfs = CSng(TxtFrm.VerOfs.Value)

            RegPutValue("C3DTools", ObjKey, "TxtStr", TxtPar.DrwStr)
            RegPutValue("C3DTools", ObjKey, "TxtSty", TxtFrm.TxtSty.Text)
            RegPutValue("C3DTools", ObjKey, "TxtHgt", TxtPar.TxtHgt)
            RegPutValue("C3DTools", ObjKey, "SpcFac", TxtPar.SpcFac)
            RegPutValue("C3DTools", ObjKey, "VerOfs", TxtPar.VerOfs)
            RegPutValue("C3DTools", ObjKey, "LinPos", TxtPar.LinPos)
            RegPutValue("C3DTools", ObjKey, "TxtRev", TxtFrm.TxtRev.Checked)
        End Using

        Using ActDoc As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument
            Using DsTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim CrvObj = CType(DsTrn.GetObject(EntRes.ObjectId, OpenMode.ForRead), Curve)
                ' The block sits on the curve, where the "TAO" update looks for its curve again.
                Dim BlkPos As Point3d = CrvObj.GetClosestPointTo(InsPnt, False)
                Dim BtrRec As BlockTableRecord = SupExtDatabase.BlockAddAnon(ActDbs)
                ' The characters are built in drawing coordinates and moved to the block's origin.
                Dim BlkTrn As Vector3d = BlkPos.GetVectorTo(New Point3d)
                For Each ChrTxt As DBText In Text(CrvObj, BlkPos, TxtPar)
                    ChrTxt.TransformBy(Matrix3d.Displacement(BlkTrn))
                    BtrRec.AppendEntity(ChrTxt)
                    DsTrn.AddNewlyCreatedDBObject(ChrTxt, True)
                Next

                Dim SpcRec As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
                Dim BlkRef As New BlockReference(BlkPos, BtrRec.ObjectId)
                BlkRef.SetDatabaseDefaults()
                SpcRec.AppendEntity(BlkRef)
                DsTrn.AddNewlyCreatedDBObject(BlkRef, True)

                ' Elements 2 to 8 in the order the "TAO" update reads them.
                SupExtDatabase.RegAppAdd(ActDbs, "DSCT_UPDATE")
                Dim XdtBuf As New ResultBuffer
                XdtBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
                XdtBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "TAO"))
                XdtBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, TxtPar.DrwStr))
                XdtBuf.Add(New TypedValue(DxfCode.ExtendedDataInteger16, TxtPar.LinPos))
                XdtBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, CDbl(TxtPar.SpcFac)))
                XdtBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, CDbl(TxtPar.TxtHgt)))
                XdtBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, IIf(TxtPar.TxtSty.IsNull, "", TxtPar.TxtSty.Handle.ToString).ToString))
                XdtBuf.Add(New TypedValue(DxfCode.ExtendedDataInteger16, TxtPar.TxtRev))
                XdtBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, CDbl(TxtPar.VerOfs)))
                BlkRef.XData = XdtBuf

                DsTrn.Commit()
            End Using
        End Using
        ActEdt.UpdateScreen()
    End Sub

End Class
