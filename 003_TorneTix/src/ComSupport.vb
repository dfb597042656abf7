' Drawing and input helpers for AutoCAD. DrawMapTile draws one tile: a closed polyline around an
' extents box, a centred MText label scaled to the box width, and an anonymous group holding both.
' It reprojects the box first when the tile's coordinate system differs from the drawing's.
' DrawDataSet builds points and polylines in its own transaction from a DataSet that holds a
' shared coordinate table and one attribute table per layer, reprojects each layer as a batch, and
' zooms to the combined extents. GetDirection and GetSlope prompt for an angle or slope in several
' notations. ImportType and ExportType classify a file by its extension.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Math
Imports System.IO
Imports DotNetSupp
Imports System.Windows.Forms
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Gis.Map
Imports Autodesk.Gis.Map.ObjectData
Imports Autodesk.Gis.Map.Utilities
Imports Autodesk.Aec
Imports Autodesk.Aec.DatabaseServices
Imports Autodesk.Aec.PropertyData.DatabaseServices

Module ComSupport

    '==================================================================================================
    ' Project Boundary Methods
    '==================================================================================================
    Public Function DrawMapTile(ByVal BoxExt As Extents3d, ByVal BoxSys As String, ByVal ConStr As String, Optional ByVal PlnWid As Double = 0.0#) As List(Of ObjectId)

        ' Collects the boundary polyline and the label, which are both grouped and returned to the
        ' caller.
        Dim BndObjIds As New List(Of ObjectId)
        Dim DwgSys As String = Project.DwgCodeGet()
        ' Uses the caller's open transaction instead of starting one, so a transaction must
        ' already be active; with none, CurTrn is Nothing and the AddNewlyCreatedDBObject calls
        ' below fail.
        Dim CurTrn As Transaction = ActDbs.TransactionManager.TopTransaction
        Dim CurMsp As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
        ' The vertex loop reads indexes 0 to 3, so this list must hold at least four corner
        ' points.
        Dim BxPts As List(Of Point3d) = Points2D(BoxExt)

        '---Transform Points if Needed ---
        If (GenStrings.IsValid(DwgSys) And GenStrings.IsValid(BoxSys)) Then
            ' Comparison ignores case and runs only when both system codes are valid. Both the
            ' extents and the corner list are transformed, so the polyline and the label centre
            ' stay in the same system.
            If (Not DwgSys.ToUpper.Equals(BoxSys.ToUpper)) Then
                BoxExt = Project.TransformExtents(BoxSys, DwgSys, BoxExt)
                BxPts = Project.TransformPoints(BoxSys, DwgSys, BxPts)
            End If
        End If

        '---Add Tile Polyline Boundary ---
        Dim BxPln As New Polyline(4)
        BxPln.SetDatabaseDefaults()
        For K As Integer = 0 To 3 Step 1
            ' Each vertex is inserted at index 0, so the finished polyline holds the corners in
            ' reverse list order.
            BxPln.AddVertexAt(0, SupExtPoint3d.To2D(BxPts(K)), 0.0#, 0.0#, 0.0#)
        Next
        ' Elevation sits at the top Z and the negative thickness extrudes down to the bottom Z.
        ' For example, Z from 10 to 25 gives elevation 25 and thickness -15.
        BxPln.Elevation = BoxExt.MaxPoint.Z
        BxPln.Thickness = -(BoxExt.MaxPoint.Z - BoxExt.MinPoint.Z)
        BxPln.ConstantWidth = PlnWid
        BxPln.Closed = True
        CurMsp.AppendEntity(BxPln)
        CurTrn.AddNewlyCreatedDBObject(BxPln, True)
        BndObjIds.Add(BxPln.ObjectId)

        '--Add Annotation ---
        Dim TxtBox As MText = New MText()
        TxtBox.SetDatabaseDefaults()
        ' MiddleCenter attachment puts the middle of the text on Location, the box centre.
        TxtBox.Attachment = AttachmentPoint.MiddleCenter
        TxtBox.Location = SupExtExtents3d.Center(BoxExt)
        ' MText needs "\P" as its paragraph break, so each vbNewLine in the caption becomes one.
        TxtBox.Contents = ConStr.Replace(vbNewLine, "\P")
        CurMsp.AppendEntity(TxtBox)
        CurTrn.AddNewlyCreatedDBObject(TxtBox, True)
        ' ActualWidth is read after the text is in the database. The factor makes the label 75% of
        ' the box width: a box 1000 wide with text 40 wide gives 1000 / 40 * 0.75 = 18.75.
        Dim NewScl As Double = ((BoxExt.MaxPoint.X - BoxExt.MinPoint.X) / TxtBox.ActualWidth) * 0.75
        ' Scaling about Location keeps the label centred while it grows or shrinks.
        TxtBox.TransformBy(Matrix3d.Scaling(NewScl, TxtBox.Location))
        BndObjIds.Add(TxtBox.ObjectId)

        '--- Create a Group ---
        Dim GrpDic As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
        Using Grp As New Group()
            ' The group is keyed by DateTimeKey in the group dictionary and added to the
            ' transaction before members are appended. SetAnonymous then turns it into an unnamed
            ' group.
            GrpDic.SetAt(DateTimeKey(Nothing), Grp)
            CurTrn.AddNewlyCreatedDBObject(Grp, True)
            Grp.Append(SupExtObjectId.ToCollection(BndObjIds))
            Grp.SetAnonymous()
        End Using

        '--- return Object List ---
        Return BndObjIds

    End Function

    ''' <summary>
    ''' Reads "_ALLPTS_" (X, Y, Z rows) and "_ALLPRJ_" (one row per layer with TblNam, EpsCod and
    ''' ShpTyp). Each layer table's _CRDBEG_/_CRDEND_ columns index into the point list. An empty
    ''' LayLst draws every layer. ImpExt attaches attribute columns as extended data, and ZomExt
    ''' zooms to the result.
    ''' </summary>
    Sub DrawDataSet(DatSet As DataSet, LayLst As List(Of String), ImpExt As Boolean, Optional ZomExt As Boolean = True)

        '--- Display Time ---
        Dim CurTim As Date = Now
        EchoString(ActEdt, "DS> Drawing Geometry ... ", False)
        GenSystem.DoEvents()

        '--- Calculate Extensions ---
        Dim TotExt As New Extents3d

        '--- Load All Points first ---
        Dim PtsTab As DataTable = DatSet.Tables("_ALLPTS_")
        Dim PtsLst As New List(Of Point3d)
        ' A dummy origin at index 0 makes coordinate indexes 1-based: _CRDBEG_ = 3 refers to the
        ' third row of "_ALLPTS_".
        PtsLst.Add(New Point3d())
        For Each dr As DataRow In PtsTab.Rows
            Dim nPnt As New Point3d(dr("X"), dr("Y"), dr("Z"))
            PtsLst.Add(nPnt)
        Next

        '--- Loop thru Project Layers ---
        Dim PrjTab As DataTable = DatSet.Tables("_ALLPRJ_")
        Dim CurDwg As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim CurMsp As BlockTableRecord = ModelSpace(CurDwg, OpenMode.ForWrite)
            Dim DwgSys As String = Project.DwgCodeGet
            For Each PrjRow As DataRow In PrjTab.Rows

                '--- Calculate Extensions ---
                Dim LayExt As New Extents3d

                '--- Variables ---
                Dim AlsNam As String = PrjRow("TblNam")
                Dim FeaLay As Boolean = True
                ' An empty filter list keeps FeaLay True for all layers; otherwise only exact,
                ' case-sensitive table names are drawn.
                If (LayLst.Count > 0) Then FeaLay = LayLst.Contains(AlsNam)

                '--- Draw Layer ---
                If (FeaLay) Then

                    '--- Check for Transformation ---
                    Dim EpsCod As String = PrjRow("EpsCod")
                    ' Turns the layer's EPSG code into an alias so it can be compared with the
                    ' drawing's system code below.
                    Dim PrjSys As String = Project.FindAliasFromEpsg(EpsCod)

                    '--- Create Geometry ---
                    Dim PicIds As New List(Of ObjectId)
                    Dim LayId As ObjectId = LayerAdd(CurDwg, AlsNam, -1)
                    Dim LayTab As DataTable = DatSet.Tables(AlsNam)
                    Dim ShpTyp As String = PrjRow("ShpTyp")
                    ' Shape type matching is exact. Any other value draws nothing for that layer,
                    ' though the layer itself was still created by LayerAdd.
                    Select Case ShpTyp
                        Case "Point"
                            For Each dr As DataRow In LayTab.Rows
                                ' A point row uses only its start index; _CRDEND_ is ignored here.
                                Dim IntBeg As Integer = dr("_CRDBEG_")
                                Dim PntLoc As Point3d = PtsLst.Item(IntBeg)
                                Dim PntId As ObjectId = CurMsp.AddPoint(PntLoc)
                                Dim PntObj As DBPoint = PntId.GetObject(OpenMode.ForWrite)
                                PntObj.LayerId = LayId
                                If ImpExt Then
                                    Dim ExtDic As Dictionary(Of String, String) = New Dictionary(Of String, String)
                                    For Each DatCol As DataColumn In LayTab.Columns
                                        ' Columns starting or ending with "_" are internal, such
                                        ' as _CRDBEG_, and never become extended data.
                                        If Not DatCol.ColumnName.StartsWith("_") Then
                                            If Not DatCol.ColumnName.EndsWith("_") Then
                                                ' Null cells are left out of point data, while the
                                                ' polyline branch stores them as empty strings. A
                                                ' point's data can therefore have fewer keys than
                                                ' its table has columns.
                                                If Not IsDBNull(dr(DatCol.ColumnName)) Then
                                                    ExtDic.Add(DatCol.ColumnName, CStr(dr(DatCol.ColumnName)))
                                                End If
                                            End If
                                        End If
                                    Next
                                    ' All attributes go under the application name "DSMW_XDATA".
                                    SupExtEntity.SetExtended(PntObj, ExtDic, "DSMW_XDATA")
                                End If
                                LayExt.AddPoint(PntLoc)
                                PicIds.Add(PntObj.ObjectId)
                            Next

                        Case "Polyline", "Polygon"
                            For Each dr As DataRow In LayTab.Rows
                                Dim rIdx0 As String = dr("_CRDBEG_").ToString
                                Dim rIdx1 As String = dr("_CRDEND_").ToString
                                ' A DBNull index becomes "" and fails IsNumeric, so such rows are
                                ' skipped without drawing anything.
                                If (IsNumeric(rIdx0) AndAlso IsNumeric(rIdx1)) Then
                                    Dim IsClsd As Boolean = False
                                    Dim Pts3D As New List(Of Point3d)
                                    ' The range is inclusive: begin 5 and end 9 give five
                                    ' vertices.
                                    For i As Integer = CInt(rIdx0) To CInt(rIdx1) Step 1
                                        Pts3D.Add(PtsLst.Item(i))
                                    Next
                                    ' Closure is decided from the coordinates, not from ShpTyp, so
                                    ' a "Polyline" whose ends meet is closed and a "Polygon" whose
                                    ' ends don't is left open. The list is passed through Closed
                                    ' with a 1e-8 tolerance first.
                                    If (SupExtPoint3d.IsClosed(Pts3D)) Then
                                        Pts3D = Closed(Pts3D, False, 0.00000001)
                                        IsClsd = True
                                    End If
                                    Dim PolObj As Polyline = AddLwPolyline(CurMsp, Pts3D, Nothing)
                                    PolObj.LayerId = LayId
                                    PolObj.Closed = IsClsd
                                    If ImpExt Then
                                        Dim ExtDic As Dictionary(Of String, String) = New Dictionary(Of String, String)
                                        For Each DatCol As DataColumn In LayTab.Columns
                                            If Not DatCol.ColumnName.StartsWith("_") Then
                                                If Not DatCol.ColumnName.EndsWith("_") Then
                                                    Dim DicKey As String = DatCol.ColumnName
                                                    Dim DicVal As String = ""
                                                    If (Not IsDBNull(dr(DatCol.ColumnName))) Then DicVal = CStr(dr(DatCol.ColumnName))
                                                    ExtDic.Add(DicKey, DicVal)
                                                End If
                                            End If
                                        Next
                                        SupExtEntity.SetExtended(PolObj, ExtDic, "DSMW_XDATA")
                                    End If
                                    ' Extents are taken in source coordinates; they are
                                    ' reprojected together with the layer further down.
                                    LayExt.AddExtents(PolObj.GeometricExtents)
                                    PicIds.Add(PolObj.ObjectId)
                                End If
                            Next
                    End Select

                    '--- Transform ---
                    If (GenStrings.IsValid(DwgSys) AndAlso GenStrings.IsValid(PrjSys)) Then
                        ' Every object of the layer is drawn in the source system first, then
                        ' transformed as one batch. The layer extents are transformed too, so
                        ' TotExt accumulates in drawing coordinates.
                        If (Not PrjSys.ToUpper = DwgSys.ToUpper) Then
                            Using TmpPrj As New ProjectX(PrjSys, DwgSys)
                                TmpPrj.TransformObjects(PicIds)
                                TmpPrj.TransformExtents(LayExt)
                            End Using
                        End If
                    End If

                    '--- Add to Total Extensions ---
                    TotExt.AddExtents(LayExt)

                End If

            Next

            '--- Get Final ---
            If (ZomExt) Then ZoomWindow(ActEdt, TotExt.MinPoint, TotExt.MaxPoint, 0.05F)
            SetStatus(ActEdt, "Committing Transaction")
            GenSystem.DoEvents()
            ' Nothing is kept until this commit. An exception earlier leaves the Using block with
            ' the transaction uncommitted, so it is aborted and no layer survives.
            CurTrn.Commit()
            SetStatus(ActEdt, "")
            GenSystem.DoEvents()
        End Using

        '--- Display Elapsed Time ---
        EchoString(ActEdt, "DS> Drawing Geometry ... " & Now.Subtract(CurTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()

    End Sub


    ''' <summary>
    ''' Returns an angle in radians in the math convention, where North is π/2. Double.NaN comes
    ''' back when the keyword prompt or the follow-up input is cancelled.
    ''' </summary>
    Function GetDirection(ByVal CurEdt As Editor, ByVal PmtStr As String, Optional KeyStr As String = "AngOpt") As Double

        Dim CalVal As Double = Double.NaN
        Dim PrmPtk As PromptKeywordOptions = New PromptKeywordOptions(vbNewLine & "DS> " & PmtStr & ":")
        PrmPtk.Keywords.Add("Azimuth")
        PrmPtk.Keywords.Add("Bearing")
        PrmPtk.Keywords.Add("Insert")
        PrmPtk.Keywords.Add("Line")
        PrmPtk.Keywords.Add("North")
        PrmPtk.Keywords.Add("Points")
        ' The last keyword used under KeyStr is read back from the registry as the default,
        ' falling back to "Insert".
        PrmPtk.Keywords.Default = RegGetValue("C3DTools", "AppGenSet", KeyStr, "Insert")
        Dim PosPtk As PromptResult = ActEdt.GetKeywords(PrmPtk)
        ' Pressing Enter on the default or typing a keyword is accepted; any other status skips
        ' the whole block, including the registry save.
        If PosPtk.Status = PromptStatus.OK Or PosPtk.Status = PromptStatus.Keyword Then
            Select Case PosPtk.StringResult

                '--- Set Azimuth ---
                Case "Azimuth"
                    Dim PrmStr As PromptStringOptions = New PromptStringOptions(vbNewLine & "DS> Azimuth (DDD.MMSS):")
                    Dim PosStr As PromptResult = ActEdt.GetString(PrmStr)
                    If PosStr.Status = PromptStatus.OK Then
                        ' The prompt asks for DDD.MMSS, so 45.3000 means 45°30'00", which is
                        ' converted to decimal degrees and then to a math angle.
                        Dim dAzi As Double = Dms2DD(PosStr.StringResult)
                        CalVal = Azimuth2Math(dAzi)
                    End If

                '--- Set Bearing ---
                Case "Bearing"
                    Dim PrmStr As PromptStringOptions = New PromptStringOptions(vbNewLine & "DS> Bearing (QDD.MMSS):")
                    Dim PosStr As PromptResult = ActEdt.GetString(PrmStr)
                    If PosStr.Status = PromptStatus.OK Then
                        ' A quadrant bearing is first turned into an azimuth, then into a math
                        ' angle like the Azimuth case.
                        Dim dBrg As Double = BrgQua2Az(PosStr.StringResult)
                        CalVal = Azimuth2Math(dBrg)
                    End If

                '--- Set From Insert ---
                Case "Insert"
                    Dim PrmEnt As PromptEntityOptions
                    PrmEnt = New PromptEntityOptions(vbNewLine & "DS> Pick North Arrow:")
                    PrmEnt.SetRejectMessage("Selection Error !!!")
                    PrmEnt.AddAllowedClass(GetType(BlockReference), True)
                    PrmEnt.AllowNone = False
                    Dim PosEnt As PromptEntityResult = ActEdt.GetEntity(PrmEnt)
                    If (PosEnt.Status = PromptStatus.OK) Then
                        Using CurTrn As Transaction = ActDbs().TransactionManager.StartTransaction
                            Dim BlkRef As BlockReference = PosEnt.ObjectId.GetObject(OpenMode.ForRead)
                            ' The block's rotation is taken directly as the direction. The
                            ' transaction only reads, so committing changes nothing.
                            CalVal = BlkRef.Rotation
                            CurTrn.Commit()
                        End Using
                    End If

                '--- Set From Line ---
                Case "Line"
                    Dim PrmEnt As PromptEntityOptions
                    PrmEnt = New PromptEntityOptions(vbLf & "DS> Select Linear Segment:")
                    PrmEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
                    Dim PosEnt As PromptEntityResult = ActEdt.GetEntity(PrmEnt)
                    If (PosEnt.Status = PromptStatus.OK) Then
                        ' The pick is snapped to the nearest point on the entity, then to the
                        ' midpoint and an endpoint from there. The angle runs from the midpoint
                        ' toward that endpoint, so its sense depends on where the segment was
                        ' picked.
                        Dim CurPnt As Point3d = GetOsnap(ActEdt, PosEnt.PickedPoint, "_nea", True)
                        Dim BegPnt As Point3d = GetOsnap(ActEdt, CurPnt, "_mid", True)
                        Dim EndPnt As Point3d = GetOsnap(ActEdt, CurPnt, "_end", True)
                        CalVal = AngleMath(BegPnt, EndPnt)
                    End If

                '--- North Direction ---
                Case "North"
                    CalVal = DivideBy(PI, 2.0#)

                '--- Set From Points ---
                Case "Points"
                    Using CurTrn As Transaction = ActDbs().TransactionManager.StartTransaction
                        Dim BegPnt As Points.PickPoint = Points.SelectPoint("DS> First Point:", New Point3d)
                        If BegPnt.ValPik Then
                            ' The second prompt is based on the first point, so the user sees a
                            ' rubber band from it.
                            Dim EndPnt As Points.PickPoint = Points.SelectPoint("DS> Second Point:", BegPnt.PntLoc)
                            If EndPnt.ValPik Then CalVal = AngleMath(BegPnt.PntLoc, EndPnt.PntLoc)
                        End If
                        CurTrn.Commit()
                    End Using

            End Select

            '--- Save Default ---
            RegPutValue("C3DTools", "AppGenSet", KeyStr, PosPtk.StringResult)
            EchoString(ActEdt, String.Format("DS> Direction [{0}r], AZI:[{1}], BRG:[{2}]", CalVal.ToString("N6"), FmtDmsAng(Math2Azimuth(CalVal), 0), FmtBearing(Math2Azimuth(CalVal), 0, 0)), True)

        End If

        '--- retun Value ---
        Return CalVal

    End Function

    ''' <summary>
    ''' SlpVal is in percent and serves as both the default and the result. On cancel the function
    ''' returns False and SlpVal keeps its old value.
    ''' </summary>
    Function GetSlope(ByVal CurEdt As Editor, ByVal PmtStr As String, ByRef SlpVal As Double) As Boolean

        Dim Success As Boolean = False

        '--- Calculate Strings ---
        Dim CalSlp As String = ""
        ' With SlpVal = 50 the prompt shows about 26.565°, 50% and 2:1, since atan(0.5) ≈ 26.565°
        ' and 1 / 50 * 100 = 2.
        CalSlp &= DotNetSupp.GenDouble.ToDegrees(Atan(DivideBy(SlpVal, 100.0#))).ToString & "°, "
        CalSlp &= SlpVal.ToString & "%, "
        CalSlp &= MultiplyBy(DivideBy(1.0, SlpVal), 100.0#).ToString & ":1"

        '--- Get New Slope ---
        Dim PrmStr As New PromptStringOptions(vbNewLine & "DS> " & PmtStr & " (" & CalSlp & "):")
        PrmStr.DefaultValue = SlpVal.ToString
        PrmStr.UseDefaultValue = True
        Dim PosStr As PromptResult = ActEdt.GetString(PrmStr)
        If PosStr.Status = PromptStatus.OK Then

            '--- Get Input Slope ---
            If (PosStr.StringResult.Contains("°")) Then
                ' A value ending in "°" is an angle: 30° gives tan(30°) * 100 ≈ 57.735%.
                SlpVal = (Tan(GenMath.Deg2Rad(GenStrings.ToDouble(PosStr.StringResult.Replace("°", "")))) * 100)
            ElseIf (PosStr.StringResult.Contains(":")) Then
                Dim TmpArr As New List(Of String)(PosStr.StringResult.Split(":"c))
                ' "H:V" input divides the second number by the first, matching the prompt's
                ' format: "2:1" gives 1 / 2 * 100 = 50%.
                SlpVal = GenStrings.ToDouble(TmpArr(1)) / GenStrings.ToDouble(TmpArr(0)) * 100.0#
            ElseIf (PosStr.StringResult.Contains("%")) Then
                SlpVal = GenStrings.ToDouble(PosStr.StringResult.Replace("%", ""))
            Else
                ' A bare number is taken as percent, the same as an explicit "%".
                SlpVal = GenStrings.ToDouble(PosStr.StringResult)
            End If
            Success = True

        End If

        '--- Return Value ---
        Return Success

    End Function

    '==================================================================================================
    ' C3D Methods
    '==================================================================================================
    Function ImportType(ByVal FilNam As String) As String

        '--- Initialize ---
        Dim ImpTyp As String = ""

        '--- Check Extension ---
        Dim Extension As String = Path.GetExtension(FilNam).ToUpper
        ' Filters are checked in the order cloud, grid, TIN, so the first family listing the
        ' extension wins. An unmatched extension returns "".
        If (GenSystem.ExtContains(CloudSupport.CldImportFilters, Path.GetExtension(FilNam))) Then

            '--- Set Import Type ---
            ImpTyp = "CLD"

        ElseIf (GenSystem.ExtContains(GridSupport.GrdImportFilters, Path.GetExtension(FilNam))) Then

            '--- Set Import Type ---
            ImpTyp = "GRD"

        ElseIf (GenSystem.ExtContains(TinSupport.TinImportFilters, Path.GetExtension(FilNam))) Then

            '--- Set Import Type ---
            ImpTyp = "TIN"

        End If

        '--- Return Value ---
        Return ImpTyp

    End Function


    ''' <summary>
    ''' Mirrors ImportType but checks the export filter lists, again in the order cloud, grid, TIN,
    ''' returning "" when none matches.
    ''' </summary>
    Function ExportType(ByVal FilNam As String) As String

        '--- Initialize ---
        Dim ExpTyp As String = ""

        '--- Check Extension ---
        Dim Extension As String = Path.GetExtension(FilNam).ToUpper
        If (GenSystem.ExtContains(CloudSupport.CldExportFilters, Path.GetExtension(FilNam))) Then

            '--- Set Export Type ---
            ExpTyp = "CLD"

        ElseIf (GenSystem.ExtContains(GridSupport.GrdExportFilters, Path.GetExtension(FilNam))) Then

            '--- Set Export Type ---
            ExpTyp = "GRD"

        ElseIf (GenSystem.ExtContains(TinSupport.TinExportFilters, Path.GetExtension(FilNam))) Then

            '--- Set Export Type ---
            ExpTyp = "TIN"

        End If

        '--- Return Value ---
        Return ExpTyp

    End Function
    '==================================================================================================

End Module
