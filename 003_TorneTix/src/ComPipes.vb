' Creates, sizes and queries Civil 3D pipe networks and their pipes and structures in the active
' drawing. NetworkCreate makes a named network through NetworkAdd. It then adds structures with
' StructureAdd2D and pipes with PipeAdd2D, puts them on a layer named after the network and moves
' the structures to the top of the draw order. Structures must be added before pipes, because each
' pipe looks up its end structures by name among the structures already created. The selection
' functions turn picked profile-view parts into their model parts, and the elevation helpers
' derive levels from a pipe's centreline Z and half its inner or outer height.
Imports DotNetSupp

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Module ComPipes

    ''' <summary>
    ''' Creates an empty network with the given name in the active civil document and returns its
    ''' id.
    ''' </summary>
    Public Function NetworkAdd(ByVal NetNam As String) As ObjectId

        Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
        Return Autodesk.Civil.DatabaseServices.Network.Create(CivDoc, NetNam)

    End Function

    ''' <summary>
    ''' StrSty and PipSty are used as part family ids, not display styles. A part whose size cannot
    ''' be chosen is skipped, so the network id is returned even when nothing was added. Duplicate
    ''' structure or pipe names make the Dictionary.Add calls below throw.
    ''' </summary>
    Public Function NetworkCreate(ByVal NetNam As String, ByVal StrDic As Dictionary(Of String, NetStructure), ByVal PipDic As Dictionary(Of String, NetPipe),
                                  ByVal StrSty As ObjectId, ByVal PipSty As ObjectId) As ObjectId

        Dim NetOid As ObjectId = NetworkAdd(NetNam)

        'Develop Structure Dictionary from Pipe Dictionary
        If StrDic.Count = 0 And PipDic.Count > 0 Then

            Dim PntElv As New Dictionary(Of Point2d, List(Of Double))

            For Each KvpPip As KeyValuePair(Of String, NetPipe) In PipDic

                Dim PipDat As NetPipe = KvpPip.Value

                If Not PntElv.ContainsKey(PipDat.BegPnt) Then
                    PntElv.Add(PipDat.BegPnt, New List(Of Double)({PipDat.BegElv}))
                Else
                    PntElv(PipDat.BegPnt).Add(PipDat.BegElv)
                End If

                If Not PntElv.ContainsKey(PipDat.EndPnt) Then
                    PntElv.Add(PipDat.EndPnt, New List(Of Double)({PipDat.EndElv}))
                Else
                    PntElv(PipDat.EndPnt).Add(PipDat.EndElv)
                End If

            Next

            Dim StrOid As ObjectId = StructureNull()

            For Each KvpStr As KeyValuePair(Of Point2d, List(Of Double)) In PntElv

            Next

            Dim LastIdx As Integer = 0


        End If

        'Add Structures and Pipes
        Dim LayOid As ObjectId = LayerAdd(ActDbs, NetNam, -1)

        ' These map part names to the ids of parts actually created. Parts whose creation returned
        ' an invalid id never enter them.
        Dim StrDic2 As New Dictionary(Of String, ObjectId)
        Dim PipDic2 As New Dictionary(Of String, ObjectId)

        For Each KvpStr As KeyValuePair(Of String, NetStructure) In StrDic

            Dim StrDat As NetStructure = KvpStr.Value
            Dim StrOid As ObjectId = StructureAdd2D(NetOid, StrDat, StrSty)
            If StrOid.IsValid Then
                ' No transaction is started here, so opening for write depends on one already
                ' being active when NetworkCreate is called.
                Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = StrOid.GetObject(OpenMode.ForWrite)
                Ent.LayerId = LayOid
                StrDat.StrOid = Ent.ObjectId
                StrDic2.Add(StrDat.StrNam, Ent.ObjectId)
            End If

        Next

        For Each KvpPip As KeyValuePair(Of String, NetPipe) In PipDic

            Dim PipDat As NetPipe = KvpPip.Value
            ' A BegStr or EndStr naming no added structure (none of that name, or one that could
            ' not be sized) leaves that end's id unset.
            If GenStrings.IsValid(PipDat.BegStr) AndAlso StrDic2.ContainsKey(PipDat.BegStr) Then PipDat.BegOid = StrDic2(PipDat.BegStr)
            If GenStrings.IsValid(PipDat.EndStr) AndAlso StrDic2.ContainsKey(PipDat.EndStr) Then PipDat.EndOid = StrDic2(PipDat.EndStr)
            Dim PipOid As ObjectId = PipeAdd2D(NetOid, PipDat, PipSty)
            If PipOid.IsValid Then
                Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = PipOid.GetObject(OpenMode.ForWrite)
                Ent.LayerId = LayOid
                PipDat.PipOid = Ent.ObjectId
                PipDic2.Add(PipDat.PipNam, Ent.ObjectId)
            End If

        Next

        'Move Parts to top in drawing order
        If StrDic2.Count > 0 AndAlso PipDic2.Count > 0 Then
            Dim BlkRec As BlockTableRecord = ActSpc()
            MoveToTop(BlkRec, SupExtDictionary.ToList(StrDic2))
        End If

        Return NetOid

    End Function

    ''' <summary>
    ''' Maps each pipe network's name to its id. Two networks with the same name would make Dict.Add
    ''' throw.
    ''' </summary>
    Public Function NetworkDictionary() As Dictionary(Of String, ObjectId)

        Dim Dict As Dictionary(Of String, ObjectId) = New Dictionary(Of String, ObjectId)

        Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument

        Dim IdsNet As ObjectIdCollection = CivDoc.GetPipeNetworkIds

        For Each NetOid As ObjectId In CivDoc.GetPipeNetworkIds

            Dim Net As Autodesk.Civil.DatabaseServices.Network = NetOid.GetObject(OpenMode.ForRead)
            Dict.Add(Net.Name, NetOid)

        Next

        Return Dict

    End Function

    ''' <summary>
    ''' The network's geometric extents replace the freshly constructed Extents3d, which is never
    ''' used.
    ''' </summary>
    Public Function NetworkExtents(ByVal NetOid As ObjectId) As Extents3d

        Dim Ext As New Extents3d

        Dim Net As Autodesk.Civil.DatabaseServices.Network = NetOid.GetObject(OpenMode.ForRead)
        Ext = Net.GeometricExtents

        Return Ext

    End Function

    ''' <summary>
    ''' ParOpt 0 collects pipe families and 1 collects structure families, across every parts list.
    ''' Keys join the parts list and family names with a colon, e.g. "Standard:Concrete Pipe". The
    ''' same combination appearing twice would make Dict.Add throw.
    ''' </summary>
    Public Function NetworkStyles(ByVal ParOpt As Integer) As Dictionary(Of String, ObjectId)

        Dim Dict As Dictionary(Of String, ObjectId) = New Dictionary(Of String, ObjectId)

        Dim NetDom As DomainType
        If ParOpt = 0 Then
            NetDom = DomainType.Pipe
        ElseIf ParOpt = 1 Then
            NetDom = DomainType.Structure
        End If

        Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim PLCollection As Styles.PartsListCollection = CivDoc.Styles.PartsListSet

        For Each StyOid As ObjectId In PLCollection

            Dim PLS As PartsList = StyOid.GetObject(OpenMode.ForRead)

            For Each FamOid As ObjectId In PLS.GetPartFamilyIdsByDomain(NetDom)

                Dim Fam As PartFamily = FamOid.GetObject(OpenMode.ForRead)
                Dict.Add(PLS.Name & ":" & Fam.Name, FamOid)

            Next

        Next

        Return Dict

    End Function

    ''' <summary>
    ''' StyOid is a part family id. The pipe runs from BegPnt to EndPnt, with BegElv and EndElv as
    ''' centreline Z. The size whose data field with context 401 lies closest to PipSiz is chosen,
    ''' e.g. sizes 300, 375 and 450 against PipSiz 400 give differences 100, 25 and 50, so 375 wins.
    ''' Because the comparison is strict, the first size wins a tie. Null is returned when StyOid is
    ''' invalid or no size has such a field.
    ''' </summary>
    Public Function PipeAdd2D(ByVal NetOid As ObjectId, ByVal PipDat As NetPipe, ByVal StyOid As ObjectId) As ObjectId

        Dim PipOid As ObjectId = ObjectId.Null

        Dim Net As Autodesk.Civil.DatabaseServices.Network = NetOid.GetObject(OpenMode.ForWrite)

        Dim BegPnt3d As New Point3d(PipDat.BegPnt.X, PipDat.BegPnt.Y, PipDat.BegElv)
        Dim EndPnt3d As New Point3d(PipDat.EndPnt.X, PipDat.EndPnt.Y, PipDat.EndElv)

        Dim Seg3d As New LineSegment3d(BegPnt3d, EndPnt3d)

        If StyOid.IsValid Then

            Dim SizOid As ObjectId = ObjectId.Null
            Dim BstDif As Double = Double.MaxValue

            Dim Fam As PartFamily = StyOid.GetObject(OpenMode.ForRead)
            For Idx As Integer = 0 To Fam.PartSizeCount - 1
                Dim TmpSizOid As ObjectId = Fam.Item(Idx)
                Dim Siz As Styles.PartSize = TmpSizOid.GetObject(OpenMode.ForRead)
                For Each Fld As PartDataField In Siz.SizeDataRecord.GetAllDataFields()
                    If Fld.Context = 401 Then
                        Dim SizDif As Double = Math.Abs(GenDouble.Subtract(PipDat.PipSiz, CDbl(Fld.Value)))
                        If SizDif < BstDif Then
                            SizOid = TmpSizOid
                            BstDif = SizDif
                        End If
                    End If
                Next
            Next

            If SizOid.IsValid Then

                ' AddLinePipe returns the new pipe's id through PipOid, which stays Null if
                ' nothing was created.
                Net.AddLinePipe(StyOid, SizOid, Seg3d, PipOid, True)

                If PipOid.IsValid Then
                    Using Pip As Pipe = PipOid.GetObject(OpenMode.ForWrite)
                        ' Defaults are applied first so that the endpoints and name set afterward
                        ' are what remain on the pipe. The name is passed through
                        ' GenStrings.StripSpecial before assignment.
                        Pip.SetDatabaseDefaults()
                        Pip.StartPoint = BegPnt3d
                        Pip.EndPoint = EndPnt3d
                        Pip.Name = GenStrings.StripSpecial(PipDat.PipNam, "")
                    End Using
                End If

            End If

        End If

        Return PipOid

    End Function

    ''' <summary>
    ''' Prompts on ActEdt with a filter on these object types. The result is an empty list when the
    ''' prompt is cancelled or fails.
    ''' </summary>
    Public Function PipesSelect(ByVal CurEdt As Editor) As List(Of ObjectId)

        Dim PipIds As New List(Of ObjectId)

        Dim selTypVals As New List(Of TypedValue)
        selTypVals.Add(New TypedValue(CInt(DxfCode.Start), "AECC_PIPE,AECC_GRAPH_PROFILE_NETWORK_PART"))
        Dim SelFil As New SelectionFilter(selTypVals.ToArray)
        Dim PmtSelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)

        If PmtSelRes.Status = PromptStatus.OK Then

            Using Trans As Transaction = ActDbs().TransactionManager.StartTransaction

                For Each ObjId As ObjectId In PmtSelRes.Value.GetObjectIds

                    Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = ObjId.GetObject(OpenMode.ForRead)

                    ' A pipe picked in a profile view is replaced by its model pipe so the Pipe
                    ' test below accepts it. Profile parts of structures fail that test and are
                    ' dropped.
                    If TypeOf Ent Is ProfileViewPart Then

                        Dim PVP As ProfileViewPart = Ent
                        Ent = PVP.ModelPartId.GetObject(OpenMode.ForRead)

                    End If

                    ' Each pipe id is added through SupExtObjectId.CheckAdd.
                    If TypeOf Ent Is Pipe Then SupExtObjectId.CheckAdd(PipIds, Ent.ObjectId)

                Next

                Trans.Commit()

            End Using

        End If

        Return PipIds

    End Function

    ''' <summary>
    ''' For a curved pipe, Length2DCenterToCenter is treated as the chord c, and the arc length is
    ''' 2R·asin(c/2R). With the angle in radians, R = 50 and c = 50 give 2·50·0.5236 ≈ 52.36. A zero
    ''' radius counts as straight and returns the chord itself.
    ''' </summary>
    Public Function ArcLength(ByVal PipObj As Pipe) As Double

        If PipObj.Radius > 0 Then
            Return 2 * PipObj.Radius * GenMath.ArcSin(PipObj.Length2DCenterToCenter / (2 * PipObj.Radius))
        Else
            Return PipObj.Length2DCenterToCenter
        End If

    End Function

    ''' <summary>
    ''' The bulge is the tangent of a quarter of the central angle (arc/R). Continuing the example,
    ''' 52.36/50 = 1.0472, a quarter is 0.2618, and tan gives ≈ 0.2679. Straight pipes get 0, and
    ''' the sign never varies with bend direction.
    ''' </summary>
    Public Function Bulge(ByVal PipObj As Pipe) As Double

        If PipObj.Radius > 0 Then
            Return Math.Tan(ArcLength(PipObj) / PipObj.Radius * 0.25)
        Else
            Return 0
        End If

    End Function

    Public Function Elevation(ByVal PipObj As Pipe, ByVal BegEnd As String, Optional ByVal MthCod As String = "C") As Double

        Dim Elv As Double = 0

        Select Case MthCod
            Case "T"
                Elv = IIf(BegEnd = "B", StartTop(PipObj), EndTop(PipObj))
            Case "O"
                Elv = IIf(BegEnd = "B", StartObvert(PipObj), EndObvert(PipObj))
            Case "C"
                Elv = IIf(BegEnd = "B", PipObj.StartPoint.Z, PipObj.EndPoint.Z)
            Case "I"
                Elv = IIf(BegEnd = "B", StartInvert(PipObj), EndInvert(PipObj))
            Case "B"
                Elv = IIf(BegEnd = "B", StartBottom(PipObj), EndBottom(PipObj))
        End Select

        Return Elv

    End Function

    ''' <summary>
    ''' These helpers offset the end or start centreline Z by half the outer height (top and bottom)
    ''' or half the inner height (obvert and invert). With centre 100, inner height 0.6 and outer
    ''' height 0.7: invert 99.7, obvert 100.3, bottom 99.65 and top 100.35.
    ''' </summary>
    Public Function EndBottom(ByVal PipObj As Pipe) As Double
        Return PipObj.EndPoint.Z - PipObj.OuterHeight * 0.5
    End Function

    Public Function EndObvert(ByVal PipObj As Pipe) As Double
        Return PipObj.EndPoint.Z + PipObj.InnerHeight * 0.5
    End Function

    Public Function EndInvert(ByVal PipObj As Pipe) As Double
        Return PipObj.EndPoint.Z - PipObj.InnerHeight * 0.5
    End Function

    Public Function EndTop(ByVal PipObj As Pipe) As Double
        Return PipObj.EndPoint.Z + PipObj.OuterHeight * 0.5
    End Function

    Public Function MidPoint(ByVal PipObj As Pipe) As Point3d
        Return PipObj.GetPointAtParam(0.5)
    End Function

    ''' <summary>
    ''' Only the two endpoints are returned, even for a curved pipe.
    ''' </summary>
    Public Function Points(ByVal PipObj As Pipe) As List(Of Point3d)

        Dim Pnts As New List(Of Point3d)
        Pnts.Add(PipObj.StartPoint)
        Pnts.Add(PipObj.EndPoint)
        Return Pnts

    End Function

    Public Function StartBottom(ByVal PipObj As Pipe) As Double
        Return PipObj.StartPoint.Z - PipObj.OuterHeight * 0.5
    End Function

    Public Function StartObvert(ByVal PipObj As Pipe) As Double
        Return PipObj.StartPoint.Z + PipObj.InnerHeight * 0.5
    End Function

    Public Function StartInvert(ByVal PipObj As Pipe) As Double
        Return PipObj.StartPoint.Z - PipObj.InnerHeight * 0.5
    End Function

    Public Function StartTop(ByVal PipObj As Pipe) As Double
        Return PipObj.StartPoint.Z + PipObj.OuterHeight * 0.5
    End Function

    ''' <summary>
    ''' Uses the same nearest-size search as PipeAdd2D, but matches fields with context 508 against
    ''' StrDia. The structure is placed at RimLoc with RimElv as Z and rotated by StrAng. Null is
    ''' returned if the family id is invalid or no size matches.
    ''' </summary>
    Public Function StructureAdd2D(ByVal NetOid As ObjectId, ByVal StrDat As NetStructure, ByVal StyOid As ObjectId) As ObjectId

        Dim StrOid As ObjectId = ObjectId.Null

        If StyOid.IsValid Then

            Dim SizOid As ObjectId = ObjectId.Null
            Dim BstDif As Double = Double.MaxValue

            Dim Fam As PartFamily = StyOid.GetObject(OpenMode.ForRead)
            For Idx As Integer = 0 To Fam.PartSizeCount - 1
                Dim TmpSizOid As ObjectId = Fam.Item(Idx)
                Dim Siz As Styles.PartSize = TmpSizOid.GetObject(OpenMode.ForRead)
                For Each Fld As PartDataField In Siz.SizeDataRecord.GetAllDataFields()
                    If Fld.Context = 508 Then
                        Dim SizDif As Double = Math.Abs(GenDouble.Subtract(StrDat.StrDia, CDbl(Fld.Value)))
                        If SizDif < BstDif Then
                            SizOid = TmpSizOid
                            BstDif = SizDif
                        End If
                    End If
                Next
            Next

            If SizOid.IsValid Then

                Dim Net As Autodesk.Civil.DatabaseServices.Network = NetOid.GetObject(OpenMode.ForWrite)
                Dim Loc3d As New Point3d(StrDat.RimLoc.X, StrDat.RimLoc.Y, StrDat.RimElv)
                Net.AddStructure(StyOid, SizOid, Loc3d, StrDat.StrAng, StrOid, True)

                If StrOid.IsValid Then
                    Using Str As [Structure] = StrOid.GetObject(OpenMode.ForWrite)
                        Str.SetDatabaseDefaults()
                        ' The rim elevation is set again after SetDatabaseDefaults so that the
                        ' requested value is the one kept.
                        Str.Name = StrDat.StrNam
                        Str.RimElevation = StrDat.RimElv
                    End Using
                End If

            End If

        End If

        Return StrOid

    End Function

    ''' <summary>
    ''' Looks through every parts list for a structure family named exactly "Null Structure". Exit
    ''' For leaves only the inner loop, so later parts lists are still searched and the last match
    ''' wins. Null is returned when no family has that name.
    ''' </summary>
    Public Function StructureNull() As ObjectId

        Dim NullOid As ObjectId = ObjectId.Null

        Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim Domain As Autodesk.Civil.DatabaseServices.DomainType = DomainType.Structure

        Dim PLCollection As Styles.PartsListCollection = CivDoc.Styles.PartsListSet
        For Each StyOid As ObjectId In PLCollection
            Dim PLS As PartsList = StyOid.GetObject(OpenMode.ForRead)
            For Each FamOid As ObjectId In PLS.GetPartFamilyIdsByDomain(Domain)
                Dim Fam As PartFamily = FamOid.GetObject(OpenMode.ForRead)
                If Fam.Name = "Null Structure" Then
                    NullOid = FamOid
                    Exit For
                End If
            Next
        Next

        Return NullOid

    End Function

    ''' <summary>
    ''' Follows the same prompt and profile-part resolution as PipesSelect but keeps only
    ''' structures.
    ''' </summary>
    Public Function StructuresSelect(ByVal CurEdt As Editor) As List(Of ObjectId)

        Dim StrIds As New List(Of ObjectId)

        Dim selTypVals As New List(Of TypedValue)
        selTypVals.Add(New TypedValue(CInt(DxfCode.Start), "AECC_STRUCTURE,AECC_GRAPH_PROFILE_NETWORK_PART"))
        Dim SelFil As New SelectionFilter(selTypVals.ToArray)
        Dim PmtSelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)

        If PmtSelRes.Status = PromptStatus.OK Then

            Using Trans As Transaction = ActDbs().TransactionManager.StartTransaction

                For Each ObjId As ObjectId In PmtSelRes.Value.GetObjectIds

                    Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = ObjId.GetObject(OpenMode.ForRead)

                    If TypeOf Ent Is ProfileViewPart Then

                        Dim PVP As ProfileViewPart = Ent
                        Ent = PVP.ModelPartId.GetObject(OpenMode.ForRead)

                    End If

                    If TypeOf Ent Is [Structure] Then SupExtObjectId.CheckAdd(StrIds, Ent.ObjectId)

                Next

                Trans.Commit()

            End Using

        End If

        Return StrIds

    End Function

    ''' <summary>
    ''' Keeps pipes and structures together in one list, in selection order, using the same
    ''' profile-part resolution as the other selectors.
    ''' </summary>
    Public Function SelectParts(ByVal CurEdt As Editor) As List(Of ObjectId)

        Dim PrtIds As New List(Of ObjectId)

        Dim selTypVals As New List(Of TypedValue)
        selTypVals.Add(New TypedValue(CInt(DxfCode.Start), "AECC_PIPE,AECC_STRUCTURE,AECC_GRAPH_PROFILE_NETWORK_PART"))
        Dim SelFil As New SelectionFilter(selTypVals.ToArray)
        Dim PmtSelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)

        If PmtSelRes.Status = PromptStatus.OK Then

            Using Trans As Transaction = ActDbs().TransactionManager.StartTransaction

                For Each ObjId As ObjectId In PmtSelRes.Value.GetObjectIds

                    Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = ObjId.GetObject(OpenMode.ForRead)

                    If TypeOf Ent Is ProfileViewPart Then

                        Dim PVP As ProfileViewPart = Ent
                        Ent = PVP.ModelPartId.GetObject(OpenMode.ForRead)

                    End If

                    If TypeOf Ent Is Pipe Then
                        SupExtObjectId.CheckAdd(PrtIds, Ent.ObjectId)
                    ElseIf TypeOf Ent Is [Structure] Then
                        SupExtObjectId.CheckAdd(PrtIds, Ent.ObjectId)
                    End If

                Next

                Trans.Commit()

            End Using

        End If

        Return PrtIds

    End Function

End Module
