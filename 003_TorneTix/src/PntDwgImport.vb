''' <summary>
''' A form that opens a chosen drawing as a side database, without loading it into the editor, and
''' lists its COGO points in a grid and its point group names in a list. Choosing a file through
''' DwgSel is the only path that fills these controls. The toolbar buttons then pass the filled grid
''' to shared helpers for copying or export. Escape closes the form.
''' </summary>
Public Class PntDwgImport

	''' <summary>
	''' Passed to ShowHelp to pick this form's help topic.
	''' </summary>
	Private ObjKey As String = "PntDwgImp"

	Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

	End Sub

	Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

		'Close form if escape key
		If e.KeyCode = Keys.Escape Then
			Call Me.Close()
		End If

	End Sub

	Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

		' The form turns dark only when the active editor uses a dark theme; otherwise it keeps
		' its default look.
		If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) Then
			Call DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
		End If

		If Not Debugger.IsAttached Then
			Me.Text = "C3DTools" & Space(1) & Me.Text
		End If

		' This prefilled path is not read until a file is picked through DwgSel, since only that
		' handler calls ListDwg.
		If Debugger.IsAttached Then
			DwgFil.Text = "E:\MapData\PointFiles\PntFilCmp-Pri.auf"
		End If

		' Lets the form's KeyDown see Escape even while a child control has focus.
		Me.KeyPreview = True

	End Sub

	Private Sub DwgSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DwgSel.Click

		Using AcDlg As New OpenFileDialog

			AcDlg.Filter = "Drawing Files (*.dwg)|*.dwg"
			AcDlg.Title = "Select Drawing File"

			If AcDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
				DwgFil.Text = AcDlg.FileName
				Call ListDwg(DwgFil.Text)
			End If

		End Using

	End Sub

	''' <summary>
	''' Lists the chosen drawing's COGO points (all checked) in PntGrd and its point groups in
	''' GrpLst; the form has no accept button, so nothing is imported.
	''' </summary>
	Private Sub ListDwg(ByVal sFilPat As String)
		' Both controls are cleared first, so picking another drawing replaces the old lists
		' instead of adding to them.
		Call PntGrd.Rows.Clear()
		Call GrpLst.Items.Clear()
		' Builds an empty database with no document; ReadDwgFile fills it, and disposing it
		' releases the file.
		Using dbSrc As New Autodesk.AutoCAD.DatabaseServices.Database(False, True)
			dbSrc.ReadDwgFile(sFilPat, IO.FileShare.Read, False, Nothing)
			' Objects are opened only for read, so the transaction ends without Commit.
			Using oT1 As Autodesk.AutoCAD.DatabaseServices.Transaction = dbSrc.TransactionManager.StartTransaction()
				Dim oCiv As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilDocument.GetCivilDocument(dbSrc)
				For Each oId As Autodesk.AutoCAD.DatabaseServices.ObjectId In oCiv.CogoPoints
					Dim oPnt As Autodesk.Civil.DatabaseServices.CogoPoint = oT1.GetObject(oId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
					' Values go in column order: check box, point number, point name.
					PntGrd.Rows.Add(True, oPnt.PointNumber, oPnt.PointName)
				Next
				For Each oId As Autodesk.AutoCAD.DatabaseServices.ObjectId In oCiv.PointGroups
					GrpLst.Items.Add(CType(oT1.GetObject(oId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.Civil.DatabaseServices.PointGroup).Name)
				Next
			End Using
		End Using
	End Sub

	Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
		Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
	End Sub

	Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
		Call SupExtDataGrid.Copy(PntGrd)
	End Sub

	Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
		Call SupExtDataGrid.SendToExcel(PntGrd, False)
	End Sub

	Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
		Call SupExtDataGrid.SendToBrowser(PntGrd)
	End Sub

	Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
		Call SupExtDataGrid.SendToFile(PntGrd)
	End Sub

	Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles TbrTbl.Click
		Call SupExtDataGrid.SendToTable(PntGrd)
	End Sub

	Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
		Call SupExtDataGrid.SendToWord(PntGrd, False)
	End Sub

End Class
