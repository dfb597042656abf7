Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Imports DotNetSupp

''' <summary>
''' Dialog that edits the drawing's point description keys through one transaction, TrnAct, opened
''' at load. Accept commits the changes and Cancel aborts them. Closing any other way only disposes
''' the transaction, and AutoCAD discards uncommitted changes on dispose.
''' </summary>
Public Class PntDescKeys
	'
	'	Cancel - Quit without saving changes
	'
	Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
		'
		'	Cleanup
		'
		ActVue.Dispose()
		'
		'	Abort all changes
		'
		TrnAct.Abort()
		'
		'	Clean Up Local Collections
		'
		IsInit = True
		' IsInit is set before Close so that any CellEndEdit raised while the form closes does not
		' write into a transaction that has already ended.
		Close()
	End Sub
	'
	'	Accept - Save Changes and Quit
	'
	Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
		'
		'	Cleanup
		'
		ActVue.Dispose()
		'
		'	Commit Transaction
		'
		TrnAct.Commit()
		'
		'	Dispose of Local Variables
		'
		IsInit = True
		Close()
	End Sub
	'
	'	Event
	'
	Private Sub CmdBeg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBeg.Click
		' Runs the action chosen in CmdLst. The style actions look up FldOne.Text in the current
		' drawing's style references and apply that style to every selected row. An unknown name
		' changes nothing and shows a message.
		Dim BlnOpe As Boolean
		Dim IntCnt As Integer
		Dim PrcCiv As CivilDocument
		Dim PtStDic As Dictionary(Of String, ObjectId)
		Dim PrcOid As ObjectId
		Dim PrcRow As DataGridViewRow
		Dim PrcPdk As PointDescriptionKey
		Dim PtLbDic As Dictionary(Of String, ObjectId)
		'
		'	Initialize Processing State and Commence Actions
		'
		IsInit = True
		'
		Select Case CmdLst.Text
			Case "Select All", "Clear All"
				'
				'	Selection Operations
				'
				BlnOpe = CmdLst.Text.StartsWith("Select")
				'
				For IntCnt = 0 To WrkGrd.RowCount - 1 Step 1
					WrkGrd.Rows(IntCnt).Selected = BlnOpe AndAlso Not WrkGrd.Rows(IntCnt).IsNewRow
				Next
			Case "Set LabelStyle"
				'
				'	Set Label StyleId
				'	
				PrcCiv = CivilDocument.GetCivilDocument(ActDbs)
				PtLbDic = CivCommon.PointLabelReference(PrcCiv)
				'
				If PtLbDic.ContainsKey(FldOne.Text) = True Then
					'
					'	Update Point Description Key
					'
					For Each PrcRow In WrkGrd.SelectedRows
						'
						'	Get and Open Point Description Key
						'
						PrcOid = ObjMix2Oid(PrcRow.Cells(7).Value)
						' Column 7 is HndCol, the key's handle as hex text written by
						' DataGridFill.
						PrcPdk = PrcOid.GetObject(OpenMode.ForWrite)
						'
						Using PrcPdk
							PrcPdk.LabelStyleId = PtLbDic.Item(FldOne.Text)
							WrkGrd.Item(3, PrcRow.Index).Value = FldOne.Text
						End Using
					Next
				Else
					'
					'	Notify User of Error
					'
					MsgBox("LabelStyle Record Not Found")
				End If
				'
				'	Clean Up
				'
				PrcCiv.Dispose()
			Case "Set PointStyle"
				'
				'	Set Point StyleId
				'
				PrcCiv = CivilDocument.GetCivilDocument(ActDbs)
				PtStDic = CivCommon.PointStyleReference(PrcCiv)
				'
				If PtStDic.ContainsKey(FldOne.Text) = True Then
					'
					'	Update Point Description Key
					'
					For Each PrcRow In WrkGrd.SelectedRows
						'
						'	Get and Open Point Description Key
						'
						PrcOid = ObjMix2Oid(PrcRow.Cells(7).Value)
						PrcPdk = PrcOid.GetObject(OpenMode.ForWrite)
						'
						Using PrcPdk
							PrcPdk.StyleId = PtStDic.Item(FldOne.Text)
							WrkGrd.Item(2, PrcRow.Index).Value = FldOne.Text
						End Using
					Next
				Else
					'
					'	Notify User of Error
					'
					MsgBox("PointStyle Record Not Found")
				End If
				'
				'	Clean Up
				'
				PrcCiv.Dispose()
		End Select
		'
		'	Finalize Processing State
		'
		IsInit = False
	End Sub
	'
	'	Event
	'
	Private Sub CmdLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdLst.SelectedIndexChanged
		' Only the two style actions take input. FldOne is prefilled with "<default>", the text
		' DataGridFill shows for keys with no style applied.
		Select Case CmdLst.Text
			Case "Set LabelStyle", "Set PointStyle"
				LabOne.Visible = True
				LabOne.Text = "Value:"
				FldOne.Visible = True
				FldOne.Text = "<default>"
				LabTwo.Visible = False
				LabTwo.Text = ":"
				FldTwo.Visible = False
				FldTwo.Text = ""
			Case Else
				LabOne.Visible = False
				FldOne.Visible = False
				LabTwo.Visible = False
				FldTwo.Visible = False
		End Select
	End Sub
	'
	'	State Variables
	'
	Private IsInit As Boolean = True
	''' <summary>
	''' DataGridInit receives this field ByRef and assigns a new table to it; DataGridFill refills
	''' it in place.
	''' </summary>
	Private ActTbl As New DataTable
	''' <summary>
	''' Set by DataGridSort to ActTbl's DefaultView and bound as the grid's data source.
	''' </summary>
	Private ActVue As DataView = Nothing
	''' <summary>
	''' Help topic key passed to ShowHelp.
	''' </summary>
	Private ObjKey As String = "PntDesKey"
	Private TrnAct As Transaction = Nothing
	'
	'	Program Constants
	'
	Private Const GrpCol As Integer = 0
	Private Const CodCol As Integer = 1
	Private Const PstCol As Integer = 2
	Private Const LstCol As Integer = 3
	Private Const FmtCol As Integer = 4
	Private Const LayCol As Integer = 5
	Private Const SclCol As Integer = 6
	Private Const HndCol As Integer = 7
	'
	'	Receives Activation Events
	'
	Private Sub PntDescKeys_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
	End Sub
	'
	'	Handles FormClosing Event
	'
	Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		'
		'	Active Document Cleanup
		'
		If ActVue IsNot Nothing Then
			ActVue.Dispose()
		End If
		'
		'	Dispose of Transaction
		'
		If TrnAct IsNot Nothing Then
			' Disposing an uncommitted transaction discards its changes, so closing without Accept
			' leaves the drawing as it was.
			TrnAct.Dispose()
		End If
	End Sub
	'
	'	Keydown Event Handler
	'
	Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
		' Escape reaches the form because KeyPreview is set True in Load.
		If e.KeyCode = Keys.Escape Then
			Me.Close()
		End If
	End Sub
	'
	'	Trap Form Load Event
	'
	Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'
		'	Themeing
		'
		If DarkTheme(ActEdt) = True Then
			Call SetDark(Me, AppUseBlu)
		End If
		'
		'	Open Transaction
		'
		TrnAct = ActDbs().TransactionManager.StartTransaction
		'
		'	Initialize Data Grid
		'
		Call DataGridInit(ActTbl)
		' The transaction must be started before the grid is filled, because every
		' ObjectId.GetObject in this form opens through the top transaction.
		Call DataGridFill()
		'
		'	Set Column Widths
		'
		WrkGrd.Columns.Item(CodCol).Width = 150
		' Clearing the current cell keeps the first row from starting selected or in edit.
		WrkGrd.CurrentCell = Nothing
		'
		'	Initialize Forms
		'
		KeyPreview = True
		'
		'	End Initialization
		'
		IsInit = False
	End Sub
	'
	'	Show Help Button
	'
	Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
		ShowHelp(ActEdt, ObjKey)
	End Sub
	'
	'	Copy DataGrid Contents to Clipboard
	'
	Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
		SendToClipboard(WrkGrd)
	End Sub
	'
	'	Delete Rows Button
	'
	Private Sub TbrDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrDel.Click
		Dim PrcOid As ObjectId
		Dim PrcRow As DataGridViewRow
		Dim PrcPdk As PointDescriptionKey
		'
		'	Drop Points from Collection
		'
		For Each PrcRow In WrkGrd.SelectedRows
			'
			'	Get and Open DescriptionKey
			'
			PrcOid = ObjMix2Oid(PrcRow.Cells(HndCol).Value)
			PrcPdk = PrcOid.GetObject(OpenMode.ForWrite)
			'
			Using PrcPdk
				' The erase goes through TrnAct, so Cancel brings the key back.
				PrcPdk.Erase()
			End Using
			'
			'	Remove Grid Row
			'
			WrkGrd.Rows.RemoveAt(PrcRow.Index)
		Next
	End Sub
	'
	'	Send to Excel
	'
	Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
		Call SendToExcel(WrkGrd, False)
	End Sub
	'
	'	Export Details to File
	'
	Private Sub TbrExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExp.Click
		'
		'	Initialize Dialog
		'
		Using NewFil As New SaveFileDialog
			'
			With NewFil
				.Filter = "Microsoft Excel OpenXML (*.xlsx)|*.xlsx"
				.Title = "Specify Output File"
				'
				'	Show and Process Dialog
				'
				If .ShowDialog = Windows.Forms.DialogResult.OK Then
					'
					'	Make Sure Output File Isn't Open
					'
					If Not FileInUse(.FileName) = True Then
						' The output file is checked for another open handle first, so that an
						' open workbook is not overwritten mid-save.
						If DataGridSave(.FileName) = False Then
							MsgBox("Error Exporting File", MsgBoxStyle.Exclamation, "C3DTools Description Keys")
						End If
					Else
						MsgBox("File Appears Open (In Excel)", MsgBoxStyle.Exclamation)
					End If
				End If
			End With
		End Using
	End Sub
	'
	'	Import Data into Drawing from File
	'
	Private Sub TbrImp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrImp.Click
		' Reads the first sheet of an .xlsx file and merges its rows into the drawing by Group and
		' Code. The grid is then reloaded from the drawing, not from the file.
		Dim NewCol As DataTable
		'
		'	Initialize Dialog
		'
		Using NewFil As New OpenFileDialog
			'
			With NewFil
				.Filter = "Microsoft Excel OpenXML (*.xlsx)|*.xlsx"
				.Title = "Specify Source File"
				'
				'	Show and Process Dialog
				'
				If .ShowDialog = Windows.Forms.DialogResult.OK Then
					'
					'	Load Datatable
					'
					NewCol = DataGridLoad(.FileName)
					'
					If NewCol.Rows.Count > 0 Then
						'
						'	Merge Data Into Current Table
						'
						DataGridMerge(NewCol)
						'
						'	Refresh Grid
						'
						DataGridFill()
						'
						'	Dispose of Table
						'
						NewCol.Clear()
						NewCol = Nothing
					End If
				End If
			End With
		End Using
	End Sub
	'
	'	Purge Description Keys in Current Drawing
	'
	Private Sub TbrNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrNew.Click
		' Despite the button's caption, this purges: every key set in the drawing is emptied and
		' erased, and the grid table is rebuilt empty. All of this goes through TrnAct, so Cancel
		' still restores the sets.
		Dim PrcOid As ObjectId
		Dim PrcDks As PointDescriptionKeySet
		Dim PrcSet As PointDescriptionKeySetCollection
		'
		If MsgBox("Purge all existing description keys in current drawing?", _
		   MsgBoxStyle.YesNo, "C3DTools Description Keys") = MsgBoxResult.Yes Then
			'
			'	Get the Existing Description Key Collection
			'
			PrcSet = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(ActDbs)
			'
			If PrcSet.Count > 0 Then
				'
				'	Process Each Set
				'
				For Each PrcOid In PrcSet
					'
					'	Open PointDescriptionKeySet
					'
					PrcDks = PrcOid.GetObject(OpenMode.ForWrite)
					'
					Using PrcDks
						'
						'	Clear Content
						'
						PrcDks.Clear()
						PrcDks.Erase()
					End Using
				Next
			End If
			'
			'	Initialize Working Table
			'
			PrcSet.Clear()
			Call DataGridInit(ActTbl)
		End If
	End Sub
	'
	'	Send to Printer
	'
	Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
		' The handle column is hidden only during output, so the internal handle does not appear
		' in the page; it is shown again afterwards.
		WrkGrd.Columns.Item("Handle").Visible = False
		Call SendToBrowser(WrkGrd)
		WrkGrd.Columns.Item("Handle").Visible = True
	End Sub
	'
	'	Scan Folder to Harvest Point Description Keys
	'
	Private Sub TbrScn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrHar.Click
		' Reads description keys from other drawings without opening them in the editor and merges
		' them into the current drawing. Files saved by a newer release than the running one are
		' skipped and reported on the command line.
		Using NewFil As New OpenFileDialog
			With NewFil
				.Filter = "All Supported Formats|*.dwg;*.dwt|" & _
						  "AutoCAD Drawing File (*.dwg)|*.dwg|" & _
						  "AutoCAD Drawing Template (*.dwt)|*.dwt"
				.Title = "Select Files to Import"
				.Multiselect = True
				If System.Diagnostics.Debugger.IsAttached = True Then
					' Only when a debugger is attached does the dialog start in this folder.
					.InitialDirectory = "D:\Temp\Data\DescKeys"
				End If
				If .ShowDialog = Windows.Forms.DialogResult.OK Then
					'
					'	Pause Evaluation of Grid
					'
					WrkGrd.SuspendLayout()
					'
					'	Initialize Working Table
					'
					Dim NewTbl As DataTable = ActTbl.Clone
					'
					'	Initialize Progress Meter
					'
					ProgressInit(ActEdt, "Evaluating:", .FileNames.Length)
					'
					'	Process Each File
					'
					For Each PrcFil As String In .FileNames
						'
						'	Check Drawing Version
						'
						If DwgVersInt(PrcFil) <= VersionNum(ActEdt) Then
							'
							'	Get Active Document Database
							'
							Dim ActDwg As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
							'
							'	Get Source Database
							'
							Using LclDbs As New Database(False, True)
								'
								'	File Specific Objects
								'
								Dim LclCiv As CivilDocument
								' ObjectIds only have meaning in their own database, so styles and
								' layers are carried across by name through these dictionaries.
								Dim LayDic As Dictionary(Of ObjectId, String)
								Dim PtLbDic As Dictionary(Of ObjectId, String)
								Dim PtStDic As Dictionary(Of ObjectId, String)
								'
								'	Read Drawing File
								'
								LclDbs.ReadDwgFile(PrcFil, IO.FileShare.Read, False, Nothing)
								'
								'	Create and Start Transaction in Work Database
								'
								Using LclTrn As Transaction = LclDbs.TransactionManager.StartTransaction
									'
									'	Collect Layer Dictionary and Style Dictionaries
									'
									LclCiv = CivilDocument.GetCivilDocument(LclDbs)
									'
									LayDic = SupExtDatabase.LayerNameDictionary(LclDbs)
									PtStDic = CivCommon.PointStyleDictionary(LclCiv)
									PtLbDic = CivCommon.PointLabelDictionary(LclCiv)
									'
									'	Get the Description Key Collection
									'
									Dim PntDsc As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(LclDbs)
									'
									If PntDsc.Count > 0 Then
										'
										'	Process Each Set
										'
										For Each PrcOid As ObjectId In PntDsc
											'
											'	Open PointDescriptionKeySet
											'
											Dim PrcDks As PointDescriptionKeySet = PrcOid.GetObject(OpenMode.ForRead)
											'
											Using PrcDks
												Dim DksIds As ObjectIdCollection = PrcDks.GetPointDescriptionKeyIds
												'
												For Each DskItm As ObjectId In DksIds
													Dim DskOid As ObjectId = DskItm
													Dim DskPdk As PointDescriptionKey = DskOid.GetObject(OpenMode.ForRead)
													'
													Using DskPdk
														'
														'	Check to See if Item Already Within Work Table
														'
														Dim IndKey As String = "Group = '" & Replace(PrcDks.Name, "'", "''") & "' And Code = '" & Replace(DskPdk.Code, "'", "''") & "'"
														'
														If NewTbl.Select(IndKey).Length = 0 Then
															'
															'	Add Data to Table
															'
															Dim NewRow As DataRow = NewTbl.Rows.Add()
															'
															'	Populate Contents of Row
															'
															NewRow(GrpCol) = True
															' The filter above doubles single quotes so names
															' containing an apostrophe still parse. Across all
															' chosen files, only the first key found for a given
															' Group and Code is kept.
															NewRow(GrpCol) = PrcDks.Name
															NewRow(CodCol) = DskPdk.Code
															If DskPdk.ApplyStyleId = True AndAlso PtStDic.ContainsKey(DskPdk.StyleId) = True Then
																NewRow(PstCol) = PtStDic.Item(DskPdk.StyleId)
															End If
															If DskPdk.ApplyLabelStyleId = True Then
																If DskPdk.LabelStyleId.IsValid = True Then
																	NewRow(LstCol) = PtLbDic.Item(DskPdk.LabelStyleId)
																End If
															End If
															NewRow(FmtCol) = DskPdk.Format
															If DskPdk.ApplyLayerId = True Then
																' A layer that cannot be resolved is ignored and
																' leaves the cell empty.
																Try
																	If DskPdk.LayerId.IsValid = True AndAlso LayDic.ContainsKey(DskPdk.LayerId) = True Then
																		NewRow(LayCol) = LayDic.Item(DskPdk.LayerId)
																	End If
																Catch ex As System.Exception
																End Try
															End If
															' The scale column holds the scale parameter when it
															' applies, otherwise the fixed scale factor,
															' otherwise nothing.
															If DskPdk.ApplyScaleParameter = True Then
																NewRow(SclCol) = DskPdk.ScaleParameter
															Else If DskPdk.ApplyFixedScaleFactor Then
																NewRow(SclCol) = DskPdk.FixedScaleFactor
															End If
														End If
													End Using
												Next
											End Using
										Next
									End If
									'
									'	Clean Up Civil Document
									'
									LclCiv.Dispose()
									'
									'	Commit Transaction
									'
									LclTrn.Commit()
								End Using
							End Using
							'
							'	Restore Initial WorkingDatabase
							'
							HostApplicationServices.WorkingDatabase = ActDwg
						Else
							'
							'	File from Future Version - Skip
							'
							EchoString(ActEdt, "DS> [" & IO.Path.GetFileNameWithoutExtension(PrcFil) & "] Skipped, Drawing Version Higher!", True)
						End If
						'
						'	Increment Progress Bar
						'
						ProgressBump(ActEdt)
					Next
					'
					'	Stop Progress Meter
					'
					ProgressStop(ActEdt)
					'
					'	Merge Data Into Current Table
					'
					If NewTbl.Rows.Count > 0 Then
						' The elapsed time is echoed once the merge and the grid refresh have
						' finished.
						Dim ClkTim As Date = Now()
						'
						EchoString(ActEdt, "DS> Merging (" & NewTbl.Rows.Count & ") Records ... ", False)
						DoEvents()
						'
						'	Perform Merge
						'
						DataGridMerge(NewTbl)
						'
						'	Refresh Grid
						'
						DataGridFill()
						'
						'	Complete Message
						'
						EchoString(ActEdt, "DS> Merging (" & NewTbl.Rows.Count & ") Records ... " & Now.Subtract(ClkTim).TotalSeconds.ToString("0.0000 Seconds"), True)
						DoEvents()
						'
						'	Release Memory
						'
						NewTbl.Clear()
						NewTbl = Nothing
					End If
					WrkGrd.ResumeLayout()
				End If
			End With
		End Using
		'
		'	End of Program
		'
	End Sub
	'
	'	Sort Grid View
	'
	Private Sub TbrSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSrt.Click
		'
		'	Sort
		'
		DataGridSort()
	End Sub
	'
	'	Send to Table
	'
	Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
		'
		'	Set Tag to Filename
		'
		WrkGrd.Tag = "Description Keys"
		WrkGrd.Columns.Item("Handle").Visible = False
		Call SendToTable(WrkGrd)
		WrkGrd.Columns.Item("Handle").Visible = True
	End Sub
	'
	'	Send to Word
	'
	Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
		WrkGrd.Columns.Item("Handle").Visible = False
		Call SendToWord(WrkGrd, False)
		WrkGrd.Columns.Item("Handle").Visible = True
	End Sub
	
	'
	'	Handles Data Entry into Grid
	'
	Private Sub WrkGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEndEdit
		' Writes one edited cell back to its description key. Nothing is written while IsInit is
		' True, so filling, sorting and closing do not echo into the drawing. Nothing is written
		' either unless IsValid accepts both Group and Code.
		Dim PrcOid As ObjectId
		Dim StrVal As String
		'
		'	Commit an Edit
		'
		If IsInit = False AndAlso _
		   IsValid(WrkGrd.Item("Group", e.RowIndex).Value.ToString) = True AndAlso _
		   IsValid(WrkGrd.Item("Code", e.RowIndex).Value.ToString) = True Then
			'
			'	State Variables
			'
			Dim PrcCiv As CivilDocument = CivilDocument.GetCivilDocument(ActDbs)
			'
			'	Get Description Key
			'
			PrcOid = ObjMix2Oid(WrkGrd.Item(HndCol, e.RowIndex).Value)
			StrVal = System.Convert.ToString(WrkGrd.Item(e.ColumnIndex, e.RowIndex).Value)
			'
			'	Commit Changes
			'
			Select Case e.ColumnIndex
				' Column 0 names a key set; a set of that name is created when none exists.
				Case 0
					Dim PrcSet As PointDescriptionKeySetCollection
					Dim SetOid As ObjectId
					'
					'	Group Name - Get the Existing Description Key Collection
					'
					PrcSet = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(ActDbs)
					SetOid = ObjectId.Null
					'
					If PrcSet.Contains(StrVal) = False Then
						'
						'	Add New Set to Collection
						'
						SetOid = PrcSet.Add(StrVal)
					Else
						'
						'	Return Value from Grid
						'
						SetOid = PrcSet.Item(StrVal)
					End If
					'
					'	Open PointDescriptionKeySet
					'
					Using DksSet As PointDescriptionKeySet = SetOid.GetObject(OpenMode.ForWrite)
						'
						'	Get and Open Point Description Key
						'
						Dim NewPdk As PointDescriptionKey = PrcOid.GetObject(OpenMode.ForWrite)
						Dim SrcPdk As ObjectId = ObjectId.Null
						'
						If DksSet.Contains(NewPdk.Code) = False Then
							'
							'	Add New Set and Return Key
							'
							SrcPdk = DksSet.Add(NewPdk.Code)
						Else
							SrcPdk = DksSet.Item(NewPdk.Code)
						End If
						'
						Dim OldPdk As PointDescriptionKey = SrcPdk.GetObject(OpenMode.ForWrite)
						OldPdk.ApplyStyleId = NewPdk.ApplyStyleId
						OldPdk.StyleId = NewPdk.StyleId
						OldPdk.ApplyLabelStyleId = NewPdk.ApplyLabelStyleId
						OldPdk.LabelStyleId = NewPdk.LabelStyleId
						OldPdk.Format = NewPdk.Format
						OldPdk.ApplyLayerId = NewPdk.ApplyLayerId
						OldPdk.LayerId = NewPdk.LayerId
						OldPdk.ScaleParameter = NewPdk.ScaleParameter
						'
						If SrcPdk <> PrcOid Then NewPdk.Erase()
						WrkGrd.Item(HndCol, e.RowIndex).Value = SrcPdk.Handle.Value.ToString("X")
						'
						NewPdk.Dispose()
						OldPdk.Dispose()
					End Using
				Case 1
					'
					'	Code
					'
					Using PrcPdk As PointDescriptionKey = PrcOid.GetObject(OpenMode.ForWrite)
						PrcPdk.Code = WrkGrd.Item(CodCol, e.RowIndex).Value
					End Using
				Case 2
					Using PrcPdk As PointDescriptionKey = PrcOid.GetObject(OpenMode.ForWrite)
						Dim PtStDic As Dictionary(Of String, ObjectId)
						'
						'	Point Style
						'
						PtStDic = CivCommon.PointStyleReference(PrcCiv)
						' A name not found among the drawing's point styles leaves the key
						' unchanged, while the grid keeps showing the typed text.
						If PtStDic.ContainsKey(StrVal) Then PrcPdk.StyleId = PtStDic.Item(StrVal)
					End Using
				Case 3
					Using PrcPdk As PointDescriptionKey = PrcOid.GetObject(OpenMode.ForWrite)
						Dim PtLbDic As Dictionary(Of String, ObjectId)
						'
						'	Label Style
						'
						PtLbDic = CivCommon.PointLabelReference(PrcCiv)
						' The label style follows the same rule as the point style above.
						If PtLbDic.ContainsKey(StrVal) Then PrcPdk.LabelStyleId = PtLbDic.Item(StrVal)
					End Using
				Case 4
					'
					'	Format
					'
					Using PrcPdk As PointDescriptionKey = PrcOid.GetObject(OpenMode.ForWrite)
						PrcPdk.Format = StrVal
					End Using
				Case 5
					Using PrcPdk As PointDescriptionKey = PrcOid.GetObject(OpenMode.ForWrite)
						Dim LayRfr As Dictionary(Of String, ObjectId) = LayerNameReference(ActDbs)
						'
						'	Layer
						'
						If LayRfr.ContainsKey(StrVal) Then PrcPdk.LayerId = LayRfr.Item(StrVal)
					End Using
				Case 6
					Using PrcPdk As PointDescriptionKey = PrcOid.GetObject(OpenMode.ForWrite)
						'
						'	Scale
						'
						PrcPdk.ScaleParameter = ToInteger(StrVal)
					End Using
			End Select
			'
			'	Release Memory
			'
			PrcCiv.Dispose()
		End If
	End Sub
	
	'
	'	Set Default Values for New DataGrid Row
	'
	Private Sub WrkGrd_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles WrkGrd.DefaultValuesNeeded
		' Runs when the user starts the new row. The key is created in the drawing at once, in the
		' first key set, or in a new set named "NEW" when the drawing has none. This gives the row
		' a handle before any of its cells is written back.
		Dim StrNam As String = "NEW"
		Dim StrKey As String = DateTimeKey(Nothing)
		'
		'	Open Default Key Set
		'
		Dim NewOid As ObjectId = ObjectId.Null
		Dim SrcOid As ObjectId = ObjectId.Null
		Dim DksSet As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(ActDbs)
		'
		If DksSet.Count > 0 Then
			Dim PrcOid As ObjectId = DksSet.Item(0)
			Using PrcDks As PointDescriptionKeySet = PrcOid.GetObject(OpenMode.ForRead)
				StrNam = PrcDks.Name
				NewOid = PrcDks.ObjectId
			End Using
		Else
			'
			'	Create New Description Key Collection
			'
			NewOid = DksSet.Add(StrNam)
		End If
		'
		'	Open PointDescriptionKeySet
		'
		Using NewDks As PointDescriptionKeySet = NewOid.GetObject(OpenMode.ForWrite)
			'
			'	Add New Point Description Key
			'
			SrcOid = NewDks.Add(StrKey)
		End Using
		'
		'	Update the Newly Added Row
		'
		With e.Row
			.Cells.Item("Group").Value = StrNam
			.Cells.Item("Code").Value = StrKey
			.Cells.Item("PointStyle").Value = ""
			.Cells.Item("LabelStyle").Value = ""
			.Cells.Item("Format").Value = ""
			.Cells.Item("Layer").Value = ""
			.Cells.Item("Scale").Value = 1
			' The handle is stored as hex text, the same form DataGridFill writes.
			.Cells.Item("Handle").Value = SrcOid.Handle.Value.ToString("X")
		End With
	End Sub
	'
	'	Initialize Data Grid Table
	'
	Public Sub DataGridInit(ByRef PrcTbl As DataTable)
		'
		'	Initialize Working Table
		'
		PrcTbl = New DataTable
		PrcTbl.TableName = "DescKeys"
		' The column order fixes GrpCol through HndCol; adding or moving a column means changing
		' those constants.
		PrcTbl.Columns.Add("Group", GetType(System.String))
		PrcTbl.Columns.Add("Code", GetType(System.String))
		PrcTbl.Columns.Add("PointStyle", GetType(System.String))
		PrcTbl.Columns.Add("LabelStyle", GetType(System.String))
		PrcTbl.Columns.Add("Format", GetType(System.String))
		PrcTbl.Columns.Add("Layer", GetType(System.String))
		PrcTbl.Columns.Add("Scale", GetType(System.Double))
		PrcTbl.Columns.Add("Handle", GetType(System.String))
		'
		'	Assign Data Source
		'
		WrkGrd.DataSource = PrcTbl
	End Sub
	'
	'	Load Data Into Grid and Merge
	'
	Public Function DataGridLoad(ByVal FilNam As String) As DataTable
		' Any extension other than .xlsx returns Nothing. Only the first table of the workbook is
		' used.
		Dim RtnTbl As DataTable = Nothing
		Dim SrcTbl As DataSet
		'
		'	Get Extension Type
		'
		Select Case IO.Path.GetExtension(FilNam).ToUpper
			Case ".XLSX"
				'
				'	Open Excel Document
				'
				SrcTbl = New DataSet
				LoadXLSx(SrcTbl, FilNam)
				RtnTbl = SrcTbl.Tables.Item(0)
		End Select
		'
		'	Return Results
		'
		Return RtnTbl
	End Function
	'
	'	Merge Two Data Tables
	'
	Public Sub DataGridMerge(ByVal DatTbl As DataTable)
		'
		'	Make Sure Table is Valid for Merge
		'
		If DatTbl Is Nothing = False AndAlso _
		   DatTbl.Columns.Contains("Group") = True AndAlso _
		   DatTbl.Columns.Contains("Code") = True Then
			'
			'	Temporarily Pause Drawing On Windows Control
			'
			WrkGrd.SuspendLayout()
			WrkGrd.AllowUserToAddRows = False
			'
			'	Log Results
			'
			Dim ClkTim As Date = Now()
			'
			EchoString(ActEdt, "DS> Evaluating (" & DatTbl.Rows.Count & ") Rows of Data ... ", False)
			' DoEvents lets the command line show the message before the merge blocks the
			' interface.
			DoEvents()
			'
			'	Initialize Work Values
			'
			Dim PrcCiv As CivilDocument = CivilDocument.GetCivilDocument(ActDbs)
			Dim LayRfr As Dictionary(Of String, ObjectId) = LayerNameReference(ActDbs)
			Dim PtStDic As Dictionary(Of String, ObjectId) = CivCommon.PointStyleReference(PrcCiv)
			Dim PtLbDic As Dictionary(Of String, ObjectId) = CivCommon.PointLabelReference(PrcCiv)
			'
			'	Get the Existing Description Key Collection
			'
			Dim PntDsc As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(ActDbs)
			' Both lookups ignore case, and their keys are also upper-cased. Set "Trees" holding
			' code "oak*" is stored in IdxRfr as "TREES|OAK*", so a file row with group "trees"
			' and code "Oak*" finds the same key.
			Dim GrpRfr As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
			Dim IdxRfr As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
			'
			'	Add Each Set Reference to Dictionary for Referenence
			'
			For Each PrcOid As ObjectId In PntDsc
				'
				'	Open PointDescriptionKeySet
				'
				Dim PrcDks As PointDescriptionKeySet = PrcOid.GetObject(OpenMode.ForRead)
				'
				Using PrcDks
					'
					'	Add Set Reference
					'
					GrpRfr.Add(PrcDks.Name.ToUpper, PrcDks.ObjectId)
					'
					'	Add Keys
					'
					For Each DskItm As ObjectId In PrcDks.GetPointDescriptionKeyIds
						Dim DskOid As ObjectId = DskItm
						Dim DskPdk As PointDescriptionKey = DskOid.GetObject(OpenMode.ForRead)
						'
						Using DskPdk
							IdxRfr.Add(PrcDks.Name.ToUpper & "|" & DskPdk.Code.ToUpper, DskPdk.ObjectId)
						End Using
					Next
				End Using
			Next
			'
			'	Declare Work Variables
			'
			Dim IdxStr As String
			Dim StrCod As String
			Dim StrGrp As String
			Dim DatRow As DataRow
			Dim IdxOid As ObjectId
			Dim SetOid As ObjectId
			Dim IdxLst As List(Of String)
			'
			For Each DatRow In DatTbl.Rows
				'
				'	Set Group and Code
				'
				StrGrp = CType(DatRow.Item("Group"), String)
				StrCod = CType(DatRow.Item("Code"), String)
				'
				'	Initialize Work Variables
				'
				SetOid = ObjectId.Null
				IdxOid = ObjectId.Null
				'
				'	Generate Keys
				'
				IdxStr = StrGrp.ToUpper & "|" & StrCod.ToUpper
				'
				'	Create the Index List
				'
				IdxLst = New List(Of String)(IdxStr.Split("|"))
				'
				'	Create Set If Not Present
				'
				If GrpRfr.ContainsKey(IdxLst.Item(0)) = False Then
					' The set is created under the upper-cased name taken from IdxLst, not under
					' the name as written in the file.
					SetOid = PntDsc.Add(IdxLst.Item(0))
					GrpRfr.Add(IdxLst.Item(0), SetOid)
				Else
					SetOid = GrpRfr.Item(IdxLst.Item(0))
				End If
				'
				'	Open PointDescriptionKeySet
				'
				Dim PrcDks As PointDescriptionKeySet = SetOid.GetObject(OpenMode.ForWrite)
				'
				Using PrcDks
					'
					'	Create New PointDescriptionKey If Not Present
					'
					If IdxRfr.ContainsKey(IdxStr) = False Then
						IdxOid = PrcDks.Add(IdxLst.Item(1))
						IdxRfr.Add(IdxStr, IdxOid)
					Else
						'
						'	Deleted Keys May Be In Reference Dictionary
						'
						If PrcDks.Contains(IdxLst.Item(1)) = True Then
							IdxOid = PrcDks.Item(IdxLst.Item(1))
						End If
					End If
					'
					'	Open and Populate the PointDescriptionKey
					'
					If IdxOid.IsValid = True Then
						' IdxOid stays Null when the indexed key is no longer in the set, and the
						' row is then skipped without creating anything.
						Dim DstPdk As PointDescriptionKey = IdxOid.GetObject(OpenMode.ForWrite)
						'
						Using DstPdk
							' The key was added under the upper-cased code, so the code from the
							' file is written back here to keep its original case.
							DstPdk.Code = StrCod
							If DatTbl.Columns.Contains("PointStyle") AndAlso _
							   IsValid(DatRow.Item("PointStyle").ToString) = True AndAlso _
							   PtStDic.ContainsKey(DatRow.Item("PointStyle")) = True Then
								' A style named in the file is applied only when a style of that
								' name exists in the current drawing; otherwise the key keeps its
								' current style.
								DstPdk.StyleId = PtStDic.Item(DatRow.Item("PointStyle"))
							End If
							If DatTbl.Columns.Contains("LabelStyle") AndAlso _
							   IsValid(DatRow.Item("LabelStyle").ToString) = True AndAlso _
							   PtLbDic.ContainsKey(DatRow.Item("LabelStyle")) = True Then
								DstPdk.LabelStyleId = PtLbDic.Item(DatRow.Item("LabelStyle"))
							End If
							If DatTbl.Columns.Contains("Format") AndAlso IsDBNull(DatRow.Item("Format")) = False Then
								DstPdk.Format = DatRow.Item("Format")
							End If
							If DatTbl.Columns.Contains("Layer") AndAlso _
							   IsValid(DatRow.Item("Layer").ToString) = True Then
								Dim LayNam As String = CType(DatRow.Item("Layer"), String)
								If LayRfr.ContainsKey(LayNam) Then
									DstPdk.LayerId = LayRfr.Item(LayNam)
								End If
							End If
							If DatTbl.Columns.Contains("Scale") AndAlso _
							   IsValid(DatRow.Item("Scale").ToString) = True AndAlso _
							   IsNumeric(DatRow.Item("Scale")) = True Then
								DstPdk.ScaleParameter = DatRow.Item("Scale")
							End If
						End Using
					End If
				End Using
			Next
			'
			'	Release Memory
			'
			PrcCiv.Dispose()
			WrkGrd.AllowUserToAddRows = True
			WrkGrd.ResumeLayout()
			'
			'	Log Results
			'
			EchoString(ActEdt, "DS> Evaluating (" & DatTbl.Rows.Count & ") Rows of Data ... " & Now.Subtract(ClkTim).TotalSeconds.ToString("0.0000 Seconds"), True)
			DoEvents()
		End If
	End Sub
	'
	'	Save Data Into Excel
	'
	Public Function DataGridSave(ByVal FilNam As String) As Object
		' Writes a copy of ActTbl, including the Handle column, as the only table of the workbook.
		' The data set is named after the drawing.
		Dim RtnVal As Boolean = False
		Dim NewTbl As DataSet
		'
		'	Get Extension Type
		'
		Select Case IO.Path.GetExtension(FilNam).ToUpper
			Case ".XLSX"
				'
				'	Export Table to Excel
				'
				NewTbl = New DataSet
				With NewTbl
					.DataSetName = DwgName(ActEdt)
					.Tables.Add(ActTbl.Copy)
					RtnVal = SaveXLSx(NewTbl, FilNam, True)
					.Clear()
					.Dispose()
				End With
		End Select
		'
		'	Log Results
		'
		If RtnVal = True Then EchoString(ActEdt, "DS> Export FIle: [" & FilNam & "] Created", True)
		'
		'	Return Results
		'
		Return RtnVal
	End Function
	'
	'	Initialize Working Table
	'
	Public Sub DataGridFill()
		' IsInit is held True while rows are rebuilt so grid events do not write back to the
		' drawing.
		IsInit = True
		'
		'	Initialize Table
		'
		ActTbl.Rows.Clear()
		'
		'	Add Existing Point Description Keys
		'
		WrkGrd.SuspendLayout()
		'
		'	Start Timer
		'
		Dim ClkTim As Date = Now()
		'
		EchoString(ActEdt, "DS> Loading Keys in Current Drawing ... ", False)
		DoEvents()
		'
		'	Get Style References
		'
		Dim ActCiv As CivilDocument = CivilDocument.GetCivilDocument(ActDbs)
		Dim LayDic As Dictionary(Of ObjectId, String) = SupExtDatabase.LayerNameDictionary(ActDbs)
		Dim PtStDic As Dictionary(Of ObjectId, String) = CivCommon.PointStyleDictionary(ActCiv)
		Dim PtLbDic As Dictionary(Of ObjectId, String) = CivCommon.PointLabelDictionary(ActCiv)
		'
		'	Get the Description Key Collection
		'
		Dim PntDsc As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(ActDbs)
		'
		For Each PrcOid As ObjectId In PntDsc
			'
			'	Open PointDescriptionKeySet
			'
			Dim PrcDks As PointDescriptionKeySet = PrcOid.GetObject(OpenMode.ForRead)
			'
			Using PrcDks
				Dim DksIds As ObjectIdCollection = PrcDks.GetPointDescriptionKeyIds
				'
				For Each DskItm As ObjectId In DksIds
					Dim DskOid As ObjectId = DskItm
					'
					'	Just In Case Orphan Keys are Found Within Collection
					'
					If DskOid.IsErased = False Then
						Dim DskPdk As PointDescriptionKey = DskOid.GetObject(OpenMode.ForRead)
						'
						Using DskPdk
							'
							'	Add Data to Table
							'
							Dim NewRow As DataRow = ActTbl.Rows.Add()
							'
							'	Populate Contents of Row
							'
							NewRow(GrpCol) = True
							NewRow(GrpCol) = PrcDks.Name
							NewRow(CodCol) = DskPdk.Code
							' "<default>" is shown when no style is applied or the style id is not
							' among the drawing's styles. The style actions prefill the same text.
							NewRow(PstCol) = "<default>"
							If DskPdk.ApplyStyleId = True _
							   AndAlso PtStDic.ContainsKey(DskPdk.StyleId) = True Then
								NewRow(PstCol) = PtStDic.Item(DskPdk.StyleId)
							End If
							NewRow(LstCol) = "<default>"
							If DskPdk.ApplyLabelStyleId = True AndAlso _
							   PtLbDic.ContainsKey(DskPdk.LabelStyleId) = True Then
								NewRow(LstCol) = PtLbDic.Item(DskPdk.LabelStyleId)
							End If
							NewRow(FmtCol) = DskPdk.Format
							If DskPdk.ApplyLayerId = True Then
								Try
									' A layer id missing from LayDic gives an empty layer name
									' instead of stopping the load.
									NewRow(LayCol) = LayDic.Item(DskPdk.LayerId)
								Catch ex As System.Exception
									NewRow(LayCol) = ""
								End Try
							End If
							If DskPdk.ApplyScaleParameter = True Then
								NewRow(SclCol) = DskPdk.ScaleParameter
							End If
							' The handle in hex is the only link from a grid row back to its key;
							' every write-back reads this column.
							NewRow(HndCol) = DskPdk.ObjectId.Handle.Value.ToString("X")
						End Using
					End If
				Next
			End Using
		Next
		'
		'	Release Memory
		'
		ActCiv.Dispose()
		'
		'	Perform Initial Sort on Group/Code
		'
		DataGridSort()
		' The handle column is read-only so the link cannot be broken by an edit.
		WrkGrd.Columns.Item(HndCol).ReadOnly = True
		WrkGrd.AutoResizeColumns
		'
		'	Continue Processing
		'
		WrkGrd.ResumeLayout()
		'
		'	Update Message String
		'
		EchoString(ActEdt, "DS> Loading Keys in Current Drawing ... " & Now.Subtract(ClkTim).TotalSeconds.ToString("0.0000 Seconds"), True)
		DoEvents()
		'
		'	Update Status Bar
		'
		StaLbl.Text = "(" & WrkGrd.RowCount - 1 & ") Description Keys"
		'
		'	Reset State
		'
		WrkGrd.CurrentCell = Nothing
		IsInit = False
	End Sub
	'
	'	Sort Grid View By Group Code
	'
	Public Sub DataGridSort()
		' The view is taken from the current ActTbl on every call, so it follows a table replaced
		' by DataGridInit.
		ActVue = ActTbl.DefaultView
		ActVue.Sort = "Group ASC, Code ASC"
		WrkGrd.DataSource = ActVue
	End Sub

End Class
