' Exports Civil 3D TIN and grid surfaces to files from a dialog that lists the drawing's surfaces
' by type. Load fills the two lists from Surfaces.GetNameDict, restores each format choice from
' the registry and defaults the folder to the drawing's path. Accept writes one file per selected
' surface, named after the surface, with an extension taken from the chosen format's filter text.
' FormClosing saves the format choices for the next Load.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp
Imports System.Windows.Forms
Public Class SurFileExport

    ''' <summary>
    ''' Used both as the registry key under "C3DTools" for the saved format indices and as the help
    ''' topic passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "SurFilExp"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' An invalid folder leaves the form open so the user can correct it.
        If GenStrings.IsValid(FolNam.Text) Then
            With FolNam
                ' Ensures exactly one trailing backslash, so a folder "C:\Out" and surface "EG"
                ' with "xml" give "C:\Out\EG.xml".
                .Text &= IIf(FolNam.Text.EndsWith("\"), "", "\")
            End With

            If TinLst.SelectedItems.Count + GrdLst.SelectedItems.Count > 0 Then

                ' One transaction spans every export and is committed once after the loops finish.
                Using mTrns As Transaction = ActDbs.TransactionManager.StartTransaction()

                    If TinLst.SelectedItems.Count > 0 Then
                        Dim mFltTyp As String = FilterExt(TinFmt.Text)
                        For Each Itm As String In TinLst.SelectedItems
                            EchoString(ActEdt, "DS> Processing TIN (" & Itm & ") ...", True)
                            Dim mSrcNam As String = FolNam.Text & Itm & "." & mFltTyp
                            ' TINs always pass option 0, while grids pass the value
                            ' GrdOutputOption derives from the chosen grid format. A failed export
                            ' is only echoed, and the loop moves on to the next surface.
                            If Not Surfaces.Export(Itm, mSrcNam, 0) Then
                                EchoString(ActEdt, "DS> Error Exporting (" & Itm & ")", True)
                            End If
                        Next
                    End If

                    If GrdLst.SelectedItems.Count > 0 Then
                        Dim mOptVal As Integer = GrdOutputOption(GrdFmt.Text)
                        Dim mFltTyp As String = FilterExt(GrdFmt.Text)
                        For Each Itm As String In GrdLst.SelectedItems
                            EchoString(ActEdt, "DS> Processing Grid (" & Itm & ") ...", True)
                            Dim mSrcNam As String = FolNam.Text & Itm & "." & mFltTyp
                            If Not Surfaces.Export(Itm, mSrcNam, mOptVal) Then
                                EchoString(ActEdt, "DS> Error Exporting (" & Itm & ")", True)
                            End If
                        Next
                    End If

                    mTrns.Commit()

                End Using

                ' The form closes after an export run even if some surfaces failed.
                Close()

            Else

                MsgBox("No Surfaces Selected", vbExclamation, Text)

            End If

        Else

            MsgBox("Output Folder Error", vbExclamation, Text)

        End If

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub FolSel_Click(sender As Object, e As EventArgs) Handles FolSel.Click
        Using mFolDia As New FolderBrowserDialog
            mFolDia.Description = "Select Folder"
            mFolDia.ShowNewFolderButton = False
            ' Starts the browser at the current folder text when there is one. Only an OK result
            ' replaces that text.
            If FolNam.Text.Length > 0 Then mFolDia.SelectedPath = FolNam.Text
            Dim mDiaRes As DialogResult = mFolDia.ShowDialog()
            If mDiaRes = DialogResult.OK Then
                FolNam.Text = mFolDia.SelectedPath
            End If
        End Using
    End Sub

    Private Sub GrdAll_Click(sender As Object, e As EventArgs) Handles GrdAll.Click
        For i As Integer = 0 To GrdLst.Items.Count - 1
            GrdLst.SetSelected(i, True)
        Next
    End Sub

    Private Sub GrdNon_Click(sender As Object, e As EventArgs) Handles GrdNon.Click
        For i As Integer = 0 To GrdLst.Items.Count - 1
            GrdLst.SetSelected(i, False)
        Next
    End Sub

    Private Sub GrdSel_Click(sender As Object, e As EventArgs) Handles GrdSel.Click

        ' The form is hidden so the user can pick in the drawing, and it is shown again at the end
        ' whether or not the pick succeeded.
        FormHide(ActEdt, Me, False)

        Dim eOpt As New PromptEntityOptions(vbLf & "DS> Select Surface:")
        eOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Passing True restricts the pick to GridSurface itself, not classes derived from it.
        eOpt.AddAllowedClass(GetType(GridSurface), True)
        Dim eRes As PromptEntityResult = ActEdt.GetEntity(eOpt)

        If eRes.Status = PromptStatus.OK Then

            Using mTrns As Transaction = ActDbs.TransactionManager.StartTransaction()

                Dim mGrdSur As GridSurface = eRes.ObjectId.GetObject(OpenMode.ForRead)
                For C As Integer = 0 To GrdLst.Items.Count - 1

                    ' Names are compared case-insensitively. Only the first matching entry is
                    ' selected, and any existing selections are kept.
                    If GrdLst.Items(C).ToString.ToUpper = mGrdSur.Name.ToUpper Then

                        GrdLst.SetSelected(C, True)
                        Exit For

                    End If

                Next

                mTrns.Commit()

            End Using

        End If

        FormShow(ActEdt, Me, False)

    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The format indices are saved here and read back in MainForm_Load.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TinInd", TinFmt.SelectedIndex)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GrdInd", GrdFmt.SelectedIndex)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape reaches this handler from any control because Load sets KeyPreview.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppUseBlu)
        If Not System.Diagnostics.Debugger.IsAttached Then Text = "C3DTools " & Text

        Dim mTinInd As Integer = GenRegistry.RegGetValue("C3DTools", ObjKey, "TinInd", 0)
        Dim mGrdInd As Integer = GenRegistry.RegGetValue("C3DTools", ObjKey, "GrdInd", 0)

        Using mTrns As Transaction = ActDbs.TransactionManager.StartTransaction()

            ' The dictionary maps each surface name to a type string. Only "TIN" and "GRID"
            ' entries are listed, and any other type is left out of both lists.
            Dim SurDic As Dictionary(Of String, String) = Surfaces.GetNameDict
            For Each Itm As KeyValuePair(Of String, String) In SurDic
                If Itm.Value = "TIN" Then
                    TinLst.Items.Add(Itm.Key)
                ElseIf Itm.Value = "GRID" Then
                    GrdLst.Items.Add(Itm.Key)
                End If
            Next

            mTrns.Commit()

        End Using

        TinFmt.Items.AddRange(TinExportFilters.ToArray)
        ' A saved index that is no longer in range falls back to the first format. For example, a
        ' stored 5 with three formats selects 0.
        TinFmt.SelectedIndex = IIf(mTinInd < TinFmt.Items.Count, mTinInd, 0)

        GrdFmt.Items.AddRange(GrdExportFilters.ToArray)
        GrdFmt.SelectedIndex = IIf(mGrdInd < GrdFmt.Items.Count, mGrdInd, 0)

        KeyPreview = True

        If System.Diagnostics.Debugger.IsAttached Then
            ' With a debugger attached, a fixed folder replaces the drawing's path.
            FolNam.Text = "D:\UserData"
        Else
            FolNam.Text = DwgPath(ActEdt)
        End If

    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' This check runs in Shown rather than Load, so the warning appears over the visible form.
        ' Accept is then disabled, so the user can only close the form.
        If TinLst.Items.Count + GrdLst.Items.Count = 0 Then
            MsgBox("Drawing Contains No Surfaces", vbExclamation, Text)
            Accept.Enabled = False
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub TinAll_Click(sender As Object, e As EventArgs) Handles TinAll.Click
        For C As Integer = 0 To TinLst.Items.Count - 1
            TinLst.SetSelected(C, True)
        Next
    End Sub

    Private Sub TinNon_Click(sender As Object, e As EventArgs) Handles TinNon.Click
        For C As Integer = 0 To TinLst.Items.Count - 1
            TinLst.SetSelected(C, False)
        Next
    End Sub

    Private Sub TinSel_Click(sender As Object, e As EventArgs) Handles TinSel.Click

        FormHide(ActEdt, Me, False)

        Dim eOpt As New PromptEntityOptions(vbLf & "DS> Select Surface:")
        eOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Same flow as GrdSel_Click, but only TinSurface picks are accepted and matched against
        ' TinLst.
        eOpt.AddAllowedClass(GetType(TinSurface), True)
        Dim eRes As PromptEntityResult = ActEdt.GetEntity(eOpt)

        If eRes.Status = PromptStatus.OK Then

            Using mTrns As Transaction = ActDbs.TransactionManager.StartTransaction()

                Dim mTinSur As TinSurface = eRes.ObjectId.GetObject(OpenMode.ForRead)
                For C As Integer = 0 To TinLst.Items.Count - 1

                    If TinLst.Items(C).ToString.ToUpper = mTinSur.Name.ToUpper Then

                        TinLst.SetSelected(C, True)
                        Exit For

                    End If

                Next

                mTrns.Commit()

            End Using

        End If

        FormShow(ActEdt, Me, False)

    End Sub
    ''' <summary>
    ''' Gives the file extension for both the TIN and grid format names used in Accept_Click.
    ''' </summary>
    Private Function FilterExt(FltStr As String) As String
        Dim ExtPos As Integer = FltStr.IndexOf("(")
        ' Expects filter text shaped like "Name (*.ext)" and takes the characters after "(*." up to
        ' the ")": "LandXML (*.xml)" gives "xml" and "GoCAD Tsurf Format (*.ts)" gives "ts".
        Return FltStr.Substring(ExtPos + 3, FltStr.IndexOf(")", ExtPos) - ExtPos - 3)
    End Function
End Class
