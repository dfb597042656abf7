' A form that moves drawing geometry between the active AutoCAD drawing and a file geodatabase
' folder by way of two helper executables that exchange a temporary XSD/XML DataSet pair. For
' import, FilSel_Click runs the import helper on a chosen folder, reads the resulting DataSet into
' the shared DatSet field and lists its tables in ImpGrd; Accept_Click then hands the checked
' table names to ComSupport.DrawDataSet. For export, ExpSel_Click groups a user selection by layer
' and entity kind into ExpDic and ExtDic, and Accept_Click turns those groups into a DataSet,
' writes it to temp and runs the export helper. MainForm_Load unpacks the helpers into the temp
' folder and MainForm_FormClosing deletes them, so both actions depend on the form having loaded.
#Region " Imports "
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports System.Data.OleDb
Imports System.IO
#End Region
Public Class MapFileGdb

#Region " Private Code "

  ''' <summary>
  ''' Drawing coordinate-system alias read in MainForm_Load; it feeds every EPSG lookup, so an
  ''' invalid value hides the coordinate-system column and disables ImpSys.
  ''' </summary>
  Private DwgCod As String = ""
  ''' <summary>
  ''' Key used both as the registry section for saved form settings and as the help topic passed to
  ''' ShowHelp.
  ''' </summary>
  Private ObjKey As String = "MapFilGdb"
  ''' <summary>
  ''' Import DataSet filled by FilSel_Click and consumed by the import branch of Accept_Click; Reset
  ''' clears it before each read, so only the latest extraction is ever drawn.
  ''' </summary>
  Private DatSet As New DataSet
  ''' <summary>
  ''' Combined 3D extents per export group key, kept in step with ExpDic and written into the
  ''' _ALLPRJ_ bounds columns.
  ''' </summary>
  Private ExtDic As New Dictionary(Of String, Extents3d)
  ''' <summary>
  ''' Export groups keyed by upper-cased layer name plus a kind suffix (_BI, _CI, _PT, _PL, _PG),
  ''' each holding the ObjectIds gathered by the last successful selection.
  ''' </summary>
  Private ExpDic As New Dictionary(Of String, List(Of ObjectId))


  ''' <summary>
  ''' Behaves by active tab: the import page draws checked tables, the export page builds and ships
  ''' a DataSet; both close the form on success and leave it open with a message otherwise.
  ''' </summary>
  Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
    Select Case TabCon.SelectedTab.Name
      Case "ImpPag"
        ' Column 0 is the check box and column 1 the table name, as filled in FilSel_Click.
        If Not ImpGrd.RowCount = 0 Then
          Dim SelTbl As New List(Of String)
          For Row As Integer = 0 To ImpGrd.RowCount - 1
            If ImpGrd.Item(0, Row).Value = True Then
              Dim LayNam As String = ImpGrd.Item(1, Row).Value
              SelTbl.Add(ImpGrd.Item(1, Row).Value)
            End If
          Next Row
          ' The extents and zoom check boxes are passed through as-is; if no row is checked an
          ' empty list is still sent.
          ComSupport.DrawDataSet(DatSet, SelTbl, ImpExt.Checked, ImpZom.Checked)
          Close()
        Else
          MsgBox("Nothing To Do!", MsgBoxStyle.Exclamation, Text)
        End If
      Case "ExpPag"
        ' ExpGrd only has rows after ExpSel_Click found at least one supported entity.
        If ExpGrd.RowCount <> 0 Then
          If GenStrings.IsValid(FilFol.Text) Then
            Dim DtmNow As Date = Now
            ' Local DataSet that shadows the import field, so an export never disturbs what the
            ' import page loaded.
            Dim DatSet As New DataSet
            DatSet.DataSetName = Path.GetFileNameWithoutExtension(FilFol.Text)
            ' _ALLPRJ_ holds one row per exported group with its bounds, shape kind, object count
            ' and EPSG code; the helper reads it as the table directory.
            Dim AllPrj As DataTable = DatSet.Tables.Add
            AllPrj.TableName = "_ALLPRJ_"
            AllPrj.Columns.Add("TblNam", GetType(String))
            AllPrj.Columns.Add("EasMin", GetType(Double))
            AllPrj.Columns.Add("EasMax", GetType(Double))
            AllPrj.Columns.Add("NorMin", GetType(Double))
            AllPrj.Columns.Add("NorMax", GetType(Double))
            AllPrj.Columns.Add("ElvMin", GetType(Double))
            AllPrj.Columns.Add("ElvMax", GetType(Double))
            AllPrj.Columns.Add("ShpTyp", GetType(String))
            AllPrj.Columns.Add("RowCnt", GetType(Integer))
            AllPrj.Columns.Add("EpsCod", GetType(Integer))
            ' _ALLPTS_ is a single shared vertex table; each object table row points into it
            ' through a 1-based _CRDBEG_/_CRDEND_ range stored in column I.
            Dim AllPts As DataTable = DatSet.Tables.Add
            AllPts.TableName = "_ALLPTS_"
            AllPts.Columns.Add("I", GetType(Integer))
            AllPts.Columns.Add("X", GetType(Double))
            AllPts.Columns.Add("Y", GetType(Double))
            AllPts.Columns.Add("Z", GetType(Double))
            '
            EchoString(ActEdt(), "DS> Evaluating Geometry ... ", False)
            GenSystem.DoEvents()
            '

            Dim CurDb As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            ' One read transaction spans all groups, because every ObjectId is opened with
            ' GetObject inside the loop.
            Using ActTrn As Transaction = ActDbs().TransactionManager.StartTransaction
              For Each LayDic As KeyValuePair(Of String, List(Of ObjectId)) In ExpDic
                Dim LayNam As String = LayDic.Key
                ' The last two characters of the key are the kind suffix, e.g. "ROADS_PL" gives
                ' "PL".
                Dim ExpTyp As String = LayNam.Substring(LayNam.Length - 2)
                Dim LayOid As List(Of ObjectId) = LayDic.Value
                ' ExtDic always has a matching key because ExpSel_Click adds to both dictionaries
                ' for each grouped object.
                Dim MinMax As Extents3d = ExtDic.Item(LayNam)

                Dim CurRow As DataRow = AllPrj.Rows.Add
                CurRow("TblNam") = LayNam
                CurRow("EasMin") = MinMax.MinPoint.X
                CurRow("EasMax") = MinMax.MaxPoint.X
                CurRow("NorMin") = MinMax.MinPoint.Y
                CurRow("NorMax") = MinMax.MaxPoint.Y
                CurRow("ElvMin") = MinMax.MinPoint.Z
                CurRow("ElvMax") = MinMax.MaxPoint.Z
                CurRow("RowCnt") = LayOid.Count
                ' Kinds without a case leave ShpTyp as DBNull; block inserts, circles and points
                ' all export as Point.
                Select Case ExpTyp
                  Case "BI", "CI", "PT"
                    CurRow("ShpTyp") = "Point"
                  Case "PL"
                    CurRow("ShpTyp") = "Polyline"
                  Case "PG"
                    CurRow("ShpTyp") = "Polygon"
                  Case Else
                End Select
                CurRow("EpsCod") = Project.FindEpsgFromAlias(DwgCod)

                ' Each group also gets its own table, named after the key, holding one row per
                ' object.
                Dim ObjTbl As DataTable = DatSet.Tables.Add
                ObjTbl.TableName = LayNam
                ObjTbl.Columns.Add("_CRDBEG_", GetType(Integer))
                ObjTbl.Columns.Add("_CRDEND_", GetType(Integer))
                ObjTbl.Columns.Add("ObjHndVal", GetType(Integer))
                ObjTbl.Columns.Add("ObjElvVal", GetType(Double))
                ' Only circle groups carry a radius column, so circles can be rebuilt from their
                ' centre point.
                If ExpTyp = "CI" Then
                  ObjTbl.Columns.Add("CirRadVal", GetType(Double))
                End If
                ' Attribute columns come from the extended data across all objects in the group,
                ' so every row can take any key found on any member.
                Dim GrpDes As List(Of GenDataTable.DataField) = ExtendedFields(LayOid)
                For Each GrpFld As GenDataTable.DataField In GrpDes
                  Select Case GrpFld.FldTyp
                    Case "C"
                      ObjTbl.Columns.Add(GrpFld.FldNam, GetType(String))
                    Case "F"
                      ObjTbl.Columns.Add(GrpFld.FldNam, GetType(Double))
                    Case "N"
                      ObjTbl.Columns.Add(GrpFld.FldNam, GetType(Double))
                  End Select
                Next GrpFld
                '

                For Each CurOid As ObjectId In LayOid
                  ' Every object row is created before its geometry is known, and its handle value
                  ' is stored so the object can be traced back.
                  Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForRead)
                  Dim CurRow1 As DataRow = ObjTbl.Rows.Add()
                  CurRow1("ObjHndVal") = CurEnt.ObjectId.Handle.Value
                  Select Case ExpTyp
                    Case "BI", "CI", "PT"
                      Dim CurPnt As Point3d = Nothing
                      Dim CrdBeg1 As Integer
                      Dim NewRow As DataRow
                      Select Case ExpTyp
                        Case "BI"
                          Dim CurBlk As BlockReference = DirectCast(CurEnt, BlockReference)
                          CurPnt = CurBlk.Position
                        Case "CI"
                          Dim CurCrl As Circle = DirectCast(CurEnt, Circle)
                          CurRow1("CirRadVal") = CurCrl.Radius
                          CurPnt = CurCrl.Center
                        Case "PT"
                          Dim CurPtr As DBPoint = DirectCast(CurEnt, DBPoint)
                          CurPnt = CurPtr.Position
                        Case Else
                      End Select
                      CurRow1("ObjElvVal") = CurPnt.Z
                      ' A point kind uses exactly one vertex, so begin and end are equal; with 5
                      ' vertices already in _ALLPTS_ the new point gets index 6 for both.
                      CrdBeg1 = AllPts.Rows.Count + 1
                      CurRow1("_CRDBEG_") = CrdBeg1
                      CurRow1("_CRDEND_") = CrdBeg1
                      NewRow = AllPts.Rows.Add
                      NewRow("I") = CrdBeg1
                      NewRow("X") = CurPnt.X
                      NewRow("Y") = CurPnt.Y
                      NewRow("Z") = CurPnt.Z
                    Case "PL", "PG"
                      ' IsClose is read but the kind was already fixed by the suffix chosen in
                      ' ExpSel_Click.
                      Dim IsClose As Boolean = SupExtEntity.IsClosed(CurEnt)
                      Dim CurPts As List(Of Point3d) = SupExtEntity.Points(CurEnt, -1)
                      ' For polygons the last point SupExtEntity.Points returns is dropped before
                      ' the range is computed.
                      If ExpTyp = "PG" Then CurPts.RemoveAt(CurPts.Count - 1)
                      ' Worked example: with 5 vertices already written and 3 points left,
                      ' _CRDBEG_ is 6, _CRDEND_ is 8 and the loop writes I = 6, 7, 8.
                      Dim CrdBeg1 As Integer = AllPts.Rows.Count + 1

                      CurRow1("_CRDBEG_") = CrdBeg1
                      CurRow1("_CRDEND_") = CrdBeg1 + CurPts.Count - 1
                      ' Elevation comes from the first vertex, so it assumes CurPts is not empty.
                      CurRow1("ObjElvVal") = CurPts(0).Z
                      For Each CurPnt As Point3d In CurPts
                        Dim NewRow As DataRow = AllPts.Rows.Add
                        NewRow("I") = CrdBeg1
                        NewRow("X") = CurPnt.X
                        NewRow("Y") = CurPnt.Y
                        NewRow("Z") = CurPnt.Z
                        CrdBeg1 += 1
                      Next
                    Case Else
                  End Select
                  ' Attribute keys must match the columns added from ExtendedFields, since each
                  ' key is written straight into a column of that name.
                  Dim ObjAtr As Dictionary(Of String, String) = SupExtEntity.GetExtended(CurEnt, "DSMW_XDATA")
                  For Each KeyVal As KeyValuePair(Of String, String) In ObjAtr
                    CurRow1(KeyVal.Key) = KeyVal.Value
                  Next KeyVal
                Next CurOid
              Next LayDic
              ActTrn.Commit()
            End Using
            ' Timing is measured from DtmNow set before the geometry pass.
            EchoString(ActEdt(), "DS> Evaluating Geometry ... " & Now.Subtract(DtmNow).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()
            ' Both helpers share this fixed temp base name, and each receives it without an
            ' extension and works with the .xsd/.xml pair beside it.
            Dim TmpFil As String = Path.GetTempPath & "tempfile"
            Dim XsdFil As String = TmpFil & ".xsd"
            Dim XmlFil As String = TmpFil & ".xml"
            DatSet.WriteXmlSchema(XsdFil)
            DatSet.WriteXml(XmlFil)
            '
            Cursor = Cursors.WaitCursor
            Dim ShpDes As String = GenStrings.SplitLast(FilFol.Text, "\")
            EchoString(ActEdt(), "DS> Preparing FileGeodatabase [" & ShpDes & "] ... ", False)
            GenSystem.DoEvents()
            Using CurPrc As New Process
              With CurPrc
                ' Standard output is redirected but never read, and WaitForExit blocks the form
                ' until the helper ends.
                .StartInfo.UseShellExecute = False ' It is not possible to launch Win32 Executable with UseShellExecute = True
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                ' Argument order for export is temp base first and output folder second, the
                ' reverse of the import call in FilSel_Click.
                .StartInfo.Arguments = GenStrings.InQuotes(TmpFil, """") & " " & GenStrings.InQuotes(FilFol.Text, """")
                .StartInfo.FileName = ExpFil
                .Start()
                .WaitForExit()
              End With
            End Using
            ' DtmNow is not reset, so this figure includes the geometry pass as well.
            EchoString(ActEdt(), "DS> Preparing FileGeodatabase [" & ShpDes & "] ... " & Now.Subtract(DtmNow).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()
            Cursor = Cursors.Default
            ' Temp files are kept while a debugger is attached so the exchanged DataSet can be
            ' inspected.
            If Not Debugger.IsAttached Then
              File.Delete(XsdFil)
              File.Delete(XmlFil)
            End If
            DatSet = Nothing
            Close()
          Else
            MsgBox("No Output Folder Designated!", MsgBoxStyle.Exclamation, Text)
        End If
      Else
        MsgBox("Nothing To Do!", MsgBoxStyle.Exclamation, Text)
      End If
    End Select
  End Sub
  ''' <summary>
  ''' Closing still runs MainForm_FormClosing, which saves settings and removes the helper files.
  ''' </summary>
  Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
    Close()
  End Sub
  ''' <summary>
  ''' Sets the check column for every export row; ExpNon_Click clears them.
  ''' </summary>
  Private Sub ExpAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExpAll.Click
    For Row As Integer = 0 To ExpGrd.Rows.Count - 1
      ExpGrd.Item(0, Row).Value = True
    Next Row
  End Sub
  Private Sub ExpNon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExpNon.Click
    For Row As Integer = 0 To ExpGrd.Rows.Count - 1
      ExpGrd.Item(0, Row).Value = False
    Next Row
  End Sub
  ''' <summary>
  ''' The form is hidden so the user can pick in the drawing and is shown again whatever the prompt
  ''' result.
  ''' </summary>
  Private Sub ExpSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExpSel.Click
    FormHide(ActEdt(), Me, False)
    Dim ActSlt As PromptSelectionResult = ActEdt.GetSelection
    ' Any status other than OK leaves the previous groups and grid untouched.
    Select Case ActSlt.Status
      Case PromptStatus.OK
        ExpDic.Clear()
        ExtDic.Clear()
        ' EPSG code is looked up once and shown on every row, since all groups share the drawing's
        ' system.
        Dim EpsCod As Integer = Project.FindEpsgFromAlias(DwgCod)
        Dim AllOid As New List(Of ObjectId)(ActSlt.Value.GetObjectIds)
        ExpRes.Text = "(" & Format(AllOid.Count, "") & ") Objects Selected"
        Dim CurDb As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using ActTrn As Transaction = ActDbs().TransactionManager.StartTransaction
          For Each CurOid As ObjectId In AllOid
            Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForRead)
            '
            Dim LayNam As String = CurEnt.Layer.ToUpper
            Dim IsClose As Boolean = SupExtEntity.IsClosed(CurEnt)
            ' Only these four type names are grouped; anything else is skipped with Continue For.
            Select Case GenStrings.SplitLast(CurEnt.GetType.ToString, "")
              Case "BlockReference"
                Dim CurBlk As BlockReference = CurEnt
                ' The block definition is opened but only the insert position is used later.
                Dim CurBtr As BlockTableRecord = CurBlk.BlockTableRecord.GetObject(OpenMode.ForRead)
                LayNam &= "_BI"
              Case "Circle"
                LayNam &= "_CI"
              Case "DBPoint"
                LayNam &= "_PT"
              Case "Polyline"
                ' Closed polylines become polygon groups and open ones polyline groups, so one
                ' layer can yield both ROADS_PG and ROADS_PL.
                LayNam &= IIf(IsClose, "_PG", "_PL")
              Case Else
                Continue For
            End Select

            If Not ExpDic.ContainsKey(LayNam) Then
              ' The first object of a key starts its list; later ones append to it.
              ExpDic.Add(LayNam, SupExtObjectId.ToList(CurOid))
            Else
              ExpDic.Item(LayNam).Add(CurOid)
            End If
            If Not ExtDic.ContainsKey(LayNam) Then
              ExtDic.Add(LayNam, CurEnt.GeometricExtents)
            Else
              Dim CurExt As Extents3d = ExtDic.Item(LayNam)
              CurExt.AddExtents(CurEnt.GeometricExtents)
              ExtDic.Item(LayNam) = CurExt
            End If
          Next CurOid
          ActTrn.Commit()
        End Using
        ' Grid rows are rebuilt from ExpDic with the check box set, then sorted by the name column
        ' in ascending order.
        ExpGrd.Rows.Clear()
        For Each DicEnt As KeyValuePair(Of String, List(Of ObjectId)) In ExpDic
          Dim ExpTyp As String = OutputType(DicEnt.Key)
          ExpGrd.Rows.Add(True, DicEnt.Key, DicEnt.Value.Count, ExpTyp, EpsCod, DwgCod)
        Next DicEnt
        SupExtDataGrid.Sort(ExpGrd, 1, "A")
        ExpGrd.CurrentCell = Nothing

    End Select
    FormShow(ActEdt(), Me, False)
  End Sub
  ''' <summary>
  ''' On the import page choosing a folder triggers extraction at once; on the export page it only
  ''' records the output folder.
  ''' </summary>
  Private Sub FilSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FilSel.Click
    Select Case TabCon.SelectedTab.Name
      Case "ImpPag"
        Using CurBrs As New FolderBrowserDialog
          With CurBrs
            .Description = "Select Folder"
            .ShowNewFolderButton = False
            .SelectedPath = FilFol.Text
            Dim CurRes As DialogResult = CurBrs.ShowDialog
            Select Case CurRes
              Case DialogResult.OK
                FilFol.Text = CurBrs.SelectedPath
                '
                Dim RcdDes As String = GenStrings.SplitLast(FilFol.Text, "\")
                '
                Dim TmpFil As String = Path.GetTempPath & "tempfile"
                Dim XsdFil As String = TmpFil & ".xsd"
                Dim XmlFil As String = TmpFil & ".xml"
                ' Stale temp files are removed first so the File.Exists check below reflects only
                ' this run of the helper.
                File.Delete(XsdFil)
                File.Delete(XmlFil)
                '
                Dim DtmNow As Date = Now
                Cursor = Cursors.WaitCursor
                EchoString(ActEdt(), "DS> Extracting [" & RcdDes & "] ... ", False)
                GenSystem.DoEvents()
                Using CurPrc As New Process
                  With CurPrc
                    .StartInfo.UseShellExecute = False ' It is not possible to launch Win32 Executable with UseShellExecute = True
                    .StartInfo.RedirectStandardOutput = True
                    .StartInfo.CreateNoWindow = True
                    ' Import arguments are the source folder first and the temp base second.
                    .StartInfo.Arguments = GenStrings.InQuotes(FilFol.Text, """") & " " & GenStrings.InQuotes(TmpFil, """")
                    .StartInfo.FileName = ImpFil
                    .Start()
                    .WaitForExit()
                  End With
                End Using
                EchoString(ActEdt(), "DS> Extracting [" & RcdDes & "] ... " & Now.Subtract(DtmNow).TotalSeconds.ToString("0.0000 Seconds"), True)
                GenSystem.DoEvents()
                Cursor = Cursors.Default
                GenSystem.DoEvents()
                ' Both files must exist; otherwise the helper is taken to have failed and a
                ' message is shown.
                If File.Exists(XsdFil) AndAlso File.Exists(XmlFil) Then
                  DtmNow = Now
                  Cursor = Cursors.WaitCursor
                  EchoString(ActEdt(), "DS> Listing Extracted Tables ... ", False)
                  GenSystem.DoEvents()
                  ' Reset discards the previous schema and data before the new schema is read,
                  ' which must come before ReadXml so column types are applied.
                  DatSet.Reset()
                  DatSet.ReadXmlSchema(XsdFil)
                  DatSet.ReadXml(XmlFil)

                  ImpGrd.Rows.Clear()
                  Dim AllPrj As DataTable = DatSet.Tables.Item("_ALLPRJ_")
                  For Each AllRow As DataRow In AllPrj.Rows
                    ' An EPSG code of "0" is shown blank with no coordinate system; any other
                    ' value is converted to find its alias.
                    Dim EpsCod As String = AllRow.Item("EpsCod")
                    Dim CrdSys As String = ""
                    If Not EpsCod = "0" Then
                      CrdSys = Project.FindAliasFromEpsg(CInt(EpsCod))
                    Else
                      EpsCod = ""
                    End If
                    ' Column order here (check, name, shape, EPSG, system) is what Accept_Click
                    ' and ImpSys_Click index into.
                    ImpGrd.Rows.Add(True, AllRow.Item("TblNam"), AllRow.Item("ShpTyp"), EpsCod, CrdSys)
                  Next AllRow

                  If Not Debugger.IsAttached Then
                    File.Delete(XsdFil)
                    File.Delete(XmlFil)
                  End If
                  ActEdt.UpdateScreen()
                  GenSystem.DoEvents()
                  EchoString(ActEdt(), "DS> Listing Extracted Tables ... " & Now.Subtract(DtmNow).TotalSeconds.ToString("0.0000 Seconds"), True)
                  GenSystem.DoEvents()
                  Cursor = Cursors.Default
                  GenSystem.DoEvents()
                Else
                  MsgBox("Error Reading Source FileGBD Folder", MsgBoxStyle.Exclamation, Text)
                End If
            End Select
          End With
        End Using
        ' Clearing the current cell removes the default highlight on the first row.
        ImpGrd.CurrentCell = Nothing

      Case "ExpPag"
        Using CurBrs As New FolderBrowserDialog
          With CurBrs
            .Description = "Output Folder"
            .ShowNewFolderButton = True
            Dim CurRes As DialogResult = CurBrs.ShowDialog
            Select Case CurRes
              Case DialogResult.OK
                FilFol.Text = CurBrs.SelectedPath
                '
            End Select
          End With
        End Using
    End Select
    GenSystem.DoEvents()
  End Sub
  Private Sub ImpAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImpAll.Click
    For Row As Integer = 0 To ImpGrd.Rows.Count - 1
      ImpGrd.Item(0, Row).Value = True
    Next Row
  End Sub
  Private Sub ImpNon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImpNon.Click
    For Row As Integer = 0 To ImpGrd.Rows.Count - 1
      ImpGrd.Item(0, Row).Value = False
    Next Row
  End Sub
  ''' <summary>
  ''' Applies one chosen coordinate system to the selected import rows, writing the EPSG code to
  ''' column 3 and the alias to column 4; an empty choice changes nothing.
  ''' </summary>
  Private Sub ImpSys_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImpSys.Click
    Dim CurSys As String = Project.SelectSystem("")
    If CurSys.Length > 0 Then
      For CurRow As Integer = 0 To ImpGrd.RowCount - 1
        If ImpGrd.Rows.Item(CurRow).Selected Then
          ImpGrd.Item(3, CurRow).Value = Project.FindEpsgFromAlias(CurSys)
          ImpGrd.Item(4, CurRow).Value = CurSys
        End If
      Next CurRow
    End If
  End Sub
  ''' <summary>
  ''' Saves the import options and the last tab, then deletes the helper files that MainForm_Load
  ''' unpacked.
  ''' </summary>
  Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    ' Always Executed
    GenRegistry.RegPutValue("C3DTools", ObjKey, "ImpExt", ImpExt.Checked)
    GenRegistry.RegPutValue("C3DTools", ObjKey, "ImpZom", ImpZom.Checked)
    GenRegistry.RegPutValue("C3DTools", ObjKey, "LstPag", TabCon.SelectedTab.Name)
    ' Cleanup Environment ...
    File.Delete(ExpFil)
    File.Delete(ExpFil & ".config")
    File.Delete(ImpFil)
    File.Delete(ImpFil & ".config")
    File.Delete(WrpFil)
    File.Delete(DllFil)
  End Sub
  ''' <summary>
  ''' Restores saved settings, reads the drawing's coordinate system and unpacks the helpers, which
  ''' both Accept_Click and FilSel_Click need.
  ''' </summary>
  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppUseBlu)
    If Not Debugger.IsAttached Then Text = "C3DTools " & Text
    '
    ImpExt.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ImpExt", True)
    ImpZom.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ImpZom", False)
    Dim LstPag As String = GenRegistry.RegGetValue("C3DTools", ObjKey, "LstPag", "ImpPag")
    ' The saved tab name must match a tab page key; "ImpPag" is the default.
    TabCon.SelectedTab = TabCon.TabPages(LstPag)
    ' DwgCodeGet runs inside a transaction, and its result decides whether coordinate-system
    ' features stay enabled.
    Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
      DwgCod = Project.DwgCodeGet
      If GenStrings.IsValid(DwgCod) Then
        Dim CurPdr As Project.PrjDatRec = Project.SystemDetails(DwgCod)
        Text &= " - " & Project.DisplayDescription(CurPdr)
      Else
        ImpGrd.Columns.Item("CrdSys").Visible = False
        ImpSys.Enabled = False
      End If
      ActTrn.Commit()
    End Using
    GenSystem.DoEvents()
    ' Decompress The Embedded Support Binary ...
    Dim ExeFil As String = My.Application.Info.DirectoryPath & "\SupportExec.bin"
    GenCompression.DecompressFile(ExeFil, Path.GetFileName(ExpFil), IO.Path.GetTempPath)
    GenCompression.DecompressFile(ExeFil, Path.GetFileName(ExpFil & ".config"), IO.Path.GetTempPath)
    GenCompression.DecompressFile(ExeFil, Path.GetFileName(ImpFil), IO.Path.GetTempPath)
    GenCompression.DecompressFile(ExeFil, Path.GetFileName(ImpFil & ".config"), IO.Path.GetTempPath)
    GenCompression.DecompressFile(ExeFil, Path.GetFileName(WrpFil), IO.Path.GetTempPath)
    GenCompression.DecompressFile(ExeFil, Path.GetFileName(DllFil), IO.Path.GetTempPath)
    '
    FilFol.Text = DwgPath(ActEdt)
    If Debugger.IsAttached Then ' Developement Override ...
      FilFol.Text = "D:\UserData\Doe, Jane\2020SampleParcels.gdb"
    End If

  End Sub
  Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt, ObjKey)
  End Sub

  ''' <summary>
  ''' Gathers, per attribute key, the values found in the group's extended data and lets
  ''' GenDataTable.FieldAnalyze decide each column's name and type code (C, F or N).
  ''' </summary>
  Private Function ExtendedFields(ByVal OidLst As List(Of ObjectId)) As List(Of GenDataTable.DataField)
    ' The dictionary ignores case, so the upper-cased lookups below still find keys first added in
    ' mixed case.
    Dim ObjAtr As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
    For Each CurOid As ObjectId In OidLst
      Dim CurEnt As Entity = CurOid.GetObject(OpenMode.ForRead)
      Dim ExtDic As Dictionary(Of String, String) = SupExtEntity.GetExtended(CurEnt, "DSMW_XDATA")
      For Each KeyVal As KeyValuePair(Of String, String) In ExtDic
        If ObjAtr.ContainsKey(KeyVal.Key) Then
          Dim NewLst As List(Of String) = ObjAtr.Item(KeyVal.Key.ToUpper)
          NewLst.Add(KeyVal.Value)
          ObjAtr.Item(KeyVal.Key.ToUpper) = NewLst
        Else
          ' A key seen for the first time starts its list from GenStrings.ToList on that first
          ' value; later values are appended one by one.
          ObjAtr.Add(KeyVal.Key, GenStrings.ToList(KeyVal.Value, ","))
        End If
      Next KeyVal
    Next CurOid
    ExtendedFields = GenDataTable.FieldAnalyze(ObjAtr)
  End Function
  ''' <summary>
  ''' Maps a group key to the shape label shown in ExpGrd, taking the text after the last
  ''' underscore; unknown suffixes show "???".
  ''' </summary>
  Private Function OutputType(ByVal LayNam As String) As String
    OutputType = "???"
    Dim ExpTyp As String = LayNam.Substring(LayNam.LastIndexOf("_") + 1)
    Select Case ExpTyp
      Case "BI", "CI"
        OutputType = "Point"
      Case "PL"
        OutputType = "Polyline"
      Case "PG"
        OutputType = "Polygon"
      Case "PT"
        OutputType = "Point"
      Case Else
    End Select
  End Function
#End Region
#Region " Constructor - Destructor "
  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub
#End Region
#Region " Private Member-Variables "
  ''' <summary>
  ''' Helper paths in the temp folder; the same names are unpacked on load and deleted on close.
  ''' </summary>
  Private ExpFil As String = Path.GetTempPath & "FileGDBEXP.exe"
  Private ImpFil As String = Path.GetTempPath & "FileGDBIMP.exe"
  Private WrpFil As String = Path.GetTempPath & "Esri.FileGDBAPI.dll"
  Private DllFil As String = Path.GetTempPath & "FileGDBAPI.dll"
#End Region
End Class
