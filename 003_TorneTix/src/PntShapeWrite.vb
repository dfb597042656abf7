' Exports a chosen point group to an ESRI point shapefile set: a .shp geometry file, a .shx index,
' a .dbf attribute table, and a .prj file when a projection string is available. Choosing a group
' in GrpLst loads PntLst and fills FldGrd with one row per field, holding an include flag, the
' source field, an output column name of at most 10 characters, and a type. SelAll and SelNon then
' adjust the include flags. Accept_Click checks the chosen names, writes the geometry and index
' byte by byte with BinaryWriter, and builds a DataTable row for each point alongside, so the .dbf
' rows follow the order of the shape records. The output path comes from ShpSel, which limits the
' base name to 8 characters.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp
Imports Forms = System.Windows.Forms

Public Class PntShapeWrite
    ''' <summary>
    ''' Points of the currently selected group, filled by GrpLst_SelectedIndexChanged and read by
    ''' Accept_Click for both geometry and attributes, so the record order in every output file
    ''' follows this list.
    ''' </summary>
    Private PntLst As List(Of SurveyPoint)
    ''' <summary>
    ''' Key passed to ShowHelp to pick this form's help topic.
    ''' </summary>
    Private ObjKey As String = "PntShpWrt"
    ''' <summary>
    ''' Writes .shp, .shx, .dbf and .prj in that order; the index offsets assume every .shp record
    ''' is 28 bytes, so a change to the record layout must be made in both loops.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If OutFil.Text.Trim.Length > 0 Then
            Dim ErrVal As Integer = 0
            Dim Fnames As New List(Of String)
            ' Only included rows are checked: a repeated column name sets ErrVal to 1 and a name
            ' over 10 characters sets it to 2. Whichever problem is found last decides the
            ' message, and nothing is written while either one holds.
            For I As Integer = 0 To FldGrd.RowCount - 1
                Dim Incld As Boolean = CBool(FldGrd.Item("FldInc", I).Value)
                Dim Fhdrs As String = FldGrd.Item("FldHdr", I).Value.ToString
                Dim Fnams As String = FldGrd.Item("FldNam", I).Value.ToString
                If Incld Then
                    If Fnames.Contains(Fnams) Then ErrVal = 1
                    If Fnams.Length > 10 Then ErrVal = 2
                    Fnames.Add(Fnams)
                End If
            Next
            If ErrVal = 0 Then
                ' The transaction covers reading point data and deleting the temporary group, and
                ' is committed whether or not the group had points.
                Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    If PntLst.Count > 0 Then
                        Dim AttTab As New System.Data.DataTable
                        AttTab.TableName = Path.GetFileNameWithoutExtension(OutFil.Text)
                        ' Maps each output column name to its FldHdr value, the source field name,
                        ' which the row loop below uses to fetch each point's value.
                        Dim ColsDic As New Dictionary(Of String, String)
                        For I As Integer = 0 To FldGrd.RowCount - 1
                            If FldGrd.Item("FldInc", I).Value = True Then
                                Dim Fhdrs As String = FldGrd.Item("FldHdr", I).Value.ToString
                                Dim Fnams As String = FldGrd.Item("FldNam", I).Value.ToString
                                Dim Ftyps As String = FldGrd.Item("FldTyp", I).Value.ToString
                                ColsDic.Add(Fnams, Fhdrs)
                                ' Only a grid type of exactly "Double" gives a numeric column; any
                                ' other text falls back to String.
                                Select Case Ftyps
                                    Case "Double"
                                        AttTab.Columns.Add(Fnams, GetType(Double))
                                    Case Else
                                        AttTab.Columns.Add(Fnams, GetType(String))
                                End Select
                            End If
                        Next
                        ' The bounding box written to both headers is built from each point's
                        ' Location, while the records use Easting and Northing.
                        Dim OutExt As New Extents3d
                        For Each PntObj As SurveyPoint In PntLst
                            OutExt.AddPoint(PntObj.Location)
                        Next
                        ' The extension is set to lower-case ".shp" so the .shx and .dbf names derived
                        ' below also match a ".SHP" or mixed-case path.
                        Dim OutSpn As String = Path.ChangeExtension(OutFil.Text, ".shp")
                        ' File.Delete does nothing when the file is absent, so these lines clear
                        ' any earlier set before the writers recreate it.
                        File.Delete(OutSpn)
                        Dim OutSnx As String = OutSpn.Replace(".shp", ".shx")
                        File.Delete(OutSnx)
                        Dim OutSbf As String = OutSpn.Replace(".shp", ".dbf")
                        File.Delete(OutSbf)
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Writing Shape Geometry ... ", False)
                        Using ShpBwr As New BinaryWriter(File.Open(OutSpn, FileMode.Create))
                        ' The 100-byte header starts with file code 9994 and five unused zeros,
                        ' all made big-endian by GenConvert.EndianInteger.
                        ShpBwr.Write(GenConvert.EndianInteger(9994))
                        ShpBwr.Write(GenConvert.EndianInteger(0))
                        ShpBwr.Write(GenConvert.EndianInteger(0))
                        ShpBwr.Write(GenConvert.EndianInteger(0))
                        ShpBwr.Write(GenConvert.EndianInteger(0))
                        ShpBwr.Write(GenConvert.EndianInteger(0))
                        ' Placeholder at byte 24 for the file length, overwritten once all records
                        ' are written; version 1000 and shape type 1 (Point) follow in
                        ' little-endian.
                        ShpBwr.Write(0)
                        ShpBwr.Write(1000)
                        ShpBwr.Write(1)
                        ' Eight doubles end the header: X and Y min/max, Z min/max, and two zero M
                        ' bounds.
                        ShpBwr.Write(OutExt.MinPoint.X)
                        ShpBwr.Write(OutExt.MinPoint.Y)
                        ShpBwr.Write(OutExt.MaxPoint.X)
                        ShpBwr.Write(OutExt.MaxPoint.Y)
                        ShpBwr.Write(OutExt.MinPoint.Z)
                        ShpBwr.Write(OutExt.MaxPoint.Z)
                        ShpBwr.Write(CDbl(0))
                        ShpBwr.Write(CDbl(0))
                        Dim OutCnt As Integer = 0
                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", PntLst.Count)
                        For Each PntObj As SurveyPoint In PntLst
                            OutCnt += 1
                            Dim RecNum As Integer = OutCnt
                            ' The value 10 is written as the record content length in 16-bit
                            ' words: 20 bytes, a 4-byte shape type plus two 8-byte coordinates.
                            ' With the 8-byte record header, each record is 28 bytes.
                            Dim ShpTyp As Integer = 10
                            ShpBwr.Write(GenConvert.EndianInteger(RecNum))
                            ShpBwr.Write(GenConvert.EndianInteger(ShpTyp))
                            ' Shape type 1 in little-endian, then Easting as X and Northing as Y.
                            ShpBwr.Write(1)
                            ShpBwr.Write(PntObj.Easting)
                            ShpBwr.Write(PntObj.Northing)
                            ' Adding one attribute row per record keeps .dbf row n matched to
                            ' shape record n.
                            Dim RowAdd As System.Data.DataRow = AttTab.Rows.Add()
                            For Each Attrib As System.Data.DataColumn In AttTab.Columns
                                Dim AttKey As String = Attrib.ColumnName
                                Dim AttVal As String = ColsDic(AttKey)
                                Dim RowVal As Object = Nothing
                                ' A source name containing "¦" or "|" is read from the point's
                                ' Extended dictionary by that key; any other name is read as a
                                ' SurveyPoint property through late-bound CallByName.
                                If AttVal.Contains("¦") OrElse AttVal.Contains("|") Then
                                    RowVal = PntObj.Extended(AttVal)
                                Else
                                    RowVal = CallByName(PntObj, AttVal, CallType.Get)
                                End If
                                RowAdd.Item(AttKey) = RowVal
                            Next
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Next
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        ' The file length in 16-bit words goes back at offset 24: for 3 points,
                        ' 100 + 3 × 28 = 184 bytes, written as 92.
                        ShpBwr.BaseStream.Seek(24, SeekOrigin.Begin)
                        ShpBwr.Write(GenConvert.EndianInteger(ShpBwr.BaseStream.Length / 2))
                        ShpBwr.Close()
                        End Using
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Writing Shape Geometry ... Done.", True)
                        '
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Writing Shape Index ... ", False)
                        ' The index header repeats the .shp header, including the plain 0
                        ' placeholder at offset 24.
                        Dim SnxBwr As New BinaryWriter(File.Open(OutSnx, FileMode.Create))
                        SnxBwr.Write(GenConvert.EndianInteger(9994))
                        For I As Integer = 1 To 5
                            SnxBwr.Write(GenConvert.EndianInteger(0))
                        Next
                        SnxBwr.Write(0)
                        SnxBwr.Write(1000)
                        SnxBwr.Write(1)
                        SnxBwr.Write(OutExt.MinPoint.X)
                        SnxBwr.Write(OutExt.MinPoint.Y)
                        SnxBwr.Write(OutExt.MaxPoint.X)
                        SnxBwr.Write(OutExt.MaxPoint.Y)
                        SnxBwr.Write(OutExt.MinPoint.Z)
                        SnxBwr.Write(OutExt.MaxPoint.Z)
                        SnxBwr.Write(CDbl(0))
                        SnxBwr.Write(CDbl(0))
                        For I As Integer = 0 To PntLst.Count - 1
                            ' Each entry gives record I's byte offset in the .shp file, in words:
                            ' I = 2 gives 100 + 56 = 156 bytes, written as 78. The content length
                            ' of 10 matches the .shp record.
                            Dim Ioffs As Integer = 100 + (I * 28)
                            SnxBwr.Write(GenConvert.EndianInteger(Ioffs / 2))
                            SnxBwr.Write(GenConvert.EndianInteger(10))
                        Next
                        SnxBwr.BaseStream.Seek(24, SeekOrigin.Begin)
                        ' The index length is 100 bytes plus 8 per point: 3 points give 124 bytes,
                        ' stored as 62.
                        SnxBwr.Write(GenConvert.EndianInteger(SnxBwr.BaseStream.Length / 2))
                        SnxBwr.Close()
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Writing Shape Index ... Done.", True)
                        '
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Writing Shape Database ... ", False)
                        ' The .dbf columns come from AttTab, whose names the check above held
                        ' unique and at most 10 characters long.
                        GenDataTable.SaveDBF(AttTab, OutSbf)
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Writing Shape Database ... Done.", True)
                        ' Any old .prj is removed first, and a new one is written only when the
                        ' WKT for the drawing's code passes IsValid, so no earlier projection file
                        ' is left beside the new set.
                        Dim PrjStr As String = Project.WktInfo(Project.DwgCodeGet)
                        Dim ProOutFil As String = Path.ChangeExtension(OutSpn, ".prj")
                        File.Delete(ProOutFil)
                        If PrjStr.IsValid Then
                            File.WriteAllText(ProOutFil, PrjStr)
                        End If
                        ' The temporary group made by GrpTmp_Click is removed once the export
                        ' finishes, if its name is in the list.
                        If GrpLst.Items.Contains("TempPointGroup") Then Points.GroupDelete("TempPointGroup")
                        Close()
                    Else
                        MsgBox("Point Group Empty", vbExclamation + vbOKOnly, Text)
                    End If
                    Trans.Commit()
                End Using
            Else
                Dim ErrStr As String = ""
                Select Case ErrVal
                    Case 1
                        ErrStr = "Duplicate Column Name Detected"
                    Case 2
                        ErrStr = "Column Name(s) Exceed 10 Characters"
                End Select
                MsgBox(ErrStr, vbExclamation + vbOKOnly, Text)
            End If
        Else
            MsgBox("No Output File Specified", vbExclamation + vbOKOnly, Text)
        End If
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub
    ''' <summary>
    ''' Rebuilds the grid for the chosen group. Each row holds the include flag, source field
    ''' (FldHdr), column name (FldNam) and type in that order; SelAll and SelNon reach the flag and
    ''' name by column indexes 0 and 2.
    ''' </summary>
    Private Sub GrpLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GrpLst.SelectedIndexChanged
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            PntLst = Points.GetGroup(GrpLst.Text)
            Dim FldLst As List(Of String) = PointList.FieldList(PntLst, False)
            FldGrd.Rows.Clear()
            For Each Fld As String In FldLst
                ' The column name is the upper-cased field with special characters and the
                ' AppSupport.AppUdpCls text removed. A result over 10 characters keeps its first
                ' and last five, so a 15-character FULLDESCRIPTION becomes FULLD + PTION =
                ' FULLDPTION, and two fields can end up with the same name.
                Dim FldNam As String = GenStrings.StripSpecial(Fld.ToUpper, "")
                FldNam = FldNam.Replace(AppSupport.AppUdpCls.ToUpper, "")
                Dim FldTyp As String = "String"
                If FldNam.Length > 10 Then FldNam = FldNam.Substring(0, 5) + FldNam.Substring(FldNam.Length - 5, 5)
                ' Only Northing, Easting and Elevation are typed Double; every other field is
                ' typed String.
                Select Case Fld.ToUpper
                    Case "POINT", "DESCRIPTION", "RAWDESCRIPTION", "FULLDESCRIPTION"
                        FldTyp = "String"
                    Case "NORTHING", "EASTING", "ELEVATION"
                        FldTyp = "Double"
                    Case Else
                        Dim DefTyp As Boolean = False
                        For Each Pnt As SurveyPoint In PntLst
                            If Pnt.Extended IsNot Nothing Then
                                For Each Dkv As KeyValuePair(Of String, String) In Pnt.Extended
                                    Dim UppKey As String = Dkv.Key.ToUpper
                                    Dim UppVal As String = Dkv.Value
                                    If UppKey.Equals(Fld.ToUpper) Then
                                        If Not (IsNumeric(UppVal)) Then
                                            DefTyp = False
                                        End If
                                    End If
                                Next
                            End If
                        Next
                End Select
                ' RowCount is read before the add, so rows 0 to 4 start included and later rows
                ' start excluded.
                FldGrd.Rows.Add(IIf(FldGrd.RowCount < 5, True, False), Fld, FldNam, FldTyp)
            Next
            FldGrd.CurrentCell = Nothing
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' The form is hidden while Points.GroupMakeTemp runs and shown again afterwards; when a group
    ''' is made, TempPointGroup is put in GrpLst and set as its text.
    ''' </summary>
    Private Sub GrpTmp_Click(sender As Object, e As EventArgs) Handles GrpTmp.Click
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            If Points.GroupMakeTemp Then
                GenForms.CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"
            End If
            Trans.Commit()
        End Using
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "C3DTools " + Me.Text
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim GrpColl As List(Of String) = Points.GroupNames
            If GrpColl.Count > 0 Then
                GrpLst.Items.AddRange(GrpColl.ToArray)
                ' Setting SelectedIndex to 0 raises SelectedIndexChanged, which loads PntLst and
                ' fills the grid before SelAll runs below.
                GrpLst.SelectedIndex = 0
                Accept.Enabled = True
            End If
        End Using
        ' This replaces the first-five default from the grid fill with one checked row per
        ' distinct name.
        SelAll.PerformClick()
        ' With a debugger attached, a fixed output path is preset so Accept can run without
        ' ShpSel.
        If System.Diagnostics.Debugger.IsAttached Then OutFil.Text = "D:\TEMP\BOO.SHP"
    End Sub
    ''' <summary>
    ''' Checks the first row of each distinct upper-cased column name and unchecks later rows with
    ''' that name. For example, two fields that both shorten to FULLDPTION leave only the first
    ''' included, so the selection passes the duplicate check in Accept_Click.
    ''' </summary>
    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        Dim NamLst As New List(Of String)
        For I As Integer = 0 To FldGrd.RowCount - 1
            Dim CurNam As String = FldGrd.Item(2, I).Value.ToString.ToUpper
            If Not (NamLst.Contains(CurNam)) Then
                FldGrd.Item(0, I).Value = True
                NamLst.Add(CurNam)
            Else
                FldGrd.Item(0, I).Value = False
            End If
        Next
    End Sub
    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        For I As Integer = 0 To FldGrd.RowCount - 1
            FldGrd.Item(0, I).Value = False
        Next
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Base names of at most 8 characters are accepted; a longer one shows a message and disables
    ''' Accept until an acceptable file is chosen.
    ''' </summary>
    Private Sub ShpSel_Click(sender As Object, e As EventArgs) Handles ShpSel.Click
        Using Dlg As New SaveFileDialog
            Dlg.Filter = "ESRI Files (*.shp)|*.shp"
            Dlg.Title = "Designate Shape File"
            If Dlg.ShowDialog = Forms.DialogResult.OK Then
                Dim BaseNam As String = Path.GetFileNameWithoutExtension(Dlg.FileName)
                If BaseNam.Length <= 8 Then
                    OutFil.Text = Dlg.FileName
                    Accept.Enabled = True
                Else
                    MsgBox("8.3 File Name Error !!!", vbExclamation + vbOKOnly, Text)
                    Accept.Enabled = False
                End If
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Each toolbar handler from here on hands the field grid, with its flags, names and types, to
    ''' a SupExtDataGrid export routine.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.SendToClipboard(FldGrd)
    End Sub
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(FldGrd, True)
    End Sub
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(FldGrd)
    End Sub
    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(FldGrd)
    End Sub
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(FldGrd)
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(FldGrd, True)
    End Sub
End Class
