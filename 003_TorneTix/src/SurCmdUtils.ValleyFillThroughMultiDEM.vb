' Four Civil 3D command routines live here, and each is driven by editor prompts or a file dialog.
' ValleyFill walks a stream centerline at a chosen interval and draws, at each station, a cross
' line between two points where rays cast sideways meet the ground surface. Import, MultiCommands
' and MultiDEM bring surface files into the drawing, or rebuild and snapshot the selected
' surfaces. The last interval and option are kept in the registry under "C3DTools", so they become
' the next run's defaults. Database changes are made inside one transaction that is committed at
' the end of the command.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Acap = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp

Partial Public Module SurCmdUtils

  Public Sub ValleyFill()

    Dim Edt As Editor = SupExtEditor.ActEdt()
    Dim CurSpcDwg As BlockTableRecord
    Dim SurInf As Surfaces.SurfaceInfo
    Dim VurVerDwg As Curve
    Dim VurHorDwg As Curve
    Dim BotOff As Double
    Dim ResDbl As Double
    Dim TopOff As Double
    Dim IniPnt As Point3d
    Dim OnlPnt As Point3d
    Dim UpsPnt As Point3d
    Dim DwsPnt As Point3d
    Dim OnlDir As Double
    Dim UpsDir As Double
    Dim DwsDir As Double
    Dim Intrrvl As Double
    Dim VurHorLen As Double
    Dim CstDis As Double
    Dim VerHL As Double
    Dim VerFL As Double
    Dim CtrUss As Double
    Dim CtrDss As Double
    Dim LivBlk As Boolean

    OnlDir = 0.0

    SupExtEditor.SetCommandHelp(Edt, "")

    Dim RegAdr As String = "SurValFil"
    Dim SelTyp(0) As TypedValue
    Dim SelFlt As SelectionFilter

    ' Model space is opened for write inside this transaction so that AddLine can append the cross
    ' lines. Commit runs even when a prompt is cancelled, and in that case nothing has been added.
    Using Adt As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
      CurSpcDwg = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)

      SupExtEditor.EchoString(Edt, "DS> Select Ground Surface ...", True)
      SurInf = Surfaces.EditorSelect()

      If SurInf.ValRes Then
        Dim PnrEnt As PromptEntityOptions
        Dim PerRes As PromptEntityResult
        PnrEnt = New PromptEntityOptions(vbLf & "DS> Select Stream Centerline:")
        PnrEnt.SetRejectMessage("DS> Invalid Object Selected !!!")
        ' Passing True makes the class match exact, so only 3D polylines and feature lines can be
        ' picked.
        PnrEnt.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline3d), True)
        PnrEnt.AddAllowedClass(GetType(FeatureLine), True)
        PerRes = Edt.GetEntity(PnrEnt)

        If PerRes.Status = PromptStatus.OK Then
          Dim PrdOpt As PromptDistanceOptions
          Dim PrdRes As PromptDoubleResult

          PrdOpt = New PromptDistanceOptions(vbCrLf & "DS> Distance Along Interval:")
          ' The default interval comes from the registry and falls back to 10.0 on the first run.
          ' Zero is refused because a zero Step would never move the station loop forward.
          PrdOpt.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", RegAdr, "IntVal", 10.0))
          PrdOpt.AllowNone = True
          PrdOpt.AllowZero = False
          PrdRes = Edt.GetDistance(PrdOpt)
          If PrdRes.Status = PromptStatus.OK Then
            Dim VurHorIni As Curve = Nothing
            ' The interval is saved only after a valid answer, so a cancelled prompt keeps the old
            ' default.
            GenRegistry.RegPutValue("C3DTools", RegAdr, "IntVal", PrdRes.Value)
            ' The object's runtime class name chooses how the curve is read. A feature line gives
            ' its base curve, and any other class leaves VurHorIni as Nothing, so no lines are
            ' drawn.
            Select Case PerRes.ObjectId.ObjectClass.Name
              Case "AcDb3dPolyline"
                VurHorIni = PerRes.ObjectId.GetObject(OpenMode.ForRead)
              Case "AeccDbFeatureLine"
                Dim FeaLin As FeatureLine = PerRes.ObjectId.GetObject(OpenMode.ForRead)
                VurHorIni = FeaLin.BaseCurve
              Case Else
            End Select
            If VurHorIni IsNot Nothing Then
              ' Stations are measured along a flattened copy, so the spacing is horizontal
              ' distance and is not affected by elevation changes.
              Dim VurFlt As Curve = SupExtCurve.Flattened(VurHorIni)
              Dim TotVurLen As Double = SupExtCurve.Length2D(VurFlt)

              ' The surface is activated before the loop makes its Surfaces.Intersection calls and
              ' is deactivated after the loop.
              Surfaces.Activate(SurInf.SurNam)
              ' Stations run from 0 in steps of the interval while they do not exceed the plan
              ' length. For a length of 95 and a step of 10 the stations are 0, 10, … 90, so the
              ' final 5 units get no line.
              For Intrrvl = 0.0 To TotVurLen Step PrdRes.Value
                '									Get Point Along flattened Vertical for calculation purposes
                Dim OnlPntFlt As Point3d = VurFlt.GetPointAtDist(Intrrvl)
                '									Get the closest point to the Flatttened Vertical from the 3DPolyline
                Dim OnlPntOrg As Point3d = VurHorIni.GetClosestPointTo(OnlPntFlt, Vector3d.ZAxis, False)
                '									Determine the direction of the Vertical from the Flattened Line.
                Dim VurDir As Double = SupExtCurve.DirectionAtPoint(VurFlt, OnlPntFlt, 0.01)
                ' Adding 270 and 90 to the centerline direction gives two opposite sideways
                ' bearings. For a direction of 30 these are 300 and 120.
                Dim VurDirOnl As Double = VurDir + 270
                Dim VurDirAlt As Double = VurDir + 90
                '									Get Points at suitable distance from the original point against the Flattened direction
                Dim UsPntFlt As Point3d = SupExtPoint3d.PointPolar(OnlPntOrg, VurDirOnl, 1.0)
                Dim DsPntFlt As Point3d = SupExtPoint3d.PointPolar(OnlPntOrg, VurDirAlt, 1.0)
                Dim UpsPntOrg As Point3d = Surfaces.Intersection(SurInf.SurNam, OnlPntOrg, UsPntFlt)
                Dim DwsPntOrg As Point3d = Surfaces.Intersection(SurInf.SurNam, OnlPntOrg, DsPntFlt)

                ' A line is added only when both intersection points have Z above zero. A station
                ' where either side gives zero or less is skipped.
                If UpsPntOrg.Z > 0 AndAlso DwsPntOrg.Z > 0 Then
                  Dim NwcId As ObjectId

                  ' The line runs from the intersection on one side to the one on the other and is
                  ' appended to model space.
                  NwcId = SupExtBlockRec.AddLine(CurSpcDwg, UpsPntOrg, DwsPntOrg)
                End If
              Next
              Surfaces.Deactivate()
            End If
          End If
        End If
      End If

      Adt.Commit()
    End Using

  End Sub

  Public Sub Import()

    Dim Edt As Editor = SupExtEditor.ActEdt()
    Dim GrdFmt As String
    Dim TinFmt As String

    SupExtEditor.SetCommandHelp(Edt, "")

    Using OpeFnm As OpenFileDialog = New OpenFileDialog()
      OpeFnm.Title = "Select Surface Files"
      ' The dialog filter is built from the list of importable surface formats, and several files
      ' can be chosen at once.
      OpeFnm.Filter = GenSystem.ExtFilters(ComSurFileIO.SurImpFmtList())
      OpeFnm.Multiselect = True
      If OpeFnm.ShowDialog() = DialogResult.OK Then
        Dim CurSpcDwg As BlockTableRecord
        Dim GrdExt() As String
        Dim TinExt() As String
        Dim FilNam As String

        ' Both extension lists are upper-cased to match the upper-cased file extension at the
        ' comparison below, which makes the check case-insensitive.
        GrdFmt = GenSystem.ExtString(GridSupport.GrdImportFilters()).ToUpper()
        TinFmt = GenSystem.ExtString(TinSupport.TinImportFilters()).ToUpper()
        Using Adt As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
          For Each FilNam In OpeFnm.FileNames

            Dim BgnTim As Date = Now()
            ' Each surface is named after its file without the extension.
            Dim SurNam As String = Path.GetFileNameWithoutExtension(FilNam)

            SupExtEditor.EchoString(Edt, "DS> Importing File [" & SurNam & "] ... ", False)
            ' DoEvents lets the echoed message appear before a slow import starts.
            GenSystem.DoEvents()

            Dim FilExt As String = Path.GetExtension(FilNam).ToUpper()
            ' The grid list is checked first, so an extension found in both lists is imported as a
            ' grid. An extension found in neither is echoed and timed, but nothing is imported.
            If GrdFmt.Contains(FilExt) Then
              Surfaces.ImportGrid(FilNam, SurNam, "")
            ElseIf TinFmt.Contains(FilExt) Then
              Surfaces.ImportTin(FilNam, SurNam, "")
            End If
            ' The elapsed time is reported in seconds to four decimals.
            SupExtEditor.EchoString(Edt, "DS> Importing File [" & SurNam & "] ... " & Now.Subtract(BgnTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()
          Next
          Adt.Commit()
        End Using
      End If
    End Using

  End Sub

  Public Sub MultiCommands()

    Dim Edt As Editor = SupExtEditor.ActEdt()
    Dim PrmSel As PromptSelectionResult
    Dim PrmOpt As PromptKeywordOptions
    Dim PrmRes As PromptResult
    Dim SupIds As ObjectIdCollection

    SupExtEditor.SetCommandHelp(Edt, "")

    Dim RegAdr As String = "SurMulCmd"
    Dim SelTyp As New List(Of TypedValue)()
    Dim SelFlt As SelectionFilter

    ' The DXF start-name filter limits the selection to TIN and grid surface entities.
    SelTyp.Add(New TypedValue(DxfCode.Start, "AECC_TIN_SURFACE,AECC_GRID_SURFACE"))
    SelFlt = New SelectionFilter(SelTyp.ToArray())
    PrmSel = Edt.GetSelection(SelFlt)
    If PrmSel.Status = PromptStatus.OK Then
      PrmOpt = New PromptKeywordOptions(vbCrLf & "DS> Option")
      PrmOpt.Keywords.Add("Rebuild") : PrmOpt.Keywords.Add("Snapshot") : PrmOpt.Keywords.Add("Unsnap")
      ' The default keyword is the last choice saved in the registry, or "Rebuild" on the first
      ' run.
      PrmOpt.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", RegAdr, "PriOpt", "Rebuild"))
      PrmRes = Edt.GetKeywords(PrmOpt)
      If PrmRes.Status = PromptStatus.OK Then
        GenRegistry.RegPutValue("C3DTools", RegAdr, "PriOpt", PrmRes.StringResult)
        ' The selected ids are copied once and then handled by whichever option was chosen, each
        ' in its own transaction.
        SupIds = New ObjectIdCollection(PrmSel.Value.GetObjectIds())
        Select Case PrmRes.StringResult
          Case "Rebuild"
            Using Adt As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
              For Each SupId As ObjectId In SupIds
                Dim TinSur As Autodesk.Civil.DatabaseServices.Surface = SupId.GetObject(OpenMode.ForWrite)

                ' The surface is rebuilt before its snapshot, so that an existing snapshot picks
                ' up the rebuilt definition.
                TinSur.Rebuild()
                If TinSur.HasSnapshot Then TinSur.RebuildSnapshot()
              Next
              Adt.Commit()
            End Using
          Case "Snapshot"
            Using Adt As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
              For Each SupId As ObjectId In SupIds
                Dim TinSur As Autodesk.Civil.DatabaseServices.Surface = SupId.GetObject(OpenMode.ForWrite)

                ' A snapshot is created for every selected surface, each opened for write in the
                ' same transaction.
                TinSur.CreateSnapshot()
              Next
              Adt.Commit()
            End Using
          Case "Unsnap"
            Using Adt As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
              For Each SupId As ObjectId In SupIds
                Dim TinSur As Autodesk.Civil.DatabaseServices.Surface = SupId.GetObject(OpenMode.ForWrite)

                TinSur.RemoveSnapshot()
              Next
              Adt.Commit()
            End Using
          Case Else
        End Select
      End If
    End If

  End Sub

  Public Sub MultiDEM()

    Dim SelOpt As PromptKeywordOptions
    Dim SelRes As PromptResult
    Dim SelStr As String

    Using OpeFnm As OpenFileDialog = New OpenFileDialog()
      ' The filter offers the four raster formats combined and also one by one, and several files
      ' can be chosen.
      OpeFnm.Filter = "All Supported Formats|*.asc;*.adf;*.tif;*.dem|" & "ESRI Ascii (*.asc)|*.asc|" & "ESRI Binary (*.adf)|*.adf|" & "GeoTiff (*.tif)|*.tif|" & "USGS DEM (*.dem)|*.dem"
      OpeFnm.Multiselect = True
      If OpeFnm.ShowDialog() = DialogResult.OK Then

        Dim CurDoc As Autodesk.AutoCAD.ApplicationServices.Document = Acap.DocumentManager.MdiActiveDocument
        Dim Edt As Editor = CurDoc.Editor

        ' No default keyword is set, so the user has to pick Combined or Separate.
        SelOpt = New PromptKeywordOptions(vbCrLf & "DS> Import Option:")
        SelOpt.Keywords.Add("Combined")
        SelOpt.Keywords.Add("Separate")
        SelRes = Edt.GetKeywords(SelOpt)
        If SelRes.Status = PromptStatus.OK Then
          Select Case SelRes.StringResult
            Case "Combined"
              ' A new GUID string serves as the name of the combined surface.
              Dim OrgNam As String = Guid.NewGuid.ToString()
              Dim OrgDbs As Database = Acap.DocumentManager.MdiActiveDocument.Database
              Dim ActDwg As CivilDocument
              Dim SurStlNam As ObjectId
              Dim SurSupId As ObjectId
              Dim TinSur As TinSurface

              Using Adt As Transaction = OrgDbs.TransactionManager.StartTransaction()
                ActDwg = CivilApplication.ActiveDocument
                ' The surface uses the drawing's first surface style.
                SurStlNam = ActDwg.Styles.SurfaceStyles(0)
                SurSupId = TinSurface.Create(OrgNam, SurStlNam)
                TinSur = SurSupId.GetObject(OpenMode.ForWrite)
                For Each DemNam As String In OpeFnm.FileNames
                  Edt.WriteMessage(vbLf & "Processing: " & DemNam)
                  ' Each chosen DEM is added as a definition item of the one TIN surface, so all
                  ' files merge into a single surface.
                  TinSur.DEMFilesDefinition.AddDEMFile(DemNam)
                  GenSystem.DoEvents()
                Next
                Adt.Commit()
              End Using
            Case "Separate"
              Dim OrgDbs As Database = Acap.DocumentManager.MdiActiveDocument.Database
              Dim GrdSupId As ObjectId
              Using Adt As Transaction = OrgDbs.TransactionManager.StartTransaction()
                For Each DemNam As String In OpeFnm.FileNames
                  Edt.WriteMessage(vbLf & "Processing: " & DemNam)
                  ' Each DEM file becomes its own grid surface in the active database. The
                  ' returned id is overwritten on each pass.
                  GrdSupId = GridSurface.CreateFromDEM(OrgDbs, DemNam)
                  GenSystem.DoEvents()
                Next
                Adt.Commit()
              End Using
            Case Else
          End Select
        End If
      End If
    End Using

  End Sub

End Module
