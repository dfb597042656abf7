' Builds Civil 3D pipe networks from NetStructure and NetPipe records, and reads geometry back
' from existing pipes. NetworkCreate creates the network and adds every structure through
' StructureAdd2D, then every pipe through PipeAdd2D. It moves each created part onto a layer named
' after the network and finally brings the structures to the top of the draw order. Both add
' functions take a part family id, such as those NetworkStyles lists, and pick the family size
' nearest the requested diameter. The remaining functions derive pipe elevations and arc values
' and let the user pick pipes or structures in plan or profile view.
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports DotNetSupp

Module ComPipes

    'Network Module Functions
    Function NetworkAdd(ByVal NetNam As String) As ObjectId

        'Add Network
        Dim DocCiv As CivilDocument = CivilApplication.ActiveDocument
        Return Network.Create(DocCiv, NetNam)

    End Function
    ''' <summary>
    ''' Structures are created before pipes so that their ids are already in StrOids when pipe ends
    ''' are matched by structure name. The GetObject calls here and in the add functions read
    ''' through the caller's open transaction. The layer is assigned after each add function
    ''' returns, because both add functions call SetDatabaseDefaults on the new part. The network id
    ''' is returned even when some parts fail to be created.
    ''' </summary>
    Function NetworkCreate(ByVal NetNam As String, ByVal StrDic As Dictionary(Of String, NetStructure), ByVal PipDic As Dictionary(Of String, NetPipe), ByVal StrSty As ObjectId, ByVal PipSty As ObjectId) As ObjectId

        Dim StrOid As ObjectId
        Dim Layer As ObjectId
        Dim PipOid As ObjectId
        Dim NetOid As ObjectId = NetworkAdd(NetNam)
        Dim StrOids As Dictionary(Of String, ObjectId)
        Dim PipOids As Dictionary(Of String, ObjectId)

        'Only Pipe Defined
        If StrDic.Count = 0 And PipDic.Count > 0 Then

            Dim NetDic As New Dictionary(Of Point2d, List(Of Double))
            Dim StrID As Integer
            Dim StrOid1 As ObjectId

            '#Collect Pipes Points

            For Each P1 As KeyValuePair(Of String, NetPipe) In PipDic

                Dim Pip1 As NetPipe = P1.Value

                ' Point2d keys match only on exact coordinates, so a junction shared by several
                ' pipes collects one elevation per pipe end. For example, two pipes meeting at
                ' (10,5) with ends at 99.2 and 99.4 give the list {99.2, 99.4}.
                If Not NetDic.ContainsKey(Pip1.BegPnt) Then
                    NetDic.Add(Pip1.BegPnt, New List(Of Double)(New Double() {Pip1.BegElv}))
                Else
                    NetDic(Pip1.BegPnt).Add(Pip1.BegElv)
                End If

                If Not NetDic.ContainsKey(Pip1.EndPnt) Then
                    NetDic.Add(Pip1.EndPnt, New List(Of Double)(New Double() {Pip1.EndElv}))
                Else
                    NetDic(Pip1.EndPnt).Add(Pip1.EndElv)
                End If

            Next

            '#Create Structure
            StrOid1 = StructureNull()

            For Each P1 As KeyValuePair(Of Point2d, List(Of Double)) In NetDic
            Next

            StrID = 0

        End If

        'Create Network Layer
        Layer = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), NetNam, -1)

        'Create Structures
        StrOids = New Dictionary(Of String, ObjectId)
        PipOids = New Dictionary(Of String, ObjectId)

        For Each K1 As KeyValuePair(Of String, NetStructure) In StrDic

            Dim Str1 As NetStructure = K1.Value

            StrOid = StructureAdd2D(NetOid, Str1, StrSty)

            ' Only structures that were actually created enter StrOids. They are keyed by StrNam
            ' rather than by the dictionary key, and a repeated StrNam makes Add throw.
            If StrOid.IsValid Then
                Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = CType(StrOid.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)
                Ent.LayerId = Layer

                Str1.StrOid = Ent.ObjectId

                StrOids.Add(Str1.StrNam, Ent.ObjectId)
            End If

        Next

        'Create Pipes
        For Each K1 As KeyValuePair(Of String, NetPipe) In PipDic

            'Update Pipe Structures
            Dim Pip1 As NetPipe = K1.Value

            'Get Structure Objects
            If GenStrings.IsValid(Pip1.BegStr) AndAlso StrOids.ContainsKey(Pip1.BegStr) Then Pip1.BegOid = StrOids(Pip1.BegStr)
            ' A blank name, or a structure that could not be created above, leaves the pipe end
            ' unconnected.
            If GenStrings.IsValid(Pip1.EndStr) AndAlso StrOids.ContainsKey(Pip1.EndStr) Then Pip1.EndOid = StrOids(Pip1.EndStr)

            'Add Pipe
            PipOid = PipeAdd2D(NetOid, Pip1, PipSty)

            ' Pipes are keyed by the unstripped PipNam, so the map still matches the input when
            ' PipeAdd2D stores a cleaned name on the object. A repeated PipNam makes Add throw.
            If PipOid.IsValid Then
                'Update
                Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = CType(PipOid.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)
                Ent.LayerId = Layer
                Pip1.PipOid = Ent.ObjectId

                PipOids.Add(Pip1.PipNam, Ent.ObjectId)
            End If

        Next

        'Update Draw Order
        If StrOids.Count > 0 AndAlso PipOids.Count > 0 Then
            ' Runs only when both structures and pipes were created, and lifts the structures
            ' above the pipes in the active space.
            SupExtBlockRec.MoveToTop(SupExtEditor.ActSpc(), SupExtDictionary.ToList(StrOids))
        End If

        Return NetOid

    End Function
    ''' <summary>
    ''' Maps each pipe network name in the active Civil document to its id. Two networks sharing a
    ''' name would make Add throw.
    ''' </summary>
    Function NetworkDictionary() As Dictionary(Of String, ObjectId)

        'Initialize
        Dim ObjDic As New Dictionary(Of String, ObjectId)

        '#Obtain Network Ids

        'Get Active Document
        Dim DocCiv As CivilDocument = CivilApplication.ActiveDocument

        'Get Network Objects Cooolection
        Dim ObjCol As ObjectIdCollection = DocCiv.GetPipeNetworkIds

        '#Build Dictionary

        'Loop Network Names
        For Each ObjOid As ObjectId In DocCiv.GetPipeNetworkIds

            Dim NetObj As Network = ObjOid.GetObject(OpenMode.ForRead)
            ObjDic.Add(NetObj.Name, ObjOid)

        Next

        Return ObjDic

    End Function
    ''' <summary>
    ''' Returns the bounding box of the whole network as reported by its GeometricExtents.
    ''' </summary>
    Function NetworkExtents(ByVal NetOid As ObjectId) As Extents3d

        'Initialize
        Dim XYZ3 As New Extents3d

        'Obtain Pipe Network Object
        Dim NetObj As Network = NetOid.GetObject(OpenMode.ForRead)

        'Get Extents
        XYZ3 = NetObj.GeometricExtents

        Return XYZ3

    End Function
    ''' <summary>
    ''' Returns part family ids keyed as parts list name, a colon and family name, so a list
    ''' Standard holding a family Round gives the key Standard:Round. ParOpt 0 lists pipe families
    ''' and 1 lists structure families. These ids are the kind that PipeAdd2D and StructureAdd2D
    ''' read as their StyOid.
    ''' </summary>
    Function NetworkStyles(ByVal ParOpt As Integer) As Dictionary(Of String, ObjectId)

        'Retrieved Parts List Names
        Dim Dom1 As DomainType
        Dim Part1 As PartFamily

        'Initialize
        Dim ParTyp As New Dictionary(Of String, ObjectId)
        If ParOpt = 0 Then Dom1 = DomainType.Pipe
        If ParOpt = 1 Then Dom1 = DomainType.Structure

        'Obtain Parts List Names
        'Get Current Active Document
        Dim ObjDoc As CivilDocument = CivilApplication.ActiveDocument

        'Get Parts List Name Object
        Dim ObjNam As PartsListCollection = ObjDoc.Styles.PartsListSet

        'Loop Parts Lists
        For Each ObjOid In ObjNam

            'Get Part List Object
            Dim ObjLst As PartsList = ObjOid.GetObject(OpenMode.ForRead)

            'Loop Type Id
            For Each ObjId As ObjectId In ObjLst.GetPartFamilyIdsByDomain(Dom1)

                Part1 = ObjId.GetObject(OpenMode.ForRead)
                ' The list-name prefix keeps the same family in different parts lists apart, but a
                ' repeated list and family pair makes Add throw.
                ParTyp.Add(ObjLst.Name & ":" & Part1.Name, ObjId)

            Next

        Next

        Return ParTyp

    End Function

    'Pipe Module Functions
    Function PipeAdd2D(ByVal NetOid As ObjectId, ByVal PipDat As NetPipe, ByVal StyOid As ObjectId) As ObjectId

        'Initialize
        Dim PipOid As ObjectId = ObjectId.Null

        'Get Current Network
        Dim NetObj As Network = NetOid.GetObject(OpenMode.ForWrite)

        'Create Points
        Dim BegPnt As New Point3d(PipDat.BegPnt.X, PipDat.BegPnt.Y, PipDat.BegElv)
        ' The plan points supply X and Y and the stored elevations supply Z, so the pipe is a
        ' straight 3D line. For example, (0,0) at 100 to (50,0) at 99.5 falls 0.5 over 50.
        Dim EndPnt As New Point3d(PipDat.EndPnt.X, PipDat.EndPnt.Y, PipDat.EndElv)
        Dim Lin1 As New LineSegment3d(BegPnt, EndPnt)

        'Create Pipe
        If StyOid.IsValid Then

            ' Picks the family size whose OuterDiameter field lies nearest PipSiz, and strict
            ' less-than keeps the first of equally near sizes. With a plain difference, a target
            ' of 0.3 against sizes 0.25, 0.3 and 0.375 gives 0.05, 0 and 0.075, so the 0.3 size
            ' wins. A family without any OuterDiameter field leaves SizOid null, and no pipe is
            ' made.
            Dim SizOid As ObjectId = ObjectId.Null
            Dim PipDif As Double = Double.MaxValue
            Dim Styl1 As PartFamily = StyOid.GetObject(OpenMode.ForRead)

            For KX As Integer = 0 To Styl1.PartSizeCount - 1

                Dim SizID As ObjectId = Styl1.Item(KX)
                Dim Size1 As PartSize = SizID.GetObject(OpenMode.ForRead)

                For Each Fld1 As PartDataField In Size1.SizeDataRecord.GetAllDataFields

                    If Fld1.Context = Autodesk.Civil.DatabaseServices.PartDataContext.OuterDiameter Then

                        Dim PipDf1 As Double = Math.Abs(GenDouble.Subtract(PipDat.PipSiz, CDbl(Fld1.Value)))

                        If PipDf1 < PipDif Then
                            SizOid = SizID
                            PipDif = PipDf1
                        End If

                    End If

                Next

            Next

            If SizOid.IsValid Then

                NetObj.AddLinePipe(StyOid, SizOid, Lin1, PipOid, True)

                If PipOid.IsValid Then

                    Using PipObj As Pipe = CType(PipOid.GetObject(OpenMode.ForWrite), Pipe)

                        'Set Pipe Properties
                        With PipObj
                            ' Properties are assigned after SetDatabaseDefaults so that call
                            ' cannot replace them. The name passes through
                            ' GenStrings.StripSpecial, so the stored name can differ from
                            ' PipDat.PipNam.
                            .SetDatabaseDefaults()
                            .StartPoint = BegPnt
                            .EndPoint = EndPnt
                            .Name = GenStrings.StripSpecial(PipDat.PipNam, "")
                        End With

                    End Using

                End If

            End If

        End If

        ' Null when StyOid is invalid, no size matched, or AddLinePipe produced no pipe;
        ' NetworkCreate tests IsValid before using the result.
        Return PipOid

    End Function
    ''' <summary>
    ''' Prompts for pipes in plan or profile view. A profile view part is swapped for the model part
    ''' it shows through ModelPartId. The filter also admits profile views of structures, and the
    ''' Pipe type test after the swap drops them. A cancelled or failed prompt returns an empty
    ''' list.
    ''' </summary>
    Function PipesSelect(ByVal CurEdt As Editor) As List(Of ObjectId)

        'Initialize
        Dim ParOids As New List(Of ObjectId)

        '#Select Parts
        Dim SelFlt As SelectionFilter
        Dim FltVal As New List(Of TypedValue)

        'Allow Structures & Profile View Parts
        With FltVal
            .Add(New TypedValue(CInt(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start), "AECC_PIPE,AECC_GRAPH_PROFILE_NETWORK_PART"))
        End With

        'DB Selection Set
        SelFlt = New SelectionFilter(FltVal.ToArray)

        'Get Intial Pipes
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFlt)

        If SelRes.Status = PromptStatus.OK Then

            'Open Transaction
            Using TransCur As Transaction = ActDbs.TransactionManager.StartTransaction

                For Each EntId As ObjectId In SelRes.Value.GetObjectIds

                    Dim EntObj As Autodesk.AutoCAD.DatabaseServices.Entity = EntId.GetObject(OpenMode.ForRead)

                    If TypeOf (EntObj) Is ProfileViewPart Then
                        Dim PrfPar As ProfileViewPart = EntObj
                        EntObj = PrfPar.ModelPartId.GetObject(OpenMode.ForRead)
                    End If

                    If TypeOf (EntObj) Is Pipe Then
                        SupExtObjectId.CheckAdd(ParOids, EntObj.ObjectId)
                    End If

                Next

                TransCur.Commit()

            End Using

        End If

        Return ParOids

    End Function

    ''' <summary>
    ''' Turns the center-to-center chord c of a curved pipe into arc length 2R·asin(c/2R). For
    ''' example, R 10 and chord 10 give 20·asin(0.5) = 20·π/6 ≈ 10.47. A zero radius marks a
    ''' straight pipe, whose length is the chord itself.
    ''' </summary>
    Function ArcLength(ByVal PipObj As Pipe) As Double

        If PipObj.Radius > 0.0R Then
            Return 2.0R * PipObj.Radius * GenMath.ArcSin(PipObj.Length2DCenterToCenter / (2.0R * PipObj.Radius))
        Else
            Return PipObj.Length2DCenterToCenter
        End If

    End Function
    ''' <summary>
    ''' Returns the polyline bulge, the tangent of a quarter of the included angle arc/R. Continuing
    ''' the example, 10.47/10 ≈ 1.047 rad (60°); a quarter is 15°, and tan 15° ≈ 0.268. The value
    ''' carries no sign for arc direction, and straight pipes give 0.
    ''' </summary>
    Function Bulge(ByVal PipObj As Pipe) As Double

        If PipObj.Radius > 0.0R Then
            Return Math.Tan(ArcLength(PipObj) / PipObj.Radius * 0.25)
        Else
            Return 0
        End If

    End Function
    Function Elevation(ByVal PipObj As Pipe, ByVal BegEnd As String, Optional ByVal MthCod As String = "C") As Double

        'Initialize
        Dim PipDat As Double = 0

        'Get Pipe Data
        Select Case MthCod

            Case "T"
                PipDat = IIf(BegEnd = "B", StartTop(PipObj), EndTop(PipObj))
            Case "O"
                PipDat = IIf(BegEnd = "B", StartObvert(PipObj), EndObvert(PipObj))
            Case "C"
                PipDat = IIf(BegEnd = "B", PipObj.StartPoint.Z, PipObj.EndPoint.Z)
            Case "I"
                PipDat = IIf(BegEnd = "B", StartInvert(PipObj), EndInvert(PipObj))
            Case "B"
                PipDat = IIf(BegEnd = "B", StartBottom(PipObj), EndBottom(PipObj))

        End Select

        Return PipDat

    End Function
    ''' <summary>
    ''' The pipe points lie on the centerline, so outer top and bottom sit half of OuterHeight away,
    ''' and obvert and invert sit half of InnerHeight away. For example, Z 100 with an inner height
    ''' of 0.6 gives invert 99.7 and obvert 100.3.
    ''' </summary>
    Function EndBottom(ByVal PipObj As Pipe) As Double

        EndBottom = PipObj.EndPoint.Z - PipObj.OuterHeight * 0.5

    End Function
    Function EndObvert(ByVal PipObj As Pipe) As Double

        EndObvert = PipObj.EndPoint.Z + PipObj.InnerHeight * 0.5

    End Function
    Function EndInvert(ByVal PipObj As Pipe) As Double

        EndInvert = PipObj.EndPoint.Z - PipObj.InnerHeight * 0.5

    End Function
    Function EndTop(ByVal PipObj As Pipe) As Double

        EndTop = PipObj.EndPoint.Z + PipObj.OuterHeight * 0.5

    End Function
    Function MidPoint(ByVal PipObj As Pipe) As Point3d

        MidPoint = PipObj.GetPointAtParam(0.5)

    End Function
    ''' <summary>
    ''' Start first, then end.
    ''' </summary>
    Function Points(ByVal PipObj As Pipe) As List(Of Point3d)

        'Initialize
        Dim PipPts As New List(Of Point3d)

        PipPts.Add(PipObj.StartPoint)
        PipPts.Add(PipObj.EndPoint)

        Return PipPts

    End Function
    ''' <summary>
    ''' The same offsets as the end helpers, measured from StartPoint.Z.
    ''' </summary>
    Function StartBottom(ByVal PipObj As Pipe) As Double

        StartBottom = PipObj.StartPoint.Z - PipObj.OuterHeight * 0.5

    End Function
    Function StartObvert(ByVal PipObj As Pipe) As Double

        StartObvert = PipObj.StartPoint.Z + PipObj.InnerHeight * 0.5

    End Function
    Function StartInvert(ByVal PipObj As Pipe) As Double

        StartInvert = PipObj.StartPoint.Z - PipObj.InnerHeight * 0.5

    End Function
    Function StartTop(ByVal PipObj As Pipe) As Double

        StartTop = PipObj.StartPoint.Z + PipObj.OuterHeight * 0.5

    End Function

    'Structures Module Functions
    Function StructureAdd2D(ByVal NetOid As ObjectId, ByVal StrDat As NetStructure, ByVal StyOid As ObjectId) As ObjectId

        ' Uses the same nearest-size choice as PipeAdd2D, but matches StrDia against the
        ' StructureRimOrTopDiameter field. Sizes without that field are never chosen, and if no
        ' size has it, ObjectId.Null is returned.
        Dim StrOid As ObjectId = ObjectId.Null

        'Create Structure
        If StyOid.IsValid Then

            Dim SizOid As ObjectId = ObjectId.Null
            Dim PipDif As Double = Double.MaxValue
            Dim Styl1 As PartFamily = StyOid.GetObject(OpenMode.ForRead)

            For KX As Integer = 0 To Styl1.PartSizeCount - 1

                Dim SizID As ObjectId = Styl1.Item(KX)
                Dim Size1 As PartSize = SizID.GetObject(OpenMode.ForRead)

                For Each Fld1 As PartDataField In Size1.SizeDataRecord.GetAllDataFields

                    If Fld1.Context = Autodesk.Civil.DatabaseServices.PartDataContext.StructureRimOrTopDiameter Then

                        Dim PipDf1 As Double = Math.Abs(GenDouble.Subtract(StrDat.StrDia, CDbl(Fld1.Value)))

                        If PipDf1 < PipDif Then
                            SizOid = SizID
                            PipDif = PipDf1
                        End If

                    End If

                Next

            Next

            If SizOid.IsValid Then

                Dim NetObj As Network = NetOid.GetObject(OpenMode.ForWrite)
                ' The structure is inserted at RimLoc with RimElv as Z and rotated by StrAng.
                ' RimElevation is written again after SetDatabaseDefaults, and unlike a pipe name,
                ' the structure name is stored unaltered.
                Dim StrPnt As New Point3d(StrDat.RimLoc.X, StrDat.RimLoc.Y, StrDat.RimElv)
                NetObj.AddStructure(StyOid, SizOid, StrPnt, StrDat.StrAng, StrOid, True)

                If StrOid.IsValid Then

                    Using StrObj As [Structure] = CType(StrOid.GetObject(OpenMode.ForWrite), [Structure])

                        'Set Structure Properties
                        With StrObj
                            .SetDatabaseDefaults()
                            .Name = StrDat.StrNam
                            .RimElevation = StrDat.RimElv
                        End With

                    End Using

                End If

            End If

        End If

        Return StrOid

    End Function

    ''' <summary>
    ''' Searches every parts list for a structure family named "Null Structure" and returns
    ''' ObjectId.Null if none exists. Exit For leaves only the inner loop, so later parts lists are
    ''' still searched and the last matching list wins.
    ''' </summary>
    Function StructureNull() As ObjectId

        Dim OidVal As ObjectId = ObjectId.Null

        'Get Current Active Document
        Dim DocCiv As CivilDocument = CivilApplication.ActiveDocument
        Dim TypIdx As DomainType = DomainType.Structure
        Dim ObjNam As PartsListCollection = DocCiv.Styles.PartsListSet

        'Loop Parts Lists
        For Each ObjOid In ObjNam

            'Get Part List Object
            Dim ObjPar As PartsList = CType(ObjOid.GetObject(OpenMode.ForRead), PartsList)

            'Loop Family Part Types
            For Each ObjFam As ObjectId In ObjPar.GetPartFamilyIdsByDomain(TypIdx)

                Dim ObjId As ObjectId = ObjFam
                Dim ObjTyp As PartFamily = ObjId.GetObject(OpenMode.ForRead)

                If ObjTyp.Name = "Null Structure" Then

                    OidVal = ObjId
                    Exit For

                End If

            Next

        Next

        Return OidVal

    End Function
    ''' <summary>
    ''' Follows the same flow as PipesSelect, but filtered to structures. Profile view pipes pass
    ''' the filter and are dropped by the Structure type test after ModelPartId is resolved.
    ''' </summary>
    Function StructuresSelect(ByVal CurEdt As Editor) As List(Of ObjectId)

        'Initialize
        Dim ParOids As New List(Of ObjectId)

        '#Select Parts
        Dim SelFlt As SelectionFilter
        Dim FltVal As New List(Of TypedValue)

        'Allow Structures & Profile View Parts
        With FltVal
            .Add(New TypedValue(CInt(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start), "AECC_STRUCTURE,AECC_GRAPH_PROFILE_NETWORK_PART"))
        End With

        'DB Selection Set
        SelFlt = New SelectionFilter(FltVal.ToArray)

        'Get Intial Pipes
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFlt)

        If SelRes.Status = PromptStatus.OK Then

            'Open Transaction
            Using TransCur As Transaction = ActDbs.TransactionManager.StartTransaction

                For Each EntId As ObjectId In SelRes.Value.GetObjectIds

                    Dim EntObj As Autodesk.AutoCAD.DatabaseServices.Entity = EntId.GetObject(OpenMode.ForRead)

                    If TypeOf (EntObj) Is ProfileViewPart Then
                        Dim PrfPar As ProfileViewPart = EntObj
                        EntObj = PrfPar.ModelPartId.GetObject(OpenMode.ForRead)
                    End If

                    If TypeOf (EntObj) Is [Structure] Then
                        SupExtObjectId.CheckAdd(ParOids, EntObj.ObjectId)
                    End If

                Next

                TransCur.Commit()

            End Using

        End If

        Return ParOids

    End Function

    ''' <summary>
    ''' Plan pipes, plan structures and profile view parts all pass the filter. Each is resolved to
    ''' its model part before the type test, so the list holds model ids whichever view was picked.
    ''' </summary>
    Function SelectParts(ByVal CurEdt As Editor) As List(Of ObjectId)

        '#####Description
        'This function selects Pipes, Structures and/or Profile View Pipes and Structures

        'Initialize
        Dim ParOids As New List(Of ObjectId)

        '#Select Parts
        Dim SelFlt As SelectionFilter
        Dim FltVal As New List(Of TypedValue)

        'Allow Structures & Profile View Parts
        With FltVal
            .Add(New TypedValue(CInt(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start), "AECC_PIPE,AECC_STRUCTURE,AECC_GRAPH_PROFILE_NETWORK_PART"))
        End With

        'DB Selection Set
        SelFlt = New SelectionFilter(FltVal.ToArray)

        'Get Intial Pipes
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFlt)

        If SelRes.Status = PromptStatus.OK Then

            'Open Transaction
            Using TransCur As Transaction = ActDbs.TransactionManager.StartTransaction

                For Each EntId As ObjectId In SelRes.Value.GetObjectIds

                    Dim EntObj As Autodesk.AutoCAD.DatabaseServices.Entity = EntId.GetObject(OpenMode.ForRead)

                    If TypeOf (EntObj) Is ProfileViewPart Then
                        Dim PrfPar As ProfileViewPart = EntObj
                        EntObj = PrfPar.ModelPartId.GetObject(OpenMode.ForRead)
                    End If

                    If TypeOf (EntObj) Is Autodesk.Civil.DatabaseServices.Pipe Then
                        SupExtObjectId.CheckAdd(ParOids, EntObj.ObjectId)
                    ElseIf TypeOf (EntObj) Is [Structure] Then
                        SupExtObjectId.CheckAdd(ParOids, EntObj.ObjectId)
                    End If

                Next

                TransCur.Commit()

            End Using

        End If

        Return ParOids

    End Function

End Module
