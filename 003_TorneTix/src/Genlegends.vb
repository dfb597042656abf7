' Builds and refreshes two kinds of table legend in the active drawing: one for linetypes and one
' for block symbols. The symbol legend also offers tools for editing, listing and filling in block
' descriptions. Each command first scans the drawing for a table that carries DSCT_UPDATE extended
' data with the tag LL1 or ST1. A table it finds is refreshed through AppCommand.ObjectUpdate;
' otherwise the user places a new table whose columns come from the current options. New tables
' receive the same xdata, so later runs find them again, and options persist between sessions
' through GenRegistry under C3DTools.
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports DSC = Autodesk.Civil.DatabaseServices
Imports DSCS = Autodesk.Civil.DatabaseServices.Styles
Imports DSCT = Autodesk.Civil.DatabaseServices.Styles

Public Module GenLegends

    ''' <summary>
    ''' Linetype legend command. If a tagged legend already exists, it is refreshed with no prompts.
    ''' Otherwise the user adjusts prefix, width, scale and description options, then picks a
    ''' corner, and one new table is created.
    ''' </summary>
    Public Sub LtypeLegend()

        '--Set the command help --'
        Call SetCommandHelp(ActEdt, "")

        ' Registry subkey that holds this command's remembered options, kept apart from the symbol
        ' legend's GenSymLeg.
        Dim NamCur As String = "GenLtpLeg"
        Dim IdtTbl As ObjectId = ObjectId.Null

        '--Check for existing linetype legend table --'
        Dim Fltr As New List(Of TypedValue)
        ' Matches only table entities that carry xdata under the DSCT_UPDATE application; tables
        ' from other sources are never picked up.
        Fltr.Add(New TypedValue(DxfCode.Start, "ACAD_TABLE"))
        Fltr.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
        Dim Flt As New SelectionFilter(Fltr.ToArray)
        ' SelectAll reports a non-OK status when nothing matches, so IdtTbl stays null and the
        ' creation branch runs.
        Dim AllTbl As PromptSelectionResult = ActEdt.SelectAll(Flt)
        If AllTbl.Status = PromptStatus.OK Then
            Using Ts As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each IdtObj As ObjectId In AllTbl.Value.GetObjectIds

                    '--Get extended data information --'
                    Dim TypArr() As Short = Nothing, VlrArr() As Object = Nothing
                    If XdataGet(IdtObj.GetObject(OpenMode.ForRead), "DSCT_UPDATE", TypArr, VlrArr) Then
                        ' Compared with the tag stored right after the application name when a
                        ' legend is created. The first LL1 table found wins, so any further LL1
                        ' tables are left untouched.
                        If VlrArr(1) = "LL1" Then
                            IdtTbl = IdtObj
                            Exit For
                        End If
                    End If

                Next
            End Using
        End If

        '--If we have not found a linetype legend to update, then
        If IdtTbl.IsNull Then

            '--Set the default values --'
            Dim TblSca As Single = 0
            Dim ExaWid As Single = 0
            ' The defaults depend on whether model-space linetype scaling is on. With LTSCALE 40
            ' and MSLTSCALE 0, the scale is 40/800 = 0.05 and the example width is 40. With
            ' MSLTSCALE on, they are 40/20 = 2.0 and 2.
            Dim MspScl As Single = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LTSCALE")
            If Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("MSLTSCALE") = 0 Then
                TblSca = MspScl / 800.0
                ExaWid = 40
            Else
                TblSca = MspScl / 20.0
                ExaWid = 2
            End If

            '--Get the user settings --'
            Dim PreStr As String = GenRegistry.RegGetValue("C3DTools", NamCur, "PreStr", "ZLT-")
            ' The computed ExaWid is used only when no width is stored yet. TblSca is never
            ' stored, so it is recomputed from the system variables on every run.
            Dim OutWid As Single = GenRegistry.RegGetValue("C3DTools", NamCur, "ExaWid", ExaWid)
            Dim ColDes As String = GenRegistry.RegGetValue("C3DTools", NamCur, "ColDes", "Yes")

            '--Action keep flag --'
            Dim ActKep As Boolean = False

            '--Get the targets until ESC --'
            Do Until ActKep

                '--Display options --'
                EchoString(ActEdt, String.Format("DS> Prefix:{0}, Width:{1}, Scale:{2}, Description:{3}",
                                                 PreStr, OutWid.ToString("0.0"), TblSca.ToString("0.0000"),
                                                 ColDes), True)

                '--Get the insertion point --'
                Dim PtlRes As PromptPointResult
                ' The loop repeats after each keyword, echoing the updated options. It ends only
                ' after a successful pick or a cancel; any other status simply prompts again.
                Dim PtlOpt As New PromptPointOptions(vbCrLf & "DS> Upper Left Corner:")
                PtlOpt.Keywords.Add("Prefix")
                PtlOpt.Keywords.Add("Width")
                PtlOpt.Keywords.Add("Scale")
                PtlOpt.Keywords.Add("Desc")
                PtlRes = ActEdt.GetPoint(PtlOpt)
                ' The options are written to the registry only on this path, so changes made
                ' before a cancel are discarded.
                If PtlRes.Status = PromptStatus.OK Then

                    '--Update the registry --'
                    GenRegistry.RegPutValue("C3DTools", NamCur, "PreStr", PreStr)
                    GenRegistry.RegPutValue("C3DTools", NamCur, "ExaWid", OutWid)
                    GenRegistry.RegPutValue("C3DTools", NamCur, "ColDes", ColDes)

                    '--Put the text to the drawing --'
                    Using Ts As Transaction = ActDbs.TransactionManager.StartTransaction

                        '--Get the model and paper space block table records --'
                        Dim BtrMdl As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        ' The legend goes into whichever space is current, not necessarily model
                        ' space.
                        Dim BtrPpr As BlockTableRecord = ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite)

                        '--Set the columns to the table --'
                        Dim TblCol As SupExtTable.TableColumn
                        Dim TblAry As New List(Of SupExtTable.TableColumn)

                        '--Add the example column --'
                        TblCol = New SupExtTable.TableColumn
                        ' Column widths are relative units passed to SupExtTable.Initialize.
                        ' Alignment 2 is used for the example column and 1 for the text columns.
                        TblCol.ColNam = "Example" : TblCol.ColWid = 10 : TblCol.ColAli = 2
                        TblAry.Add(TblCol)

                        '--Add the name column --'
                        TblCol.ColNam = "Name" : TblCol.ColWid = 10 : TblCol.ColAli = 1
                        TblAry.Add(TblCol)

                        '--Add the description column --'
                        If ColDes = "Yes" Then
                            ' The description column is optional, so the table has either two or
                            ' three columns.
                            TblCol.ColNam = "Description" : TblCol.ColWid = 30 : TblCol.ColAli = 1
                            TblAry.Add(TblCol)
                        End If

                        '--Create the table object --'
                        Dim TblNew As New Table
                        TblNew.Position = PtlRes.Value
                        ' The table must be initialised before it is appended and registered with
                        ' the transaction, which gives it the ObjectId used below.
                        Call SupExtTable.Initialize(TblNew, "Linetype Table", TblAry)
                        BtrPpr.AppendEntity(TblNew)
                        Ts.AddNewlyCreatedDBObject(TblNew, True)

                        '--Add the update information in an xdata --'
                        Dim rsbXDta As ResultBuffer
                        ' Xdata can only be attached under an application name that is registered
                        ' in the drawing, so this must come before the XData assignment.
                        RegAppAdd(ActDbs, "DSCT_UPDATE")
                        rsbXDta = New ResultBuffer
                        rsbXDta.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
                        ' The xdata layout is: tag, prefix, example width, scale. The tag at this
                        ' position is what the lookup at the top of the command reads back.
                        rsbXDta.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "LL1"))
                        rsbXDta.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, PreStr))
                        rsbXDta.Add(New TypedValue(DxfCode.ExtendedDataReal, OutWid))
                        rsbXDta.Add(New TypedValue(DxfCode.ExtendedDataReal, TblSca))
                        TblNew.XData = rsbXDta
                        ' Runs inside the same transaction as the creation, so the freshly made
                        ' table and its xdata are committed together.
                        Call AppCommand.ObjectUpdate(TblNew.ObjectId)

                        '--Commit the transaction --'
                        Ts.Commit()

                    End Using

                    '--Set the action flag --'
                    ActKep = True

                ElseIf PtlRes.Status = PromptStatus.Keyword Then

                    '--Select the option --'
                    Select Case PtlRes.StringResult
                        ' Each keyword branch changes only local option values and returns to the
                        ' point prompt. Nothing is saved until a point is picked.
                        Case "Prefix"
                            Dim AtrVal As PromptStringOptions
                            Dim AtrRes As PromptResult
                            AtrVal = New PromptStringOptions(vbCrLf & "DS> Prefix String:")
                            AtrVal.DefaultValue = PreStr
                            AtrVal.UseDefaultValue = True
                            AtrRes = ActEdt.GetString(AtrVal)
                            If AtrRes.Status = PromptStatus.OK Then PreStr = AtrRes.StringResult
                        ' A non-OK reply (for example, Esc) keeps the previous width.
                        Case "Width"
                            Dim AtrVal As PromptDoubleOptions
                            Dim AtrRes As PromptDoubleResult
                            AtrVal = New PromptDoubleOptions(vbCrLf & "DS> Example Width:")
                            AtrVal.DefaultValue = OutWid
                            AtrRes = ActEdt.GetDouble(AtrVal)
                            If AtrRes.Status = PromptStatus.OK Then OutWid = AtrRes.Value
                        Case "Scale"
                            Dim AtrVal As PromptDoubleOptions
                            Dim AtrRes As PromptDoubleResult
                            AtrVal = New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
                            AtrVal.DefaultValue = TblSca
                            AtrRes = ActEdt.GetDouble(AtrVal)
                            If AtrRes.Status = PromptStatus.OK Then TblSca = AtrRes.Value
                        ' Desc toggles between Yes and No, the only two values the column test
                        ' checks.
                        Case "Desc"
                            ColDes = IIf(ColDes = "Yes", "No", "Yes")
                    End Select

                ElseIf PtlRes.Status = PromptStatus.Cancel Then

                    '--Set the action flag --'
                    ActKep = True

                End If

            Loop

        Else

            '--Updating existing linetype legend table --'
            EchoString(ActEdt, "DS> Updating Existing Linetype Table ...", False)

            ' An existing legend is refreshed in its own committed transaction. Its stored xdata,
            ' not the current options, drives the refresh.
            Using Ts As Transaction = ActDbs.TransactionManager.StartTransaction
                Call AppCommand.ObjectUpdate(IdtTbl)
                Ts.Commit()
            End Using

            EchoString(ActEdt, "DS> Updating Existing Linetype Table ... Done.", True)

        End If

    End Sub

    ''' <summary>
    ''' Symbol legend command, driven by a keyword menu. The menu changes depending on whether a
    ''' tagged ST1 table already exists, and it keeps looping until the user gives no valid keyword
    ''' or a new table has been placed.
    ''' </summary>
    Public Sub SymbolLegend()

        '--Set the command help --'
        Call SetCommandHelp(ActEdt, "")

        Dim NamCur As String = "GenSymLeg"

        '--Check for existing symbol table --'
        Dim IdtTbl As ObjectId = ObjectId.Null
        Dim Fltr As New List(Of TypedValue)
        Fltr.Add(New TypedValue(DxfCode.Start, "ACAD_TABLE"))
        Fltr.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
        Dim Flt As New SelectionFilter(Fltr.ToArray)
        Dim AllTbl As PromptSelectionResult = ActEdt.SelectAll(Flt)
        If AllTbl.Status = PromptStatus.OK Then
            Using Ts As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each IdtObj As ObjectId In AllTbl.Value.GetObjectIds

                    '--Get extended data information --'
                    Dim TypArr() As Short = Nothing, VlrArr() As Object = Nothing
                    If XdataGet(IdtObj.GetObject(OpenMode.ForRead), "DSCT_UPDATE", TypArr, VlrArr) Then
                        ' Uses the same first-match rule as the linetype lookup, but with the ST1
                        ' tag. The result decides which keywords are offered in the loop.
                        If VlrArr(1) = "ST1" Then
                            IdtTbl = IdtObj
                            Exit For
                        End If
                    End If

                Next
            End Using
        End If

        '--Get the include insert value --'
        Dim IncIns As String = GenRegistry.RegGetValue("C3DTools", NamCur, "IncIns", "Yes")

        '--Get the include point value --'
        Dim IncPnt As String = GenRegistry.RegGetValue("C3DTools", NamCur, "IncPnt", "Yes")

        '--Get the column setting --'
        Dim ColCnt As String = GenRegistry.RegGetValue("C3DTools", NamCur, "ColCnt", "Yes")
        Dim ColDes As String = GenRegistry.RegGetValue("C3DTools", NamCur, "ColDes", "Yes")

        '--Get the scale value --'
        Dim SymScl As Single = GenRegistry.RegGetValue("C3DTools", NamCur, "UseScl", 0.0)


        '--Action keep flag --'
        Dim ActKep As Boolean = False

        '--Get the targets until ESC --'
        Do Until ActKep

            '--Get the user input --'
            Dim KwdOpt As New PromptKeywordOptions(vbCrLf & "DS> Option")

            '--Define a new table --'
            If IdtTbl.IsNull Then

                '--Display new symbol table options --'
                EchoString(ActEdt, String.Format("DS> Include Inserts:{0}, Points:{1}, Count:{2}, Desc:{3}, Scale:{4}",
                                                 IncIns, IncPnt, ColCnt, ColDes, SymScl.ToString("N2")), True)

                '--New symbol table options --'
                KwdOpt.Keywords.Add("Add")
                ' The creation and column options are offered only while no ST1 table is known.
                ' Once a table exists, only the maintenance keywords remain.
                KwdOpt.Keywords.Add("Count")
                KwdOpt.Keywords.Add("Desc")
                KwdOpt.Keywords.Add("Inserts")
                KwdOpt.Keywords.Add("Points")
                KwdOpt.Keywords.Add("Scale")

            End If

            '--Symbol table options --'
            KwdOpt.Keywords.Add("Edit")
            ' Edit, List and Transfer work on block descriptions and are always available.
            KwdOpt.Keywords.Add("List")
            KwdOpt.Keywords.Add("Transfer")

            '--Prompt to update --'
            If IdtTbl.IsValid Then KwdOpt.Keywords.Add("Update")

            ' Allowing an empty reply lets Enter leave the loop through the Else branch.
            KwdOpt.AllowNone = True

            '--Get the user input --'
            Dim KwdRes As PromptResult = ActEdt.GetKeywords(KwdOpt)
            ' A cancel, or any result that GenStrings.IsValid rejects, ends the command.
            If KwdRes.Status = PromptStatus.OK And GenStrings.IsValid(KwdRes.StringResult) Then

                '--Update the registry --'
                Call GenRegistry.RegPutValue("C3DTools", NamCur, "IncIns", IncIns)
                ' The options are saved before the chosen action runs. A toggle made this pass is
                ' saved on the next pass, so toggling and then pressing Enter loses that last
                ' change.
                Call GenRegistry.RegPutValue("C3DTools", NamCur, "IncPnt", IncPnt)
                Call GenRegistry.RegPutValue("C3DTools", NamCur, "ColCnt", ColCnt)
                Call GenRegistry.RegPutValue("C3DTools", NamCur, "ColDes", ColDes)
                Call GenRegistry.RegPutValue("C3DTools", NamCur, "UseScl", SymScl)

                '--Depending on the option --'
                Select Case KwdRes.StringResult

                    ' Places a new symbol table at the picked point. A failed pick leaves the loop
                    ' running.
                    Case "Add"

                        '--Get the insertion point --'
                        Dim PtlOpt As New PromptPointOptions(vbCrLf & "DS> Upper Left Corner:")
                        Dim PtlRes As PromptPointResult = ActEdt.GetPoint(PtlOpt)
                        If PtlRes.Status = PromptStatus.OK Then

                            '--Put the text to the drawing --'
                            Using Ts As Transaction = ActDbs.TransactionManager.StartTransaction

                                '--Get the model and paper space block table records --'
                                Dim BtrMdl As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                                Dim BtrPpr As BlockTableRecord = ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite)

                                '--Set the columns to the table --'
                                Dim TblCol As SupExtTable.TableColumn
                                Dim TblAry As New List(Of SupExtTable.TableColumn)

                                '--Add the symbol column --'
                                TblCol = New SupExtTable.TableColumn
                                ' Alignment 3 is used only for the numeric Count column. Count and
                                ' Description are each optional, so the table has two to four
                                ' columns.
                                TblCol.ColNam = "Symbol" : TblCol.ColWid = 7 : TblCol.ColAli = 2
                                TblAry.Add(TblCol)

                                '--Add the name column --'
                                TblCol.ColNam = "Name" : TblCol.ColWid = 12 : TblCol.ColAli = 1
                                TblAry.Add(TblCol)

                                '--Add the count column --'
                                If ColCnt = "Yes" Then
                                    TblCol.ColNam = "Count" : TblCol.ColWid = 6 : TblCol.ColAli = 3
                                    TblAry.Add(TblCol)
                                End If

                                '--Add the description column --'
                                If ColDes = "Yes" Then
                                    TblCol.ColNam = "Description" : TblCol.ColWid = 24 : TblCol.ColAli = 1
                                    TblAry.Add(TblCol)
                                End If

                                '--Create the table object --'
                                Dim TblNew As New Table
                                TblNew.Position = PtlRes.Value
                                Call SupExtTable.Initialize(TblNew, "Symbol Table", TblAry)
                                BtrPpr.AppendEntity(TblNew)
                                Ts.AddNewlyCreatedDBObject(TblNew, True)

                                '--Set the symbol table identifier --'
                                IdtTbl = TblNew.ObjectId

                                '--Add the update information in an xdata --'
                                Dim rsbXDta As ResultBuffer
                                RegAppAdd(ActDbs, "DSCT_UPDATE")
                                rsbXDta = New ResultBuffer
                                rsbXDta.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
                                rsbXDta.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "ST1"))
                                ' Only the first letter is stored, so Yes becomes Y and No becomes
                                ' N.
                                rsbXDta.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, IncIns.Substring(0, 1).ToUpper))
                                rsbXDta.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, IncPnt.Substring(0, 1).ToUpper))
                                rsbXDta.Add(New TypedValue(DxfCode.ExtendedDataReal, SymScl))
                                TblNew.XData = rsbXDta
                                ' The stored xdata layout is: tag, inserts flag, points flag,
                                ' scale.
                                Call AppCommand.ObjectUpdate(TblNew.ObjectId)

                                '--Commit the transaction --'
                                Ts.Commit()

                            End Using

                            '--Set the action flag --'
                            ActKep = True

                        End If

                    Case "Count"
                        ' Count and Desc only choose which columns a new table gets, so they
                        ' matter only before Add.
                        ColCnt = IIf(ColCnt = "Yes", "No", "Yes")
                    Case "Desc"
                        ColDes = IIf(ColDes = "Yes", "No", "Yes")
                    ' Edits a block's Comments, which the List and Transfer options also read.
                    Case "Edit"

                        '--Prompt to enter the block name --'
                        Dim StrAtr As New PromptStringOptions(vbCrLf & "DS> Block Name:")
                        Dim StrRes As PromptResult = ActEdt.GetString(StrAtr)
                        If StrRes.Status = PromptStatus.OK Then

                            '--The existing comment --'
                            Dim ExsCmt As String = ""

                            '--The block record exists --'
                            Dim BlkExs As Boolean = False

                            '--The new block name --'
                            Dim BlkNam As String = StrRes.StringResult

                            '--Get the block record --'
                            Using Ts As Transaction = ActDbs.TransactionManager.StartTransaction

                                ' The block is looked up once read-only to fetch its current
                                ' comment as the prompt default. Unknown names skip the edit.
                                Dim BtrEdt As BlockTableRecord = BlockRecByName(ActDbs, BlkNam, OpenMode.ForRead)
                                If BtrEdt IsNot Nothing Then
                                    ExsCmt = BtrEdt.Comments
                                    BlkExs = True
                                End If

                                Ts.Commit()

                            End Using

                            '--Update the block description --'
                            If BlkExs Then
                                Dim NewCmt As String
                                ' The existing comment is offered as the default. The block is
                                ' updated only when GenStrings.IsValid accepts the reply.
                                NewCmt = InputBox("New Description:", "Block Legend", ExsCmt)
                                If GenStrings.IsValid(NewCmt) Then
                                    Using Ts As Transaction = ActDbs.TransactionManager.StartTransaction
                                        ' Reopened for write in a second transaction, because the
                                        ' first one has already been committed.
                                        Dim BtrEdt As BlockTableRecord = BlockRecByName(ActDbs, BlkNam, OpenMode.ForWrite)
                                        BtrEdt.Comments = NewCmt
                                        Ts.Commit()
                                    End Using
                                End If
                            Else
                                EchoString(ActEdt, "DS> Block Name [" & BlkNam & "] Not Found !!!", True)
                            End If

                        End If

                    Case "Inserts"
                        IncIns = IIf(IncIns = "Yes", "No", "Yes")
                    Case "List"

                        '--Prompt to enter a filter --'
                        Dim StrAtr As New PromptStringOptions(vbCrLf & "DS> Name Filter:")
                        ' The default filter * matches every name through the Like operator.
                        StrAtr.DefaultValue = "*"
                        Dim StrRes As PromptResult = ActEdt.GetString(StrAtr)
                        If StrRes.Status = PromptStatus.OK Then

                            '--The name filter --'
                            Dim NamFil As String
                            NamFil = StrRes.StringResult

                            '--Create a new data grid to display the block information --'
                            Using NewGrd As New DataGridView

                                '--Set the properties of the data grid --'
                                NewGrd.AllowUserToAddRows = False
                                NewGrd.RowHeadersVisible = False
                                NewGrd.Columns.Add("COL000", "Name")
                                NewGrd.Columns.Add("COL000", "Description")
                                NewGrd.Tag = "Block Description Report"

                                Using Ts As Transaction = ActDbs.TransactionManager.StartTransaction

                                    '--Get the blocks from the database -- '
                                    Dim BltTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
                                    For Each BltIdt As ObjectId In BltTbl
                                        Dim BltRec As BlockTableRecord = BltIdt.GetObject(OpenMode.ForRead)
                                        ' Like supports wildcards such as * and ?. For example, a
                                        ' filter of TREE* keeps TREE01 and TREE_BIG.
                                        If BltRec.Name Like NamFil Then
                                            ' Names beginning with * are skipped, so the report
                                            ' lists only ordinary named blocks.
                                            If Not BltRec.Name.StartsWith("*") Then NewGrd.Rows.Add(BltRec.Name, BltRec.Comments)
                                        End If
                                    Next

                                    '--Commit the transaction --'
                                    Ts.Commit()

                                End Using

                                '--Show the output if any --'
                                If NewGrd.RowCount > 0 Then
                                    ' The rows are sorted by the Name column before display. An
                                    ' empty result shows nothing.
                                    SupExtDataGrid.Sort(NewGrd, 0, "A")
                                    SupExtDataGrid.PromptOutput(NewGrd)
                                End If

                            End Using

                        End If

                    Case "Points"
                        IncPnt = IIf(IncPnt = "Yes", "No", "Yes")
                    Case "Scale"

                        '--Get the system default or previous setting --'
                        Dim DblAtr As New PromptDoubleOptions(vbCrLf & "DS> Scale:")
                        ' The current scale is both shown and accepted as the default, so pressing
                        ' Enter keeps it.
                        DblAtr.DefaultValue = GenSingle.ToDouble(SymScl) : DblAtr.UseDefaultValue = True
                        Dim DblRes As PromptDoubleResult = ActEdt.GetDouble(DblAtr)
                        If DblRes.Status = PromptStatus.OK Then
                            SymScl = DblRes.Value
                        End If

                    Case "Transfer"

                        '--Get the default string template --'
                        Dim StrTpl As String

                        '--Get the last template used if any --'
                        StrTpl = GenRegistry.RegGetValue("C3DTools", NamCur, "TplStr", "[StyleName] - [StyleDesc]")

                        '--Ask the user to modify the template if needed --'
                        StrTpl = InputBox("Template String:", "Block Legend", StrTpl)
                        ' The template is applied, and saved for next time, only when
                        ' GenStrings.IsValid accepts it.
                        If GenStrings.IsValid(StrTpl) Then

                            '--Initialized the number of descriptions transferred --'
                            Dim IntCnt As Integer = 0

                            '--Get the civil document --'
                            Dim CvlDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

                            '--Get the point styles from the database -- '
                            Using Ts As Transaction = ActDbs.TransactionManager.StartTransaction

                                ' Copies point-style information into the Comments of each block
                                ' that a style uses as its marker.
                                For Each PTyIdt As ObjectId In CvlDoc.Styles.PointStyles
                                    Dim PTyObj As DSCS.PointStyle = PTyIdt.GetObject(OpenMode.ForRead)
                                    ' Only styles that draw a block symbol as their marker, and
                                    ' that name one, are considered.
                                    If PTyObj.MarkerType = DSCT.PointMarkerDisplayType.UseSymbolForMarker Then
                                        If GenStrings.IsValid(PTyObj.MarkerSymbolName) Then
                                            Dim BlkNam As String
                                            BlkNam = PTyObj.MarkerSymbolName
                                            Dim BtrObj As BlockTableRecord = BlockRecByName(ActDbs, BlkNam, OpenMode.ForWrite)
                                            If BtrObj IsNot Nothing Then
                                                ' With the default template, a style named MH-San
                                                ' and described as Sanitary Manhole writes "MH-San -
                                                ' Sanitary Manhole". If two styles share a block,
                                                ' the later one in the collection overwrites the
                                                ' comment.
                                                BtrObj.Comments = StrTpl.Replace("[StyleName]", PTyObj.Name).Replace("[StyleDesc]", PTyObj.Description)
                                                ' Counts each write, so a block shared by two styles
                                                ' is counted twice.
                                                IntCnt += 1
                                            End If
                                        End If
                                    End If
                                Next

                                ' All comment changes are committed at once, after every style has
                                ' been visited.
                                Ts.Commit()

                            End Using

                            '--Set the new string template --'
                            GenRegistry.RegPutValue("C3DTools", NamCur, "TplStr", StrTpl)

                            '--Show the total number of descriptions transferred --'
                            EchoString(ActEdt, "DS> Total of (" & IntCnt & ") Descriptions Transferred.", True)

                        End If



                    ' Offered only when a table was found, or after one was created in this run.
                    ' Once the refresh is done, the menu loops again.
                    Case "Update"

                        '--Updating existing symbol table --'
                        EchoString(ActEdt, "DS> Updating Existing Symbol Table ...", False)

                        Using Ts As Transaction = ActDbs.TransactionManager.StartTransaction
                            Call AppCommand.ObjectUpdate(IdtTbl)
                            Ts.Commit()
                        End Using

                        EchoString(ActEdt, "DS> Updating Existing Symbol Table ... Done.", True)

                End Select

            Else
                ' Any reply that does not lead into the option handling, including a cancel or an
                ' empty one, ends the command.
                ActKep = True
            End If

        Loop

    End Sub

End Module
