' Places the contents of a RichTextBox in the drawing as MText, from a picked upper-left corner
' and a second point that sets rotation and width. The owning form is hidden and disabled while
' picking, and ORTHOMODE is forced on for the second pick. Nested Finally blocks restore both
' however the prompts end.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module SupExtRichTextBox
#Region "SendToMtext"
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SendToMtext(ByVal RtfBox As System.Windows.Forms.RichTextBox)

        Dim CtlFrm As System.Windows.Forms.Form = Nothing
        ' Only a box with a parent looks up its form, and the same check in the outer Finally
        ' decides whether the form is shown again.
        If Not RtfBox.Parent Is Nothing Then
            CtlFrm = RtfBox.FindForm
            CtlFrm.Hide()
            CtlFrm.Enabled = False
        End If
        Try

        Dim StrPtr As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick Upper Left Corner:")
        Dim StrRes As PromptPointResult = ActEdt.GetPoint(StrPtr)
        If StrRes.Status = PromptStatus.OK Then

            Dim OthMod As Integer = Core.Application.GetSystemVariable("ORTHOMODE")
            ' With ortho on, the second point lies straight along an axis from the first, so the
            ' rotation comes out in quarter turns.
            Core.Application.SetSystemVariable("ORTHOMODE", 1)
            Try
            Dim EndPtr As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Second Point to determine Rotation & Width:")
            EndPtr.UseBasePoint = True
            EndPtr.BasePoint = StrRes.Value
            Dim EndRes As PromptPointResult = ActEdt.GetPoint(EndPtr)
            If EndRes.Status = PromptStatus.OK Then

                Dim TxtDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                Using TxtTrn As Transaction = TxtDbs.TransactionManager.StartTransaction
                    Dim BlkTbl As BlockTable = TxtDbs.BlockTableId.GetObject(OpenMode.ForWrite)
                    Dim BlkTrc As BlockTableRecord = TxtTrn.GetObject(TxtDbs.CurrentSpaceId, OpenMode.ForWrite)
                    Using MTxObj As New MText
                        MTxObj.SetDatabaseDefaults(TxtDbs)
                        MTxObj.Location = StrRes.Value
                        MTxObj.Attachment = AttachmentPoint.TopLeft
                        MTxObj.Rotation = AngleMath(StrRes.Value, EndRes.Value)
                        MTxObj.Width = DistanceTo(StrRes.Value, EndRes.Value, False)
                        MTxObj.SetContentsRtf(RtfBox.Rtf)
                        BlkTrc.AppendEntity(MTxObj)
                        TxtTrn.AddNewlyCreatedDBObject(MTxObj, True)
                        ' Width is reset after the text is added so it follows the laid-out
                        ' ActualWidth plus 5%. For example, an actual width of 40 becomes 42.
                        MTxObj.Width = MTxObj.ActualWidth * 1.05
                    End Using
                    TxtTrn.Commit()
                End Using

            End If

            Finally
            Core.Application.SetSystemVariable("ORTHOMODE", OthMod)
            End Try

        End If

        Finally
        If Not RtfBox.Parent Is Nothing Then
            CtlFrm.Enabled = True
            CtlFrm.Show()
        End If
        End Try

    End Sub
#End Region

End Module
