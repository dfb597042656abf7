Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Copies the points (DBPoints) of other drawings into this one, moved from each drawing's own
''' coordinate system into this drawing's system where both are assigned.
''' </summary>
Public Class PrjDwgHarvest

    ''' <summary>
    ''' Key passed to ShowHelp to pick this form's help topic.
    ''' </summary>
    Private ObjKey As String = "PrjDwgHar"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' The drawing's system is read once and used as the target for every listed file.
        Dim DwgSys As String = Project.DwgCodeGet
        ' Counts the points added from all files, for the closing message.
        Dim PntCnt As Integer = 0
        Using DocLck = ActDoc.LockDocument
            ' One transaction covers every file, so an exception from any file leaves it
            ' uncommitted and adds no points.
            Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ModRec As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
                ' FilAdd lets in only paths that existed when added and were not already listed.
                For Each DwgFil As String In FilLst.Items
                    ' The list and SrcSys are reset for each file so one file's points or system
                    ' never carry over to the next.
                    Dim PntLst As New List(Of Point3d)
                    Dim SrcSys As String = ""
                    ' A side database with no default contents and no open document, read in
                    ' memory and disposed after this file.
                    Using SrcDbs As New Database(False, True)
                        ' Opened for shared read with an empty password; a file that cannot be
                        ' read throws out of the whole loop.
                        SrcDbs.ReadDwgFile(DwgFil, IO.FileShare.Read, True, "")
                        Using SrcTrn As Transaction = SrcDbs.TransactionManager.StartTransaction
                            Try
                                ' Reading the geo data throws when the drawing has none; the catch
                                ' leaves SrcSys empty, so those points copy unmoved.
                                Dim GeoDat As GeoLocationData = SrcTrn.GetObject(SrcDbs.GeoDataObject, OpenMode.ForRead)
                                SrcSys = GeoDat.CoordinateSystem
                            Catch ex As Exception
                            End Try
                            Dim SrcMod As BlockTableRecord = SrcTrn.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(SrcDbs), OpenMode.ForRead)
                            ' Only model space is scanned, and TryCast gives Nothing for non-point
                            ' entities, which are skipped.
                            For Each EntOid As ObjectId In SrcMod
                                Dim SrcPnt = TryCast(SrcTrn.GetObject(EntOid, OpenMode.ForRead), DBPoint)
                                ' Only positions are kept, so they stay usable after the source
                                ' database is disposed.
                                If SrcPnt IsNot Nothing Then PntLst.Add(SrcPnt.Position)
                            Next
                            ' Ends the read-only transaction on the source before its database is
                            ' disposed.
                            SrcTrn.Commit()
                        End Using
                    End Using
                    ' Points move only when both drawings have a system
                    If GenStrings.IsValid(SrcSys) And GenStrings.IsValid(DwgSys) Then PntLst = Project.TransformPoints(SrcSys, DwgSys, PntLst)
                    ' Each point, moved or not, becomes a new point with this drawing's defaults.
                    For Each NewPnt In PntLst
                        Using AcPnt As New DBPoint(NewPnt)
                            AcPnt.SetDatabaseDefaults()
                            ModRec.AppendEntity(AcPnt) : AcTrans.AddNewlyCreatedDBObject(AcPnt, True)
                        End Using
                        ' Counts every point added, including unmoved ones.
                        PntCnt += 1
                    Next
                Next
                ' A single commit writes the points of all files together.
                AcTrans.Commit()
            End Using
        End Using
        ' Reports the total to the command line, then the form closes.
        EchoString(ActEdt, "DS> Points Harvested: " & PntCnt.ToString, True)
        Me.Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub FilAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilAdd.Click

        ' Only an existing, not yet listed path is added; the box is cleared either way, so a
        ' rejected path is dropped without notice.
        If IO.File.Exists(FilNam.Text) And Not FilLst.Items.Contains(FilNam.Text) Then FilLst.Items.Add(FilNam.Text)
        FilNam.Text = ""

    End Sub

    Private Sub FilDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilDel.Click

        ' An index of -1 means nothing is selected, and nothing is removed.
        If FilLst.SelectedIndex > -1 Then FilLst.Items.RemoveAt(FilLst.SelectedIndex)

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

End Class
