' Builds section-view drawings inside named block definitions and then labels them interactively.
' DrawInit creates or empties the block, sets the module vertical scale VerScl and stamps the
' block Comments with a date key and that scale. DrawGrid, DrawView and DrawLabel then append grid
' lines, polylines and text to the block inside the caller's top transaction, and the first two
' stretch Y values about the block origin. AddLabels later picks a polyline nested in such a block
' and parses its Comments back into ExaFac, the block ids and the inverse transform. It then loops
' over a keyword prompt that feeds GenSlopeLabel and GenVertexLabel, which depend on the module
' fields AddLabels fills before calling them.
Imports TorneTix.DotNetSupp

Imports Aec = Autodesk.Aec
Imports AecPg = Autodesk.Aec.PropertyData
Imports AecPgDb = Autodesk.Aec.PropertyData.DatabaseServices
Imports Acad = Autodesk.AutoCAD
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core
Imports AcadDb = Autodesk.AutoCAD.DatabaseServices
Imports AcadEd = Autodesk.AutoCAD.EditorInput
Imports AcadGe = Autodesk.AutoCAD.Geometry
Imports AcadGi = Autodesk.AutoCAD.GraphicsInterface
Imports AcadMw = Autodesk.MapWorks.ApplicationServices.Core
Imports Civ = Autodesk.Civil
Imports s = Autodesk.AutoCAD.ApplicationServices.Core
Imports m = Autodesk.Aec.PropertyData.DatabaseServices

Module ComDrawing
  ''' <summary>
  ''' Vertical exaggeration parsed from the second comma field of the block Comments. Slope and
  ''' vertex labels divide drawn Y differences by it to report true values.
  ''' </summary>
  Private ExaFac As Double = 1.0
  ''' <summary>
  ''' True only when the picked polyline carries DSMW_HANDREF xdata and the source polyline's points
  ''' were loaded into SrcPts. GenSlopeLabel then measures lengths from the source instead of the
  ''' drawing.
  ''' </summary>
  Private SrcAct As Boolean = False
  ''' <summary>
  ''' Source points are indexed with the same vertex numbers as ProPln, so both are assumed to share
  ''' vertex order and count.
  ''' </summary>
  Private SrcPts As List(Of AcadGe.Point3d)
  ''' <summary>
  ''' Registry value name under C3DTools from which the templates and the last chosen option are
  ''' read.
  ''' </summary>
  Const ObjKey As String = "ProLabSlp"
  ''' <summary>
  ''' Origin of the picked block definition; GenVertexLabel removes exaggeration about its Y.
  ''' </summary>
  Dim BasPnt As AcadGe.Point3d = New AcadGe.Point3d(0, 0, 0)
  ''' <summary>
  ''' Detached clone of the picked polyline in block-definition coordinates. It survives after the
  ''' selection transaction ends.
  ''' </summary>
  Dim ProPln As AcadDb.Polyline = Nothing
  Dim BlkOid As AcadDb.ObjectId = AcadDb.ObjectId.Null
  Dim RefOid As AcadDb.ObjectId = AcadDb.ObjectId.Null
  ''' <summary>
  ''' Inverse of the block reference transform, mapping picked world points into the block
  ''' definition space where ProPln's vertices live.
  ''' </summary>
  Dim UseMat As AcadGe.Matrix3d
  ''' <summary>
  ''' Evaluated once when the module initializes, so it takes the text size of the database active
  ''' at that moment.
  ''' </summary>
  Dim UseSiz As Double = SupExtDatabase.ActDbs.Textsize
  Dim SlpTpl As String = ""
  Dim VtxTpl As String = ""

  Public Sub AddLabels()

    ' - Set help file for command
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    ' - Get templates
    SlpTpl = CStr((GenRegistry.RegGetValue("C3DTools", ObjKey, "SlpTpl", "[PerGrd,1]%")))
    ' By default slopes show as percent grade to one decimal with a % sign, and vertices as
    ' elevation to two decimals.
    VtxTpl = CStr((GenRegistry.RegGetValue("C3DTools", ObjKey, "VtxTpl", "[PntElv,2]")))

    ' - Selecting nested polyline
    Dim PtoOpt As New AcadEd.PromptNestedEntityOptions(vbCrLf & "DS> Select Nested Polyline to Label:")
    ' A nested pick lets the user select the polyline inside a block reference and returns the
    ' chain of containing references.
    Dim PtoRes As AcadEd.PromptNestedEntityResult = SupExtEditor.ActEdt.GetNestedEntity(PtoOpt)
    If PtoRes.Status = AcadEd.PromptStatus.OK Then

      ProPln = Nothing
      Using UseTrn As AcadDb.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

        ' - Open selected entity
        Dim SwpEnt As AcadDb.Entity = PtoRes.ObjectId.GetObject(AcadDb.OpenMode.ForRead)

        If TypeOf SwpEnt Is AcadDb.Polyline Then

          Dim RefColl As New AcadDb.ObjectIdCollection(PtoRes.GetContainers)
          ' Only a polyline sitting directly inside one block reference is accepted; deeper
          ' nesting drops through without a message.
          If RefColl.Count = 1 Then

            ' - Open reference and definition for polyline
            Dim BlkRef As AcadDb.BlockReference = RefColl(0).GetObject(AcadDb.OpenMode.ForRead)
            Dim BlkDef As AcadDb.BlockTableRecord = BlkRef.BlockTableRecord.GetObject(AcadDb.OpenMode.ForRead, False)

            ' - For now, check DSMW string, then split at commas
            Dim UseStr As String = BlkDef.Comments
            ' Stored now so later point picks can be mapped back into block space.
            UseMat = BlkRef.BlockTransform.Inverse

            ' DrawInit writes Comments as "datekey,scale", so a comma marks the block as a drawn
            ' section. The first field must be at least eight characters for the echo below.
            If UseStr.Contains(",") Then
              Dim UseLst As New List(Of String)(UseStr.Split(","c))
              BasPnt = BlkDef.Origin
              ' For example, Comments ending in ",2.00" gives ExaFac = 2, so drawn rises are
              ' halved when labelled.
              ExaFac = GenStrings.ToDouble(UseLst.Item(1))
              BlkOid = BlkDef.ObjectId
              RefOid = BlkRef.ObjectId
              SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Block Name:[{0}]  Date:[{1}]  VScale:[{2}]", BlkDef.Name, UseLst.Item(0).Substring(0, 8), ExaFac.ToString("0.00")), True)

              ' - Proceed with positive entities
              If BlkOid.IsValid And RefOid.IsValid Then

                ' - Polyline
                ProPln = CType(SwpEnt.Clone(), AcadDb.Polyline)
                SrcAct = False

                ' - Attempt to get handle for source from DSMW_HANDREF and set corresponding ObjectId
                Dim XType() As Short = Nothing, XData() As Object = Nothing
                ' DSMW_HANDREF is the handle link DrawView attaches to each drawn polyline,
                ' pointing at its source object.
                If SupExtEntity.XdataGet(ProPln, "DSMW_HANDREF", XType, XData) Then
                  Dim SrcOid As AcadDb.ObjectId = AcadDb.ObjectId.Null
                  Dim SrcPln3d As AcadDb.Polyline3d

                  ' - Standard, just use as Decimal to find ObjectId
                  If SupExtEditor.ProductType(SupExtEditor.ActEdt) = SupExtEditor.ProductEnum.AutoCAD Then
                    ' Under plain AutoCAD the stored handle text is converted to a decimal value
                    ' before building the Handle.
                    SrcOid = SupExtDatabase.ActDbs.GetObjectId(False, New Acad.DatabaseServices.Handle(SupExtObjectId.ObjHnd2Dec(CStr(XData(1)))), 0)

                    ' - C3D, Handle was converted to Decimal d-type does not like Hex coded in long field so coerce as HANDLE with ObjectId of NULL
                  Else
                    ' On other products the xdata value is cast straight to a Handle.
                    SrcOid = SupExtDatabase.ActDbs.GetObjectId(False, CType(XData(1), Acad.DatabaseServices.Handle), 0)
                  End If

                  ' - Open the polyline and use to create check list
                  SrcPln3d = SrcOid.GetObject(AcadDb.OpenMode.ForRead)
                  ' The source is opened as a Polyline3d, so the handle must refer to a 3D
                  ' polyline.
                  SrcPts = SupExtTransform.GetPoints(SrcPln3d.ObjectId)
                  SrcAct = True
                End If
              End If
            Else
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Does Not Appear To Be A MapWorks Section !!!", True)
            End If
          End If
        End If

        ' - Commit transaction such that objects are unlocked
        UseTrn.Commit()
      End Using

      ' - Proceed only if polyline found
      If ProPln IsNot Nothing Then
        Dim DonFlg As Boolean = False
        While Not DonFlg

          ' - Show choices
          Dim LabOpt As New AcadEd.PromptKeywordOptions(vbLf & "DS> Option")
          LabOpt.Keywords.Add("Slopes")
          LabOpt.Keywords.Add("Templates")
          LabOpt.Keywords.Add("Vertices")
          LabOpt.Keywords.Add("eXit")
          LabOpt.AllowNone = True
          ' The default is the last option chosen, saved to the registry after each selection
          ' below.
          LabOpt.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "LabOpt", "Slopes"))

          ' - Get selected option
          Dim LabRes As AcadEd.PromptResult = SupExtEditor.ActEdt.GetKeywords(LabOpt)
          ' Any other status apart from Cancel, such as an empty response, simply re-prompts.
          If LabRes.Status = AcadEd.PromptStatus.OK Or LabRes.Status = AcadEd.PromptStatus.Keyword Then

            ' - Option was selected
            GenRegistry.RegPutValue("C3DTools", ObjKey, "LabOpt", LabRes.StringResult)
            Select Case LabRes.StringResult
              Case "Slopes"

                ' - Turn off osnaps but enable end
                Dim OldOsn As Short = CShort(s.Application.GetSystemVariable("OSMODE"))
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Osnap Temporarily Set to EndPoint ...", True)
                ' OSMODE 1 is endpoint snap only, so picks land on polyline vertices. The previous
                ' value is restored after the prompts.
                s.Application.SetSystemVariable("OSMODE", 1)

                ' - Get beginning point
                Dim B1Opt As New AcadEd.PromptPointOptions(vbCrLf & "DS> Beginning Point:")
                Dim B1Res As AcadEd.PromptPointResult = SupExtEditor.ActEdt.GetPoint(B1Opt)

                If B1Res.Status = AcadEd.PromptStatus.OK Then

                  ' - Get end point
                  Dim B2Opt As New AcadEd.PromptPointOptions(vbCrLf & "DS> Ending Point:")
                  B2Opt.UseBasePoint = True
                  B2Opt.BasePoint = B1Res.Value
                  Dim B2Res As AcadEd.PromptPointResult = SupExtEditor.ActEdt.GetPoint(B2Opt)

                  If B2Res.Status = AcadEd.PromptStatus.OK Then

                    ' - Get original coordinates - must transform into modelspace
                    Dim Pt1 As AcadGe.Point3d = B1Res.Value.TransformBy(UseMat)
                    Dim Pt2 As AcadGe.Point3d = B2Res.Value.TransformBy(UseMat)

                    ' - Convert to vertex and ensure starting index is less than ending index
                    Dim Ind1 As Integer = SupExtPolyline.IndexOf(ProPln, Pt1, Double.MaxValue)
                    Dim Ind2 As Integer = SupExtPolyline.IndexOf(ProPln, Pt2, Double.MaxValue)
                    ' Swapping lets the user pick in either direction; picks at vertices 5 and 2
                    ' become the range 2 to 5.
                    If Ind1 > Ind2 Then
                      Dim DumInt As Integer = Ind2
                      Ind2 = Ind1
                      Ind1 = DumInt
                    End If

                    ' - Generate labels for each segment
                    For I As Integer = Ind1 To Ind2 - 1
                      GenSlopeLabel(ProPln.GetPoint3dAt(I), ProPln.GetPoint3dAt(I + 1))
                    Next I
                  End If
                End If

                ' - Restore osnaps
                s.Application.SetSystemVariable("OSMODE", OldOsn)
              Case "Templates"

                ' - Request templates as input box to simplify typing
                Dim UseStr As String = ""
                ' The current template is offered as the default text. The module template changes
                ' only when GenStrings.IsValid accepts the entry, and it is not written back to
                ' the registry here.
                UseStr = InputBox("Enter Slope Template String", "Slope Template", SlpTpl, -1, -1)
                If GenStrings.IsValid(UseStr) Then
                  SlpTpl = UseStr
                End If
                UseStr = InputBox("Enter Vertex Template String", "Vertex Template", VtxTpl, -1, -1)
                If GenStrings.IsValid(UseStr) Then
                  VtxTpl = UseStr
                End If
              Case "Vertices"

                ' - Turn off osnaps but enable end
                Dim OldOsn As Short = CShort(s.Application.GetSystemVariable("OSMODE"))
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Osnap Temporarily Set to EndPoint ...", True)
                s.Application.SetSystemVariable("OSMODE", 1)

                ' - Get beginning point
                Dim B1Opt As New AcadEd.PromptPointOptions(vbCrLf & "DS> Beginning Point:")
                Dim B1Res As AcadEd.PromptPointResult = SupExtEditor.ActEdt.GetPoint(B1Opt)

                If B1Res.Status = AcadEd.PromptStatus.OK Then

                  ' - Get end point
                  Dim B2Opt As New AcadEd.PromptPointOptions(vbCrLf & "DS> Ending Point:")
                  B2Opt.UseBasePoint = True
                  B2Opt.BasePoint = B1Res.Value
                  Dim B2Res As AcadEd.PromptPointResult = SupExtEditor.ActEdt.GetPoint(B2Opt)

                  If B2Res.Status = AcadEd.PromptStatus.OK Then

                    ' - Get original coordinates - must transform into modelspace
                    Dim Pt1 As AcadGe.Point3d = B1Res.Value.TransformBy(UseMat)
                    Dim Pt2 As AcadGe.Point3d = B2Res.Value.TransformBy(UseMat)

                    ' - Convert to vertex and ensure starting index is less than ending index
                    Dim Ind1 As Integer = SupExtPolyline.IndexOf(ProPln, Pt1, Double.MaxValue)
                    Dim Ind2 As Integer = SupExtPolyline.IndexOf(ProPln, Pt2, Double.MaxValue)
                    If Ind1 > Ind2 Then
                      Dim DumInt As Integer = Ind2
                      Ind2 = Ind1
                      Ind1 = DumInt
                    End If

                    ' - Generate labels for each vertex
                    For I As Integer = Ind1 To Ind2
                      GenVertexLabel(ProPln.GetPoint3dAt(I))
                    Next I
                  End If
                End If

                ' - Restore osnaps
                s.Application.SetSystemVariable("OSMODE", OldOsn)
              Case "eXit"
                DonFlg = True
            End Select
          ElseIf LabRes.Status = AcadEd.PromptStatus.Cancel Then
            DonFlg = True
          End If
        End While
      End If
    End If
  End Sub
  ''' <summary>
  ''' Appends grid lines and labels to an existing block. It does nothing if the block is missing,
  ''' and it needs an open top transaction and VerScl set by DrawInit.
  ''' </summary>
  Public Sub DrawGrid(ByVal BlkNam As String, ByVal GrdMin As AcadGe.Point3d, ByVal GrdMax As AcadGe.Point3d, ByVal GrdInt As AcadGe.Point3d)

    ' - Open block table and check for existence of block name
    Dim BlkTbl As AcadDb.BlockTable = CType(SupExtDatabase.ActDbs.BlockTableId.GetObject(AcadDb.OpenMode.ForRead), AcadDb.BlockTable)
    If BlkTbl.Has(BlkNam) Then

      ' - Reference point
      Dim BasPt As New AcadGe.Point3d(GrdMin.X, GrdMin.Y, 0)

      ' - Create lines
      Dim UseTrn As AcadDb.Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
      Dim BlkDef As AcadDb.BlockTableRecord = CType(BlkTbl.Item(BlkNam).GetObject(AcadDb.OpenMode.ForWrite), AcadDb.BlockTableRecord)
      ' Moving the origin to the grid minimum makes DrawView and GenVertexLabel scale Y about
      ' GrdMin.Y.
      BlkDef.Origin = New AcadGe.Point3d(GrdMin.X, GrdMin.Y, 0)

      ' - Vertical lines and labels
      Dim Y1 As Double = BasPt.Y + (GrdMin.Y - BasPt.Y) * VerScl - (_TxtHgt / 2)
      Dim Y2 As Double = BasPt.Y + (GrdMax.Y - BasPt.Y) * VerScl
      ' The loop includes GrdMax.X only when the steps hit it exactly. GrdInt.X must be positive
      ' for the loop to advance.
      For X As Double = GrdMin.X To GrdMax.X Step GrdInt.X

        ' - Create vertical line
        Dim Gm1 As New AcadGe.Point3d(X, Y1, 0)
        Dim Gm2 As New AcadGe.Point3d(X, Y2, 0)
        Dim GrdLnV As New AcadDb.Line(Gm1, Gm2)
        GrdLnV.SetDatabaseDefaults()
        GrdLnV.Layer = _GrdLay
        ' On layer 0, colour 0 (ByBlock) lets the reference colour the grid; on any other layer,
        ' 256 (ByLayer) is used.
        GrdLnV.ColorIndex = CInt(IIf(_GrdLay = "0", 0, 256))
        BlkDef.AppendEntity(GrdLnV)
        UseTrn.AddNewlyCreatedDBObject(GrdLnV, True)

        ' - Create label for X and 1 text height below
        Dim GrdLbV As New AcadDb.MText
        GrdLbV.SetDatabaseDefaults()
        GrdLbV.Attachment = AcadDb.AttachmentPoint.TopCenter
        GrdLbV.TextHeight = _TxtHgt
        ' TopCenter attachment just under the grid bottom places each station label beneath its
        ' line.
        GrdLbV.Location = New AcadGe.Point3d(X, GrdMin.Y - (_TxtHgt * 0.95), 0)
        GrdLbV.Contents = X.ToString("0")
        GrdLbV.Layer = _GrdLay
        GrdLbV.ColorIndex = CInt(IIf(_GrdLay = "0", 0, 256))
        BlkDef.AppendEntity(GrdLbV)
        UseTrn.AddNewlyCreatedDBObject(GrdLbV, True)
      Next

      ' - Create horizontal lines and labels
      Dim X1 As Double = GrdMin.X - (_TxtHgt * 0.5)
      Dim X2 As Double = GrdMax.X
      For Y As Double = GrdMin.Y To GrdMax.Y Step GrdInt.Y

        ' - Generate points for horizontal line and create
        Dim YV As Double = Y
        ' Horizontal lines are stretched like the data; Y = 110 with a base of 100 and VerScl 5
        ' draws at 150.
        If VerScl <> 1 Then
          YV = BasPt.Y + (Y - BasPt.Y) * VerScl
        End If
        Dim Gm1 As New AcadGe.Point3d(X1, YV, 0)
        Dim Gm2 As New AcadGe.Point3d(X2, YV, 0)
        Dim GrdLnH As New AcadDb.Line(Gm1, Gm2)
        GrdLnH.SetDatabaseDefaults()
        GrdLnH.Layer = _GrdLay
        GrdLnH.ColorIndex = CInt(IIf(_GrdLay = "0", 0, 256))
        BlkDef.AppendEntity(GrdLnH)
        UseTrn.AddNewlyCreatedDBObject(GrdLnH, True)

        ' - Add label to left side of grid
        Dim GrdLbH As New AcadDb.MText
        GrdLbH.SetDatabaseDefaults()
        GrdLbH.Attachment = AcadDb.AttachmentPoint.MiddleRight
        GrdLbH.TextHeight = _TxtHgt
        GrdLbH.Location = New AcadGe.Point3d(Gm1.X - (_TxtHgt * 0.5), Gm1.Y, 0)
        ' The label shows the unscaled Y, so the text reads the real elevation even though the
        ' line is stretched.
        GrdLbH.Contents = Y.ToString("0")
        GrdLbH.Layer = _GrdLay
        GrdLbH.ColorIndex = CInt(IIf(_GrdLay = "0", 0, 256))
        BlkDef.AppendEntity(GrdLbH)
        UseTrn.AddNewlyCreatedDBObject(GrdLbH, True)
      Next
    End If
  End Sub
  ''' <summary>
  ''' Prepares the block for a fresh drawing, creating it or clearing its contents. It sets VerScl
  ''' for later Draw calls and writes Comments in the format AddLabels parses.
  ''' </summary>
  Public Sub DrawInit(ByVal BlkNam As String, ByVal UseScl As Double)

    Dim BlkTbl As AcadDb.BlockTable = CType(SupExtDatabase.ActDbs.BlockTableId.GetObject(AcadDb.OpenMode.ForWrite), AcadDb.BlockTable)
    Dim BlkDef As AcadDb.BlockTableRecord = Nothing
    If Not BlkTbl.Has(BlkNam) Then

      ' - Block definition does not yet exist
      SupExtDatabase.BlockAdd(SupExtDatabase.ActDbs, BlkNam)
      ' The record is fetched again by name after BlockAdd so it is opened for write in the
      ' current transaction.
      BlkDef = CType(BlkTbl.Item(BlkNam).GetObject(AcadDb.OpenMode.ForWrite), AcadDb.BlockTableRecord)

    Else

      ' - get existing version
      BlkDef = CType(BlkTbl.Item(BlkNam).GetObject(AcadDb.OpenMode.ForWrite), AcadDb.BlockTableRecord)

      ' - Empty contents
      SupExtBlockRec.EmptyContents(BlkDef, Nothing)
    End If
    VerScl = UseScl
    ' For example, a scale of 2 writes "<datekey>,2.00".
    BlkDef.Comments = GenDateTime.DateTimeKey(Nothing) & "," & Format(UseScl, "0.00")
  End Sub
  ''' <summary>
  ''' Appends one MText to the named block at LabPos without any vertical scaling. LabAtt is taken
  ''' as an AttachmentPoint value, and the caller's top transaction must be open.
  ''' </summary>
  Public Sub DrawLabel(ByVal BlkNam As String, ByVal LabTxt As String, ByVal LabPos As AcadGe.Point3d, ByVal LabHgt As Double, ByVal LabAtt As Integer, Optional ByVal LabRot As Double = 0)
    Dim UseTrn As AcadDb.Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
    Dim BlkDef As AcadDb.BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, BlkNam, AcadDb.OpenMode.ForWrite)
    Dim TxtItm As New AcadDb.MText
    TxtItm.Attachment = LabAtt
    TxtItm.Layer = _TxtLay
    TxtItm.ColorIndex = CInt(IIf(_TxtLay = "0", 0, 256))
    TxtItm.TextHeight = LabHgt
    TxtItm.Location = LabPos
    TxtItm.Rotation = LabRot
    TxtItm.Contents = LabTxt
    BlkDef.AppendEntity(TxtItm)
    UseTrn.AddNewlyCreatedDBObject(TxtItm, True)
  End Sub
  Private _GrdLay As String = "0"
  Private _TxtLay As String = "0"
  Private _TxtHgt As Double = 1.0
  ''' <summary>
  ''' Sets the layers and text height used by the grid and label routines; until called they are
  ''' layer 0 and height 1.
  ''' </summary>
  Public Sub DrawSetParms(ByVal GrdLay As String, ByVal TxtLay As String, ByVal TxtHgt As Double)
    _GrdLay = GrdLay
    _TxtLay = TxtLay
    _TxtHgt = TxtHgt
  End Sub
  ''' <summary>
  ''' Module-wide, so the most recent DrawInit call governs all later grid and view drawing.
  ''' </summary>
  Private VerScl As Double = 1.0
  ''' <summary>
  ''' Draws a polyline from the point list into an existing block, scaling Y about the block origin.
  ''' It records the source handle for later slope labelling, and it needs the caller's top
  ''' transaction to be open.
  ''' </summary>
  Public Sub DrawView(ByVal BlkNam As String, ByVal PntLst As List(Of AcadGe.Point2d), ByVal UseCol As Long, ByVal SrcOid As AcadDb.ObjectId, Optional ByVal UseLtp As String = "Continuous")
    Dim BlkTbl As AcadDb.BlockTable = CType(SupExtDatabase.ActDbs.BlockTableId.GetObject(AcadDb.OpenMode.ForRead), AcadDb.BlockTable)
    If BlkTbl.Has(BlkNam) Then

      ' - Create lines
      Dim UseTrn As AcadDb.Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
      Dim BlkDef As AcadDb.BlockTableRecord = CType(BlkTbl.Item(BlkNam).GetObject(AcadDb.OpenMode.ForWrite), AcadDb.BlockTableRecord)
      Dim BasPnt As AcadGe.Point3d = BlkDef.Origin

      ' - Apply vertical scale
      If VerScl <> 1 Then
        ' Scaled points are written back into the caller's list, so the caller sees the stretched
        ' values afterwards.
        For I As Integer = 0 To PntLst.Count - 1

          ' - Gather original values
          Dim X As Double = PntLst(I).X
          Dim Y As Double = PntLst(I).Y

          ' - Scale if necessary, note will not handle negative scale factors due to beginning
          ' - point placement
          If VerScl <> 1 Then
            ' With an origin Y of 100, a point Y of 104 and VerScl 2, the vertex is drawn at Y =
            ' 108.
            Y = BasPnt.Y + ((Y - BasPnt.Y) * VerScl)
          End If
          PntLst(I) = New AcadGe.Point2d(X, Y)

        Next I
      End If

      ' - Create polyline
      Dim NewPLn As New AcadDb.Polyline(PntLst.Count)
      NewPLn.SetDatabaseDefaults()
      NewPLn.ColorIndex = CInt(UseCol)
      NewPLn.LinetypeId = SupExtDatabase.LtypeAdd(SupExtDatabase.ActDbs, UseLtp)
      For Each NewPnt As AcadGe.Point2d In PntLst
        ' Inserting at NumberOfVertices appends, keeping the list order with straight segments of
        ' zero width.
        NewPLn.AddVertexAt(NewPLn.NumberOfVertices, NewPnt, 0, 0, 0)
      Next

      ' - Append and add
      BlkDef.AppendEntity(NewPLn)
      UseTrn.AddNewlyCreatedDBObject(NewPLn, True)

      ' The handle link is what AddLabels reads through DSMW_HANDREF to find the source 3D
      ' polyline.
      If SrcOid.IsValid Then

        ' - Add Handle in a Register App
        Dim XRegTyp() As Integer = New Integer(1) {}, XRegDat() As Object = New Object(1) {}
        XRegTyp(0) = AcadDb.DxfCode.ExtendedDataRegAppName : XRegDat(0) = "DSMW_HANDREF"
        XRegTyp(1) = AcadDb.DxfCode.ExtendedDataHandle : XRegDat(1) = SrcOid.Handle
        SupExtEntity.XdataSet(NewPLn, XRegTyp, XRegDat)
      End If
    End If
  End Sub
  ''' <summary>
  ''' Computes degrees, percent grade, ratio and lengths for one segment. It fills the slope
  ''' template and appends the MText to the picked block, offset above the segment midpoint.
  ''' </summary>
  Private Sub GenSlopeLabel(ByVal BegPnt As AcadGe.Point3d, ByVal EndPnt As AcadGe.Point3d)

    ' - Get slope information
    Dim SwpVer, SwpHor As Double
    If SrcAct Then

      ' - Sum lengths and determine elevations
      Dim Ind1, Ind2 As Integer
      ' Finds which ProPln vertices match the segment ends within 1e-8; an unmatched end leaves
      ' its index at 0.
      For I As Integer = 0 To ProPln.NumberOfVertices - 1
        If SupExtMath.PntEqual(ProPln.GetPoint3dAt(I), BegPnt, False, 0.00000001) Then Ind1 = I
        If SupExtMath.PntEqual(ProPln.GetPoint3dAt(I), EndPnt, False, 0.00000001) Then Ind2 = I
      Next
      ' When both indices are 0, the horizontal and vertical values stay 0 and every slope value
      ' comes out as 0.
      If Ind1 + Ind2 > 0 Then
        SwpHor = 0
        For I As Integer = Ind1 To Ind2 - 1
          ' The horizontal length is the sum of distances between consecutive source points over
          ' the same index range.
          SwpHor = SwpHor + SupExtMath.Distance(SrcPts.Item(I + 0), SrcPts.Item(I + 1), False)
        Next
        ' The vertical rise is the true Z difference between the matching source points, so no
        ' exaggeration applies.
        SwpVer = SrcPts.Item(Ind2).Z - SrcPts.Item(Ind1).Z
      End If
    Else

      ' - Use X and Y differences between points
      SwpHor = EndPnt.X - BegPnt.X
      SwpVer = EndPnt.Y - BegPnt.Y
      If ExaFac <> 1 Then
        SwpVer /= ExaFac
      End If
    End If

    ' - Calculate slope distance
    Dim SwpDis As Double = Math.Sqrt(Math.Pow(SwpHor, 2) + Math.Pow(SwpVer, 2))

    ' - Determine Angle and Midpoint
    Dim AcpPnt As AcadGe.Point3d = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
    ' The label point is moved a third of the text height along the azimuth plus 90 degrees, off
    ' the line.
    AcpPnt = SupExtMath.PntPolar(AcpPnt, SupExtMath.Azimuth(EndPnt, BegPnt) + 90, UseSiz / 3, Double.MinValue)

    ' - Calculate slope, gradient and ratio
    Dim SwpDeg As Double = Math.Abs(IIf(SwpHor <> 0, GenConvert.Rad2Deg(Math.Atan(SwpVer / SwpHor)), 0))
    Dim SwpGrd As Double = Math.Abs(IIf(SwpHor <> 0, (SwpVer / SwpHor) * 100, 0))
    Dim SwpRat As Double = Math.Abs(IIf(SwpVer <> 0, Math.Abs(SwpHor) / Math.Abs(SwpVer), 0))

    ' - Start transaction and get definition and reference
    Using UseTrn As AcadDb.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      Dim BlkDef As AcadDb.BlockTableRecord = BlkOid.GetObject(AcadDb.OpenMode.ForWrite)
      Dim BlkRef As AcadDb.BlockReference = RefOid.GetObject(AcadDb.OpenMode.ForWrite)

      ' - Define mtext object
      Dim TxtOut As New AcadDb.MText
      TxtOut.SetDatabaseDefaults()

      ' - Location, height, attachment and rotation
      TxtOut.Location = AcpPnt
      TxtOut.TextHeight = UseSiz
      TxtOut.Attachment = AcadDb.AttachmentPoint.BottomCenter
      TxtOut.Rotation = SupExtMath.AngleMath(BegPnt, EndPnt)

      ' - Start with template
      TxtOut.Contents = SlpTpl

      ' - Substitute values for keywords
      For U As Integer = 0 To 8
        TxtOut.Contents = TxtOut.Contents.Replace("[DegSlp," & U.ToString & "]", SwpDeg.ToString("f" & U.ToString))
        TxtOut.Contents = TxtOut.Contents.Replace("[PerGrd," & U.ToString & "]", SwpGrd.ToString("f" & U.ToString))
        TxtOut.Contents = TxtOut.Contents.Replace("[SlpRat," & U.ToString & "]", SwpRat.ToString("f" & U.ToString))
        TxtOut.Contents = TxtOut.Contents.Replace("[SlpDis," & U.ToString & "]", SwpDis.ToString("f" & U.ToString))
        TxtOut.Contents = TxtOut.Contents.Replace("[HorDis," & U.ToString & "]", SwpHor.ToString("f" & U.ToString))
        TxtOut.Contents = TxtOut.Contents.Replace("[VerDis," & U.ToString & "]", SwpVer.ToString("f" & U.ToString))
      Next

      ' - Add to block and finish
      BlkDef.AppendEntity(TxtOut)
      UseTrn.AddNewlyCreatedDBObject(TxtOut, True)
      ' The reference is updated so the new text inside the definition appears on screen.
      SupExtEntity.Update(BlkRef)
      UseTrn.Commit()
    End Using
  End Sub
  ''' <summary>
  ''' Labels one vertex with its station and its elevation with exaggeration removed, placing the
  ''' text just left of the vertex.
  ''' </summary>
  Private Sub GenVertexLabel(ByVal VtxPnt As AcadGe.Point3d)

    ' - Get template - current only supports plane sta and elev
    Dim VtxSta As Double = VtxPnt.X
    ' Exaggeration is removed about the block origin. An origin Y of 100, a vertex Y of 108 and
    ' ExaFac 2 give an elevation of 104. Station is X as drawn.
    Dim VtxElv As Double = BasPnt.Y + (VtxPnt.Y - BasPnt.Y) / ExaFac

    ' - Move vertex point - place label directly in/over section
    Dim VtxLab As AcadGe.Point3d = VtxPnt
    ' Angle 180 shifts the label left by half a text height; TopCenter hangs it below that point.
    VtxLab = SupExtMath.PntPolar(VtxLab, 180, UseSiz * 0.5, Double.MinValue)

    ' - Start transaction and get definition and reference
    Using UseTrn As AcadDb.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

      Dim BlkDef As AcadDb.BlockTableRecord = BlkOid.GetObject(AcadDb.OpenMode.ForWrite)
      Dim BlkRef As AcadDb.BlockReference = RefOid.GetObject(AcadDb.OpenMode.ForWrite)

      ' - Define mtext object
      Dim TxtOut As New AcadDb.MText
      TxtOut.SetDatabaseDefaults()

      ' - Location, height and attachment
      TxtOut.Location = VtxLab
      TxtOut.TextHeight = UseSiz
      TxtOut.Attachment = AcadDb.AttachmentPoint.TopCenter

      ' - Start with template
      TxtOut.Contents = VtxTpl

      ' - Substitute values for keywords
      For U As Integer = 0 To 8
        TxtOut.Contents = TxtOut.Contents.Replace("[PntSta," & U.ToString & "]", VtxSta.ToString("f" & U.ToString))
        TxtOut.Contents = TxtOut.Contents.Replace("[PntElv," & U.ToString & "]", VtxElv.ToString("f" & U.ToString))
      Next

      ' - Add to block and finish
      BlkDef.AppendEntity(TxtOut)
      UseTrn.AddNewlyCreatedDBObject(TxtOut, True)
      SupExtEntity.Update(BlkRef)
      UseTrn.Commit()
    End Using
  End Sub
End Module
