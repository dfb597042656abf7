Imports System.IO

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Public Class SurReview
    Private LstPth As String                            'The last selected path.
    ''' <summary>
    ''' True while the tree or file list is being changed in code. Event handlers skip their work
    ''' while it is set.
    ''' </summary>
    Private IsInit As Boolean = True                    'The TreeView state.  True=Initializing.False=Idle.
    Private WrkPth As String                            'The Working path.
    Private CurPth As String                            'The Folder path.
    Private CurFil As String                            'The File path.
    Private GrdHed As GridSupport.GridHeader
    Private GrdDat(,) As Double
    Private TinHed As TinSupport.OldHeader
    Private TinPts() As Point3d
    Private TinLnk() As TinSupport.TinTriangle
    Private TinEdg() As TinSupport.TinEdge
    Private MinPnt As Point3d                           'The Minimum Extent
    Private MaxPnt As Point3d                           'The Maximum Extent
    ''' <summary>
    ''' Used both as the registry subkey for saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "SurFilRev"               'The Registry Key.

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        WrkPth = CurPth
        Me.Close()

    End Sub
    Private Sub CpyClp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CpyClp.Click

        ' CurFil holds the full path last passed to Preview.
        If Not String.IsNullOrEmpty(CurFil) Then Clipboard.SetText(CurFil)

    End Sub
    Private Sub DirTreAdd(ByVal ParNod As TreeNode)

        'This routine adds the Root Level Folders to the selected Parent Node.

        If Not ParNod Is Nothing Then                                                           'If a Parent Node was passed 
            ' Only the last path loaded is remembered, so this guards against immediate repeats
            ' only. DirTreSet loads a node and then calls Expand; AfterExpand calls here again for
            ' the same node, and this test keeps the children from being added twice.
            If ParNod.FullPath <> LstPth Then                                                   '   If this Node wasn't refreshed before
                Dim CldNod As New TreeNode

                Dim ParDir As New DirectoryInfo(ParNod.Name)                                    '       Get the Parent Directory
                ' The match is on the exact combined attribute value, not a flag test, so a folder
                ' whose attribute combination is not in this list is left out of the tree.
                Dim ParAtt As New List(Of Integer)(New Integer() {16, 17, 48, 8208, 8240})      '       List Of Valid Attributes

                For Each DirInf As DirectoryInfo In ParDir.GetDirectories                       '       For each SubDirectory of the Parent
                    If ParAtt.Contains(CInt(DirInf.Attributes)) Then                            '           If it has valid Attributes
                        CldNod = ParNod.Nodes.Add(DirInf.FullName, DirInf.Name, 5, 5)           '               Add a Child Node
                        ' An empty array has an upper bound of -1, so only folders with subfolders
                        ' get the dummy "+" child.
                        Try
                            If DirInf.GetDirectories.GetUpperBound(0) >= 0 Then                 '               If it has Child Directories
                                CldNod.Nodes.Add(".")                                           '                   Add a Dummy Node to show a "+"
                            End If                                                              '               End If
                        Catch ex As UnauthorizedAccessException
                        End Try
                    End If                                                                      '           End If
                Next                                                                            '       Next
            End If                                                                              '   End If
            LstPth = ParNod.FullPath                                                            '   Mark this Node as done
        End If                                                                                  'End If

    End Sub
    Private Sub DirTre_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DirTre.AfterExpand

        'This routine is triggered by clicking on the + sign before a Node.

        If IsInit = False Then                          'If the Tree is Idle
            ' Every node that shows a "+" has at least one child, so FirstNode is set here. Only
            ' nodes still holding the "." dummy are loaded; nodes already loaded by DirTreSet keep
            ' their children.
            If e.Node.FirstNode.Text = "." Then          '   If the Dummy Node exists
                DirTre.Nodes.Remove(e.Node.FirstNode)   '       Remove the Dummy Node
                DirTreAdd(e.Node)                       '       Try to add the Child Nodes
            End If                                      '   End If
        End If                                          'End If

    End Sub
    Private Sub DirTre_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles DirTre.AfterSelect

        'This routine is triggered by the selection of a Node.

        If IsInit = False Then                                  'If the Tree is Idle
            ' Only a node with no children at all is loaded here. A node holding the dummy waits
            ' for its expand event.
            If e.Node.Nodes.Count = 0 Then DirTreAdd(e.Node)    '   Try to get Level One Child Folders
            ' Node Name is the full folder path used as its key. For the root node it is "Root",
            ' which is no folder, so FileListFill leaves the previous list as it was.
            CurPth = DirTre.SelectedNode.Name                   '   Capture the Current Path
            FileListFill()                                      '   Find the valid files in this Folder
            FilLst.CurrentCell = Nothing                        '   Clean Up.
        End If                                                  'End If

    End Sub
    Private Sub DirTreInit()

        'This routine populates the Tree with the Drive Letters as the first level and sets some default states.

        IsInit = True                                                             'Freeze the Tree.
        DirTre.Nodes.Clear()                                                      'Clear all the Nodes
        Dim RooNod As TreeNode = DirTre.Nodes.Add("Root", "My Computer", 0, 0)    'Create the Root Node
        For Each DriveLtr As DriveInfo In DriveInfo.GetDrives                     'Look for each ready drive
            If DriveLtr.IsReady Then                                              'If it is ready
                Dim DirTyp As Int16                                               '   Define the Typed Image
                Select Case DriveLtr.DriveType
                    Case System.IO.DriveType.CDRom
                        DirTyp = 2
                    Case System.IO.DriveType.Fixed
                        DirTyp = 1
                    Case System.IO.DriveType.Network
                        DirTyp = 3
                    Case System.IO.DriveType.Removable
                        DirTyp = 4
                    Case Else
                        ' Drive types not listed above share the CD image.
                        DirTyp = 2
                End Select                                                 '   End Select
                ' For a root of "C:\", DirPth is "C:\" and the label shown is "Label (C:) ". The
                ' node key keeps the trailing slash.
                Dim DirPth As String = DriveLtr.RootDirectory.ToString.ToUpper '   Make the drive path upper case
                Dim DirKey As String = DriveLtr.VolumeLabel & " (" & _
                      Mid(DirPth, 1, Len(DirPth) - 1) & ") "            '   Make the Name =Label (X:)
                Dim DrvNod As TreeNode = RooNod.Nodes.Add(DirPth, DirKey, DirTyp, DirTyp)               '   Add the Drive Node
                DrvNod.Nodes.Add(".")                                                                   '   Add Dummy Node for the +.
            End If                                                          'End if
        Next                                                                'End For
        RooNod.Expand()                                                     'Expand the Root Node
        IsInit = False                                                      'Unfreeze the Tree
    End Sub
    Private Sub DirTreSet(ByVal TarFol As String)

        'This routine finds a target folder relative to a drive folder
        'e.g. C:\Windows\System32
        '     C:       Drive Folder
        '           System32    Target Folder


        If Directory.Exists(TarFol) Then                    'If the Target folder exists
            ' The indexer looks only at the top level of the tree, which holds just the "Root"
            ' node.
            Dim CurNod As TreeNode = DirTre.Nodes(TarFol)   '   Start assuming it is a Drive folder
            If CurNod Is Nothing Then                       '   If it isn't a Drive folder
                Dim ChdNod As TreeNode = New TreeNode       '      Define a Child Node.
                Dim KeyStr As String = ""                   '      Define a ID string.
                Dim KeyArr() As String = Split(TarFol, "\") '      Split up the path
                ' For "C:\Windows\System32" the keys built are "C:\", "C:\Windows" and
                ' "C:\Windows\System32", matching the drive keys from DirTreInit and the FullName
                ' keys from DirTreAdd. A trailing slash yields an empty last part, which adds
                ' nothing to the key.
                For KeySeq As Short = 0 To UBound(KeyArr)   '      For each folder in the path
                    If KeySeq = 0 Then                      '         For the Drive Folder
                        KeyStr += KeyArr(KeySeq) & "\"      '            It has a trailing slash
                    ElseIf KeySeq = 1 Then                  '         For the Next Folder
                        KeyStr += KeyArr(KeySeq)            '            It does not have a trailing slash
                    Else                                    '         For the remaining Folders
                        KeyStr += "\" & KeyArr(KeySeq)      '            It does not have a trailing slash
                    End If                                  '         End If
                    Dim ChdNar() As TreeNode = DirTre.Nodes.Find(KeyStr, True)  '         Find the Child Node
                    If ChdNar.Length > 0 Then               '         If a Child Node was found
                        ChdNod = ChdNar(0)                  '            Set it to the Child Node
                        ' Each level must be loaded before the next part is searched for, because
                        ' the deeper node only exists once its parent's children have been added.
                        DirTreAdd(ChdNod)                   '            Add the Lowest level of Children
                        ChdNod.Expand()                     '            And make sure they are displayed
                    End If                                  '         End If
                Next                                        '      Next
            End If                                          '   End If
        End If                                              'End If
        ' After this the whole tree is searched in MainForm_Load to select the target node at any
        ' depth.
        Dim TarNod As TreeNode = DirTre.Nodes(TarFol)       'Set the Target Node
        DirTre.SelectedNode = TarNod                        'To the Target Folder
        DirTre.Focus()                                      'Focus on the TreeView 
    End Sub
    Private Sub ExtDrw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtDrw.Click

        ExtProcess("D")

    End Sub
    Private Sub ExtSho_Click(sender As System.Object, e As System.EventArgs) Handles ExtSho.Click

        ExtProcess("S")                                      'Show the extents on screen

    End Sub
    Private Sub ExtZom_Click(sender As System.Object, e As System.EventArgs) Handles ExtZom.Click

        ExtProcess("Z")                                 'Zoom the screen to the extents of the surface.

    End Sub
    Private Sub FilLst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilLst.Click

        'This routine is triggered by the selection of a File Record.

        If IsInit = False Then                                          'If the Records Are Idle
            If FilLst.Rows.Count > 0 Then                               '   If there are files in the List
                If Not FilLst.CurrentCell Is Nothing Then               '       If there is a current record selected
                    ' Column 0 is the Name column. The file name is joined to the folder selected
                    ' in the tree.
                    Dim FilNam As String = FilLst(0, FilLst.CurrentCell.RowIndex).Value     '           Get the File Name
                    Dim FilSpc As String = CurPth & "\" & FilNam        '           Add in the Path to the File Name

                    If File.Exists(FilSpc) Then                         '           If the File exists
                        Preview(FilSpc)                                 '               Run the review process
                    End If                                              '           End if
                End If                                                  '       End If
            End If                                                      '   End If
        End If                                                          'End If

    End Sub
    Private Sub FileListFill()

        'This routine populates the File List with Files of a given type.

        If IsInit = False Then                                                      'If not Initializing the Data
            If Directory.Exists(CurPth) Then                                        '   If the Directory Exists
                FilLst.Rows.Clear()                                                 '       Clear out the file list
                Dim FilNam, FilSiz, FilMod, FilTyp As String

                Dim CurDir As New DirectoryInfo(CurPth)                             '       Get the Current Directory

                Dim ValFil As New List(Of String)
                ValFil.AddRange(DotNetSupp.GenSystem.ExtString(GridSupport.GrdImportFilters).Split(";"c))
                ValFil.AddRange(DotNetSupp.GenSystem.ExtString(TinSupport.TinImportFilters).Split(";"c))

                ' Holds IsInit while rows are added so FilLst_Click does nothing during the fill.
                IsInit = True                                                       '       Freeze current Default Form State
                For Each FilInf As FileInfo In CurDir.GetFiles("*.*")
                    ' List.Contains compares the whole string with case, so the extension must
                    ' match a filter entry exactly, including its case. Entries must take the
                    ' "*.ext" form.
                    If ValFil.Contains("*" & FilInf.Extension) Then
                        FilNam = FilInf.Name
                        ' Size is shown in whole kilobytes, rounded: 3,000 bytes gives "3 kb", and
                        ' 300 bytes gives "0 kb".
                        FilSiz = Format(FileLen(FilInf.FullName) / 1024, "###,###,##0") & " kb"
                        FilMod = CStr(FilInf.LastWriteTime)
                        FilTyp = ComSurFileIO.SurImpFmtDesc(FilInf.Extension)
                        FilLst.Rows.Add(New Object() {FilNam, FilSiz, FilMod, FilTyp})
                    End If                                                         '           Mark this file type as good
                Next                                                                '       Next
                IsInit = False                                                      '       Unfreeze current Default Form State
            End If                                                                  '   End If
        End If                                                                      'End If

    End Sub
    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'This routine happens on form Closing.  It saves the WrkPath, SplitBar Width and Check Box option

        If CurPth <> "Root" And InStr(CurPth, "\") > 0 Then GenRegistry.RegPutValue("C3DTools", ObjKey, "WrkPth", CurPth)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "HdrOnl", HdrOnl.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)

    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'This routine happens on Form Load.  It sets the last WrkPath, SplitBar and FolderTree and Initalize the displayed data.

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text

        ' Falls back to the process's current directory when no path has been stored.
        WrkPth = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "WrkPth", CurDir()))        'Reset the last working directory
        ' Falls back to the panel's present width when no value has been stored.
        SplCon.SplitterDistance = CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width))       'Reset the form layout

        CurPth = WrkPth                                             'Set the current property to Working
        DirTreInit()                                                'Initialize the Directory Tree
        DirTreSet(CurPth)                                           'Position Directory Tree
        ' Searches every level for the node keyed by the path. Selecting it raises AfterSelect,
        ' which fills the file list.
        Dim TarNar() As TreeNode = DirTre.Nodes.Find(CurPth, True)  'Get the current folder node
        If TarNar.Length > 0 Then
            DirTre.SelectedNode = TarNar(0)
            CurPth = DirTre.SelectedNode.Name                       'Update the current property to Working
        End If
        FileListFill()                                              'Initialize the File List
        FilLst.CurrentCell = Nothing                                'Cleanup
        IsInit = False                                              'Allow processing
        Me.Cancel.Focus()                                           'Focus on something

    End Sub
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click

        SupExtDataGrid.SendToClipboard(ResGrd)

    End Sub
    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click

        SupExtDataGrid.SendToFile(ResGrd)

    End Sub
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click

        SupExtDataGrid.SendToBrowser(ResGrd)

    End Sub
    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click

        ' Requires a current row in FilLst. The path is rebuilt from the selected row rather than
        ' from CurFil, with slashes turned forward for the table.
        If FilLst.CurrentCell Is Nothing Then Exit Sub
        ResGrd.Tag = (CurPth & "\" & FilLst(0, FilLst.CurrentCell.RowIndex).Value).Replace("\", "/")
        SupExtDataGrid.SendToTable(ResGrd)

    End Sub
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click

        SupExtDataGrid.SendToExcel(ResGrd, False)

    End Sub
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click

        SupExtDataGrid.SendToWord(ResGrd, False)

    End Sub
    ''' <summary>
    ''' MinPnt and MaxPnt come from the last header that was read successfully. Before any read they
    ''' are the origin, and a failed read leaves the previous file's extents in place.
    ''' </summary>
    Private Sub ExtProcess(ByVal ProCmd As String)

        Dim ACurSet As Point3d = MinPnt                                 'Capture the Minimum Extents
        Dim BCurSet As Point3d = MaxPnt                                 'Capture the Maximum Extents

        Select Case ProCmd

            Case "D"
                Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim LayBlk As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    Dim LayPol As New Polyline(4)
                    LayPol.SetDatabaseDefaults()
                    ' Colour 256 is ByLayer, so the rectangle takes the colour of its layer.
                    LayPol.ColorIndex = 256
                    LayPol.Closed = True
                    ' Corners run clockwise from lower left. Z is dropped, so the outline lies at
                    ' the polyline's default elevation.
                    LayPol.AddVertexAt(0, New Point2d(ACurSet.X, ACurSet.Y), 0.0, 0.0, 0.0)     'Lower Left
                    LayPol.AddVertexAt(1, New Point2d(ACurSet.X, BCurSet.Y), 0.0, 0.0, 0.0)     'Upper Left
                    LayPol.AddVertexAt(2, New Point2d(BCurSet.X, BCurSet.Y), 0.0, 0.0, 0.0)     'Upper Right
                    LayPol.AddVertexAt(3, New Point2d(BCurSet.X, ACurSet.Y), 0.0, 0.0, 0.0)     'Lower Right
                    LayBlk.AppendEntity(LayPol)
                    ActTrn.AddNewlyCreatedDBObject(LayPol, True)
                    ActTrn.Commit()
                End Using
            Case "S"
                ' Z is forced to 0 on every side, so the elevation range does not affect the
                ' outline.
                SupExtEditor.GrDraw(New Point3d(ACurSet.X, ACurSet.Y, 0), New Point3d(ACurSet.X, BCurSet.Y, 0), 1, True)          'Left Side
                SupExtEditor.GrDraw(New Point3d(ACurSet.X, BCurSet.Y, 0), New Point3d(BCurSet.X, BCurSet.Y, 0), 1, True)          'Top Side
                SupExtEditor.GrDraw(New Point3d(BCurSet.X, BCurSet.Y, 0), New Point3d(BCurSet.X, ACurSet.Y, 0), 1, True)          'Right Side
                SupExtEditor.GrDraw(New Point3d(BCurSet.X, ACurSet.Y, 0), New Point3d(ACurSet.X, ACurSet.Y, 0), 1, True)          'Bottom Side
                SupExtEditor.ActEdt.UpdateScreen()                      'Show it
            Case "Z"
                SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, ACurSet, BCurSet, 0.1F)  'Zoom to Window
        End Select
        ' Pumps pending messages so the form and the drawing repaint before control returns.
        DotNetSupp.GenSystem.DoEvents()

    End Sub
    Private Sub Preview(ByVal FilNam As String)

        'This routine reviews the file header information.

        ResGrd.Rows.Clear()                             'Clear out the demo grid.
        ' Set before the read, so CurFil names the file even when the read fails.
        CurFil = FilNam                                 'Set the global focus to the current file (used for Copy to Clipbooard reference)
        DatFrm.Text = "File Data"                       'Set the Result Frame to "File Data.
        Dim FilExt As String = Path.GetExtension(FilNam)        'Get the files extension
        ' This is a substring test on the whole filter string. Grid filters are checked first, so
        ' an extension found in both filters is read as a grid.
        If DotNetSupp.GenSystem.ExtString(GridSupport.GrdImportFilters).Contains(FilExt) Then     'If this is a grid file
            ' AutoCheck is off, so the user cannot change these buttons. They only report the file
            ' type.
            TypGrd.Checked = True                                                                       '   Show this as the type of file
            TypTin.Checked = False
            If ComSurFileIO.ReadGridFile(FilNam, GrdHed, GrdDat, HdrOnl.Checked) Then               '   If the file could be read
                DatFrm.Text = Path.GetFileName(FilNam)                                                  '       Update the Results title with the file name
                ' Any positive null value is shown as -32767; zero and negative values are kept.
                ' This line writes only to GrdHed, not to the file.
                If GrdHed.NulVal > 0 Then GrdHed.NulVal = -32767.0                                      '       Set the Null value to -32767 for Invalid data.
                MinPnt = New Point3d(GrdHed.EasMin, GrdHed.NorMin, GrdHed.ElvMin)                       '       Set the Minimum Extent
                MaxPnt = New Point3d(GrdHed.EasMax, GrdHed.NorMax, GrdHed.ElvMax)                       '       Set the Maximum Extent
                ResGrd.Rows.Clear()                                                                      'Clear out the demo grid.
                ResGrd.Rows.Add(New Object() {"LLX:", Format(GrdHed.EasMin, "0.0000")})                  '       Enter the Lower Left X 
                ResGrd.Rows.Add(New Object() {"LLY:", Format(GrdHed.NorMin, "0.0000")})                  '       Enter the Lower Left Y
                ResGrd.Rows.Add(New Object() {"URX:", Format(GrdHed.EasMax, "0.0000")})                  '       Enter the Upper Right X
                ResGrd.Rows.Add(New Object() {"URY:", Format(GrdHed.NorMax, "0.0000")})                  '       Enter the Upper Right Y
                ResGrd.Rows.Add(New Object() {"MinElv:", Format(GrdHed.ElvMin, "0.0000")})               '       Enter the Minimum Elevation
                ResGrd.Rows.Add(New Object() {"MaxElv:", Format(GrdHed.ElvMax, "0.0000")})               '       Enter the Maximum Elevation
                ResGrd.Rows.Add(New Object() {"Rows:", Format(GrdHed.NumRow, "0")})                      '       Enter the Number of Rows
                ResGrd.Rows.Add(New Object() {"Cols:", Format(GrdHed.NumCol, "0")})                      '       Enter the Number of Columns
                ResGrd.Rows.Add(New Object() {"CelWid:", Format(GrdHed.CelWid, "0.0000")})               '       Enter the Grid Cell Width
                ResGrd.Rows.Add(New Object() {"CelHgt:", Format(GrdHed.CelHgt, "0.0000")})               '       Enter the Grid Cell Height
                ResGrd.Rows.Add(New Object() {"Rotate:", Format(GrdHed.Rotate, "0.0000")})               '       Enter the Grid Rotation Angle
                ' An empty format string gives the value's general text form.
                ResGrd.Rows.Add(New Object() {"Null:", Format(GrdHed.NulVal, "")})                       '       Enter the Grid Null Value
                ResGrd.Rows.Add(New Object() {"Desc:", GrdHed.DesStr})                                   '       Enter the Grid Descriptor
                ResGrd.Rows.Add(New Object() {"ProjCode:", Format(GrdHed.PrjCod, "0")})                  '       Enter the Grid Project Code
                ResGrd.Rows.Add(New Object() {"Creator:", GrdHed.CreNam})                                '       Enter the Grid Creator
                ResGrd.Rows.Add(New Object() {"Created:", Format(GrdHed.DatTim, "")})                    '       Enter the Grid Create Date/Time
            End If
        ElseIf DotNetSupp.GenSystem.ExtString(TinSupport.TinImportFilters).Contains(FilExt) Then    '   If this is a TIN file
            TypTin.Checked = True                                                                       '       Show this as the type of file
            TypGrd.Checked = False
            If ComSurFileIO.ReadTinFile(FilNam, TinHed, TinEdg, TinLnk, TinPts, HdrOnl.Checked) Then    '   If the file could be read
                DatFrm.Text = Path.GetFileName(FilNam)                                                  '       Update the Results title with the file name
                MinPnt = New Point3d(TinHed.EasMin, TinHed.NorMin, TinHed.ElvMin)                       '       Set the Minimum Extent
                MaxPnt = New Point3d(TinHed.EasMax, TinHed.NorMax, TinHed.ElvMax)                       '       Set the Maximum Extent
                ResGrd.Rows.Clear()                                                                      'Clear out the demo grid.
                ResGrd.Rows.Add(New Object() {"LLX:", Format(TinHed.EasMin, "0.0000")})                  '       Enter the Lower Left X
                ResGrd.Rows.Add(New Object() {"LLY:", Format(TinHed.NorMin, "0.0000")})                  '       Enter the Lower Left Y
                ResGrd.Rows.Add(New Object() {"URX:", Format(TinHed.EasMax, "0.0000")})                  '       Enter the Upper Right X
                ResGrd.Rows.Add(New Object() {"URY:", Format(TinHed.NorMax, "0.0000")})                  '       Enter the Upper Right Y
                ResGrd.Rows.Add(New Object() {"MinElv:", Format(TinHed.ElvMin, "0.0000")})               '       Enter the Minimum Elevation
                ResGrd.Rows.Add(New Object() {"MaxElv:", Format(TinHed.ElvMax, "0.0000")})               '       Enter the Maximum Elevation
                ResGrd.Rows.Add(New Object() {"Edges:", Format(TinHed.NumEdg, "0")})                     '       Enter the Number of Edges
                ResGrd.Rows.Add(New Object() {"Points:", Format(TinHed.NumPts, "0")})                    '       Enter the Number of Points
                ResGrd.Rows.Add(New Object() {"Triangles:", Format(TinHed.NumTri, "0")})                 '       Enter the Number of Triangles
                ResGrd.Rows.Add(New Object() {"Desc:", TinHed.DesStr})                                   '       Enter the Tin Descriptor
                ResGrd.Rows.Add(New Object() {"ProjCode:", Format(TinHed.PrjCod, "0")})                  '       Enter the Tin Project Code
                ResGrd.Rows.Add(New Object() {"Creator:", TinHed.CreNam})                                '       Enter the Tin Creator
                ResGrd.Rows.Add(New Object() {"Created:", Format(TinHed.DatTim, "")})                    '       Enter the Tin Create Date/Time
            End If                                                                                      '   End If
        End If                                                                                          'End If
        ' Leaves no row highlighted after the grid is refilled.
        ResGrd.CurrentCell = Nothing                                                                    'Clean up

    End Sub
End Class
