' Searches a set of drawings for Civil 3D alignments and surfaces whose name or description
' contains user-entered text, and lists each matching drawing in a result grid. Drawings come
' either from a recursive scan of a top folder for the checked extensions (first tab) or from an
' explicit file list (second tab). Accept_Click gathers them, filters out unusable ones, opens
' each into a separate side database and walks its model space. The selected tab, the
' alignment-name checkbox and the extension checks persist in the registry under ObjKey: they are
' written on closing and read back on load, keyed by the three-letter extension taken from each
' list item's text.
Imports System.Collections.Generic
Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices


Imports DotNetSupp

Public Class GenDwgSearch
    ''' <summary>
    ''' Registry subkey and help topic key, shared by the load, closing and help handlers.
    ''' </summary>
    Private ObjKey As String = "PntFilHar"
    ''' <summary>
    ''' Builds DwgLst from the active tab, then processes it only if no error text was set; any
    ''' error leaves the grid untouched and is shown in a message box.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        '**
        Dim ErrStr As String = ""
        Dim ExtStrLst As New List(Of String)
        Dim DwgLst As New List(Of String)
        '**
        If (SrcTab.SelectedIndex = 0) Then
            If (ExtLst.CheckedItems.Count > 0) Then
                If GenStrings.IsValid(TopFol.Text) Then
                    For Each ExtStr As String In ExtLst.CheckedItems
                        ' Takes the wildcard pattern from the end of the item text: "Civil3D
                        ' Drawings (*.dwg)" has length 24, so Substring(18, 5) gives "*.dwg" and
                        ' drops the closing parenthesis.
                        Dim ExtVal As String = ExtStr.Substring(ExtStr.Length - 6, 5)
                        Try
                            Dim DirLst() As String = Directory.GetFiles(TopFol.Text, ExtVal, SearchOption.AllDirectories)
                            DwgLst.AddRange(DirLst)
                        Catch ex As Exception
                            ' A failure for any one extension overwrites ErrStr, which then stops
                            ' the whole search, including files already found for other
                            ' extensions.
                            ErrStr = ex.Message
                        End Try
                    Next
                Else
                    ErrStr = "No Top Folder Specified"
                End If
            Else
                ErrStr = "No File Extensions Checked"
            End If
        ElseIf (SrcTab.SelectedIndex = 1) Then
            If FilLst.Items.Count > 0 Then
                ' The list can hold .xml picks from the dialog; only .DWG entries are processed
                ' below.
                For Each DwgFil As String In FilLst.Items
                    DwgLst.Add(DwgFil)
                Next
            Else
                ErrStr = "No Search Files Selected"
            End If
        End If
        '**
        If Not GenStrings.IsValid(ErrStr) Then
            If (DwgLst.Count > 0) Then
                For Each DwgFil As String In DwgLst
                    ' The extension is upper-cased before the compare, so ".dwg" and ".DWG" both
                    ' qualify; anything else falls to the empty Else and is ignored.
                    If Path.GetExtension(DwgFil).ToUpper() = ".DWG" Then
                        Dim FilStr As String = ""
                        ' The checks run in this order and the first hit sets the skip reason:
                        ' missing file, a .dwl lock file beside the drawing, read-only attribute,
                        ' then the file's version number compared against the running editor's.
                        If Not File.Exists(DwgFil) Then
                            FilStr = "Skipped, Drawing File Missing!"
                        ElseIf File.Exists(Path.ChangeExtension(DwgFil, ".dwl")) Then
                            FilStr = "Skipped, Drawing Lock Found!"
                        ElseIf (File.GetAttributes(DwgFil) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                            FilStr = "Skipped, Drawing is Read Only!"
                        ElseIf DwgVersInt(DwgFil) > VersionNum(ActEdt()) Then
                            FilStr = "Skipped, Drawing Version Higher!"
                        End If
                        '**
                        If (FilStr.Length = 0) Then
                            Dim ResStr As String = ""
                            '**
                            Dim ObjDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                            ' Creates the database without a default drawing and without an
                            ' associated document; the Using block disposes it after each file.
                            Using ExtDb As Database = New Database(False, True)
                                Try
                                ' Reads the drawing with read sharing, no code page conversion and
                                ' no password.
                                ExtDb.ReadDwgFile(DwgFil, IO.FileShare.Read, False, Nothing)
                                '**
                                Using trans As Transaction = ExtDb.TransactionManager.StartTransaction()
                                    '**
                                    Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase = ExtDb

                                    Dim ModSpc As BlockTableRecord = ModelSpace(ExtDb, OpenMode.ForRead)
                                    For Each ObjId As ObjectId In ModSpc
                                        ' Dispatches on the runtime class name; only alignments
                                        ' and surfaces add results, and only when their search
                                        ' text box holds text.
                                        Select Case ObjId.ObjectClass.Name
                                            Case "AeccDbAlignment"
                                                If GenStrings.IsValid(AliTxt.Text) Then
                                                    ' Opens for read, skipping erased objects but
                                                    ' forcing objects on locked layers open.
                                                    Dim AliObj As Autodesk.Civil.DatabaseServices.Alignment = ObjId.GetObject(OpenMode.ForRead, False, True)
                                                    If (AliNam.Checked) Then
                                                        If StringCheck(AliObj.Name, AliTxt.Text) Then
                                                            ' The line break goes in only after the first entry,
                                                            ' so two matches give "Alignment Name [A] Match" and
                                                            ' "Alignment Description [B] Match" on separate
                                                            ' lines.
                                                            ResStr &= IIf(GenStrings.IsValid(ResStr), vbCrLf, "")
                                                            ResStr &= "Alignment Name [" & AliObj.Name & "] Match"
                                                        End If
                                                    End If
                                                    If (AliDes.Checked) Then
                                                        If StringCheck(AliObj.Description, AliTxt.Text) Then
                                                            ResStr &= IIf(GenStrings.IsValid(ResStr), vbCrLf, "")
                                                            ResStr &= "Alignment Description [" & AliObj.Description & "] Match"
                                                        End If
                                                    End If
                                                End If
                                            Case "AeccDbCatchmentArea"
                                            Case "AeccDbCogoPoint"
                                            Case "AeccDbFace"
                                            Case "AeccDbFeatureLine"
                                            Case "AeccDbFitting"
                                            Case "AeccDbPressurePipe"
                                            ' All three surface class names are read through the
                                            ' common Surface type, so name and description are
                                            ' searched the same way for each.
                                            Case "AeccDbSurface", "AeccDbSurfaceTin", "AeccDbGridSurface"
                                                If GenStrings.IsValid(SurTxt.Text) Then
                                                    Dim SurObj As Autodesk.Civil.DatabaseServices.Surface = ObjId.GetObject(OpenMode.ForRead, False, True)
                                                    If (SurNam.Checked) Then
                                                        If StringCheck(SurObj.Name, SurTxt.Text) Then
                                                            ResStr &= IIf(GenStrings.IsValid(ResStr), vbCrLf, "")
                                                            ResStr &= "Surface Name [" & SurObj.Name & "] Match"
                                                        End If
                                                    End If
                                                    If (SurDes.Checked) Then
                                                        If StringCheck(SurObj.Description, SurTxt.Text) Then
                                                            ResStr &= IIf(GenStrings.IsValid(ResStr), vbCrLf, "")
                                                            ResStr &= "Surface Description [" & SurObj.Description & "] Match"
                                                        End If
                                                    End If
                                                End If
                                            Case Else
                                        End Select
                                    Next
                                End Using
                                Catch ex As Exception
                                    ' Any read or open failure skips only this drawing and echoes
                                    ' the message; matches collected before the failure stay in
                                    ' ResStr and are still written to the grid.
                                    EchoString(ActEdt, "DS> Skipped, " & ex.Message, True)
                                Finally
                                    ' Runs on success and on failure, so later drawings and the
                                    ' host are returned to the active drawing's database.
                                    Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase = ObjDb
                                End Try
                            End Using
                            ' Adds one grid row per drawing with at least one match: the file name
                            ' without its extension, then the multi-line result text.
                            If GenStrings.IsValid(ResStr) Then
                                Dim GrdRow As Integer = ResGrd.Rows.Add
                                ResGrd.Item(0, GrdRow).Value = Path.GetFileNameWithoutExtension(DwgFil)
                                ResGrd.Item(1, GrdRow).Value = ResStr
                            End If
                        Else
                            EchoString(ActEdt, "DS> " & FilStr, True)
                        End If
                    Else
                        '**
                    End If
                Next
            Else
                ' Reached when the scan or file list yields nothing; a list holding only non-DWG
                ' entries is not empty, so it passes this check and simply produces no rows.
                ErrStr = "No Qualifying Files Found"
                MsgBox(ErrStr, MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox(ErrStr, MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub DwgAll_Click(sender As Object, e As EventArgs) Handles DwgAll.Click
        '**
    End Sub
    Private Sub DwgNon_Click(sender As Object, e As EventArgs) Handles DwgNon.Click
        '**
    End Sub
    Private Sub ExtAll_Click(sender As Object, e As EventArgs) Handles ExtAll.Click
        ' Checks every extension entry; the loop runs zero times on an empty list.
        For CurPos As Integer = 0 To ExtLst.Items.Count - 1 Step 1
            ExtLst.SetItemChecked(CurPos, True)
        Next
    End Sub
    Private Sub ExtNon_Click(sender As Object, e As EventArgs) Handles ExtNon.Click
        ' Mirror of ExtAll, clearing every check.
        For CurPos As Integer = 0 To ExtLst.Items.Count - 1 Step 1
            ExtLst.SetItemChecked(CurPos, False)
        Next
    End Sub
    Private Sub FilSel_Click(sender As Object, e As EventArgs) Handles FilSel.Click
        ' Picked files replace the list only when OK is pressed; cancelling keeps the previous
        ' selection.
        Using FilDlg As New OpenFileDialog
            Dim ExtLst As New List(Of String)
            ExtLst.Add("Civil3D Drawings (*.dwg)")
            ExtLst.Add("LandXML Files (*.xml)")
            ' The filter is built from the same "label (*.ext)" text form that the extension list
            ' uses.
            FilDlg.Filter = GenSystem.ExtFilters(ExtLst)
            FilDlg.Title = "Select Data Files"
            FilDlg.Multiselect = True
            If FilDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                FilLst.Items.Clear()
                For Each FilStr As String In FilDlg.FileNames
                    FilLst.Items.Add(FilStr)
                Next
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Stores the tab index, the alignment-name checkbox under "TarRun", and each extension's check
    ''' state.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        '**
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SrcTab", SrcTab.SelectedIndex)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TarRun", AliNam.Checked)
        '**
        For CurPos As Integer = 0 To ExtLst.Items.Count - 1 Step 1
            Dim CurStr As String = CStr(ExtLst.Items(CurPos))
            ' "Civil3D Drawings (*.dwg)" yields Substring(20, 3) = "dwg", upper-cased into the key
            ' "ExtDWG"; Load builds the same key, so stored states match by text rather than by
            ' list position.
            Dim CurNum As String = GenStrings.ToCase(CurStr.Substring(CurStr.Length - 4, 3), GenStrings.CaseMethod.UPPERCASE)
            GenRegistry.RegPutValue("C3DTools", ObjKey, "Ext" & CurNum, ExtLst.GetItemChecked(CurPos))
        Next
        '**
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppUseBlu)
        ' The title gets the "C3DTools " prefix only when no debugger is attached.
        If System.Diagnostics.Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text
        ' Defaults used when nothing is stored: first tab, alignment-name search on, every
        ' extension unchecked.
        SrcTab.SelectedIndex = CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "SrcTab", 0))
        AliNam.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "TarRun", True))
        '**
        Dim ExtTypLst As New List(Of String)
        ExtTypLst.Add("Civil3D Drawings (*.dwg)")
        ExtTypLst.Add("LandXML Files (*.xml)")
        ' The entries are sorted alphabetically, so the list order stays fixed whatever order they
        ' were added in.
        ExtTypLst.Sort()
        '**
        For Each ExtStr As String In ExtTypLst
            Dim CurNum As String = GenStrings.ToCase(ExtStr.Substring(ExtStr.Length - 4, 3), GenStrings.CaseMethod.UPPERCASE)
            Dim ExtSts As Boolean = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "Ext" & CurNum, False))
            ExtLst.Items.Add(ExtStr, ExtSts)
        Next
        '**
        TopFol.Text = DwgPath(ActEdt)
        Accept.Focus()
        '**
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub TopSel_Click(sender As Object, e As EventArgs) Handles TopSel.Click
        Using TopDlg As New FolderBrowserDialog
            TopDlg.Description = "Top Folder"
            TopDlg.ShowNewFolderButton = False
            ' When a folder is already set, browsing starts under My Computer at that path with a
            ' trailing backslash; otherwise the dialog's defaults apply.
            If GenStrings.IsValid(TopFol.Text) Then
                TopDlg.RootFolder = Environment.SpecialFolder.MyComputer
                TopDlg.SelectedPath = TopFol.Text & "\"
            End If
            If TopDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                TopFol.Text = TopDlg.SelectedPath
            End If
        End Using
    End Sub
    Private Function StringCheck(ObjStr As String, FndStr As String) As Boolean
        ' Case-insensitive substring test, so the search text "EG" matches the name "Existing eg
        ' Surface".
        If ObjStr.ToUpper.Contains(FndStr.ToUpper) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
