' Searches Civil 3D drawings for alignments and surfaces whose name or description contains the
' entered text, and lists each matching drawing in a results grid. Candidate paths come either
' from a recursive scan of a top folder for the checked extensions (tab 0) or from an explicit
' file list (tab 1). Each usable DWG is read into a side database whose model space is walked
' while it is the working database, and the active drawing's database is restored afterwards. The
' chosen tab, one checkbox and the extension checks are saved to the registry on close and read
' back on load under the same key.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp
Public Class GenDwgSearch

    ''' <summary>
    ''' Registry subkey for this form's settings, also passed as the help topic to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PntFilHar"

    ''' <summary>
    ''' Builds the candidate path list first, then searches it; any message set in ErrMsg stops the
    ''' search and is shown in a message box titled with the form text.
    ''' </summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click

        Dim ErrMsg As String = ""
        Dim LinLst As New List(Of String)
        Dim SrcLst As New List(Of String)


        ' A tab index other than 0 or 1 leaves SrcLst empty with no error, which ends in "No
        ' Qualifying Files Found".
        If SrcTab.SelectedIndex = 0 Then
            If ExtLst.CheckedItems.Count > 0 Then
                If GenStrings.IsValid(TopFol.Text) Then
                    For Each Str As String In ExtLst.CheckedItems
                        ' Cuts the pattern out of the item text, which must end in "(*.xxx)": for
                        ' "Civil3D Drawings (*.dwg)" of length L, Substring(L - 6, 5) gives
                        ' "*.dwg".
                        Dim SrcStr As String = Str.Substring(Str.Length - 6, 5)
                        Try
                            ' An exception from any folder in the tree ends the scan for this and
                            ' every later extension, because of the Exit For below.
                            Dim SrcArr() As String = System.IO.Directory.GetFiles(TopFol.Text, SrcStr, System.IO.SearchOption.AllDirectories)
                            SrcLst.AddRange(SrcArr)
                        Catch ex As System.Exception
                            ErrMsg = ex.Message
                            Exit For
                        End Try
                    Next
                Else
                    ErrMsg = "No Top Folder Specified"
                End If
            Else
                ErrMsg = "No File Extensions Checked"
            End If
        ElseIf SrcTab.SelectedIndex = 1 Then
            If FilLst.Items.Count > 0 Then
                ' Paths are taken as picked; existence is checked later, per file.
                For Each Str As String In FilLst.Items
                    SrcLst.Add(Str)
                Next
            Else
                ErrMsg = "No Search Files Selected"
            End If
        End If


        If Not GenStrings.IsValid(ErrMsg) Then
            If SrcLst.Count > 0 Then

                For Each SrcStr As String In SrcLst
                    ' Only DWG paths are searched, compared case-insensitively; XML and other
                    ' paths are passed over without any message.
                    If System.IO.Path.GetExtension(SrcStr).ToUpper = ".DWG" Then
                        ' The checks run in order and the first one that applies gives the skip
                        ' reason; a .dwl file beside the drawing counts as a lock, and the version
                        ' check compares the drawing's version number against the running
                        ' editor's.
                        Dim SkiStr As String = ""
                        If Not IO.File.Exists(SrcStr) Then
                            SkiStr = "Skipped, Drawing File Missing!"
                        ElseIf IO.File.Exists(IO.Path.ChangeExtension(SrcStr, ".dwl")) Then
                            SkiStr = "Skipped, Drawing Lock Found!"
                        ElseIf (IO.File.GetAttributes(SrcStr) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                            SkiStr = "Skipped, Drawing is Read Only!"
                        ElseIf SupExtEditor.DwgVersInt(SrcStr) > SupExtEditor.VersionNum(SupExtEditor.ActEdt) Then
                            SkiStr = "Skipped, Drawing Version Higher!"
                        End If

                        If SkiStr.Length = 0 Then
                            Dim SrcMsg As String = ""
                            ' Captured before switching so the Finally block can make the active
                            ' drawing's database the working database again.
                            Dim SrcDwg As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                            ' The side database is created without a default drawing and without a
                            ' document, and is disposed at End Using.
                            Using ObjDwg As New Database(False, True)
                                Try
                                ' Opened with read sharing, no code page conversion and no
                                ' password; a read failure throws out of this method after the
                                ' working database is restored.
                                ObjDwg.ReadDwgFile(SrcStr, IO.FileShare.Read, False, Nothing)
                                Using SrcTrn As Transaction = ObjDwg.TransactionManager.StartTransaction
                                    ' Civil object properties are read while ObjDwg is the working
                                    ' database; the Finally block restores SrcDwg whether or not
                                    ' reading throws.
                                    HostApplicationServices.WorkingDatabase = ObjDwg
                                    Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(ObjDwg, OpenMode.ForRead)
                                    For Each ObjIdc As ObjectId In ModSpc
                                        ' Entities are dispatched by runtime class name; only
                                        ' alignment and surface classes are examined, and the
                                        ' listed Civil classes and any other class fall through
                                        ' with no action.
                                        Select Case ObjIdc.ObjectClass.Name
                                            Case "AeccDbAlignment"
                                                If GenStrings.IsValid(AliTxt.Text) Then
                                                    ' Opened for read, skipping erased objects and
                                                    ' forcing open on locked layers.
                                                    Dim ObjAli As Autodesk.Civil.DatabaseServices.Alignment = ObjIdc.GetObject(OpenMode.ForRead, False, True)
                                                    If AliNam.Checked Then
                                                        If StringCheck(ObjAli.Name, AliTxt.Text) Then
                                                            ' IIf adds a line break only when SrcMsg already
                                                            ' holds text, so each match gets its own line:
                                                            ' searching "ROAD" in an alignment named "Main Road"
                                                            ' described "road link" yields two lines, name then
                                                            ' description.
                                                            SrcMsg &= IIf(GenStrings.IsValid(SrcMsg), vbNewLine, "") & "Alignment Name [" & ObjAli.Name & "] Match"
                                                        End If
                                                    End If
                                                    If AliDes.Checked Then
                                                        If StringCheck(ObjAli.Description, AliTxt.Text) Then
                                                            SrcMsg &= IIf(GenStrings.IsValid(SrcMsg), vbNewLine, "") & "Alignment Description [" & ObjAli.Description & "] Match"
                                                        End If
                                                    End If
                                                End If
                                            ' These Civil classes are named only so they match a
                                            ' case and are ignored.
                                            Case "AeccDbCatchmentArea", "AeccDbCogoPoint", "AeccDbFace", "AeccDbFeatureLine", "AeccDbFitting", "AeccDbPressurePipe"
                                                'Nothing
                                            Case "AeccDbSurface", "AeccDbSurfaceTin", "AeccDbGridSurface"
                                                If GenStrings.IsValid(SurTxt.Text) Then
                                                    Dim ObjSur As Autodesk.Civil.DatabaseServices.Surface = ObjIdc.GetObject(OpenMode.ForRead, False, True)
                                                    If SurNam.Checked Then
                                                        If StringCheck(ObjSur.Name, SurTxt.Text) Then
                                                            SrcMsg &= IIf(GenStrings.IsValid(SrcMsg), vbNewLine, "") & "Surface Name [" & ObjSur.Name & "] Match"
                                                        End If
                                                    End If
                                                    If SurDes.Checked Then
                                                        If StringCheck(ObjSur.Description, SurTxt.Text) Then
                                                            SrcMsg &= IIf(GenStrings.IsValid(SrcMsg), vbNewLine, "") & "Surface Description [" & ObjSur.Description & "] Match"
                                                        End If
                                                    End If
                                                End If
                                        End Select
                                    Next
                                End Using
                                Finally
                                    ' The working database is restored after the transaction is
                                    ' disposed and before the side database is disposed.
                                    HostApplicationServices.WorkingDatabase = SrcDwg
                                End Try
                            End Using

                            ' One grid row per drawing that had at least one match, showing the
                            ' file name without extension; rows are added without clearing earlier
                            ' results.
                            If GenStrings.IsValid(SrcMsg) Then
                                Dim SrcRow As Integer = ResGrd.Rows.Add()
                                ResGrd.Item(0, SrcRow).Value = IO.Path.GetFileNameWithoutExtension(SrcStr)
                                ResGrd.Item(1, SrcRow).Value = SrcMsg
                            End If
                        Else
                            ' Skip reasons go to the command line with a "DS> " prefix rather than
                            ' into the grid.
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> " & SkiStr, True)
                        End If
                    End If
                Next

            Else
                ' Raised only when no paths were gathered; a list holding only skipped or non-DWG
                ' files produces no message.
                ErrMsg = "No Qualifying Files Found"
            End If
        End If

        If GenStrings.IsValid(ErrMsg) Then
            MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub DwgAll_Click(sender As System.Object, e As System.EventArgs) Handles DwgAll.Click

    End Sub

    Private Sub DwgNon_Click(sender As System.Object, e As System.EventArgs) Handles DwgNon.Click

    End Sub

    ''' <summary>
    ''' Checks every extension item.
    ''' </summary>
    Private Sub ExtAll_Click(sender As Object, e As System.EventArgs) Handles ExtAll.Click
        For fnt As Integer = 0 To ExtLst.Items.Count - 1
            ExtLst.SetItemChecked(fnt, True)
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every extension item.
    ''' </summary>
    Private Sub ExtNon_Click(sender As Object, e As System.EventArgs) Handles ExtNon.Click
        For fnt As Integer = 0 To ExtLst.Items.Count - 1
            ExtLst.SetItemChecked(fnt, False)
        Next
    End Sub

    ''' <summary>
    ''' A confirmed selection replaces the whole file list; cancelling leaves it unchanged.
    ''' </summary>
    Private Sub FilSel_Click(sender As Object, e As System.EventArgs) Handles FilSel.Click
        Using DlgSet As New OpenFileDialog
            Dim ExtStr As New List(Of String)
            ExtStr.Add("Civil3D Drawings (*.dwg)")
            ExtStr.Add("LandXML Files (*.xml)")
            DlgSet.Filter = GenSystem.ExtFilters(ExtStr)
            DlgSet.Title = "Select Data Files"
            DlgSet.Multiselect = True
            If DlgSet.ShowDialog = DialogResult.OK Then
                FilLst.Items.Clear()
                For Each fil As String In DlgSet.FileNames
                    FilLst.Items.Add(fil)
                Next
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Saves settings that MainForm_Load reads back under the same value names.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SrcTab", SrcTab.SelectedIndex)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TarRun", AliNam.Checked)

        For fnt As Integer = 0 To ExtLst.Items.Count - 1
            Dim item As String = ExtLst.Items.Item(fnt)
            ' Takes the three extension letters before the closing bracket: "(*.dwg)" gives "dwg",
            ' title-cased to "Dwg", stored as "ExtDwg".
            Dim Txt As String = item.Substring(item.Length - 4, 3)
            GenRegistry.RegPutValue("C3DTools", ObjKey, "Ext" & GenStrings.ToCase(Txt, GenStrings.CaseMethod.Title), ExtLst.GetItemChecked(fnt))
        Next

    End Sub
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' The "C3DTools " title prefix is added only when no debugger is attached.
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' Defaults when nothing is stored: first tab, AliNam checked, each extension unchecked.
        SrcTab.SelectedIndex = GenRegistry.RegGetValue("C3DTools", ObjKey, "SrcTab", 0)
        AliNam.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "TarRun", True)

        Dim ExtStr As New List(Of String)
        ExtStr.Add("Civil3D Drawings (*.dwg)")
        ExtStr.Add("LandXML Files (*.xml)")
        ' Sorting fixes the display order; checked states are keyed by extension name, so the
        ' order does not affect which items come back checked.
        ExtStr.Sort()

        For Each Str As String In ExtStr
            Dim Txt As String = Str.Substring(Str.Length - 4, 3)
            ' Derives the same "Ext" value name as the closing handler, so each item recovers its
            ' own saved state.
            Dim StrChk As Boolean = GenRegistry.RegGetValue("C3DTools", ObjKey, "Ext" & GenStrings.ToCase(Txt, GenStrings.CaseMethod.Title), False)
            ExtLst.Items.Add(Str, StrChk)
        Next

        ' The top folder is prefilled from the active drawing's path on every load rather than
        ' from the registry.
        TopFol.Text = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
        Accept.Focus()
    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TopSel_Click(sender As Object, e As System.EventArgs) Handles TopSel.Click
        Using DlgSet As New FolderBrowserDialog
            With DlgSet
                .Description = "Top Folder"
                .ShowNewFolderButton = False
                ' Only when a folder is already entered does the dialog start there, under My
                ' Computer and with a trailing backslash appended.
                If GenStrings.IsValid(TopFol.Text) Then
                    .RootFolder = Environment.SpecialFolder.MyComputer
                    .SelectedPath = TopFol.Text & "\"
                End If
                If .ShowDialog = Windows.Forms.DialogResult.OK Then TopFol.Text = .SelectedPath
            End With
        End Using
    End Sub
    ''' <summary>
    ''' Case-insensitive substring test: "Main Road" matches "road" but not "roads"; callers pass
    ''' search text only after IsValid has accepted it.
    ''' </summary>
    Private Function StringCheck(ByVal ObjStr As String, ByVal FndStr As String) As Boolean

        If ObjStr.ToUpper.Contains(FndStr.ToUpper) Then Return True

        Return False
    End Function

End Class
