' Exports the points of user-selected drawing entities to a text or binary file. The selection is
' taken first, and then the file name. Points are gathered from every selected entity inside one
' transaction and then passed through PurgeDups and PurgeZero. The file's extension then picks one
' of three writers: a binary layout with a header, comma-separated lines or space-separated lines.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Text
Imports System.Windows.Forms
Imports System.Globalization

Partial Public Module SurCmdUtils

    Public Sub ExportPts()

        Dim oEdt As Editor = ActEdt()
        SetCommandHelp(oEdt, "")
        EchoString(oEdt, "DS> Select Surface Objects ...", True)
        Dim oPsr As PromptSelectionResult = oEdt.GetSelection

        If oPsr.Status <> PromptStatus.OK Then Exit Sub

        Using oFileDialog As New SaveFileDialog
            oFileDialog.Filter = "All Supported Formats|*.csv;*.txt;*.mpb" &
                                 "|Comma Separated X,Y,Z File (*.csv)|*.csv" &
                                 "|Mass Points Binary (*.mpb)|*.mpb" &
                                 "|Space Separated X Y Z File (*.txt)|*.txt"
            oFileDialog.Title = "Specify Output File"
            ' The dialog suggests the drawing's full path, with its extension replaced by .csv.
            oFileDialog.FileName = Path.ChangeExtension(DwgFull(ActEdt), ".csv")
            If oFileDialog.ShowDialog <> DialogResult.OK Then Exit Sub
            Dim sFileName As String = oFileDialog.FileName
            Dim oPts As New List(Of Point3d)

            Using oTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each oId As ObjectId In oPsr.Value.GetObjectIds
                    Dim oEnt As Entity = CType(oId.GetObject(OpenMode.ForRead), Entity)
                    ' Points from all entities go into one list, so duplicates across different
                    ' entities can be purged together afterwards.
                    oPts.AddRange(Points(oEnt, -1))
                Next
                oTrans.Commit()
            End Using

            PurgeDups(oPts, False)
            PurgeZero(oPts)

            With oPts

                ' The extension is upper-cased before comparing, so ".Mpb" and ".mpb" both match.
                ' An extension matching none of the three branches writes no file, but the count
                ' is still echoed.
                If Path.GetExtension(sFileName.ToUpper) = ".MPB" Then

                    Dim nCode As Integer = CInt(Project.DwgCodeGet)
                    Dim nPts As Integer = oPts.Count
                    Dim exts As Extents3d = Extents(oPts)


                    ' The layout is 5 tag bytes, an Int32 code, an Int32 count, six doubles for
                    ' the min and max extents, then three doubles per point. This gives a 61-byte
                    ' header plus 24 bytes per point, so 10 points make 301 bytes.
                    Using oWriter As New BinaryWriter(File.Open(sFileName, FileMode.Create), Encoding.ASCII)

                        ' Writing a byte array emits the raw tag with no length prefix, unlike
                        ' writing a String.
                        oWriter.Write(Encoding.ASCII.GetBytes("MPB01"))
                        oWriter.Write(nCode)
                        oWriter.Write(nPts)
                        'MIN
                        oWriter.Write(exts.MinPoint.X)
                        oWriter.Write(exts.MinPoint.Y)
                        oWriter.Write(exts.MinPoint.Z)
                        'MAX
                        oWriter.Write(exts.MaxPoint.X)
                        oWriter.Write(exts.MaxPoint.Y)
                        oWriter.Write(exts.MaxPoint.Z)

                        For Each oPt As Point3d In oPts
                            oWriter.Write(oPt.X)
                            oWriter.Write(oPt.Y)
                            oWriter.Write(oPt.Z)
                        Next
                        oWriter.Close()

                    End Using

                ElseIf Path.GetExtension(sFileName.ToUpper) = ".CSV" Then

                    Using oWriter As New StreamWriter(sFileName, False, Encoding.ASCII)

                        For Each oPt As Point3d In oPts
                            ' The invariant culture keeps the decimal separator a period, so a
                            ' comma never appears inside a coordinate.
                            oWriter.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0},{1},{2}", oPt.X, oPt.Y, oPt.Z))
                        Next
                        oWriter.Close()

                    End Using

                ElseIf Path.GetExtension(sFileName.ToUpper) = ".TXT" Then

                    Using oWriter As New StreamWriter(sFileName, False, Encoding.ASCII)

                        For Each oPt As Point3d In oPts
                            ' These numbers use the current culture's formatting, unlike the CSV
                            ' branch.
                            oWriter.WriteLine("{0} {1} {2}", oPt.X, oPt.Y, oPt.Z)
                        Next
                        oWriter.Close()

                    End Using

                End If

                ' The reported count is taken after purging, so it matches the number of points
                ' written.
                EchoString(oEdt, "DS> Total of (" & oPts.Count.ToString & ") Points Extracted", True)

            End With

        End Using

    End Sub

End Module
