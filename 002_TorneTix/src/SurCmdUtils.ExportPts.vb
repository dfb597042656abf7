' Exports the points of user-selected drawing entities to a file whose format follows the chosen
' extension. ExportPts takes a selection first, then an output path, then reads each entity in one
' transaction and gathers whatever Points returns into a single list. That list passes through
' PurgeDups and PurgeZero and is then written as comma-separated text, space-separated text or a
' binary MPB file, after which the point count is echoed.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO
Imports System.Text
Imports System.Reflection

Imports Map2026_Utils
Imports Map2026_DA
Imports Map2026_FL
Imports Map2026_DbMgd

Partial Public Module SurCmdUtils

  '---------------------------------------------------------------------------
  Public Sub ExportPts()

    SetCommandHelp(ActEdt(), "")

    EchoString(ActEdt(), "DS> Select Surface Objects ...", True)

    Dim pickRes As PromptSelectionResult = ActEdt.GetSelection()
    If (pickRes.Status <> PromptStatus.OK) Then Exit Sub

    Using sfd As New SaveFileDialog

      sfd.Filter = _
        "All Supported Formats|*.csv;*.txt;*.mpb" & _
        "|Comma Separated X,Y,Z File (*.csv)|*.csv" & _
        "|Mass Points Binary (*.mpb)|*.mpb" & _
        "|Space Separated X Y Z File (*.txt)|*.txt"

      sfd.Title = "Specify Output File"
      ' Suggests the drawing's own path with a .csv extension as the default output name.
      sfd.FileName = Path.ChangeExtension(DwgFull(ActEdt()), ".csv")

      If (sfd.ShowDialog() <> System.Windows.Forms.DialogResult.OK) Then Exit Sub

      Dim outFil As String = sfd.FileName

      Dim pntLst As New List(Of Point3d)

      Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

        Dim aryObjIds() As ObjectId = pickRes.Value.GetObjectIds

        ' Points from every selected entity go into one list, so the file holds a single combined
        ' set rather than one set per entity.
        For Each objId As ObjectId In aryObjIds
          Dim ent As Entity = objId.GetObject(OpenMode.ForRead)
          pntLst.AddRange(Points(ent, -1.0))
        Next

        tr.Commit()

      End Using

      PurgeDups(pntLst, False)
      PurgeZero(pntLst)

      '-------------------------------------------------------------------------
    If (Path.GetExtension(outFil.ToUpper) = ".MPB") Then
      ' Binary layout is 5 ASCII bytes, an Int32 code, an Int32 count, six doubles for min and max
      ' extents, then three doubles per point, so 1000 points give 61 + 24000 = 24061 bytes.
      Dim DwgCode As Integer = CInt(DwgCodeGet())
      Dim PntCnt As Integer = pntLst.Count
      Dim ext3d As Extents3d = Extents(pntLst)

      Using bw As New BinaryWriter(File.Open(outFil, FileMode.Create), Encoding.ASCII)
      ' Writing a byte array adds no length prefix, so readers must take exactly five header
      ' bytes.
      bw.Write(Encoding.ASCII.GetBytes("MPB01")) 'MPB01 Specify MassPoint Version #1
      bw.Write(DwgCode)
      bw.Write(PntCnt)

      bw.Write(ext3d.MinPoint.X)
      bw.Write(ext3d.MinPoint.Y)
      bw.Write(ext3d.MinPoint.Z)

      bw.Write(ext3d.MaxPoint.X)
      bw.Write(ext3d.MaxPoint.Y)
      bw.Write(ext3d.MaxPoint.Z)

      For Each pnt As Point3d In pntLst
        bw.Write(pnt.X)
        bw.Write(pnt.Y)
        bw.Write(pnt.Z)
      Next

      bw.Close()
      End Using 'bw

    ElseIf (Path.GetExtension(outFil.ToUpper) = ".CSV") Then

      Using sw As New StreamWriter(outFil, False, Encoding.ASCII)
        For Each pnt As Point3d In pntLst
          ' Invariant culture keeps the decimal point as '.', so commas only ever separate fields.
          sw.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", pnt.X, pnt.Y, pnt.Z))
        Next

      sw.Close()
      End Using 'sw

    ElseIf (Path.GetExtension(outFil.ToUpper) = ".TXT") Then

      Using sw As New StreamWriter(outFil, False, Encoding.ASCII)
        For Each pnt As Point3d In pntLst
          sw.WriteLine("{0} {1} {2}", pnt.X, pnt.Y, pnt.Z)
        Next
      sw.Close()
      End Using 'sw
    End If

      ' The count reported is taken after purging.
      EchoString(ActEdt(), "DS> Total of (" & pntLst.Count.ToString & ") Points Extracted", True)

    End Using 'sfd

  End Sub

End Module
