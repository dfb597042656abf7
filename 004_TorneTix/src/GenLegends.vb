' Two Civil 3D commands that place legend tables for linetypes and block symbols, or refresh one
' that is already in the drawing. Each first searches the whole drawing for table entities
' carrying DSCT_UPDATE extended data and takes the first one whose marker matches its own ("LL1"
' or "ST1"). Options are read from the registry under C3DTools and changed through keyword prompts
' in a loop. They are written back before the chosen action runs. A new table gets its columns, an
' xdata record of marker and options, and then a call to AppCommand.ObjectUpdate, the same call
' that refreshes a table found by the search.
Imports DotNetSupp
Imports SupExtTable
Imports SupExtEditor
Imports SupExtDatabase
Imports SupExtEntity

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports System.Windows.Forms

Public Module GenLegends

    Public Sub LtypeLegend()

        SetCommandHelp(ActEdt, "")

        ' Registry subkey under C3DTools for this command's saved options, kept apart from the
        ' symbol command's GenSymLeg key so the two commands never share settings.
        Const C_REGROOT As String = "GenLtpLeg"

        '---------------------------------------------------------------------
        ' GET OR CREATE A DSCT_UPDATE TABLE OBJECT
        '---------------------------------------------------------------------

        Dim objIdTable As ObjectId = ObjectId.Null

        ' The filter keeps only entities whose DXF type is ACAD_TABLE and that carry xdata
        ' registered to DSCT_UPDATE. If none match, the status is not OK and objIdTable stays
        ' Null, which leads to the create branch below.
        Dim tpvFltLst = New List(Of TypedValue)
        tpvFltLst.Add(New TypedValue(DxfCode.Start, "ACAD_TABLE"))
        tpvFltLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
        Dim selFltr = New SelectionFilter(tpvFltLst.ToArray)
        ' SelectAll scans the whole drawing without asking the user to pick anything.
        Dim selRst = ActEdt.SelectAll(selFltr)
        If (selRst.Status = PromptStatus.OK) Then
            ' The transaction exists only so GetObject can open the candidates for reading; it is
            ' never committed because nothing is changed.
            Using acTrans = ActDbs.TransactionManager.StartTransaction
                Dim objIdSet = selRst.Value.GetObjectIds
                For Each objId In objIdSet
                    '------------------------------------------------------------
                    ' VALIDATE DSCT_UPDATE TABLE
                    '------------------------------------------------------------
                    Dim shtArITs As Short() = Nothing
                    Dim objArITs As Object() = Nothing
                    Dim entObj = CType(objId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                    If XdataGet(entObj, "DSCT_UPDATE", shtArITs, objArITs) Then
                        ' The value at index 1 is compared with "LL1", the marker this command
                        ' writes into the xdata of every linetype table it creates; tables tagged
                        ' by other commands, such as "ST1", are skipped.
                        If (objArITs(1) = "LL1") Then
                            objIdTable = objId
                            ' The first match wins, so if several linetype tables exist, only the
                            ' first one returned by the selection is ever updated.
                            Exit For
                        End If
                    End If
                Next
            End Using
        End If

        '----------------------------------------------------------------------------
        ' CREATE TABLE OBJECT
        '----------------------------------------------------------------------------

        If (objIdTable.IsNull = True) Then

            ' The scale and width come from LTSCALE and MSLTSCALE. With MSLTSCALE 0 and LTSCALE
            ' 40, the scale is 40/800 = 0.05 and the width is 40. Otherwise the same LTSCALE gives
            ' 40/20 = 2.0 and a width of 2.
            Dim sglScl As Single = 0
            Dim sglWdt As Single = 0

            ' GetSystemVariable returns Object, so LTSCALE is converted explicitly; the MSLTSCALE
            ' test below compares the boxed value late-bound.
            Dim sglCmdScl As Single = CType(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LTSCALE"), Single)
            If (Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("MSLTSCALE") = 0) Then
                sglScl = CType(sglCmdScl / 800.0, Single)
                sglWdt = CType(40.0, Single)
            Else
                sglScl = CType(sglCmdScl / 20.0, Single)
                sglWdt = CType(2.0, Single)
            End If

            ' The saved values override the defaults. The computed width sglWdt is used only when
            ' no ExaWid value is stored yet. The scale is never read from the registry, so it is
            ' recomputed from LTSCALE on every run.
            Dim strPrfStr As String = CStr(RegGetValue("C3DTools", C_REGROOT, "PreStr", "ZLT-"))
            Dim sglExaWid As Single = CType(RegGetValue("C3DTools", C_REGROOT, "ExaWid", sglWdt), Single)
            Dim strColDes As String = CStr(RegGetValue("C3DTools", C_REGROOT, "ColDes", "Yes"))

            ' The loop repeats until a point is accepted or the prompt is cancelled. A keyword
            ' only changes a local setting and returns to the echo and the prompt, and any other
            ' status also leaves blnDone False.
            Dim blnDone As Boolean = False
            While (blnDone = False)

                ' The current settings are echoed on each pass so the user sees the effect of the
                ' last keyword before picking the corner.
                EchoString(ActEdt, String.Format("DS> Prefix:{0}, Width:{1}, Scale:{2}, Description:{3}",
                                                 strPrfStr,
                                                 sglExaWid.ToString("0.0"),
                                                 sglScl.ToString("0.0000"),
                                                 strColDes), True)

                ' The keywords make GetPoint return Keyword status instead of a point; they are
                ' handled in the Select Case below.
                Dim pntOptUerLft = New PromptPointOptions(vbCrLf & "DS> Upper Left Corner:")
                pntOptUerLft.Keywords.Add("Prefix")
                pntOptUerLft.Keywords.Add("Width")
                pntOptUerLft.Keywords.Add("Scale")
                pntOptUerLft.Keywords.Add("Desc")
                Dim pntRstUerLft = ActEdt.GetPoint(pntOptUerLft)

                If (pntRstUerLft.Status = PromptStatus.OK) Then
                    ' Settings are persisted only after a corner is picked, so changes made before
                    ' a Cancel are lost. The scale is not stored here; it survives only in the
                    ' table's xdata.
                    RegPutValue("C3DTools", C_REGROOT, "PreStr", strPrfStr)
                    RegPutValue("C3DTools", C_REGROOT, "ExaWid", sglExaWid)
                    RegPutValue("C3DTools", C_REGROOT, "ColDes", strColDes)
                    Using acTrans = ActDbs.TransactionManager.StartTransaction
                        Dim blkRcdModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        ' The table goes into the current space, which may be model space or the
                        ' active layout, not necessarily the model space record opened above.
                        Dim blkRcdCurSpc As BlockTableRecord = CType(ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)

                        ' The same tblCol variable is refilled and added for each column. This
                        ' gives Example 10 and Name 10, plus Description 30 only when strColDes is
                        ' "Yes", so the table has two or three columns.
                        Dim tblCol As New TableColumn
                        Dim lstClmns As List(Of TableColumn) = New List(Of TableColumn)
                        tblCol.ColNam = "Example"
                        tblCol.ColWid = 10
                        tblCol.ColAli = CellAlignment.MiddleCenter
                        lstClmns.Add(tblCol)
                        tblCol.ColNam = "Name"
                        tblCol.ColWid = 10
                        tblCol.ColAli = CellAlignment.MiddleLeft
                        lstClmns.Add(tblCol)
                        If (strColDes = "Yes") Then
                            tblCol.ColNam = "Description"
                            tblCol.ColWid = 30
                            tblCol.ColAli = CellAlignment.MiddleLeft
                            lstClmns.Add(tblCol)
                        End If

                        Dim tblCmnt As Table = New Table
                        ' The position must be set before Initialize builds the rows and columns
                        ' with the title "Linetype Table".
                        tblCmnt.Position = pntRstUerLft.Value
                        Initialize(tblCmnt, "Linetype Table", lstClmns)
                        blkRcdCurSpc.AppendEntity(tblCmnt)
                        ' A new entity must be appended to its block record and registered with
                        ' the transaction, or it is not saved when the transaction commits.
                        acTrans.AddNewlyCreatedDBObject(tblCmnt, True)

                        Dim resBufXData As ResultBuffer
                        ' The application name must be registered in the drawing's RegApp table
                        ' before xdata using it can be assigned to the entity.
                        RegAppAdd([ActDbs], "DSCT_UPDATE")
                        resBufXData = New ResultBuffer
                        ' The xdata layout is application name, marker "LL1", prefix, example
                        ' width, then scale. The search above relies on the marker position, and
                        ' the Single values are widened to the Double that ExtendedDataReal holds.
                        resBufXData.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
                        resBufXData.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "LL1"))
                        resBufXData.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, strPrfStr))
                        resBufXData.Add(New TypedValue(DxfCode.ExtendedDataReal, sglExaWid))
                        resBufXData.Add(New TypedValue(DxfCode.ExtendedDataReal, sglScl))
                        tblCmnt.XData = resBufXData
                        ' ObjectUpdate receives the new table's id while the transaction is still
                        ' open, so whatever it writes to the table is committed together with the
                        ' table itself.
                        AppCommand.ObjectUpdate(tblCmnt.ObjectId)

                        acTrans.Commit()
                    End Using
                    ' Only one table is created per run; the loop ends after the commit.
                    blnDone = True
                ElseIf (pntRstUerLft.Status = PromptStatus.Keyword) Then
                    Select Case pntRstUerLft.StringResult
                        Case "Prefix"
                            Dim strOptPrfStr = New PromptStringOptions(vbCrLf & "DS> Prefix String:")
                            ' With the current prefix as the default, pressing Enter keeps it
                            ' unchanged.
                            strOptPrfStr.DefaultValue = strPrfStr
                            strOptPrfStr.UseDefaultValue = True
                            Dim strRstPrfStr = ActEdt.GetString(strOptPrfStr)
                            If (strRstPrfStr.Status = PromptStatus.OK) Then
                                strPrfStr = strRstPrfStr.StringResult
                            End If

                        Case "Width"
                            ' If this prompt does not return OK, sglExaWid keeps its previous
                            ' value and the loop prompts again.
                            Dim dblOptExaSiz = New PromptDoubleOptions(vbCrLf & "DS> Example Width:")
                            dblOptExaSiz.DefaultValue = sglExaWid
                            Dim dblRstExaSiz = ActEdt.GetDouble(dblOptExaSiz)
                            If (dblRstExaSiz.Status = PromptStatus.OK) Then
                                sglExaWid = CType(dblRstExaSiz.Value, Single)
                            End If

                        Case "Scale"
                            Dim dblOptSclFct = New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
                            dblOptSclFct.DefaultValue = sglScl
                            Dim dblRstSclFct = ActEdt.GetDouble(dblOptSclFct)
                            If (dblRstSclFct.Status = PromptStatus.OK) Then
                                sglScl = CType(dblRstSclFct.Value, Single)
                            End If

                        Case "Desc"
                            ' The toggle flips "Yes" to "No". Any other value, including "No" or
                            ' an odd string read from the registry, becomes "Yes".
                            strColDes = CType(IIf(strColDes = "Yes", "No", "Yes"), String)

                    End Select
                ElseIf (pntRstUerLft.Status = PromptStatus.Cancel) Then
                    ' Cancelling ends the command without creating a table and without saving any
                    ' settings changed in this run.
                    blnDone = True
                End If
            End While

        Else

            '------------------------------------------------------------------------
            ' ABANDON CHANGES FROM USER, UPDATE EXISTING TABLE OBJECT ONLY
            '------------------------------------------------------------------------

            EchoString(ActEdt, "DS> Updating Existing Linetype Table ...", False)
            ' No prompts are shown and no registry settings are read on this path. ObjectUpdate
            ' runs on the found table inside a transaction that is committed, so its changes are
            ' saved.
            Using acTrans = ActDbs.TransactionManager.StartTransaction
                AppCommand.ObjectUpdate(objIdTable)
                acTrans.Commit()
            End Using
            EchoString(ActEdt, "DS> Updating Existing Linetype Table ... Done.", True)

        End If

    End Sub

    ''' <summary>
    ''' A single keyword loop drives the symbol legend. Creation options (Add, Count, Desc, Inserts,
    ''' Points, Scale) are offered only while no "ST1" table exists, and Update only when one does.
    ''' Edit, List and Transfer are always offered and work on block comments without ending the
    ''' loop. The loop ends after a successful Add or on any result that is not an accepted keyword.
    ''' </summary>
    Public Sub SymbolLegend()

        SetCommandHelp(ActEdt, "")

        ' Registry subkey for this command's saved options, separate from the linetype command's
        ' GenLtpLeg key.
        Const C_REGROOT As String = "GenSymLeg"

        '---------------------------------------------------------------------
        ' GET OR CREATE A DSCT_UPDATE TABLE OBJECT
        '---------------------------------------------------------------------

        Dim objIdTable As ObjectId = ObjectId.Null

        ' The search matches the linetype command's, except that the marker looked for is "ST1".
        Dim tpvFltLst = New List(Of TypedValue)
        tpvFltLst.Add(New TypedValue(DxfCode.Start, "ACAD_TABLE"))
        tpvFltLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
        Dim selFltr = New SelectionFilter(tpvFltLst.ToArray)
        Dim selRst = ActEdt.SelectAll(selFltr)
        If (selRst.Status = PromptStatus.OK) Then
            Using acTrans = ActDbs.TransactionManager.StartTransaction
                Dim objIdSet = selRst.Value.GetObjectIds
                For Each objId In objIdSet
                    '------------------------------------------------------------
                    ' VALIDATE DSCT_UPDATE TABLE
                    '------------------------------------------------------------
                    Dim shtArITs As Short() = Nothing
                    Dim objArITs As Object() = Nothing
                    Dim entObj = CType(objId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                    If XdataGet(entObj, "DSCT_UPDATE", shtArITs, objArITs) Then
                        ' Only a table whose xdata value at index 1 is "ST1", as written by the
                        ' Add branch below, is treated as the existing symbol table.
                        If (objArITs(1) = "ST1") Then
                            objIdTable = objId
                            Exit For
                        End If
                    End If
                Next
            End Using
        End If

        ' All five settings are loaded once before the loop. Keywords change these locals, and the
        ' registry is written again at the start of every accepted keyword.
        Dim strIncIns As String = CType(RegGetValue("C3DTools", C_REGROOT, "IncIns", "Yes"), String)
        Dim strIncPnt As String = CType(RegGetValue("C3DTools", C_REGROOT, "IncPnt", "Yes"), String)
        Dim strColCnt As String = CType(RegGetValue("C3DTools", C_REGROOT, "ColCnt", "Yes"), String)
        Dim strColDes As String = CType(RegGetValue("C3DTools", C_REGROOT, "ColDes", "Yes"), String)
        ' The scale defaults to 0.0 when nothing is stored; it is passed unchanged into the new
        ' table's xdata.
        Dim sglUseScl As Single = CType(RegGetValue("C3DTools", C_REGROOT, "UseScl", 0.0), Single)

        Dim blnDone As Boolean = False
        While (blnDone = False)
            ' The keyword list is rebuilt on every pass, so the choices offered always reflect
            ' whether a symbol table was found.
            Dim keyOpts = New PromptKeywordOptions(vbCrLf & "DS> Option")
            ' The settings echo and the creation keywords appear only when no table exists. With a
            ' table present the user can edit, list, transfer or update, but cannot add a second
            ' one.
            If (objIdTable.IsNull = True) Then
                EchoString(ActEdt, String.Format("DS> Include Inserts:{0}, Points:{1}, Count:{2}, Desc:{3}, Scale:{4}",
                       strIncIns, strIncPnt, strColCnt, strColDes, sglUseScl.ToString("N2")), True)
                keyOpts.Keywords.Add("Add")
                keyOpts.Keywords.Add("Count")
                keyOpts.Keywords.Add("Desc")
                keyOpts.Keywords.Add("Inserts")
                keyOpts.Keywords.Add("Points")
                keyOpts.Keywords.Add("Scale")
            End If
            keyOpts.Keywords.Add("Edit")
            keyOpts.Keywords.Add("List")
            keyOpts.Keywords.Add("Transfer")
            ' An ObjectId that is still Null is not valid, so Update is offered only when the
            ' search found a table.
            If (objIdTable.IsValid = True) Then
                keyOpts.Keywords.Add("Update")
            End If
            ' AllowNone lets Enter return None status, which falls to the Else below and ends the
            ' command.
            keyOpts.AllowNone = True
            Dim keyRst = ActEdt.GetKeywords(keyOpts)
            ' Only an OK result whose keyword passes IsValid is acted on; Enter, Cancel or any
            ' other outcome sets blnDone. Both conditions are evaluated because And does not
            ' short-circuit.
            If (keyRst.Status = PromptStatus.OK And IsValid(keyRst.StringResult) = True) Then
                ' Settings are saved before the keyword is applied, so a toggle reaches the
                ' registry only on the next accepted keyword. For example, choosing Count (Yes to
                ' No) and then pressing Enter leaves "Yes" stored.
                RegPutValue("C3DTools", C_REGROOT, "IncIns", strIncIns)
                RegPutValue("C3DTools", C_REGROOT, "IncPnt", strIncPnt)
                RegPutValue("C3DTools", C_REGROOT, "ColCnt", strColCnt)
                RegPutValue("C3DTools", C_REGROOT, "ColDes", strColDes)
                RegPutValue("C3DTools", C_REGROOT, "UseScl", sglUseScl)
                Select Case keyRst.StringResult
                    Case "Add"
                        '----------------------------------------------------------------------------
                        ' CREATE TABLE OBJECT
                        '----------------------------------------------------------------------------

                        Dim pntOptUerLft = New PromptPointOptions(vbCrLf & "DS> Upper Left Corner:")
                        ' If no point is given, blnDone stays False and the keyword prompt
                        ' returns.
                        Dim pntRstUerLft = ActEdt.GetPoint(pntOptUerLft)
                        If (pntRstUerLft.Status = PromptStatus.OK) Then
                            Using acTrans = ActDbs.TransactionManager.StartTransaction
                                Dim blkRcdModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                                Dim blkRcdCurSpc As BlockTableRecord = CType(ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)

                                Dim tblCol As New TableColumn
                                Dim lstClmns As List(Of TableColumn) = New List(Of TableColumn)
                                ' The column set is Symbol 7 and Name 12, plus Count 6 and
                                ' Description 24 when their settings are "Yes", so the table has
                                ' two to four columns.
                                tblCol.ColNam = "Symbol"
                                tblCol.ColWid = 7
                                tblCol.ColAli = CellAlignment.MiddleCenter
                                lstClmns.Add(tblCol)
                                tblCol.ColNam = "Name"
                                tblCol.ColWid = 12
                                tblCol.ColAli = CellAlignment.MiddleLeft
                                lstClmns.Add(tblCol)
                                If (strColCnt = "Yes") Then
                                    tblCol.ColNam = "Count"
                                    tblCol.ColWid = 6
                                    tblCol.ColAli = CellAlignment.MiddleRight
                                    lstClmns.Add(tblCol)
                                End If
                                If (strColDes = "Yes") Then
                                    tblCol.ColNam = "Description"
                                    tblCol.ColWid = 24
                                    tblCol.ColAli = CellAlignment.MiddleLeft
                                    lstClmns.Add(tblCol)
                                End If

                                Dim tblCmnt As Table = New Table
                                tblCmnt.Position = pntRstUerLft.Value
                                Initialize(tblCmnt, "Symbol Table", lstClmns)
                                blkRcdCurSpc.AppendEntity(tblCmnt)
                                acTrans.AddNewlyCreatedDBObject(tblCmnt, True)
                                ' objIdTable now points at the new table, although the loop ends
                                ' right after this branch.
                                objIdTable = tblCmnt.ObjectId

                                Dim resBufXData As ResultBuffer
                                RegAppAdd([ActDbs], "DSCT_UPDATE")
                                resBufXData = New ResultBuffer
                                resBufXData.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
                                resBufXData.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "ST1"))
                                ' Only the first letter of each include flag is stored,
                                ' upper-cased, so "Yes" becomes "Y" and "No" becomes "N". The
                                ' Count and Desc choices shape the columns but are not recorded in
                                ' the xdata.
                                resBufXData.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, strIncIns.Substring(0, 1).ToUpper))
                                resBufXData.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, strIncPnt.Substring(0, 1).ToUpper))
                                resBufXData.Add(New TypedValue(DxfCode.ExtendedDataReal, sglUseScl))
                                tblCmnt.XData = resBufXData
                                AppCommand.ObjectUpdate(tblCmnt.ObjectId)

                                acTrans.Commit()
                            End Using
                            blnDone = True
                        End If

                    Case "Count"
                        strColCnt = CType(IIf(strColCnt = "Yes", "No", "Yes"), String)

                    Case "Desc"
                        strColDes = CType(IIf(strColDes = "Yes", "No", "Yes"), String)

                    Case "Edit"
                        ' Edit changes the Comments text of one named block definition, which the
                        ' List option reports as its description.
                        Dim strOptBlkNam = New PromptStringOptions(vbCrLf & "DS> Block Name:")
                        Dim strRstBlkNam = ActEdt.GetString(strOptBlkNam)
                        If (strRstBlkNam.Status = PromptStatus.OK) Then
                            Dim strBlkNam = CType(strRstBlkNam.StringResult, String)
                            Dim strBlkDes = ""
                            Dim blnBlkFnd As Boolean = False
                            ' The first transaction only reads the current comment. It is closed
                            ' before the dialog opens, so no transaction stays open while the user
                            ' types.
                            Using acTrans = ActDbs.TransactionManager.StartTransaction
                                Dim blkRcd As BlockTableRecord = BlockRecByName([ActDbs], strBlkNam, OpenMode.ForRead)
                                If (Not blkRcd Is Nothing) Then
                                    strBlkDes = blkRcd.Comments
                                    blnBlkFnd = True
                                End If
                                acTrans.Commit()
                            End Using
                            If (blnBlkFnd = True) Then
                                ' The current comment is offered as the starting text of the
                                ' dialog.
                                Dim strNwDesc As String = InputBox("New Description:", "Block Legend", strBlkDes)
                                ' The block is changed only when IsValid accepts the returned
                                ' text; otherwise its comment stays as it was.
                                If (IsValid(strNwDesc) = True) Then
                                    Using acTrans = ActDbs.TransactionManager.StartTransaction
                                        ' The block is opened again by name for writing; it is
                                        ' known to exist from the read above.
                                        Dim blkRcd As BlockTableRecord = BlockRecByName([ActDbs], strBlkNam, OpenMode.ForWrite)
                                        blkRcd.Comments = strNwDesc
                                        acTrans.Commit()
                                    End Using
                                End If
                            Else
                                ' An unknown block name only produces a message, and the loop
                                ' continues.
                                EchoString(ActEdt, "DS> Block Name [" & strBlkNam & "] Not Found !!!", True)
                            End If
                        End If

                    Case "Inserts"
                        strIncIns = CType(IIf(strIncIns = "Yes", "No", "Yes"), String)

                    Case "List"
                        Dim strOptNamFlt = New PromptStringOptions(vbCrLf & "DS> Name Filter:")
                        ' With "*" as the default, Enter lists every block. The filter uses Visual
                        ' Basic Like pattern syntax.
                        strOptNamFlt.DefaultValue = "*"
                        Dim strRstNamFlt = ActEdt.GetString(strOptNamFlt)
                        If (strRstNamFlt.Status = PromptStatus.OK) Then
                            Dim strNamFlt As String = CType(strRstNamFlt.StringResult, String)
                            ' The grid is never shown as a form; it holds the rows so they can be
                            ' sorted and passed to PromptOutput, and it is disposed afterwards.
                            Using dgrView As New DataGridView
                                dgrView.AllowUserToAddRows = False
                                dgrView.RowHeadersVisible = False
                                dgrView.Columns.Add("COL000", "Name")
                                dgrView.Columns.Add("COL000", "Description")
                                dgrView.Tag = "Block Description Report"
                                Using acTrans = ActDbs.TransactionManager.StartTransaction
                                    Dim blkTbl As BlockTable = CType(ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                                    For Each objId As ObjectId In blkTbl
                                        Dim blkRcd As BlockTableRecord = CType(objId.GetObject(OpenMode.ForRead), BlockTableRecord)
                                        If (blkRcd.Name Like strNamFlt) Then
                                            ' Names starting with "*" are anonymous or layout
                                            ' block records, such as *Model_Space, so they are
                                            ' left out of the report.
                                            If (blkRcd.Name.StartsWith("*") = False) Then
                                                dgrView.Rows.Add(blkRcd.Name, blkRcd.Comments)
                                            End If
                                        End If
                                    Next
                                    acTrans.Commit()
                                End Using
                                ' An empty result produces no output at all.
                                If (dgrView.RowCount > 0) Then
                                    SupExtDataGrid.Sort(dgrView, 0, "A")
                                    SupExtDataGrid.PromptOutput(dgrView)
                                End If
                            End Using
                        End If

                    Case "Points"
                        strIncPnt = CType(IIf(strIncPnt = "Yes", "No", "Yes"), String)

                    Case "Scale"
                        Dim dblOptSclFct = New PromptDoubleOptions(vbCrLf & "DS> Scale:")
                        dblOptSclFct.DefaultValue = ToDouble(sglUseScl)
                        dblOptSclFct.UseDefaultValue = True
                        Dim dblRstSclFct = ActEdt.GetDouble(dblOptSclFct)
                        If (dblRstSclFct.Status = PromptStatus.OK) Then
                            sglUseScl = CType(dblRstSclFct.Value, Single)
                        End If

                    Case "Transfer"
                        ' The template's [StyleName] and [StyleDesc] placeholders are replaced per
                        ' point style. With the default template, a style named "Manhole" with
                        ' description "Storm" gives "Manhole - Storm".
                        Dim strTplStr = CType(RegGetValue("C3DTools", C_REGROOT, "TplStr", "[StyleName] - [StyleDesc]"), String)
                        Dim strOptTplStr As String = InputBox("Template String:", "Block Legend", strTplStr)
                        If (IsValid(strOptTplStr) = True) Then
                            Dim intCntr As Integer = 0
                            Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
                            Using acTrans = ActDbs.TransactionManager.StartTransaction
                                ' Each Civil 3D point style is checked. Only styles that draw
                                ' their marker with a block symbol, have a symbol name, and whose
                                ' block exists in this drawing have that block's comment
                                ' overwritten.
                                For Each objIds As ObjectId In civDoc.Styles.PointStyles()
                                    Dim pntStlObj As PointStyle = CType(objIds.GetObject(OpenMode.ForRead), PointStyle)
                                    If (pntStlObj.MarkerType = PointMarkerDisplayType.UseSymbol) Then
                                        If (IsValid(pntStlObj.MarkerSymbolName) = True) Then
                                            Dim strVstStlBlk As String = pntStlObj.MarkerSymbolName
                                            Dim blkRcd As BlockTableRecord = BlockRecByName([ActDbs], strVstStlBlk, OpenMode.ForWrite)
                                            If (Not blkRcd Is Nothing) Then
                                                ' If several styles use the same block, the last one
                                                ' visited sets the comment, and intCntr counts every
                                                ' write, not distinct blocks.
                                                blkRcd.Comments = strOptTplStr.Replace("[StyleName]", pntStlObj.Name).Replace("[StyleDesc]", pntStlObj.Description)
                                                intCntr += 1
                                            End If
                                        End If
                                    End If
                                Next
                                acTrans.Commit()
                            End Using
                            ' The template is saved only after it is accepted and applied, so a
                            ' rejected dialog keeps the previous template.
                            RegPutValue("C3DTools", C_REGROOT, "TplStr", strOptTplStr)
                            EchoString(ActEdt, "DS> Total of (" & CStr(intCntr) & ") Descriptions Transferred.", True)
                        End If

                    Case "Update"
                        '------------------------------------------------------------------------
                        ' ABANDON CHANGES FROM USER, UPDATE EXISTING TABLE OBJECT ONLY
                        '------------------------------------------------------------------------

                        EchoString(ActEdt, "DS> Updating Existing Symbol Table ...", False)
                        Using acTrans = ActDbs.TransactionManager.StartTransaction
                            ' Update refreshes the found table through ObjectUpdate in a committed
                            ' transaction. It does not set blnDone, so the option prompt appears
                            ' again afterwards.
                            AppCommand.ObjectUpdate(objIdTable)
                            acTrans.Commit()
                        End Using
                        EchoString(ActEdt, "DS> Updating Existing Symbol Table ... Done.", True)

                End Select
            Else
                blnDone = True
            End If
        End While

    End Sub

End Module
