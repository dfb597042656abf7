' Imports shapefiles that are ticked in the import grid into the active drawing as Civil 3D or
' AutoCAD entities, then closes the form. For each ticked file it sets up an entity data
' definition from the checked field rows, reads every record, and builds one or more entities from
' the record's geometry according to the chosen drawing type. Each new entity gets a layer and the
' record's attribute values, with field names translated through the same dictionary that renamed
' the data fields. One outer transaction covers the whole run, and its ids are optionally gathered
' into one group per file before it commits.
Imports DotNetSupp

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices

Partial Public Class MapShapeMan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole import synchronously on the UI thread and calls DoEvents between steps, so
    ''' the grid and the command line refresh while records are read.
    ''' </summary>
    Private Sub ImpPrc_Click(sender As System.Object, e As System.EventArgs) Handles ImpPrc.Click

        Dim StrMsg As String = ""
        Dim ExcTim As Date = Now
        ' Point numbers already given during this run, shared across all files, so a number met a
        ' second time in any file is not reused.
        Dim NumLst As New List(Of Integer)
        ' One entry per imported file, keyed by file name and shape code, holding every entity id
        ' that file produced; it is read only when grouping is on.
        Dim GrpDic As New Dictionary(Of String, List(Of ObjectId))
        ' Maps shapefile field names to the names used in the drawing's data; it is applied both
        ' to the field definitions and to each record's keys.
        Dim PrpDic As Dictionary(Of String, String) = TranslateDict()

        ' The layer current at start, used for every entity whose property mapping has no Layer
        ' entry.
        Dim PreLyr As String = CStr(Core.Application.GetSystemVariable("CLAYER"))
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Folder ... ", False)
        Call DotNetSupp.GenSystem.DoEvents()

        ' Everything appended through ActLck only persists at the Commit near the end; if an
        ' exception leaves this block first, disposing the uncommitted transaction discards those
        ' entities.
        Using ActLck As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim BloTab As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For I As Integer = 0 To ImpGrd.RowCount - 1
                If ImpGrd.Item(ChkCol.Index, I).Value = True Then

                    ' The row's Tag carries the path handed to ShapeFile.Open, while the file name
                    ' column names the data table, the data definition and the group.
                    Dim FolPat As String = ImpGrd.Rows(I).Tag
                    Dim FilNam As String = ImpGrd.Item(FilCol.Index, I).Value
                    Dim EntTyp As String = ImpGrd.Item(DrwCol.Index, I).Value
                    Dim StrPrp As String = ImpGrd.Item(PrpCol.Index, I).Value

                    ' Property mapping for this file; values may contain "[Field]" tokens that are
                    ' filled from each record.
                    Dim PrpLst As Dictionary(Of String, String) = ImportPropToDict(StrPrp)
                    ' EntDat identifies the data definition for this file; the fields added below
                    ' and the values attached per entity later both go through it.
                    Dim EntDat As String = EntityData.SetDataInit(FilNam, PropCodes(EntTyp))
                    Dim DatTab As DataTable = ImpDat.Tables(FilNam)
                    For Each CurRow As DataRow In DatTab.Rows
                        ' Column 0 is the include flag, column 1 the field name and column 2 the
                        ' one-letter type code of the field.
                        If CurRow(0) = True Then
                            Dim FldNam As String = CurRow(1)
                            If PrpDic.ContainsKey(FldNam) Then
                                FldNam = PrpDic(FldNam)
                            End If

                            Dim CurTyp As String = ""
                            ' F, N and C codes become Double, Integer and String field types.
                            Select Case CurRow(2)
                                Case "F"
                                    CurTyp = "Double"
                                Case "N"
                                    CurTyp = "Integer"
                                Case "C"
                                    CurTyp = "String"
                            End Select

                            Dim FldMat As String = "Added " & Now.ToString
                            Call EntityData.FieldAdd(EntDat, FldNam, CurTyp, FldMat, Nothing)
                        End If
                    Next

                    ' Collects the ids of every entity made from this file, across all its
                    ' records, for the group built later.
                    Dim EntLst As New List(Of ObjectId)

                    Using ShpFil As New ShapeFile
                        ShpFil.EchoCmds = False
                        ShpFil.Open(FolPat)

                        ' Records are addressed by a zero-based index that is passed to ReadData,
                        ' ReadPoint and ReadPoints alike.
                        Dim TotCnt As Integer = CInt(ShpFil.Count)
                        For CurInd As Integer = 0 To TotCnt - 1
                            Dim CurEntLst As New List(Of ObjectId)

                            ' Scrolls to and selects the file's row on every record, so the user
                            ' sees which file is being read.
                            ImpGrd.FirstDisplayedScrollingRowIndex = I
                            ImpGrd.CurrentCell = ImpGrd.Rows(I).Cells(0)
                            Call DotNetSupp.GenSystem.DoEvents()

                            Dim ShpDic As Dictionary(Of String, String) = ShpFil.ReadData(CurInd)

                            Select Case ShpFil.FileCode
                                ' In the shapefile format these are the Point, PointZ and PointM
                                ' shape types; each record gives one location.
                                Case 1, 11, 21 'Points
                                    Dim CurPnt As Point3d = ShpFil.ReadPoint(CurInd)
                                    Select Case EntTyp
                                        Case "CogoPoint"
                                            Dim SurPnt As New SurveyPoint
                                            ' The point keeps "<Auto>" numbering unless a mapped
                                            ' Number field supplies a value not yet used in this
                                            ' run.
                                            SurPnt.Point = "<Auto>"
                                            SurPnt.Location = ShpFil.ReadPoint(CurInd)
                                            If PrpLst.ContainsKey("Number") Then
                                                ' The mapping's Number entry names one field in
                                                ' brackets; the brackets are stripped to get the
                                                ' key, e.g. "[PNT_ID]" becomes PNT_ID.
                                                Dim FldNam As String = PrpLst.Item("Number").Replace("[", "").Replace("]", "")
                                                If ShpDic.ContainsKey(FldNam) Then
                                                    Dim CurVal As String = FieldParse(FldNam, ShpDic)
                                                    Dim CurNum As Integer = ShpDic(FldNam)
                                                    ' If two records carry number 12, only the first
                                                    ' gets 12; the second keeps "<Auto>" so no duplicate
                                                    ' number is requested.
                                                    If Not NumLst.Contains(CurNum) Then
                                                        SurPnt.Point = CurNum
                                                        Call NumLst.Add(CurNum)
                                                    End If
                                                End If
                                            End If
                                            If PrpLst.ContainsKey("Description") Then
                                                ' "[Field]" tokens in the mapping are replaced by the
                                                ' record's values, as for feature lines and parcels.
                                                SurPnt.RawDescription = FieldParse(PrpLst.Item("Description"), ShpDic)
                                            End If
                                            Dim PntCol As New List(Of SurveyPoint)({SurPnt})
                                            ' Points.Add takes the point list and the file name
                                            ' and returns the ids of the created points, which all
                                            ' receive the layer and data below.
                                            Call CurEntLst.AddRange(Points.Add(PntCol, False, FilNam))
                                        Case "Point"
                                            Dim DbPnt As New DBPoint
                                            Call DbPnt.SetDatabaseDefaults()
                                            DbPnt.Position = CurPnt
                                            Call BloTab.AppendEntity(DbPnt)
                                            Call ActLck.AddNewlyCreatedDBObject(DbPnt, True)
                                            Call CurEntLst.Add(DbPnt.ObjectId)
                                    End Select
                                ' These are the shapefile PolyLine and Polygon types in plain, Z
                                ' and M form; each record may hold several parts, and every part
                                ' becomes its own entity.
                                Case 3, 5, 13, 15, 23, 25 'Multipolyline
                                    Dim MtpLst As List(Of List(Of Point3d)) = ShpFil.ReadPoints(CurInd)
                                    For Each PntLst As List(Of Point3d) In MtpLst
                                        Dim CloFlg As Boolean = False
                                        ' A part whose last point equals its first is treated as
                                        ' closed: for A, B, C, A the repeated A is dropped,
                                        ' leaving three vertices with CloFlg True, so entities
                                        ' that take a closed flag close themselves without a
                                        ' doubled vertex.
                                        If PntLst(PntLst.Count - 1).Equals(PntLst(0)) Then
                                            Call PntLst.RemoveAt(PntLst.Count - 1)
                                            CloFlg = True
                                        End If
                                        Select Case EntTyp
                                            Case "Alignment"
                                                ' Alignments get a date-time key as name rather than
                                                ' a record field.
                                                Dim AliNam As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
                                                Dim VerLst As New List(Of Vertex3d)
                                                For Each CurPnt As Point3d In PntLst
                                                    Call VerLst.Add(New Vertex3d(CurPnt))
                                                Next
                                                Dim AliInf As Alignments.AlignInfo = Alignments.CreateFromPoly(VerLst, AliNam, 0.0, Nothing)
                                                ' -LANDXMLIN has already put the alignment in the drawing.
                                                Dim AliEnt As Entity = AliInf.HorOid.GetObject(OpenMode.ForWrite)
                                                Call CurEntLst.Add(AliEnt.ObjectId)
                                            Case "FeatureLine"
                                                Dim PolOid As New ObjectId
                                                ' The polyline is built and committed in its own
                                                ' nested transaction before CivFeature.FeatureAdd is
                                                ' handed its id.
                                                Using ActLck1 As Transaction = ActDbs.TransactionManager.StartTransaction()
                                                    Using NewPly As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), CloFlg)
                                                        Call NewPly.SetDatabaseDefaults()
                                                        Call BloTab.AppendEntity(NewPly)
                                                        Call ActLck1.AddNewlyCreatedDBObject(NewPly, True)
                                                        PolOid = NewPly.ObjectId
                                                    End Using
                                                    Call ActLck1.Commit()
                                                End Using

                                                Dim FtrOid As ObjectId = CivFeature.FeatureAdd(PolOid, "Common", "Standard", Nothing)
                                                Dim FtrLin As Autodesk.Civil.DatabaseServices.FeatureLine = FtrOid.GetObject(OpenMode.ForWrite)
                                                ' Name and Description follow the mapping, with
                                                ' record tokens filled by FieldParse.
                                                If PrpLst.ContainsKey("Name") Then FtrLin.Name = FieldParse(PrpLst("Name"), ShpDic)
                                                If PrpLst.ContainsKey("Description") Then FtrLin.Description = FieldParse(PrpLst("Description"), ShpDic)

                                                Call CurEntLst.Add(FtrLin.ObjectId)

                                            Case "MultiLine"
                                                Dim MpoEnt As New Mline
                                                Call MpoEnt.SetDatabaseDefaults(ActDbs)
                                                ' The multiline uses the drawing's current multiline
                                                ' style and the CMLSCALE scale, so it matches
                                                ' multilines drawn by hand.
                                                MpoEnt.Style = ActDbs.CmlstyleID
                                                MpoEnt.Scale = CDbl(Core.Application.GetSystemVariable("CMLSCALE"))
                                                MpoEnt.Normal = Vector3d.ZAxis
                                                For Z = 0 To PntLst.Count - 1
                                                    Call MpoEnt.AppendSegment(PntLst(Z))
                                                Next
                                                MpoEnt.IsClosed = CloFlg
                                                Call BloTab.AppendEntity(MpoEnt)
                                                Call ActLck.AddNewlyCreatedDBObject(MpoEnt, True)
                                                Call CurEntLst.Add(MpoEnt.ObjectId)
                                            ' Parcels are made from a 2D polyline that is always
                                            ' closed, whatever CloFlg says, and
                                            ' Parcels.AddPolyline turns it into a parcel whose id
                                            ' is kept in place of the polyline's.
                                            Case "Parcel"
                                                Dim PolEnt As New Polyline
                                                Call PolEnt.SetDatabaseDefaults()
                                                For X = 0 To PntLst.Count - 1
                                                    Call PolEnt.AddVertexAt(X, SupExtPoint3d.To2D(PntLst(X)), 0, 0, 0)
                                                Next
                                                PolEnt.Closed = True
                                                Call BloTab.AppendEntity(PolEnt)
                                                Call ActLck.AddNewlyCreatedDBObject(PolEnt, True)
                                                ' Without a Name mapping, the parcel is named by a
                                                ' date-time key and has an empty description.
                                                Dim ParNam As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
                                                Dim ParDsc As String = ""
                                                If PrpLst.ContainsKey("Name") Then
                                                    ParNam = FieldParse(PrpLst("Name"), ShpDic)
                                                End If
                                                If PrpLst.ContainsKey("Description") Then
                                                    ParDsc = FieldParse(PrpLst("Description"), ShpDic)
                                                End If
                                                Dim ParOid As ObjectId = Parcels.AddPolyline(ParNam, PolEnt.ObjectId, ParDsc)
                                                Call CurEntLst.Add(ParOid)
                                            Case "Polyline2d"
                                                Dim InxPnt As Integer = 0
                                                Dim PolEnt As New Polyline
                                                Call PolEnt.SetDatabaseDefaults()
                                                For Each CurPnt As Point3d In PntLst
                                                    Call PolEnt.AddVertexAt(InxPnt, SupExtPoint3d.To2D(CurPnt), 0, 0, 0)
                                                    InxPnt += 1
                                                Next
                                                If PrpLst.ContainsKey("Elevation") Then PolEnt.Elevation = GenStrings.ToDouble(FieldParse(PrpLst("Elevation"), ShpDic))
                                                If PrpLst.ContainsKey("Width") Then PolEnt.ConstantWidth = GenStrings.ToDouble(FieldParse(PrpLst("Width"), ShpDic))
                                                PolEnt.Closed = CloFlg
                                                Call BloTab.AppendEntity(PolEnt)
                                                Call ActLck.AddNewlyCreatedDBObject(PolEnt, True)
                                                Call CurEntLst.Add(PolEnt.ObjectId)
                                            Case "Polyline3d"
                                                Dim PolEnt As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), CloFlg)
                                                Call PolEnt.SetDatabaseDefaults()
                                                Call BloTab.AppendEntity(PolEnt)
                                                Call ActLck.AddNewlyCreatedDBObject(PolEnt, True)
                                                Call CurEntLst.Add(PolEnt.ObjectId)
                                            Case "Spline"
                                                ' Both end tangents use the vector (0.5, 0.5, 0),
                                                ' and the spline is fitted through the points at
                                                ' degree 4 with zero fit tolerance.
                                                Dim CurVec As Vector3d = New Point3d(0.5, 0.5, 0.0).GetAsVector()
                                                Dim SplEnt As New Spline(SupExtPntCollection.ToCollection(PntLst), CurVec, CurVec, 4, 0.0)
                                                Call SplEnt.SetDatabaseDefaults()
                                                Call BloTab.AppendEntity(SplEnt)
                                                Call ActLck.AddNewlyCreatedDBObject(SplEnt, True)
                                                Call CurEntLst.Add(SplEnt.ObjectId)
                                        End Select
                                    Next
                                ' These shape codes build no entities, so CurEntLst stays empty
                                ' and the record is not processed further.
                                Case 2 'PolyLine
                                Case 4 'Polyline M
                                Case 12 'Arc
                                Case 14 'Arc M
                                Case 22 'Multipoint
                                Case 24 'MultiPoint M
                            End Select

                            ' Layer, colour and data are applied only when the record produced at
                            ' least one entity.
                            If CurEntLst.Count > 0 Then
                                ' The record as read: every part of it takes its layer and data
                                ' from these field names, however often ShpDic is renamed below.
                                Dim RecDic As New Dictionary(Of String, String)(ShpDic)
                                For Each CurOid As ObjectId In CurEntLst
                                    Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForWrite)
                                    ' Colour index 256 is ByLayer, so the colour follows the layer
                                    ' chosen next.
                                    CurEnt.ColorIndex = 256
                                    Dim LayNam As String = PreLyr
                                    If PrpLst.ContainsKey("Layer") Then
                                        LayNam = PrpLst("Layer")
                                        ' Each bracketed field name in the layer template is
                                        ' replaced by that record's value, e.g. "Road-[TYPE]" with
                                        ' TYPE = Main gives layer "Road-Main"; tokens without a
                                        ' matching field stay as they are.
                                        If LayNam.Contains("[") AndAlso LayNam.Contains("]") Then
                                            For Each CurKvp As KeyValuePair(Of String, String) In RecDic
                                                LayNam = LayNam.Replace("[" & CurKvp.Key & "]", CurKvp.Value)
                                            Next
                                        End If
                                    End If
                                    ' SupExtDatabase.LayerAdd is handed the resolved name and
                                    ' returns the layer id assigned to the entity.
                                    CurEnt.LayerId = SupExtDatabase.LayerAdd(ActDbs, LayNam, -1)
                                    ' This runs for each entity of the record, each time from the
                                    ' record as read, so every part gets the same translated keys.
                                    If PrpDic.Count > 0 Then
                                        ' Builds the record with its keys translated through
                                        ' PrpDic, so the names match the fields defined on EntDat
                                        ' earlier; values are unchanged.
                                        Dim DicAdd As New Dictionary(Of String, String)
                                        For Each CurKvp As KeyValuePair(Of String, String) In RecDic
                                            Dim FldNam As String = CurKvp.Key
                                            Dim FldVal As String = CurKvp.Value
                                            If PrpDic.ContainsKey(FldNam) Then FldNam = PrpDic(FldNam)
                                            Call DicAdd.Add(FldNam, FldVal)
                                        Next
                                        ' ShpDic is refilled in place with the translated keys.
                                        Call ShpDic.Clear()
                                        For Each CurKvp As KeyValuePair(Of String, String) In DicAdd
                                            Call ShpDic.Add(CurKvp.Key, CurKvp.Value)
                                        Next
                                    End If
                                    ' ShpDic holds translated keys here whenever PrpDic has any
                                    ' entries, and the raw field names otherwise.
                                    Call EntityData.SetDataDict(CurOid, EntDat, ShpDic)
                                    Call ImportHyperCheck(CurEnt, ShpDic)
                                Next
                                ' The record's ids join the file-wide list only after each one has
                                ' its layer and data.
                                Call EntLst.AddRange(CurEntLst.ToArray)
                            End If
                        Next


                        ' The key pairs the file name with its two-digit shape code, e.g. file
                        ' Lots with code 5 gives "Lots (05)"; Dictionary.Add throws if the same
                        ' key appears twice.
                        Dim FilTyp As String = "(" & ShpFil.FileCode.ToString("00") & ")"
                        Call GrpDic.Add(FilNam & " " & FilTyp, EntLst)
                    End Using
                End If
            Next
            ' Clears the grid's row selection that followed the import.
            ImpGrd.CurrentCell = Nothing
            Call DotNetSupp.GenSystem.DoEvents()

            ' With grouping on, each file's entities go into a group named by its GrpDic key,
            ' created inside the same transaction.
            If ImpGrp.Checked Then
                For Each CurKvp As KeyValuePair(Of String, List(Of ObjectId)) In GrpDic
                    Dim GrpDsc As String = "AlreMex Shapefile Manager Group"
                    Dim EntGrp As Group = SupExtGroup.GroupAdd(CurKvp.Key, GrpDsc)
                    Call AddObjectIds(EntGrp, CurKvp.Value)
                Next
                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Handle Information Stored in Drawing.", True)
            End If
            ' Commit makes every entity, layer, data record and group from this run permanent
            ' together.
            Call ActLck.Commit()
        End Using

        ' Reports elapsed time, e.g. 3.25 seconds prints as "3.2500 Seconds".
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Folder ... " & Now.Subtract(ExcTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        Call DotNetSupp.GenSystem.DoEvents()
        ' Shows StrMsg in a message box when it holds text; otherwise the form closes.
        If DotNetSupp.GenStrings.IsValid(StrMsg) Then
            MsgBox(StrMsg, MsgBoxStyle.Exclamation, Text)
        Else
            Call Close()
        End If

    End Sub

End Class
