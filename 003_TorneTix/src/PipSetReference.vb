' A Civil 3D dialog sets the reference alignment and reference surface of pipe network parts. On
' load it fills combo boxes for networks, alignments and surfaces, and keeps a dictionary from
' each shown name to its ObjectId. Choosing a network, or picking parts in the drawing, fills
' OidLst with the target pipes and structures, and EvaluateList then preselects an alignment or
' surface when the targets yield a single name. Accept writes the chosen references, and
' optionally each changed part's label references, in one committed transaction. The two label
' checkbox states are stored in the registry on closing and read back on load.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp
Imports System.ComponentModel
Public Class PipSetReference

    '
    ' Pipe/Structure Network Reference Selector Dialog
    '

#Region " CLass Variables "

    ''' <summary>
    ''' Set by NetPik_Click while it writes NetLst.Text, so NetLst_SelectedIndexChanged does not
    ''' replace the picked subset with the whole network.
    ''' </summary>
    Private IsInit As Boolean = False

    ''' <summary>
    ''' Target parts for Accept. Both fill paths store pipe and structure ids, with profile view
    ''' parts mapped to their model part first.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Maps combo text to ObjectId. Names are keys, so Dictionary.Add in MainForm_Load throws if
    ''' two objects of one kind share a name.
    ''' </summary>
    Private AliDic As New Dictionary(Of String, ObjectId)
    Private NetDic As New Dictionary(Of String, ObjectId)
    Private SurDic As New Dictionary(Of String, ObjectId)

    ''' <summary>
    ''' Used as the registry subkey for the checkbox states and as the help key.
    ''' </summary>
    Private ObjKey As String = "PipNetRef"

#End Region

#Region " Form Events "

    Private Sub Accept_Click(
        sender As System.Object,
        e As System.EventArgs) _
        Handles Accept.Click

        ' At least one of alignment or surface must be chosen. The unchosen one becomes
        ' ObjectId.Null, whose IsValid is False, so that reference is left untouched.
        If AliLst.SelectedIndex > -1 OrElse
            SurLst.SelectedIndex > -1 Then

            If OidLst.Count > 0 Then

                Dim AliOid As ObjectId = If(AliLst.SelectedIndex > -1,
                                            AliDic(AliLst.Text),
                                            ObjectId.Null)

                Dim SurOid As ObjectId = If(SurLst.SelectedIndex > -1,
                                            SurDic(SurLst.Text),
                                            ObjectId.Null)

                ' All writes share one transaction. If any GetObject or property set throws, the
                ' Using block disposes it uncommitted and no part keeps a change.
                Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim PipCnt As Integer = 0
                    Dim PipLblCnt As Integer = 0
                    Dim StrCnt As Integer = 0
                    Dim StrLblCnt As Integer = 0

                    For Each OID As ObjectId In OidLst
                        Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = OID.GetObject(OpenMode.ForWrite)

                        ' Handles ids of profile view parts by switching to the pipe or structure
                        ' they draw.
                        If TypeOf Ent Is ProfileViewPart Then
                            Dim PVP As ProfileViewPart = DirectCast(Ent, ProfileViewPart)
                            Ent = PVP.ModelPartId.GetObject(OpenMode.ForWrite)
                        End If

                        If TypeOf Ent Is Pipe Then
                            Dim PIP As Pipe = DirectCast(Ent, Pipe)

                            If AliOid.IsValid Then
                                Dim RefAliId As ObjectId = PIP.RefAlignmentId
                                ' Parts already on the chosen alignment are skipped, and so are
                                ' their labels. For example, with 10 pipes of which 4 already
                                ' reference it, PipCnt ends at 6.
                                If Not RefAliId.Equals(AliOid) Then
                                    PIP.RefAlignmentId = AliOid

                                    ' With the checkbox cleared an empty list is used, so the part
                                    ' changes but its labels keep their old alignment.
                                    Dim PipLblOidLst As List(Of ObjectId) = If(PipLbl.Checked, PIP.GetAvailablePipeLabelIds.ToList, New List(Of ObjectId))
                                    For Each PipLblOid As ObjectId In PipLblOidLst
                                        Dim PipLab As PipeLabel = PipLblOid.GetObject(OpenMode.ForWrite)
                                        PipLab.ReferenceAlignmentId = AliOid
                                        PipLblCnt += 1
                                    Next

                                    PipCnt += 1
                                End If
                            End If

                            ' The surface is set whether or not the alignment changed, and it is
                            ' not counted in the totals.
                            If SurOid.IsValid Then
                                PIP.RefSurfaceId = SurOid
                            End If
                        ElseIf TypeOf Ent Is [Structure] Then
                            Dim STR As [Structure] = DirectCast(Ent, [Structure])

                            If AliOid.IsValid Then
                                Dim RefAliId As ObjectId = STR.RefAlignmentId
                                If Not RefAliId.Equals(AliOid) Then
                                    STR.RefAlignmentId = AliOid

                                    Dim StrLblOidLst As List(Of ObjectId) = If(StrLbl.Checked, STR.GetAvailableStructureLabelIds.ToList, New List(Of ObjectId))
                                    For Each StrLblOid As ObjectId In StrLblOidLst
                                        Dim StrLab As StructureLabel = StrLblOid.GetObject(OpenMode.ForWrite)
                                        StrLab.ReferenceAlignmentId = AliOid
                                        StrLblCnt += 1
                                    Next

                                    StrCnt += 1
                                End If
                            End If

                            If SurOid.IsValid Then
                                STR.RefSurfaceId = SurOid
                            End If
                        End If
                    Next

                    ' The totals count alignment changes only.
                    EchoString(ActEdt, "DS> Total of (" & PipCnt.ToString & ") Pipes " &
                               "and (" & StrCnt.ToString & ") Structures changed.", True)

                    EchoString(ActEdt, "DS> Total of (" & PipLblCnt.ToString & ") PipeLabels " &
                               "and (" & StrLblCnt.ToString & ") StructureLabels changed.", True)

                    TR.Commit()
                End Using

                ' Closing runs MainForm_FormClosing, which saves the checkbox states.
                Close()
            Else
                MsgBox("No NetWorks Objects Designated !!!",
                       MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation,
                       Me.Text)
            End If
        Else
            MsgBox("No Alignment or Surface Selected !!!",
                   MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation,
                   Me.Text)
        End If

    End Sub

    Private Sub AliLst_SelectedIndexChanged(
        sender As System.Object,
        e As System.EventArgs) _
        Handles AliLst.SelectedIndexChanged

        ' Typed or cleared text that names no alignment leaves the description as it was.
        If Not AliDic.ContainsKey(AliLst.Text) Then Exit Sub

        Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Aln As Alignment = AliDic.Item(AliLst.Text).GetObject(OpenMode.ForRead)
            AliDes.Text = Aln.Description
        End Using

    End Sub

    Private Sub AliPik_Click(
        sender As System.Object,
        e As System.EventArgs) _
        Handles AliPik.Click

        ' The dialog is hidden for the drawing pick and shown again after it, whatever the prompt
        ' result.
        FormHide(ActEdt, Me, False)

        Dim ObjOpt As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        ObjOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ObjOpt.AddAllowedClass(GetType(Alignment), True)
        Dim ObjRes As PromptEntityResult = ActEdt.GetEntity(ObjOpt)

        If ObjRes.Status = PromptStatus.OK Then
            ' The selection is cleared first, so an alignment whose id is not in AliDic leaves
            ' nothing selected.
            AliLst.SelectedIndex = -1

            ' Reverse lookup by value: a linear scan of the dictionary for the picked id.
            For Each Ent As KeyValuePair(Of String, ObjectId) In AliDic
                If ObjRes.ObjectId = Ent.Value Then
                    AliLst.Text = Ent.Key
                    Exit For
                End If
            Next

        End If

        FormShow(ActEdt, Me, False)

    End Sub

    Private Sub Cancel_Click(
        sender As System.Object,
        e As System.EventArgs) _
        Handles Cancel.Click

        Close()

    End Sub

    Private Sub MainForm_FormClosing(
        sender As Object,
        e As System.Windows.Forms.FormClosingEventArgs) _
        Handles Me.FormClosing

        ' Saved on every close path (Accept, Cancel, Escape), then read back in MainForm_Load.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PipLbl", PipLbl.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "StrLbl", StrLbl.Checked)

    End Sub

    Private Sub MainForm_KeyDown(
        sender As System.Object,
        e As System.Windows.Forms.KeyEventArgs) _
        Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then
            Close()
        End If

    End Sub

    Private Sub MainForm_Load(
        sender As System.Object,
        e As System.EventArgs) _
        Handles Me.Load

        If DarkTheme(ActEdt) Then
            SetDark(Me, AppUseBlu)
        End If


        ' The prefixed title appears only when no debugger is attached.
        If Not Debugger.IsAttached Then
            Me.Text = "C3DTools " & Me.Text
        End If

        ' Defaults to True when nothing has been stored yet.
        PipLbl.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PipLbl", True)
        StrLbl.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "StrLbl", True)

        Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument

            ' Names go into the combo and the dictionary in the same order, so the shown text
            ' always resolves to an id.
            For Each Oid As ObjectId In CivDoc.GetPipeNetworkIds
                Dim Net As Network = Oid.GetObject(OpenMode.ForRead)
                NetLst.Items.Add(Net.Name)
                NetDic.Add(Net.Name, Oid)
            Next

            For Each Oid As ObjectId In CivDoc.GetAlignmentIds
                Dim Aln As Alignment = Oid.GetObject(OpenMode.ForRead)
                AliLst.Items.Add(Aln.Name)
                AliDic.Add(Aln.Name, Oid)
            Next

            For Each Oid As ObjectId In CivDoc.GetSurfaceIds

                Dim Srf As Autodesk.Civil.DatabaseServices.Surface = Oid.GetObject(OpenMode.ForRead)
                SurLst.Items.Add(Srf.Name)
                SurDic.Add(Srf.Name, Oid)
            Next
        End Using

        ' With no networks in the drawing Accept stays disabled for the life of the dialog, even
        ' after parts are picked.
        If NetLst.Items.Count = 0 Then Accept.Enabled = False

        ' Lets the form see Escape before the focused control, so MainForm_KeyDown can close it.
        Me.KeyPreview = True

    End Sub

    Private Sub NetLst_SelectedIndexChanged(
        sender As System.Object,
        e As System.EventArgs) _
        Handles NetLst.SelectedIndexChanged

        ' Skipped while NetPik_Click sets the text, keeping its own OidLst.
        If Not IsInit Then
            If GenStrings.IsValid(NetLst.Text) Then

                Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' The list is rebuilt from the network: pipes first, then structures.
                    OidLst.Clear()

                    Dim Net As Network = NetDic(NetLst.Text).GetObject(OpenMode.ForRead)
                    OidLst.AddRange(Net.GetPipeIds.ToArray)
                    OidLst.AddRange(Net.GetStructureIds.ToArray)

                    NetDes.Text = Net.Description
                    ' For a description "Storm" with 12 pipes and 13 structures the text becomes
                    ' "Storm (25) Objects". An empty description gives "(25) Objects" with no
                    ' leading space.
                    NetDes.Text &= IIf(NetDes.Text.Length > 0, " ", "")
                    NetDes.Text &= "(" & OidLst.Count & ") Objects"
                End Using

                EvaluateList()

            End If
        End If

    End Sub

    Private Sub NetPik_Click(
        sender As System.Object,
        e As System.EventArgs) _
        Handles NetPik.Click

        FormHide(ActEdt, Me, False)

        Dim FltLst As New List(Of TypedValue)
        ' DXF start names restrict the selection to pipes, structures and their profile view
        ' parts.
        FltLst.Add(New TypedValue(DxfCode.Start, "AECC_PIPE,AECC_STRUCTURE,AECC_GRAPH_PROFILE_NETWORK_PART"))
        Dim ObjFlt As New SelectionFilter(FltLst.ToArray)

        Dim ObjRes As PromptSelectionResult = ActEdt.GetSelection(ObjFlt)

        If ObjRes.Status = PromptStatus.OK Then
            NetLst.SelectedIndex = -1

            ' A fresh list replaces the network's parts, so only the picked objects are changed.
            OidLst = New List(Of ObjectId)
            Dim NetNamLst As New List(Of String)

            Using TR As Transaction = ActDbs.TransactionManager.StartTransaction

                For Each Oid As ObjectId In ObjRes.Value.GetObjectIds
                    Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = Oid.GetObject(OpenMode.ForWrite)

                    ' Profile view parts are swapped for their model part, so OidLst holds pipe
                    ' and structure ids.
                    If TypeOf Ent Is ProfileViewPart Then
                        Dim PVP As ProfileViewPart = DirectCast(Ent, ProfileViewPart)
                        Ent = PVP.ModelPartId.GetObject(OpenMode.ForWrite)
                    End If

                    If TypeOf Ent Is Pipe Then
                        Dim PIP As Pipe = DirectCast(Ent, Pipe)
                        OidLst.Add(PIP.ObjectId)

                        ' Distinct network names are collected to decide whether the picked parts
                        ' come from one network.
                        If Not NetNamLst.Contains(PIP.NetworkName) Then
                            NetNamLst.Add(PIP.NetworkName)
                        End If
                    ElseIf TypeOf Ent Is [Structure] Then
                        Dim STR As [Structure] = DirectCast(Ent, [Structure])
                        OidLst.Add(STR.ObjectId)

                        If Not NetNamLst.Contains(STR.NetworkName) Then
                            NetNamLst.Add(STR.NetworkName)
                        End If
                    End If
                Next
            End Using

            ' Only one network shows its name. For example, picking 3 pipes of network "A" shows
            ' "A", OidLst keeps those 3 ids, and the description reads "(3) Objects". Parts from
            ' two networks leave the combo cleared.
            If NetNamLst.Count = 1 Then
                IsInit = True
                NetLst.Text = NetNamLst.Item(0)
                IsInit = False
            End If

            NetDes.Text = "(" & OidLst.Count & ") Objects"

            EvaluateList()
        End If

        FormShow(ActEdt, Me, False)

    End Sub

    Private Sub ShoHlp_Click(
        sender As System.Object,
        e As System.EventArgs) _
        Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub SurLst_SelectedIndexChanged(
        sender As System.Object,
        e As System.EventArgs) _
        Handles SurLst.SelectedIndexChanged

        If Not SurDic.ContainsKey(SurLst.Text) Then Exit Sub

        Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Srf As Autodesk.Civil.DatabaseServices.Surface = SurDic(SurLst.Text).GetObject(OpenMode.ForRead)
            SurDes.Text = Srf.Description
        End Using

    End Sub

    Private Sub SurPik_Click(
        sender As System.Object,
        e As System.EventArgs) _
        Handles SurPik.Click

        FormHide(ActEdt, Me, False)

        Dim ObjOpt As New PromptEntityOptions(vbLf & "DS> Select Surface:")
        ObjOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ObjOpt.AddAllowedClass(GetType(TinSurface), True)
        ObjOpt.AddAllowedClass(GetType(GridSurface), True)
        Dim ObjRes As PromptEntityResult = ActEdt.GetEntity(ObjOpt)

        If ObjRes.Status = PromptStatus.OK Then
            SurLst.SelectedIndex = -1

            For Each Ent As KeyValuePair(Of String, ObjectId) In SurDic
                If ObjRes.ObjectId = Ent.Value Then
                    SurLst.Text = Ent.Key
                    Exit For
                End If
            Next

        End If

        FormShow(ActEdt, Me, False)

    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Reads each target's current reference alignment and surface names and preselects them in the
    ''' combos when the collected list holds exactly one name. An empty OidLst clears both combos
    ''' and descriptions.
    ''' </summary>
    Public Sub EvaluateList()

        If OidLst.Count > 0 Then

            Dim AliNamLst As New List(Of String)
            Dim SurNamLst As New List(Of String)

            Using TR As Transaction = ActDbs.TransactionManager.StartTransaction

                For Each Oid As ObjectId In OidLst
                    Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = Oid.GetObject(OpenMode.ForWrite)

                    Dim AliNam As String = ""
                    Dim SurNam As String = ""

                    If TypeOf Ent Is Pipe Then
                        Dim PIP As Pipe = DirectCast(Ent, Pipe)
                        AliNam = PIP.RefAlignmentName
                        SurNam = PIP.RefSurfaceName
                    ElseIf TypeOf Ent Is [Structure] Then
                        Dim STR As [Structure] = DirectCast(Ent, [Structure])
                        AliNam = STR.RefAlignmentName
                        SurNam = STR.RefSurfaceName
                    End If

                    ' The alignment and surface names are checked separately, so a single shared
                    ' surface is preselected even when the alignments differ. Setting a combo's
                    ' Text to an item name selects that item, and its SelectedIndexChanged handler
                    ' fills the description.
                    GenStrings.CheckAdd(AliNamLst, AliNam)
                    GenStrings.CheckAdd(SurNamLst, SurNam)
                Next

            End Using

            '
            ' Populate Alignment List
            '

            If AliNamLst.Count = 1 Then AliLst.Text = AliNamLst.Item(0)

            '
            ' Populate Surface List
            '

            If SurNamLst.Count = 1 Then SurLst.Text = SurNamLst.Item(0)

        Else

            ' With no targets, any earlier alignment and surface choice is cleared.
            AliLst.SelectedIndex = -1
            AliDes.Text = ""

            SurLst.SelectedIndex = -1
            SurDes.Text = ""

        End If

    End Sub

#End Region

End Class
