' Imports a SWMM input file into the AutoCAD drawing through a dialog. FilSel_Click parses the
' file into the form-level dictionaries and DataSet, shows the parsed tables in a grid, and only
' then enables Accept. Accept_Click then reads that shared state inside one transaction to draw
' subcatchment polygons with labels, node markers, conduit polylines with labels, and symbol
' markers. Label templates use <Column> tokens that are filled from the subcatchment table, and
' the subcatchment attributes are stored keyed by polygon handle. The dialog's sizes, alignment
' and template are kept in the registry between sessions, and the toolbar buttons export whatever
' table the grid shows.
Imports DotNetSupp
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Data.Common
Imports System.IO
Public Class EpaSwmmImport

    Private DrwGeo As New List(Of String)
    ''' <summary>
    ''' Holds one DataTable per header-described section (CONDUITS, JUNCTIONS, SUBCATCHMENTS), named
    ''' without brackets; it is rebuilt on every file selection.
    ''' </summary>
    Private DatSet As New DataSet()
    ''' <summary>
    ''' Maps conduit name to its pair of end node names (Item1 from FromNode or InletNode, Item2
    ''' from ToNode or OutletNode).
    ''' </summary>
    Private ConDic As New Dictionary(Of String, GenStrings.StringPair)
    ''' <summary>
    ''' Maps node name to its [COORDINATES] point; when a name repeats, the first entry wins.
    ''' </summary>
    Private CrdDic As New Dictionary(Of String, Point3d)
    ''' <summary>
    ''' Maps subcatchment name to the value in its third column, which Accept_Click looks up in
    ''' CrdDic as a node name to find where the dashed link line ends.
    ''' </summary>
    Private DasDic As New Dictionary(Of String, String)
    Private SymDic As New Dictionary(Of String, Point3d)
    ''' <summary>
    ''' Maps polygon name to its [POLYGONS] vertices in file order, with repeated points dropped.
    ''' </summary>
    Private GonDic As New Dictionary(Of String, List(Of Point3d))
    ''' <summary>
    ''' Maps conduit name to the intermediate [VERTICES] points placed between its two end nodes.
    ''' </summary>
    Private VtxDic As New Dictionary(Of String, List(Of Point3d))
    ''' <summary>
    ''' Serves as both the registry key for saved dialog settings and the help topic.
    ''' </summary>
    Private ObjKey As String = "EpaSwmImp"

    Private Sub Accept_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles Accept.Click
        ' All drawing happens in one transaction, so an exception before Commit (for example a
        ' conduit whose node is missing from CrdDic) leaves nothing in the drawing.
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim LtyPcd As ObjectId = LtypeAdd(ActDbs, "DASHED")

            If GonDic.Count > 0 Then
                ' GonTab receives columns only when a SUBCATCHMENTS table was parsed, so without
                ' one the final save step is skipped because the column count is zero.
                Dim GonTab As New DataTable()
                If DatSet.Tables.Contains("SUBCATCHMENTS") Then
                    GonTab.TableName = "SubCatchments"
                    GonTab.Columns.Add("Handle", GetType(String))
                    With DatSet.Tables("SUBCATCHMENTS")
                        For Each Col As DataColumn In .Columns
                            GonTab.Columns.Add(Col.ColumnName, Col.DataType)
                        Next
                    End With
                End If

                Dim CatSze As Double = ToDouble(CatSiz.Text)
                Dim PlyLyr As ObjectId = LayerAdd(ActDbs, "Polygons", 7)
                ' Each polygon becomes a closed polyline with a template label at an inside
                ' centroid, plus a dashed link to the subcatchment's outlet node when that node's
                ' coordinates are known.
                For Each GonEnt As KeyValuePair(Of String, List(Of Point3d)) In GonDic
                    Dim LabTxt As String = LabTpl.Text
                    Dim DasPnt As New Point3d()
                    Dim PlyId As ObjectId = ObjectId.Null

                    Dim PlyVtx As List(Of Point3d) = GonEnt.Value
                    Dim Poly As Polyline = AddLwPolyline(ModSpc, PlyVtx, Nothing)
                    Poly.LayerId = PlyLyr
                    Poly.Closed = True
                    PlyId = Poly.ObjectId
                    LabTxt = LabTxt.Replace("<Name>", GonEnt.Key)

                    If DatSet.Tables.Contains("SUBCATCHMENTS") Then
                        Dim DasTab As DataTable = DatSet.Tables("SUBCATCHMENTS")
                        ' Single quotes in the name are doubled so that DataTable.Select parses
                        ' the filter, for example a name like A'1 becomes 'A''1'.
                        Dim DasRow() As DataRow = DasTab.Select("Name = '" & GonEnt.Key.Replace("'", "''") & "'")
                        ' Attributes are copied and tokens filled only when exactly one row
                        ' matches; with no match or duplicate names, the label keeps only the
                        ' <Name> substitution.
                        If DasRow.Length = 1 Then
                            ' The polygon's handle in hex is the row key that ties the stored
                            ' attributes back to this entity.
                            Dim GonHnd As String = PlyId.Handle.Value.ToString("X")
                            Dim GonRow As DataRow = GonTab.Rows.Add(GonHnd)
                            For Each Col As DataColumn In DasTab.Columns
                                Dim ColNam As String = Col.ColumnName
                                If Not IsDBNull(DasRow(0)(ColNam)) Then
                                    Dim ColVal As String = CStr(DasRow(0)(ColNam))
                                    If GonTab.Columns.Contains(ColNam) Then
                                        ' The string is assigned to a column of the source type,
                                        ' so the DataTable converts it back to that type, for
                                        ' example Double.
                                        GonRow(ColNam) = ColVal
                                    End If
                                    ' Every non-null column fills its <ColumnName> token, so the
                                    ' template can show any subcatchment field, for example
                                    ' <Area>.
                                    LabTxt = LabTxt.Replace("<" & ColNam & ">", ColVal)
                                End If
                                If ColNam.Equals("Name") Then
                                    ' Column 0 is the subcatchment name, which keys DasDic; the
                                    ' outlet point is set only if both lookups succeed.
                                    Dim DasKey As String = CStr(DasRow(0)(0))
                                    If DasDic.ContainsKey(DasKey) Then
                                        If CrdDic.ContainsKey(DasDic(DasKey)) Then
                                            DasPnt = CrdDic(DasDic(DasKey))
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If

                    Dim LabPnt As Point3d = SupExtPoint3d.Centroid(PlyVtx, SupExtPoint3d.CentroidMethod.AlwaysInside)
                    ' The alignment list index is offset by one to match AttachmentPoint, which
                    ' starts at TopLeft = 1, so the default index 4 gives 5, MiddleCenter.
                    Dim LabEnt As MText = AddMtext(ModSpc, LabPnt, 0, AliLst.SelectedIndex + 1, LabTxt).GetObject(OpenMode.ForWrite)
                    LabEnt.TextHeight = CatSze

                    ' DasPnt stays a default-constructed point unless an outlet coordinate was
                    ' found, and IsValid decides whether the link and marker are drawn.
                    If SupExtPoint3d.IsValid(DasPnt) Then
                        Dim VtxPts As New List(Of Point3d)(2)
                        VtxPts.Add(LabPnt)
                        VtxPts.Add(DasPnt)
                        Dim NetLyn As Polyline = AddLwPolyline(ModSpc, VtxPts, Nothing)
                        NetLyn.LayerId = PlyLyr
                        NetLyn.LinetypeId = LtyPcd

                        ' Two vertices with bulge 1 form two half-circles, so this width-bearing
                        ' closed polyline draws a ring at the label point. For example, CatSze 50
                        ' puts the vertices 5 units either side, a radius of 5 and a width of 5,
                        ' giving a ring from radius 2.5 to 7.5.
                        Dim DasPng As New Polyline()
                        DasPng.SetDatabaseDefaults()
                        DasPng.AddVertexAt(0, New Point2d(LabPnt.X - (CatSze * 0.1), LabPnt.Y), 1, CatSze * 0.1, CatSze * 0.1)
                        DasPng.AddVertexAt(1, New Point2d(LabPnt.X + (CatSze * 0.1), LabPnt.Y), 1, CatSze * 0.1, CatSze * 0.1)
                        DasPng.Closed = True
                        DasPng.LayerId = PlyLyr
                        ' This entity is built by hand rather than by AddLwPolyline, so it must be
                        ' appended to model space and registered with the transaction explicitly.
                        ModSpc.AppendEntity(DasPng)
                        Trans.AddNewlyCreatedDBObject(DasPng, True)
                    End If

                Next

                If GonTab.Columns.Count > 0 AndAlso GonTab.Rows.Count > 0 Then
                    ' Stores the attribute table in the drawing under a key derived from the table
                    ' name "SubCatchments".
                    Dim SetKey As String = EntityData.DataTableKey(GonTab.TableName)
                    EntityData.SetDataTable(SetKey, GonTab)
                End If
            End If

            ' Each node gets a marker labelled with its name on a grey layer (color 8).
            If CrdDic.Count > 0 Then
                Dim CrdLyr As ObjectId = LayerAdd(ActDbs, "EPA-SWMM-COORDINATES", 8)
                For Each CrdEnt As KeyValuePair(Of String, Point3d) In CrdDic
                    Dim NodId As ObjectId
                    Dim NodEnt As Entity
                    NodId = GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = CrdEnt.Value, .TxtStr = CrdEnt.Key, .NotStr = ""})
                    NodEnt = NodId.GetObject(OpenMode.ForWrite)
                    NodEnt.LayerId = CrdLyr
                Next
            End If

            ' Conduits need node coordinates. Each end node must be in CrdDic, otherwise the
            ' indexer throws KeyNotFoundException and the whole import is abandoned.
            If ConDic.Count > 0 AndAlso CrdDic.Count > 0 Then
                Dim TxtSze As Double = ToDouble(ConSiz.Text)
                Dim ConLyr As ObjectId = LayerAdd(ActDbs, "EPA-SWMM-CONDUITS", 8)
                Dim TxtSty As TextStyleTableRecord = ActDbs.Textstyle.GetObject(OpenMode.ForRead)
                For Each ConEnt As KeyValuePair(Of String, GenStrings.StringPair) In ConDic
                    Dim EntIds As New List(Of ObjectId)
                    ' The path runs from the start node, through any VtxDic points in file order,
                    ' to the end node.
                    Dim Vtxs As New List(Of Point3d)
                    Vtxs.Add(CrdDic(ConEnt.Value.Item1))
                    If VtxDic.ContainsKey(ConEnt.Key) Then
                        For Each Vtx As Point3d In VtxDic(ConEnt.Key)
                            Vtxs.Add(Vtx)
                        Next
                    End If
                    Vtxs.Add(CrdDic(ConEnt.Value.Item2))
                    Dim ConPly As Polyline = AddLwPolyline(ModSpc, Vtxs, Nothing)
                    ConPly.LayerId = ConLyr
                    EntIds.Add(ConPly.ObjectId)
                    ' The label sits midway between the two end points, which can be off the drawn
                    ' path when intermediate vertices bend it.
                    Dim TxtPnt As Point3d = HalfWayTo(ConPly.StartPoint, ConPly.EndPoint)
                    Dim TxtAng As Double = AngleMath(ConPly.StartPoint, ConPly.EndPoint)
                    ' Angles in (π/2, 3π/2] are turned by π so the text never reads upside down,
                    ' for example 3π/4 becomes 7π/4 along the same line.
                    If TxtAng > Math.PI / 2 AndAlso TxtAng <= 3 * Math.PI / 2 Then TxtAng = TxtAng + Math.PI
                    Dim TxtEnt As MText = AddMtext(ModSpc, TxtPnt, TxtAng, AttachmentPoint.MiddleCenter, ConEnt.Key).GetObject(OpenMode.ForWrite)
                    TxtEnt.TextHeight = TxtSze
                    ' The background mask, 1.1 times the text size and in the drawing background
                    ' color, hides the line under the label.
                    TxtEnt.BackgroundFill = True
                    TxtEnt.BackgroundScaleFactor = 1.1
                    TxtEnt.UseBackgroundColor = True
                    TxtEnt.LayerId = ConLyr
                    ' The label follows the annotative setting of the drawing's current text
                    ' style.
                    TxtEnt.Annotative = TxtSty.Annotative
                    EntIds.Add(TxtEnt.ObjectId)

                    ' An anonymous group binds each conduit line to its label so they select and
                    ' move together.
                    Dim ConGrp As Group = GroupAddAnon("")
                    AddObjectIds(ConGrp, EntIds.ToArray)
                Next
            End If

            ' Symbol points are marked the same way as nodes, on their own layer.
            If SymDic.Count > 0 Then
                Dim SymLyr As ObjectId = LayerAdd(ActDbs, "EPA-SWMM-SYMBOLS", 8)
                For Each SymEnt As KeyValuePair(Of String, Point3d) In SymDic
                    Dim NodId As ObjectId
                    Dim NodEnt As Entity
                    NodId = GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = SymEnt.Value, .TxtStr = SymEnt.Key, .NotStr = ""})
                    NodEnt = NodId.GetObject(OpenMode.ForWrite)
                    NodEnt.LayerId = SymLyr
                Next
            End If

            Trans.Commit()
        End Using
        ' The form closes after a successful commit, so each dialog session imports once.
        Me.Close()
    End Sub

    Private Sub Cancel_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub FilSel_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles FilSel.Click

        Using OpenDlg As New OpenFileDialog()
            OpenDlg.Filter = "EPA SWMM Input File (*.inp)|*.inp"
            OpenDlg.Title = "Select Input File"
            If OpenDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' All parsed state and grid contents are cleared first, so a new file never mixes
                ' with the previous one.
                ConDic.Clear()
                CrdDic.Clear()
                SymDic.Clear()
                GonDic.Clear()
                VtxDic.Clear()
                DasDic.Clear()
                CatGrd.Rows.Clear()
                FldLst.Items.Clear()
                TblLst.Items.Clear()
                CatGrd.Columns.Clear()
                DatSet.Tables.Clear()
                Dim StaTim As Date = Now()
                Cursor = Cursors.WaitCursor
                ' The DataSet name is the file name without extension.
                DatSet.DataSetName = Path.GetFileNameWithoutExtension(OpenDlg.FileName)
                EchoString(ActEdt, "DS> Reading SWMM Input File ... ", False)
                GenSystem.DoEvents()
                Using ImpFil As New FileStream(OpenDlg.FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Using Reader As New StreamReader(ImpFil)
                        Dim CrdPnt As New Point3d()
                        Dim LinWrk As String = ""
                        Dim LinStr As String = ""
                        Dim LinLst As List(Of String)
                        Dim DilLst As List(Of String)
                        ' This local list shadows the form's TblLst control, which is why the
                        ' control is reached through Me.TblLst below.
                        Dim TblLst As New List(Of String)({"[CONDUITS]", "[JUNCTIONS]", "[SUBCATCHMENTS]"})
                        Do Until Reader.Peek < 0

                            ' Tabs become spaces so that column positions and the space splits
                            ' work the same for tab- and space-separated files.
                            LinStr = Reader.ReadLine.Trim.Replace(vbTab, Space(1))
                            ' A line rejected by IsInvalid ends the current section, and LinWrk is
                            ' reset so no later data line is taken as part of it.
                            If IsInvalid(LinStr) Then
                                LinWrk = ""

                            ElseIf LinStr.StartsWith("[") And LinStr.EndsWith("]") Then
                                ' Section names are compared in upper case, so for example
                                ' [Conduits] matches [CONDUITS].
                                LinWrk = LinStr.ToUpper
                                ' Leading blanks of the next line are consumed so that Peek sees
                                ' its first real character for the header test below.
                                Do While Reader.Peek = AscW(" "c) OrElse Reader.Peek = 9
                                    Reader.Read()
                                Loop
                                ' A table section is read only when a ";;" header block follows.
                                If TblLst.Contains(LinWrk) AndAlso Reader.Peek = AscW(";"c) Then

                                    Dim LinBuf As New List(Of String)
                                    ' Header lines are collected up to and including the dashed
                                    ' underline, whose dash runs give the column widths; ";;" is
                                    ' removed from every line, so all lines shift by the same two
                                    ' characters and stay aligned.
                                    Do Until LinStr.StartsWith(";;-")
                                        LinStr = Reader.ReadLine.Trim.Replace(vbTab, Space(1))
                                        LinBuf.Add(LinStr.Replace(";;", ""))
                                    Loop
                                    Dim TxtChr As New List(Of String)(LinBuf(LinBuf.Count - 1).Split(" "c))

                                    Dim TabNam As String = LinWrk.Replace("[", "").Replace("]", "")
                                    Dim LinTab As DataTable = DatSet.Tables.Add(TabNam)
                                    LinBuf.RemoveAt(LinBuf.Count - 1)
                                    Dim FldPos As Integer = 0
                                    Dim FldLen As Integer = 0
                                    For Each ColNam As String In TxtChr
                                        Dim ColTxt As String = ""
                                        ' Each dash run covers FldPos to FldLen inclusive. For
                                        ' example, a first run of 14 dashes reads characters 0
                                        ' through 14 of every header line, and the next field
                                        ' starts at 15.
                                        FldLen = FldPos + ColNam.Length
                                        For Each FldLin As String In LinBuf
                                            If FldLen < FldLin.Length Then
                                                ' The pieces from all header lines are joined, so a
                                                ' two-line caption such as "From" over "Node"
                                                ' becomes "FromNode" once StripSpaces runs.
                                                ColTxt += FldLin.Substring(FldPos, FldLen - FldPos + 1).Trim
                                            Else
                                                ColTxt += FldLin.Substring(FldPos).Trim
                                            End If
                                        Next
                                        ColTxt = StripSpaces(ColTxt)
                                        ' Node, outlet, rain gage and name columns hold text;
                                        ' every other column is typed Double, so a data value
                                        ' there must convert to a number.
                                        Select Case ColTxt.ToUpper
                                            Case "NAME", "FROMNODE", "INLETNODE", "OUTLET", "OUTLETNODE", "TONODE", "RAINGAGE"
                                                LinTab.Columns.Add(ColTxt, GetType(String))
                                            Case Else
                                                LinTab.Columns.Add(ColTxt, GetType(Double))
                                        End Select
                                        If LinWrk = "[SUBCATCHMENTS]" Then
                                            ' Only subcatchment columns are offered as label
                                            ' template fields.
                                            FldLst.Items.Add(ColTxt)
                                        End If
                                        FldPos = FldPos + ColNam.Length + 1
                                    Next
                                    ' Data rows are read until IsInvalid rejects a line; comment
                                    ' lines inside the block are skipped.
                                    Do
                                        LinStr = Reader.ReadLine.Trim.Replace(vbTab, Space(1))
                                        If GenStrings.IsValid(LinStr) AndAlso Not LinStr.StartsWith(";") Then
                                            DilLst = New List(Of String)(StripDouble(LinStr).Split(" "c))
                                            LinLst = Trimmed(DilLst)
                                            Dim LinRow As DataRow = LinTab.Rows.Add()
                                            For Clp As Integer = 0 To LinLst.Count - 1
                                                ' Values fill columns by position, so a row with
                                                ' fewer tokens leaves its trailing columns null.
                                                LinRow(Clp) = LinLst(Clp)
                                            Next
                                            If LinWrk = "[CONDUITS]" Then
                                                Dim StrPln As New GenStrings.StringPair()
                                                If LinTab.Columns.Contains("FromNode") Then
                                                    StrPln.Item1 = CStr(LinRow("FromNode"))
                                                ElseIf LinTab.Columns.Contains("InletNode") Then
                                                    StrPln.Item1 = CStr(LinRow("InletNode"))
                                                End If
                                                If LinTab.Columns.Contains("ToNode") Then
                                                    StrPln.Item2 = CStr(LinRow("ToNode"))
                                                ElseIf LinTab.Columns.Contains("OutletNode") Then
                                                    StrPln.Item2 = CStr(LinRow("OutletNode"))
                                                End If
                                                ' Conduit names must be unique, because
                                                ' Dictionary.Add throws on a repeated key.
                                                ConDic.Add(LinLst(0), StrPln)
                                            ElseIf LinWrk = "[SUBCATCHMENTS]" Then
                                                ' Subcatchment names must also be unique here; the
                                                ' third column value becomes the outlet lookup key.
                                                DasDic.Add(CStr(LinRow(0)), CStr(LinRow(2)))
                                            End If
                                        End If
                                    Loop Until IsInvalid(LinStr)

                                    ' Each parsed table is listed in the form's table selector for
                                    ' grid display.
                                    Me.TblLst.Items.Add(TabNam)

                                End If
                            ElseIf Not LinStr.StartsWith(";") Then
                                If LinWrk = "[COORDINATES]" Then
                                    DilLst = New List(Of String)(StripDouble(LinStr).Split(" "c))
                                    LinLst = Trimmed(DilLst)
                                    CrdPnt = New Point3d(ToDouble(LinLst(1)), ToDouble(LinLst(2)), 0)
                                    If Not CrdDic.ContainsKey(LinLst(0)) Then CrdDic.Add(LinLst(0), CrdPnt)
                                ElseIf LinWrk = "[POLYGONS]" Then
                                    DilLst = New List(Of String)(StripDouble(LinStr).Split(" "c))
                                    LinLst = Trimmed(DilLst)
                                    CrdPnt = New Point3d(ToDouble(LinLst(1)), ToDouble(LinLst(2)), 0)
                                    If Not GonDic.ContainsKey(LinLst(0)) Then GonDic.Add(LinLst(0), New List(Of Point3d))
                                    If Not GonDic(LinLst(0)).Contains(CrdPnt) Then GonDic(LinLst(0)).Add(CrdPnt)
                                ElseIf LinWrk = "[SYMBOLS]" Then
                                    DilLst = New List(Of String)(StripDouble(LinStr).Split(" "c))
                                    LinLst = Trimmed(DilLst)
                                    CrdPnt = New Point3d(ToDouble(LinLst(1)), ToDouble(LinLst(2)), 0)
                                    If Not SymDic.ContainsKey(LinLst(0)) Then SymDic.Add(LinLst(0), CrdPnt)
                                ElseIf LinWrk = "[VERTICES]" Then
                                    DilLst = New List(Of String)(StripDouble(LinStr).Split(" "c))
                                    LinLst = Trimmed(DilLst)
                                    CrdPnt = New Point3d(ToDouble(LinLst(1)), ToDouble(LinLst(2)), 0)
                                    If Not VtxDic.ContainsKey(LinLst(0)) Then VtxDic.Add(LinLst(0), New List(Of Point3d))
                                    If Not VtxDic(LinLst(0)).Contains(CrdPnt) Then VtxDic(LinLst(0)).Add(CrdPnt)
                                End If
                            End If
                        Loop
                        Reader.Close()
                    End Using
                    ImpFil.Close()
                End Using
                EchoString(ActEdt, "DS> Reading SWMM Input File ... " & Now().Subtract(StaTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                GenSystem.DoEvents()
                FilNam.Text = OpenDlg.FileName
                ' Setting the selector's text to SUBCATCHMENTS selects that table when it is
                ' listed, which fills the grid through TblLst_SelectedIndexChanged.
                Me.TblLst.Text = "SUBCATCHMENTS"
                Me.Cursor = Cursors.Default
                ' Accept is enabled only after a file has been read, so Accept_Click always works
                ' on parsed data.
                Me.Accept.Enabled = True
            End If
        End Using

    End Sub

    Private Sub FldIns_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles FldIns.Click

        Dim FldNam As String = "<" & Me.FldLst.Text & ">"
        ' The field token goes through the clipboard to be pasted at the caret, which replaces the
        ' clipboard contents. The surrounding brackets are not part of the token that Accept_Click
        ' replaces, so they stay in the label around the value.
        My.Computer.Clipboard.SetText("[" & FldNam & "]")
        Me.LabTpl.Focus()
        Me.LabTpl.Paste()

    End Sub

    Private Sub MainForm_FormClosing( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' These four values are restored by MainForm_Load under the same key and names.
        Call RegPutValue("C3DTools", ObjKey, "AliOpt", Me.AliLst.SelectedIndex)
        Call RegPutValue("C3DTools", ObjKey, "CatSiz", Me.CatSiz.Text)
        Call RegPutValue("C3DTools", ObjKey, "ConSiz", Me.ConSiz.Text)
        Call RegPutValue("C3DTools", ObjKey, "LabTpl", Me.LabTpl.Text)

    End Sub

    Private Sub MainForm_Load( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)

        ' The defaults give a two-line label of name and area, MiddleCenter alignment, and sizes
        ' 50 and 20.
        Me.LabTpl.Text = RegGetValue("C3DTools", ObjKey, "LabTpl", "<Name>" & vbNewLine & "<Area>")
        Me.AliLst.SelectedIndex = RegGetValue("C3DTools", ObjKey, "AliOpt", 4)
        Me.CatSiz.Text = RegGetValue("C3DTools", ObjKey, "CatSiz", "50.0")
        Me.ConSiz.Text = RegGetValue("C3DTools", ObjKey, "ConSiz", "20.0")
        Me.DrwGeo = New List(Of String)({
            "AcDbPolyline"})

    End Sub

    Private Sub ShoHlp_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub TblLst_SelectedIndexChanged( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TblLst.SelectedIndexChanged

        ' The grid shows the DataTable whose name matches the selector's text.
        FillFromData(Me.CatGrd, DatSet.Tables.Item(Me.TblLst.Text))
        Me.CatGrd.AutoResizeColumns()
        Me.CatGrd.AllowUserToAddRows = False
        Me.TblLbl.Text = ToCase(Me.TblLst.Text, GenStrings.CaseMethod.ProperCase) & ":"

    End Sub

    Private Sub TbrBro_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TbrBro.Click

        ' The export buttons act on whatever table the grid currently shows.
        SupExtDataGrid.SendToBrowser(Me.CatGrd)

    End Sub

    Private Sub TbrCpy_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TbrCpy.Click

        SupExtDataGrid.SendToClipboard(Me.CatGrd)

    End Sub

    Private Sub TbrExl_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TbrExl.Click

        SupExtDataGrid.SendToExcel(Me.CatGrd, False)

    End Sub

    Private Sub TbrSav_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TbrSav.Click

        SendToFile(Me.CatGrd)

    End Sub

    Private Sub TbrTbl_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TbrTbl.Click

        SendToTable(Me.CatGrd)

    End Sub

    Private Sub TbrWrd_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles TbrWrd.Click

        SupExtDataGrid.SendToWord(Me.CatGrd, False)

    End Sub

End Class
