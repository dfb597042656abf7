' Extension methods on AutoCAD and Civil 3D entities that measure area and elevation, split curves
' at given points or at their mutual intersections, list representative points, resolve the
' displayed color and linetype, read and write annotation text, and store data in XData and
' extension-dictionary Xrecords. Most methods dispatch on the entity's runtime type name or on
' TypeOf checks, and return an empty, zero or default result for types they do not handle. Several
' methods use shared active-document state held elsewhere (ActDbs, ActTrn, ActEdt) and open
' objects with GetObject, so they expect a transaction to be open. Break and XdataSet take the
' current top transaction, while BreakupAll and the Catchment case of Points start their own.
' Points calls itself for Mline, Catchment, Pipe and Structure after turning them into temporary
' simpler entities.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports System.Reflection
Imports DotNetSupp
Imports Entity = Autodesk.AutoCAD.DatabaseServices.Entity

''' <summary>
''' Every member is an extension method, so callers write ent.Points() on any Entity, or call
''' BreakupAll on a List(Of ObjectId). The AnnFltStr constant is a comma-separated list of DXF
''' entity names, the form a selection filter's start code accepts.
''' </summary>
Public Module SupExtEntity

    ' Constants
    ''' <summary>Annotation Filter String</summary>
    Public Const AnnFltStr As String = "ATTDEF," _
                                     & "DIMENSION," _
                                     & "INSERT," _
                                     & "LEADER,MULTILEADER," _
                                     & "MTEXT,TEXT," _
                                     & "TOLERANCE"

    ''' <summary>
    ''' Gets area of closed entities.
    ''' </summary>
    ''' <param name="ChkEnt">Drawing Entity</param>
    ''' <returns>Area In Double </returns>
    ''' <remarks>
    ''' <para> Hatch uses an area field, other entities their Area property </para>
    ''' <para> Handles REGION, PLINE, 2D/3D POLYLINE and SPLINE </para>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Area2D(ByVal ChkEnt As Entity) As Double

        ' Stays 0 for Catchment, for open polylines, for unlisted classes and for a hatch whose
        ' evaluated field text is not numeric.
        Dim RetVal As Double = 0
        ' Dispatch uses the database class name (AcDb…/Aecc…), unlike IsClosed and Points, which
        ' compare the .NET type name.
        Dim ObjClsNam As String = ChkEnt.ObjectId.ObjectClass.Name

        Select Case ObjClsNam

            Case "AeccCatchment"
                '' Do Nothing

            Case "AcDbHatch"
                ' Hatch area is read through a field. A temporary MText whose contents are an
                ' AcObjProp field pointing at the hatch is added to the current space, its field
                ' is evaluated and the resulting text is parsed. This needs ActDbs and ActTrn to
                ' refer to the drawing and an open transaction, and the current space must be
                ' writable.
                Dim MtxAnn As New MText : Dim ModBlk As BlockTableRecord
                Dim NewPlnOid As ObjectId : Dim PlnHdr As String
                Dim ImpDic As DBDictionary
                Dim ExtDic As DBDictionary : Dim FldAea As Field
                Using MtxAnn
                    ModBlk = ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite)
                    ' ObjectId.ToString wraps the id in parentheses, e.g. (1234). Stripping them
                    ' leaves the bare number that the _ObjId field code expects.
                    PlnHdr = ChkEnt.ObjectId.ToString
                    PlnHdr = PlnHdr.Replace("(", "")
                    PlnHdr = PlnHdr.Replace(")", "")
                    MtxAnn.Contents = "%<\AcObjProp Object(%<\_ObjId " & PlnHdr & ">%).Area>%"
                    ModBlk.AppendEntity(MtxAnn)
                    ' Registering the MText with the transaction makes it database-resident, so
                    ' the extension dictionary and field can be opened with GetObject below.
                    ActTrn.AddNewlyCreatedDBObject(MtxAnn, True)
                    ImpDic = MtxAnn.ExtensionDictionary.GetObject(OpenMode.ForRead)
                    ' The field built from the contents sits under ACAD_FIELD and then TEXT in the
                    ' MText's extension dictionary. Evaluating it replaces the MText contents with
                    ' the formatted area.
                    ExtDic = ImpDic.GetAt("ACAD_FIELD").GetObject(OpenMode.ForRead)
                    FldAea = ExtDic.GetAt("TEXT").GetObject(OpenMode.ForWrite)
                    FldAea.Evaluate()
                    ' IsNumeric guards the conversion, so any non-numeric field result leaves
                    ' RetVal at 0 instead of throwing.
                    If IsNumeric(MtxAnn.Contents) Then RetVal = CDbl(MtxAnn.Contents)
                    ' The helper text is erased in the same transaction, so only the number
                    ' outlives the call.
                    MtxAnn.Erase()
                End Using

            Case "AcDbRegion"
                Dim RgnEnt As Region = CType(ChkEnt, Region)
                RetVal = RgnEnt.Area

            Case "AcDbPolyline"
                Dim PlnEnt As Polyline = CType(ChkEnt, Polyline)
                ' Only closed polylines report an area; open ones keep 0.
                If PlnEnt.Closed Then
                    RetVal = PlnEnt.Area
                End If

            Case "AcDb2dPolyline"
                Dim PlyLn2D As Polyline2d = CType(ChkEnt, Polyline2d)
                ' Same closed-only rule as the lightweight polyline case.
                If PlyLn2D.Closed Then
                    RetVal = PlyLn2D.Area
                End If

            Case "AcDb3dPolyline"
                Dim PlyLn3D As Polyline3d = CType(ChkEnt, Polyline3d)
                ' Same closed-only rule for 3D polylines.
                If PlyLn3D.Closed Then
                    RetVal = PlyLn3D.Area
                End If

            Case "AcDbSpline"
                Dim SplnEnt As Spline = CType(ChkEnt, Spline)
                ' Splines report their Area property whether or not they are closed.
                RetVal = SplnEnt.Area

            Case Else
                '' Nothing

        End Select
        Return RetVal
    End Function

    ''' <summary>
    ''' Breaks At Points In Specified Point List
    ''' </summary>
    ''' <param name="ChkEnt">Curve Entity</param>
    ''' <param name="PntLst">List Of 3D PointsAt To Break Curve</param>
    ''' <param name="DelOrg">Delete Original Entity Flag</param>
    ''' <returns>ObjectId Collection Of Split Objects</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Break(ByVal ChkEnt As Entity, _
                          ByVal PntLst As List(Of Point3d), _
                          Optional ByVal DelOrg As Boolean = False) As List(Of ObjectId)

        ' Returns
        Dim RetSet As New List(Of ObjectId)

        ' Validate
        If PntLst.Count > 0 Then

            ' Get Top Transaction
            Dim CurTrn As Transaction = ActDbs.TransactionManager.TopTransaction
            ' Locks the active document for the writes to the owner block and the erase. The top
            ' transaction read above must already be open, because every object here is opened
            ' through it.
            Using Application.DocumentManager.MdiActiveDocument.LockDocument

                ' Get Current Space
                Dim CurBlk As BlockTableRecord = CurTrn.GetObject(ChkEnt.BlockId, _
                                                                  OpenMode.ForWrite, _
                                                                  False, True)
                ' Break Curves At Points 
                Try
                    ' Working on a clone keeps the original untouched during the split. For a
                    ' non-curve entity the cast to Curve throws, the Catch below swallows the
                    ' exception, and the result is empty.
                    Using CurCrv As Curve = ChkEnt.Clone
                    Dim BrkPnts As New Point3dCollection
                    For Each BrkPnt As Point3d In PntLst
                        ' Each requested point is replaced by the nearest point on the curve,
                        ' without extension, so points slightly off the curve still split it at
                        ' their projection. For example, (5,0.2) against a line along the X axis
                        ' splits it at (5,0).
                        BrkPnts.Add(CurCrv.GetClosestPointTo(BrkPnt, False))
                    Next BrkPnt

                    ' GetSplitCurves returns new, non-resident pieces between the points; they
                    ' join the database only when appended below.
                    Dim SplCrvs As DBObjectCollection = CurCrv.GetSplitCurves(BrkPnts)
                    If SplCrvs.Count > 0 Then

                        ' Break Up Entities
                        For Each SplEnt As Entity In SplCrvs
                            ' XData is copied first, then SetPropertiesFrom copies the common
                            ' entity properties such as layer, color and linetype from the
                            ' original.
                            If ChkEnt.XData IsNot Nothing Then SplEnt.XData = ChkEnt.XData
                            SplEnt.SetPropertiesFrom(ChkEnt)
                            ' Pieces go into the original's owner block (ChkEnt.BlockId), which is
                            ' not necessarily the current space.
                            CurBlk.AppendEntity(SplEnt)
                            CurTrn.AddNewlyCreatedDBObject(SplEnt, True)
                            RetSet.Add(SplEnt.ObjectId)
                        Next SplEnt
                        CurCrv.Dispose()

                        ' Delete Original
                        If DelOrg Then
                            ' The original may be open only for read, so it is upgraded before
                            ' erasing. Erasure happens only after all pieces were appended, and
                            ' only when DelOrg is True.
                            ChkEnt.UpgradeOpen()
                            ChkEnt.Erase()
                        End If

                    End If
                    End Using
                Catch ex As System.Exception
                    ' Avoid Failing In Batch Mode:
                End Try

            End Using
        Else
            '' Do Nothing
        End If

        ' Return
        Return RetSet
    End Function

    ''' <summary>
    ''' Break All Entities In ObjectID List At Intersection and End Points
    ''' </summary>
    ''' <param name="OidLst"></param>
    ''' <param name="AllExt">Optional Extend To Intersect</param>
    ''' <returns>Broken Entities ObjectID List</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function BreakupAll(ByVal OidLst As List(Of ObjectId), _
                               Optional ByVal AllExt As Boolean = False)

        ' Work list of ids to process: lines and arcs from the input plus the pieces of exploded
        ' polylines. Other entity types are opened but not carried forward. After breaking and
        ' duplicate removal, this list is returned.
        Dim RetOid As New List(Of ObjectId)

        ' Start Open Transaction
        Dim CurTrn As Transaction
        ' Starts its own transaction and commits it only at the very end. An exception in any
        ' stage leaves it uncommitted, so disposing it at End Using rolls back every change.
        CurTrn = ActDbs.TransactionManager.StartTransaction()
        Using CurTrn
            Dim CurBlk As BlockTableRecord
            ' New pieces are appended to the current space, whichever block the inputs belong to.
            CurBlk = CType(ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)

#Region "0. Prepare Entities"
            EchoString(ActEdt, "DS> Evaluating Objects ... ")
            ' A message is echoed and DoEvents called between stages, so progress shows during
            ' long runs.
            GenSystem.DoEvents()

            ' Every input is opened for write because arcs, lines and polylines are modified or
            ' erased in place.
            For Each TmpOid In OidLst

                ' Get Entity
                Dim TmpEnt As Entity : TmpEnt = TmpOid.GetObject(OpenMode.ForWrite)

                ' Look At Some Special Types First
                If TypeOf TmpEnt Is Arc Then
                    Dim TmpArc As Arc : TmpArc = TmpEnt
                    ' Arcs are flattened by moving the center to Z 0. The start and end angles are
                    ' then recomputed with AngleMath, from the new center to the arc's current
                    ' start and end points.
                    TmpArc.Center = New Point3d(TmpArc.Center.X, TmpArc.Center.Y, 0)
                    TmpArc.StartAngle = AngleMath(TmpArc.Center, TmpArc.StartPoint)
                    TmpArc.EndAngle = AngleMath(TmpArc.Center, TmpArc.EndPoint)
                    RetOid.Add(TmpOid)

                ElseIf TypeOf TmpEnt Is Line Then
                    Dim TmpLin As Line : TmpLin = TmpEnt
                    ' Lines are flattened by zeroing the Z of both end points.
                    TmpLin.StartPoint = New Point3d(TmpLin.StartPoint.X, TmpLin.StartPoint.Y, 0)
                    TmpLin.EndPoint = New Point3d(TmpLin.EndPoint.X, TmpLin.EndPoint.Y, 0)
                    RetOid.Add(TmpOid)

                ElseIf TypeOf TmpEnt Is Polyline Then
                    Dim TmpPln As Polyline : TmpPln = TmpEnt
                    ' Elevation is zeroed before exploding, so the exploded pieces come from the
                    ' flattened polyline.
                    TmpPln.Elevation = 0
                    Dim TmpPlnExl As New DBObjectCollection
                    ' The exploded pieces replace the polyline: each takes its properties, joins
                    ' the current space and the work list, and the polyline is erased. If Explode
                    ' yields nothing, the polyline is kept in the drawing but left out of the work
                    ' list.
                    TmpEnt.Explode(TmpPlnExl)
                    If TmpPlnExl.Count > 0 Then
                        For Each TmpPlnExp As Entity In TmpPlnExl
                            TmpPlnExp.SetPropertiesFrom(TmpEnt)
                            CurBlk.AppendEntity(TmpPlnExp)
                            CurTrn.AddNewlyCreatedDBObject(TmpPlnExp, True)
                            RetOid.Add(TmpPlnExp.ObjectId)
                        Next TmpPlnExp
                        TmpEnt.Erase()
                    Else
                        '' Do nothing
                    End If
                End If

            Next TmpOid
#End Region

#Region "1. Process All Objects For Points"
            EchoString(ActEdt, "DS> Determining Points ... ")
            GenSystem.DoEvents()

            Dim AllPnts As New List(Of Point3d)
            Dim IntPnts As New Point3dCollection
            ' Every ordered pair is intersected, so each crossing is found twice (A with B and B
            ' with A); the repeats are filtered out below. The cost grows with the square of the
            ' entity count.
            For Each Oid1 In RetOid
                For Each Oid2 In RetOid
                    If Not Oid1.Equals(Oid2) Then
                        Dim Crv1 As Curve : Crv1 = Oid1.GetObject(OpenMode.ForRead)
                        Dim Crv2 As Curve : Crv2 = Oid2.GetObject(OpenMode.ForRead)
                        ' OnBothOperands keeps only points lying on both curves as they stand,
                        ' without extending either one. Curves that merely touch at an end point
                        ' therefore also contribute that point.
                        Crv1.IntersectWith(Crv2, _
                                           Intersect.OnBothOperands, _
                                           IntPnts, _
                                           IntPtr.Zero, IntPtr.Zero)
                        If IntPnts.Count > 0 Then
                            For Each IntPnt In IntPnts
                                AllPnts.Add(IntPnt)
                            Next IntPnt
                        End If
                    End If
                Next Oid2
            Next Oid1

            ' Fuzz Filter The List
            EchoString(ActEdt, "DS> Auditing Points ...    ")
            GenSystem.DoEvents()
            Dim SavPnts As New List(Of Point3d)

            ' Sort The List
            AllPnts.Sort(AddressOf SupExtPoint3d.Point3dByXY)
            ' With no intersections AllPnts is empty and no points are saved, so nothing is broken
            ' below.
            Dim LstPnt As Point3d
            ' The first sorted point is kept and becomes the reference. The loop below then meets
            ' the same point first, finds it equal, and skips it.
            If AllPnts.Count > 0 Then
                LstPnt = AllPnts(0)
                SavPnts.Add(LstPnt)
            End If
            ' Only a point equal to the last kept one is dropped, which is why the list was sorted
            ' first. For example, sorted A, A, B, B, C keeps A, B, C.
            For Each CurPnt In AllPnts
                If Not CurPnt.Equals(LstPnt) Then
                    SavPnts.Add(CurPnt)
                    LstPnt = CurPnt
                End If
            Next CurPnt

            ' Save Points
            AllPnts = SavPnts

            ' Show Points If Debug Mode
            If Debugger.IsAttached Then
                ' With a debugger attached, each kept point is drawn as a DBPoint in the current
                ' space, and these points are committed with the rest of the work.
                For Each CurPnt In AllPnts
                    Using DbPnt As New DBPoint(CurPnt)
                        CurBlk.AppendEntity(DbPnt)
                        CurTrn.AddNewlyCreatedDBObject(DbPnt, True)
                    End Using
                Next CurPnt
            End If
#End Region

#Region "2. Break At Intersections and Endpoints"
            ' Break At All Points
            EchoString(ActEdt, "DS> Breaking At Points ... ")
            GenSystem.DoEvents()

            ' Get All Entities
            Dim AllSegs As New List(Of ObjectId)
            Dim DelSegs As New List(Of ObjectId)

            For Each TmpOid In RetOid

                ' Get Over All Intersections
                Dim ChkCrv As Curve : ChkCrv = TmpOid.GetObject(OpenMode.ForWrite)
                Dim BrkPnts As New List(Of Point3d)
                For Each TmpPnt As Point3d In AllPnts
                    ' A point counts as on this curve when its projection lies closer than 0.01
                    ' drawing units. Points whose projection is the curve's own start or end are
                    ' skipped, since a break there would not divide the curve.
                    Dim NewPnt As Point3d : NewPnt = ChkCrv.GetClosestPointTo(TmpPnt, False)
                    Dim ChkDis As Double : ChkDis = DistanceTo(NewPnt, TmpPnt)
                    If ChkDis < 0.01 Then
                        If Not NewPnt.Equals(ChkCrv.StartPoint) Then
                            If Not NewPnt.Equals(ChkCrv.EndPoint) Then
                                ' The original point, not its projection, is stored, so
                                ' neighbouring pieces end exactly at the shared intersection
                                ' point.
                                If Not BrkPnts.Contains(TmpPnt) Then
                                    BrkPnts.Add(TmpPnt)
                                End If
                            End If
                        End If
                    End If
                Next TmpPnt

                ' Break Entity Here
                If BrkPnts.Count > 0 Then
                    If TypeOf ChkCrv Is Arc Then
                        Dim ArcEnt = CType(ChkCrv, Arc)
                        ' Start, end and break points are keyed by curve parameter in a
                        ' SortedDictionary, which orders them along the arc and drops any point
                        ' whose parameter is already present. For example, parameters 0 and 1.2
                        ' with a break at 0.5 give pieces 0–0.5 and 0.5–1.2.
                        Dim PntDic As New SortedDictionary(Of Double, Point3d)
                        PntDic.Add(ChkCrv.GetParameterAtPoint(ChkCrv.StartPoint), ChkCrv.StartPoint)
                        PntDic.Add(ChkCrv.GetParameterAtPoint(ChkCrv.EndPoint), ChkCrv.EndPoint)
                        For Each TmpPnt As Point3d In BrkPnts
                            Dim CurPar As Double : CurPar = ChkCrv.GetParameterAtPoint(TmpPnt)
                            If Not PntDic.ContainsKey(CurPar) Then
                                PntDic.Add(ChkCrv.GetParameterAtPoint(TmpPnt), TmpPnt)
                            Else
                                '  Skip Duplicate
                            End If
                        Next TmpPnt

                        ' Replace Brk Points With Dictionary
                        BrkPnts.Clear()
                        For Each TmpPnt As KeyValuePair(Of Double, Point3d) In PntDic
                            BrkPnts.Add(TmpPnt.Value)
                        Next TmpPnt

                        ' Break Arc
                        Dim ArcCen2D As Point2d : ArcCen2D = New Point2d(ArcEnt.Center.X, ArcEnt.Center.Y)
                        ' Each consecutive pair of ordered points becomes one new arc with the
                        ' original center and radius and angles from AngleMath, so n ordered
                        ' points give n−1 arcs.
                        For Cnt As Integer = 0 To BrkPnts.Count - 2
                            Using MinArc As New Arc
                                MinArc.Center = ArcEnt.Center
                                MinArc.Radius = ArcEnt.Radius
                                MinArc.StartAngle = AngleMath(ArcEnt.Center, BrkPnts(Cnt + 0))
                                MinArc.EndAngle = AngleMath(ArcEnt.Center, BrkPnts(Cnt + 1))
                                MinArc.SetPropertiesFrom(ArcEnt)
                                CurBlk.AppendEntity(MinArc)
                                CurTrn.AddNewlyCreatedDBObject(MinArc, True)
                                AllSegs.Add(MinArc.ObjectId)
                            End Using
                        Next Cnt

                    ElseIf TypeOf ChkCrv Is Line Then

                        ' Sort Points
                        BrkPnts.Add(ChkCrv.StartPoint)
                        ' Both end points join the break points, so that once SortByDist orders
                        ' them from the start point, consecutive pairs cover the whole line. For
                        ' example, (0,0)–(10,0) broken at (4,0) yields (0,0)–(4,0) and
                        ' (4,0)–(10,0).
                        BrkPnts.Add(ChkCrv.EndPoint)
                        SortByDist(BrkPnts, ChkCrv.StartPoint)

                        ' Break Line
                        For Cnt As Integer = 0 To BrkPnts.Count - 2
                            ' The Using disposes each new line's managed wrapper after the line
                            ' has been handed to the transaction.
                            Using MinLn2D As New Line(BrkPnts(Cnt + 0), BrkPnts(Cnt + 1))
                                MinLn2D.SetPropertiesFrom(ChkCrv)
                                CurBlk.AppendEntity(MinLn2D)
                                CurTrn.AddNewlyCreatedDBObject(MinLn2D, True)
                                AllSegs.Add(MinLn2D.ObjectId)
                            End Using
                        Next Cnt
                    Else
                        '' Ignore
                    End If

                    ' Remember To Delete Later
                    DelSegs.Add(TmpOid)
                    ' The original is erased once its pieces exist. Its id is removed from RetOid
                    ' only after this loop, because RetOid is being enumerated here.
                    ChkCrv.Erase()
                Else
                    '' Nothing To Do
                End If
            Next TmpOid

            ' Delete Old And Add New
            For Each NewOid As ObjectId In AllSegs
                ' Pieces are added and originals removed in separate passes, once enumeration of
                ' RetOid has finished.
                RetOid.Add(NewOid)
            Next NewOid
            For Each OldOid As ObjectId In DelSegs
                RetOid.Remove(OldOid)
            Next OldOid
#End Region

#Region "3. Delete Duplicates"
            EchoString(ActEdt, "DS> Duplicate Checking ... ")
            GenSystem.DoEvents()
            Dim AllLns As New List(Of ObjectId)
            Dim AllArs As New List(Of ObjectId)
            ' Erased ids are skipped; only surviving arcs and lines are compared for duplicates.
            For Each CurOid In RetOid
                If Not CurOid.IsErased Then
                    Dim TmpEnt As Entity : TmpEnt = CurOid.GetObject(OpenMode.ForRead)
                    If TypeOf TmpEnt Is Arc Then
                        AllArs.Add(CurOid)
                    ElseIf TypeOf TmpEnt Is Line Then
                        AllLns.Add(CurOid)
                    End If
                End If
            Next CurOid

            ' Check For Duplicates
            Dim TodDel As New List(Of ObjectId)
            ' Two arcs are duplicates when their center, start and end points are all equal. For
            ' an identical pair A, B, visiting A queues B; visiting B then finds B already queued
            ' and queues nothing, so A survives. Three identical arcs A, B, C likewise leave only
            ' A.
            For Each Arc0 In AllArs
                For Each Arc1 In AllArs
                    If Not Arc0.Equals(Arc1) Then
                        Dim ChkAr0 As Arc : ChkAr0 = Arc0.GetObject(OpenMode.ForRead)
                        Dim ChkAr1 As Arc : ChkAr1 = Arc1.GetObject(OpenMode.ForRead)
                        If ChkAr0.Center.Equals(ChkAr1.Center) Then
                            If ChkAr0.StartPoint.Equals(ChkAr1.StartPoint) Then
                                If ChkAr0.EndPoint.Equals(ChkAr1.EndPoint) Then
                                    ' Add To Delete List
                                    If Not TodDel.Contains(Arc0) Then TodDel.Add(Arc1)
                                Else
                                    '' Do Nothing
                                End If
                            Else
                                '' Do Nothing
                            End If
                        Else
                            '' Do Nothing
                        End If
                    End If
                Next Arc1
            Next Arc0
            ' Lines are duplicates when they share both end points in either direction, so
            ' (0,0)–(5,0) and (5,0)–(0,0) count as one. The same first-kept rule as for arcs
            ' applies.
            For Each Lin0 In AllLns
                For Each Lin1 In AllLns
                    If Not Lin0.Equals(Lin1) Then
                        Dim ChkLn0 As Line : ChkLn0 = Lin0.GetObject(OpenMode.ForRead)
                        Dim ChkLn1 As Line : ChkLn1 = Lin1.GetObject(OpenMode.ForRead)
                        If ChkLn0.StartPoint.Equals(ChkLn1.StartPoint) AndAlso _
                           ChkLn0.EndPoint.Equals(ChkLn1.EndPoint) Then
                            If Not TodDel.Contains(Lin0) Then TodDel.Add(Lin1)
                        ElseIf ChkLn0.StartPoint.Equals(ChkLn1.EndPoint) AndAlso _
                           ChkLn0.EndPoint.Equals(ChkLn1.StartPoint) Then
                            If Not TodDel.Contains(Lin0) Then TodDel.Add(Lin1)
                        Else
                            '' Nothing To Do
                        End If
                    End If
                Next Lin1
            Next Lin0
            ' Queued duplicates are erased and removed from the result, so only survivors are
            ' returned.
            For Each DelOid In TodDel
                Dim DelEnt As Entity : DelEnt = DelOid.GetObject(OpenMode.ForWrite)
                DelEnt.Erase()
                RetOid.Remove(DelOid)
            Next DelOid
#End Region

            ' Commit On Success
            CurTrn.Commit()
        End Using

        ' Return
        Return RetOid
    End Function

    ''' <summary>
    ''' Copy and Adds Entity In Drawing Database at Given Vector
    ''' </summary>
    ''' <param name="ChkEnt"></param>
    ''' <param name="OfsVec"></param>
    ''' <returns>Added Entity ObjectID</returns>
    ''' <remarks>
    ''' <para> Can't just add to datbase, because could be in xrefs, etc.. </para>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Copy(ByVal ChkEnt As Entity, _
                         ByVal OfsVec As Vector3d) As ObjectId

        ' Returns
        Dim RetOid As ObjectId
        RetOid = ObjectId.Null

        ' The id collection and the id mapping are disposed at the end; the clone itself belongs
        ' to the database.
        Using OidCol As New ObjectIdCollection
            Using Mapper As New IdMapping

                ' Add Original To The Collection, Then Ask The Database To Do The Deep Cloning
                OidCol.Add(ChkEnt.ObjectId)
                ' DeepCloneObjects copies the entity and its owned objects into the same owner
                ' block (ChkEnt.BlockId), so this works wherever the source lives. The final False
                ' asks for the id translation to be completed now rather than deferred.
                ChkEnt.Database.DeepCloneObjects(OidCol, ChkEnt.BlockId, Mapper, False)

                ' Get The Cloned Entity From The Mapper
                Dim NewOid As ObjectId = Mapper(ChkEnt.ObjectId).Value

                ' Move To Vector
                If Not OfsVec.Equals(New Vector3d) Then
                    ' A zero vector skips the move; any other offset displaces the clone, e.g.
                    ' (10,0,0) shifts it ten units along X. Opening the clone for write needs an
                    ' open transaction.
                    Dim NewEnt As Entity = NewOid.GetObject(OpenMode.ForWrite)
                    NewEnt.TransformBy(Matrix3d.Displacement(OfsVec))
                End If
                RetOid = NewOid
            End Using
        End Using

        ' Return
        Return RetOid
    End Function

    ''' <summary>
    ''' True For Specific Closed Entity Types
    ''' </summary>
    ''' <param name="ChkEnt"></param>
    ''' <returns>
    ''' <para> Catchment And Face Always Closed </para>
    ''' <para> Curves Use Their Closed Property </para>
    ''' <para> Other Objects Not Closed </para>
    ''' </returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsClosed(ByVal ChkEnt As Entity) As Boolean

        Dim RetVal As Boolean = False

        ' Matches the exact .NET type name, so a type whose name differs from these, even a
        ' derived one, returns False.
        Select Case ChkEnt.GetType.Name

            ' Catchment and Face are reported as closed without inspecting them.
            Case "Catchment"
                RetVal = True

            Case "Face"
                RetVal = True

            Case "FeatureLine"
                Dim FtrLnEnt As FeatureLine : FtrLnEnt = CType(ChkEnt, FeatureLine)
                RetVal = FtrLnEnt.Closed

            Case "Mline"
                Dim MlnEnt As Mline : MlnEnt = CType(ChkEnt, Mline)
                RetVal = MlnEnt.IsClosed

            Case "Polyline"
                Dim Pline2D As Polyline : Pline2D = CType(ChkEnt, Polyline)
                RetVal = Pline2D.Closed

            Case "Polyline2d"
                Dim Poly2d As Polyline2d : Poly2d = CType(ChkEnt, Polyline2d)
                RetVal = Poly2d.Closed

            Case "Polyline3d"
                Dim Poly3d As Polyline3d : Poly3d = CType(ChkEnt, Polyline3d)
                RetVal = Poly3d.Closed

            Case "Spline"
                Dim SplnEnt As Spline : SplnEnt = CType(ChkEnt, Spline)
                RetVal = SplnEnt.Closed

            Case "SurveyFigure"
                Dim FigEnt As SurveyFigure : FigEnt = CType(ChkEnt, SurveyFigure)
                RetVal = FigEnt.Closed

        End Select

        ' Unlisted types keep the initial False.
        Return RetVal

    End Function

    ''' <summary>
    ''' Returns True If Entity Is A Curve Type
    ''' </summary>
    ''' <param name="ChkEnt">Check Entity</param>
    ''' <returns>
    ''' <para> Curves Include:</para>
    ''' <para> Line, Polyline, Polyline3d, Polyline2d, Spline, Circle, Arc, Ellipse</para>
    ''' </returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsCurve(ByVal ChkEnt As Entity) As Boolean

        Dim RetVal As Boolean

        ' CurveTypes is split at commas, and the entity's exact type name must equal one of the
        ' entries. The list is rebuilt on every call.
        Dim CrvLst As New List(Of String) : CrvLst = CType(CurveTypes.Split(","c), String()).ToList
        If CrvLst.Contains(ChkEnt.GetType.Name) Then
            RetVal = True
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Returns True If Entity Is A Linear Type
    ''' </summary>
    ''' <param name="ChkEnt">Check Entity</param>
    ''' <returns>
    ''' <para> Linears Include:</para>
    ''' <para> Face, Line, Polyline, Polyline3d, Polyline2d, Spline, Mline </para>
    ''' </returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsLinear(ByVal ChkEnt As Entity) As Boolean

        Dim RetVal As Boolean

        Dim CrvLst As New List(Of String)
        ' Unlike MultiPoint, this list includes Face, Line and Polyline2d and leaves out
        ' FeatureLine.
        CrvLst.AddRange(New String() {"Face", "Line", "Mline", "Polyline", _
                                      "Polyline2d", "Polyline3d", "Spline"})
        If CrvLst.Contains(ChkEnt.GetType.Name) Then
            RetVal = True
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Retrieves The 3D Intersect Points between Two Entities
    ''' </summary>
    ''' <param name="PriEnt">Primary Entity</param>
    ''' <param name="SecEnt">Secondary Entity</param>
    ''' <returns>List Of 3D Intersect Points</returns>
    ''' <remarks>
    ''' <para> Some Entities Will Project To XY Plane When Z is Not Zero, So Use Datum</para>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IntersectPoints(ByVal PriEnt As Entity, _
                                    ByVal SecEnt As Entity) As List(Of Point3d)

        ' Returns
        Dim RetLst As New List(Of Point3d)
        Dim RelVec As New Vector3d(0, 0, 1)
        Dim OrgPnt As New Point3d(0, 0, 0)
        ' The XY plane through the origin, with a Z normal, is the projection target for
        ' non-planar curves.
        Dim AutPln As New Plane(OrgPnt, RelVec)

        ' Preprocess
        If TypeOf PriEnt Is Polyline Then
            Dim PriPln As Polyline = PriEnt
            ' Lightweight polylines are flattened in the drawing itself: each is upgraded to write
            ' and its Elevation set to 0. The caller's entity must therefore be open in a
            ' transaction, and it stays changed after the call.
            PriPln.UpgradeOpen()
            PriPln.Elevation = 0
        End If
        If TypeOf SecEnt Is Polyline Then
            Dim SecPln As Polyline = SecEnt
            SecPln.UpgradeOpen()
            SecPln.Elevation = 0
        End If

        ' Fix Operands Projecting To Plane
        Dim PriCrv As Curve : PriCrv = TryCast(PriEnt, Curve)
        ' When either entity is not a Curve, no intersection is attempted and the empty list is
        ' returned.
        If PriCrv IsNot Nothing Then
            If Not PriCrv.IsPlanar Then
                ' Only non-planar curves are replaced by a projection onto the XY plane along Z;
                ' planar curves are used as they are, even above Z 0.
                PriCrv = PriCrv.GetProjectedCurve(AutPln, RelVec)
            End If
            Dim SecCrv As Curve : SecCrv = TryCast(SecEnt, Curve)
            If SecCrv IsNot Nothing Then
                If Not SecCrv.IsPlanar Then
                    SecCrv = SecCrv.GetProjectedCurve(AutPln, RelVec)
                End If

                ' Intersect Points
                Dim IntPnt2DVal As New Point3dCollection
                ' OnBothOperands reports only points lying on both curves, without extending
                ' either.
                PriCrv.IntersectWith(SecCrv, _
                                     Intersect.OnBothOperands, _
                                     IntPnt2DVal, _
                                     IntPtr.Zero, IntPtr.Zero)
                RetLst = IntPnt2DVal.ToList3D

                ' Dispose
                If PriCrv IsNot PriEnt Then PriCrv.Dispose()
                If SecCrv IsNot SecEnt Then SecCrv.Dispose()
            End If
        End If

        ' Return
        Return RetLst
    End Function

    ''' <summary>
    ''' Returns Displayed Linetype Name
    ''' </summary>
    ''' <param name="ChkEnt">Check Entity</param>
    ''' <returns>Displayed Linetype As String</returns>
    ''' <remarks>
    ''' <para> BYLAYER Resolves To The Layer's Linetype </para>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function LtypeShown(ByVal ChkEnt As Entity) As String

        ' The Continuous default is overwritten in both branches below.
        Dim LtpStr As String = "Continuous"
        ' The comparison ignores case; any other value, BYBLOCK included, is
        ' returned unchanged.
        If String.Equals(ChkEnt.Linetype, "BYLAYER", StringComparison.OrdinalIgnoreCase) Then

            ' Derive From Layer
            Dim CurLyr As LayerTableRecord : CurLyr = ChkEnt.LayerId.GetObject(OpenMode.ForRead)
            ' The layer's linetype record supplies the name, which needs an open transaction.
            Dim CurLtp As LinetypeTableRecord : CurLtp = CurLyr.LinetypeObjectId.GetObject(OpenMode.ForRead)
            LtpStr = CurLtp.Name

        Else
            LtpStr = ChkEnt.Linetype
        End If

        Return LtpStr
    End Function

    ''' <summary>
    ''' Returns True For Linear Multi-Point Entities
    ''' </summary>
    ''' <param name="ChkEnt">Drawing Entity</param>
    ''' <returns>True For Mline, Polyline, Polyline3d, Spline And FeatureLine</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function MultiPoint(ByVal ChkEnt As Entity) As Boolean

        ' Returns
        Dim RetVal As Boolean = False
        ' Exact type names only, so Line, Polyline2d and all other types return False.
        Select Case ChkEnt.GetType.Name

            Case "Mline" : RetVal = True
            Case "Polyline" : RetVal = True
            Case "Polyline3d" : RetVal = True
            Case "Spline" : RetVal = True
            Case "FeatureLine" : RetVal = True

            Case Else
                '' Ignore
        End Select

        ' Return
        Return RetVal
    End Function

    ''' <summary>
    ''' Returns Points Of Supported Entities
    ''' </summary>
    ''' <param name="ChkEnt">Drawing Entity</param>
    ''' <param name="TarSeg">Target Segment Length</param>
    ''' <returns>Point List</returns>
    ''' <remarks>
    ''' <para> TarSeg = 0 Returns Vertices, Above 0 Adds Points At About That Spacing </para>
    ''' <para> TarSeg = -1 Returns Decurved Points Where Supported </para>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Points(ByVal ChkEnt As Entity, _
                           Optional ByVal TarSeg As Double = 0) As List(Of Point3d)

        ' Returns
        Dim RetLst As New List(Of Point3d)

        ' Dispatch is on the exact .NET type name. Each case fills RetLst on its own, and some do
        ' so by converting the entity to a temporary one and calling Points again.
        Select Case ChkEnt.GetType.Name

            Case "Alignment"
                Dim AlnEnt As Alignment = CType(ChkEnt, Alignment)
                ' For alignments, TarSeg −1 decurves the base curve, 0 takes the station set
                ' returned for the station-type value 8, and any other value steps along the
                ' alignment by TarSeg.
                If TarSeg = -1 Then
                    RetLst = DeCurved(CType(AlnEnt.BaseCurve, Polyline))
                ElseIf TarSeg = 0 Then
                    Dim StaSet As Station() = AlnEnt.GetStationSet(CType(8, StationTypes), 0)
                    For Each StaItm As Station In StaSet
                        RetLst.Add(StaItm.Location.To3D)
                    Next StaItm
                Else
                    ' Points fall at 0, TarSeg, 2·TarSeg and so on up to the length. The end is
                    ' included only when the length is a whole multiple, e.g. length 25 with
                    ' TarSeg 10 gives 0, 10 and 20. A negative TarSeg other than −1 runs no
                    ' iterations and returns nothing.
                    For CurDis As Double = 0 To AlnEnt.Length Step TarSeg
                        RetLst.Add(AlnEnt.GetPointAtDist(CurDis))
                    Next CurDis
                End If

            Case "Arc"
                Dim ArcEnt As Arc = CType(ChkEnt, Arc)
                If TarSeg = 0 Then
                    RetLst.Add(ArcEnt.StartPoint)
                    RetLst.Add(ArcEnt.EndPoint)
                ElseIf TarSeg > 0 Then
                    RetLst.Add(ArcEnt.StartPoint)
                    ' The arc length is cut into a whole number of equal pieces close to TarSeg.
                    ' CInt rounds half to even, so length 25 with TarSeg 10 gives 2.5, which
                    ' rounds to 2 pieces of 12.5. The loop then adds points at 12.5 and 25 before
                    ' the end point. When TarSeg exceeds twice the length, CInt gives 0, the
                    ' Double division yields infinity, and only the two end points remain.
                    Dim SegLen As Double = ArcEnt.Length / CInt(ArcEnt.Length / TarSeg)
                    For CurDis As Double = SegLen To ArcEnt.Length Step SegLen
                        RetLst.Add(ArcEnt.GetPointAtDist(CurDis))
                    Next CurDis
                    RetLst.Add(ArcEnt.EndPoint)
                Else
                    ' A negative TarSeg builds a CircularArc3d through the start, mid and end
                    ' points and takes its intermediate points from ExtCircularArc.Points with
                    ' 0.05, bracketed by the two end points.
                    Using CirArc As New CircularArc3d(ArcEnt.StartPoint, ArcEnt.MidPoint, ArcEnt.EndPoint)
                        RetLst.Add(CirArc.StartPoint)
                        RetLst.AddRange(ExtCircularArc.Points(CirArc, 0.05).ToArray)
                        RetLst.Add(CirArc.EndPoint)
                    End Using
                End If

            Case "BlockReference"
                Dim BlkRef As BlockReference = CType(ChkEnt, BlockReference)
                RetLst.Add(BlkRef.Position)

            Case "Catchment"
                ' A private transaction lets exploded pieces be added temporarily. It is aborted
                ' at the end, so nothing stays in the drawing.
                Using CurTrn As Transaction = ChkEnt.Database.TransactionManager.StartTransaction
                    Dim CatEnt As Catchment = CType(ChkEnt, Catchment)
                    Dim CatExl As New DBObjectCollection
                    CatEnt.Explode(CatExl)
                    ' The catchment's first exploded object is taken as a block reference, and the
                    ' first object inside that as the boundary. A Polyline boundary is passed
                    ' straight back into Points.
                    Using CatBlk As BlockReference = CType(CatExl(0), BlockReference)
                        Dim BlkExl As New DBObjectCollection
                        CatBlk.Explode(BlkExl)
                        If TypeOf BlkExl(0) Is Polyline Then
                            Using CatPln As Polyline = CType(BlkExl(0), Polyline)
                                RetLst = Points(CatPln, TarSeg)
                            End Using
                        ElseIf TypeOf BlkExl(0) Is Polyline3d Then
                            Dim ModBlk As BlockTableRecord = ActDbs.ModelSpace(OpenMode.ForWrite)
                            Using CatPl3 As Polyline3d = CType(BlkExl(0), Polyline3d)
                                ' A Polyline3d boundary is appended to model space within this
                                ' transaction before recursing, and the abort below removes it
                                ' again.
                                ModBlk.AppendEntity(CatPl3)
                                CurTrn.AddNewlyCreatedDBObject(CatPl3, True)
                                RetLst = Points(CatPl3, TarSeg)
                            End Using
                        End If
                    End Using
                    CurTrn.Abort()
                End Using

            Case "Circle"
                Dim CirEnt As Circle = CType(ChkEnt, Circle)
                ' TarSeg 0 yields only the center. Any other value, including −1, ignores TarSeg
                ' and gives 31 PntPolar points at steps of 12 from 0 through 360, the first and
                ' last coinciding.
                If TarSeg = 0 Then
                    RetLst.Add(CirEnt.Center)
                Else
                    For CirAng As Double = 0 To 360 Step 12
                        Dim CirPnt As Point3d = PntPolar(CirEnt.Center, CirAng, CirEnt.Radius, Double.MinValue)
                        RetLst.Add(CirPnt)
                    Next CirAng
                End If

            Case "CogoPoint"
                Dim CogEnt As CogoPoint = CType(ChkEnt, CogoPoint)
                RetLst.Add(CogEnt.Location)

            Case "Ellipse"
                Dim ElpEnt As Ellipse = CType(ChkEnt, Ellipse)
                ' TarSeg 0 returns nothing for an ellipse. Otherwise the length is cut into 50
                ' steps, or into steps of TarSeg when it is positive; e.g. length 100 with TarSeg
                ' −1 gives a point every 2 units starting at 0.
                If TarSeg <> 0 Then
                    Dim ElpLen As Double = ElpEnt.GetDistanceAtParameter(ElpEnt.EndParam)
                    Dim SegLen As Double = ElpLen / 50
                    If TarSeg > 0 Then SegLen = TarSeg
                    For CurDis As Double = 0 To ElpLen Step SegLen
                        RetLst.Add(ElpEnt.GetPointAtDist(CurDis))
                    Next CurDis
                End If

            Case "Face"
                Dim FacEnt As Face = CType(ChkEnt, Face)
                ' All four vertices are listed and the first is repeated, giving a closed
                ' five-point outline even when two vertices coincide.
                For VtxCnt As Integer = 0 To 3
                    RetLst.Add(FacEnt.GetVertexAt(CShort(VtxCnt)))
                Next VtxCnt
                RetLst.Add(RetLst(0))

            Case "FeatureLine"
                Dim FtrEnt As FeatureLine = CType(ChkEnt, FeatureLine)
                If TarSeg = -1 Then
                    RetLst = DeCurved(FtrEnt.BaseCurve)
                Else
                    If FtrEnt.EndParam > 0 Then
                        ' Points are taken at each whole parameter 0, 1, 2 and so on up to
                        ' EndParam; nothing is added when EndParam is 0.
                        For CurPar As Double = 0 To FtrEnt.EndParam
                            RetLst.Add(FtrEnt.GetPointAtParameter(CurPar))
                        Next CurPar
                        If TarSeg > 0 Then
                            PurgeDups(RetLst, True)
                            Dim PntDic As New SortedDictionary(Of Double, Point3d)
                            For Each CurPnt As Point3d In RetLst
                                Dim CurDis As Double = FtrEnt.GetDistAtPoint(CurPnt)
                                ' Points are keyed by distance along the line, so the
                                ' SortedDictionary keeps them in order. A second point at distance
                                ' 0, such as a closed line returning to its start, is keyed at
                                ' Length2D instead and so stays last.
                                If CurDis = 0 And PntDic.ContainsKey(CurDis) Then
                                    PntDic.Add(FtrEnt.Length2D, CurPnt)
                                Else
                                    PntDic.Add(CurDis, CurPnt)
                                End If
                            Next CurPnt
                            For Cnt As Integer = 0 To RetLst.Count - 2
                                Dim BegPnt As Point3d = RetLst(Cnt + 0)
                                Dim EndPnt As Point3d = RetLst(Cnt + 1)
                                Dim BegDis As Double = FtrEnt.GetDistAtPoint(BegPnt)
                                Dim EndDis As Double = FtrEnt.GetDistAtPoint(EndPnt)
                                Dim SegDis As Double = EndDis - BegDis
                                ' Each span between listed points is divided as in the arc case.
                                ' For example, a span from 0 to 25 with TarSeg 10 gives 2 pieces
                                ' and new distances 12.5 and 25, the latter skipped when already
                                ' keyed.
                                Dim SegLen As Double = SegDis / CInt(SegDis / TarSeg)
                                For NewDis As Double = BegDis + SegLen To BegDis + SegDis Step SegLen
                                    If Not PntDic.ContainsKey(NewDis) Then PntDic.Add(NewDis, FtrEnt.GetPointAtDist(NewDis))
                                Next NewDis
                            Next Cnt
                            RetLst.Clear()
                            ' Rebuilt from the dictionary, the list is ordered by distance along
                            ' the feature line.
                            For Each PntPar As KeyValuePair(Of Double, Point3d) In PntDic
                                RetLst.Add(PntPar.Value)
                            Next PntPar
                        End If
                    End If
                End If

            Case "Leader"
                Dim LdrEnt As Leader = CType(ChkEnt, Leader)
                ' Leaders give two points, from TipPoint and BasePoint, whatever TarSeg is;
                ' multileaders below do the same.
                RetLst.Add(TipPoint(LdrEnt))
                RetLst.Add(BasePoint(LdrEnt))

            Case "MLeader"
                Dim MldEnt As MLeader = CType(ChkEnt, MLeader)
                RetLst.Add(TipPoint(MldEnt))
                RetLst.Add(BasePoint(MldEnt))

            Case "Mline"
                Dim MlnEnt As Mline = CType(ChkEnt, Mline)
                ' A temporary lightweight polyline is built from the Mline vertices with zero
                ' bulge and widths, and the result comes from the Polyline case. To2D drops each
                ' vertex's Z, so heights come from the temporary polyline rather than from the
                ' Mline.
                Using TmpPln As New Polyline(MlnEnt.NumberOfVertices)
                    For VtxCnt As Integer = 0 To MlnEnt.NumberOfVertices - 1
                        TmpPln.AddVertexAt(VtxCnt, MlnEnt.VertexAt(VtxCnt).To2D, 0, 0, 0)
                    Next VtxCnt
                    TmpPln.Closed = MlnEnt.IsClosed
                    RetLst = Points(TmpPln, TarSeg)
                End Using

            Case "MText"
                Dim MtxEnt As MText = CType(ChkEnt, MText)
                RetLst.Add(MtxEnt.Location)

            Case "Line"
                Dim LinEnt As Line = CType(ChkEnt, Line)
                RetLst.Add(LinEnt.StartPoint)
                If TarSeg > 0 Then
                    ' A positive TarSeg splits the length into whole equal pieces as in the arc
                    ' case; for any other value only the two end points are returned.
                    Dim SegLen As Double = LinEnt.Length / CInt(LinEnt.Length / TarSeg)
                    For CurDis As Double = SegLen To LinEnt.Length Step SegLen
                        RetLst.Add(LinEnt.GetPointAtDist(CurDis))
                    Next CurDis
                End If
                RetLst.Add(LinEnt.EndPoint)

            Case "ParcelSegment"
                Dim PclSeg As ParcelSegment = CType(ChkEnt, ParcelSegment)
                    ' Points are taken at each whole parameter of the segment's base curve; TarSeg
                    ' is not used.
                    Using BasCrv As Curve = PclSeg.BaseCurve
                        For CurPar As Double = 0 To BasCrv.EndParam
                            RetLst.Add(BasCrv.GetPointAtParameter(CurPar))
                        Next CurPar
                    End Using

            Case "Pipe"
                Dim PipEnt As Pipe = CType(ChkEnt, Pipe)
                ' Only two sub-entity type values are handled. One gives the pipe's two end
                ' points; the other rebuilds the pipe's 2D circular arc as a temporary Arc and
                ' recurses. Any other value leaves the list empty.
                If PipEnt.SubEntityType = 257 Then
                    RetLst.Add(PipEnt.StartPoint)
                    RetLst.Add(PipEnt.EndPoint)
                ElseIf PipEnt.SubEntityType = 258 Then
                    Dim PipArc As CircularArc2d = PipEnt.Curve2d
                    Dim BegAng As Double = PipArc.StartAngle
                    Dim EndAng As Double = PipArc.EndAngle
                    Using TmpArc As New Arc(PipArc.Center.To3D, PipArc.Radius, BegAng, EndAng)
                        ' When the 2D arc is not clockwise, the temporary arc is rotated by π
                        ' about its center before its points are taken.
                        If Not PipArc.IsClockWise Then TmpArc.TransformBy(Matrix3d.Rotation(Math.PI, New Vector3d(0, 0, 1), TmpArc.Center))
                        RetLst = Points(TmpArc, TarSeg)
                    End Using
                End If

            Case "DBPoint"
                Dim PntEnt As DBPoint = CType(ChkEnt, DBPoint)
                RetLst.Add(PntEnt.Position)

            Case "PolyFaceMesh"
                Dim PfmEnt As PolyFaceMesh = CType(ChkEnt, PolyFaceMesh)
                ' Enumerating the mesh yields its child ids, and only PolyFaceMeshVertex children
                ' contribute positions, so face records are skipped. Opening them needs an open
                ' transaction.
                For Each VtxOid As ObjectId In PfmEnt
                    Dim VtxEnt As Entity = VtxOid.GetObject(OpenMode.ForRead)
                    If TypeOf VtxEnt Is PolyFaceMeshVertex Then
                        Dim MshVtx As PolyFaceMeshVertex = CType(VtxEnt, PolyFaceMeshVertex)
                        RetLst.Add(MshVtx.Position)
                    End If
                Next VtxOid

            Case "Polyline"
                Dim PlnEnt As Polyline = CType(ChkEnt, Polyline)
                ' Any TarSeg above −1, including fractions such as −0.5, takes the vertex path; −1
                ' and below use DeCurved.
                If TarSeg > -1 Then
                    For VtxCnt As Integer = 0 To PlnEnt.NumberOfVertices - 1
                        RetLst.Add(PlnEnt.GetPoint3dAt(VtxCnt))
                        If TarSeg > 0 Then
                            ' The span from this vertex runs to the next vertex, or, for the last
                            ' vertex, to EndParam, which on a closed polyline is the closing
                            ' segment. It is divided as in the arc case, e.g. span 0–25 with
                            ' TarSeg 10 adds points at 12.5 and 25.
                            Dim BegDis As Double = PlnEnt.GetDistanceAtParameter(GenInteger.ToDouble(VtxCnt))
                            Dim EndDis As Double = 0
                            If VtxCnt < PlnEnt.NumberOfVertices - 1 Then
                                EndDis = PlnEnt.GetDistanceAtParameter(VtxCnt + 1)
                            Else
                                EndDis = PlnEnt.GetDistanceAtParameter(PlnEnt.EndParam)
                            End If
                            Dim SegDis As Double = EndDis - BegDis
                            Dim SegLen As Double = SegDis / CInt(SegDis / TarSeg)
                            For CurDis As Double = BegDis + SegLen To BegDis + SegDis Step SegLen
                                RetLst.Add(PlnEnt.GetPointAtDist(CurDis))
                            Next CurDis
                        End If
                    Next VtxCnt
                    If PlnEnt.Closed Then
                        ' A closed polyline gets its first point appended, unless FuzzEquals
                        ' already finds the first and last points equal.
                        If Not FuzzEquals(SupExtPoint3d.First(RetLst), SupExtPoint3d.Last(RetLst), True) Then RetLst.Add(RetLst(0))
                    End If
                Else
                    RetLst = DeCurved(PlnEnt)
                End If

            Case "Polyline2d"
                Dim Pl2Ent As Polyline2d = CType(ChkEnt, Polyline2d)
                ' A database-resident polyline is walked through its vertex ids, skipping erased
                ' ones; an in-memory polyline enumerates its Vertex2d objects directly.
                If Pl2Ent.ObjectId.IsResident Then
                    For Each VtxOid As ObjectId In Pl2Ent
                        If Not VtxOid.IsErased Then
                            Dim Vtx2d As Vertex2d = VtxOid.GetObject(OpenMode.ForRead)
                            RetLst.Add(Vtx2d.Position)
                        End If
                    Next VtxOid
                Else
                    For Each MemVtx As Vertex2d In Pl2Ent
                        RetLst.Add(MemVtx.Position)
                    Next MemVtx
                End If
                ' Closed 2D polylines repeat the first point; TarSeg is not used for this type.
                If Pl2Ent.Closed Then RetLst.Add(RetLst(0))

            Case "Polyline3d"
                Dim Pl3Ent As Polyline3d = CType(ChkEnt, Polyline3d)
                ' Points are produced only when the parameter range starts at 0 and does not end
                ' at 0; otherwise the list stays empty.
                If Pl3Ent.StartParam.Equals(0.0) AndAlso Not Pl3Ent.EndParam.Equals(0.0) Then
                    For CurPar As Double = 0 To Pl3Ent.EndParam
                        RetLst.Add(Pl3Ent.GetPointAtParameter(CurPar))
                    Next CurPar
                    If Pl3Ent.Closed Then
                        If Not FuzzEquals(SupExtPoint3d.First(RetLst), SupExtPoint3d.Last(RetLst), True) Then RetLst.Add(RetLst(0))
                    End If
                    If TarSeg > 0 Then
                        PurgeDups(RetLst, True)
                        Dim PntDic As New SortedDictionary(Of Double, Point3d)
                        For Each CurPnt As Point3d In RetLst
                            ' Points are keyed by distance along the polyline, ignoring repeats,
                            ' so the SortedDictionary orders them.
                            Dim CurDis As Double = Pl3Ent.GetDistAtPoint(CurPnt)
                            If Not PntDic.ContainsKey(CurDis) Then PntDic.Add(CurDis, CurPnt)
                        Next CurPnt
                        For Cnt As Integer = 0 To RetLst.Count - 2
                            Dim BegPnt As Point3d = RetLst(Cnt + 0)
                            Dim EndPnt As Point3d = RetLst(Cnt + 1)
                            Dim BegDis As Double = Pl3Ent.GetDistAtPoint(BegPnt)
                            ' The straight distance between neighbours serves as the span length,
                            ' since each Polyline3d segment is straight. The span is then divided
                            ' as in the arc case.
                            Dim SegDis As Double = BegPnt.DistanceTo(EndPnt)
                            Dim SegLen As Double = SegDis / CInt(SegDis / TarSeg)
                            For NewDis As Double = BegDis + SegLen To BegDis + SegDis Step SegLen
                                If Not PntDic.ContainsKey(NewDis) Then PntDic.Add(NewDis, Pl3Ent.GetPointAtDist(NewDis))
                            Next NewDis
                        Next Cnt
                        RetLst.Clear()
                        For Each PntPar As KeyValuePair(Of Double, Point3d) In PntDic
                            RetLst.Add(PntPar.Value)
                        Next PntPar
                    End If
                End If

            Case "RasterImage"
                Dim RstEnt As RasterImage = CType(ChkEnt, RasterImage)
                ' Corners come from SupExtRasterRef.Corners, and the first corner is repeated to
                ' close the outline.
                RetLst = SupExtRasterRef.Corners(RstEnt)
                RetLst.Add(RetLst(0))

            Case "Solid"
                Dim SldEnt As Solid = CType(ChkEnt, Solid)
                ' Corners are visited in the order 0, 1, 3, 2, 0. A SOLID stores its third and
                ' fourth points crosswise, so this order traces its outline without crossing.
                RetLst.Add(SldEnt.GetPointAt(0))
                RetLst.Add(SldEnt.GetPointAt(1))
                RetLst.Add(SldEnt.GetPointAt(3))
                RetLst.Add(SldEnt.GetPointAt(2))
                RetLst.Add(SldEnt.GetPointAt(0))

            Case "Spline"
                Dim SplEnt As Spline = CType(ChkEnt, Spline)
                If TarSeg = 0 Then
                    ' With TarSeg 0, a spline that has fit data returns its fit points; otherwise
                    ' points are taken at each whole parameter from StartParam to EndParam.
                    If SplEnt.HasFitData Then
                        For FitCnt As Integer = 0 To SplEnt.NumFitPoints - 1
                            RetLst.Add(SplEnt.GetFitPointAt(FitCnt))
                        Next FitCnt
                    Else
                        For CurPar As Double = SplEnt.StartParam To SplEnt.EndParam
                            RetLst.Add(SplEnt.GetPointAtParameter(CurPar))
                        Next CurPar
                    End If
                ElseIf TarSeg <> 0 Then
                    Dim SplLen As Double = SplEnt.GetDistanceAtParameter(SplEnt.EndParam)
                    ' Any non-zero TarSeg samples by distance, in 100 steps by default or in steps
                    ' of TarSeg when it is positive. Interior points run from one step in to one
                    ' step short of the length, between the exact start and end points.
                    Dim SegLen As Double = SplLen / 100
                    If TarSeg > 0 Then SegLen = TarSeg
                    RetLst.Add(SplEnt.StartPoint)
                    For CurDis As Double = SegLen To SplLen - SegLen Step SegLen
                        Dim CurPnt As Point3d = SplEnt.GetPointAtDist(CurDis)
                        RetLst.Add(New Point3d(CurPnt.X, CurPnt.Y, CurPnt.Z))
                    Next CurDis
                    RetLst.Add(SplEnt.EndPoint)
                End If
                ' Closed splines repeat the first point at the end.
                If SplEnt.Closed Then RetLst.Add(RetLst(0))

            Case "Structure"
                Dim StrEnt As [Structure] = CType(ChkEnt, [Structure])
                ' Cylindrical structures become a temporary circle at StartPoint, with half of
                ' DiameterOrWidth as the radius, and go through the Circle case; TarSeg 0
                ' therefore yields only the center.
                If StrEnt.BoundingShape = BoundingShapeType.Cylinder Then
                    Dim StrRad As Double = StrEnt.DiameterOrWidth * 0.5
                    Using TmpCir As New Circle(StrEnt.StartPoint, New Vector3d(0, 0, 1), StrRad)
                        RetLst = Points(TmpCir, TarSeg)
                    End Using
                ElseIf StrEnt.BoundingShape = BoundingShapeType.Box Then
                    ' Box structures give four corners. Points half the length ahead of and behind
                    ' Position along the azimuth from Math2Azimuth are each offset half the width
                    ' at azimuth +270 and +90, passing the structure's Z, and the first corner is
                    ' repeated at the end.
                    Dim StrAzm As Double = GenMath.Math2Azimuth(StrEnt.Rotation)
                    Dim HlfWid As Double = StrEnt.DiameterOrWidth * 0.5
                    Dim HlfLen As Double = StrEnt.Length * 0.5
                    Dim FwdPnt As Point3d = PntPolar(StrEnt.Position, StrAzm, HlfLen, Double.MinValue)
                    Dim BakPnt As Point3d = PntPolar(StrEnt.Position, StrAzm + 180, HlfLen, Double.MinValue)
                    RetLst.Add(PntPolar(FwdPnt, StrAzm + 270, HlfWid, StrEnt.Position.Z))
                    RetLst.Add(PntPolar(BakPnt, StrAzm + 270, HlfWid, StrEnt.Position.Z))
                    RetLst.Add(PntPolar(BakPnt, StrAzm + 90, HlfWid, StrEnt.Position.Z))
                    RetLst.Add(PntPolar(FwdPnt, StrAzm + 90, HlfWid, StrEnt.Position.Z))
                    RetLst.Add(RetLst(0))
                Else
                    RetLst.Add(StrEnt.Position)
                End If

            Case "SurveyFigure"
                Dim FigEnt As SurveyFigure = CType(ChkEnt, SurveyFigure)
                ' Figures whose EndParam is 0 give nothing. TarSeg −1 decurves the base curve (a
                ' Polyline through DeCurved, a Polyline3d through SupExtCurve.Points), 0 takes
                ' whole parameters, and a positive value steps by TarSeg along Length2D. Other
                ' negative values give nothing.
                If FigEnt.EndParam > 0 Then
                    If TarSeg = -1 Then
                        If TypeOf FigEnt.BaseCurve Is Polyline Then
                            RetLst = DeCurved(CType(FigEnt.BaseCurve, Polyline))
                        ElseIf TypeOf FigEnt.BaseCurve Is Polyline3d Then
                            RetLst = SupExtCurve.Points(CType(FigEnt.BaseCurve, Polyline3d))
                        End If
                    ElseIf TarSeg = 0 Then
                        For CurPar As Double = 0 To FigEnt.EndParam
                            RetLst.Add(FigEnt.GetPointAtParameter(CurPar))
                        Next CurPar
                    ElseIf TarSeg > 0 Then
                        For CurDis As Double = 0 To FigEnt.Length2D Step TarSeg
                            RetLst.Add(FigEnt.GetPointAtDist(CurDis))
                        Next CurDis
                    End If
                End If

            Case "DBText"
                Dim TxtEnt As DBText = CType(ChkEnt, DBText)
                RetLst.Add(TxtEnt.Position)

            Case Else
                ' Unhandled types only print their type name to the debug output and return an
                ' empty list.
                Debug.Print(ChkEnt.GetType.Name)

        End Select

        ' Return
        Return RetLst
    End Function

    ''' <summary>
    ''' Returns String Of Entity Properties In Dictionary Format
    ''' </summary>
    ''' <param name="ChkEnt"></param>
    ''' <returns>Dictionary Of Property Name and Value Pair</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Properties(ByVal ChkEnt As Entity) As Dictionary(Of String, String)

        Dim ObjLst As New SortedDictionary(Of String, String)
        ' Reflection reads every public property of the runtime type. A getter that throws, or one
        ' returning Nothing so that ToString fails, is skipped by the Catch.
        Dim PrpArr As Reflection.PropertyInfo() = ChkEnt.GetType.GetProperties
        Dim ObjDic As Dictionary(Of String, String)
        For Each PrpInf As PropertyInfo In PrpArr
            Try
                ObjLst.Add(PrpInf.Name, PrpInf.GetValue(ChkEnt, Nothing).ToString)
            Catch ex As System.Exception
                ' Continue
            End Try
        Next PrpInf
        ' Entries are copied from the name-sorted SortedDictionary into the returned Dictionary.
        ObjDic = New Dictionary(Of String, String)
        For Each TmpTxt In ObjLst
            ObjDic.Add(TmpTxt.Key, TmpTxt.Value)
        Next TmpTxt

        Return ObjDic
    End Function

    ''' <summary>
    ''' Returns List Of Entity Properties
    ''' </summary>
    ''' <param name="ChkEnt"></param>
    ''' <param name="ExcLst">Property Names To Exclude</param>
    ''' <returns>Property Info List</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function PropertyList(ByVal ChkEnt As Entity, _
                        Optional ByVal ExcLst As List(Of String) = Nothing) As List(Of PropertyInfo)

        ' Returns
        Dim RetInf As New List(Of PropertyInfo)(ChkEnt.GetType.GetProperties)

        ' Exclude List
        If ExcLst IsNot Nothing Then
            ' Indices to remove are collected first, because the list cannot change while it is
            ' being enumerated.
            Dim Cnt As Integer = 0
            Dim DelLst As New List(Of Integer)
            For Each PrpInf As PropertyInfo In RetInf
                ' Names are matched case-sensitively through List.Contains.
                If ExcLst.Contains(PrpInf.Name) Then
                    DelLst.Add(Cnt)
                End If
                Cnt += 1
            Next PrpInf

            ' Reverse List And Remove
            DelLst.Reverse()
            ' Removing from the highest index down keeps the remaining indices valid; e.g. indices
            ' 1 and 4 are removed as 4, then 1.
            For Each Cnt In DelLst
                RetInf.RemoveAt(Cnt)
            Next Cnt
        End If

        ' Return
        Return RetInf
    End Function

    ''' <summary>
    ''' Color As Displayed, Resolving ByLayer
    ''' </summary>
    ''' <param name="ChkEnt">Drawing Entity</param>
    ''' <returns>Displayed Color</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ColorShown(ByVal ChkEnt As Entity) As Integer

        ' Returns
        Dim ColInx As Integer = 256

        ' Set Index
        If ChkEnt.Color.ColorIndex = 256 Then
            ' Derive From Layer
            Dim CurLyr As LayerTableRecord : CurLyr = ChkEnt.LayerId.GetObject(OpenMode.ForRead)
            ' Only a ByLayer entity (index 256) is resolved. An ACI layer color gives its index
            ' directly, and any other color method goes through EntityColor.LookUpAci on the
            ' layer's RGB. An entity with its own color returns the initial 256.
            If CurLyr.Color.ColorMethod = ColorMethod.ByAci Then
                ' Direct ACI
                ColInx = CurLyr.Color.ColorIndex
            Else
                ' Lookup From RGB
                ColInx = EntityColor.LookUpAci(CurLyr.Color.Red, CurLyr.Color.Green, CurLyr.Color.Blue)
            End If
        Else
            ' Ignore
        End If

        Return ColInx
    End Function

    ''' <summary>
    ''' TrueColor - Resolves ByLayer
    ''' </summary>
    ''' <param name="ChkEnt">Entity</param>
    ''' <returns>System Color</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function TrueColor(ByVal ChkEnt As Entity) As System.Drawing.Color

        ' Returns
        Dim RetCol As System.Drawing.Color

        ' Set Index
        If ChkEnt.ColorIndex = 256 Then
            ' Derive From Layer
            Dim CurLyr As LayerTableRecord : CurLyr = ChkEnt.LayerId.GetObject(OpenMode.ForRead)
            ' A ByLayer entity takes the layer's color. The transparency check uses the entity's
            ' own setting, while the alpha value comes from the layer.
            RetCol = CurLyr.Color.ColorValue
            If ChkEnt.Transparency.IsByAlpha Then
                Try
                    ' If reading the alpha or building the color throws, the color is rebuilt
                    ' fully opaque with alpha 255.
                    RetCol = System.Drawing.Color.FromArgb(CurLyr.Transparency.Alpha, RetCol.R, RetCol.G, RetCol.B)
                Catch ex As System.Exception
                    RetCol = System.Drawing.Color.FromArgb(255, RetCol.R, RetCol.G, RetCol.B)
                End Try
            End If
        Else
            ' Use Entity Color
            RetCol = ChkEnt.Color.ColorValue
            If ChkEnt.Transparency.IsByAlpha Then
                Try
                    ' An entity with its own color uses its own color and alpha, with the same
                    ' opaque fallback.
                    RetCol = System.Drawing.Color.FromArgb(ChkEnt.Transparency.Alpha, RetCol.R, RetCol.G, RetCol.B)
                Catch ex As System.Exception
                    RetCol = System.Drawing.Color.FromArgb(255, RetCol.R, RetCol.G, RetCol.B)
                End Try
            End If
        End If

        ' Return
        Return RetCol
    End Function

    ''' <summary>
    ''' Gets Entity Elevation
    ''' </summary>
    ''' <param name="PrcEnt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetElevation(ByVal PrcEnt As Entity) As Double

        Dim RetVal As Double = 0
        If TypeOf PrcEnt Is Hatch Then
            Dim HchEnt As Hatch = CType(PrcEnt, Hatch)
            RetVal = HchEnt.Elevation
        ElseIf TypeOf PrcEnt Is Polyline Then
            Dim PlnEnt As Polyline = CType(PrcEnt, Polyline)
            RetVal = PlnEnt.Elevation
        Else
            Dim WrkExt As Extents3d
            WrkExt = PrcEnt.GeometricExtents
            Dim WrkDep As Double = Depth(WrkExt)
            ' Other entities report an elevation only when Depth of their extents is 0, using the
            ' Z of the extents' center. For example, a flat entity at Z 5 gives 5, while one with
            ' non-zero depth gives 0.
            If WrkDep = 0 Then RetVal = Center(PrcEnt.GeometricExtents).Z
        End If

        ' Return
        Return RetVal
    End Function

    ''' <summary>
    ''' Sets Entity Elevation
    ''' </summary>
    ''' <param name="PrcEnt">Processing Entity</param>
    ''' <param name="NewElv">New Elevation</param>
    ''' <remarks>
    ''' <para> Note: For Polyline, ChangeElev is Absolute Elevation</para>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SetElevation(ByVal PrcEnt As Entity, _
                                ByVal NewElv As Double)

        ' Process
        If TypeOf PrcEnt Is Hatch Then
            ' The entity must be open for write; hatches and lightweight polylines get NewElv set
            ' directly.
            Dim HchEnt As Hatch = CType(PrcEnt, Hatch)
            HchEnt.Elevation = NewElv
        ElseIf TypeOf PrcEnt Is Polyline Then
            Dim PlnEnt As Polyline = CType(PrcEnt, Polyline)
            PlnEnt.Elevation = NewElv
        Else
            Dim WrkExt As Extents3d
            WrkExt = PrcEnt.GeometricExtents
            Dim WrkDep As Double = Depth(WrkExt)
            If WrkDep = 0 Then
                Dim CurElv As Double = Center(PrcEnt.GeometricExtents).Z
                ' Flat entities are moved by the difference to the new elevation, e.g. a current
                ' center Z of 5 and NewElv 12 give a displacement of (0,0,7). Entities with
                ' non-zero depth are left unchanged.
                Dim ElvVec As New Vector3d(0, 0, NewElv - CurElv)
                PrcEnt.TransformBy(Matrix3d.Displacement(ElvVec))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Plotted Curve Segments
    ''' </summary>
    ''' <param name="ChkEnt">Check Entity</param>
    ''' <returns> List Of Segments</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Segments(ByVal ChkEnt As Entity) As List(Of Segment)
        Dim RetLst As New List(Of Segment)

        If TypeOf ChkEnt Is Line Then

            Dim LinEnt As Line = CType(ChkEnt, Line)
            Dim LinSeg As New Segment
            LinSeg.BegPnt = LinEnt.StartPoint
            LinSeg.EndPnt = LinEnt.EndPoint
            RetLst.Add(LinSeg)

        ElseIf TypeOf ChkEnt Is Polyline Then
            Dim PlnEnt As Polyline = CType(ChkEnt, Polyline)
            Dim SegBeg, SegEnd As Integer
            ' An open polyline with n vertices yields n−1 segments, a closed one n. For example, 4
            ' closed vertices give counters 0–3, and counter 3 becomes the closing segment from
            ' vertex 3 back to vertex 0.
            For CnvTnt As Integer = 0 To CInt(IIf(PlnEnt.Closed, PlnEnt.NumberOfVertices - 1, PlnEnt.NumberOfVertices - 2))
                If CnvTnt < PlnEnt.NumberOfVertices - 1 Then
                    SegBeg = CnvTnt
                    SegEnd = CnvTnt + 1
                Else
                    SegBeg = PlnEnt.NumberOfVertices - 1
                    SegEnd = 0
                End If
                Dim PlnSeg As New Segment
                PlnSeg.BegPnt = PlnEnt.GetPoint3dAt(SegBeg)
                PlnSeg.EndPnt = PlnEnt.GetPoint3dAt(SegEnd)
                ' Each segment keeps the bulge stored at its start vertex, so the closing segment
                ' uses the last vertex's bulge.
                PlnSeg.BulFac = PlnEnt.GetBulgeAt(SegBeg)

                RetLst.Add(PlnSeg)
            Next CnvTnt
        End If

        ' Entities other than Line and Polyline return an empty list.
        Return RetLst
    End Function

    ''' <summary>
    ''' Adds Allowed Object Types To Prompt Entity Options
    ''' </summary>
    ''' <param name="SelOpt">Reference Prompt Entity Options</param>
    ''' <remarks>
    ''' <para> Text </para>
    ''' <para> Dimension, Leader, MLeader </para>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub AddAllowed(ByRef SelOpt As PromptEntityOptions)

        ' Annotation Classes
        SelOpt.AddAllowedClass(GetType(Dimension), True)
        ' PromptEntityOptions accepts AddAllowedClass only after SetRejectMessage has been called,
        ' so callers set the message first. The True argument asks for exact class matches.
        SelOpt.AddAllowedClass(GetType(Leader), True)
        SelOpt.AddAllowedClass(GetType(MLeader), True)
        SelOpt.AddAllowedClass(GetType(MText), True)
        SelOpt.AddAllowedClass(GetType(DBText), True)

    End Sub

    ''' <summary>
    ''' Confirms Entity Types With Text
    ''' </summary>
    ''' <param name="AnnEnt">Any Object</param>
    ''' <returns>Yes or No</returns>
    ''' <remarks>
    ''' <para> Attribute, Text, Leader, MText, Dimension, Tolerance </para>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function HasText(ByVal AnnEnt As Entity) As Boolean

        ' Covers the same types that GetText and SetText handle; anything else returns False.
        If TypeOf AnnEnt Is AttributeReference Then
            Return True
        ElseIf TypeOf AnnEnt Is Dimension Then
            Return True
        ElseIf TypeOf AnnEnt Is Leader Then
            Return True
        ElseIf TypeOf AnnEnt Is MText Then
            Return True
        ElseIf TypeOf AnnEnt Is DBText Then
            Return True
        ElseIf TypeOf AnnEnt Is FeatureControlFrame Then
            Return True
        ElseIf TypeOf AnnEnt Is MLeader Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns Text Of Supported Annotation Entities
    ''' </summary>
    ''' <param name="AnnEnt">Any Object</param>
    ''' <returns>Text</returns>
    ''' <remarks>
    ''' <para> Supports AttributeReference, DBText, Dimension, Leader, MText, Mleader, FrameControl</para>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetText(ByVal AnnEnt As Entity, Optional ByVal IncCod As Boolean = True) As String

        ' Returns
        Dim TxtStr As String = ""

        ' Iterate
        If TypeOf AnnEnt Is AttributeReference Then
            Dim AtrEnt As AttributeReference : AtrEnt = AnnEnt
            If AtrEnt.IsMTextAttribute Then
                Dim MtxEnt As MText : MtxEnt = AtrEnt.MTextAttribute
                ' IncCod True returns Contents with its formatting codes, False returns the plain
                ' Text. IIf evaluates both arguments, so both properties are read either way.
                TxtStr = CType(IIf(IncCod, MtxEnt.Contents, MtxEnt.Text), String)
            Else
                TxtStr = AtrEnt.TextString
            End If

        ElseIf TypeOf AnnEnt Is Dimension Then
            Dim DimEnt As Dimension : DimEnt = AnnEnt
            ' For a dimension this is its text override string, not the measured value.
            TxtStr = DimEnt.DimensionText

        ElseIf TypeOf AnnEnt Is Leader Then
            Dim LdrEnt As Leader : LdrEnt = AnnEnt
            ' A leader without a valid annotation id yields the empty string, and opening its
            ' MText needs an open transaction.
            If LdrEnt.Annotation.IsValid Then
                Dim MtxEnt As MText : MtxEnt = LdrEnt.Annotation.GetObject(OpenMode.ForRead)
                TxtStr = CType(IIf(IncCod, MtxEnt.Contents, MtxEnt.Text), String)
            End If

        ElseIf TypeOf AnnEnt Is MText Then
            Dim MtxEnt As MText : MtxEnt = AnnEnt
            TxtStr = CType(IIf(IncCod, MtxEnt.Contents, MtxEnt.Text), String)

        ElseIf TypeOf AnnEnt Is DBText Then
            Dim TxtEnt As DBText : TxtEnt = AnnEnt
            TxtStr = TxtEnt.TextString

        ElseIf TypeOf AnnEnt Is FeatureControlFrame Then
            Dim FcfEnt As FeatureControlFrame : FcfEnt = AnnEnt
            TxtStr = FcfEnt.Text
        ElseIf TypeOf AnnEnt Is MLeader Then
            Dim MldEnt As MLeader : MldEnt = AnnEnt
            ' A multileader without MText content yields the empty string, as does any unsupported
            ' type.
            If MldEnt.MText IsNot Nothing Then TxtStr = CType(IIf(IncCod, MldEnt.MText.Contents, MldEnt.MText.Text), String)
        End If

        ' Return
        Return TxtStr
    End Function

    ''' <summary>
    ''' Sets Text Of Supported Annotation Entities
    ''' </summary>
    ''' <param name="AnnEnt">Any Object</param>
    ''' <param name="TxtStr">New Text</param>
    ''' <remarks>
    ''' <para> Supports AttributeReference, DBText, Dimension, Leader, MText, Mleader, FrameControl</para>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SetText(ByRef AnnEnt As Entity, ByVal TxtStr As String)

        ' The entity must be open for write; unsupported types are left unchanged.
        If TypeOf AnnEnt Is AttributeReference Then
            Dim AtrEnt As AttributeReference : AtrEnt = AnnEnt
            If AtrEnt.IsMTextAttribute Then
                Dim MtxEnt As MText : MtxEnt = AtrEnt.MTextAttribute
                MtxEnt.Contents = TxtStr
                ' The edited MText is assigned back, and UpdateMTextAttribute is called so the
                ' attribute picks up the new contents.
                AtrEnt.MTextAttribute = MtxEnt
                AtrEnt.UpdateMTextAttribute()
            Else
                AtrEnt.TextString = TxtStr
            End If

        ElseIf TypeOf AnnEnt Is Dimension Then
            Dim DimEnt As Dimension : DimEnt = AnnEnt
            DimEnt.DimensionText = TxtStr

        ElseIf TypeOf AnnEnt Is Leader Then
            Dim LdrEnt As Leader : LdrEnt = AnnEnt
            If LdrEnt.Annotation.IsValid Then
                ' The leader's annotation MText is a separate object, opened for write through the
                ' transaction.
                Dim MtxEnt As MText : MtxEnt = LdrEnt.Annotation.GetObject(OpenMode.ForWrite)
                MtxEnt.Contents = TxtStr
            End If

        ElseIf TypeOf AnnEnt Is MText Then
            Dim MtxEnt As MText : MtxEnt = AnnEnt
            MtxEnt.Contents = TxtStr

        ElseIf TypeOf AnnEnt Is DBText Then
            Dim TxtEnt As DBText : TxtEnt = AnnEnt
            TxtEnt.TextString = TxtStr

        ElseIf TypeOf AnnEnt Is FeatureControlFrame Then
            Dim FcfEnt As FeatureControlFrame : FcfEnt = AnnEnt
            FcfEnt.Text = TxtStr

        ElseIf TypeOf AnnEnt Is MLeader Then
            Dim MldEnt As MLeader : MldEnt = AnnEnt
            Dim TmpMtx As MText : TmpMtx = MldEnt.MText
            TmpMtx.Contents = TxtStr
            ' The MText is reassigned to the multileader so the changed contents take effect.
            MldEnt.MText = TmpMtx

        End If

    End Sub

    ''' <summary>
    ''' Updates Entity
    ''' </summary>
    ''' <param name="ChkEnt">Check Entity</param>
    ''' <remarks>
    ''' <para> Necessary After Entities Are Modified </para>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Update(ByVal ChkEnt As Entity)
        Dim ZerVec As New Vector3d(0, 0, 0)
        ' A zero displacement leaves the geometry unchanged but still runs TransformBy, which
        ' requires the entity to be open for write and records it as modified.
        ChkEnt.TransformBy(Matrix3d.Displacement(ZerVec))
    End Sub

    ''' <summary>
    ''' Deletes XData
    ''' </summary>
    ''' <param name="PrcEnt">Processing Entity</param>
    ''' <param name="AppNam">Application Name</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub XdataDelete(ByRef PrcEnt As Entity, ByVal AppNam As String)

        ' Upgrade Open
        If Not PrcEnt.IsWriteEnabled Then PrcEnt.UpgradeOpen()

        ' Set XData Buffer To Application Name Only
        PrcEnt.XData = New ResultBuffer(New TypedValue(1001, AppNam))

    End Sub

    ''' <summary>
    ''' Gets LayoutExtendedData Applicate Type And Values
    ''' </summary>
    ''' <param name="PrcEnt">Processing Entity</param>
    ''' <param name="AppNam">Application Name</param>
    ''' <param name="RetTyp">Returned Type</param>
    ''' <param name="RetDat">Returned Data</param>
    ''' <returns>True On Success</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function XdataGet(ByVal PrcEnt As Entity, _
                             ByVal AppNam As String, _
                             ByRef RetTyp As Array, _
                             ByRef RetDat As Array) As Boolean

        ' Return Value
        Dim RetVal As Boolean

        ' Has The Application
        If XdataNames(PrcEnt).Contains(AppNam) Then
            ' Collect XData Into Arrays
            Dim ResItr As Array : ResItr = PrcEnt.GetXDataForApplication(AppNam).AsArray
            ' Type codes and values are copied pairwise into parallel arrays, starting with the
            ' 1001 application-name entry. RetTyp and RetDat are replaced only on success; an
            ' absent application or an empty buffer returns False.
            If ResItr.Length > 0 Then
                Dim PosCnt As Integer = 0
                Dim DatTyp(ResItr.Length - 1) As Int16
                Dim DatVal(ResItr.Length - 1) As Object
                For Each ResVal As TypedValue In ResItr
                    DatTyp(PosCnt) = ResVal.TypeCode
                    DatVal(PosCnt) = ResVal.Value
                    PosCnt += 1
                Next ResVal
                RetTyp = DatTyp
                RetDat = DatVal

                ' Success
                RetVal = True
            End If
        End If

        ' Return
        Return RetVal
    End Function

    ''' <summary>
    ''' Collects All XData Applicate Names
    ''' </summary>
    ''' <param name="PrcEnt"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function XdataNames(ByRef PrcEnt As Entity) As List(Of String)

        ' Return List
        Dim RetLst As New List(Of String)

        ' Every 1001 entry is an application name, and the entries that follow it are skipped. An
        ' entity without XData gives an empty list.
        If PrcEnt.XData IsNot Nothing Then
            ' Collect All Application Names
            Dim XdatEnm As ResultBufferEnumerator = PrcEnt.XData.GetEnumerator
            Do While XdatEnm.MoveNext
                Dim XdatCrt As TypedValue = XdatEnm.Current
                If XdatCrt.TypeCode = DxfCode.ExtendedDataRegAppName Then
                    RetLst.Add(XdatCrt.Value.ToString)
                End If
            Loop
        End If

        ' Return
        Return RetLst
    End Function

    ''' <summary>
    ''' Sets XData Values
    ''' </summary>
    ''' <param name="PrcEnt"></param>
    ''' <param name="AddTyp">Data Type Array Of TypedValues</param>
    ''' <param name="AddDat">Data Value Array Of TypedValues</param>
    ''' <returns>True On Success</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function XdataSet(ByRef PrcEnt As Entity, _
                             ByVal AddTyp As Array, _
                             ByVal AddDat As Array) As Boolean

        ' Define Return Value
        Dim RetVal As Boolean = False

        ' Uses the caller's top transaction. When none is open, TraSav is Nothing, GetObject
        ' throws inside the Try, and False is returned.
        Dim TraSav As Transaction : TraSav = ActDbs.TransactionManager.TopTransaction
        Try
            ' Quick Add Application Name
            Using AppItr As RegAppTable = TraSav.GetObject(ActDbs.RegAppTableId, OpenMode.ForWrite)
                ' AddDat(0) must hold the application name, which is registered here if missing.
                ' AddTyp and AddDat are read as parallel arrays up to UBound(AddTyp).
                If AppItr.Has(AddDat(0)) = False Then
                    ' Add Registered Application Name
                    Using RegApp As New RegAppTableRecord
                        RegApp.Name = AddDat(0)
                        AppItr.Add(RegApp)
                        TraSav.AddNewlyCreatedDBObject(RegApp, True)
                    End Using
                End If

                ' Now Add XData
                Using NewXdt As New ResultBuffer
                    For NewCnt As Integer = 0 To UBound(AddTyp)
                        NewXdt.Add(New TypedValue(AddTyp(NewCnt), AddDat(NewCnt)))
                    Next NewCnt
                    ' The new buffer replaces the entity's XData for the applications it names.
                    ' The entity must be open for write; otherwise the assignment throws and False
                    ' is returned.
                    PrcEnt.XData = NewXdt
                End Using

                ' Success
                RetVal = True
            End Using
        Catch ex As System.Exception
            ' Error, Return Something
            RetVal = False
        End Try

        ' Return
        Return RetVal
    End Function

    ''' <summary>
    ''' Gets Extended nData Key Value Pairs XData 1001 Values
    ''' </summary>
    ''' <param name="PrcEnt">Drawing Object</param>
    ''' <param name="AppNam">Application Name</param>
    ''' <returns>Dictionary Of Key-Value Pairs</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetExtended(ByVal PrcEnt As Entity, _
                                Optional ByVal AppNam As String = "DSMW_XDATA") As Dictionary(Of String, String)

        ' Returns
        Dim RetDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ' Get XData Values
        Dim XdatBuf As Object : XdatBuf = PrcEnt.GetXDataForApplication(AppNam)

        ' Iterate Buffer And Filter Values
        If XdatBuf IsNot Nothing Then

            ' Convert To Array
            Dim XdatRes As Array : XdatRes = XdatBuf.AsArray
            ' GetXDataForApplication gives Nothing when the entity holds no data for AppNam, which
            ' leaves the dictionary empty.
            If XdatRes.Length > 0 Then
                For Each TypVal As TypedValue In XdatRes
                    If TypVal.TypeCode = DxfCode.ExtendedDataAsciiString Then

                        ' Add Pair To Dictionary
                        Dim ResVal As String : ResVal = CType(TypVal.Value, String)
                        Dim KeyTxt As String, ValTxt As String
                        ' Only 1000 ASCII strings are read, each split at its first ¦, e.g.
                        ' Owner¦Road¦A gives key Owner and value Road¦A. Strings with no
                        ' separator, or with it at position 0 (an empty key), are ignored; for
                        ' repeated keys the first wins, compared case-insensitively.
                        Dim SepPos As Integer : SepPos = ResVal.IndexOf("¦")
                        If SepPos > 0 Then
                            KeyTxt = ResVal.Substring(0, SepPos)
                            ValTxt = ResVal.Substring(SepPos + 1)

                            ' Set Value
                            If Not RetDic.ContainsKey(KeyTxt) Then
                                RetDic.Add(KeyTxt, ValTxt)
                            End If
                        End If
                    End If
                Next TypVal
            End If
        End If

        ' Return
        Return RetDic
    End Function

    ''' <summary>
    ''' Sets Extended Data
    ''' </summary>
    ''' <param name="PrcEnt"></param>
    ''' <param name="SetDic">Set Data</param>
    ''' <param name="AppNam">Application Name</param>
    ''' <returns>True On Success</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function SetExtended(ByRef PrcEnt As Entity, _
                               ByVal SetDic As Dictionary(Of String, String), _
                               Optional ByVal AppNam As String = "DSMW_XDATA") As Boolean

        ' Returns
        Dim RetVal As Boolean = False

        ' Get Arrays From Dictionary
        If SetDic.Count > 0 Then
            ' The RegApp table is opened through ActDbs and the record added through ActTrn, so an
            ' active transaction on the entity's drawing is expected. An empty SetDic writes
            ' nothing and returns False.
            Using AppItr As RegAppTable = ActDbs.RegAppTableId.GetObject(OpenMode.ForWrite)
                If AppItr.Has(AppNam) = False Then
                    ' Add Registered Application Name
                    Using RegApp As New RegAppTableRecord
                        RegApp.Name = AppNam
                        AppItr.Add(RegApp)
                        ActTrn.AddNewlyCreatedDBObject(RegApp, True)
                    End Using
                End If
            End Using

            ' Now Add XData
            Using NewXdt As New ResultBuffer
                NewXdt.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
                For Each SetPar As KeyValuePair(Of String, String) In SetDic
                    ' Each pair is stored as one 1000 string, key¦value, the format GetExtended
                    ' parses. A key containing ¦ is read back split at that first separator.
                    Dim NewTxt As String : NewTxt = SetPar.Key & "¦" & SetPar.Value
                    NewXdt.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, NewTxt))
                Next SetPar

                ' Get Clean Entity
                If Not PrcEnt.IsWriteEnabled Then PrcEnt.UpgradeOpen()
                ' Assigning the buffer replaces all existing XData of AppNam with exactly these
                ' pairs.
                PrcEnt.XData = NewXdt
                RetVal = True
            End Using
        End If

        ' Return
        Return RetVal
    End Function

    ''' <summary>
    ''' Gets Dictionary XRecord Data ResultBuffer
    ''' </summary>
    ''' <param name="PrcEnt">Processing Entity</param>
    ''' <param name="DicKey">Dictionary Key</param>
    ''' <returns>Xrecord Data Result Buffer On Success, Otherwise Nothing</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function XRecordGet(ByRef PrcEnt As Entity, _
                               ByVal DicKey As String) As ResultBuffer

        ' ' Returns
        Dim RetVal As ResultBuffer = Nothing

        ' Get Dictionary
        Dim ExtDic As ObjectId : ExtDic = PrcEnt.ExtensionDictionary
        ' IsValid is False when the entity has no extension dictionary, and Nothing is returned;
        ' opening the dictionary needs a transaction.
        If ExtDic.IsValid Then

            ' Validate Data
            Dim ModDic As DBDictionary : ModDic = ExtDic.GetObject(OpenMode.ForRead)
            If ModDic.Contains(DicKey) Then
                ' The Xrecord's Data buffer is returned as read; a missing key returns Nothing.
                Dim RecRst As Xrecord : RecRst = CType(CType(ModDic(DicKey), ObjectId).GetObject(OpenMode.ForRead), Xrecord)
                RetVal = RecRst.Data
            End If

        End If

        ' Return
        Return RetVal
    End Function

    ''' <summary>
    ''' Sets Dictionary Set Data ResultBuffer
    ''' </summary>
    ''' <param name="PrcEnt">Processing Entity</param>
    ''' <param name="DicKey">Dictionary Key For Set Data</param>
    ''' <param name="ResBuf">Dictionary Data ResultBuffer</param>
    ''' <returns>True On Success</returns>
    ''' <remarks>
    ''' <para> Currently Will Not replace, only add </para>
    ''' </remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function XRecordSet(ByRef PrcEnt As Entity, _
                               ByVal DicKey As String, _
                               ByVal ResBuf As ResultBuffer) As Boolean

        ' Define RetVal As True On Success
        Dim RetVal As Boolean = False

        ' Objects
        If GenStrings.IsValid(DicKey) Then
            ' A key that fails GenStrings.IsValid returns False with nothing written.
            Dim ExtDic As ObjectId : ExtDic = PrcEnt.ExtensionDictionary
            If ExtDic.IsNull Then
                ' Add New Extension Dictionary And Get ID
                PrcEnt.CreateExtensionDictionary()
                ' Creating the extension dictionary needs the entity to be open for write.
                ExtDic = PrcEnt.ExtensionDictionary
            End If

            ' Modification Dictionary For Point
            Dim ModDic As DBDictionary = ExtDic.GetObject(OpenMode.ForWrite)

            ' Add To Dictionary
            If ModDic.Contains(DicKey) = False Then
                ' An existing key is left untouched, and the call still returns True.
                Dim NewRec As New Xrecord
                NewRec.Data = ResBuf
                ModDic.SetAt(DicKey, NewRec)
                ' The Xrecord is added to the dictionary first, then registered with the
                ' transaction manager of the entity's database.
                PrcEnt.Database.TransactionManager.AddNewlyCreatedDBObject(NewRec, True)
            End If

            ' Success
            RetVal = True
        End If

        ' Return
        Return RetVal
    End Function

    ''' <summary>
    ''' Gets Extents Of List Of Entities
    ''' </summary>
    ''' <param name="ChkLst">List Of Entities</param>
    ''' <returns>Extents 3D</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Extents(ByVal ChkLst As List(Of Entity)) As Extents3d

        ' Returns
        Dim RetExt As New Extents3d
        ' The first entity's extents seed the result, so a default-constructed Extents3d never
        ' joins the union, and later entities only widen it. An empty list returns the default
        ' value.
        Dim HasExt As Boolean = False

        ' Add Extents
        For Each ChkEnt As Entity In ChkLst
            If HasExt Then RetExt.AddExtents(ChkEnt.GeometricExtents) Else RetExt = ChkEnt.GeometricExtents
            HasExt = True
        Next

        ' Return
        Return RetExt
    End Function

End Module
