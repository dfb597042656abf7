Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Moves selected objects from one coordinate system to another (ProjectX does the work).
''' </summary>
Public Class PrjObjectTran

    ''' <summary>
    ''' The key passed to ShowHelp for this dialog's help topic.
    ''' </summary>
    Private ObjKey As String = "PrjObjTrn"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' Both names must give a valid SystemDetails result before anything is selected; otherwise
        ' the user is warned and the dialog stays open.
        If Not (Project.SystemDetails(SrcNam.Text).ValRes And Project.SystemDetails(TarNam.Text).ValRes) Then
            MsgBox("Both systems must be valid.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        ' The form is hidden so the user can pick objects in the drawing. It is closed afterwards
        ' whether or not the selection succeeded.
        Me.Hide()
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection()
        If SelRes.Status = PromptStatus.OK Then
            ' The document is locked and one transaction spans the whole transform, so every
            ' changed object is committed together.
            Using DocLck = ActDoc.LockDocument
                Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                    Using PrjObj As New ProjectX(SrcNam.Text, TarNam.Text)
                        ' The count echoed is that of the list ProjectX returns, not the number of
                        ' objects selected.
                        Dim DonLst As List(Of ObjectId) = PrjObj.TransformObjects(New List(Of ObjectId)(SelRes.Value.GetObjectIds))
                        EchoString(ActEdt, "DS> Objects Transformed: " & DonLst.Count.ToString, True)
                    End Using
                    ' Commit comes after ProjectX is disposed. An exception before this line
                    ' disposes the transaction uncommitted, and AutoCAD rolls the changes back.
                    AcTrans.Commit()
                End Using
            End Using
        End If
        Me.Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        SrcNam.Text = AppAltSys
        TarNam.Text = Project.DwgCodeGet

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click

        Dim CrdSys As String = Project.SelectSystem(SrcNam.Text)
        If GenStrings.IsValid(CrdSys) Then SrcNam.Text = CrdSys

    End Sub

    Private Sub TarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarSel.Click

        Dim CrdSys As String = Project.SelectSystem(TarNam.Text)
        If GenStrings.IsValid(CrdSys) Then TarNam.Text = CrdSys

    End Sub

End Class
