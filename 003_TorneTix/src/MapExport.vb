' Lets the user pick drawing objects and export them as map data, either to a shapefile built from
' a folder and base name or to another target file. Load restores the two output options from the
' registry and seeds the folder and base name from the drawing. A successful selection fills the
' object list and enables Accept. Accept builds the output path, opens the selected entities
' inside a transaction and hands them to MapFile for export. Closing the form saves the option
' states.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms
Imports DotNetSupp

Public Class MapExport

    ''' <summary>
    ''' Replaced as a whole on each successful selection; Accept opens every id in it as an entity.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)              'Selected Objects List
    ''' <summary>
    ''' Registry key for the saved option states, also passed as the help topic.
    ''' </summary>
    Private ObjKey As String = "MapFilExp"               'Project Object Identifier
    Private WrkDat As DataTable


    Private Sub Accept_Click(sender As Object, e As System.EventArgs) Handles Accept.Click
        Dim FilPth As String = ""
        Dim ChkErr As Boolean = False

        'Generate Output File ........................................................................

        If OptShp.Checked = True Then
            If ShpPth.Text.Length > 0 Then
                If ShpBas.Text.Length > 0 Then
                    ' For example, folder D:\Maps and base Lot01 give D:\Maps\Lot01.shp.
                    FilPth = ShpPth.Text & "\" & ShpBas.Text & ".shp"
                Else
                    MsgBox("ShapeFile Base is Blank", MsgBoxStyle.Exclamation, Me.Text)
                    ChkErr = True
                End If
            Else
                MsgBox("ShapeFile Path is Blank", MsgBoxStyle.Exclamation, Me.Text)
                ChkErr = True
            End If
        Else
            If TarFil.Text.Length > 0 Then
                FilPth = TarFil.Text
            Else
                MsgBox("No Output File Designated", MsgBoxStyle.Exclamation, Me.Text)
                ChkErr = True
            End If
        End If

        ' When any check fails, DialogResult is reset to None so the form stays open for
        ' correction.
        If ChkErr = False Then
            ' The entities are opened within this transaction, so it is committed only after
            ' MapFile has finished exporting them.
            Using myTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim BlkTbl As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                Call EchoString(ActEdt, "DS> Collecting Object Information ... ", False)
                Dim EntLst As New List(Of Entity)
                For Each UseOid As ObjectId In OidLst
                    EntLst.Add(UseOid.GetObject(OpenMode.ForRead))
                Next
                Call EchoString(ActEdt, "DS> Collecting Object Information ... Done.", True)

                'Export ------------------------------------------------------------------------

                Dim ExpMap As New MapFile
                ExpMap.Entities = EntLst
                ExpMap.Export(FilPth)
                ExpMap = Nothing

                myTrans.Commit()
            End Using
            ' The form closes only after a completed export.
            Me.Close()
        Else
            Me.DialogResult = Windows.Forms.DialogResult.None
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saved on every close, including Cancel, so the next Load restores the last choice.
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "OptShp", OptShp.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "OptOth", OptOth.Checked)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        'Setup Theme -----------------------------------------------------------------------------

        If DarkTheme(ActEdt) = True Then
            Call SetDark(Me, AppUseBlu)
        End If

        'Setup Form ------------------------------------------------------------------------------

        If System.Diagnostics.Debugger.IsAttached = False Then
            Me.Text = "C3DTools " & Me.Text
        End If

        ' With nothing stored yet, the other-file option starts checked and the shapefile option
        ' unchecked.
        OptShp.Checked = RegGetValue("C3DTools", ObjKey, "OptShp", False)
        OptOth.Checked = RegGetValue("C3DTools", ObjKey, "OptOth", True)

        ShpPth.Text = DwgPath(ActEdt)
        ' The default base name is the first five characters of the drawing name, e.g. Parcel
        ' becomes Parce; shorter names are kept whole.
        ShpBas.Text = Strings.Left(DwgName(ActEdt), 5)

        ObjSel.Focus()
    End Sub

    Private Sub ObjSel_Click(sender As Object, e As System.EventArgs) Handles ObjSel.Click
        Dim PmtObjRes As PromptSelectionResult                        'Objects Selected Prompt Results

        ' The form is hidden so the user can select objects in the drawing, and it is shown again
        ' whatever the result.
        FormHide(ActEdt, Me, False)

        PmtObjRes = ActEdt.GetSelection                               'Get Selected Objects
        ' A cancelled or failed selection keeps the earlier list and leaves Accept as it was.
        If PmtObjRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(PmtObjRes.Value.GetObjectIds)
            ' For example, twelve objects show as (12) Objects Selected.
            ObjRes.Text = "(" & Format(OidLst.Count, "") & ") Objects Selected"
            Accept.Enabled = True
        End If

        FormShow(ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler, so each output's controls are enabled only while its
    ''' option is checked.
    ''' </summary>
    Private Sub OutOptionChanged(sender As Object, e As EventArgs) Handles OptShp.CheckedChanged, OptOth.CheckedChanged
        ShpLb1.Enabled = OptShp.Checked
        ShpLb2.Enabled = OptShp.Checked
        ShpLb3.Enabled = OptShp.Checked
        ShpPth.Enabled = OptShp.Checked
        ShpBas.Enabled = OptShp.Checked
        ShpSel.Enabled = OptShp.Checked

        TarLbl.Enabled = OptOth.Checked
        TarFil.Enabled = OptOth.Checked
        TarSel.Enabled = OptOth.Checked
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        Call ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub ShpSel_Click(sender As Object, e As EventArgs) Handles ShpSel.Click
        Using ShpDlg As New FolderBrowserDialog
            ShpDlg.Description = "Output Folder"
            ShpDlg.ShowNewFolderButton = False
            ShpDlg.SelectedPath = DwgPath(ActEdt)
            Dim ShpRes As DialogResult = ShpDlg.ShowDialog
            If ShpRes = Windows.Forms.DialogResult.OK Then
                ShpPth.Text = ShpDlg.SelectedPath
            End If
        End Using
    End Sub

    Private Sub TarSel_Click(sender As Object, e As EventArgs) Handles TarSel.Click
        'Define Filters Msgs and Extensions ......................................................

        Dim ExtFil As List(Of String) = MapExportFilters
        ' Shapefiles are removed from this list because they are set through the folder and base
        ' name fields instead.
        ExtFil.Remove("ESRI Shape File (*.shp)")

        'Select File dialog ----------------------------------------------------------------------

        Using TsdLog As New SaveFileDialog
            TsdLog.Filter = ExtFilters(ExtFil)
            TsdLog.Title = "Specify Target File"
            ' Choosing an existing file raises no overwrite confirmation.
            TsdLog.OverwritePrompt = False
            Dim InpRes As DialogResult = TsdLog.ShowDialog
            If InpRes = Windows.Forms.DialogResult.OK Then
                TarFil.Text = TsdLog.FileName
            End If
        End Using
    End Sub

End Class
