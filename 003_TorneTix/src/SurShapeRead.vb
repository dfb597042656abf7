' Builds a Civil 3D TIN surface from an ESRI shapefile of points or polylines, taking each point's
' elevation from a chosen attribute field. Loading the form records the drawing's coordinate
' system code. Picking a file fills in the extents, count and field list, and records the file's
' own code. Accept reads the shapes and sets Z from the field. It then removes duplicates,
' reprojects when the two codes differ, and creates the surface inside a transaction. ExtSho zooms
' to the file extents and outlines them, using the same reprojection rule.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports DotNetSupp
Imports System.IO
Imports System.Windows.Forms

Public Class SurShapeRead
    ''' <summary>
    ''' DwgCod is set on load. FilCod is set only when DwgCod is valid. Points or extents are
    ''' transformed only when both are valid and differ without regard to case.
    ''' </summary>
    Private DwgCod As String = ""
    Private FilCod As String = ""
    ''' <summary>
    ''' Keyed by field name and filled together with FldLst, so the field chosen in the list can be
    ''' looked up. A repeated field name would make Add throw.
    ''' </summary>
    Private FldDic As New Dictionary(Of String, GenDataTable.DataField)

    ''' <summary>
    ''' Key passed to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "SurShpRed"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim ShpExt As Extents3d
        Dim ShpPnc As Integer
        Dim ShpPts As New List(Of Point3d)
        Dim ElvFld As String = FldLst.Text
        Dim ShpTyp As ShapeSupport.ShapeType
        Dim TinSur As TinSurface

        Cursor = Cursors.WaitCursor
        Try
            ' A blank name shows a message and exits before any file is opened. Exit Sub skips
            ' Close, so the form stays open, though Finally still resets the cursor.
            If GenStrings.IsValid(SurNam.Text) Then
                Using Shape As New ShapeFile
                    Shape.EchoCmds = False

                    Shape.Open(ShpFil.Text)
                    ShpExt = Shape.Extents
                    ShpPnc = Shape.Count
                    ShpTyp = Shape.FileType

                    Dim KeepTime As Date = Now

                    EchoString(ActEdt, "DS> Collecting Shape Points ... ", False)
                    DoEvents()

                    ShpPnc = Shape.Count
                    ' Only Point and Polyline files yield points. Any other type leaves ShpPts
                    ' empty, so no surface is created, yet the form still closes.
                    If ShpTyp = ShapeSupport.ShapeType.Point Then
                        For ShpInx As Integer = 0 To ShpPnc - 1
                            Dim OrgPnt As Point3d
                            Dim DatRow As Dictionary(Of String, String)

                            OrgPnt = Shape.ReadPoint(ShpInx)
                            DatRow = Shape.ReadData(ShpInx)

                            ' Records that lack the elevation field are skipped entirely rather
                            ' than given a default Z.
                            If DatRow.ContainsKey(ElvFld) Then
                                Dim ZelVal As Double

                                ZelVal = ToDouble(DatRow(ElvFld))
                                OrgPnt = New Point3d(OrgPnt.X, OrgPnt.Y, ZelVal)
                                ShpPts.Add(OrgPnt)
                            End If
                        Next
                    ElseIf ShpTyp = ShapeSupport.ShapeType.Polyline Then
                        For ShpInx As Integer = 0 To ShpPnc - 1
                            Dim LinPts As List(Of List(Of Point3d))
                            Dim DatRow As Dictionary(Of String, String)

                            LinPts = Shape.ReadPoints(ShpInx)
                            DatRow = Shape.ReadData(ShpInx)

                            If DatRow.ContainsKey(ElvFld) Then
                                Dim ZelVal As Double

                                ZelVal = ToDouble(DatRow(ElvFld))
                                ' A polyline record can hold several parts, and every vertex of
                                ' every part takes the record's single value. For example, a
                                ' contour record with 120 in the field gives all its vertices Z =
                                ' 120.
                                For Each LinPnt As List(Of Point3d) In LinPts
                                    For Each LinVer As Point3d In LinPnt
                                        LinVer = New Point3d(LinVer.X, LinVer.Y, ZelVal)
                                        ShpPts.Add(LinVer)
                                    Next
                                Next
                            End If
                        Next
                    End If
                    EchoString(ActEdt, "DS> Collecting Shape Points (" & ShpPts.Count.ToString("N0") & ") Points ... " & Now.Subtract(KeepTime).TotalSeconds.ToString("0.000 Seconds"), True)
                    DoEvents()
                End Using

                If ShpPts.Count > 0 Then
                    ' Duplicates are purged before reprojection, so the count echoed below is the
                    ' purged count.
                    SupExtPoint3d.PurgeDups(ShpPts, False)
                    If GenStrings.IsValid(FilCod) AndAlso GenStrings.IsValid(DwgCod) Then
                        ' The comparison ignores case, so two codes differing only in letter case
                        ' cause no transform.
                        If Not FilCod.ToUpper.Equals(DwgCod.ToUpper) Then
                            ShpPts = Project.TransformPoints(FilCod, DwgCod, ShpPts)
                        End If
                    End If

                    Dim KeepTime As Date = Now

                    EchoString(ActEdt, "DS> Creating TinSurface (" & ShpPts.Count.ToString("N0") & ") Points ... ", False)
                    DoEvents()

                    Dim AecDoc As CivilDocument = CivilApplication.ActiveDocument
                    Dim AecDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

                    ' The style lookup, surface creation, vertex addition and rebuild all run in
                    ' this one transaction. Nothing is kept unless Commit is reached.
                    Using CurTrn As Transaction = AecDbs.TransactionManager.StartTransaction()
                        ' Adding the style when it is missing ensures the Item lookup just below
                        ' finds it.
                        If Not CivilApplication.ActiveDocument.Styles.SurfaceStyles.Contains("Border Only") Then
                            CivilApplication.ActiveDocument.Styles.SurfaceStyles.Add("Border Only")
                        End If
                        Dim TinStyId As ObjectId = CivilApplication.ActiveDocument.Styles.SurfaceStyles.Item("Border Only")
                        Dim FilTin As ObjectId = TinSurface.Create(SurNam.Text, TinStyId)

                        TinSur = FilTin.GetObject(OpenMode.ForWrite)
                        TinSur.Description = SurDes.Text
                        TinSur.AddVertices(SupExtPntCollection.ToCollection(ShpPts))
                        ' Only under a debugger is the style switched to "Contours and Triangles",
                        ' and only if that style exists; otherwise the surface keeps "Border
                        ' Only".
                        If Debugger.IsAttached Then
                            'ContourAndTriangles
                            For Each CurId As ObjectId In CivilApplication.ActiveDocument.Styles.SurfaceStyles
                                Dim SurStyl As SurfaceStyle

                                SurStyl = CurId.GetObject(OpenMode.ForRead)
                                If SurStyl.Name = "Contours and Triangles" Then
                                    TinSur.StyleId = CurId
                                    Exit For
                                End If
                            Next
                        End If
                        ' The rebuild comes after the vertices and style are set and before
                        ' Commit, so the stored surface reflects the added points.
                        TinSur.Rebuild()
                        CurTrn.Commit()
                    End Using
                    EchoString(ActEdt, "DS> Creating TinSurface (" & ShpPts.Count.ToString("N0") & ") Points ... " & Now.Subtract(KeepTime).TotalSeconds.ToString("0.000 Seconds"), True)
                    DoEvents()
                End If
            Else
                MsgBox("Surface Name Cannot Be Blank", MsgBoxStyle.Exclamation, Text)
                Exit Sub
            End If
        Finally
            Cursor = Cursors.Default
        End Try
        ' Reached after success or when no points were found. An exception skips it, since the Try
        ' has no Catch.
        Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Expects the four extent boxes to hold numbers, as ShpSel fills them; CDbl throws on blank or
    ''' non-numeric text.
    ''' </summary>
    Private Sub ExtSho_Click(sender As Object, e As EventArgs) Handles ExtSho.Click
        Dim MinPnt As New Point3d(CDbl(MinEas.Text), CDbl(MinNor.Text), 0.0)
        Dim MaxPnt As New Point3d(CDbl(MaxEas.Text), CDbl(MaxNor.Text), 0.0)
        Dim ShpExt As New Extents3d(MinPnt, MaxPnt)

        If GenStrings.IsValid(FilCod) AndAlso GenStrings.IsValid(DwgCod) Then
            If Not FilCod.ToUpper.Equals(DwgCod.ToUpper) Then
                ' The zoom window and the rectangle below both use the transformed extents.
                ShpExt = Project.TransformExtents(FilCod, DwgCod, ShpExt)
            End If
        End If
        ZoomWindow(ActEdt, ShpExt.MinPoint, ShpExt.MaxPoint, 0.05F)
        MinPnt = ShpExt.MinPoint
        MaxPnt = ShpExt.MaxPoint

        ' The four segments trace the rectangle at Z 0, starting at the minimum corner: left, top,
        ' right, then bottom edge.
        GrDraw(New Point3d(MinPnt.X, MinPnt.Y, 0.0), New Point3d(MinPnt.X, MaxPnt.Y, 0.0), 1, True)
        GrDraw(New Point3d(MinPnt.X, MaxPnt.Y, 0.0), New Point3d(MaxPnt.X, MaxPnt.Y, 0.0), 1, True)
        GrDraw(New Point3d(MaxPnt.X, MaxPnt.Y, 0.0), New Point3d(MaxPnt.X, MinPnt.Y, 0.0), 1, True)
        GrDraw(New Point3d(MaxPnt.X, MinPnt.Y, 0.0), New Point3d(MinPnt.X, MinPnt.Y, 0.0), 1, True)

        ' Refreshes the screen so the rectangle just drawn shows without waiting for other
        ' activity.
        ActEdt.UpdateScreen()
    End Sub

    ''' <summary>
    ''' Shows the dBASE type, length and decimals of the selected field. A type code outside the six
    ''' listed leaves the previous type label unchanged.
    ''' </summary>
    Private Sub FldLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FldLst.SelectedIndexChanged
        Dim DbfFld As GenDataTable.DataField = FldDic(FldLst.Text)
        Select Case DbfFld.FldTyp
            Case "C"
                FldTyp.Text = "Character"
            Case "D"
                FldTyp.Text = "Date"
            Case "F"
                FldTyp.Text = "Floating"
            Case "L"
                FldTyp.Text = "Logical"
            Case "M"
                FldTyp.Text = "Memo"
            Case "N"
                FldTyp.Text = "Numeric"
        End Select
        FldLen.Text = DbfFld.FldLen
        FldDec.Text = DbfFld.FldDec
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    ''' <summary>
    ''' Prefixes the title outside the debugger and reads the drawing code inside a transaction. It
    ''' appends the project description only when a code exists.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Text = "C3DTools " & Text
        Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            DwgCod = Project.DwgCodeGet()
            If GenStrings.IsValid(DwgCod) Then
                Dim SysDat As Project.PrjDatRec

                SysDat = Project.SystemDetails(DwgCod)
                Text &= " - " & Project.DisplayDescription(SysDat)
            End If
            CurTrn.Commit()
        End Using
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Lets the user pick a .shp file, then fills the form from it and proposes a surface name.
    ''' </summary>
    Private Sub ShpSel_Click(sender As Object, e As EventArgs) Handles ShpSel.Click
        Using OpnDlg As New OpenFileDialog
            OpnDlg.Filter = "ESRI Files (*.shp)|*.shp"
            OpnDlg.Title = "Select Shape File"
            If OpnDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ShpFil.Text = OpnDlg.FileName
                Using Shape As New ShapeFile
                    Shape.Open(ShpFil.Text)

                    ' Other shape types leave the extents, fields and Accept state as they were.
                    ' The path, projection and surface name below are still updated.
                    If Shape.FileType = ShapeSupport.ShapeType.Point OrElse Shape.FileType = ShapeSupport.ShapeType.Polyline Then
                        DatLyo.SuspendLayout()
                        PntCnt.Text = Shape.Count
                        MinNor.Text = Shape.Extents.MinPoint.Y.ToString("0.00")
                        MinEas.Text = Shape.Extents.MinPoint.X.ToString("0.00")
                        MaxNor.Text = Shape.Extents.MaxPoint.Y.ToString("0.00")
                        MaxEas.Text = Shape.Extents.MaxPoint.X.ToString("0.00")
                        DatLyo.ResumeLayout()

                        FldLst.Items.Clear()
                        FldDic.Clear()
                        For Each DbfFld As GenDataTable.DataField In Shape.FieldList
                            FldDic.Add(DbfFld.FldNam, DbfFld)
                            FldLst.Items.Add(DbfFld.FldNam)
                        Next
                        ' Setting index 0 raises SelectedIndexChanged, which fills the type
                        ' labels. Accept is enabled only once at least one field exists.
                        If FldLst.Items.Count > 0 Then
                            FldLst.SelectedIndex = 0
                            Accept.Enabled = True
                        End If
                    End If
                End Using
                If GenStrings.IsValid(DwgCod) Then
                    ' When the drawing has no code, FilCod keeps its earlier value, which is empty
                    ' until a file has been read with a valid drawing code.
                    FilCod = Project.FindProjection(ShpFil.Text)
                End If

                ' The default name is the bare file name, so C:\data\ground.shp proposes "ground".
                SurNam.Text = IO.Path.GetFileNameWithoutExtension(ShpFil.Text)
            End If
        End Using
    End Sub

End Class
