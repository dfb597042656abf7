' Builds and queries Civil 3D pipe networks in the active document. NetworkCreate drives the main
' path: it makes a network through NetworkAdd and a layer named after the network. It then creates
' structures from a NetStructure dictionary and pipes from a NetPipe dictionary, and joins each
' pipe to its end structures by structure name through StructureAdd2D and PipeAdd2D. The pipe
' helpers derive arc length, bulge, and top, obvert, centre, invert and bottom elevations at
' either end from a pipe's centreline Z and its inner and outer heights. The selection functions
' prompt for a filtered pick set and resolve profile view parts to their model parts. Several
' functions call ObjectId.GetObject without starting a transaction, so one must already be active.
Option Explicit On
Option Strict On
Option Infer Off

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices.Styles

Imports DotNetSupp

Partial Module ComPipes

#Region "Networks"

    ''' <summary>
    ''' Creates an empty network named NetNam in the active Civil document and returns its id;
    ''' NetworkCreate calls it before adding any part.
    ''' </summary>
    Public Function NetworkAdd(ByVal NetNam As String) As ObjectId
        Dim ActDoc As CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim NetIdd As ObjectId = Network.Create(ActDoc, NetNam)
        Return NetIdd
    End Function

    ''' <summary>
    ''' Structures are created before pipes because each pipe finds its start and end structure ids
    ''' by name in StrIds. StrSty and PipSty go unchanged to StructureAdd2D and PipeAdd2D, and every
    ''' part created is put on the network's layer.
    ''' </summary>
    Public Function NetworkCreate(ByVal NetNam As String, ByVal StrDic As Dictionary(Of String, NetStructure), ByVal PipDic As Dictionary(Of String, NetPipe), ByVal StrSty As ObjectId, ByVal PipSty As ObjectId) As ObjectId

        'Create Network
        Dim NetIdd As ObjectId = NetworkAdd(NetNam)

        'Structures and elevations
        If StrDic.Count = 0 And PipDic.Count > 0 Then

            'Set structures' elevations for each point
            Dim PntLst As New Dictionary(Of Point2d, List(Of Double))
            ' When no structures are given, each distinct 2D pipe end point collects the elevation
            ' of every pipe end lying on it. For pipes A from (0,0) to (10,0) and B from (10,0) to
            ' (20,0), the key (10,0) holds A.EndElv and then B.BegElv.
            For Each ItmPar As KeyValuePair(Of String, NetPipe) In PipDic
                With ItmPar.Value

                    'Begin point
                    If PntLst.ContainsKey(.BegPnt) = False Then
                        PntLst.Add(.BegPnt, New List(Of Double) From {.BegElv})
                    Else
                        PntLst(.BegPnt).Add(.BegElv)
                    End If

                    'End point
                    If PntLst.ContainsKey(.EndPnt) = False Then
                        PntLst.Add(.EndPnt, New List(Of Double) From {.EndElv})
                    Else
                        PntLst(.EndPnt).Add(.EndElv)
                    End If

                End With
            Next

            'Create Structures and elevations
            StructureNull()
            For Each ItmPar As KeyValuePair(Of Point2d, List(Of Double)) In PntLst
                With ItmPar

                End With
            Next

        End If

        'Create Layer
        Dim LayIdd As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, NetNam, -1)

        'Insert Structures
        Dim StrIds As New Dictionary(Of String, ObjectId)
        ' StrIds maps each structure's StrNam to its new ObjectId; two structures sharing a StrNam
        ' make Add throw, even though their StrDic keys differ.
        Dim PipIds As New Dictionary(Of String, ObjectId)
        For Each ItmPar As KeyValuePair(Of String, NetStructure) In StrDic
            Dim StrItm As NetStructure = ItmPar.Value
            With StrItm

                'Create
                Dim strIdd As ObjectId = StructureAdd2D(NetIdd, StrItm, StrSty)
                ' StrItm is a copy of the dictionary value, because NetStructure is a structure,
                ' so setting StrOid here leaves the entry in StrDic unchanged; StrIds is what
                ' carries the ids on to the pipe loop.
                Dim StrEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(strIdd.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)

                'Set Layer and Add to List
                StrEnt.LayerId = LayIdd
                .StrOid = StrEnt.ObjectId
                StrIds.Add(.StrNam, StrEnt.ObjectId)

            End With
        Next

        'Insert Pipes
        For Each ItmPar As KeyValuePair(Of String, NetPipe) In PipDic
            ' PipItm is likewise a copy. An end name that passes GenStrings.IsValid must be a key
            ' in StrIds, or the lookup throws KeyNotFoundException; an end that fails it keeps the
            ' BegOid or EndOid it came with.
            Dim PipItm As NetPipe = ItmPar.Value
            With PipItm

                'Start and End Structures
                If GenStrings.IsValid(.BegStr) Then .BegOid = StrIds(.BegStr)
                If GenStrings.IsValid(.EndStr) Then .EndOid = StrIds(.EndStr)

                'Create
                Dim PipIdd As ObjectId = PipeAdd2D(NetIdd, PipItm, PipSty)
                ' Only pipes for which PipeAdd2D returned a valid id get the layer and an entry in
                ' PipIds; a second pipe with the same PipNam makes Add throw.
                If PipIdd.IsValid Then

                    'Set Layer and Add to List
                    Dim PipEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(PipIdd.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)
                    PipEnt.LayerId = LayIdd
                    .PipOid = PipEnt.ObjectId
                    PipIds.Add(.PipNam, PipEnt.ObjectId)

                End If

            End With
        Next

        'Sort structures
        If StrIds.Count > 0 AndAlso PipIds.Count > 0 Then
            ' Runs only when at least one structure and one pipe were created; the structure ids
            ' go as a list to SupExtBlockRec.MoveToTop for the active space.
            SupExtBlockRec.MoveToTop(SupExtEditor.ActSpc, SupExtDictionary.ToList(StrIds))
        End If

        'Return Network ObjectId
        Return NetIdd

    End Function

    ''' <summary>
    ''' Maps each pipe network's name to its ObjectId. GetObject needs a transaction that is already
    ''' open, and two networks with the same name would make Add throw.
    ''' </summary>
    Public Function NetworkDictionary() As Dictionary(Of String, ObjectId)
        Dim NewDic As New Dictionary(Of String, ObjectId)

        'Current Civil3D Document
        Dim CiVDoc As CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

        'Networks
        Dim Netwrks As ObjectIdCollection = CiVDoc.GetPipeNetworkIds
        For Each ItmPar As ObjectId In CiVDoc.GetPipeNetworkIds

            'Add to Dictionary
            Dim NetItm As Network = CType(ItmPar.GetObject(OpenMode.ForRead), Network)
            NewDic.Add(NetItm.Name, ItmPar)

        Next

        Return NewDic
    End Function

    ''' <summary>
    ''' Returns the extents of the whole network; the Extents3d created first is simply replaced by
    ''' the network's GeometricExtents.
    ''' </summary>
    Public Function NetworkExtents(ByVal NetOid As ObjectId) As Extents3d
        Dim NewExt As New Autodesk.AutoCAD.DatabaseServices.Extents3d
        Dim NetObj As Network = CType(NetOid.GetObject(OpenMode.ForRead), Network)
        NewExt = NetObj.GeometricExtents
        Return NewExt
    End Function

    ''' <summary>
    ''' ParOpt 0 lists pipe families and 1 lists structure families across all parts lists. Keys
    ''' join the two names as "PartsList:Family", so a list named "Main" with family "Concrete"
    ''' gives "Main:Concrete"; a repeated family name within one parts list makes Add throw.
    ''' </summary>
    Public Function NetworkStyles(ByVal ParOpt As Integer) As Dictionary(Of String, ObjectId)

        Dim NewDic As New Dictionary(Of String, ObjectId)
        Dim Domain As DomainType
        If ParOpt = 0 Then
            Domain = DomainType.Pipe
        ElseIf ParOpt = 1 Then
            Domain = DomainType.Structure
        End If
        Dim PrtLst As PartsListCollection = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.Styles.PartsListSet
        For Each PrtIdd As ObjectId In PrtLst
            Dim PrtSty As PartsList = CType(PrtIdd.GetObject(OpenMode.ForRead), PartsList)
            For Each FamIdd As ObjectId In PrtSty.GetPartFamilyIdsByDomain(Domain)
                Dim Family As PartFamily = CType(FamIdd.GetObject(OpenMode.ForRead), PartFamily)
                NewDic.Add(PrtSty.Name & ":" & Family.Name, FamIdd)
            Next
        Next

        Return NewDic

    End Function

    ''' <summary>
    ''' Prompts for pipes or profile view network parts. Each profile view part is replaced by the
    ''' model part that ModelPartId points to, so a pipe picked in plan and in a profile view yields
    ''' the same id before SupExtObjectId.CheckAdd. A cancelled or failed prompt returns an empty
    ''' list.
    ''' </summary>
    Public Function PipesSelect(ByVal CurEdt As Editor) As List(Of ObjectId)
        Dim PipIds As New List(Of ObjectId)

        'Filter
        Dim TypLst As New List(Of TypedValue) From
            {
                New TypedValue(CInt(DxfCode.Start), "AECC_PIPE,AECC_GRAPH_PROFILE_NETWORK_PART")
            }
        Dim SelFlt As New SelectionFilter(TypLst.ToArray)

        'Pick Object
        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
        If SelRes.Status = PromptStatus.OK Then
            Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each EntIdd As ObjectId In SelRes.Value.GetObjectIds
                    Dim ActEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(EntIdd.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                    If TypeOf ActEnt Is Autodesk.Civil.DatabaseServices.ProfileViewPart Then
                        Dim PVPart As Autodesk.Civil.DatabaseServices.ProfileViewPart = CType(ActEnt, Autodesk.Civil.DatabaseServices.ProfileViewPart)
                        ActEnt = CType(PVPart.ModelPartId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                    End If
                    If TypeOf ActEnt Is Pipe Then SupExtObjectId.CheckAdd(PipIds, ActEnt.ObjectId)
                Next
                ActTrn.Commit()
            End Using
        End If

        'Return
        Return PipIds

    End Function

#End Region

#Region "Pipes"

    ''' <summary>
    ''' Treats Length2DCenterToCenter as the chord c of an arc of radius R, so Angle is half the
    ''' central angle and the arc is 2R·asin(c/2R). With c = 10 and R = 10, Angle = π/6 and the
    ''' result is about 10.47; a radius of zero or less returns the chord as it is.
    ''' </summary>
    Public Function ArcLength(ByVal PipObj As Pipe) As Double
        'Calculates the arc length of the pipe
        Dim Result As Double
        If PipObj.Radius > 0.0 Then
            Dim Angle As Double = GenMath.ArcSin(PipObj.Length2DCenterToCenter / (2 * PipObj.Radius))
            Result = 2 * PipObj.Radius * Angle
        Else
            Result = PipObj.Length2DCenterToCenter
        End If
        Return Result
    End Function

    ''' <summary>
    ''' ArcLength divided by Radius is the central angle, and a quarter of it gives the bulge.
    ''' Continuing the example above, 10.47 / 10 = 1.047, a quarter is 0.2618, and tan gives about
    ''' 0.268; a straight pipe returns 0.
    ''' </summary>
    Public Function Bulge(ByVal PipObj As Pipe) As Double
        'Calculate Bulge (Tan Theta/4)
        Dim Result As Double = 0.0
        If PipObj.Radius > 0.0 Then
            Dim Theta As Double
            Theta = ArcLength(PipObj) / PipObj.Radius * 0.25
            Result = System.Math.Tan(Theta)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' BegEnd "B" reads the start and any other value the end. MthCod selects Top, Obvert, Centre,
    ''' Invert or Bottom, and an unknown code returns 0.0. IIf evaluates both branches, so both the
    ''' start and the end helper run on every call.
    ''' </summary>
    Public Function Elevation(ByVal PipObj As Pipe, ByVal BegEnd As String, Optional ByVal MthCod As String = "C") As Double
        'Calculates elevation by point 'C'entre, 'I'nvert
        Dim Result As Double = 0.0
        Select Case MthCod
            Case "T" : Result = CDbl(IIf(BegEnd = "B", StartTop(PipObj), EndTop(PipObj)))
            Case "O" : Result = CDbl(IIf(BegEnd = "B", StartObvert(PipObj), EndObvert(PipObj)))
            Case "C" : Result = CDbl(IIf(BegEnd = "B", PipObj.StartPoint.Z, PipObj.EndPoint.Z))
            Case "I" : Result = CDbl(IIf(BegEnd = "B", StartInvert(PipObj), EndInvert(PipObj)))
            Case "B" : Result = CDbl(IIf(BegEnd = "B", StartBottom(PipObj), EndBottom(PipObj)))
        End Select
        Return Result
    End Function

    ''' <summary>
    ''' All eight start and end helpers offset the centreline Z by half a height: invert and obvert
    ''' use InnerHeight, bottom and top use OuterHeight. For Z = 100 and InnerHeight 0.3, the invert
    ''' is 99.85 and the obvert is 100.15.
    ''' </summary>
    Public Function EndBottom(ByVal PipObj As Pipe) As Double
        Return PipObj.EndPoint.Z - (PipObj.OuterHeight * 0.5)
    End Function

    Public Function EndObvert(ByVal PipObj As Pipe) As Double
        Return PipObj.EndPoint.Z + (PipObj.InnerHeight * 0.5)
    End Function

    Public Function EndInvert(ByVal PipObj As Pipe) As Double
        Return PipObj.EndPoint.Z - (PipObj.InnerHeight * 0.5)
    End Function

    Public Function EndTop(ByVal PipObj As Pipe) As Double
        Return PipObj.EndPoint.Z + (PipObj.OuterHeight * 0.5)
    End Function

    ''' <summary>
    ''' Returns the point at parameter 0.5 along the pipe.
    ''' </summary>
    Public Function MidPoint(ByVal PipObj As Pipe) As Point3d
        Return PipObj.GetPointAtParam(0.5)
    End Function

    Public Function Points(ByVal PipObj As Pipe) As List(Of Point3d)
        Return New List(Of Point3d) From {PipObj.StartPoint, PipObj.EndPoint}
    End Function

    Public Function StartBottom(ByVal PipObj As Pipe) As Double
        Return PipObj.StartPoint.Z - (PipObj.OuterHeight * 0.5)
    End Function

    Public Function StartObvert(ByVal PipObj As Pipe) As Double
        Return PipObj.StartPoint.Z + (PipObj.InnerHeight * 0.5)
    End Function

    Public Function StartInvert(ByVal PipObj As Pipe) As Double
        Return PipObj.StartPoint.Z - (PipObj.InnerHeight * 0.5)
    End Function

    Public Function StartTop(ByVal PipObj As Pipe) As Double
        Return PipObj.StartPoint.Z + (PipObj.OuterHeight * 0.5)
    End Function

#End Region

#Region "Structures"

    ''' <summary>
    ''' Scans the structure families of every parts list for one named exactly "Null Structure".
    ''' Exit For leaves only the inner loop, so a match in a later parts list replaces an earlier
    ''' one. Returns ObjectId.Null when no list has it, and needs a transaction that is already
    ''' open.
    ''' </summary>
    Public Function StructureNull() As ObjectId

        'Variables
        Dim PrtIdd As ObjectId = ObjectId.Null

        'Parts List
        Dim CiVDoc As CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

        'Filter by structures
        Dim Domain As DomainType = DomainType.Structure

        'Styles collection
        Dim PrtLst As PartsListCollection = CiVDoc.Styles.PartsListSet

        'Loop through Parts Lists
        For Each IdNObj As ObjectId In PrtLst

            'Access the Part list
            Dim PrtLstObj As PartsList = CType(IdNObj.GetObject(OpenMode.ForRead), PartsList)

            'Loop through the structure families
            For Each PrtFamId As ObjectId In PrtLstObj.GetPartFamilyIdsByDomain(Domain)

                'Access PartFamily
                Dim PrtFamObj As PartFamily = CType(PrtFamId.GetObject(OpenMode.ForRead), PartFamily)

                'Null Structure family
                If PrtFamObj.Name = "Null Structure" Then
                    PrtIdd = PrtFamId
                    Exit For
                End If

            Next

        Next

        Return PrtIdd
    End Function

    ''' <summary>
    ''' Follows the same flow as PipesSelect, but the filter takes structures and profile view
    ''' parts, and only model parts that resolve to a Structure are kept.
    ''' </summary>
    Public Function StructuresSelect(ByVal CurEdt As Editor) As List(Of ObjectId)
        Dim StrIds As New List(Of ObjectId)

        'Filter
        Dim TypLst As New List(Of TypedValue) From
            {
                New TypedValue(CInt(DxfCode.Start), "AECC_STRUCTURE,AECC_GRAPH_PROFILE_NETWORK_PART")
            }
        Dim SelFlt As New SelectionFilter(TypLst.ToArray)

        'Pick Object
        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
        If SelRes.Status = PromptStatus.OK Then
            Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each EntIdd As ObjectId In SelRes.Value.GetObjectIds
                    Dim ActEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(EntIdd.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                    If TypeOf ActEnt Is Autodesk.Civil.DatabaseServices.ProfileViewPart Then
                        Dim PVPart As Autodesk.Civil.DatabaseServices.ProfileViewPart = CType(ActEnt, Autodesk.Civil.DatabaseServices.ProfileViewPart)
                        ActEnt = CType(PVPart.ModelPartId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                    End If
                    If TypeOf ActEnt Is [Structure] Then SupExtObjectId.CheckAdd(StrIds, ActEnt.ObjectId)
                Next
                ActTrn.Commit()
            End Using
        End If

        'Return
        Return StrIds

    End Function

#End Region

#Region "Networks & Parts"

    ''' <summary>
    ''' Combines PipesSelect and StructuresSelect: pipes and structures, including those reached
    ''' through profile view parts, go into one list in pick order, and any other entity is dropped.
    ''' </summary>
    Public Function SelectParts(ByVal CurEdt As Editor) As List(Of ObjectId)
        Dim PrtIds As New List(Of ObjectId)

        'Filter
        Dim TypLst As New List(Of TypedValue) From
            {
                New TypedValue(CInt(DxfCode.Start), "AECC_PIPE,AECC_STRUCTURE,AECC_GRAPH_PROFILE_NETWORK_PART")
            }
        Dim SelFlt As New SelectionFilter(TypLst.ToArray)

        'Pick Object
        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
        If SelRes.Status = PromptStatus.OK Then
            Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each EntIdd As ObjectId In SelRes.Value.GetObjectIds
                    Dim ActEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(EntIdd.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                    If TypeOf ActEnt Is Autodesk.Civil.DatabaseServices.ProfileViewPart Then
                        Dim PVPart As Autodesk.Civil.DatabaseServices.ProfileViewPart = CType(ActEnt, Autodesk.Civil.DatabaseServices.ProfileViewPart)
                        ActEnt = CType(PVPart.ModelPartId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                    End If
                    If TypeOf ActEnt Is Pipe Then
                        SupExtObjectId.CheckAdd(PrtIds, ActEnt.ObjectId)
                    ElseIf TypeOf ActEnt Is [Structure] Then
                        SupExtObjectId.CheckAdd(PrtIds, ActEnt.ObjectId)
                    End If
                Next
                ActTrn.Commit()
            End Using
        End If

        'Return
        Return PrtIds

    End Function

#End Region

End Module
