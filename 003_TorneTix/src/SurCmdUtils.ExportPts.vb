' Gathers points from entities the user selects and writes them to a file whose format follows the
' extension chosen in a save dialog. The selection comes first and the dialog second, and
' cancelling either one ends the command without writing anything. Points are collected inside one
' transaction, passed through PurgeDups and PurgeZero, and then written as binary, comma-separated
' or space-separated text.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Module SurCmdUtils
#Region "Export Points"
    Public Sub ExportPts()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Select Surface Objects ...", True)
        ' Any status other than OK, such as a cancelled or empty selection, exits before the
        ' dialog opens.
        Dim PrSsetRes = SupExtEditor.ActEdt().GetSelection()
        If PrSsetRes.Status <> PromptStatus.OK Then Exit Sub
        Using ImpFileDlg = New System.Windows.Forms.SaveFileDialog
            With ImpFileDlg
                .Filter = "All Supported Formats|*.csv;*.txt;*.mpb|Comma Separated X,Y,Z File (*.csv)|*.csv|Mass Points Binary (*.mpb)|*.mpb|Space Separated X Y Z File (*.txt)|*.txt"
                .Title = "Specify Output File"
                ' The suggested name is the drawing's full path with its extension changed to
                ' .csv.
                .FileName = IO.Path.ChangeExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt()), ".csv")
            End With
            'Display the dialog to collect file name
            If ImpFileDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim FilePath = ImpFileDlg.FileName
                Dim FilePts = New List(Of Point3d)
                Using ActTrans = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                    For Each PrSsetObjId In PrSsetRes.Value.GetObjectIds
                        ' GetObject opens the object through the transaction started above, and
                        ' DirectCast throws if the selected object is not an Entity.
                        Dim PrSentity = DirectCast(PrSsetObjId.GetObject(OpenMode.ForRead), Entity)
                        ' Points from each entity are appended in selection order, so the file
                        ' order follows the selection order.
                        Call FilePts.AddRange(SupExtEntity.Points(PrSentity, -1.0))
                    Next
                    Call ActTrans.Commit()
                End Using
                Call SupExtPoint3d.PurgeDups(FilePts, False)
                Call SupExtPoint3d.PurgeZero(FilePts)
                ' The extension is uppercased before it is compared, so ".mpb" and ".MPB" both
                ' match. Any other extension writes no file, but the count is still echoed.
                If IO.Path.GetExtension(FilePath.ToUpper) = ".MPB" Then
                    Dim DwgCode = CInt(Project.DwgCodeGet())
                    Dim TotalPts = FilePts.Count
                    Dim PtsExtent = SupExtPoint3d.Extents(FilePts)
                    ' The layout is the five ASCII header bytes with no length prefix, an Int32
                    ' code, an Int32 count, six doubles for the extents, and then three doubles
                    ' per point. For 10 points that is 5+4+4+48+240=301 bytes. FileMode.Create
                    ' overwrites an existing file.
                    Using PtBinWriter = New IO.BinaryWriter(IO.File.Open(FilePath, IO.FileMode.Create), Text.Encoding.ASCII)
                        PtBinWriter.Write(Text.Encoding.ASCII.GetBytes("MPB01")) 'Write the header
                        PtBinWriter.Write(DwgCode) 'Write DWG Code
                        PtBinWriter.Write(TotalPts) 'Write Total Points
                        PtBinWriter.Write(PtsExtent.MinPoint.X) 'Write Extent Min X
                        PtBinWriter.Write(PtsExtent.MinPoint.Y) 'Write Extent Min Y
                        PtBinWriter.Write(PtsExtent.MinPoint.Z) 'Write Extent Min Z
                        PtBinWriter.Write(PtsExtent.MaxPoint.X) 'Write Extent Max X
                        PtBinWriter.Write(PtsExtent.MaxPoint.Y) 'Write Extent Max Y
                        PtBinWriter.Write(PtsExtent.MaxPoint.Z) 'Write Extent Max Z
                        For Each TmpPt In FilePts
                            PtBinWriter.Write(TmpPt.X)
                            PtBinWriter.Write(TmpPt.Y)
                            PtBinWriter.Write(TmpPt.Z)
                        Next
                        PtBinWriter.Close()
                    End Using
                ElseIf IO.Path.GetExtension(FilePath.ToUpper) = ".CSV" Then
                    Using PtStreamWriter = New IO.StreamWriter(FilePath, False, Text.Encoding.ASCII)
                        For Each TmpPt In FilePts
                            ' InvariantCulture forces '.' as the decimal separator, so commas only
                            ' ever separate fields.
                            PtStreamWriter.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", TmpPt.X, TmpPt.Y, TmpPt.Z))
                        Next
                        PtStreamWriter.Close()
                    End Using
                ElseIf IO.Path.GetExtension(FilePath.ToUpper) = ".TXT" Then
                    Using PtStreamWriter = New IO.StreamWriter(FilePath, False, Text.Encoding.ASCII)
                        For Each TmpPt In FilePts
                            ' Unlike the CSV branch, this uses the current culture's number
                            ' formatting.
                            PtStreamWriter.WriteLine("{0} {1} {2}", TmpPt.X, TmpPt.Y, TmpPt.Z)
                        Next
                        PtStreamWriter.Close()
                    End Using
                End If
                ' The count reported is the number left after purging, which is the number written
                ' for the three supported formats.
                Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Total of (" & FilePts.Count.ToString & ") Points Extracted", True)
            End If
        End Using
    End Sub
#End Region

End Module
