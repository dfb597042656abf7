' Imports the manhole and pipe tables of a user-chosen .sdb database and builds a pipe network
' from them in the active drawing. After both tables are read and found non-empty, a single
' transaction covers picking the styles, converting rows into structure and pipe records keyed by
' ID, creating the network and committing. The drawing is then zoomed to the new network.
Imports System.Linq

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Module NetCmdUtils

	' Import
	'
	Public Sub Import()

		Using dlgFile = New Windows.Forms.OpenFileDialog

			dlgFile.Filter = "InRoads Storm & Sanitary Database (*.sdb)|*.sdb"
			dlgFile.Title = "Select Database File"
			dlgFile.InitialDirectory = SupExtEditor.DwgPath(SupExtEditor.ActEdt)

			If (dlgFile.ShowDialog <> Windows.Forms.DialogResult.OK) Then Exit Sub

			' The file name without its extension becomes the network name passed to
			' NetworkCreate.
			Dim strNam As String = IO.Path.GetFileNameWithoutExtension(dlgFile.FileName)

			SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Manholes Table ... ", False)
			' Lets the echoed message show before the table read runs.
			GenSystem.DoEvents()
			Dim tblStrc As DataTable = AppSupport.DbGetDataTable(dlgFile.FileName, "Manholes")
			SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Manholes Table ... Done.", True)
			GenSystem.DoEvents()

			SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Pipes Table ... ", False)
			GenSystem.DoEvents()
			Dim tblPipe As DataTable = AppSupport.DbGetDataTable(dlgFile.FileName, "Pipes")
			SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Pipes Table ... Done.", True)
			GenSystem.DoEvents()

			' Both tables must have rows; if either is empty, nothing is opened or drawn.
			If (tblStrc.Rows.Count <= 0 OrElse tblPipe.Rows.Count <= 0) Then
				MsgBox("Could not find suitable sanitary sewer parts", MsgBoxStyle.Exclamation, "Network Import")
				Exit Sub
			End If

			Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

				Dim btr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

				' If the user cancels a style prompt, the matching ObjectId keeps its default
				' value and is passed to NetworkCreate that way.
				Dim pipStl As ObjectId
				Dim strStl As ObjectId

				Dim colStl As Dictionary(Of String, ObjectId)
				Dim lstStl As List(Of String)
				Dim resStl As PromptIntegerResult

				colStl = ComPipes.NetworkStyles(ComPipes.enmNetTyp.Pipe)

				lstStl = SupExtDictionary.KeyList(colStl)
				lstStl.Sort()

				resStl = SupExtEditor.ListSelect(SupExtEditor.ActEdt, lstStl, "Pipe Style:")

				' The selection is 1-based, so choice 1 maps to the first name of the sorted list.
				If (resStl.Status = PromptStatus.OK) Then pipStl = colStl(lstStl(resStl.Value - 1))

				colStl = ComPipes.NetworkStyles(ComPipes.enmNetTyp.Structure)

				lstStl = SupExtDictionary.KeyList(colStl)
				lstStl.Sort()

				resStl = SupExtEditor.ListSelect(SupExtEditor.ActEdt, lstStl, "Structure Style:")

				If (resStl.Status = PromptStatus.OK) Then strStl = colStl(lstStl(resStl.Value - 1))

				Dim colStrc As New Dictionary(Of String, NetStructure)

				SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Structures:", tblStrc.Rows.Count)

				For Each rowStrc As DataRow In tblStrc.Rows
					Dim parStrc As New NetStructure
					parStrc.StrNam = CType(rowStrc("ID"), String)
					parStrc.RimLoc = New Point2d(CType(rowStrc("X"), Double), CType(rowStrc("Y"), Double))
					parStrc.RimElv = CType(rowStrc("RimElevation"), Double)
					parStrc.InvInn = CType(rowStrc("InvertIn"), Double)
					parStrc.InvOut = CType(rowStrc("InvertOut"), Double)
					parStrc.StrMat = CType(rowStrc("Material"), String)
					' Thickness is divided by 12, so 6 becomes 0.5.
					parStrc.StrThk = CType((rowStrc("Thickness") / 12.0), Double)
					' Diameter is the mean of Length and Width, so 4 and 5 give 4.5.
					parStrc.StrDia = CType(((rowStrc("Length") + rowStrc("Width")) * 0.5), Double)
					parStrc.StrAng = CType(rowStrc("Angle"), Double)
					' Only circular rows get a type name; other shapes keep the record's default.
					If (rowStrc("Shape") = "Circular") Then parStrc.TypNam = "Cylinder"
					' A repeated ID makes Add throw, which leaves the Using block without Commit,
					' so the transaction is discarded.
					colStrc.Add(parStrc.StrNam, parStrc)
					SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
				Next
				SupExtEditor.ProgressStop(SupExtEditor.ActEdt)


				Dim colPipe As New Dictionary(Of String, NetPipe)

				SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Pipes:", tblPipe.Rows.Count)

				For Each rowPipe As DataRow In tblPipe.Rows
					Dim parPipe As New NetPipe
					parPipe.PipNam = CType(rowPipe("ID"), String)
					parPipe.BegPnt = New Point2d(CType(rowPipe("XBegin"), Double), CType(rowPipe("YBegin"), Double))
					parPipe.EndPnt = New Point2d(CType(rowPipe("XEnd"), Double), CType(rowPipe("YEnd"), Double))
					parPipe.BegStr = CType(rowPipe("UpstreamID"), String)
					parPipe.EndStr = CType(rowPipe("DownstreamID"), String)
					parPipe.PipMat = CType(rowPipe("Material"), String)
					parPipe.PipThk = CType(rowPipe("Thickness"), Double)
					' Half the pipe thickness is added to each invert, so an InvertIn of 100 with
					' a thickness of 2 gives 101.
					parPipe.BegElv = CType(rowPipe("InvertIn") + (parPipe.PipThk * 0.5), Double)
					parPipe.EndElv = CType(rowPipe("InvertOut") + (parPipe.PipThk * 0.5), Double)
					If (rowPipe("Shape") = "Circular") Then
						' Circular size is the mean of Height and Width divided by 12, so 24 and
						' 24 give 2.
						parPipe.PipSiz = CType(((rowPipe("Height") + rowPipe("Width")) * 0.5 / 12.0), Double)
						parPipe.TypNam = "Cylinder"
					End If
					colPipe.Add(parPipe.PipNam, parPipe)
					SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
				Next
				SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

				' The pipe rows name their end structures through UpstreamID and DownstreamID,
				' which match the keys of colStrc.
				Dim idNet As ObjectId = ComPipes.NetworkCreate(strNam, colStrc, colPipe, strStl, pipStl)
				' The extents are read while the transaction is still open, and the zoom uses them
				' after commit.
				Dim ext3d As Extents3d = ComPipes.NetworkExtents(idNet)

				SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... ", False)
				GenSystem.DoEvents()
				tr.Commit()
				SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... Done.", True)
				GenSystem.DoEvents()

				SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, ext3d.MinPoint, ext3d.MaxPoint, 0.05F)

			End Using
		End Using
	End Sub

End Module
