' Provides parameterless command routines that work on the active AutoCAD drawing: each prompts
' through the active editor, opens a transaction on the active database, reads or changes drawing
' objects, and commits. Surface files are summarised as labelled boundary boxes, ASCII point files
' are read and written, and selections are rotated, scaled or moved by a three-point coordinate
' transform. Tables are copied into a grid for output, FXL feature definition files become layers,
' blocks and point description keys, and named views are built from view frames and then stepped
' through. Prompt defaults are kept between runs as registry values under C3DTools, one section
' per command. The only module state is the view name that ViewFrameViews keeps.
Imports Acd = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Aco = Autodesk.AutoCAD.Colors
Imports Ade = Autodesk.AutoCAD.EditorInput
Imports Adg = Autodesk.AutoCAD.Geometry
Imports Adm = Autodesk.AutoCAD.Mapping
Imports Adt = Autodesk.AutoCAD.DataExchange
Imports Adb = Autodesk.AutoCAD.DatabaseServices
Imports DNS = DotNetSupp
Imports GIS = Autodesk.Gis.Map

''' <summary>
''' Every routine is a Public Sub without parameters or a return value, and gets all its input from
''' prompts and file dialogs.
''' </summary>
Public Module GenCmdUtils

    ''' <summary>
    ''' Holds the name of the view that ViewFrameViews last restored or stepped to. Because it is a
    ''' module field, it keeps its value between runs of that command. While it is empty, the
    ''' Previous and Next options do nothing.
    ''' </summary>
    Private CurVueNam As String = "" 'used by the ViewFrame Views

  ''' <summary>
  ''' Draws one closed boundary and one MText label in model space for each chosen surface file, all
  ''' inside a single transaction. The file's extension picks the reader: point cloud, grid or TIN.
  ''' A file whose extents are not valid draws nothing.
  ''' </summary>
  Public Sub FileExtents()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Dim Ofd = New OpenFileDialog
    Dim fil = New List(Of String)
    ' The import filters of all three reader families are merged and sorted into one list, so the
    ' dialog offers every supported extension at once.
    fil.AddRange(CldImportFilters.ToArray)
    fil.AddRange(GrdImportFilters.ToArray)
    fil.AddRange(TinImportFilters.ToArray)
    fil.Sort()
    Ofd.Filter = DNS.GenSystem.ExtFilters(fil)
    Ofd.Title = "Select Surface Files"
    Ofd.Multiselect = True
    ' The drawing's coordinate code is read once, before the loop. Corner points are reprojected
    ' only when this code is valid.
    Dim UseCd = Project.DwgCodeGet
    If (Ofd.ShowDialog = DialogResult.OK) Then
      '=== Start the TM
      SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", Ofd.FileNames.GetUpperBound(0))
      Using Tm = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Dim Btr As Adb.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Adb.OpenMode.ForWrite)
        For Each Fn In Ofd.FileNames
          ' Each file starts from empty results. When no reader matches its extension, Ext stays
          ' default, and the IsValid test below drops the file.
          Dim Cnt As UInt32 = 0
          Dim Ext As Adb.Extents3d = New Adb.Extents3d
          Dim Prj As String = ""
          If DNS.GenSystem.ExtContains(CldImportFilters, IO.Path.GetExtension(Fn)) Then
            ' For clouds the count is the header count, for grids it is rows times columns, and
            ' for TINs it is the point count. The number shown as Points therefore depends on the
            ' reader.
            Using Cld = New CloudFile
              Cld.Import(Fn, True) : If True Then
                Ext = Cld.Extents
                Cnt = Cld.HeaderCount
                Prj = Cld.ProjectCode
                Cld.Dispose()
              End If
            End Using
          ElseIf DNS.GenSystem.ExtContains(GrdImportFilters, IO.Path.GetExtension(Fn)) Then
            Dim Gf = New GridFile
            Gf.Import(Fn, True)
            ' Grid values are taken only when IsValid is true. Otherwise Ext stays empty and the
            ' file is skipped.
            If Gf.IsValid = True Then
              Ext = Gf.Extents
              Cnt = Gf.RowCount * Gf.ColumnCount
              Prj = Gf.ProjectCode
            End If
            Gf = Nothing
          ElseIf DNS.GenSystem.ExtContains(TinImportFilters, IO.Path.GetExtension(Fn)) Then
            Dim Tf = New TinFile
            Tf.Import(Fn, True)
            Ext = Tf.Extents
            Cnt = Tf.PointCount
            Prj = Tf.ProjectCode
            Tf = Nothing

          End If
          '=== test if it is valid
          If SupExtExtents3d.IsValid(Ext) = True Then
            '=== got good data
            Dim Pts As List(Of Adg.Point3d) = SupExtExtents3d.Points2D(Ext)
            ' Projection needs a drawing code. A file that carries no code falls back to
            ' FindProjection on its path. If that also yields nothing, the points stay in the
            ' file's own coordinates.
            If DNS.GenStrings.IsValid(UseCd) = True Then
              If DNS.GenStrings.IsInvalid(Prj) Then
                Prj = Project.FindProjection(Fn)
              End If
              If DNS.GenStrings.IsValid(Prj) Then
                Pts = Project.TransformPoints(Prj, UseCd, Pts)
              End If
            End If
            '=== Build the txt and poly
            Dim Txt As String = IO.Path.GetFileNameWithoutExtension(Fn)
            ' Sizes are formatted to two decimals. For file "site" with width 120.5, height 80 and
            ' depth 0, the label starts "site", then a new line, then "(120.50w 80.00h)". With
            ' depth 3 it reads "(120.50w 80.00h3.00d)", with no space before the depth.
            Dim Wid As String = Format(Ext.MaxPoint.X - Ext.MinPoint.X, "0.00")
            Dim Hgh As String = Format(Ext.MaxPoint.Y - Ext.MinPoint.Y, "0.00")
            Dim Dep As String = Format(Ext.MaxPoint.Z - Ext.MinPoint.Z, "0.00")
            Txt = Txt & vbCrLf & "(" & Wid & "w " & Hgh & "h"
            ' The depth is tested through its formatted text. A depth below 0.005 becomes "0.00"
            ' and is left out of the bracket.
            If Math.Abs(DNS.GenStrings.ToDouble(Dep)) > 0 Then
              Txt = Txt & Dep & "d"
            End If
            Txt = Txt & ")"
            ' The Z range line tests the raw difference instead. It can appear even when the depth
            ' text above was suppressed by rounding.
            If Ext.MaxPoint.Z - Ext.MinPoint.Z > 0 Then
              Txt = Txt & vbCrLf & Format(Ext.MinPoint.Z, "0.00") & " to " & Format(Ext.MaxPoint.Z, "0.00")
            End If
            ' The point count line appears only for a positive count. For a grid this is rows
            ' times columns, so an empty grid shows no count.
            If Cnt > 0 Then
              Txt = Txt & vbCrLf & "(" & Format(Cnt, "0") & ") " & "Points"
            End If
            If DNS.GenStrings.IsValid(Prj) Then
              Txt = Txt & vbCrLf & Prj
            End If
            '=== Draw the bounds polyline
            Dim Bnd = New Adb.Polyline(4)
            Bnd.SetDatabaseDefaults()
            For Pnt As Integer = 0 To 3
              Bnd.AddVertexAt(Pnt, SupExtPoint3d.To2D(Pts(Pnt)), 0, 0, 0)
            Next
            ' Elevation is set at the top and thickness to minus the depth, so the outline
            ' extrudes down from MaxZ to MinZ. For example, MinZ 10 and MaxZ 25 give elevation 25
            ' and thickness -15. A flat surface gets zero thickness.
            Bnd.Elevation = Ext.MaxPoint.Z
            Bnd.Thickness = -(Ext.MaxPoint.Z - Ext.MinPoint.Z)
            Bnd.Closed = True
            Btr.AppendEntity(Bnd)
            Tm.AddNewlyCreatedDBObject(Bnd, True)
            '=== Draw the text
            Dim Ent = New Adb.MText()
            Ent.SetDatabaseDefaults()
            Ent.Attachment = Adb.AttachmentPoint.MiddleCenter
            ' The label is centred on the drawn outline's extents rather than on the file extents,
            ' so it follows the box after reprojection.
            Ent.Location = SupExtExtents3d.Center(Bnd.GeometricExtents)
            ' "\P" is the MText paragraph break that replaces the CR-LF line ends built above.
            Ent.Contents = Txt.Replace(vbCrLf, "\P")
            ' Scaling about the text location makes the label span three quarters of the box
            ' width. A box 200 wide with text 40 wide gives 200 / 40 * 0.75 = 3.75.
            Dim Sca As Double = (Bnd.GeometricExtents.MaxPoint.X - Bnd.GeometricExtents.MinPoint.X) / Ent.ActualWidth * 0.75
            Ent.TransformBy(Adg.Matrix3d.Scaling(Sca, Ent.Location))
            Btr.AppendEntity(Ent)
            Tm.AddNewlyCreatedDBObject(Ent, True)
            '=== Loop
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
          End If
        Next
        ' One commit covers every file, so all outlines and labels appear together once the loop
        ' ends.
        Tm.Commit()
      End Using
      SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
    End If
  End Sub
  ''' <summary>
  ''' Hands each chosen DGN file to the Map importer, one Init and Import per file with the format
  ''' name DGN_V7_V8. No transaction is opened here, and the importer is fetched from the host
  ''' application again for every file.
  ''' </summary>
  Public Sub ImportFiles()
    Dim Ofd As New OpenFileDialog
    Ofd.Filter = "Microstation Design Files (*.dgn)|*.dgn"
    Ofd.Title = "Select Files"
    Ofd.Multiselect = True
    If Ofd.ShowDialog = DialogResult.OK Then
      DNS.GenSystem.DoEvents()
      Dim App As GIS.MapApplication = Autodesk.Gis.Map.HostMapApplicationServices.Application
      For Each Fn In Ofd.FileNames
        Dim EImp As GIS.ImportExport.Importer = App.Importer
        EImp.Init("DGN_V7_V8", Fn)
        EImp.Import()
      Next
    End If
  End Sub

  ''' <summary>
  ''' Writes every point that GetPoints returns for the selected entities to one text file, one
  ''' point per line. The axis order and separator come from the chosen filter.
  ''' </summary>
  Public Sub PointExport()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Dim Pso = SupExtEditor.ActEdt.GetSelection
    If Pso.Status = Ade.PromptStatus.OK Then
      Dim Sfd = New SaveFileDialog
      Sfd.Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt" &
          "|Ascii X Y Z File|*.asc;*.csv;*.txt" &
          "|Ascii Y,X,Z File|*.asc;*.csv;*.txt" &
          "|Ascii Y X Z File|*.asc;*.csv;*.txt"
      Sfd.Title = "Select Data File"
      If Sfd.ShowDialog = DialogResult.OK Then
        Using Tm = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          ' Append is False, so an existing file is overwritten. Text is written in the system
          ' default encoding.
          Using Sw As New IO.StreamWriter(Sfd.FileName, False, System.Text.Encoding.Default)
            For Each ObId In Pso.Value.GetObjectIds
              Dim Ent As Adb.Entity = ObId.GetObject(Adb.OpenMode.ForRead)
              ' GetPoints decides which points an entity yields. An entity that yields none adds
              ' no lines.
              Dim Pts As List(Of Adg.Point3d) = SupExtTransform.GetPoints(Ent.ObjectId)
              For Each Pt In Pts
                ' FilterIndex is one-based and follows the filter order: 1 is X,Y,Z, 2 is X Y Z, 3
                ' is Y,X,Z and 4 is Y X Z.
                Select Case Sfd.FilterIndex
                  ' The comma forms use the invariant culture so a decimal point can never be
                  ' confused with the separator. The space forms are formatted with the current
                  ' culture.
                  Case 1 : Sw.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", Pt.X, Pt.Y, Pt.Z))
                  Case 2 : Sw.WriteLine(String.Format("{0} {1} {2}", Pt.X, Pt.Y, Pt.Z))
                  Case 3 : Sw.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", Pt.Y, Pt.X, Pt.Z))
                  Case 4 : Sw.WriteLine(String.Format("{0} {1} {2}", Pt.Y, Pt.X, Pt.Z))
                End Select
              Next
            Next
            Sw.Close()
          End Using
          ' The transaction is only read from here. Committing simply ends it.
          Tm.Commit()
        End Using
      End If
    End If
  End Sub
  ''' <summary>
  ''' Reads an ASCII file of three-value lines and adds one DBPoint to model space for each line
  ''' that parses. The filter index chooses the separator and whether X or Y comes first.
  ''' </summary>
  Public Sub PointImport()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Dim Ofd = New OpenFileDialog
    Ofd.Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt" &
        "|Ascii X Y Z File|*.asc;*.csv;*.txt" &
        "|Ascii Y,X,Z File|*.asc;*.csv;*.txt" &
        "|Ascii Y X Z File|*.asc;*.csv;*.txt"
    Ofd.Title = "Select Data File"
    If Ofd.ShowDialog = DialogResult.OK Then
      ' The bar is given 100 steps to match the percentage of the stream read, which is tracked
      ' below.
      SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Reading: ", 100)
      Using Tm = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        Dim Btr = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Adb.OpenMode.ForWrite)
        Using Sr As New IO.StreamReader(Ofd.FileName, System.Text.Encoding.Default)
          Dim nx As Double
          Dim ny As Double
          Dim Prc = 0
          Dim cVal = 0
          ' Peek returns -1 at the end of the stream, so every line is read, including blank ones,
          ' which then fail the field check.
          Do While Sr.Peek >= 0
            Dim Rec = Sr.ReadLine
            Dim Sls = New List(Of String)
            Select Case Ofd.FilterIndex
              ' Comma forms split on every comma without trimming. "1,2,3" gives three fields,
              ' while "1,2,3,4" gives four and is skipped.
              Case 1, 3 : Sls.AddRange(Rec.Split(","))
              Case 2, 4
                Rec = Rec.Replace(vbTab, " ") 'need for tab delimited
                ' Two adjacent spaces still present after StripDouble would produce an empty field
                ' from Split and fail the three-field check below.
                Rec = DNS.GenStrings.StripDouble(Rec)
                Sls.AddRange(Rec.Split(" "))
            End Select
            ' Only lines with exactly three fields make points. A line that carries a point number
            ' as a fourth column, for example, is ignored.
            If Sls.Count = 3 Then
              ' Filters 1 and 2 read X first, and filters 3 and 4 read Y first. Z is always the
              ' third field.
              Select Case Ofd.FilterIndex
                Case 1, 2 '=== X is 1st
                  ny = DNS.GenStrings.ToDouble(Sls(1))
                  nx = DNS.GenStrings.ToDouble(Sls(0))
                Case 3, 4 '=== Y is 1st
                  ny = DNS.GenStrings.ToDouble(Sls(0))
                  nx = DNS.GenStrings.ToDouble(Sls(1))
              End Select
              Dim nz = DNS.GenStrings.ToDouble(Sls(2))
              ' Each point receives the database default layer, colour and style before it is
              ' appended.
              Using Dbp = New Adb.DBPoint(New Adg.Point3d(nx, ny, nz))
                Dbp.SetDatabaseDefaults()
                Btr.AppendEntity(Dbp)
                Tm.AddNewlyCreatedDBObject(Dbp, True)
              End Using
            End If
            ' The bar advances only when the percentage rises, so the number of bumps is bounded
            ' by that value and not by the line count.
            cVal = DNS.GenStream.Percentage(Sr)
            If cVal > Prc Then
              SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
              Prc = cVal
            End If
          Loop
          Sr.Close()
        End Using
        Tm.Commit()
      End Using
      SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
    End If
  End Sub
  ''' <summary>
  ''' Rotates the model-space entities on unlocked layers about the Z axis through a base point. The
  ''' angle comes from a source direction and a target direction.
  ''' </summary>
  Public Sub RotateDwg()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Dim SrcDir As Double = ComSupport.GetDirection(SupExtEditor.ActEdt,
                                  "Source Direction", "SrcDir")
    ' A NaN from GetDirection ends the command, so both directions must be given before anything
    ' is changed.
    If Double.IsNaN(SrcDir) = False Then
      Dim TarDir As Double = ComSupport.GetDirection(SupExtEditor.ActEdt,
                                     "Target Direction", "TarDir")
      If Double.IsNaN(TarDir) = False Then
        '=== Get Point
        Dim BasPnt As New Adg.Point3d(0, 0, 0)
        Dim pko As New Ade.PromptPointOptions(vbCrLf & "DS> Base Point [0,0]:")
        pko.AllowNone = True
        Dim pkr = SupExtEditor.ActEdt.GetPoint(pko)
        ' Enter (status None) keeps the origin as base point. Only Cancel stops the command here.
        If pkr.Status <> Ade.PromptStatus.Cancel Then
          If pkr.Status = Ade.PromptStatus.OK Then BasPnt = pkr.Value
          Dim Locked As Boolean = False
          ' RotAng comes from Subtract with the target direction first and the source direction
          ' second. It is echoed in radians, decimal degrees and DMS before any object moves.
          Dim RotAng = DNS.GenDouble.Subtract(TarDir, SrcDir)
          '=== Report
          SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                  String.Format("DS> Rotating RAD:[{0}],  DD:[{1}],  DMS:[{2}]",
                                                 RotAng.ToString("N6"),
                                                 DNS.GenDouble.ToDegrees(RotAng).ToString("N6"),
                                                 DNS.GenFormat.FmtDmsAng(DNS.GenDouble.ToDegrees(RotAng), 2).ToString), True)
          Using Tm = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            ' Model space is opened only for reading. Each entity is upgraded to write on its own,
            ' so entities on locked layers are never opened for write.
            Dim Btr As Adb.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Adb.OpenMode.ForRead)
            For Each Oid In Btr
              Dim Ent As Adb.Entity = Oid.GetObject(Adb.OpenMode.ForRead)
              ' The entity is fetched before IsValid is checked, and this call is outside the Try
              ' block.
              If Oid.IsValid Then
                Try
                  Dim Ltr As Adb.LayerTableRecord = Ent.LayerId.GetObject(Adb.OpenMode.ForRead)
                  If Ltr.IsLocked = False Then
                    Ent.UpgradeOpen()
                    Ent.TransformBy(Adg.Matrix3d.Rotation(RotAng, Adg.Vector3d.ZAxis, BasPnt))
                  Else
                    Locked = True
                  End If
                Catch ex As Exception
                End Try
              End If
            Next
            Tm.Commit()
          End Using
          ' The message comes after the commit, so rotated objects are kept even when some were
          ' skipped.
          If Locked Then MsgBox("One or More Layers Locked ... Objects Skipped !!!", vbOKOnly Or vbExclamation, "MapWorks")
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Scales a selection uniformly by the factor between two unit codes, about a base point.
  ''' </summary>
  Public Sub ScaleUnits()
    SupExtEditor.ShowTextScreen(SupExtEditor.ActEdt)
    ' Each unit code is echoed with its name, so the two integer prompts below can be answered by
    ' number.
    For Each t In SupExtUnits.UnitList
      SupExtEditor.EchoString(SupExtEditor.ActEdt, DNS.GenStrings.RightChars(t.ToString, 3, " ") & ". " & SupExtUnits.UnitName(t), True)
    Next
    ' Both unit prompts default to the drawing's own unit code from SystemDetails.
    Dim cUn As Integer = Project.SystemDetails("").UniVal
    Dim pto = New Ade.PromptIntegerOptions("DS> Current Units:")
    pto.DefaultValue = cUn
    Dim pti = SupExtEditor.ActEdt.GetInteger(pto)
    If pti.Status = Ade.PromptStatus.OK Then
      Dim ptoT = New Ade.PromptIntegerOptions("DS> Target Units:")
      ptoT.DefaultValue = cUn
      Dim pti2 = SupExtEditor.ActEdt.GetInteger(ptoT)
      If pti2.Status = Ade.PromptStatus.OK Then
        Dim SclFac = SupExtUnits.UnitScale(pti.Value, pti2.Value)
        ' A factor of exactly 1.0 ends the command before any selection is asked for.
        If Not SclFac.Equals(1.0) Then
          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Resulting Scale Factor: " & SclFac.ToString, True)
          Dim pss = SupExtEditor.ActEdt.GetSelection
          If pss.Status = Ade.PromptStatus.OK Then
            Dim ppo = New Ade.PromptPointOptions(vbCrLf & "DS> Base Point <0.0,0.0,0.0>:")
            ppo.AllowNone = True
            Dim ppr = SupExtEditor.ActEdt.GetPoint(ppo)
            ' A picked point and Enter are both accepted, and ppr.Value serves as the base point
            ' in either case.
            If ppr.Status = Ade.PromptStatus.OK Or ppr.Status = Ade.PromptStatus.None Then
              Using Tm = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                For Each Obi In pss.Value.GetObjectIds()
                  ' The final True argument opens entities on locked layers as well, so every
                  ' selected entity is scaled.
                  Dim Ent As Adb.Entity = Tm.GetObject(Obi, Adb.OpenMode.ForWrite, False, True)
                  ' The scaling is uniform about the base point. With factor 2 and base (0,0,0), a
                  ' point at (10,0,0) moves to (20,0,0).
                  Ent.TransformBy(Adg.Matrix3d.Scaling(SclFac, ppr.Value))
                Next
                Tm.Commit()
              End Using
            End If
          End If
        Else
          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Resulting Scale Factor is 1.0, Aborting", True)
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Applies separate X, Y and Z factors to the selected entities point by point, about a base
  ''' point.
  ''' </summary>
  Public Sub ScaleXYZ()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Const _Section = "GenSclXyz"
    Dim pso = SupExtEditor.ActEdt.GetSelection
    If pso.Status = Ade.PromptStatus.OK Then
      Dim ppo = New Ade.PromptPointOptions(vbCrLf & "DS> Base Point <0.0,0.0,0.0>:")
      ppo.AllowNone = True
      Dim ppr = SupExtEditor.ActEdt.GetPoint(ppo)
      If ppr.Status = Ade.PromptStatus.OK Or ppr.Status = Ade.PromptStatus.None Then
        Dim fpx = New Ade.PromptDoubleOptions(vbCrLf & "DS> X-Scale Factor:")
        ' Each factor defaults to the last value stored under HorDef, VerDef or ElvDef. A factor
        ' never saved defaults to 1.0.
        fpx.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", _Section, "HorDef", 1.0)
        Dim prx = SupExtEditor.ActEdt.GetDouble(fpx)
        If prx.Status = Ade.PromptStatus.OK Then
          Dim fpy = New Ade.PromptDoubleOptions(vbCrLf & "DS> Y-Scale Factor:")
          fpy.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", _Section, "VerDef", 1.0)
          Dim pry = SupExtEditor.ActEdt.GetDouble(fpy)
          If pry.Status = Ade.PromptStatus.OK Then
            Dim fpz = New Ade.PromptDoubleOptions(vbCrLf & "DS> Z-Scale Factor:")
            fpz.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", _Section, "ElvDef", 1.0)
            Dim prz = SupExtEditor.ActEdt.GetDouble(fpz)
            If prz.Status = Ade.PromptStatus.OK Then
              ' Three factors of 1.0 change nothing, and three equal factors are left to the SCALE
              ' command. Only unequal factors reach the transform.
              If prx.Value = 1.0 And pry.Value = 1.0 And prz.Value = 1.0 Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> All scale factors at 1.0, nothing to do!", True)
              ElseIf prx.Value = pry.Value And pry.Value = prz.Value Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> All scale factors are equal, use SCALE command!", True)
              Else
                ' Defaults are saved only at this point, when a non-uniform scale is actually
                ' applied. The section name is written literally and matches _Section.
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "GenSclXyz", "HorDef", prx.Value)
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "GenSclXyz", "VerDef", pry.Value)
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "GenSclXyz", "ElvDef", prz.Value)
                ' AvgXy is the mean of the X and Y factors: 2 and 4 give 3. It is passed to
                ' SetPoints together with the scaled points.
                Dim AvgXy = DNS.GenDouble.DivideBy(DNS.GenDouble.Add(prx.Value, pry.Value), 2.0)
                Dim Sf3d = New Adg.Scale3d(prx.Value, pry.Value, prz.Value)
                Using Tm = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                  For Each Obi In pso.Value.GetObjectIds()
                    Dim Ent As Adb.Entity = Tm.GetObject(Obi, Adb.OpenMode.ForWrite, False, True)
                    ' Entities for which GetPoints yields no points are reported by type name and
                    ' left unchanged.
                    Dim Pts = SupExtTransform.GetPoints(Ent.ObjectId)
                    If Pts.Count > 0 Then
                      Dim Pnl = New List(Of Adg.Point3d)
                      For Each p In Pts
                        ' Every point is scaled about the base point with the same Scale3d, then
                        ' the new list is written back in the original order.
                        Pnl.Add(SupExtPoint3d.ScaleBy(p, ppr.Value, Sf3d))
                      Next
                      SupExtTransform.SetPoints(Ent.ObjectId, Pnl, AvgXy)
                    Else
                      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Request Support for (" & Ent.GetType.Name & ")", True)
                    End If
                  Next
                  Tm.Commit()
                End Using
              End If
            End If
          End If
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Copies a selected table into a grid and offers it for output. A native Table is read directly.
  ''' Other table-like objects are exploded, and their text and colour swatches are rebuilt into
  ''' cells.
  ''' </summary>
  Public Sub TableOutput()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Dim peo = New Ade.PromptEntityOptions(vbLf & "DS> Select Table: ")
    peo.SetRejectMessage(vbLf & "DS> Selection Error !")
    Dim per = SupExtEditor.ActEdt.GetEntity(peo)
    If per.Status = Ade.PromptStatus.OK Then
      ' The grid exists only for this command and carries the data to PromptOutput. In the
      ' exploded path its Tag holds the title.
      Using Dgv As New Windows.Forms.DataGridView
        Dgv.AllowUserToAddRows = False
        Dgv.RowHeadersVisible = False
        Dim ObId As Adb.ObjectId = per.ObjectId
        Dim Db = Acd.DocumentManager.MdiActiveDocument.Database
        Using Tm = Db.TransactionManager.StartTransaction
          Dim Obj As Object = ObId.GetObject(Adb.OpenMode.ForWrite)
          ' A native Table goes straight to FillFromTable, and no title is set on the Tag.
          If TypeOf Obj Is Adb.Table Then
            Dim Tbl As Adb.Table = Obj
            SupExtDataGrid.FillFromTable(Dgv, Tbl)
          Else
            Dim TNm = DNS.GenStrings.SplitLast(Obj.GetType.ToString, "")
            ' Other objects qualify only when their type name contains TABLE in any letter case.
            ' Anything else leaves the grid empty.
            If TNm.ToUpper.Contains("TABLE") Then
              '=== Explode the thing
              Dim Dbc = New Adb.DBObjectCollection
              Obj.Explode(Dbc)
              If Dbc.Count > 0 Then
                Dim cnt = 0
                Dim Txt = New List(Of Adb.MText)
                Dim cHi As New List(Of Double)
                Dim bys As New List(Of Double)
                Dim pnt As New List(Of Tuple(Of Adg.Point3d, String))
                ' The first object from the explosion is taken as a block reference and exploded
                ' again to reach its hatches and MText.
                Using Bkr As Adb.BlockReference = Dbc(0)
                  '=== Explode the blockref
                  Dim Dbctoo = New Adb.DBObjectCollection
                  Bkr.Explode(Dbctoo)
                  '=== Extract the first mtext as the title
                  '=== All others as required columns or rows
                  For Each ToObj In Dbctoo
                    If TypeOf ToObj Is Adb.Hatch Then
                      Dim Hat As Adb.Hatch = ToObj
                      Dim Hig As Double = SupExtExtents3d.Height(Hat.GeometricExtents)
                      Dim Wid As Double = SupExtExtents3d.Width(Hat.GeometricExtents)
                      ' A hatch is treated as a colour swatch when its height and width are equal
                      ' after RoundTo with 1. Non-square hatches are ignored.
                      If DNS.GenDouble.RoundTo(Hig, 1).Equals(DNS.GenDouble.RoundTo(Wid, 1)) Then
                        '=== It may be the one
                        Dim cen As Adg.Point3d = SupExtExtents3d.Center(Hat.GeometricExtents)
                        ' The swatch's cell text is its colour index padded to three digits in
                        ' brackets: index 5 gives "[005]".
                        Dim Nm0 As String = "[" & Hat.ColorIndex.ToString("000") & "]"
                        pnt.Add(Tuple.Create(cen, Nm0))
                      End If
                    ElseIf TypeOf ToObj Is Adb.MText Then
                      Dim Txtd As Adb.MText = ToObj
                      Txtd.Attachment = Adb.AttachmentPoint.MiddleCenter
                      ' The first MText found becomes the grid title. Every later one becomes a
                      ' cell, and its height and its rounded Y are kept through CheckAdd as row
                      ' levels.
                      If cnt = 0 Then
                        Dgv.Tag = Txtd.Text
                      ElseIf cnt > 0 Then
                        Txt.Add(Txtd)
                        cHi.Add(Txtd.TextHeight)
                        DNS.GenDouble.CheckAdd(bys, DNS.GenDouble.RoundTo(Txtd.Location.Y, 1))
                      End If
                      cnt += 1
                    End If
                  Next
                  If pnt.Count > 0 Then
                    ' Swatch cells use the average text height and the swatch's X. Their Y is the
                    ' nearest collected row level, so each sits on a row level that text already
                    ' uses.
                    Dim FirHit As Double = DNS.GenDouble.Average(cHi)
                    '=== Rows
                    For Each Ati In pnt
                      Dim rel As Double = DNS.GenDouble.Closest(bys, Ati.Item1.Y, False)
                      Dim Mtx = New Adb.MText
                      Mtx.TextHeight = FirHit
                      Mtx.Attachment = Adb.AttachmentPoint.MiddleCenter
                      Mtx.Location = New Adg.Point3d(Ati.Item1.X, rel, 0)
                      Mtx.Contents = Ati.Item2
                      Txt.Add(Mtx)
                    Next
                  End If
                  '=== Columns
                  SupExtDataGrid.FillFromMtext(Dgv, Txt, True)
                  ' Every MText in Txt is disposed, covering both the exploded pieces and the new
                  ' swatch texts. Then any exploded object not yet disposed is released. None of
                  ' these objects were added to the database.
                  For Each Odb In Txt
                    Odb.Dispose()
                  Next
                  For Each Odb As Adb.DBObject In Dbctoo
                    If Not Odb.IsDisposed Then Odb.Dispose()
                  Next
                End Using
              End If
            End If
          End If
          Tm.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt,
            "DS> Found (" & Dgv.ColumnCount & ") Columns, (" & Dgv.RowCount & ") Rows.", True)
        ' Output is offered only when columns plus rows exceed 2, so a grid with one column and
        ' one row is reported but not output.
        If Dgv.ColumnCount + Dgv.RowCount > 2 Then
          SupExtDataGrid.PromptOutput(Dgv)
        End If
      End Using
    End If
  End Sub
  ''' <summary>
  ''' Moves selected entities from one coordinate system to another using three matching point pairs
  ''' and a chosen method. It then reports the parameters and, if asked, each point's shift, and
  ''' saves the pairs for later recall.
  ''' </summary>
  Public Sub Transform()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Dim CooTrn = New CoordTransform
    Const _Section = "ObjCrdTrn"
    Dim Lb1 = New List(Of Adg.Point3d) '=== List with points 
    Dim Lb2 = New List(Of Adg.Point3d) '=== List with points
    ' CanRec becomes true only after a run that transformed objects, so Recall is offered from the
    ' next run on. CalOpt defaults to 2.
    Dim CanRec As Boolean = DNS.GenRegistry.RegGetValue("C3DTools", _Section, "CanRec", False)
    Dim CalOpt As Integer = DNS.GenRegistry.RegGetValue("C3DTools", _Section, "CalOpt", 2)
    Dim pko = New Ade.PromptKeywordOptions(vbCrLf & "DS> Transform Method")
    pko.Keywords.Add("Affine")
    pko.Keywords.Add("Helmert")
    pko.Keywords.Add("Sixparm")
    ' Choose is one-based, so a stored 1, 2 or 3 selects Affine, Helmert or Sixparm as the default
    ' keyword.
    pko.Keywords.Default = Choose(CalOpt, "Affine", "Helmert", "Sixparm")
    Dim pkr = SupExtEditor.ActEdt.GetKeywords(pko)
    If pkr.Status = Ade.PromptStatus.OK Then
      Select Case pkr.StringResult
        Case "Affine" : CalOpt = 1
        Case "Helmert" : CalOpt = 2
        Case "Sixparm" : CalOpt = 3
      End Select
      ' The method is saved as soon as it is chosen, even if the command is cancelled later.
      DotNetSupp.GenRegistry.RegPutValue("C3DTools", _Section, "CalOpt", CalOpt)
      '=== select the points
      Dim pkk = New Ade.PromptKeywordOptions(vbCrLf & "DS> Definition Option")
      pkk.Keywords.Add("Lines")
      pkk.Keywords.Add("Points")
      If CanRec Then pkk.Keywords.Add("Recall")
      pkk.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", _Section,
                                                                "DefOpt", "Lines")
      Dim pkx = SupExtEditor.ActEdt.GetKeywords(pkk)
      If pkx.Status = Ade.PromptStatus.OK Then
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", _Section, "DefOpt", pkx.StringResult)
        Dim PntOkay As Boolean = False
        Select Case pkx.StringResult
          Case "Lines"
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select (3) Lines in Desired Order ...")
            Dim lst = New List(Of Adb.TypedValue)
            lst.Add(New Adb.TypedValue(Adb.DxfCode.Start, "LINE"))
            Dim flt = New Ade.SelectionFilter(lst.ToArray)
            Dim pso = SupExtEditor.ActEdt.GetSelection(flt)
            If pso.Status = Ade.PromptStatus.OK Then
              ' Exactly three lines are required. Each line's start point is an old-system point
              ' and its end point the matching new-system point, taken in the order the selection
              ' set returns them.
              If pso.Value.GetObjectIds.Length = 3 Then
                Using Tm = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                  Dim Cnt As Integer = 1
                  For Each ObId In pso.Value.GetObjectIds
                    Dim Ent As Adb.Line = ObId.GetObject(Adb.OpenMode.ForWrite)
                    Select Case Cnt
                      Case 1
                        CooTrn.FirstPointSystemA = Ent.StartPoint
                        CooTrn.FirstPointSystemB = Ent.EndPoint
                      Case 2
                        CooTrn.SecondPointSystemA = Ent.StartPoint
                        CooTrn.SecondPointSystemB = Ent.EndPoint
                      Case 3
                        CooTrn.ThirdPointSystemA = Ent.StartPoint
                        CooTrn.ThirdPointSystemB = Ent.EndPoint
                    End Select
                    Cnt += 1
                  Next
                  Tm.Commit()
                  PntOkay = True
                End Using
              End If
            End If
          Case "Points"
            ' Six prompts run in turn, three old-system points and then the three matching new
            ' ones. A cancel at any prompt leaves PntOkay false and nothing is changed.
            Dim ppoFo As Ade.PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> First Point Old System:")
            If ppoFo.Status = Ade.PromptStatus.OK Then
              Dim ppoTo As Ade.PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> Second Point Old System:")
              If ppoTo.Status = Ade.PromptStatus.OK Then
                Dim ppoTr As Ade.PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> Third Point Old System:")
                If ppoTr.Status = Ade.PromptStatus.OK Then
                  Dim ppnFo As Ade.PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> First Point New System:")
                  If ppnFo.Status = Ade.PromptStatus.OK Then
                    Dim ppnTo As Ade.PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> Second Point New System:")
                    If ppnTo.Status = Ade.PromptStatus.OK Then
                      Dim ppnTr As Ade.PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> Third Point New System:")
                      If ppnTr.Status = Ade.PromptStatus.OK Then
                        '=== Got to here, so save to the object
                        CooTrn.FirstPointSystemA = ppoFo.Value
                        CooTrn.FirstPointSystemB = ppnFo.Value
                        CooTrn.SecondPointSystemA = ppoTo.Value
                        CooTrn.SecondPointSystemB = ppnTo.Value
                        CooTrn.ThirdPointSystemA = ppoTr.Value
                        CooTrn.ThirdPointSystemB = ppnTr.Value
                        PntOkay = True
                      End If
                    End If
                  End If
                End If
              End If
            End If
          Case "Recall"
            With CooTrn
              ' Recall reads the six points saved by the last completed run. When a value is
              ' missing, both systems fall back to the origin, (0,1,0) and (1,0,0).
              SupExtPoint3d.SetByString(.FirstPointSystemA, DotNetSupp.GenRegistry.RegGetValue("C3DTools", _Section, "FPSA", "0,0,0"))
              SupExtPoint3d.SetByString(.FirstPointSystemB, DotNetSupp.GenRegistry.RegGetValue("C3DTools", _Section, "FPSB", "0,0,0"))
              SupExtPoint3d.SetByString(.SecondPointSystemA, DotNetSupp.GenRegistry.RegGetValue("C3DTools", _Section, "SPSA", "0,1,0"))
              SupExtPoint3d.SetByString(.SecondPointSystemB, DotNetSupp.GenRegistry.RegGetValue("C3DTools", _Section, "SPSB", "0,1,0"))
              SupExtPoint3d.SetByString(.ThirdPointSystemA, DotNetSupp.GenRegistry.RegGetValue("C3DTools", _Section, "TPSA", "1,0,0"))
              SupExtPoint3d.SetByString(.ThirdPointSystemB, DotNetSupp.GenRegistry.RegGetValue("C3DTools", _Section, "TPSB", "1,0,0"))
            End With
            PntOkay = True
        End Select
        If PntOkay Then
          ' Interpolate derives the transform from the three point pairs using the chosen method.
          ' The scales, rotations and translations below are read from it afterwards.
          CooTrn.Interpolate(CalOpt)
          '=== get the average
          Dim AvgXy = DNS.GenDouble.Add(DNS.GenDouble.MultiplyBy(DNS.GenDouble.Add(CooTrn.ScaleX, CooTrn.ScaleY), 0.5), 1)
          '==== select the objects to transform
          SupExtEditor.ActEdt().WriteMessage("DS> Select Objects ...")
          Dim pso As Ade.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
          If pso.Status = Ade.PromptStatus.OK Then
            '==== transform
            Using Tm = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
              For Each ObjectId In pso.Value.GetObjectIds
                Dim Ent As Adb.Entity = ObjectId.GetObject(Adb.OpenMode.ForWrite)
                Dim Pnts = SupExtTransform.GetPoints(Ent.ObjectId)
                ' Lb1 copies the points before CooTrn.Transform and Lb2 copies them after, so
                ' index i of both lists is the same vertex. SetPoints then writes the transformed
                ' list back with the average scale.
                Lb1.AddRange(Pnts.ToArray)
                CooTrn.Transform(Pnts)
                Lb2.AddRange(Pnts.ToArray)
                SupExtTransform.SetPoints(Ent.ObjectId, Pnts, AvgXy)
              Next
              Tm.Commit()
            End Using
            '=== Report
            Using DtaGrd = New Windows.Forms.DataGridView
              DtaGrd.AllowUserToAddRows = False
              DtaGrd.RowHeadersVisible = False
              DtaGrd.Columns.Add("COL000", "Field")
              DtaGrd.Columns.Add("COL001", "Value")
              DtaGrd.Tag = "Tranformation Report"
              DtaGrd.Rows.Add(New Object() {"", ""})
              DtaGrd.Rows.Add(New Object() {"Point1 Old System", SupExtPoint3d.ToStringXYZ(CooTrn.FirstPointSystemA, "")})
              DtaGrd.Rows.Add(New Object() {"Point2 Old System", SupExtPoint3d.ToStringXYZ(CooTrn.SecondPointSystemA, "")})
              DtaGrd.Rows.Add(New Object() {"Point3 Old System", SupExtPoint3d.ToStringXYZ(CooTrn.ThirdPointSystemA, "")})
              DtaGrd.Rows.Add(New Object() {"Point1 New System", SupExtPoint3d.ToStringXYZ(CooTrn.FirstPointSystemB, "")})
              DtaGrd.Rows.Add(New Object() {"Point2 New System", SupExtPoint3d.ToStringXYZ(CooTrn.SecondPointSystemB, "")})
              DtaGrd.Rows.Add(New Object() {"Point3 New System", SupExtPoint3d.ToStringXYZ(CooTrn.ThirdPointSystemB, "")})
              ' Scales are shown with 1.0 added back and rotations converted to degrees.
              ' Translations are shown as stored.
              DtaGrd.Rows.Add(New Object() {"Scale X Axis", DNS.GenDouble.Add(CooTrn.ScaleX, 1.0).ToString})
              DtaGrd.Rows.Add(New Object() {"Scale Y Axis", DNS.GenDouble.Add(CooTrn.ScaleY, 1.0).ToString})
              DtaGrd.Rows.Add(New Object() {"Scale Z Axis", DNS.GenDouble.Add(CooTrn.ScaleZ, 1.0).ToString})
              DtaGrd.Rows.Add(New Object() {"Average XY Scale", AvgXy.ToString})
              DtaGrd.Rows.Add(New Object() {"Rotate X Axis", DNS.GenDouble.ToDegrees(CooTrn.RotationX).ToString})
              DtaGrd.Rows.Add(New Object() {"Rotate Y Axis", DNS.GenDouble.ToDegrees(CooTrn.RotationY).ToString})
              DtaGrd.Rows.Add(New Object() {"Rotate Z Axis", DNS.GenDouble.ToDegrees(CooTrn.RotationZ).ToString})
              DtaGrd.Rows.Add(New Object() {"Transform X Axis", CooTrn.TranslationX.ToString})
              DtaGrd.Rows.Add(New Object() {"Transform Y Axis", CooTrn.TranslationY.ToString})
              DtaGrd.Rows.Add(New Object() {"Transform Z Axis", CooTrn.TranslationZ.ToString})
              SupExtDataGrid.PromptOutput(DtaGrd)
            End Using
            ' The per-point report is optional and defaults to No.
            Dim Opp2 = New Ade.PromptKeywordOptions(vbCrLf & "DS> Generate Point Transform Report")
            Opp2.Keywords.Add("Yes")
            Opp2.Keywords.Add("No")
            Opp2.Keywords.Default = "No"
            Dim Opr2 = SupExtEditor.ActEdt.GetKeywords(Opp2)
            If Opr2.Status = Ade.PromptStatus.OK AndAlso Opr2.StringResult = "Yes" Then
              '=== Create a datagrid and send it
              Using DtaGrd As New Windows.Forms.DataGridView
                DtaGrd.AllowUserToAddRows = False
                DtaGrd.RowHeadersVisible = False
                '=== Fields/headers
                DtaGrd.Columns.Add("COL000", "OldNorth")
                DtaGrd.Columns.Add("COL001", "OldEast")
                DtaGrd.Columns.Add("COL002", "NewNorth")
                DtaGrd.Columns.Add("COL003", "NewEast")
                DtaGrd.Columns.Add("COL004", "Azimuth")
                DtaGrd.Columns.Add("COL005", "Distance")
                DtaGrd.Tag = "Point Transform Report"
                For i = 0 To Lb1.Count - 1
                  Dim pt1 As Adg.Point3d = Lb1(i)  '=== Before transformation coordinate
                  Dim pt2 As Adg.Point3d = Lb2(i)  '=== After transformation coordinate
                  Dim cR As Integer = DtaGrd.Rows.Add()
                  ' North and East hold Y and X to three decimals. Azimuth and distance are
                  ' measured from the old position to the new one.
                  DtaGrd.Item(0, cR).Value = pt1.Y.ToString("0.000")
                  DtaGrd.Item(1, cR).Value = pt1.X.ToString("0.000")
                  DtaGrd.Item(2, cR).Value = pt2.Y.ToString("0.000")
                  DtaGrd.Item(3, cR).Value = pt2.X.ToString("0.000")
                  DtaGrd.Item(4, cR).Value = DNS.GenFormat.FmtDmsAng(SupExtMath.Azimuth(pt1, pt2), 0)
                  DtaGrd.Item(5, cR).Value = SupExtMath.Distance(pt1, pt2, False).ToString("0.000")
                Next
                SupExtDataGrid.PromptOutput(DtaGrd)
              End Using
            End If
            ' The pairs are stored only after objects were transformed, which also turns on
            ' Recall. A cancelled object selection leaves the earlier stored pairs in place.
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", _Section, "CanRec", True)
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", _Section, "FPSA", SupExtPoint3d.ToStringXYZ(CooTrn.FirstPointSystemA, ""))
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", _Section, "FPSB", SupExtPoint3d.ToStringXYZ(CooTrn.FirstPointSystemB, ""))
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", _Section, "SPSA", SupExtPoint3d.ToStringXYZ(CooTrn.SecondPointSystemA, ""))
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", _Section, "SPSB", SupExtPoint3d.ToStringXYZ(CooTrn.SecondPointSystemB, ""))
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", _Section, "TPSA", SupExtPoint3d.ToStringXYZ(CooTrn.ThirdPointSystemA, ""))
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", _Section, "TPSB", SupExtPoint3d.ToStringXYZ(CooTrn.ThirdPointSystemB, ""))
          End If
        Else
          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Points Not Set !!!", True)
        End If
      End If
    End If
    CooTrn = Nothing
  End Sub
  ''' <summary>
  ''' Reads an FXL XML file and, in a single transaction, adds layers from LayerDefinition, blocks
  ''' from SymbolDefinition and point description keys from PointFeatureDefinition.
  ''' </summary>
  Public Sub TrimbleFXL()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Const _Section = "TrmFxlImp"
    Using Ofd = New OpenFileDialog
      Ofd.Filter = "Trimble Feature Definition File (*.fxl)|*.fxl"
      Ofd.Title = "Select Definition File"
      If Ofd.ShowDialog = DialogResult.OK Then
        Dim Xmd As New Xml.XmlDocument
        Xmd.Load(Ofd.FileName)
        Xmd.Normalize()
        Dim Exp As Xml.XmlElement = Xmd.DocumentElement
        Dim Bck = 0
        Dim Lay = 0
        Dim Key = 0
        '=== CREATE LAYERS
        Using Tm = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          Dim Ltt As Adb.LayerTable = SupExtDatabase.ActDbs.LayerTableId.GetObject(Adb.OpenMode.ForWrite)
          ' Each LayerDefinition supplies Name, Color and LineStyleName children. A layer is added
          ' only when its name is not already in the table, so existing layers keep their
          ' settings.
          Dim Lyts As Xml.XmlNodeList = Exp.GetElementsByTagName("LayerDefinition")
          For Each Nod As Xml.XmlNode In Lyts
            Dim Nam As String = ""
            Dim Clr As String = ""
            Dim Lst As String = "Continuous"
            For Each NodTo As Xml.XmlNode In Nod.ChildNodes
              If NodTo.Name = "Name" Then
                Nam = NodTo.FirstChild.Value
              ElseIf NodTo.Name = "Color" Then
                Clr = NodTo.FirstChild.Value
              ElseIf NodTo.Name = "LineStyleName" Then
                If NodTo.FirstChild.Value <> "Solid" Then
                  Lst = NodTo.FirstChild.Value
                End If
              End If
            Next
            If Not Ltt.Has(Nam) Then
              Dim oId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, Nam, -1)
              Dim Ltr As Adb.LayerTableRecord = oId.GetObject(Adb.OpenMode.ForWrite)
              If DNS.GenStrings.IsValid(Clr) Then
                ' The Color text is read as hex by prefixing "#" for FromHtml, so FF0000 becomes
                ' #FF0000, which is red.
                Dim SDC = System.Drawing.ColorTranslator.FromHtml("#" & Clr)
                Ltr.Color = SupExtColor.System2Color(SDC)
              End If
            End If
            ' Lay counts every layer definition read, including names that already existed.
            Lay += 1
          Next
          '=== CREATE BLOCKS
          Dim Bcss As Xml.XmlNodeList = Exp.GetElementsByTagName("SymbolDefinition")
          For Each Nod As Xml.XmlNode In Bcss
            ' Each SymbolDefinition becomes a block named by its Name attribute. The Arc and Line
            ' elements inside its Component children become entities of that block.
            Dim Nam As String = Nod.Attributes("Name").Value
            Dim Bid = SupExtDatabase.BlockAdd(SupExtDatabase.ActDbs, Nam)
            Dim Btr As Adb.BlockTableRecord = Bid.GetObject(Adb.OpenMode.ForWrite)
            For Each NodTo As Xml.XmlNode In Nod.ChildNodes
              If NodTo.Name = "Component" Then
                For Each NodTr As Xml.XmlNode In NodTo.ChildNodes
                  Select Case NodTr.Name
                    Case "Arc"
                      '=== Get the components
                      Dim Pnt = New Adg.Point3d
                      Dim Rad As Double = 0
                      Dim SAn As Double = 0
                      Dim EAn As Double = 0
                      Dim Sdl As Double = 0
                      For Each NodOb As Xml.XmlNode In NodTr.ChildNodes
                        If NodOb.Name = "Location" Then
                          ' The X and Y attribute strings are read with a dot as the decimal separator.
                          Pnt = New Adg.Point3d(Double.Parse(NodOb.Attributes("X").Value, Globalization.CultureInfo.InvariantCulture), Double.Parse(NodOb.Attributes("Y").Value, Globalization.CultureInfo.InvariantCulture), 0)
                        ElseIf NodOb.Name = "Radius" Then
                          Rad = Double.Parse(NodOb.FirstChild.Value, Globalization.CultureInfo.InvariantCulture)
                        ElseIf NodOb.Name = "StartAngle" Then
                          SAn = DNS.GenStrings.ToDouble(NodOb.FirstChild.Value)
                        ElseIf NodOb.Name = "DeltaAngle" Then
                          Sdl = DNS.GenStrings.ToDouble(NodOb.FirstChild.Value)
                        ElseIf NodOb.Name = "EndAngle" Then
                          EAn = DNS.GenStrings.ToDouble(NodOb.FirstChild.Value)
                        End If
                      Next
                      '=== Create it
                      If DNS.GenDouble.FuzzEqual(Sdl, 360.0, 0.0001) Then
                        Dim circ = SupExtBlockRec.AddCircle(Btr, Pnt, Rad).GetObject(Adb.OpenMode.ForWrite)
                      Else
                        ' With no EndAngle but a DeltaAngle, the end is built from start plus
                        ' delta, and for a negative delta the two are then swapped. StartAngle 30
                        ' and DeltaAngle -90 therefore give an arc passed from -60 to 30 degrees,
                        ' converted to radians.
                        If EAn.Equals(0.0) And Sdl.Equals(0.0) = False Then
                          EAn = SAn + Sdl
                          If Sdl < 0 Then DNS.GenSystem.SwapWith(EAn, SAn)
                        End If
                        Dim arc = SupExtBlockRec.AddArc(Btr, Pnt, Rad, DNS.GenDouble.ToRadians(SAn), DNS.GenDouble.ToRadians(EAn))
                      End If
                    Case "Line"
                      ' A Line takes its end points from its first and last child nodes, each with
                      ' X and Y attributes. Z is always 0.
                      Dim nod1 As Xml.XmlNode = NodTr.FirstChild
                      Dim nod2 As Xml.XmlNode = NodTr.LastChild
                      Dim p1 = New Adg.Point3d(Double.Parse(nod1.Attributes("X").Value, Globalization.CultureInfo.InvariantCulture), Double.Parse(nod1.Attributes("Y").Value, Globalization.CultureInfo.InvariantCulture), 0)
                      Dim p2 = New Adg.Point3d(Double.Parse(nod2.Attributes("X").Value, Globalization.CultureInfo.InvariantCulture), Double.Parse(nod2.Attributes("Y").Value, Globalization.CultureInfo.InvariantCulture), 0)
                      Dim line = SupExtBlockRec.AddLine(Btr, p1, p2).GetObject(Adb.OpenMode.ForWrite)
                  End Select
                Next
              End If
            Next
            Bck += 1
          Next
          '=== CREATE KEYS
          Dim Pfds As Xml.XmlNodeList = Exp.GetElementsByTagName("PointFeatureDefinition")
          ' Keys are made only when point features exist. The key set is named after the file
          ' without its extension and is reused if it already exists.
          If Pfds.Count > 0 Then
            Dim Fnm As String = IO.Path.GetFileNameWithoutExtension(Ofd.FileName)
            Dim oTk As Autodesk.Civil.DatabaseServices.PointDescriptionKeySetCollection
            oTk = Autodesk.Civil.DatabaseServices.PointDescriptionKeySetCollection.GetPointDescriptionKeySets(SupExtDatabase.ActDbs)
            If oTk.Contains(Fnm) = False Then oTk.Add(Fnm)
            Dim oId As Adb.ObjectId = oTk(Fnm)
            Dim [Set] As Autodesk.Civil.DatabaseServices.PointDescriptionKeySet = oId.GetObject(Adb.OpenMode.ForWrite)
            For Each Nod As Xml.XmlNode In Pfds
              Dim Cod As String = Nod.Attributes("Code").Value
              Dim Lyr As String = Nod.Attributes("Layer").Value
              Dim oPk As Autodesk.Civil.DatabaseServices.PointDescriptionKey = Nothing
              ' A code already in the set is reused and only its layer is reset, so importing the
              ' same file twice updates keys instead of duplicating them.
              If [Set].Contains(Cod) = False Then [Set].Add(Cod)
              oPk = [Set].Item(Cod).GetObject(Adb.OpenMode.ForWrite)
              oPk.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, Lyr, -1)
              Key += 1
            Next
          End If
          ' Layers, blocks and keys are committed together. The counts echoed below include
          ' definitions that matched existing items.
          Tm.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Imported {0} Layers, {1} Blocks, {2} Keys", Lay, Bck, Key), True)
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Multiplies a typed value by the factor between an alternate unit and the drawing's unit, then
  ''' sends the result as command input.
  ''' </summary>
  Public Sub UnitConvert()
    '==== Get the alternate unit
    Dim cUn As Integer = Project.SystemDetails("").UniVal
    Dim opo = New Ade.PromptIntegerOptions("DS> Alternate Units:")
    ' The alternate unit defaults to the last code used, or to the drawing's unit when none is
    ' stored.
    opo.DefaultValue = DNS.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "AltUni", cUn)
    Dim pti = SupExtEditor.ActEdt.GetInteger(opo)
    If pti.Status = Ade.PromptStatus.OK Then
      DNS.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "AltUni", pti.Value)
      ' UnitScale receives the alternate unit first and the drawing unit second.
      Dim scF = SupExtUnits.UnitScale(pti.Value, cUn)
      SupExtEditor.EchoString(SupExtEditor.ActEdt, ">>DS> Resulting Scale Factor: " & scF.ToString, True)

      Dim opo2 = New Ade.PromptDoubleOptions(vbCrLf & "DS> Convert Value:")
      Dim ppr = SupExtEditor.ActEdt.GetDouble(opo2)
      If ppr.Status = Ade.PromptStatus.OK Then
        ' The product is formatted with a dot decimal and ended with a carriage return before
        ' SendCommand. With factor 0.3048 and value 10, the text sent is "3.048".
        Dim Rst = ppr.Value * scF
        Dim Fin = Rst.ToString(Globalization.CultureInfo.InvariantCulture) & vbCr
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, Fin, False, True, True)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Loops over options that step through, restore or build named views tied to view frames,
  ''' optionally align the UCS to each restored view, or return to a world UCS.
  ''' </summary>
  Public Sub ViewFrameViews()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Const _Section = "GenFrmVue"
    Dim SetUcs As Boolean = DNS.GenRegistry.RegGetValue("C3DTools", _Section, "SetUcs", False)
    Dim Ending As Boolean = False
    ' Each pass echoes the current view name and the UCS flag. The loop ends only on eXit or
    ' Cancel.
    Do Until Ending = True
      SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Current:{0}, Ucs:{1}", CurVueNam, SetUcs.ToString), True)
      Dim pko = New Ade.PromptKeywordOptions(vbCrLf & "DS> Options: ")
      pko.Keywords.Add("Previous")
      pko.Keywords.Add("Next")
      pko.Keywords.Add("Restore")
      pko.Keywords.Add("Set")
      pko.Keywords.Add("Ucs")
      pko.Keywords.Add("World")
      pko.Keywords.Add("eXit")
      pko.AllowNone = True
      ' The last option chosen becomes the default on the next pass, saved as PriOpt.
      pko.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", _Section, "PriOpt", "Set")
      Dim pkr = SupExtEditor.ActEdt.GetKeywords(pko)
      If pkr.Status = Ade.PromptStatus.OK Then
        DNS.GenRegistry.RegPutValue("C3DTools", _Section, "PriOpt", pkr.StringResult)
        Select Case pkr.StringResult
          Case "Previous"
            ' Previous and Next need a current name, from Restore or an earlier step, that is
            ' present in the sorted list of views.
            If DNS.GenStrings.IsValid(CurVueNam) Then
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Moving From [" & CurVueNam & "].", True)
              Using Tm = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim VueNms = SupExtDatabase.ViewList(SupExtDatabase.ActDbs)
                DNS.GenStrings.SortNumericAlpha(VueNms)
                If VueNms.Contains(CurVueNam) Then
                  Dim CurIdx = VueNms.IndexOf(CurVueNam)
                  ' Stepping wraps around. With views A, B and C, Previous from A gives C, and
                  ' Next from C gives A.
                  If CurIdx = 0 Then
                    CurVueNam = VueNms(VueNms.Count - 1)
                  Else
                    CurVueNam = VueNms(CurIdx - 1)
                  End If
                  Dim VueTbl As Adb.ViewTable = SupExtDatabase.ActDbs.ViewTableId.GetObject(Adb.OpenMode.ForRead)
                  If VueTbl.Has(CurVueNam) Then
                    Dim VueTre As Adb.ViewTableRecord = VueTbl(CurVueNam).GetObject(Adb.OpenMode.ForWrite)
                    SupExtEditor.ActEdt.SetCurrentView(VueTre)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> View [" & CurVueNam & "] Restored.", True)
                  End If
                End If
                Tm.Commit()
              End Using
              ' With the flag on, UCS View is run with command echo off, aligning the UCS to the
              ' view just restored. Echo is set back to 1 afterwards.
              If SetUcs Then
                Acd.SetSystemVariable("CMDECHO", 0)
                Using rsb As New Adb.ResultBuffer
                  rsb.Add(New Adb.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_UCS"))
                  rsb.Add(New Adb.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_V"))
                  rsb.Add(New Adb.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ""))
                  SupExtEditor.RunCommand(rsb)
                End Using
                Acd.SetSystemVariable("CMDECHO", 1)
              End If
            End If

          Case "Next"
            ' This mirrors Previous in the forward direction, with the same wrap and UCS step.
            If DNS.GenStrings.IsValid(CurVueNam) Then
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Moving From [" & CurVueNam & "].", True)
              Using Tm = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim VueNms = SupExtDatabase.ViewList(SupExtDatabase.ActDbs)
                DNS.GenStrings.SortNumericAlpha(VueNms)
                If VueNms.Contains(CurVueNam) Then
                  Dim CurIdx = VueNms.IndexOf(CurVueNam)
                  If CurIdx = VueNms.Count - 1 Then
                    CurVueNam = VueNms(0)
                  Else
                    CurVueNam = VueNms(CurIdx + 1)
                  End If
                  Dim VueTbl As Adb.ViewTable = SupExtDatabase.ActDbs.ViewTableId.GetObject(Adb.OpenMode.ForRead)
                  If VueTbl.Has(CurVueNam) Then
                    Dim VueTre As Adb.ViewTableRecord = VueTbl(CurVueNam).GetObject(Adb.OpenMode.ForWrite)
                    SupExtEditor.ActEdt.SetCurrentView(VueTre)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> View [" & CurVueNam & "] Restored.", True)
                  End If

                End If
                Tm.Commit()
              End Using
              If SetUcs Then
                Acd.SetSystemVariable("CMDECHO", 0)
                Using rsb As New Adb.ResultBuffer
                  rsb.Add(New Adb.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_UCS"))
                  rsb.Add(New Adb.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_V"))
                  rsb.Add(New Adb.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ""))
                  SupExtEditor.RunCommand(rsb)
                End Using
                Acd.SetSystemVariable("CMDECHO", 1)
              End If
            End If

          Case "Restore"
            Dim peo = New Ade.PromptEntityOptions(vbLf & "DS> Select ViewFrame: ")
            peo.SetRejectMessage(vbLf & "DS> Selection Error !")
            ' Only view frames can be picked. The view restored is the one whose name equals the
            ' frame's name, the same name that Set gives it.
            peo.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.ViewFrame), True)
            Dim per = SupExtEditor.ActEdt.GetEntity(peo)
            If per.Status = Ade.PromptStatus.OK Then
              Using Tm = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim ViewFrm As Autodesk.Civil.DatabaseServices.ViewFrame = per.ObjectId.GetObject(Adb.OpenMode.ForWrite)
                CurVueNam = ViewFrm.Name
                Dim VueTbl As Adb.ViewTable = SupExtDatabase.ActDbs.ViewTableId.GetObject(Adb.OpenMode.ForRead)
                If VueTbl.Has(CurVueNam) Then
                  Dim VueTre As Adb.ViewTableRecord = VueTbl(CurVueNam).GetObject(Adb.OpenMode.ForWrite)
                  SupExtEditor.ActEdt.SetCurrentView(VueTre)
                  SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> View [" & CurVueNam & "] Restored.", True)
                Else
                  SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> View [" & CurVueNam & "] Not Found !!!", True)
                End If
                Tm.Commit()
              End Using
              If SetUcs Then
                Acd.SetSystemVariable("CMDECHO", 0)
                Using rsb As New Adb.ResultBuffer
                  rsb.Add(New Adb.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_UCS"))
                  rsb.Add(New Adb.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "_V"))
                  rsb.Add(New Adb.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ""))
                  SupExtEditor.RunCommand(rsb)
                End Using
                Acd.SetSystemVariable("CMDECHO", 1)
              End If
            End If

          Case "Set"
            Dim Frms As New List(Of Adb.TypedValue)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select ViewFrame Objects", True)
            Frms.Add(New Adb.TypedValue(Adb.DxfCode.Start, "AECC_VIEWFRAME"))
            Dim Filt = New Ade.SelectionFilter(Frms.ToArray)
            Dim Pssr As Ade.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Filt)
            If Pssr.Status = Ade.PromptStatus.OK Then
              '=== Loop the frames
              Dim cnt As Integer = 0
              Using Tm = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim Vtl As Adb.ViewTable = SupExtDatabase.ActDbs.ViewTableId.GetObject(Adb.OpenMode.ForRead)
                For Each oId In Pssr.Value.GetObjectIds
                  Dim ViewFrm As Autodesk.Civil.DatabaseServices.ViewFrame = oId.GetObject(Adb.OpenMode.ForWrite)
                  ' Each frame's rectangle points go to SetByRectangle for a view record named
                  ' after the frame. A missing record is created, so running Set again updates
                  ' views in place.
                  Dim Rct As List(Of Adg.Point3d) = CivCommon.RectPoints(ViewFrm)
                  Dim VnNm As String = ViewFrm.Name
                  Dim VtId As Adb.ObjectId = Adb.ObjectId.Null
                  Dim VtTr As Adb.ViewTableRecord = Nothing
                  If Vtl.Has(VnNm) Then
                    VtTr = Vtl(VnNm).GetObject(Adb.OpenMode.ForWrite)
                  Else
                    VtTr = New Adb.ViewTableRecord
                    VtTr.Name = VnNm
                    ' The view table is opened for write only when a new record has to be added.
                    Vtl.UpgradeOpen()
                    Vtl.Add(VtTr)
                    Tm.AddNewlyCreatedDBObject(VtTr, True)
                  End If
                  '=== Calculate the view
                  SupExtViews.SetByRectangle(VtTr, Rct)
                  SupExtEditor.SetStatus(SupExtEditor.ActEdt, "DS> View [" & VnNm & "] Set")
                  cnt += 1
                Next
                Tm.Commit()
              End Using
              SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & cnt & ") Views Created/Updated.", True)
            End If

          ' Ucs only flips the flag and saves it. It does not change the current view.
          Case "Ucs" : SetUcs = Not SetUcs
            DNS.GenRegistry.RegPutValue("C3DTools", _Section, "SetUcs", SetUcs)

          Case "World"
            '=== tried a bunch of .IdentityMatrix3d but didn't work
            Using Tm = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
              ' World clears the view twist and sets the view's UCS to world, then makes that view
              ' current. It then builds a UCS at the view target whose Z axis is the negated view
              ' direction, with X from GetPerpendicularVector and Y as the cross product.
              Dim UnstView = SupExtEditor.ActEdt.GetCurrentView
              UnstView.ViewTwist = 0
              UnstView.SetUcsToWorld()
              SupExtEditor.ActEdt().SetCurrentView(UnstView)
              Dim Vec = UnstView.ViewDirection
              Dim Xsb As Adg.Vector3d = Vec.GetPerpendicularVector
              Dim Ysb As Adg.Vector3d = Vec.Negate.CrossProduct(Xsb)
              Dim NewUcs As Adg.Matrix3d = Adg.Matrix3d.AlignCoordinateSystem(Adg.Point3d.Origin,
                Adg.Vector3d.XAxis, Adg.Vector3d.YAxis, Adg.Vector3d.ZAxis,
                UnstView.Target, Xsb, Ysb, Vec.Negate)
              SupExtEditor.ActEdt.CurrentUserCoordinateSystem = NewUcs
              Tm.Commit()
            End Using
            ' The snap angle is zeroed and the drawing zoomed to extents after the UCS change.
            Acd.SetSystemVariable("SNAPANG", 0.0)
            '=== Ref SupExtentEditor.Zoom
            SupExtEditor.ZoomExtents(SupExtEditor.ActEdt)

          Case "eXit"
            Ending = True
        End Select
      ElseIf pkr.Status = Ade.PromptStatus.Cancel Then
        Ending = True
      End If
    Loop
  End Sub


End Module
