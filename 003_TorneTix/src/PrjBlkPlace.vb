' Places block references in the active drawing from the rows of a loaded CSV file, one insert per
' row. Loading a file fills WrkDat and the block, layer and column lists. Accept then reads each
' row, turning any "[Column]" entry into that row's cell value, projects the point and inserts the
' block with matching attributes. The build button can first make a new block definition that
' holds one text entry per column. Rotation and scale text are kept in the registry between
' sessions.
Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Public Class PrjBlkPlace

    '-------------------------------
    ' Class wide Variable Space
    '-------------------------------

    Dim DwgCod As String = ""                 ' Current Drawing Code
    ''' <summary>
    ''' Accept refuses to run while this is zero. It is set from the block list at load and goes up
    ''' by one each time the build button adds a definition.
    ''' </summary>
    Dim BlkCnt As Integer = 0                 ' Loaded list of Block Definitions
    ''' <summary>
    ''' Used both as the registry subkey for the saved rotation and scale text and as the key passed
    ''' to the help viewer.
    ''' </summary>
    Dim ObjKey As String = "PrjBlkPlc"        ' Registry Subkey
    ''' <summary>
    ''' Filled by the CSV load in FilSel_Click, then read by the block builder and by Accept.
    ''' </summary>
    Dim WrkDat As New DataTable               ' Import Data Table


    '-----------------------------------
    ' OK Button - Select Items to Define
    '-----------------------------------
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click

        ' Error Check
        Dim ErrStr As String = ""
        ' The checks run in order and only the first failure is reported. Elevation, scale,
        ' rotation and layer are not checked here.
        If WrkDat.Rows.Count = 0 Then
            ErrStr = "No Data Records Loaded From File"
        ElseIf BlkCnt = 0 Then
            ErrStr = "No Block Defintions Available"
        ElseIf GenStrings.IsInvalid(BlkHor.Text) Then
            ErrStr = "No Easting Coordinate Field Selected"
        ElseIf GenStrings.IsInvalid(BlkVer.Text) Then
            ErrStr = "No Nothing Coordinate Field Selected"
        End If

        ' Execute
        If GenStrings.IsInvalid(ErrStr) Then
            Const PrgMsg As String = "Processing: "
            ' The progress total is the row count, and each row bumps it once, including rows
            ' skipped for an empty block key.
            ProgressInit(ActEdt(), PrgMsg, WrkDat.Rows.Count)
            ' All inserts share one transaction, committed only after the last row. If anything
            ' throws first, disposing the uncommitted transaction discards every insert of the
            ' run.
            Using TR As Transaction = ActDbs().TransactionManager.StartTransaction
                ' One projector is built per run and reused for every row.
                Using GeoX As New ProjectX("LL84", DwgCod)
                    For Each DaR As DataRow In WrkDat.Rows            ' Loop Thru All Data Table Rows
                        Dim BKey As String = BlkNam.Text              ' Block Key
                        ' A combo entry in brackets names a data column and takes that row's cell,
                        ' while any other text is used as-is for every row. For example,
                        ' "[Easting]" reads the Easting cell of each row, but "12.5" places every
                        ' block at 12.5. A bracketed name that matches no column leaves the value
                        ' converted from the text itself.
                        If BlkNam.Text.StartsWith("[") Then           ' Check for Key to Data Table Column Name
                            For BCC As Integer = 0 To WrkDat.Columns.Count - 1
                                If "[" & WrkDat.Columns(BCC).ColumnName & "]" = BlkNam.Text Then
                                    BKey = DaR.Item(BCC).ToString     ' if Yes, Get Cell Values
                                    Exit For
                                End If
                            Next
                        End If
                        ' Rows whose block key resolves to an empty value get no insert.
                        If GenStrings.IsValid(BKey) Then
                            Dim Hor As Double = GenStrings.ToDouble(BlkHor.Text)  ' Eastings Coordinate
                            If BlkHor.Text.StartsWith("[") Then           ' Check for Key to Data Table Column Name
                                For HCC As Integer = 0 To WrkDat.Columns.Count - 1
                                    If "[" & WrkDat.Columns(HCC).ColumnName & "]" = BlkHor.Text Then
                                        Hor = GenStrings.ToDouble(DaR.Item(HCC).ToString)     ' if Yes, Get Cell Values
                                        Exit For
                                    End If
                                Next
                            End If
                            Dim Ver As Double = GenStrings.ToDouble(BlkVer.Text)  ' Northings Coordinate
                            If BlkVer.Text.StartsWith("[") Then           ' Check for Key to Data Table Column Name
                                For VCC As Integer = 0 To WrkDat.Columns.Count - 1
                                    If "[" & WrkDat.Columns(VCC).ColumnName & "]" = BlkVer.Text Then
                                        Ver = GenStrings.ToDouble(DaR.Item(VCC).ToString)     ' if Yes, Get Cell Values
                                        Exit For
                                    End If
                                Next
                            End If
                            Dim Elv As Double = GenStrings.ToDouble(BlkElv.Text)  ' Height Coordinate
                            If BlkElv.Text.StartsWith("[") Then           ' Check for Key to Data Table Column Name
                                For ECC As Integer = 0 To WrkDat.Columns.Count - 1
                                    If "[" & WrkDat.Columns(ECC).ColumnName & "]" = BlkElv.Text Then
                                        Elv = GenStrings.ToDouble(DaR.Item(ECC).ToString)     ' if Yes, Get Cell Values
                                        Exit For
                                    End If
                                Next
                            End If
                            Dim Scl As Double = GenStrings.ToDouble(BlkScl.Text)  ' Scale Factor
                            If BlkScl.Text.StartsWith("[") Then           ' Check for Key to Data Table Column Name
                                For SCC As Integer = 0 To WrkDat.Columns.Count - 1
                                    If "[" & WrkDat.Columns(SCC).ColumnName & "]" = BlkScl.Text Then
                                        Scl = GenStrings.ToDouble(DaR.Item(SCC).ToString)     ' if Yes, Get Cell Values
                                        Exit For
                                    End If
                                Next
                            End If
                            Dim Rot As Double = GenStrings.ToDouble(BlkRot.Text)  ' Rotation Angle
                            If BlkRot.Text.StartsWith("[") Then           ' Check for Key to Data Table Column Name
                                For RCC As Integer = 0 To WrkDat.Columns.Count - 1
                                    If "[" & WrkDat.Columns(RCC).ColumnName & "]" = BlkRot.Text Then
                                        Rot = GenStrings.ToDouble(DaR.Item(RCC).ToString)     ' if Yes, Get Cell Values
                                        Exit For
                                    End If
                                Next
                            End If
                            Dim Dsg As String = BlkLay.Text  ' Design Layer
                            If BlkLay.Text.StartsWith("[") Then           ' Check for Key to Data Table Column Name
                                For DCC As Integer = 0 To WrkDat.Columns.Count - 1
                                    If "[" & WrkDat.Columns(DCC).ColumnName & "]" = BlkLay.Text Then
                                        Dsg = DaR.Item(DCC).ToString     ' if Yes, Get Cell Values
                                        Exit For
                                    End If
                                Next
                            End If
                            ' The definition is looked up by name again for each row, because the
                            ' name can change from row to row when it comes from a column.
                            Dim BTR As BlockTableRecord = BlockRecByName(ActDbs(), BKey, OpenMode.ForWrite)
                            Dim FldLst As List(Of String) = SupExtBlockRec.TagList(BTR)
                            Dim AttDic As New Dictionary(Of String, String)  ' Attribute Series (Key, Value)
                            ' Each attribute tag is matched to a column name ignoring case, and
                            ' the first matching column supplies the value. For example, tag
                            ' "POLE_ID" picks up column "Pole_Id".
                            For Each Tag As String In FldLst                            ' Loop Thru All Tags
                                For FCC As Integer = 0 To WrkDat.Columns.Count - 1
                                    If WrkDat.Columns(FCC).ColumnName.ToUpper = Tag.ToUpper Then
                                        Dim Val As String = DaR.Item(FCC)
                                        ' If the tag list holds the same tag twice, only the first
                                        ' value is kept and the duplicate is not added again.
                                        If Not AttDic.ContainsKey(Tag) Then AttDic.Add(Tag, Val)
                                        Exit For
                                    End If
                                Next
                            Next
                            ' The raw coordinates go through the projector before they are used as
                            ' the insertion point below.
                            GeoX.TransformXYZ(Hor, Ver, Elv)                   ' Project Location Point
                            ' Scale and rotation come from the row or the fixed text, and the
                            ' matched attribute values are passed along with the insert.
                            Dim BlbR As BlockReference = SupExtBlockRec.AddInsert(ActSpc(), BTR, New Point3d(Hor, Ver, Elv), Scl, Rot, AttDic)
                            ' The layer is resolved by name from the layer text or column, so a
                            ' new name from the data ends up as its own layer.
                            BlbR.LayerId = LayerAdd(ActDbs(), Dsg, -1)      ' Set Layer
                        End If
                        ProgressBump(ActEdt())
                    Next
                End Using
                TR.Commit()
            End Using
            ProgressStop(ActEdt())
            ' The form closes only after a successful run. A failed check keeps it open with a
            ' message instead.
            Me.Close()
        Else
            MsgBox(ErrStr, vbExclamation)
        End If

    End Sub

    '-------------------------------------
    ' Build Button - Add Fields to Block
    '-------------------------------------
    Private Sub BlkBld_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BlkBld.Click

        ' Block Definition
        Dim NewNam As String = GenDateTime.DateTimeKey(Nothing)
        ' The new block is named from a date-time key, so each build makes a distinct name unless
        ' two happen within the same key.
        Dim DwgDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TR As Transaction = DwgDbs.TransactionManager.StartTransaction

            ' Add New Block Definition to Table
            Dim Btr As BlockTable = DwgDbs.BlockTableId.GetObject(OpenMode.ForWrite)
            ' If the name already exists nothing is added, but the commit, the focus change and
            ' the Accept enable below still run.
            If Not Btr.Has(NewNam) Then
                Using Bt1 As New BlockTableRecord
                    Bt1.Name = NewNam
                    Btr.Add(Bt1)
                    ' Registering the new record with the transaction lets it be committed along
                    ' with the table change.
                    TR.AddNewlyCreatedDBObject(Bt1, True)
                    Dim LinTyp As New List(Of String)
                    LinTyp.Add("LL,0,-1.0,0.0,1.0,0.0")      ' Horizontal Line (left to right)
                    LinTyp.Add("LL,0,0.0,-1.0,0.0,1.0")      ' Vertical Line (bottom to top)
                    LinTyp.Add("LC,0,0.0,0.0,0.5")
                    Dim TxtTal As Double = 0
                    For Each Col As DataColumn In WrkDat.Columns
                        ' One text entry is added per data column, carrying the column name and
                        ' the current vertical offset.
                        LinTyp.Add("TA,255,1.2," & TxtTal.ToString(Globalization.CultureInfo.InvariantCulture) & "," & Col.ColumnName & ",1.0,BL")
                        ' The offsets run 0, -1.6, -3.2, placing one line per column 1.6 units
                        ' apart.
                        TxtTal -= 1.6
                    Next
                    ' The lines, circle and text entries are all added to the new definition in
                    ' one call.
                    SupExtBlockRec.AddStrings(Bt1, LinTyp)
                End Using
                ' Selecting the new name makes it the block used by Accept, and raising BlkCnt
                ' clears Accept's no-blocks check.
                BlkNam.Items.Add(NewNam)        ' Add New Name to List
                BlkNam.Text = NewNam
                BlkCnt += 1
            End If
            TR.Commit()
        End Using
        BlkNam.Focus()
        ' Accept is enabled here regardless of whether a new definition was added.
        Accept.Enabled = True

    End Sub

    ' Cancel Button - Close Form
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ' Filename Select
    Private Sub FilSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FilSel.Click

        ' Simple File Selector
        Dim OFDlg As New OpenFileDialog
        OFDlg.Filter = "Comma Separated Values File (*.csv)|*.csv"
        OFDlg.Title = "Select Data File"
        If OFDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' A new file replaces the working table before the combo lists are rebuilt from its
            ' columns.
            GenDataTable.LoadCSV(WrkDat, OFDlg.FileName)
            FilNam.Text = OFDlg.FileName
            ' Every list is cleared so that column entries from an earlier file do not linger.
            BlkNam.Items.Clear()          ' Clear Block List
            BlkHor.Items.Clear()          ' Clear Block Hor Insert List
            BlkVer.Items.Clear()          ' Clear Block Ver Insert List
            BlkElv.Items.Clear()          ' Clear Block Elv Insert List
            BlkScl.Items.Clear()          ' Clear Block Scale List
            BlkRot.Items.Clear()          ' Clear Block Rotation List
            BlkLay.Items.Clear()          ' Clear Design Layer List
            Using TR As Transaction = ActDbs().TransactionManager.StartTransaction
                ' Block and layer names from the drawing are listed ahead of the bracketed column
                ' entries added below.
                BlkNam.Items.AddRange(BlockList(ActDbs(), False, False).ToArray)      ' Add Block Names
                BlkLay.Items.AddRange(LayerList(ActDbs(), False).ToArray)      ' Add Layer Names
                TR.Commit()
            End Using
            ' The first drawing block is chosen by default, and a "BLOCKNAME" column chosen later
            ' overrides it.
            BlkNam.SelectedIndex = IIf(BlkNam.Items.Count > 0, 0, -1)
            BlkLay.SelectedIndex = 0
            For Each Col As DataColumn In WrkDat.Columns
                Dim ColNam As String = Col.ColumnName
                BlkNam.Items.Add("[" & ColNam & "]")
                BlkHor.Items.Add("[" & ColNam & "]")
                If ColNam.ToUpper = "BLOCKNAME" Then BlkNam.Text = "[" & ColNam & "]"
                ' Columns are matched by substrings of the upper-cased header, and a later match
                ' replaces an earlier one. For example, a "Longitude" column contains "LONG", so
                ' it is picked for the easting.
                If ColNam.ToUpper.Contains("EAST") Or ColNam.ToUpper.Contains("LONG") Then BlkHor.Text = "[" & ColNam & "]"
                BlkVer.Items.Add("[" & ColNam & "]")
                If ColNam.ToUpper.Contains("NORTH") Or ColNam.ToUpper.Contains("LAT") Then BlkVer.Text = "[" & ColNam & "]"
                BlkElv.Items.Add("[" & ColNam & "]")
                If ColNam.ToUpper.Contains("ELEV") Or ColNam.ToUpper.Contains("HGT") Then BlkElv.Text = "[" & ColNam & "]"
                BlkScl.Items.Add("[" & ColNam & "]")
                If ColNam.ToUpper.Contains("SCALE") Then BlkScl.Text = "[" & ColNam & "]"
                BlkRot.Items.Add("[" & ColNam & "]")
                If ColNam.ToUpper.Contains("ROTAT") Then BlkRot.Text = "[" & ColNam & "]"
                BlkLay.Items.Add("[" & ColNam & "]")
                If ColNam.ToUpper.Contains("LAYER") Then BlkLay.Text = "[" & ColNam & "]"
            Next
            ' Building a block needs the loaded columns, so the build button is only enabled after
            ' a file is read.
            BlkBld.Enabled = True
        End If
    End Sub

    ' Form Closing Event
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Directional Registry Values
        GenRegistry.RegPutValue("C3DTools", ObjKey, "BlkRot", BlkRot.Text)
        ' Only rotation and scale text are saved, whether they hold a number or a "[Column]"
        ' entry.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "BlkScl", BlkScl.Text)

    End Sub

    ' Form Load Event
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Theme Check/Set
        If DarkTheme(ActEdt()) Then GenForms.SetDark(Me, AppUseBlu)

        ' Directional Vector Defaults by Registry
        BlkRot.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "BlkRot", "0.0")
        ' With no saved values, rotation starts at "0.0" and scale at "50.0".
        BlkScl.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "BlkScl", "50.0")

        ' Get List of Block Records
        Using TR As Transaction = ActDbs().TransactionManager.StartTransaction
            Dim BlkLst As List(Of String) = BlockList(ActDbs(), False, False)
            ' BlkCnt is only set when blocks exist, so a drawing with no blocks keeps it at zero
            ' until a build.
            If BlkLst.Count > 0 Then
                BlkNam.Items.AddRange(BlkLst.ToArray)
                BlkCnt = BlkLst.Count
            End If
            ' The drawing code is read once here and used by every Accept run of this form.
            DwgCod = Project.DwgCodeGet()
            TR.Commit()
        End Using

    End Sub

    ' Form Shown
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' Check for Block Records
        If BlkNam.Items.Count = 0 Then MsgBox("No Blocks Found!" & vbCrLf & vbCrLf & _
                                                       "After loading file, use" & vbCrLf & _
                                                       "[B] button to build one.", vbExclamation, Me.Text)

    End Sub

    ' Help Button
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        ' The registry subkey doubles as the help topic key.
        ShowHelp(ActEdt(), ObjKey)
    End Sub

End Class
