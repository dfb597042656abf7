' Provides interactive editing commands for survey figures and polylines in the active drawing.
' Project draws two-point 3D polylines from a base curve down to a surface at a chosen slope.
' RemoveArcs strips arcs, RestoreArcs fits arcs back over dense runs of vertices, Reverse flips
' direction, and Scale resizes a figure to a target area or length. Each command prompts the user,
' remembers its last numeric or keyword answer in the registry as the next default, and edits
' inside a transaction on the active database. Vertex lists are read and written through
' GenFigures.GetData and SetData.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports DotNetSupp
Imports AcadApplication = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Module FigCmdUtils

#Region "Project"

  Sub Project()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    ' Collects the polylines created by the jig loop. They are handed to CivFeature.FeatureAdd
    ' only after the first transaction has committed and the temporary vectors are cleared.
    Dim EnhIDs As New List(Of ObjectId)
    Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      Dim BTRMSpace As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
      Dim SurSInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect
      If SurSInf.ValRes = True Then
        Dim PEOPC As New PromptEntityOptions(vbLf + "DS> Base Object: ")
        PEOPC.SetRejectMessage(vbLf + "DS> Selection Error !")
        Dim PEORC As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PEOPC)
        If PEORC.Status = PromptStatus.OK Then
          Dim PDOPC As New PromptDoubleOptions(vbCrLf + "DS> Percent Slope:")
          ' The registry holds the last slope used, 10.0 the first time; the accepted value is
          ' written back at 37.
          PDOPC.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", "FigPrjSur", "PerSlp", 10.0#))
          Dim PDORC As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PDOPC)
          If PDORC.Status = PromptStatus.OK Then
            Dim Crv As Curve = PEORC.ObjectId.GetObject(OpenMode.ForRead)
            ' Snap settings are saved and zeroed so jig picks are not pulled onto object snaps,
            ' then restored at 63 and 64 once the loop ends.
            Dim OSnap As Integer = AcadApplication.GetSystemVariable("AUTOSNAP")
            Dim OSnpOD As Integer = AcadApplication.GetSystemVariable("OSMODE")
            AcadApplication.SetSystemVariable("AUTOSNAP", 0)
            AcadApplication.SetSystemVariable("OSMODE", 0)
            GenRegistry.RegPutValue("C3DTools", "FigPrjSur", "PerSlp", PDORC.Value)
            Dim DidQuit As Boolean = False
            ' Each pass runs one jig. An OK result adds one polyline from PrjRefPnt to PrjUsePnt;
            ' any other status ends the loop.
            While DidQuit = False
              Dim PrjLin As New Line
              Dim PrjSur As New ProjectJig(PrjLin)
              PrjSur.PrjCrvObj = Crv
              ' A new flattened copy of the base curve is built for each jig and disposed at 60
              ' together with the jig line, so nothing accumulates across passes.
              PrjSur.PrjCrvFlt = SupExtCurve.Flattened(Crv)
              PrjSur.PrjSurNam = SurSInf.SurNam
              PrjSur.PrjUseSlp = PDORC.Value
              If PrjSur.Run = PromptStatus.OK Then
                Dim Pnts As New List(Of Point3d)
                Pnts.Add(PrjSur.PrjRefPnt)
                Pnts.Add(PrjSur.PrjUsePnt)
                Using Poly As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(Pnts), False)
                  Poly.SetDatabaseDefaults()
                  BTRMSpace.AppendEntity(Poly)
                  Trans.AddNewlyCreatedDBObject(Poly, True)
                  EnhIDs.Add(Poly.ObjectId)
                  ' The vector is a temporary screen mark in the polyline's color, removed by
                  ' DrawClear at 72.
                  SupExtEditor.ActEdt.DrawVector(PrjSur.PrjRefPnt, PrjSur.PrjUsePnt, Poly.ColorIndex, False)
                End Using
              Else
                DidQuit = True
              End If
              PrjSur.PrjCrvFlt.Dispose()
              PrjLin.Dispose()
            End While
            AcadApplication.SetSystemVariable("AUTOSNAP", OSnap)
            AcadApplication.SetSystemVariable("OSMODE", OSnpOD)
          End If
        End If
      Else
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Surfaces or Invalid Surface Selected !!!", True)
      End If
      Trans.Commit()
    End Using
    SupExtEditor.DrawClear(SupExtEditor.ActEdt)
    ' Feature conversion runs in its own transaction, after the polylines it receives were
    ' committed by the first.
    Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      For Each ID As ObjectId In EnhIDs
        CivFeature.FeatureAdd(ID, "Common", "Standard", Nothing)
      Next
      Trans.Commit()
    End Using
  End Sub

#End Region

#Region "Remove Arcs"

  Sub RemoveArcs()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    SupExtEditor.ActEdt.WriteMessage(vbLf + "DS> Select Figures ...")

    Dim FilterList As New List(Of TypedValue)
    ' The filter limits selection to these DXF type names; RestoreArcs and Reverse use the same
    ' list.
    FilterList.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Dim Filter As New SelectionFilter(FilterList.ToArray)

    Dim PromptSelectionResult As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Filter)

    If PromptSelectionResult.Status = PromptStatus.OK Then
      Dim PDOPC As New PromptDoubleOptions(vbCrLf + "DS> Middle Ordinate:")
      ' The registry holds the last middle ordinate, 0.25 the first time; the accepted value is
      ' written back at 102.
      PDOPC.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", "FigRemArc", "MidOrd", 0.25))
      Dim PDORC As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PDOPC)
      If PDORC.Status = PromptStatus.OK Then
        GenRegistry.RegPutValue("C3DTools", "FigRemArc", "MidOrd", PDORC.Value)
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          For Each ObjID As ObjectId In PromptSelectionResult.Value.GetObjectIds
            Dim Ent As Entity = Trans.GetObject(ObjID, OpenMode.ForRead)
            Dim V3ds As List(Of Vertex3d) = GenFigures.GetData(Ent)
            ' Figures without bulges are left untouched. The others have their arcs replaced by
            ' Vertex3dList.RemoveArcs using the middle ordinate, and are rewritten.
            If Vertex3dList.HasBulges(V3ds) = True Then
              Vertex3dList.RemoveArcs(V3ds, PDORC.Value)
              GenFigures.SetData(Ent, V3ds)
            End If
          Next
          Trans.Commit()
        End Using
      End If
    End If

  End Sub

#End Region

#Region "Restore Arcs"

  Sub RestoreArcs()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    Dim AppNam As String = "FigResArc"

    SupExtEditor.ActEdt.WriteMessage(vbLf + "DS> Select Figures ...")

    Dim FilterList As New List(Of TypedValue)
    FilterList.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Dim Filter As New SelectionFilter(FilterList.ToArray)

    Dim PSR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Filter)
    Dim CurInd0 As Integer = 0
    If PSR.Status = PromptStatus.OK Then
      Dim Conversions As Integer = 0
      Dim CurInd As Integer = 0
      ' A dense run must span at least 5 point steps (Item2 minus Item1) before an arc fit is
      ' tried.
      Dim MinVert As Integer = 5
      ' Markers are gathered across all figures and drawn only after the transaction commits.
      Dim MarPnts As New List(Of Point3d)
      Dim MarSegs As New List(Of Segment)
      Dim FigIDs As New List(Of ObjectId)(PSR.Value.GetObjectIds)
      Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        For Each ID As ObjectId In FigIDs
          Dim Ent As Entity = Trans.GetObject(ID, OpenMode.ForRead)
          Dim V3ds As List(Of Vertex3d) = GenFigures.GetData(Ent)
          Dim Pnts As List(Of Point3d) = SupExtEntity.Points(Ent, 0)
          Dim PntLen As Double = SupExtPoint3d.Length(Pnts, False)
          ' Appending the second point lets the rotation at 159 still end the list with the new
          ' start and its following point, which is the shape the loop at 190 expects.
          If SupExtEntity.IsClosed(Ent) Then Pnts.Add(Pnts(1))
          Dim Dists As List(Of Double) = SupExtPoint3d.Distances(Pnts)
          ' A spacing counts as dense when it is at most 1.75 times the shortest spacing. A
          ' shortest spacing of 0.4 gives a threshold of 0.7.
          ' Distances starts with 0 (no leg ends at the first point); the shortest spacing is taken over the legs.
          Dim MinDist As Double = GenDouble.Minimum(Dists.GetRange(1, Dists.Count - 1)) * 1.75
          ' A closed figure whose start lies inside a dense run is read from the end of its first longer side, so no run passes the start.
          Dim RotInd As Integer = Dists.FindIndex(Function(D) D > MinDist)
          ' Example: with 6 distinct vertices the list is 0,1,2,3,4,5,0,1 (8 points), and RotInd 2
          ' rebuilds it as 2,3,4,5,0,1,2,3.
          If SupExtEntity.IsClosed(Ent) AndAlso RotInd > 1 AndAlso Dists(Pnts.Count - 2) <= MinDist Then
            Pnts = Pnts.GetRange(RotInd, Pnts.Count - 2 - RotInd).Concat(Pnts.GetRange(0, RotInd + 2)).ToList
            Dists = SupExtPoint3d.Distances(Pnts)
          End If
          Dim Ranges As New List(Of GenInteger.IntegerPair)
          ' Runs are sought only when the figure is more than ten thresholds long; with a
          ' threshold of 0.7 the length must exceed 7. Otherwise Ranges stays empty and the figure
          ' is skipped.
          If PntLen / MinDist > 10 Then
            Dim RemInd As New List(Of Integer)
            For I As Integer = 0 To Dists.Count - 1
              If Dists(I) <= MinDist Then
                RemInd.Add(I)
              End If
            Next
            Dim RangeStr As String = Points.RangeString(RemInd)
            Dim Values As New List(Of String)(RangeStr.Split(","c))
            ' Only hyphenated items are used as runs of leg indices; lone indices are ignored.
            ' Legs 3 to 7 join points 2 to 7, so the begin index is lowered by one and clamped at
            ' 0 for a run starting at leg 0.
            For Each RangeStr In Values
              If RangeStr.Contains("-") Then
                Dim Vals As New List(Of String)(RangeStr.Split("-"c))
                Dim BegInd As Integer = Vals(0) - 1
                Dim EndInd As Integer = Vals(1) - 0
                If BegInd < 0 Then BegInd = 0
                Ranges.Add(New GenInteger.IntegerPair(BegInd, EndInd))
              End If
            Next
            ' A closed ring of dense sides is read as two halves, the second listed first so it is found at the middle vertex.
            If SupExtEntity.IsClosed(Ent) AndAlso RotInd = -1 Then Ranges = New List(Of GenInteger.IntegerPair)({New GenInteger.IntegerPair((Pnts.Count - 2) \ 2, Pnts.Count - 2), New GenInteger.IntegerPair(0, (Pnts.Count - 2) \ 2)})
          End If
          If Ranges.Count > 0 Then
            Dim DidCon As Boolean = False
            ' Marks ranges already turned into arcs, so a range is converted at most once.
            Dim UsedRanInds As New List(Of Integer)
            Dim NewV3ds As New List(Of Vertex3d)
            Dim PntInd As Integer = 0
            ' Open figures run to the last point; closed ones stop short of the repeated start and second point.
            While PntInd < Pnts.Count - If(SupExtEntity.IsClosed(Ent), 2, 0)
              Dim DidAdd As Boolean = True
              ' Gives the index of a range for the current point, or -1 when there is none.
              Dim RanInd As Integer = GenInteger.RangeOf(Ranges, PntInd)
              If RanInd > -1 Then
                If UsedRanInds.Contains(RanInd) = False Then
                  Dim Range As GenInteger.IntegerPair = Ranges(RanInd)
                  ' Range 2 to 7 gives 5 and is tried; range 2 to 6 gives 4 and its points are
                  ' copied unchanged.
                  If GenInteger.Subtract(Range.Item2, Range.Item1) >= MinVert Then
                    Dim I1 As Integer = Range.Item1
                    Dim I2 As Integer = Range.Item2
                    Dim P1 As Point3d = Pnts(I1)
                    Dim P2 As Point3d = Pnts(I2)
                    ' The arc passes through the run's first, middle and last points. For 2 to 7
                    ' the middle index is 2 + 5 \ 2 = 4.
                    Dim MI As Integer = I1 + (I2 - I1) \ 2
                    Dim PM As Point3d = Pnts(MI)
                    Dim Arc As New CircularArc3d(P1, PM, P2)
                    Dim PntOnAs As New List(Of Boolean)
                    ' Every point of the run, both ends included, must lie within MinDist of its
                    ' closest point on the arc. A single outlier rejects the run, and its points
                    ' are then copied as plain vertices.
                    For PI As Integer = I1 To I2
                      Dim PntOnC As PointOnCurve3d = Arc.GetClosestPointTo(Pnts(PI))
                      Dim ArcOfD As Double = SupExtMath.Distance(PntOnC.Point, Pnts(PI), False)
                      PntOnAs.Add(ArcOfD <= MinDist)
                    Next
                    If GenBoolean.AllTrue(PntOnAs) = True Then
                      Dim AddV3d As New Vertex3d
                      ' The whole run collapses to one vertex at I1 carrying the arc's bulge, and
                      ' its inner points are dropped.
                      AddV3d.Bulge = ExtCircularArc.BulgeFactor(Arc)
                      AddV3d.Point = Pnts(I1)
                      NewV3ds.Add(AddV3d)
                      ' The markers are two radius lines, the center and each point of the run.
                      MarSegs.Add(New Segment(Arc.Center, P1, 0))
                      MarSegs.Add(New Segment(Arc.Center, P2, 0))
                      MarPnts.Add(Arc.Center)
                      For PI As Integer = I1 To I2
                        SupExtPoint3d.CheckAdd(MarPnts, Pnts(PI))
                      Next
                      UsedRanInds.Add(RanInd)
                      ' PntInd moves to I2 without adding that point. The next pass emits Pnts(I2)
                      ' either as a plain vertex or as the start of an adjacent run, so the arc
                      ' ends there.
                      PntInd = I2 : DidAdd = False : DidCon = True : Conversions += 1
                    End If
                  End If
                End If
              End If
              If DidAdd Then
                NewV3ds.Add(New Vertex3d(Pnts(PntInd)))
                PntInd += 1
              End If
            End While
            ' Only figures that gained at least one arc are rewritten, and they are set to color 1
            ' so they stand out.
            If DidCon Then
              GenFigures.SetData(Ent, NewV3ds)
              Ent.ColorIndex = 1
            End If
          End If
          CurInd += 1
          ' The "/" operator divides as Double, and the result is rounded to an Integer. With 3
          ' figures the values are 33, 67 and 100; the status bar and DoEvents run only when the
          ' percentage changes.
          Dim PerInd As Integer = (CurInd / FigIDs.Count) * 100
          If Not PerInd = CurInd0 Then
            SupExtEditor.SetStatus(SupExtEditor.ActEdt, PerInd & "% Complete")
            CurInd0 = PerInd : GenSystem.DoEvents()
          End If
        Next
        Trans.Commit()
      End Using
      SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Restored (" & Conversions & ") Arcs on (" & FigIDs.Count & ") Figures.", True)
      If Conversions > 0 Then
        ' Markers are drawn only when DisGlyTog is set, and they stay until GMCLEAR.
        If MapDefault.DisGlyTog = True Then
          For Each Seg As Segment In MarSegs
            SupExtEditor.DrawLine(SupExtEditor.ActEdt, Seg.BegPnt, Seg.EndPnt, 4)
          Next
          For Each Pnt As Point3d In MarPnts
            SupExtEditor.DrawDot(SupExtEditor.ActEdt, Pnt, 2)
          Next
          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Use GMCLEAR to remove temporary markers !!!", True)
        End If
      End If
    End If

  End Sub

#End Region

#Region "Reverse"

  Sub Reverse()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    SupExtEditor.ActEdt.WriteMessage(vbLf + "DS> Select Figures ...")

    Dim FilterList As New List(Of TypedValue)
    FilterList.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
    Dim Filter As New SelectionFilter(FilterList.ToArray)

    Dim PromptSelectionResult As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Filter)

    If PromptSelectionResult.Status = PromptStatus.OK Then
      Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        For Each FigID As ObjectId In PromptSelectionResult.Value.GetObjectIds
          Dim Fig As Entity = FigID.GetObject(OpenMode.ForWrite)
          ' The points are captured before reversing, so a closed figure can have its start put
          ' back on its original first vertex after FigReverse.
          Dim Pnts As List(Of Point3d) = Vertex3dList.Points(GenFigures.GetData(Fig))
          GenFigures.FigReverse(FigID)
          If SupExtEntity.IsClosed(Fig) Then
            GenFigures.FigOrigin(FigID, Pnts(0))
          End If
        Next
        Trans.Commit()
      End Using
    End If

  End Sub

#End Region

#Region "Scale"

  Sub Scale()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    Dim PEOPC As New PromptEntityOptions(vbLf + "DS> Select Figure:")
    ' SetRejectMessage must come before AddAllowedClass, which throws otherwise. The True argument
    ' admits only these exact classes, not subclasses.
    PEOPC.SetRejectMessage(vbLf + "DS> Selection Error !")
    PEOPC.AddAllowedClass(GetType(Line), True)
    PEOPC.AddAllowedClass(GetType(Polyline), True)
    PEOPC.AddAllowedClass(GetType(Polyline3d), True)
    PEOPC.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.FeatureLine), True)
    Dim PEORC As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PEOPC)
    If PEORC.Status = PromptStatus.OK Then
      Dim PPOPC As New PromptPointOptions(vbCrLf + "DS> Base Point:")
      Dim PPORC As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PPOPC)
      If PPORC.Status = PromptStatus.OK Then
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
          Dim FigID As ObjectId = PEORC.ObjectId
          Dim Ent As Entity = Trans.GetObject(FigID, OpenMode.ForWrite)
          Dim Fig As List(Of Vertex3d) = GenFigures.GetData(Ent)
          Dim PKOPC As New PromptKeywordOptions(vbCrLf + "DS> Method:")
          PKOPC.Keywords.Add("Area")
          PKOPC.Keywords.Add("Length")
          ' The registry holds the last method, Area the first time; the chosen keyword is written
          ' back at 324.
          PKOPC.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "FigSclOpt", "PrcMth", "Area"))
          Dim PKORC As PromptResult = SupExtEditor.ActEdt.GetKeywords(PKOPC)
          ' GetKeywords may report a chosen keyword as either OK or Keyword, so both are accepted.
          If PKORC.Status = PromptStatus.OK Or PKORC.Status = PromptStatus.Keyword Then
            GenRegistry.RegPutValue("C3DTools", "FigSclOpt", "PrcMth", PKORC.StringResult)
            If MapDefault.DisGlyTog = True Then
              ' The triangle marks the base point and is cleared at 379.
              SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, PPORC.Value, 10)
            End If
            Select Case PKORC.StringResult
              Case "Area"
                Dim CurAre As Double = Vertex3dList.Area(Fig)
                Dim PDOPC As New PromptDoubleOptions(vbCrLf + "DS> Target Area:")
                PDOPC.DefaultValue = CurAre
                Dim PDORC As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PDOPC)
                If PDORC.Status = PromptStatus.OK Then
                  Dim TarAre As Double = PDORC.Value
                  ' A target within 1e-8 of the current value leaves the figure unchanged.
                  If GenDouble.FuzzEqual(TarAre, CurAre, 0.00000001) = False Then
                    Dim Conver As Integer = 0
                    Dim ActAre As Double = 0
                    Dim ConFnd As Boolean = False
                    ' Area grows with the square of the factor, so the start guess of 1.5 times
                    ' the area ratio overshoots. For current 100 and target 400 it starts at 6,
                    ' giving area 3600; the step is 3200/3600/10 ≈ 0.089, so the next factor is
                    ' about 5.911, moving toward 2.
                    Dim TestFac As Double = (TarAre / CurAre) * 1.5
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Finding Scale Factor ... ", False)
                    GenSystem.DoEvents()
                    For I As Integer = 1 To 100000
                      ' Each trial scales a fresh clone about the base point so trials do not
                      ' compound. Only the final factor is applied to the entity, at 359.
                      Dim TestF3d As List(Of Vertex3d) = Vertex3dList.Clone(Fig)
                      Vertex3dList.Scale(TestF3d, PPORC.Value, TestFac)
                      ActAre = Vertex3dList.Area(TestF3d)
                      Dim AreDif As Double = ActAre - TarAre
                      Dim FacChg As Double = (AreDif / ActAre) / 10
                      ' The search stops once the area is within 0.001 of the target. After 100000
                      ' trials without that, failure is reported and the entity is left as it was.
                      If GenDouble.FuzzEqual(ActAre, TarAre, 0.001) = True Then
                        ConFnd = True
                        Exit For
                      End If
                      ' The step is one tenth of the relative error, so it shrinks as the area
                      ' nears the target.
                      If ActAre < TarAre Then TestFac += Math.Abs(FacChg)
                      If ActAre > TarAre Then TestFac -= Math.Abs(FacChg)
                      Conver += 1
                    Next
                    If ConFnd = True Then
                      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Final Area " & ActAre.ToString("0.0000") & " (" & GenDouble.Variance(ActAre, TarAre).ToString("0.00") & "% Variance) in " & Conver & " Iterations", True)
                      Ent.TransformBy(Matrix3d.Scaling(TestFac, PPORC.Value))
                    Else
                      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Scale By Area Failed!", True)
                    End If
                  End If
                End If
              Case "Length"
                Dim CurLen As Double = Vertex3dList.Length(Fig)
                Dim PDOPC As New PromptDoubleOptions(vbCrLf + "DS> Target Length:")
                PDOPC.DefaultValue = CurLen
                Dim PDORC As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PDOPC)
                If PDORC.Status = PromptStatus.OK Then
                  Dim TarLen As Double = PDORC.Value
                  If GenDouble.FuzzEqual(TarLen, CurLen, 0.00000001) = False Then
                    ' Length scales linearly; for example, 50 to 75 gives a factor of 1.5.
                    Dim SclFac As Double = TarLen / CurLen
                    Ent.TransformBy(Matrix3d.Scaling(SclFac, PPORC.Value))
                  End If
                End If
            End Select
          End If
          ' The glyph is cleared whatever the method's outcome, and the commit keeps any transform
          ' applied above.
          If MapDefault.DisGlyTog = True Then SupExtEditor.DrawClear(SupExtEditor.ActEdt)
          Trans.Commit()
        End Using
      End If
    End If

  End Sub

#End Region

End Module
