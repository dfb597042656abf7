' Stand-in for the host's own -INSERT command (the command line form, no dialog), as the stand-in's command line runs it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    Partial Public Class Editor

        ''' <summary>
        ''' -INSERT at the Command: prompt: a block name, or a drawing file whose model space becomes the block named after the file
        ''' (a block of that name already there is used); then the insertion point, X and Y scale (Enter: 1, then the X scale) and
        ''' the rotation in degrees (Enter: 0). The block reference goes into the current space.
        ''' </summary>
        Friend Sub InsertCommand()
            Dim Nam As PromptResult = GetString(New PromptStringOptions("Enter block name or [?]:") With {.AllowSpaces = True})
            If Nam.Status <> PromptStatus.OK OrElse Nam.StringResult.Trim() = "" Then Return
            Dim Db As Database = Document.Database
            Dim Fil As String = Nam.StringResult.Trim().Trim(""""c).Replace("\"c, IO.Path.DirectorySeparatorChar)
            Dim Blk As String = IO.Path.GetFileNameWithoutExtension(Fil)
            If Not IO.File.Exists(Fil) AndAlso IO.File.Exists(Fil & ".dwg") Then Fil &= ".dwg"
            Dim BtrId As ObjectId = ObjectId.Null
            Using Tr As Transaction = Db.TransactionManager.StartTransaction()
                Dim Bt As BlockTable = CType(Tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
                If Bt.Has(Blk) Then
                    BtrId = Bt(Blk)
                ElseIf IO.File.Exists(Fil) Then
                    Using Src As New Database(False, True)
                        Src.ReadDwgFile(Fil, IO.FileShare.Read, True, "")
                        BtrId = Db.Insert(Blk, Src, True)
                    End Using
                End If
                Tr.Commit()
            End Using
            If BtrId.IsNull Then
                WriteMessage("Block """ & Blk & """ not found." & vbLf)
                Return
            End If
            Dim Pnt As PromptPointResult = GetPoint(New PromptPointOptions("Specify insertion point or [Basepoint/Scale/X/Y/Z/Rotate]:"))
            If Pnt.Status <> PromptStatus.OK Then Return
            Dim Xsc As PromptDoubleResult = GetDouble(New PromptDoubleOptions("Enter X scale factor, specify opposite corner, or [Corner/XYZ]") With {.DefaultValue = 1, .AllowNone = True})
            If Xsc.Status <> PromptStatus.OK AndAlso Xsc.Status <> PromptStatus.None Then Return
            Dim X As Double = If(Xsc.Status = PromptStatus.OK, Xsc.Value, 1)
            Dim Ysc As PromptDoubleResult = GetDouble(New PromptDoubleOptions("Enter Y scale factor <use X scale factor>:") With {.AllowNone = True})
            If Ysc.Status <> PromptStatus.OK AndAlso Ysc.Status <> PromptStatus.None Then Return
            Dim Rot As PromptDoubleResult = GetDouble(New PromptDoubleOptions("Specify rotation angle") With {.DefaultValue = 0, .AllowNone = True})
            If Rot.Status <> PromptStatus.OK AndAlso Rot.Status <> PromptStatus.None Then Return
            Using Tr As Transaction = Db.TransactionManager.StartTransaction()
                Dim Spc As BlockTableRecord = CType(Tr.GetObject(Db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim Ref As New BlockReference(Pnt.Value, BtrId) With {
                    .ScaleFactors = New Scale3d(X, If(Ysc.Status = PromptStatus.OK, Ysc.Value, X), X),
                    .Rotation = If(Rot.Status = PromptStatus.OK, Rot.Value, 0) * Math.PI / 180}
                Spc.AppendEntity(Ref)
                Tr.AddNewlyCreatedDBObject(Ref, True)
                Tr.Commit()
            End Using
        End Sub

    End Class

End Namespace
