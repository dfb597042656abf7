' Exports chosen parcels to a polygon shapefile, with the attribute fields set up by the user in a
' grid. When the form is shown it reads every parcel inside a transaction and caches each
' ParcelInfo in DatDic by name. It also fills FldGrd with nine standard fields plus fields
' inferred from extended data, and widens each field to fit the longest value. Accept creates the
' file, adds the checked rows as fields, then writes one outline and one record per selected
' parcel. Polylines are disposed once written; any left are disposed on closing. The toolbar hands
' the field grid to other outputs.
Imports System.IO
Imports System.Collections.Generic
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenForms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports TorneTix.ShapeSupport

Public Class ParShapeWrite

  'Form variables...
  Private ObjKey As String = "ParShpWrt"
  ''' <summary>
  ''' Grown by each parcel's geometric extents while the form is shown.
  ''' </summary>
  Private OvrExt As New Extents3d
  ''' <summary>
  ''' Keyed by the same parcel names shown in ParLst, so Accept can look up each selected item
  ''' directly; filled once in Shown and holds the polylines until they are disposed.
  ''' </summary>
  Private DatDic As New Dictionary(Of String, TorneTix.Parcels.ParcelInfo)
#Region " AutoCAD Support Routines "

  '==================================================================================================
  Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
    ' The output path is checked before the selection; either failure only shows a message and
    ' leaves the form open.
    If OutFil.Text.Trim.Length > 0 Then
      If ParLst.SelectedItems.Count > 0 Then
        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
          Using Shp As New ShapeFile
            ' Maps the upper-cased internal header (column FldHdr, e.g. PARNAM) to the output
            ' field name the user may edit; the case-insensitive comparer lets the lookups below
            ' use "ParNam" against the key "PARNAM".
            Dim DbfHdr As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            'Open Shape File in Create Mode...
            Shp.Create(OutFil.Text, ShapeType.Polygon)

            'Add Fields to Shape File...
            For Rw As Integer = 0 To FldGrd.RowCount - 1
              ' Only rows whose include box is checked become fields, so unchecked headers are
              ' absent from DbfHdr and their values are skipped below.
              If FldGrd.Item("FldInc", Rw).Value = True Then
                Dim FldHdr As String = FldGrd.Item("FldHdr", Rw).Value.ToString
                Dim FldNam As String = FldGrd.Item("FldNam", Rw).Value.ToString
                ' The shapefile takes just the first letter of the type name: Character gives C,
                ' Floating F, Logical L and Numeric N.
                Dim FldTyp As String = FldGrd.Item("FldTyp", Rw).Value.ToString.Substring(0, 1) 'Single character type !!!
                Dim FldLen As Integer = CInt(FldGrd.Item("FldLen", Rw).Value)
                Dim FldDec As Integer = CInt(FldGrd.Item("FldDec", Rw).Value)
                ' Fields are added in grid row order, so the record columns follow the grid.
                Shp.AddField(FldNam, FldTyp, FldLen, FldDec)
                DbfHdr.Add(FldHdr.ToUpper, FldNam)
              End If
            Next

            'Save data to Shape File...
            ProgressInit(ActEdt, "Processing:", ParLst.SelectedItems.Count)
            For Each ParNam As String In ParLst.SelectedItems
              Dim DatInf As TorneTix.Parcels.ParcelInfo = DatDic.Item(ParNam)

              ' Arc segments are turned into points, and the single point list is wrapped as one
              ' ring, so each parcel becomes a one-part polygon.
              Dim PlnCrf As List(Of Point3d) = SupExtCurve.DeCurved(DatInf.PlnObj)
              Dim PlnPts As List(Of List(Of Point3d)) = New List(Of List(Of Point3d))(New List(Of Point3d)() {PlnCrf})
              ' Geometry is written before its record for every parcel, keeping shapes and records
              ' paired in the same order.
              Shp.WritePoints(PlnPts)

              Dim DbfDat As New Dictionary(Of String, String)
              ' Values are keyed by output field name, not by internal header, so a renamed field
              ' still receives its data.
              If DbfHdr.ContainsKey("ParNam") Then DbfDat.Add(DbfHdr.Item("ParNam"), DatInf.ParNam)
              If DbfHdr.ContainsKey("DesVal") Then DbfDat.Add(DbfHdr.Item("DesVal"), DatInf.DesVal)
              If DbfHdr.ContainsKey("AreVal") Then DbfDat.Add(DbfHdr.Item("AreVal"), DatInf.AreVal.ToString)
              If DbfHdr.ContainsKey("SitNam") Then DbfDat.Add(DbfHdr.Item("SitNam"), DatInf.SitNam)
              If DbfHdr.ContainsKey("PerVal") Then DbfDat.Add(DbfHdr.Item("PerVal"), DatInf.PerVal.ToString)
              If DbfHdr.ContainsKey("ClkWis") Then DbfDat.Add(DbfHdr.Item("ClkWis"), DatInf.ClkWis.ToString)
              ' The center is written in the same ToStringXYZ("") text form that set its field
              ' width when the form was shown.
              If DbfHdr.ContainsKey("CenPnt") Then DbfDat.Add(DbfHdr.Item("CenPnt"), DatInf.CenPnt.ToStringXYZ(""))
              If DbfHdr.ContainsKey("ObjOid") Then DbfDat.Add(DbfHdr.Item("ObjOid"), DatInf.ObjOid.AsString())
              If DbfHdr.ContainsKey("ObjCnt") Then DbfDat.Add(DbfHdr.Item("ObjCnt"), DatInf.PlnObj.NumberOfVertices.ToString)
              If DatInf.ExtDat.Count > 0 Then
                For Each KVP As KeyValuePair(Of String, String) In DatInf.ExtDat
                  ' Extended keys are upper-cased to match how their headers were stored in
                  ' DbfHdr.
                  If DbfHdr.ContainsKey(KVP.Key.ToUpper) Then
                    DbfDat.Add(DbfHdr.Item(KVP.Key.ToUpper), KVP.Value)
                  End If
                Next
              End If
              ' The record is written after all checked values are gathered; fields with no value
              ' for this parcel are simply missing from DbfDat.
              Shp.WriteData(DbfDat) 'SEND DATA

              'Clean up objects...
              DatInf.PlnObj.Dispose()
              ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
          End Using 'Shp...
          ' Committed only after the ShapeFile Using block ends, so the file is finished before
          ' the transaction closes.
          Tr.Commit()
        End Using
        ' The form closes only after a completed export.
        Me.Close()
      Else
        MsgBox("No Parcels Selected", MsgBoxStyle.Exclamation, Me.Text)
      End If
    Else
      MsgBox("No Output File Specified", MsgBoxStyle.Exclamation, Me.Text)
    End If
  End Sub

  '==================================================================================================
  Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  '==================================================================================================
  Private Sub FldGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FldGrd.CellEndEdit
    'forces field name to 10 character filter...
    Dim StrExt As String = FldGrd.Item("FldNam", e.RowIndex).Value.ToString
    ' Keeps field names within the 10-character dBASE limit whenever the user edits a name cell.
    If StrExt.Length > 10 Then
      FldGrd.Item("FldNam", e.RowIndex).Value = RightChars(StrExt, 10, "")
    End If
  End Sub

  '==================================================================================================
  Private Sub MainForm_FormClosing(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    'Clean up objects not already released...
    For Each DatInf As TorneTix.Parcels.ParcelInfo In DatDic.Values
      ' Parcels that were not selected, or all of them when Accept never ran, still hold live
      ' polylines here.
      If Not DatInf.PlnObj.IsDisposed Then DatInf.PlnObj.Dispose()
    Next
  End Sub

  '==================================================================================================
  Private Sub MainForm_Load(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    'Set Theme in Dark Mode...
    If DarkTheme(ActEdt) = True Then SetDark(Me, AppUseBlu)
    ' Under the debugger the title keeps no prefix and a test output path is preset below.
    If Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text

    If Debugger.IsAttached = True Then
      'Set default data for testing...
      OutFil.Text = "D:\TEMP\TEST.SHP"
    End If
  End Sub

  '==================================================================================================
  Private Sub MainForm_Shown(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
    'Load existing parcels...
    Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction()
      ' Parcel data is read inside this transaction because GetData reads drawing objects.
      Dim NamLst As List(Of String) = Parcels.List
      If NamLst.Count > 0 Then
        Dim Start As DateTime = Now
        Me.Cursor = Cursors.WaitCursor : DoEvents()
        EchoString(ActEdt, "DS> Evaluating Parcels ... ", False) : DoEvents()

        'Add standard parcel data fields...
        FldGrd.Rows.Add(True, "ParNam", "Parcel", "Character", 1, 0)
        FldGrd.Rows.Add(True, "DesVal", "Desc", "Character", 1, 0)
        FldGrd.Rows.Add(True, "AreVal", "Area", "Floating", 1, 0)
        FldGrd.Rows.Add(False, "SitNam", "Site", "Character", 1, 0)
        FldGrd.Rows.Add(False, "PerVal", "Perim", "Floating", 1, 0)
        FldGrd.Rows.Add(False, "ClkWis", "Clock", "Logical", 1, 0)
        FldGrd.Rows.Add(False, "CenPnt", "Center", "Character", 1, 0)
        FldGrd.Rows.Add(False, "ObjOid", "ObjectId", "Numeric", 1, 0)
        FldGrd.Rows.Add(False, "ObjCnt", "Segments", "Numeric", 1, 0)

        'Add extended parcel data fields (defaults)...
        Dim ExtOpt As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
        For Each ParNam As String In NamLst
          Dim DatInf As TorneTix.Parcels.ParcelInfo = TorneTix.Parcels.GetData(ParNam, True)

          'Adjust widths of character (or other) fields...
          FldGrd.Item(4, 0).Value = Math.Max(FldGrd.Item(4, 0).Value, DatInf.ParNam.Length)
          FldGrd.Item(4, 1).Value = Math.Max(FldGrd.Item(4, 1).Value, DatInf.DesVal.Length)
          FldGrd.Item(4, 2).Value = Math.Max(FldGrd.Item(4, 2).Value, DatInf.AreVal.ToString.Length)
          ' The decimal count keeps the largest DecLength found over all areas; perimeter does the
          ' same on row 4.
          FldGrd.Item(5, 2).Value = Math.Max(FldGrd.Item(5, 2).Value, DecLength(DatInf.AreVal.ToString))
          FldGrd.Item(4, 3).Value = Math.Max(FldGrd.Item(4, 3).Value, DatInf.SitNam.Length)
          FldGrd.Item(4, 4).Value = Math.Max(FldGrd.Item(4, 4).Value, DatInf.PerVal.ToString.Length)
          FldGrd.Item(5, 4).Value = Math.Max(FldGrd.Item(5, 4).Value, DecLength(DatInf.PerVal.ToString))
          FldGrd.Item(4, 6).Value = Math.Max(FldGrd.Item(4, 6).Value, DatInf.CenPnt.ToStringXYZ("").Length)
          FldGrd.Item(4, 7).Value = Math.Max(FldGrd.Item(4, 7).Value, DatInf.ObjOid.AsString().Length)
          FldGrd.Item(4, 8).Value = Math.Max(FldGrd.Item(4, 8).Value, DatInf.PlnObj.NumberOfVertices.ToString.Length)

          'Gather Extended data options...
          If DatInf.ExtDat.Count > 0 Then
            For Each KVP As KeyValuePair(Of String, String) In DatInf.ExtDat
              ' Values for each key are collected across all parcels; the first one starts the
              ' list through GenStrings.ToList with a comma separator, and later ones are appended
              ' whole.
              If ExtOpt.ContainsKey(KVP.Key.ToUpper) Then
                Dim StrLst As List(Of String) = ExtOpt.Item(KVP.Key.ToUpper)
                StrLst.Add(KVP.Value)
                ExtOpt.Item(KVP.Key.ToUpper) = StrLst
              Else
                ExtOpt.Add(KVP.Key, GenStrings.ToList(KVP.Value, ","))
              End If
            Next
          End If

          'Gather Drawing Area...
          OvrExt.AddExtents(DatInf.PlnObj.GeometricExtents)
          ' A parcel name listed twice would make Add throw.
          DatDic.Add(ParNam, DatInf) 'store pertinent parcel data...
        Next

        'Add extended data fields...
        If ExtOpt.Count > 0 Then
          ' FieldAnalyze derives type, length and decimals from the gathered values; these rows
          ' start unchecked, with the raw key as header and an upper-cased name without "|".
          Dim FldLst As List(Of DotNetSupp.GenDataTable.DataField) = DotNetSupp.GenDataTable.FieldAnalyze(ExtOpt)
          For Each DatFld As DotNetSupp.GenDataTable.DataField In FldLst
            FldGrd.Rows.Add(False, DatFld.FldNam, DatFld.FldNam.Replace("|", "").ToUpper, DotNetSupp.GenDataTable.FieldName(DatFld.FldTyp), DatFld.FldLen, DatFld.FldDec)
          Next
        End If

        'Load Parcel into the ListBox...
        ParLst.Items.AddRange(NamLst.ToArray)

        'Adjust field names down to 10 bytes...
        For Rw As Integer = 0 To FldGrd.RowCount - 1
          ' Generated names never go through CellEndEdit, so they are cut to 10 characters here as
          ' well.
          Dim StrExt As String = FldGrd.Item("FldNam", Rw).Value.ToString
          If StrExt.Length > 10 Then
            FldGrd.Item("FldNam", Rw).Value = RightChars(StrExt, 10, "")
          End If
        Next

        'Turn off the current cell...
        FldGrd.CurrentCell = Nothing

        'Select all parcels to keep ok button enabled...
        ParAll.PerformClick()
        ' Reports the elapsed load time, e.g. "DS> Evaluating Parcels ... 0.4210 Seconds".
        EchoString(ActEdt, "DS> Evaluating Parcels ... " & Now.Subtract(Start).TotalSeconds.ToString("0.0000 Seconds"), True) : DoEvents()
        Me.Cursor = Cursors.Default : DoEvents()
        ' Accept is enabled only when parcels exist; ShpSel can turn it off again for a bad file
        ' name.
        Accept.Enabled = True
      Else
        MsgBox("No Parcels Defined", MsgBoxStyle.Exclamation, Me.Text)
      End If
      Tr.Commit()
    End Using 'Tr...
  End Sub

  '==================================================================================================
  Private Sub ParAllNonClick(ByVal sender As Object, ByVal e As EventArgs) Handles ParAll.Click, ParNon.Click
    For Ix As Integer = 0 To ParLst.Items.Count - 1
      ' The same handler serves both buttons: ParAll selects every item and ParNon clears them.
      ParLst.SetSelected(Ix, sender Is ParAll)
    Next
  End Sub

  '==================================================================================================
  Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt, ObjKey)
  End Sub

  '==================================================================================================
  Private Sub ShpSel_Click(sender As Object, e As EventArgs) Handles ShpSel.Click
    Using DlgBox As New System.Windows.Forms.SaveFileDialog
      DlgBox.Filter = "ESRI Files (*.shp)|*.shp"
      DlgBox.Title = "Designate Shape File"
      If DlgBox.ShowDialog = DialogResult.OK Then
        Dim FilNam As String = IO.Path.GetFileNameWithoutExtension(DlgBox.FileName) 'get file name only...
        ' Base names longer than 8 characters are rejected and Accept disabled; "PARCELS.shp"
        ' passes while "PARCELSOUT.shp" fails.
        If FilNam.Length <= 8 Then
          OutFil.Text = DlgBox.FileName 'send to screen filename
          Accept.Enabled = True
        Else
          MsgBox("8.3 File Name Error !!!", MsgBoxStyle.Exclamation, Me.Text)
          Accept.Enabled = False
        End If
      End If
    End Using
  End Sub

  '==================================================================================================
  Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
    SupExtDataGrid.SendToClipboard(FldGrd)
  End Sub

  '==================================================================================================
  Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
    SupExtDataGrid.SendToExcel(FldGrd, True)
  End Sub

  '==================================================================================================
  Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
    ' Bound to TbrBro despite the handler's name, and sends the field grid to a browser.
    SupExtDataGrid.SendToBrowser(FldGrd)
  End Sub

  '==================================================================================================
  Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
    SendToFile(FldGrd)
  End Sub

  '==================================================================================================
  Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
    SendToTable(FldGrd)
  End Sub

  '==================================================================================================
  Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
    SupExtDataGrid.SendToWord(FldGrd, True)
  End Sub

#End Region

End Class
