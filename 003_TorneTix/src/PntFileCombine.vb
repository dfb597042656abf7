' Collects point files in a grid, lets the user reorder them and pick an output file, then merges
' every file into one point list and writes it out. PrcAdd fills the grid with the file name in
' column 0 and the folder in column 1, and Accept rebuilds each full path from those two cells.
' Files are read top to bottom, so grid order decides which values win when the same point number
' appears in more than one file. The output file name in OutFil sets the ExpFmt selection and is
' the file Accept writes.
Imports DotNetSupp

Public Class PntFileCombine
    ''' <summary>
    ''' Key passed to the help viewer so help opens at this form's topic.
    ''' </summary>
    Private ObjKey As String = "PntFilCmb"

#Region "Methods/Form"

    'Constructor
    Sub New()
        'Instantiate Windows Form Designer
        '-----------------------------------
        InitializeComponent()
    End Sub

#End Region

#Region "Methods/Stats"

    ''' <summary>
    ''' Each ordering button hands the grid to a SupExtDataGrid helper. Accept reads rows in grid
    ''' order, so moving a file lower makes its point values override those of files above it.
    ''' </summary>
    Private Sub OrdTop_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles OrdTop.Click

        Call SupExtDataGrid.MoveRowsToTop(Me.PrcGrd)
    End Sub

    Private Sub OrdMup_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles OrdMup.Click

        Call SupExtDataGrid.MoveRowsUp(Me.PrcGrd)
    End Sub

    Private Sub OrdMdn_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles OrdMdn.Click

        Call SupExtDataGrid.MoveRowsDown(Me.PrcGrd)
    End Sub

    Private Sub OrdBot_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles OrdBot.Click

        Call SupExtDataGrid.MoveRowsToBottom(Me.PrcGrd)
    End Sub

    Private Sub OrdRev_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles OrdRev.Click

    End Sub

#End Region

#Region "Methods/Output temp"

    Private Sub OutFil_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutFil.TextChanged

        ' The extension is upper-cased so matching against the format list ignores case; for
        ' example, "out.csv" gives ".CSV".
        Dim FilExt As String = System.IO.Path.GetExtension(Me.OutFil.Text).ToUpper

        ' Selects the first format entry whose text contains the extension and then stops, so when
        ' several entries contain it, the earliest in the list wins.
        For I As Int16 = 0 To Me.ExpFmt.Items.Count - 1
            If Me.ExpFmt.Items(I).ToString.ToUpper.Contains(FilExt) = True Then
                Me.ExpFmt.SelectedIndex = I
                Exit For
            End If
        Next

    End Sub

    Private Sub OutSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutSel.Click

        'Create File Selector & Set File Properties
        '------------------------------------------
        Dim DlgSelect As New System.Windows.Forms.SaveFileDialog
        With DlgSelect
            ' Offers the same export filters that Load puts into the format list.
            .Filter = GenSystem.ExtFilters(PntExportFilters)
            .Title = "Select Output File"
        End With

        'Select Output File & Save In Text Box
        '--------------------------------------
        If DlgSelect.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            'Update File control
            Me.OutFil.Text = DlgSelect.FileName
        End If
    End Sub

#End Region

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Dark styling follows the active editor's theme setting.
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            GenForms.SetDark(Me, AppUseBlu)
        End If

        If Debugger.IsAttached = False Then
            Me.Text = "C3DTools " & Me.Text
        End If

        'Combine output formats
        '----------------------
        Me.ExpFmt.Items.AddRange(PntExportFilters.ToArray)
        ' Shows the first export format as the default, which needs PntExportFilters to hold at
        ' least one entry.
        Me.ExpFmt.Text = Me.ExpFmt.Items(0)

        'Initialize Intial Focus
        '-------------------------
        Me.Cancel.Focus()

        GenSystem.DoEvents()
    End Sub

    Private Sub PrcAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcAdd.Click

        'Create File Selector & Set File Properties
        '------------------------------------------
        Dim DlgSelect As New System.Windows.Forms.OpenFileDialog
        With DlgSelect
            .Filter = GenSystem.ExtFilters(PntImportFilters)
            .Title = "Select Data Files"
            ' Multiselect lets several files be added in one pass, and each becomes its own grid
            ' row in the order the dialog returns them.
            .Multiselect = True
        End With

        Dim FilPth As String
        Dim FilNam As String

        'Select Data Files
        '-----------------
        If DlgSelect.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            'Iterate through each file in dialog
            '------------------------------------
            For Each Fil As String In DlgSelect.FileNames

                'Get file name, extension, and path
                '----------------------------------
                FilPth = System.IO.Path.GetDirectoryName(Fil) & "\"
                ' The folder keeps a trailing backslash so Accept can join column 1 and column 0
                ' directly into a full path.
                FilNam = System.IO.Path.GetFileName(Fil)

                'Add items to grid
                '-----------------
                Me.PrcGrd.Rows.Add(FilNam, FilPth)
            Next
        End If

        'Set focus to trigger formatting update
        '--------------------------------------
        Me.Accept.Focus()
    End Sub

    Private Sub PrcClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcClr.Click

        'Clear List
        '----------
        Me.PrcGrd.Rows.Clear()

    End Sub

    ''' <summary>
    ''' Opens help at the topic keyed by ObjKey.
    ''' </summary>
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        'Open Help File At Current Topic Location
        '----------------------------------------
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Reads each grid row's file, merges its points into OutLst, shows progress, then writes the
    ''' merged list to the path in OutFil. Progress is I / row count * 100 after each zero-based row
    ''' is read, so with four rows the bar reads 0, 25, 50, 75.
    ''' </summary>
    Private Sub Accept_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles Accept.Click

        ' Nothing is read or written when the output name fails GenStrings.IsValid.
        If GenStrings.IsValid(Me.OutFil.Text) = False Then Exit Sub

        Dim OutLst As New List(Of SurveyPoint)
        Dim OutPth As String
        Dim FilNam As String = Me.OutFil.Text

        'Read data, update file, close form
        '----------------------------------
        For I As Int32 = 0 To Me.PrcGrd.Rows.Count - 1

            'Get file path & name
            '--------------------
            Me.PrcGrd.FirstDisplayedScrollingRowIndex = I
            ' Scrolling to and selecting the row shows the user which file is being read.
            Me.PrcGrd.Rows(I).Selected = True
            ' The full path is the folder from column 1 followed by the file name from column 0,
            ' as stored by PrcAdd.
            OutPth = Me.PrcGrd(1, I).Value & Me.PrcGrd(0, I).Value

            'Update status message
            '---------------------
            StaFrm.Text = "Reading File [" & OutPth & "]"

            'Read file
            '---------
            Dim InpLst As List(Of SurveyPoint) = PntFileRead(OutPth)

            'Add or overrite list
            '--------------------
            If InpLst.Count > 0 Then

                'Iterate through new points
                '--------------------------
                For J As Int32 = 0 To InpLst.Count - 1

                    'Flag if new or updated
                    '----------------------
                    Dim Updated As Boolean = False

                    'Look if point exists
                    '--------------------
                    If OutLst.Count > 0 Then
                        ' Linear search by point number, where the first match takes the new
                        ' file's coordinates and descriptions but keeps its place in OutLst. For
                        ' example, if the first file has point 5 at elevation 100 and a later file
                        ' has point 5 at 102, the output holds one point 5, in the first file's
                        ' position, at 102. Points with no match are appended at the end.
                        For K As Int32 = 0 To OutLst.Count - 1
                            If OutLst(K).Point = InpLst(J).Point Then
                                OutLst(K).Northing = InpLst(J).Northing
                                OutLst(K).Easting = InpLst(J).Easting
                                OutLst(K).Elevation = InpLst(J).Elevation
                                OutLst(K).RawDescription = InpLst(J).RawDescription
                                OutLst(K).FullDescription = InpLst(J).FullDescription
                                Updated = True
                                Exit For
                            End If
                        Next
                    End If

                    'Add or Update Point
                    '-------------------
                    If Updated = False Then OutLst.Add(InpLst(J))
                Next
            Else
                ' A file that yields no points, whether unreadable or empty, is reported to the
                ' editor and adds nothing, while the remaining files still merge.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "Error Reading [" & OutPth & "]", True)
            End If

            'Update progress bar
            '-------------------
            GenForms.SetValue(Me.OvrPro, CInt(I / PrcGrd.Rows.Count * 100))

            'Update screen
            '-------------
            GenSystem.DoEvents()
        Next

        'Close Form
        '----------
        Me.Close()

        'Write output file
        '-----------------
        StaFrm.Text = "Writing File [" & FilNam & "]"
        ' The write result is checked, and a False return shows a message box.
        If PntFileWrite(FilNam, OutLst) = False Then
            MsgBox("Error Writing File", MsgBoxStyle.Exclamation, "C3DTools")
        End If

        'Close
        '-----
        Me.Close()
    End Sub

    Private Sub Cancel_Click( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles Cancel.Click

        'Terminate form
        '--------------
        Me.Close()
    End Sub

End Class
