' Reads quantities for Civil 3D parcels and catchments and stores them as entity data on those
' objects. At load the form fills name lists of sites, parcels, catchments, TIN and volume
' surfaces, blocks and existing tables, plus a grid whose rows each hold a checked flag, a
' property code, an object name and a target field. The grid is saved to and loaded from a
' comma-separated .fpp file, and is loaded automatically when one sits beside the drawing with the
' drawing's name. On Accept, each selected entity's boundary becomes a temporary closed polyline;
' it is used to count enclosed block inserts, or to clip a surface and read its figures into a
' string dictionary. That transaction is aborted, the touched surfaces are rebuilt, and a third
' transaction writes the values into the named table, adding any missing fields first.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp

Public Class FigAcquireProps

    ''' <summary>
    ''' Stays True until MainForm_Load has filled the lists, so SitLst_SelectedIndexChanged ignores
    ''' selection changes made while loading.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Accept_Click declares a local DatDic of strings that hides this field inside that method.
    ''' </summary>
    Private DatDic As New Dictionary(Of String, Double)
    ''' <summary>
    ''' Name-to-id maps that back the list boxes. Accept_Click turns selected names back into ids
    ''' through ParDic and CatDic, and turns grid object names into ids through BlkDic and SurDic.
    ''' </summary>
    Private BlkDic As New Dictionary(Of String, ObjectId)
    Private CatDic As New Dictionary(Of String, ObjectId)
    Private ParDic As New Dictionary(Of String, ObjectId)
    Private SitDic As New Dictionary(Of String, ObjectId)
    Private SurDic As New Dictionary(Of String, ObjectId)
    ''' <summary>
    ''' Values are always ObjectId.Null; only the keys are used, to test whether a table name
    ''' already exists.
    ''' </summary>
    Private TblDic As New Dictionary(Of String, ObjectId)
    ''' <summary>
    ''' Topic key handed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "ParPusPrp"

    ''' <summary>
    ''' Needs a table name and at least one grid row; the checked flags are tested later, so a grid
    ''' of unchecked rows passes these checks but writes nothing.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' Check for Valid Table Name
        If GenStrings.IsValid(TblLst.Text) = False Then
            MsgBox("No Table Name Designated !!!")
            Return
        End If
        If PrmGrd.RowCount <= 0 Then
            MsgBox("No Output Options Checked !!!")
            Return
        End If

        ' Create List of Selected Entities
        Dim EntIds As New List(Of ObjectId)
        ' Parcels are added before catchments. Each selected name must be a key of ParDic or
        ' CatDic.
        For Each ParNam As String In ParLst.SelectedItems
            EntIds.Add(ParDic(ParNam))
        Next
        For Each CatNam As String In CatLst.SelectedItems
            EntIds.Add(CatDic(CatNam))
        Next
        ' With nothing selected the method returns before any transaction, leaving the form open.
        If EntIds.Count <= 0 Then Return

        ' Get Geometry and other Data from Entities
        Dim DatDic As New Dictionary(Of String, String)
        Using EntTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Model space is opened for write so the temporary polyline can be appended to it; it
            ' is also scanned for block references.
            Dim EntBlk As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            For Each EntId As ObjectId In EntIds
                Dim EntNam As String = ""
                Dim Pnts As New List(Of Vertex3d)
                ' Every value for one entity shares this prefix. Each grid row adds its object name,
                ' so an entity whose id string is X gives keys such as "X-<object>-BlkInsCnt".
                Dim Idx As String = SupExtObjectId.AsString(EntId) & "-"
                ' Dispatch is by DXF class name; any other class yields no points and is skipped
                ' by the Pnts.Count test.
                Select Case EntId.ObjectClass.DxfName
                    Case "AECC_CATCHMENT"
                        Dim CatAbc As Catchment = EntId.GetObject(OpenMode.ForRead)
                        ' Catchment boundary points carry no bulge, so that outline is
                        ' straight-segmented.
                        For Each ptn As Point3d In CivCommon.BoundaryPolyline3D(CatAbc)
                            Pnts.Add(New Vertex3d(ptn))
                        Next
                        EntNam = CatAbc.Name
                    Case "AECC_PARCEL"
                        Dim EnhPly As Polyline = Nothing
                        Dim ParAbc As Parcel = EntId.GetObject(OpenMode.ForRead)
                        ' A 2D polyline base curve is used as is and a 3D one is converted; either
                        ' way the bulges are copied so arc segments keep their shape.
                        Using PriCur As Curve = ParAbc.BaseCurve
                            If TypeOf PriCur Is Polyline Then
                                EnhPly = PriCur
                            ElseIf TypeOf PriCur Is Polyline3d Then
                                Dim EnhPol3d As Polyline3d = PriCur
                                EnhPly = SupExtPolyline.ToPolyline(EnhPol3d)
                            End If
                            For Kin As Integer = 0 To EnhPly.NumberOfVertices - 1
                                Pnts.Add(New Vertex3d(EnhPly.GetPoint3dAt(Kin), EnhPly.GetBulgeAt(Kin)))
                            Next
                            EnhPly.Dispose()
                            EnhPly = Nothing
                        End Using
                        EntNam = ParAbc.Name
                End Select
                If Pnts.Count > 0 Then
                    Dim BlkNams As New List(Of String)
                    Dim SurNams As New List(Of String)
                    ' Vertices are flattened with To2D but keep their bulges. Appending the
                    ' polyline and registering it with the transaction gives it the ObjectId that
                    ' AddBoundaries needs below.
                    Dim PlyCls As New Polyline(Pnts.Count)
                    For Kin As Integer = 0 To Pnts.Count - 1
                        PlyCls.AddVertexAt(Kin, SupExtPoint3d.To2D(Pnts(Kin).Point), Pnts(Kin).Bulge, 0, 0)
                    Next
                    PlyCls.Closed = True
                    EntBlk.AppendEntity(PlyCls)
                    EntTrn.AddNewlyCreatedDBObject(PlyCls, True)
                    ' This point list, from SupExtEntity.Points with 0.1, is the polygon used for
                    ' the enclosure test on block positions.
                    Dim Pts3d As List(Of Point3d) = SupExtEntity.Points(PlyCls, 0.1)
                    ' Get Output Options
                    For Jin As Integer = 0 To PrmGrd.RowCount - 1
                        If PrmGrd.Item(0, Jin).Value = True Then
                            Dim ProNam As String = PrmGrd.Item(1, Jin).Value
                            Dim ObjNam As String = PrmGrd.Item(2, Jin).Value
                            Dim FldNam As String = PrmGrd.Item(3, Jin).Value
                            Idx = SupExtObjectId.AsString(EntId) & "-" & ObjNam & "-"
                            If ProNam.StartsWith("Blk") = True Then
                                ' BlkNams and SurNams make each block or surface be processed once
                                ' per entity. For example, rows SurFltAre and SurSlpMax that both
                                ' name surface EG clip and read EG once, and both keys come from
                                ' that one read.
                                If BlkNams.Contains(ObjNam) = False Then
                                    If BlkDic.ContainsKey(ObjNam) = True Then
                                        Dim Cnt As Integer = 0
                                        ' Every model space entry is visited. Only references
                                        ' whose block name equals the row's object and whose
                                        ' insertion point lies inside the boundary are counted.
                                        ' The temporary polyline fails the class-name test.
                                        For Each InsId As ObjectId In EntBlk
                                            If InsId.ObjectClass.Name = "AcDbBlockReference" Then
                                                Dim InsRef As BlockReference = InsId.GetObject(OpenMode.ForRead)
                                                If InsRef.Name = ObjNam Then
                                                    If SupExtPoint3d.Encloses(Pts3d, InsRef.Position) = True Then
                                                        Cnt += 1
                                                    End If
                                                End If
                                            End If
                                        Next
                                        ' A count of zero is still stored, so the field receives
                                        ' "0" rather than being skipped.
                                        DatDic.Add(Idx & "BlkInsCnt", Cnt.ToString)
                                        BlkNams.Add(ObjNam)
                                    End If
                                End If
                            ElseIf ProNam.StartsWith("Sur") = True Then
                                If SurNams.Contains(ObjNam) = False Then
                                    If SurDic.ContainsKey(ObjNam) = True Then
                                        Dim SurId As ObjectId = SurDic(ObjNam)
                                        ' Opened for write because its boundary definition is
                                        ' replaced.
                                        Dim SurAbc As Autodesk.Civil.DatabaseServices.Surface = SurId.GetObject(OpenMode.ForWrite)
                                        If SurAbc.BoundariesDefinition.Count > 0 Then
                                            ' Removes every existing boundary, from the last index
                                            ' down so the remaining indices stay valid, leaving
                                            ' the new polygon as the only clip.
                                            For Kin = SurAbc.BoundariesDefinition.Count - 1 To 0 Step -1
                                                SurAbc.BoundariesDefinition.RemoveAt(Kin)
                                            Next
                                        End If
                                        SurAbc.BoundariesDefinition.AddBoundaries(SupExtObjectId.ToCollection(PlyCls.ObjectId), 0.1, SurfaceBoundaryType.DataClip, True)
                                        ' SurDic holds only TIN and TIN volume surfaces, so a
                                        ' surface that is not a volume surface can be cast to
                                        ' TinSurface.
                                        If SurAbc.IsVolumeSurface = False Then
                                            ' Tin Surface
                                            Dim SurTin As TinSurface = SurAbc
                                            Dim SurPrp As TerrainSurfaceProperties = SurTin.GetTerrainProperties
                                            DatDic.Add(Idx & "SurFltAre", SurPrp.SurfaceArea2D.ToString())
                                            DatDic.Add(Idx & "SurSlpAre", SurPrp.SurfaceArea3D.ToString())
                                            ' Grades are scaled by 100 through
                                            ' GenDouble.MultiplyBy, so 0.025 is stored as 2.5.
                                            DatDic.Add(Idx & "SurSlpMin", GenDouble.MultiplyBy(SurPrp.MinimumGradeOrSlope, 100).ToString())
                                            DatDic.Add(Idx & "SurSlpMax", GenDouble.MultiplyBy(SurPrp.MaximumGradeOrSlope, 100).ToString())
                                            DatDic.Add(Idx & "SurSlpAvg", GenDouble.MultiplyBy(SurPrp.MeanGradeOrSlope, 100).ToString())
                                            SurNams.Add(ObjNam)
                                        Else
                                            ' Volume Surface
                                            Dim SurVol As TinVolumeSurface = SurAbc
                                            Dim SurPrp As VolumeSurfaceProperties = SurVol.GetVolumeProperties
                                            DatDic.Add(Idx & "SurAdjCut", SurPrp.AdjustedCutVolume.ToString())
                                            DatDic.Add(Idx & "SurAdjFil", SurPrp.AdjustedFillVolume.ToString())
                                            DatDic.Add(Idx & "SurAdjNet", SurPrp.AdjustedNetVolume.ToString())
                                            DatDic.Add(Idx & "SurStdCut", SurPrp.UnadjustedCutVolume.ToString())
                                            DatDic.Add(Idx & "SurStdFil", SurPrp.UnadjustedFillVolume.ToString())
                                            DatDic.Add(Idx & "SurStdNet", SurPrp.UnadjustedNetVolume.ToString())
                                            SurNams.Add(ObjNam)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                Pnts = Nothing
            Next
            ' Aborting rolls back the temporary polylines and the boundary edits; only the local
            ' DatDic survives this transaction.
            EntTrn.Abort()
        End Using

        ' Rebuild Needed Surfaces
        Using TrnSur As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Visits the same checked surface rows with the same once-per-surface rule, rebuilding
            ' each one in a transaction that is committed after the rollback above.
            Dim SurNams As New List(Of String)
            For Jin As Integer = 0 To PrmGrd.RowCount - 1
                If PrmGrd.Item(0, Jin).Value = True Then
                    Dim ProNam As String = PrmGrd.Item(1, Jin).Value
                    Dim ObjNam As String = PrmGrd.Item(2, Jin).Value
                    Dim FldNam As String = PrmGrd.Item(3, Jin).Value
                    If ProNam.StartsWith("Sur") = True Then
                        If SurNams.Contains(ObjNam) = False Then
                            If SurDic.ContainsKey(ObjNam) = True Then
                                Dim SurId As ObjectId = SurDic(ObjNam)
                                Dim SurAbc As Autodesk.Civil.DatabaseServices.Surface = SurId.GetObject(OpenMode.ForWrite)
                                SurAbc.Rebuild()
                                SurNams.Add(ObjNam)
                            End If
                        End If
                    End If
                End If
            Next
            TrnSur.Commit()
        End Using

        ' Check for Table and Create if Needed
        Using EntTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim TblNam As String = TblLst.Text
            ' The prefix is added only when missing: "Parcels" becomes "PS¦Parcels", while
            ' "PS¦Parcels" is kept.
            If TblNam.StartsWith("PS¦") = False Then
                TblNam = "PS¦" & TblNam
            End If
            ' A name not in TblDic is initialised with one base field per selected entity kind:
            ' AeccDbFace for parcels and AeccDbCatchmentArea for catchments.
            If TblDic.ContainsKey(TblLst.Text) = False Then
                Dim FldLst As New List(Of String)
                If ParLst.SelectedItems.Count > 0 Then
                    FldLst.Add("AeccDbFace")
                End If
                If CatLst.SelectedItems.Count > 0 Then
                    FldLst.Add("AeccDbCatchmentArea")
                End If
                EntityData.SetDataInit(TblNam, FldLst)
            End If
            ' TblFlds grows as fields are created, so each missing field is added once even when
            ' many entities use it.
            Dim TblFlds As List(Of String) = GenDataTable.FieldNames(EntityData.FieldList(TblNam))
            For Each EntId As ObjectId In EntIds
                Dim EntIdx As String = SupExtObjectId.AsString(EntId) & "-"
                Dim FldDic As New Dictionary(Of String, String)
                For Jin As Integer = 0 To PrmGrd.RowCount - 1
                    If PrmGrd.Item(0, Jin).Value = True Then
                        ' Column 1 is read into ObjNam and column 2 into ProNam, so IdxNam below
                        ' ends up as id, column 2, then column 1, matching the acquisition key.
                        Dim ObjNam As String = PrmGrd.Item(1, Jin).Value
                        Dim ProNam As String = PrmGrd.Item(2, Jin).Value
                        Dim FldNam As String = PrmGrd.Item(3, Jin).Value
                        ' The key is the entity prefix plus the Object and Process column values,
                        ' the form the acquisition step used, for example "<id>-<object>-SurFltAre".
                        ' A checked row that produced no value for this entity is skipped.
                        Dim IdxNam As String = EntIdx & ProNam & "-" & ObjNam
                        If DatDic.ContainsKey(IdxNam) = True Then
                            If TblFlds.Contains(FldNam) = False Then
                                ' New fields are always created with type Double.
                                EntityData.FieldAdd(TblNam, FldNam, "Double", "", Nothing)
                                TblFlds.Add(FldNam)
                            End If
                            FldDic.Add(FldNam, DatDic(IdxNam))
                        End If
                    End If
                Next
                ' Entities that produced no value for any checked row are left untouched.
                If FldDic.Count > 0 Then
                    EntityData.SetDataDict(EntId, TblNam, FldDic)
                End If
            Next
            EntTrn.Commit()
        End Using

        ' Close Form
        Close()

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Works while a child control has focus because MainForm_Load sets KeyPreview at its end.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then MyBase.Close()
    End Sub

    ''' <summary>
    ''' With a grid 600 wide and ProLst 200 wide, ObjLst becomes 370 wide.
    ''' </summary>
    Private Sub MainForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Display
        ObjLst.Width = PrmGrd.Width - ProLst.Width - 30.0
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Set Theme
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then
            ' Dark colours are used only when the editor reports a dark theme.
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If

        ' Set Title
        If Debugger.IsAttached = False Then
            ' The title prefix is added only when no debugger is attached.
            Me.Text = "C3DTools " & Me.Text
        End If

        ' Start Wait
        Dim StrWatch As DateTime = Now
        ' The elapsed time since StrWatch is echoed when loading ends.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Initial Data  ... ", False)
        GenSystem.DoEvents()

        ' Get Initial Data
        Using InitTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim CurDoc As CivilDocument = CivilApplication.ActiveDocument

            ' Create List of Defined Tables
            Dim UseTbls As List(Of String) = EntityData.TableList(ObjectId.Null)
            If UseTbls.Count > 0 Then
                TblLst.Items.AddRange(UseTbls.ToArray)
                For Each TblNam As String In UseTbls
                    TblDic.Add(TblNam, ObjectId.Null)
                Next
                ' The first existing table is selected, but the next line overwrites the text, so
                ' the default target is always PS¦FigureExtended.
                TblLst.SelectedIndex = 0
            End If
            TblLst.Text = "PS¦FigureExtended"

            ' Create List of site Blocks
            BlkDic = SupExtDatabase.BlockDictionary(SupExtDatabase.ActDbs, False, False)

            ' Create List of Sites
            For Each SitId As ObjectId In CurDoc.GetSiteIds
                Dim SitAbc As Site = SitId.GetObject(OpenMode.ForRead)
                SitDic.Add(SitAbc.Name, SitAbc.ObjectId)
                SitLst.Items.Add(SitAbc.Name)
            Next

            ' Create List of Surfaces
            For Each SurId As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                Dim SurAbc As Autodesk.Civil.DatabaseServices.Surface = SurId.GetObject(OpenMode.ForRead)
                ' Only TIN and TIN volume surfaces are kept; other surface types never appear in
                ' the lists.
                If TypeOf SurAbc Is TinSurface Then
                    SurDic.Add(SurAbc.Name, SurId)
                ElseIf TypeOf SurAbc Is TinVolumeSurface Then
                    SurDic.Add(SurAbc.Name, SurId)
                End If
            Next

            ' Create List of Catchments
            Dim TypVals As New List(Of TypedValue)
            TypVals.Add(New TypedValue(DxfCode.Start, "AECC_CATCHMENT"))
            Dim SelFilter As New SelectionFilter(TypVals.ToArray)
            ' SelectAll with a DXF name filter finds every catchment in the drawing. Without a
            ' match the status is not OK, and the list stays empty.
            Dim SelResult As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(SelFilter)
            If SelResult.Status = PromptStatus.OK Then
                For Each CatId As ObjectId In SelResult.Value.GetObjectIds
                    Dim CatAbc As Catchment = CatId.GetObject(OpenMode.ForRead)
                    CatDic.Add(CatAbc.Name, CatAbc.ObjectId)
                    CatLst.Items.Add(CatAbc.Name)
                Next
                ' All catchments start selected.
                CatAll.PerformClick()
            End If

            InitTrn.Commit()
        End Using

        ' Check for Grid
        Dim FilNam As String = IO.Path.ChangeExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt), ".fpp")
        If IO.File.Exists(FilNam) = True Then
            GridLoad(FilNam)
        End If

        ' Stop Wait
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Initial Data ... " & Now.Subtract(StrWatch).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()

        ' Prepare Properties Availability
        If BlkDic.Count > 0 Then
            ProLst.Items.Add("BlkInsCnt")
        End If
        If SurDic.Count > 0 Then
            ProLst.Items.Add("SurFltAre")
            ProLst.Items.Add("SurSlpAre")
            ProLst.Items.Add("SurSlpMin")
            ProLst.Items.Add("SurSlpMax")
            ProLst.Items.Add("SurSlpAvg")
            ProLst.Items.Add("SurAdjCut")
            ProLst.Items.Add("SurAdjFil")
            ProLst.Items.Add("SurAdjNet")
            ProLst.Items.Add("SurStdCut")
            ProLst.Items.Add("SurStdFil")
            ProLst.Items.Add("SurStdNet")
        End If

        ' Reset Init
        IsInit = False
        If SitLst.Items.Count > 0 Then SitLst.SelectedIndex = 0
        Me.KeyPreview = True

    End Sub

    Private Sub OutAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutAdd.Click
        ' New rows start checked. The field name is the object text passed through
        ' GenStrings.StripSpaces, a hyphen, then the property code.
        PrmGrd.Rows.Add(True, ProLst.Text, ObjLst.Text, GenStrings.StripSpaces(ObjLst.Text) & "-" & ProLst.Text)
    End Sub

    Private Sub SitLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SitLst.SelectedIndexChanged
        If IsInit = False Then
            ParDic.Clear()
            ParLst.Items.Clear()
            Dim ParNams As New List(Of String)
            Using DocTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim SitAbc As Site = DocTrn.GetObject(SitDic(SitLst.Text), OpenMode.ForRead)
                ' Parcels are listed only for a site whose name neither starts with "{" nor ends
                ' with "}"; otherwise the list stays empty.
                If SitAbc.Name.StartsWith("{") = False And SitAbc.Name.EndsWith("}") = False Then
                    For Each ParId As ObjectId In SitAbc.GetParcelIds
                        Dim ParAbc As Parcel = DocTrn.GetObject(ParId, OpenMode.ForRead)
                        ParDic.Add(ParAbc.Name, ParAbc.ObjectId)
                        ParNams.Add(ParAbc.Name)
                    Next
                End If
                ' Names are ordered by GenStrings.SortNumericAlpha before being listed, and then
                ' all are selected.
                GenStrings.SortNumericAlpha(ParNams)
                If ParDic.Count > 0 Then
                    For Each PntStr As String In ParNams
                        ParLst.Items.Add(PntStr)
                    Next
                    ParAll.PerformClick()
                End If
                DocTrn.Commit()
            End Using
        End If
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub CatAll_Click(sender As Object, e As EventArgs) Handles CatAll.Click
        For Kin As Integer = 0 To CatLst.Items.Count - 1
            CatLst.SetSelected(Kin, True)
        Next
    End Sub

    Private Sub CatNon_Click(sender As Object, e As EventArgs) Handles CatNon.Click
        For Kin As Integer = 0 To CatLst.Items.Count - 1
            CatLst.SetSelected(Kin, False)
        Next
    End Sub

    Private Sub CatSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CatSel.Click
        ' The form is hidden while picking in the drawing and shown again whatever the prompt's
        ' outcome.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim TypVals As New List(Of TypedValue)
        TypVals.Add(New TypedValue(DxfCode.Start, "AECC_CATCHMENT"))
        Dim SelFilter As New SelectionFilter(TypVals.ToArray)
        Dim SelResult As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFilter)
        If SelResult.Status = PromptStatus.OK Then
            ' A successful pick replaces the previous selection rather than adding to it.
            CatLst.SelectedItems.Clear()
            For Each CatId As ObjectId In SelResult.Value.GetObjectIds
                Dim CatAbc As Catchment = CatId.GetObject(OpenMode.ForRead)
                CatLst.SetSelected(CatLst.Items.IndexOf(CatAbc.Name), True)
            Next
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    Private Sub ParAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParAll.Click
        For Kin As Integer = 0 To ParLst.Items.Count - 1
            ParLst.SetSelected(Kin, True)
        Next
    End Sub

    Private Sub ParNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParNon.Click
        For Kin As Integer = 0 To ParLst.Items.Count - 1
            ParLst.SetSelected(Kin, False)
        Next
    End Sub

    Private Sub ProLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProLst.SelectedIndexChanged
        ObjLst.Items.Clear()
        ' ObjLst lists block names for BlkInsCnt and surface names for any Sur code; other text
        ' leaves it empty.
        If ProLst.Text = "BlkInsCnt" Then
            For Each BlkPar As KeyValuePair(Of String, ObjectId) In BlkDic
                ObjLst.Items.Add(BlkPar.Key)
            Next
        ElseIf ProLst.Text.StartsWith("Sur") = True Then
            For Each SurPar As KeyValuePair(Of String, ObjectId) In SurDic
                ObjLst.Items.Add(SurPar.Key)
            Next
        End If
        If ObjLst.Items.Count > 0 Then
            ObjLst.SelectedIndex = 0
        End If
    End Sub

    Private Sub TbrLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrLod.Click
        ' The dialog opens in the drawing's folder, suggesting the drawing's name with .fpp.
        Using dlg As New OpenFileDialog
            dlg.Filter = "Figure Push Parameters (*.fpp)|*.fpp"
            dlg.Title = "Select Data File"
            dlg.InitialDirectory = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
            dlg.FileName = IO.Path.ChangeExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt), ".fpp")
            If dlg.ShowDialog = DialogResult.OK Then
                GridLoad(dlg.FileName)
            End If
        End Using
    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        Using dlg As New SaveFileDialog
            dlg.Filter = "Figure Push Parameters (*.fpp)|*.fpp"
            dlg.Title = "Specify Data File"
            dlg.InitialDirectory = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
            dlg.FileName = IO.Path.ChangeExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt), ".fpp")
            If dlg.ShowDialog = DialogResult.OK Then
                GridSave(dlg.FileName)
            End If
        End Using
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        ' The grid is handed as is to the SupExtDataGrid helper; the next three toolbar buttons do
        ' the same with other targets.
        SupExtDataGrid.SendToExcel(PrmGrd, False)
    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrmGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(PrmGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrmGrd, False)
    End Sub

    Private Sub GridLoad(ByVal FilNam As String)
        ' Rows are appended to any already in the grid. Each line is split on every comma and must
        ' give at least four fields, read as checked flag, property code, object name and field
        ' name.
        Using myReader As New System.IO.StreamReader(FilNam, System.Text.Encoding.Default)
            While myReader.Peek() >= 0
                Dim line As String
                line = myReader.ReadLine()
                Dim fldLst As New List(Of String)(line.Split(","c))
                Dim X As Integer = PrmGrd.Rows.Add()
                PrmGrd.Item(0, X).Value = GenStrings.ToBoolean(fldLst(0).Trim)
                PrmGrd.Item(1, X).Value = fldLst(1).Trim
                PrmGrd.Item(2, X).Value = fldLst(2).Trim
                PrmGrd.Item(3, X).Value = fldLst(3).Trim
            End While
            myReader.Close()
        End Using
    End Sub

    Private Sub GridSave(ByVal FilNam As String)
        Using myWriter As New System.IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)
            For Iax As Integer = 0 To PrmGrd.RowCount - 1
                ' Writes the four columns in the order GridLoad reads them. The checked flag is
                ' written as its Boolean text and read back through GenStrings.ToBoolean.
                myWriter.WriteLine("{0},{1},{2},{3}", PrmGrd.Item(0, Iax).Value, PrmGrd.Item(1, Iax).Value, PrmGrd.Item(2, Iax).Value, PrmGrd.Item(3, Iax).Value)
            Next
            myWriter.Close()
        End Using
    End Sub

End Class
