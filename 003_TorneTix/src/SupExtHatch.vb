' Turns the boundary loops of a hatch into lightweight polylines or into line segments. A loop is
' read either as a bulge-vertex polyline or as a chain of 2D lines and circular arcs. For a chain,
' BulgeFromAngles turns each arc into the bulge of the vertex where it starts, and the chain is
' closed when its last point returns to its first. CreateBoundaries adds the polylines to the
' hatch's owner block inside the current top transaction and returns their ids. ToPolylines keeps
' them outside the database, tags each one as outer or inner, and sorts them with StringPolyline.
' ToSegments instead explodes patterned hatches into their pattern lines.
Option Explicit On
Option Infer Off

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module SupExtHatch

    ''' <summary>
    ''' Instantiate a Polyline for each each loop of an Hatch and add them to the Database
    ''' </summary>
    ''' <param name="HatObj">Hatch</param>
    ''' <returns>ObjectId List of newly added Polylines</returns>
    <Runtime.CompilerServices.Extension>
    Public Function CreateBoundaries(ByVal HatObj As Hatch) As List(Of ObjectId)
        ' Ids are collected in loop order. A loop whose curve collection is Nothing adds no entry,
        ' so the list can be shorter than NumberOfLoops.
        Dim OutPolIds As New List(Of ObjectId)
        '---
        Dim ActDb As Database = HatObj.Database
        ' The caller must already have a transaction open on the hatch's database, because
        ' TopTransaction is Nothing otherwise and the next GetObject fails. The new polylines go
        ' into the block that owns the hatch, so they land in the same space or block definition.
        Dim ActTrn As Transaction = ActDb.TransactionManager.TopTransaction
        '---
        Dim BtrBlk As BlockTableRecord = ActTrn.GetObject(HatObj.BlockId, OpenMode.ForWrite)
        '----------------------------------------------------------------------- Process Loops
        Dim LpsNmb As Integer = HatObj.NumberOfLoops
        For Lp As Integer = 0 To LpsNmb - 1
            Dim ActLop As HatchLoop = HatObj.GetLoopAt(Lp)
            Dim ActTyp As HatchLoopTypes = HatObj.LoopTypeAt(Lp)
            ' Loop types are bit flags, so the Polyline bit is tested with And. Such loops carry
            ' their vertices and bulges directly, while other loops are described by separate edge
            ' curves.
            If (HatObj.LoopTypeAt(Lp) And HatchLoopTypes.Polyline) = HatchLoopTypes.Polyline Then
                Dim CntPts As BulgeVertexCollection = ActLop.Polyline
                Dim VrtNmb As Integer = CntPts.Count
                ' Vertex widths are set to 0. This polyline keeps default properties, whereas the
                ' edge branch below copies the hatch's properties with SetPropertiesFrom.
                Using ActPol As New Polyline(VrtNmb)
                    '------------------------------------------------------------------- Vertices
                    For IdxPts As Integer = 0 To CntPts.Count - 1
                        Dim ActPts As BulgeVertex = CntPts(IdxPts)
                        ActPol.AddVertexAt(IdxPts, ActPts.Vertex, ActPts.Bulge, 0, 0)
                    Next
                    '------------------------------------------------------------------- Add
                    BtrBlk.AppendEntity(ActPol)
                    ActTrn.AddNewlyCreatedDBObject(ActPol, True)
                    '------------------------------------------------------------------- Return
                    OutPolIds.Add(ActPol.ObjectId)
                End Using
            Else
                Dim dAngBlt As Double = 0.0
                '--------------------------------------------------------------- Curve Collection
                Dim CrvCol As Curve2dCollection = ActLop.Curves
                ' Edge loops are chained edge by edge. The first edge also supplies its start
                ' point, and every later edge supplies only its end point, on the assumption that
                ' each edge starts where the previous one ended. Only LineSegment2d and
                ' CircularArc2d edges are read; any other edge type is passed over.
                If CrvCol IsNot Nothing Then
                    Using ActPol As New Polyline
                        '------------------------------------------------------------- Add Vertices
                        ActPol.SetPropertiesFrom(HatObj)
                        ' For three lines (0,0)-(4,0), (4,0)-(4,3) and (4,3)-(0,0), the chain gets
                        ' (0,0), (4,0), (4,3), (0,0). After the loop the repeated last point
                        ' equals the first, so it is removed and the polyline is marked Closed
                        ' with three vertices. A chain that does not return to its start stays
                        ' open.
                        For Each ActCrv2d As Curve2d In CrvCol
                            If TypeOf ActCrv2d Is LineSegment2d Then
                                Dim ActEnt As LineSegment2d = CType(ActCrv2d, LineSegment2d)
                                If ActPol.NumberOfVertices = 0 Then ActPol.AddVertexAt(ActPol.NumberOfVertices, ActEnt.StartPoint, 0, 0, 0)
                                ActPol.AddVertexAt(ActPol.NumberOfVertices, ActEnt.EndPoint, 0, 0, 0)
                            ElseIf TypeOf ActCrv2d Is CircularArc2d Then
                                Dim ActEnt As CircularArc2d = CType(ActCrv2d, CircularArc2d)
                                '-------------------------------------------------------- First Point
                                If ActPol.NumberOfVertices = 0 Then ActPol.AddVertexAt(ActPol.NumberOfVertices, ActEnt.StartPoint, BulgeFromAngles(ActEnt.StartAngle, ActEnt.EndAngle, ActEnt.IsClockWise), 0, 0)
                                '------------------------------------------------------- Current Point
                                dAngBlt = BulgeFromAngles(ActEnt.StartAngle, ActEnt.EndAngle, ActEnt.IsClockWise)
                                ' An arc's bulge belongs on the vertex where the arc starts, which
                                ' is the last vertex added so far. Its end point is then added
                                ' with bulge 0 until a following arc sets it. On the first edge
                                ' the vertex was already given the same bulge, so this call only
                                ' repeats it.
                                ActPol.SetBulgeAt(ActPol.NumberOfVertices - 1, dAngBlt)
                                ActPol.AddVertexAt(ActPol.NumberOfVertices, ActEnt.EndPoint, 0, 0, 0)
                            End If
                        Next
                        '----------------------------------------------------------- Close if Needed
                        If ActPol.NumberOfVertices > 0 AndAlso ActPol.GetPoint2dAt(ActPol.NumberOfVertices - 1) = ActPol.GetPoint2dAt(0) Then ActPol.RemoveVertexAt(ActPol.NumberOfVertices - 1) : ActPol.Closed = True
                        '----------------------------------------------------------------- Add
                        BtrBlk.AppendEntity(ActPol)
                        ActTrn.AddNewlyCreatedDBObject(ActPol, True)
                        '------------------------------------------------------------------- Add
                        OutPolIds.Add(ActPol.ObjectId)
                    End Using
                End If
            End If
        Next Lp
        '----------------------------------------------------------------------------- Return
        Return OutPolIds
    End Function

    ''' <summary>
    ''' Iterate Hatch Loops and instantiate a Polyline for each of them, giving it a code (I=Internal, O=External)
    ''' </summary>
    ''' <param name="HatObj">Hatch</param>
    ''' <returns>List(Of KeyValuePair<string, Polyline>)</returns>
    <Runtime.CompilerServices.Extension>
    Public Function ToPolylines(ByVal HatObj As Hatch) As List(Of KeyValuePair(Of String, Polyline))
        ' Nothing is added to a database here. The returned polylines are new in-memory objects
        ' that the caller owns and must dispose or append. After the loop the list is sorted by
        ' key, so every "I" loop precedes every "O" loop. List.Sort is not stable, so the order of
        ' loops that share a key may change.
        Dim OutPols As New List(Of KeyValuePair(Of String, Polyline))
        '---
        Dim LpsNmb As Integer = HatObj.NumberOfLoops
        For Lp As Integer = 0 To LpsNmb - 1
            '--------------------------------------------------------------------------------- Hatch Loop Types
            '   HatchLoopTypes.Default	                    Unspecified hatch loop.
            '   HatchLoopTypes.External	                    External hatch boundary.
            '   HatchLoopTypes.Outermost	                Outermost hatch boundary.
            '   HatchLoopTypes.NotClosed	                Hatch boundary is not closed.
            '   HatchLoopTypes.Polyline	                    Hatch loop is of type Polyline.
            '   HatchLoopTypes.Derived	                    Boundary was created by associated hatch.
            '   HatchLoopTypes.TextIsland	                Island detection from text.
            '   HatchLoopTypes.Textbox	                    Island detection of text bounding box.
            '   HatchLoopTypes.Textline	                    One-line wide island given width of text.
            '   HatchLoopTypes.SelfIntersecting	            Polyline is self-intersecting.
            '   HatchLoopTypes.TextInTextbox	            Words in text are in individual textbox.
            '   HatchLoopTypes.TextOnTextline	            Each word in text has textline.
            '---------------------------------------------------------------------------------------------------------
            Dim ActTyp As HatchLoopTypes = HatObj.LoopTypeAt(Lp)
            Dim ActLop As HatchLoop = HatObj.GetLoopAt(Lp)
            ' Uses the same Polyline-flag test and vertex copy as CreateBoundaries, without
            ' appending anything.
            If (HatObj.LoopTypeAt(Lp) And HatchLoopTypes.Polyline) = HatchLoopTypes.Polyline Then
                '----------------------------------------------------------------------- Compile
                Dim CntPts As BulgeVertexCollection = ActLop.Polyline
                Dim VrtNmb As Integer = CntPts.Count
                Dim ActPol As New Polyline(VrtNmb)
                '--------------------------------------------------------------------------- Vertices
                For IdxPts As Integer = 0 To CntPts.Count - 1
                    Dim ActPts As BulgeVertex = CntPts(IdxPts)
                    ActPol.AddVertexAt(IdxPts, ActPts.Vertex, ActPts.Bulge, 0, 0)
                Next
                ' The key comes from the flag names. A type such as "External, Polyline" contains
                ' External and gives "O"; every other loop, including one flagged only Outermost,
                ' gives "I".
                Dim tKey As String = IIf(ActLop.LoopType.ToString.Contains("External"), "O", "I")
                OutPols.Add(New KeyValuePair(Of String, Polyline)(tKey, ActPol))
            Else
                Dim dAngBlt As Double = 0.0
                '--------------------------------------------------------------- Curve Collection
                Dim CrvCol As Curve2dCollection = ActLop.Curves
                If CrvCol IsNot Nothing Then
                    Dim ActPol As New Polyline
                    '----------------------------------------------------------------- Add Vertices
                    ActPol.SetPropertiesFrom(HatObj)
                    ' The chaining and closing rules match CreateBoundaries: the start point comes
                    ' from the first edge only, an arc's bulge goes on its start vertex, and a
                    ' repeated end point closes the polyline.
                    For Each ActCrv2d As Curve2d In CrvCol
                        If TypeOf ActCrv2d Is LineSegment2d Then
                            Dim ActEnt As LineSegment2d = CType(ActCrv2d, LineSegment2d)
                            If ActPol.NumberOfVertices = 0 Then ActPol.AddVertexAt(ActPol.NumberOfVertices, ActEnt.StartPoint, 0, 0, 0)
                            ActPol.AddVertexAt(ActPol.NumberOfVertices, ActEnt.EndPoint, 0, 0, 0)
                        ElseIf TypeOf ActCrv2d Is CircularArc2d Then
                            Dim ActEnt As CircularArc2d = CType(ActCrv2d, CircularArc2d)
                            '-------------------------------------------------------- First Point
                            If ActPol.NumberOfVertices = 0 Then ActPol.AddVertexAt(ActPol.NumberOfVertices, ActEnt.StartPoint, BulgeFromAngles(ActEnt.StartAngle, ActEnt.EndAngle, ActEnt.IsClockWise), 0, 0)
                            '------------------------------------------------------------ Add Vertex
                            dAngBlt = BulgeFromAngles(ActEnt.StartAngle, ActEnt.EndAngle, ActEnt.IsClockWise)
                            ActPol.SetBulgeAt(ActPol.NumberOfVertices - 1, dAngBlt)
                            ActPol.AddVertexAt(ActPol.NumberOfVertices, ActEnt.EndPoint, 0, 0, 0)
                        End If
                    Next
                    '------------------------------------------------------------- Close if Needed
                    If ActPol.NumberOfVertices > 0 AndAlso ActPol.GetPoint2dAt(ActPol.NumberOfVertices - 1) = ActPol.GetPoint2dAt(0) Then ActPol.RemoveVertexAt(ActPol.NumberOfVertices - 1) : ActPol.Closed = True
                    Dim tKey As String = IIf(ActLop.LoopType.ToString.Contains("External"), "O", "I")
                    OutPols.Add(New KeyValuePair(Of String, Polyline)(tKey, ActPol))
                End If
            End If
        Next Lp
        '---
        OutPols.Sort(AddressOf StringPolyline)
        '---
        Return OutPols
    End Function
    ''' <summary>
    ''' Iterate Hatch Loops and instantiate Segments for each of them
    ''' </summary>
    ''' <param name="HatObj">Hatch</param>
    ''' <returns>List(Of Segment) containing all the Hatch Loops</returns>
    <Runtime.CompilerServices.Extension>
    Public Function ToSegments(ByVal HatObj As Hatch) As List(Of Segment)
        Dim OutSgm As New List(Of Segment)
        ' Solid fills have no pattern lines, so a pattern name containing SOLID, in any case,
        ' returns an empty list. Because this is a substring test, any other name that contains
        ' SOLID is skipped as well.
        If Not HatObj.PatternName.ToUpper.Contains("SOLID") Then
            Dim AllEnts As New DBObjectCollection
            ' Explode fills AllEnts with new objects that are not in the database and leaves the
            ' hatch unchanged. Only Line results become Segments, built from their start and end
            ' points, and each Line is disposed once it has been read.
            HatObj.Explode(AllEnts)
            If AllEnts.Count > 0 Then
                For Each ActDbo As DBObject In AllEnts
                    If TypeOf ActDbo Is Line Then
                        Using ActLin As Line = CType(ActDbo, Line)
                            OutSgm.Add(New Segment(ActLin.StartPoint, ActLin.EndPoint))
                        End Using
                    End If
                Next ActDbo
            End If
        End If
        Return OutSgm
    End Function

    ''' <summary>
    ''' Compute the Bulge of an Arc from its Start and End Angles
    ''' </summary>
    ''' <param name="StartAngle">Arc Start Angle</param>
    ''' <param name="EndAngle">Arc End Angle</param>
    ''' <param name="ClkWis">Is Arc Clockwise</param>
    ''' <returns>Bulge</returns>
    Private Function BulgeFromAngles(ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal ClkWis As Boolean) As Double
        Dim MyBulg As Double = 0.0
        Dim dStrAng As Double
        ' 8 * Atan(1) is 2π. When the start angle is past the end angle, the arc crosses angle
        ' zero, so the start is moved down one turn to make the sweep EndAngle minus start
        ' positive. For example, start 3π/2 and end π/2 give a start of -π/2, a sweep of π and a
        ' bulge of tan(π/4) = 1, a half circle. Start 0 and end π/2 give tan(π/8) ≈ 0.414.
        If StartAngle > EndAngle Then dStrAng = StartAngle - (8.0 * Math.Atan(1)) Else dStrAng = StartAngle
        MyBulg = Math.Tan((EndAngle - dStrAng) / 4.0)
        ' Polyline bulges are positive for counterclockwise arcs, so a clockwise arc flips the
        ' sign, turning 1 into -1.
        If ClkWis = True Then MyBulg = -MyBulg
        Return MyBulg
    End Function

    ''' <summary>
    ''' Order Hatch Loops
    ''' </summary>
    ''' <param name="PntOne">First String Polyline </param>
    ''' <param name="PntTwo">Second String Polyline </param>
    ''' <returns>Condition Integer</returns>
    Public Function StringPolyline(ByVal PntOne As KeyValuePair(Of String, Polyline), ByVal PntTwo As KeyValuePair(Of String, Polyline)) As Integer
        ' Only the keys are compared, so with "I" and "O" inner loops sort before outer ones; the
        ' polylines themselves are never compared.
        If PntOne.Key = PntTwo.Key Then
            Return 0
        ElseIf PntOne.Key < PntTwo.Key Then
            Return -1
        ElseIf PntOne.Key > PntTwo.Key Then
            Return 1
        Else
            Return 1
        End If
    End Function

End Module
