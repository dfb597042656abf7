' Implements two AutoCAD commands that work on lightweight polyline contours. The first manages
' groups whose dictionary names carry a "DSCG_" prefix. The second assigns stepped elevations and
' major or minor layers to polylines crossed by a two-point fence. Both commands seed their
' prompts from values stored in the registry under "C3DTools" and write those values back after
' the user makes a valid choice. Each branch that touches the drawing works inside one transaction
' on the active database and commits it at the end.
Imports System.Windows.Forms
Imports AcadSupp
Imports AcadSupp.SupExtDatabase
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module PlcCmdUtils

  ''' <summary>
  ''' Only a keyword answer continues; a picked point, an empty reply or a cancel ends the command
  ''' without doing anything.
  ''' </summary>
  Public Sub ContourGroup()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Const PlcPth As String = "PlcGrpCmd"
    'Get the Option
    Dim Opt1 As New PromptPointOptions(vbCrLf & "DS> Option")
    Opt1.Keywords.Add("Add")
    Opt1.Keywords.Add("Highlight")
    Opt1.Keywords.Add("List")
    Opt1.Keywords.Add("Report")
    Opt1.Keywords.Add("Ungroup")
    Opt1.Keywords.Add("Zoom")
    ' The default keyword is the option used last time, read from the registry, or "Add" when
    ' nothing has been stored yet.
    Opt1.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", PlcPth, "PriOpt", "Add")
    Opt1.AllowNone = True
    Dim Pt1 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(Opt1)
    If Pt1.Status <> PromptStatus.Keyword Then Exit Sub
    ' The option is saved before any group name is asked for, so it is remembered even if a later
    ' prompt is cancelled.
    DotNetSupp.GenRegistry.RegPutValue("C3DTools", PlcPth, "PriOpt", Pt1.StringResult)
    Select Case Pt1.StringResult
      Case "Add"
        'Get the Name
        Dim GNamOpt As New PromptStringOptions(vbCrLf & "DS> Group Name:")
        Dim GNamRes As PromptResult = SupExtEditor.ActEdt.GetString(GNamOpt)
        If GNamRes.Status <> PromptStatus.OK Then Exit Select 'Jump to End Select
        'Get the Selection Set
        Dim Flt As SelectionFilter = New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "LWPOLYLINE")})
        Dim PrSSet As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Flt)
        If PrSSet.Status <> PromptStatus.OK Then Exit Select 'Jump to End Select
        ' The prefix keeps contour groups apart from other groups in the drawing; for example, the
        ' name "Site" is stored as "DSCG_Site".
        Dim GrpNam As String = "DSCG_" & GNamRes.StringResult
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
          Dim GDict As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
          ' When the name already exists, nothing is added and the existing group keeps its
          ' members; the transaction is still committed.
          If Not SupExtGroup.Includes(GDict, GrpNam) Then
            Using NGrp As Group = New Group("Added: " & Now.ToString, True)
              ' The group is placed in the group dictionary and registered with the transaction
              ' before members are appended, because a group must be database-resident before
              ' entities can be added to it.
              GDict.SetAt(GrpNam, NGrp)
              Trans.AddNewlyCreatedDBObject(NGrp, True)
              SupExtGroup.AddObjectIds(NGrp, PrSSet.Value.GetObjectIds)
            End Using
          End If
          Trans.Commit()
        End Using
      Case "Highlight"
        'Get the Name
        Dim GNamOpt As New PromptStringOptions(vbCrLf & "DS> Group Name:")
        Dim GNamRes As PromptResult = SupExtEditor.ActEdt.GetString(GNamOpt)
        If GNamRes.Status = PromptStatus.OK Then
          Dim GrpNam As String = "DSCG_" & GNamRes.StringResult
          Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' GroupByName is only called once the prefixed name has been found in GroupList, so an
            ' unknown name silently does nothing.
            If DotNetSupp.GenStrings.Contains(SupExtGroup.GroupList, GrpNam, True) Then
              Dim GGrp As Group = SupExtGroup.GroupByName(GrpNam)
              GGrp.SetHighlight(True)
            End If
            Trans.Commit()
          End Using
        End If
      Case "List"
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
          Dim ListGrps As List(Of String) = SupExtGroup.GroupList
          Using DGrid As New DataGridView
            DGrid.Tag = "Contour Groups"
            DGrid.AllowUserToAddRows = False
            DGrid.RowHeadersVisible = False
            DGrid.Columns.Add("COL000", "Name")
            DGrid.Columns.Add("COL001", "Count")
            For Each GrpNam As String In ListGrps
              ' Only prefixed groups are listed, and Substring(5) strips "DSCG_", so "DSCG_Site"
              ' is shown as "Site".
              If GrpNam.StartsWith("DSCG_") Then
                Dim CGrp As Group = SupExtGroup.GroupByName(GrpNam)
                Dim NumEnts As Integer = CGrp.NumEntities
                DGrid.Rows.Add(New Object() {GrpNam.Substring(5), NumEnts})
              End If
            Next
            ' Rows are sorted ascending on the name column before being printed.
            SupExtDataGrid.Sort(DGrid, 0, "A")
            SupExtDataGrid.PromptOutput(DGrid)
          End Using
          Trans.Commit()
        End Using
      Case "Report"
        'Get the Name
        Dim GNamOpt As New PromptStringOptions(vbCrLf & "DS> Group Name:")
        Dim GNamRes As PromptResult = SupExtEditor.ActEdt.GetString(GNamOpt)
        If GNamRes.Status = PromptStatus.OK Then
          Dim GrpNam As String = "DSCG_" & GNamRes.StringResult
          Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            If DotNetSupp.GenStrings.Contains(SupExtGroup.GroupList, GrpNam, True) Then
              Using DGrid As New DataGridView
                DGrid.Tag = GNamRes.StringResult
                DGrid.AllowUserToAddRows = False
                DGrid.RowHeadersVisible = False
                DGrid.Columns.Add("COL000", "Handle")
                DGrid.Columns.Add("COL001", "Elevation")
                DGrid.Columns(1).DefaultCellStyle.Format = "0.00"
                DGrid.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGrid.Columns.Add("COL002", "Area")
                DGrid.Columns(2).DefaultCellStyle.Format = "0.0000"
                DGrid.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                'Get the Actual Group
                Dim CntGrp As Group = SupExtGroup.GroupByName(GrpNam)
                ' Members are read as Polyline, which matches the LWPOLYLINE filter applied by
                ' Add.
                Dim MbrLst As New List(Of ObjectId)(CntGrp.GetAllEntityIds)
                For Each MbrId As ObjectId In MbrLst
                  Dim CurPlin As Polyline = MbrId.GetObject(OpenMode.ForRead)
                  ' The handle is shown in hexadecimal, the same form AutoCAD uses for handles.
                  DGrid.Rows.Add(New Object() {MbrId.Handle.Value.ToString("X"), CurPlin.Elevation, CurPlin.Area})
                Next
                ' Sorting descending on column 1 puts the highest contour elevation first.
                SupExtDataGrid.Sort(DGrid, 1, "D")
                SupExtDataGrid.PromptOutput(DGrid)
              End Using
            End If
            Trans.Commit()
          End Using
        End If
      Case "Zoom"
        'Get the Name
        Dim GNamOpt As New PromptStringOptions(vbCrLf & "DS> Group Name:")
        Dim GNamRes As PromptResult = SupExtEditor.ActEdt.GetString(GNamOpt)
        If GNamRes.Status = PromptStatus.OK Then
          Dim GrpNam As String = "DSCG_" & GNamRes.StringResult
          Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            If DotNetSupp.GenStrings.Contains(SupExtGroup.GroupList, GrpNam, True) Then
              'Create a 3DExtents var
              Dim ExtObj As Extents3d = New Extents3d
              'Get the Actual Group
              Dim CntGrp As Group = SupExtGroup.GroupByName(GrpNam)
              Dim MbrLst As New List(Of ObjectId)(CntGrp.GetAllEntityIds)
              For Each MbrId As ObjectId In MbrLst
                Dim CPlin As Polyline = MbrId.GetObject(OpenMode.ForRead)
                ExtObj.AddExtents(CPlin.GeometricExtents)
              Next
              If SupExtExtents3d.IsValid(ExtObj) Then
                SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, ExtObj.MinPoint, ExtObj.MaxPoint, 0.05F)
              End If
            End If
            Trans.Commit()
          End Using
        End If
      Case "Ungroup"
        'Get the Name
        Dim GNamOpt As New PromptStringOptions(vbCrLf & "DS> Group Name:")
        Dim GNamRes As PromptResult = SupExtEditor.ActEdt.GetString(GNamOpt)
        If GNamRes.Status <> PromptStatus.OK Then Exit Select 'Jump to End Select
        Dim GrpNam As String = "DSCG_" & GNamRes.StringResult
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
          If DotNetSupp.GenStrings.Contains(SupExtGroup.GroupList, GrpNam, True) Then
            Dim GGrp As Group = SupExtGroup.GroupByName(GrpNam)
            ' Only the group object is erased; its member polylines stay in the drawing.
            GGrp.Erase()
          End If
          Trans.Commit()
        End Using
      Case Else
    End Select
  End Sub

  ''' <summary>
  ''' Loops so the user can change direction, interval or layers before picking the fence; the
  ''' settings are only saved once a fence and a first elevation have been given.
  ''' </summary>
  Public Sub SetElevations()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Const PlcPth As String = "PlcSetElv"
    Dim PrcDir As String = DotNetSupp.GenRegistry.RegGetValue("C3DTools", PlcPth, "PrcDir", "Up")
    Dim PrcInt As Double = DotNetSupp.GenRegistry.RegGetValue("C3DTools", PlcPth, "PrcInt", 2.0)
    Dim LayMaj As String = DotNetSupp.GenRegistry.RegGetValue("C3DTools", PlcPth, "LayMaj", "CONTMAJ")
    Dim LayMin As String = DotNetSupp.GenRegistry.RegGetValue("C3DTools", PlcPth, "LayMin", "CONTMIN")
    ' Keyword answers keep the loop running, a successful fence runs once, and any cancel ends the
    ' command.
    Dim AllDone As Boolean = False
    While Not AllDone
      SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Direction:{0}, Interval:{1}, Major:{2}, Minor:{3}", PrcDir, PrcInt.ToString("0.00"), LayMaj, LayMin), True)
      Dim Opt1 As New PromptPointOptions(vbCrLf & "DS> Pick 1st Point or")
      Opt1.Keywords.Add("Direction")
      Opt1.Keywords.Add("Interval")
      Opt1.Keywords.Add("Layers")
      Dim rs1 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(Opt1)
      If rs1.Status = PromptStatus.Keyword Then
        Select Case rs1.StringResult
          Case "Direction"
            ' Each Direction keyword flips between "Up" and "Down".
            PrcDir = IIf(PrcDir = "Up", "Down", "Up")
          Case "Interval"
            Dim IntOpt As New PromptDoubleOptions(vbCrLf & "DS> Contour Interval:")
            IntOpt.AllowNone = True
            IntOpt.DefaultValue = PrcInt
            Dim IntRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(IntOpt)
            ' Cancelling the interval prompt ends the command without saving anything.
            If IntRes.Status = PromptStatus.OK Then PrcInt = IntRes.Value Else AllDone = True
          Case "Layers"
            ' Set first so that a cancel at either layer prompt ends the loop; it is cleared only
            ' when both layer names are answered.
            AllDone = True 'Set this on default
            Dim MajOpt As New PromptStringOptions(vbCrLf & "DS> Major Contour Layer:")
            MajOpt.DefaultValue = LayMaj
            Dim MajRes As PromptResult = SupExtEditor.ActEdt.GetString(MajOpt)
            If MajRes.Status = PromptStatus.OK Then
              Dim MinOpt As New PromptStringOptions(vbCrLf & "DS> Minor Contour Layer:")
              MinOpt.DefaultValue = LayMin
              Dim MinRes As PromptResult = SupExtEditor.ActEdt.GetString(MinOpt)
              If MinRes.Status = PromptStatus.OK Then
                LayMaj = MajRes.StringResult
                LayMin = MinRes.StringResult
                AllDone = False
              End If
            End If
          Case Else
        End Select
      ElseIf rs1.Status = PromptStatus.OK Then
        ' Set here so the loop finishes after this one fence is processed.
        AllDone = True 'Permanently Set this
        Dim PtBOpt As New PromptPointOptions(vbCrLf & "DS> Pick 2nd Point: ")
        PtBOpt.UseBasePoint = True
        PtBOpt.BasePoint = rs1.Value
        Dim rs2 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PtBOpt)
        ' Leaving here skips the registry writes, so the changed settings are lost.
        If rs2.Status <> PromptStatus.OK Then Exit While
        'Get the first elevation
        Dim FiElvOpt As New PromptDoubleOptions(vbCrLf & "DS> First Elevation:")
        Dim FiElvRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(FiElvOpt)
        If FiElvRes.Status <> PromptStatus.OK Then Exit While
        'Set the Registry Values
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", PlcPth, "PrcDir", PrcDir)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", PlcPth, "PrcInt", PrcInt)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", PlcPth, "LayMaj", LayMaj)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", PlcPth, "LayMin", LayMin)
        'Get the Major Interval
        Dim MajMod As Double = PrcInt * 5
        ' MinMod is the running elevation and starts at the first elevation entered.
        Dim MinMod As Double = FiElvRes.Value
        Dim SelPnts As Dictionary(Of Point3d, ObjectId) = New Dictionary(Of Point3d, ObjectId)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
          ' Elevations are handed out in the dictionary's enumeration order, so each successive
          ' crossed polyline receives the next step.
          SelPnts = SupExtEditor.FencePoints(SupExtEditor.ActEdt, rs1.Value, rs2.Value, "LWPOLYLINE")
          If SelPnts.Count > 0 Then
            For Each KVP As KeyValuePair(Of Point3d, ObjectId) In SelPnts
              Dim ContVal As Polyline = KVP.Value.GetObject(OpenMode.ForWrite)
              Dim ContPln As Polyline = ContVal
              ' Decimal Mod avoids floating remainders, and the MajMod <> 0 test prevents a
              ' Decimal division by zero. For example, with a first elevation of 100, an interval
              ' of 2 and direction Up, 100 Mod 10 = 0 gives the major layer, 102 through 108 give
              ' the minor layer, and 110 gives the major layer again.
              ContPln.LayerId = SupExtDatabase.LayerAdd(ActDbs, IIf(MajMod <> 0 AndAlso CDec(MinMod) Mod CDec(MajMod) = 0, LayMaj, LayMin), -1)
              ' Color index 256 is ByLayer, so the polyline takes the color of the layer just
              ' assigned.
              ContVal.ColorIndex = 256
              ContVal.Elevation = MinMod
              'Set the Next Min Value
              If PrcDir.StartsWith("U") Then '=Up
                MinMod += PrcInt
              Else '=Down
                MinMod -= PrcInt
              End If
            Next
          End If
          Trans.Commit()
        End Using
      Else
        ' Any other status, such as a cancel, ends the command.
        AllDone = True
      End If
    End While
  End Sub
End Module
