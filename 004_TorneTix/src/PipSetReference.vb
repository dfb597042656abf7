' Lets the user re-point a set of Civil 3D pipes and structures to a chosen reference alignment
' and/or reference surface, optionally carrying the pipe and structure labels along. The objects
' come either from a whole network picked in NetLst or from a drawing selection, and both routes
' fill OidLst and then call EvaluateList. EvaluateList preselects an alignment or surface when the
' objects report a single one. The name-to-ObjectId dictionaries filled in MainForm_Load let every
' list handler turn a shown name back into a database object. Accept_Click writes the changes in
' one transaction and reports the counts.
Imports DotNetSupp

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class PipSetReference

    ''' <summary>
    ''' Set only while NetPik_Click writes NetLst.Text, so NetLst_SelectedIndexChanged does not swap
    ''' the picked subset for the whole network.
    ''' </summary>
    Dim IsInit As Boolean = False

    ''' <summary>
    ''' Model-space pipe and structure ids that Accept_Click will modify, with pipes before
    ''' structures when filled from a network.
    ''' </summary>
    Dim OidLst As New List(Of ObjectId)

    ''' <summary>
    ''' Keyed by object name, so Dictionary.Add throws if two networks, alignments or surfaces share
    ''' a name.
    ''' </summary>
    Dim AliDic As New Dictionary(Of String, ObjectId), NetDic As New Dictionary(Of String, ObjectId), SurDic As New Dictionary(Of String, ObjectId)

    ''' <summary>
    ''' Serves both as the registry section for the label options and as the help key.
    ''' </summary>
    Dim ObjKey As String = "PipNetRef"

    ''' <summary>
    ''' Either an alignment or a surface is enough. A list with no selection yields ObjectId.Null,
    ''' whose IsValid is False, so that reference is left untouched.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        If AliLst.SelectedIndex > -1 OrElse SurLst.SelectedIndex > -1 Then

            If OidLst.Count > 0 Then

                Dim AliOid As ObjectId = If(AliLst.SelectedIndex > -1, AliDic.Item(AliLst.Text), ObjectId.Null)

                Dim SurOid As ObjectId = If(SurLst.SelectedIndex > -1, SurDic.Item(SurLst.Text), ObjectId.Null)

                Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction()

                    Dim PipCnt As Integer, PipLblCnt As Integer

                    Dim StrCnt As Integer, StrLblCnt As Integer

                    For Each CurOid As ObjectId In OidLst

                        ' Each object is opened for write up front, because either reference may
                        ' be assigned below.
                        Dim CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CurOid.GetObject(OpenMode.ForWrite)

                        If TypeOf CurEnt Is ProfileViewPart Then

                            Dim CurPrt As ProfileViewPart = CurEnt

                            ' A profile-view part is swapped for its model pipe or structure, so
                            ' the reference lands on the real network object.
                            CurEnt = CurPrt.ModelPartId.GetObject(OpenMode.ForWrite)

                        End If

                        If TypeOf CurEnt Is Pipe Then

                            Dim CurPip As Pipe = CurEnt

                            If AliOid.IsValid Then

                                ' Counting and label updates happen only when the alignment really
                                ' changes. Example: three pipes, two already on the chosen
                                ' alignment, give PipCnt = 1.
                                If Not CurPip.RefAlignmentId.Equals(AliOid) Then

                                    CurPip.RefAlignmentId = AliOid

                                    ' Every available label is re-pointed when the pipe label
                                    ' option is checked.
                                    For Each CurPipLblOid As ObjectId In If(PipLbl.Checked, ToList(CurPip.GetAvailablePipeLabelIds), New List(Of ObjectId))

                                        Dim CurPipLbl As PipeLabel = CurPipLblOid.GetObject(OpenMode.ForWrite)

                                        CurPipLbl.ReferenceAlignmentId = AliOid

                                        PipLblCnt += 1

                                    Next

                                    PipCnt += 1

                                End If

                            End If

                            If SurOid.IsValid Then

                                ' The surface is assigned on every pass, changed or not, and is
                                ' not counted in the totals.
                                CurPip.RefSurfaceId = SurOid

                            End If

                        ElseIf TypeOf CurEnt Is [Structure] Then

                            Dim CurStr As [Structure] = CurEnt

                            If AliOid.IsValid Then

                                ' Same rule as for pipes, so StrCnt and StrLblCnt count only
                                ' structures whose alignment differed.
                                If Not CurStr.RefAlignmentId.Equals(AliOid) Then

                                    CurStr.RefAlignmentId = AliOid

                                    For Each CurStrLblOid As ObjectId In If(StrLbl.Checked, ToList(CurStr.GetAvailableStructureLabelIds), New List(Of ObjectId))

                                        Dim CurStrLbl As StructureLabel = CurStrLblOid.GetObject(OpenMode.ForWrite)

                                        CurStrLbl.ReferenceAlignmentId = AliOid

                                        StrLblCnt += 1

                                    Next

                                    StrCnt += 1

                                End If

                            End If

                            If SurOid.IsValid Then

                                CurStr.RefSurfaceId = SurOid

                            End If

                        End If

                    Next

                    EchoString(ActEdt, "DS> Total of (" & PipCnt.ToString & ") Pipes and (" & StrCnt.ToString & ") Structures changed.", True)
                    EchoString(ActEdt, "DS> Total of (" & PipLblCnt.ToString & ") PipeLabels and (" & StrLblCnt.ToString & ") StructureLabels changed.", True)

                    ' Nothing is saved until this commit, after all objects are processed, so an
                    ' exception mid-loop leaves the drawing unchanged.
                    CurTrn.Commit()

                End Using

                ' The form closes only on the success path; the warnings below keep it open so the
                ' user can correct the choice.
                Me.Close()

            Else

                MsgBox("No NetWorks Objects Designated !!!", MsgBoxStyle.Exclamation, Me.Text)

            End If

        Else

            MsgBox("No Alignment or Surface Selected !!!", MsgBoxStyle.Exclamation, Me.Text)

        End If

    End Sub

    Private Sub AliLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged

        If AliLst.SelectedIndex < 0 Then Return

        Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction()

            ' The transaction is never committed, since the alignment is only read for its
            ' description.
            Dim CurAli As Alignment = AliDic.Item(AliLst.Text).GetObject(OpenMode.ForRead)

            AliDes.Text = CurAli.Description

        End Using

    End Sub

    Private Sub AliPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliPik.Click

        ' FormShow below runs whether or not the pick succeeds, so the form always comes back.
        ActEdt.FormHide(Me, False)

        Dim PneOpt As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")

        PneOpt.SetRejectMessage(vbLf & "DS> Selection Error !")

        ' True restricts the pick to the Alignment class exactly.
        PneOpt.AddAllowedClass(GetType(Alignment), True)

        Dim PneRes As PromptEntityResult = ActEdt.GetEntity(PneOpt)

        If PneRes.Status = PromptStatus.OK Then

            ' Cleared first, so an alignment missing from AliDic leaves the list with no selection
            ' rather than the old one.
            AliLst.SelectedIndex = -1

            For Each CurKvp As KeyValuePair(Of String, ObjectId) In AliDic

                If PneRes.ObjectId = CurKvp.Value Then

                    AliLst.Text = CurKvp.Key

                    Exit For

                End If

            Next

        End If

        ActEdt.FormShow(Me, False)

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Label options persist between sessions and are read back in MainForm_Load.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PipLbl", PipLbl.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "StrLbl", StrLbl.Checked)

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then

            Me.Close()

        End If

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Runs before the lists are filled, so the theme applies to the whole form.
        If ActEdt.DarkTheme Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then

            ' The title is prefixed only when running outside a debugger.
            Me.Text = "C3DTools " & Me.Text

        End If

        ' Both options default to checked when nothing has been stored yet.
        PipLbl.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PipLbl", True)
        StrLbl.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "StrLbl", True)

        Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction()

            Dim civdoc As CivilDocument = CivilApplication.ActiveDocument

            Dim noid As ObjectId, aloid As ObjectId, sfoid As ObjectId

            ' Networks, alignments and surfaces are each loaded the same way, by adding the name
            ' to the list and then mapping it to its id.
            For Each CurOid As ObjectId In civdoc.GetPipeNetworkIds

                noid = CurOid

                Dim ntwrk As Network = noid.GetObject(OpenMode.ForRead)

                NetLst.Items.Add(ntwrk.Name)

                NetDic.Add(ntwrk.Name, noid)

            Next

            For Each CurOid As ObjectId In civdoc.GetAlignmentIds

                aloid = CurOid

                Dim alingmt As Alignment = aloid.GetObject(OpenMode.ForRead)

                AliLst.Items.Add(alingmt.Name)

                AliDic.Add(alingmt.Name, aloid)

            Next

            For Each CurOid As ObjectId In civdoc.GetSurfaceIds

                sfoid = CurOid

                Dim srf As Autodesk.Civil.DatabaseServices.Surface = sfoid.GetObject(OpenMode.ForRead)

                SurLst.Items.Add(srf.Name)

                SurDic.Add(srf.Name, sfoid)

            Next

        End Using

        If NetLst.Items.Count = 0 Then

            ' With no network in the drawing there is nothing to modify, so Accept stays disabled.
            Accept.Enabled = False

        End If

        ' Lets the form see Escape in MainForm_KeyDown before the focused control does.
        Me.KeyPreview = True

    End Sub

    Private Sub NetLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NetLst.SelectedIndexChanged

        If Not IsInit AndAlso GenStrings.IsValid(NetLst.Text) Then

            Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction()

                ' A network choice replaces any earlier drawing selection.
                OidLst.Clear()

                Dim CurNet As Network = NetDic.Item(NetLst.Text).GetObject(OpenMode.ForRead)

                OidLst.AddRange(ToArray(CurNet.GetPipeIds))

                OidLst.AddRange(ToArray(CurNet.GetStructureIds))

                NetDes.Text = CurNet.Description

                NetDes.Text &= IIf(NetDes.Text.Length > 0, " ", "")

                ' Example: description "Storm" with 12 objects gives "Storm (12) Objects"; an
                ' empty description gives "(12) Objects".
                NetDes.Text &= "(" & OidLst.Count & ") Objects"

            End Using

            EvaluateList()

        End If

    End Sub

    Private Sub NetPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NetPik.Click

        ActEdt.FormHide(Me, False)

        Dim SelFil As SelectionFilter

        ' DXF code 0 filters by entity type, which admits pipes, structures and their profile-view
        ' parts.
        Dim FilLst As New List(Of TypedValue) From {New TypedValue(0, "AECC_PIPE,AECC_STRUCTURE,AECC_GRAPH_PROFILE_NETWORK_PART")}

        SelFil = New SelectionFilter(FilLst.ToArray())

        Dim PsrRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)

        If PsrRes.Status = PromptStatus.OK Then

            NetLst.SelectedIndex = -1

            ' A new list replaces the old one, so the new selection is not merged with a previous
            ' one.
            OidLst = New List(Of ObjectId)

            Dim NetTxtLst As New List(Of String)

            Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                For Each CurOid As ObjectId In PsrRes.Value.GetObjectIds

                    Dim CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CurOid.GetObject(OpenMode.ForWrite)

                    If TypeOf CurEnt Is ProfileViewPart Then

                        Dim CurPrt As ProfileViewPart = CurEnt

                        ' Resolving to the model part lets a pick in a profile view stand for the
                        ' same pipe or structure. A pipe picked both in plan and in a profile view
                        ' is added twice, and Accept_Click then finds it already re-pointed on the
                        ' second pass.
                        CurEnt = CurPrt.ModelPartId.GetObject(OpenMode.ForWrite)

                    End If

                    If TypeOf CurEnt Is Pipe Then

                        Dim CurPip As Pipe = CurEnt

                        OidLst.Add(CurPip.ObjectId)

                        ' Network names are kept once each, to tell whether the whole selection
                        ' comes from one network.
                        If Not NetTxtLst.Contains(CurPip.NetworkName) Then

                            NetTxtLst.Add(CurPip.NetworkName)

                        End If

                    ElseIf TypeOf CurEnt Is [Structure] Then

                        Dim CurStr As [Structure] = CurEnt

                        OidLst.Add(CurStr.ObjectId)

                        If Not NetTxtLst.Contains(CurStr.NetworkName) Then

                            NetTxtLst.Add(CurStr.NetworkName)

                        End If

                    End If

                Next

            End Using

            ' Example: two pipes from one network and a structure from another give two names, so
            ' NetLst stays unselected while NetDes still reports (3) Objects.
            If NetTxtLst.Count = 1 Then

                ' The guard keeps the selected-index handler from reloading OidLst with the full
                ' network.
                IsInit = True

                NetLst.Text = NetTxtLst(0)

                IsInit = False

            End If

            NetDes.Text = "(" & OidLst.Count & ") Objects"

            EvaluateList()

        End If

        ActEdt.FormShow(Me, False)

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ' ObjKey is passed as the help key.
        ActEdt.ShowHelp(ObjKey)

    End Sub

    Private Sub SurLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurLst.SelectedIndexChanged

        If SurLst.SelectedIndex < 0 Then Return

        Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction()

            Dim CurSur As Autodesk.Civil.DatabaseServices.Surface = SurDic.Item(SurLst.Text).GetObject(OpenMode.ForRead)

            SurDes.Text = CurSur.Description

        End Using

    End Sub

    Private Sub SurPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurPik.Click

        ActEdt.FormHide(Me, False)

        Dim PneOpt As New PromptEntityOptions(vbLf & "DS> Select Surface:")

        PneOpt.SetRejectMessage(vbLf & "DS> Selection Error !")

        ' Only these two exact surface classes can be picked.
        PneOpt.AddAllowedClass(GetType(TinSurface), True)
        PneOpt.AddAllowedClass(GetType(GridSurface), True)

        Dim PneRes As PromptEntityResult = ActEdt.GetEntity(PneOpt)

        If PneRes.Status = PromptStatus.OK Then

            ' Cleared first, as in AliPik_Click, so an unmatched pick leaves no stale selection.
            SurLst.SelectedIndex = -1

            For Each CurKvp As KeyValuePair(Of String, ObjectId) In SurDic

                If PneRes.ObjectId = CurKvp.Value Then

                    SurLst.Text = CurKvp.Key

                    Exit For

                End If

            Next

        End If

        ActEdt.FormShow(Me, False)

    End Sub

    ''' <summary>
    ''' Presets the alignment and surface lists from the references the chosen objects already hold,
    ''' or clears both lists when no objects are chosen.
    ''' </summary>
    Sub EvaluateList()

        If OidLst.Count > 0 Then

            Dim AliTxtLst As New List(Of String), SurTxtLst As New List(Of String)

            Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                For Each CurOid As ObjectId In OidLst

                    Dim CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CurOid.GetObject(OpenMode.ForWrite)

                    Dim CurAliTxt As String = "", CurSurTxt As String = ""

                    ' OidLst holds only model pipes and structures by now, so no profile-view part
                    ' needs resolving here.
                    If TypeOf CurEnt Is Pipe Then

                        Dim CurPip As Pipe = CurEnt

                        CurAliTxt = CurPip.RefAlignmentName

                        CurSurTxt = CurPip.RefSurfaceName

                    ElseIf TypeOf CurEnt Is [Structure] Then

                        Dim CurStr As [Structure] = CurEnt

                        CurAliTxt = CurStr.RefAlignmentName

                        CurSurTxt = CurStr.RefSurfaceName

                    End If

                    GenStrings.CheckAdd(AliTxtLst, CurAliTxt)

                    GenStrings.CheckAdd(SurTxtLst, CurSurTxt)

                Next

            End Using

            ' A name is preselected only when the collected list ends with a single entry;
            ' otherwise the user's current choice is left alone.
            If AliTxtLst.Count = 1 Then

                AliLst.Text = AliTxtLst(0)

            End If

            If SurTxtLst.Count = 1 Then

                SurLst.Text = SurTxtLst(0)

            End If

        Else

            ' With no objects, both choices and descriptions are reset, so a stale selection
            ' cannot be applied.
            AliLst.SelectedIndex = -1

            AliDes.Text = ""

            SurLst.SelectedIndex = -1

            SurDes.Text = ""

        End If

    End Sub

End Class
