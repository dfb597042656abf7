Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' A coordinate typed in any system becomes a point in the drawing's system.
''' </summary>
Public Class PrjCoordEntry

    Private ObjKey As String = "PrjCrdEnt"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' Z comes from CrdZ, which Load sets to "0", so a planar entry keeps a zero elevation.
        Dim SrcPnt As New Point3d(GenStrings.ToDouble(CrdX.Text), GenStrings.ToDouble(CrdY.Text), GenStrings.ToDouble(CrdZ.Text))
        Dim DwgSys As String = Project.DwgCodeGet
        ' Without a drawing system the coordinate is taken as it is
        Dim NewPnt As Point3d = IIf(GenStrings.IsValid(DwgSys) And GenStrings.IsValid(SysNam.Text), Project.TransformPoint(SysNam.Text, DwgSys, SrcPnt), SrcPnt)
        ' The result is shown before the point is written, so the user sees where it lands.
        DwgPnt.Text = NewPnt.ToString
        ' The lock wraps the transaction so that this form event can write to the active drawing.
        Using DocLck = ActDoc.LockDocument
            Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ModRec As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
                ' The wrapper is disposed after the transaction has taken the new point.
                Using AcPnt As New DBPoint(NewPnt)
                    AcPnt.SetDatabaseDefaults()
                    ModRec.AppendEntity(AcPnt) : AcTrans.AddNewlyCreatedDBObject(AcPnt, True)
                End Using
                ' If the transaction ends without this commit, the new point is discarded.
                AcTrans.Commit()
            End Using
        End Using

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' The source system starts as AppAltSys, and Z starts at zero.
        SysNam.Text = AppAltSys
        CrdZ.Text = "0"

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click

        ' The picker is seeded with the current name, and an invalid result leaves that name
        ' unchanged.
        Dim CrdSys As String = Project.SelectSystem(SysNam.Text)
        If GenStrings.IsValid(CrdSys) Then SysNam.Text = CrdSys

    End Sub

End Class
