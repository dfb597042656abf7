' Creates, reads and edits Civil 3D COGO points and point groups in the active drawing, converting
' between CogoPoint objects and SurveyPoint records. Points are gathered into sorted SurveyPoint
' lists in several ways: the whole drawing, a crossing window, a group, a number range or an
' interactive pick. Add and Update write such lists back to the drawing. Point identity follows
' MapDefault.PntUseNam throughout, so names or numbers are used consistently by Cogo2Survey, Add,
' lookups and group queries. Group membership is held as comma-and-hyphen range text built by the
' RangeString overloads and expanded by RangeList, and extended data moves as user-defined
' properties keyed "Classification|Property". Methods that call ObjectId.GetObject directly need a
' transaction already open on the active database, while SelectPoints starts its own.
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports DotNetSupp

Public Module Points

    ''' <summary>
    ''' Name of the group GroupMakeTemp looks up or creates and whose include list it replaces with
    ''' the user's selection, so each call overwrites the previous temporary membership rather than
    ''' adding to it.
    ''' </summary>
    Public Const PntGrpTmp As String = "TempPointGroup"

    ''' <summary>
    ''' Public PointFormat table keyed by the first column of a format file. AutoFormatRead and
    ''' AutoFormatWrite act on whichever dictionary they are given, so this one holds entries only
    ''' when a caller passes it to them.
    ''' </summary>
    Public AutDic As New Dictionary(Of String, PointFormat)
    ''' <summary>
    ''' Replacement pairs for FullDescParse, where each key found in a raw description is replaced
    ''' by its value. FullDescRead fills it when this dictionary is the one passed in, and an empty
    ''' table makes FullDescParse return its input unchanged.
    ''' </summary>
    Public DesDic As New Dictionary(Of String, String)

    Private PntFmt As Boolean = False
    ''' <summary>
    ''' Chooses how FullDescParse reads DesDic keys: True treats them as case-insensitive regular
    ''' expressions, False as literal case-sensitive substrings.
    ''' </summary>
    Private DesReg As Boolean = False

    ''' <summary>
    ''' Result of SelectPoint. ValPik tells the caller whether anything usable came back. PntOid
    ''' stays Null when a bare location was clicked with no COGO point near it, and in that case
    ''' PntNam is "&lt;Pick&gt;".
    ''' </summary>
    Public Structure PickPoint
        Public PntNam As String
        Public PntLoc As Autodesk.AutoCAD.Geometry.Point3d
        Public PntOid As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Public ValPik As Boolean
    End Structure


    ''' <summary>
    ''' One row of the auto-format table. In the file the fields follow the key in the order VisSta,
    ''' InsLay, InsCol, PntLay, ElvLay, DesLay, SclFac, RotAng, so SclFac comes before RotAng on
    ''' disk although it is declared after it here.
    ''' </summary>
    Public Structure PointFormat
        Public VisSta As String
        Public InsLay As String
        Public InsCol As String
        Public PntLay As String
        Public ElvLay As String
        Public DesLay As String
        Public RotAng As Double
        Public SclFac As Double
    End Structure


    ''' <summary>
    ''' Writes PntLst into the drawing and returns the ObjectIds of the written points in list
    ''' order. The first pass runs only when a point carries extended data: it resolves or creates
    ''' one user-defined property per distinct key and caches them in UdpTrg. The second pass sets
    ''' each point's coordinates, layer, description, identity and property values. The identities
    ''' collected along the way are finally merged into PntGrp, unless that group name is empty or
    ''' is the all-points group.
    ''' </summary>
    Public Function Add(ByRef PntLst As List(Of SurveyPoint), ByVal IgnExi As Boolean, Optional ByVal PntGrp As String = "") As List(Of ObjectId)

        Add = New List(Of ObjectId)

        Dim PntNamLst As New List(Of String)

        Dim CogPntCol As CogoPointCollection
        CogPntCol = CivilApplication.ActiveDocument.CogoPoints

        Dim UdpClsCol As UDPClassificationCollection
        UdpClsCol = UDPClassificationCollection.GetPointUDPClassifications(SupExtDatabase.ActDbs)

        ' Maps each extended key to the .NET type PointList.Analyze settled on for it. That single
        ' type decides both which kind of property is created and how every point's value string
        ' is converted, so one key cannot hold numbers for one point and text for another.
        Dim UdpDic As Dictionary(Of String, Type) = PointList.Analyze(PntLst)

        ' Resolved properties keyed by the upper-cased extended key. Each property is searched for
        ' or created once however many points share it, and the second pass reads from here
        ' instead of searching the classification again.
        Dim UdpTrg As New Dictionary(Of String, UDP)

        Dim ExtPnt As Boolean
        ExtPnt = PointList.HasExtended(PntLst)

        If ExtPnt Then

            ' Every point with extended data walks the full key list, but the ContainsKey test
            ' below skips keys already resolved. The classification search therefore runs at most
            ' once per key.
            For Ptr As Integer = 0 To PntLst.Count - 1
                Dim CurPnt As SurveyPoint
                CurPnt = PntLst.Item(Ptr)

                If Not (CurPnt.Extended Is Nothing) Then

                    For Each UdpKey As KeyValuePair(Of String, Type) In UdpDic

                        'Defaults
                        Dim UdpClsNam As String = AppSupport.AppUdpCls
                        ' Keys without a pipe go into the application's default classification. A
                        ' key holding a pipe is split into classification and property parts, the
                        ' same "Classification|Name" form that Extended produces, so data read
                        ' from one drawing can be written back to another.
                        Dim UdpPrpNam As String = UdpKey.Key

                        If UdpPrpNam.Contains("|") Then
                            UdpClsNam = GenStrings.SplitFirst(UdpPrpNam, "|")
                            UdpPrpNam = GenStrings.SplitLast(UdpPrpNam, "|")
                        End If

                        If Not UdpTrg.ContainsKey(UdpKey.Key.ToUpper) Then

                            ' The classification is created on first use so the Item lookup on the
                            ' next lines always has an entry to return.
                            If Not UdpClsCol.Contains(UdpClsNam) Then
                                UdpClsCol.Add(UdpClsNam)
                            End If

                            Dim UdpCls As UDPClassification
                            UdpCls = UdpClsCol.Item(UdpClsNam)

                            Dim ItmFnd As Boolean = False

                            ' Existing property names are compared case-insensitively, so the key
                            ' "code" reuses a property named "CODE" instead of creating a second
                            ' one.
                            For Each CurPrp As UDP In UdpCls.UDPs
                                If CurPrp IsNot Nothing Then
                                    If CurPrp.Name.ToUpper.Equals(UdpPrpNam.ToUpper) Then
                                        If Not UdpTrg.ContainsKey(UdpKey.Key.ToUpper) Then
                                            UdpTrg.Add(UdpKey.Key.ToUpper, CurPrp)
                                        End If
                                        ItmFnd = True
                                        Exit For
                                    End If
                                End If
                            Next

                            ' Only Double, Integer and String create a property. Any other type
                            ' leaves nothing in UdpTrg for that key, and the second pass has no
                            ' Case for it either, so values of that key are not written.
                            If Not ItmFnd Then
                                Try
                                    Select Case UdpKey.Value
                                        Case Is = GetType(Double)

                                            ' New properties are named with the upper-cased
                                            ' property part. The case-insensitive comparison above
                                            ' still finds them on later runs whatever case the
                                            ' incoming key uses.
                                            Dim UdpDblInf As New AttributeTypeInfoDouble(UdpPrpNam.ToUpper)
                                            UdpDblInf.Description = ""
                                            ' Numeric properties are created with UseDefaultValue
                                            ' False. String properties, further down, use an empty
                                            ' default with UseDefaultValue True.
                                            UdpDblInf.DefaultValue = 0
                                            UdpDblInf.UseDefaultValue = False

                                            Dim UdpDbl As UDPDouble
                                            UdpDbl = UdpCls.CreateUDP(UdpDblInf)
                                            UdpTrg.Add(UdpKey.Key.ToUpper, UdpDbl)

                                        Case Is = GetType(Integer)

                                            Dim UdpIntInf As New AttributeTypeInfoInt(UdpPrpNam.ToUpper)
                                            UdpIntInf.Description = ""
                                            UdpIntInf.DefaultValue = 0
                                            UdpIntInf.UseDefaultValue = False

                                            Dim UdpInt As UDPInteger
                                            UdpInt = UdpCls.CreateUDP(UdpIntInf)
                                            UdpTrg.Add(UdpKey.Key.ToUpper, UdpInt)

                                        Case Is = GetType(String)

                                            Dim UdpStrInf As New AttributeTypeInfoString(UdpPrpNam.ToUpper)
                                            UdpStrInf.Description = ""
                                            UdpStrInf.DefaultValue = String.Empty
                                            UdpStrInf.UseDefaultValue = True

                                            Dim UdpStr As UDPString
                                            UdpStr = UdpCls.CreateUDP(UdpStrInf)
                                            UdpTrg.Add(UdpKey.Key.ToUpper, UdpStr)

                                    End Select
                                Catch ex As Exception
                                    ' A failed creation is rethrown with its own cause, before any
                                    ' value is written under the missing property.
                                    Throw
                                End Try

                            End If

                        End If
                    Next

                    ExtPnt = True

                End If
            Next

        End If

        ' Read once so the whole batch uses the same identity mode for assigning names or numbers
        ' and for building the group list.
        Dim UsePntNam As Boolean = MapDefault.PntUseNam

        For Each PntSvy As SurveyPoint In PntLst

            Dim CurOid As ObjectId
            CurOid = PntSvy.ObjectId

            ' A SurveyPoint with a Null ObjectId becomes a new COGO point at its location. Any
            ' other point is overwritten in place through its existing ObjectId.
            If PntSvy.ObjectId.IsNull Then
                'Add New Object
                CurOid = CogPntCol.Add(PntSvy.Location, True)
            End If

            Dim CurPnt As CogoPoint
            CurPnt = CurOid.GetObject(OpenMode.ForWrite)
            CurPnt.Northing = PntSvy.Northing
            CurPnt.Easting = PntSvy.Easting
            CurPnt.Elevation = PntSvy.Elevation
            ' Style and label style are set to Null on every point written here, existing points
            ' included.
            CurPnt.StyleId = ObjectId.Null
            CurPnt.LabelStyleId = ObjectId.Null

            ' A Nothing layer leaves the point on whatever layer it already had or was created on.
            ' Otherwise LayerAdd supplies the layer's id.
            If PntSvy.Layer IsNot Nothing Then CurPnt.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, PntSvy.Layer, -1)

            CurPnt.RawDescription = PntSvy.RawDescription

            ' "<Auto>" keeps the name or number the point already has, or was given when created,
            ' and only records it for the group.
            If PntSvy.Point = "<Auto>" Then
                If UsePntNam Then
                    PntNamLst.Add(CurPnt.PointName)
                Else
                    PntNamLst.Add(CurPnt.PointNumber)
                End If
            Else
                If UsePntNam Then
                    CurPnt.PointName = PntSvy.Point
                    PntNamLst.Add(PntSvy.Point)
                Else
                    ' In number mode a non-numeric Point string is skipped entirely. The point
                    ' keeps its number and is left out of the group list, though its ObjectId is
                    ' still returned.
                    If IsNumeric(PntSvy.Point) Then
                        ' VB string-to-UInteger conversion: a negative value throws an overflow,
                        ' and a fractional value such as "12.7" is rounded.
                        Dim PntNum As UInteger = PntSvy.Point
                        ' The number is assigned only when it differs, so an unchanged point is
                        ' not renumbered onto the number it already holds.
                        If Not CurPnt.PointNumber.Equals(PntNum) Then
                            CurPnt.PointNumber = PntNum
                        End If
                        PntNamLst.Add(PntNum.ToString)
                    End If
                End If
            End If

            ' Second pass. It relies on UdpTrg holding an entry for every key whose type has a
            ' Case, which the first pass guarantees.
            If ExtPnt Then
                If Not (PntSvy.Extended Is Nothing) Then
                    Dim ExtDic As Dictionary(Of String, String)
                    ExtDic = PntSvy.Extended

                    For Each KeyVal As KeyValuePair(Of String, String) In ExtDic

                        'Defaults
                        Dim UdpClsNam As String = AppSupport.AppUdpCls
                        Dim UdpPrpNam As String = KeyVal.Key
                        Dim UdpPrpVal As String = KeyVal.Value

                        If UdpPrpNam.Contains("|") Then
                            UdpClsNam = GenStrings.SplitFirst(UdpPrpNam, "|")
                            UdpPrpNam = GenStrings.SplitLast(UdpPrpNam, "|")
                        End If

                        Dim UdpCls As UDPClassification
                        UdpCls = UdpClsCol.Item(UdpClsNam)

                        Dim PrpDes As Type
                        PrpDes = UdpDic(KeyVal.Key)

                        Select Case PrpDes

                            Case Is = GetType(Double)
                                Dim UdpDbl As UDPDouble
                                UdpDbl = UdpTrg.Item(KeyVal.Key.ToUpper)
                                ' UdpTrg is indexed by the upper-cased key, exactly as it was
                                ' filled in the first pass.
                                CurPnt.SetUDPValue(UdpDbl, GenStrings.ToDouble(UdpPrpVal))

                            Case Is = GetType(Integer)
                                Dim UdpInt As UDPInteger
                                UdpInt = UdpTrg.Item(KeyVal.Key.ToUpper)
                                CurPnt.SetUDPValue(UdpInt, GenStrings.ToInteger(UdpPrpVal))

                            Case Is = GetType(String)
                                Dim UdpStr As UDPString
                                UdpStr = UdpTrg.Item(KeyVal.Key.ToUpper)
                                CurPnt.SetUDPValue(UdpStr, UdpPrpVal)

                        End Select

                    Next

                End If
            End If

            Add.Add(CurPnt.ObjectId)

        Next

        ' The built-in group name is compared in upper case, so any casing of it is skipped.
        ' GroupAdd creates the group only when no group of that name exists, and GroupPointsAdd
        ' then merges the collected identities into its include list.
        If GenStrings.IsValid(PntGrp) Then
            If Not PntGrp.ToUpper = "_ALL POINTS" Then
                GroupAdd(PntGrp)
                GroupPointsAdd(PntGrp, PntNamLst)
            End If
        End If

    End Function


    ''' <summary>
    ''' Erases the entity behind PntOid by opening it for write. The erase takes effect when the
    ''' caller's transaction commits.
    ''' </summary>
    Public Sub Delete(ByVal PntOid As ObjectId)

        Dim CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity
        CurEnt = PntOid.GetObject(OpenMode.ForWrite)

        CurEnt.Erase()

    End Sub


    ''' <summary>
    ''' Rebuilds the grid's columns and rows from PntLst, one row per point in list order. An empty
    ''' list returns at once and leaves the grid untouched, old rows included. Each row's Tag holds
    ''' the point's ObjectId, so a caller can map an edited row back to its drawing point.
    ''' </summary>
    Public Sub FillGrid(ByRef WrkGrd As DataGridView, ByRef PntLst As List(Of SurveyPoint))

        If PntLst.Count > 0 Then

            WrkGrd.SuspendLayout()
            WrkGrd.Rows.Clear()
            WrkGrd.Columns.Clear()

            Dim ColPnt As Integer = -1
            If MapDefault.PntUseNam Then
                ColPnt = WrkGrd.Columns.Add("Point", "Point")
            Else
                ColPnt = WrkGrd.Columns.Add("Point", "Point")
            End If

            Dim ColNtn As Integer
            ColNtn = WrkGrd.Columns.Add("Northing", "Northing")

            Dim ColEsg As Integer
            ColEsg = WrkGrd.Columns.Add("Easting", "Easting")

            Dim ColElv As Integer
            ColElv = WrkGrd.Columns.Add("Elevation", "Elevation")

            Dim ColDes As Integer
            ColDes = WrkGrd.Columns.Add("Description", "Description")
            WrkGrd.Columns(ColDes).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            Dim RwsCnt As Integer = 0

            ' All rows are added in one call and then filled by index through RwsCnt, which keeps
            ' row order equal to list order.
            WrkGrd.Rows.Add(PntLst.Count)

            For Each PntSvy As SurveyPoint In PntLst

                Dim NewRow As DataGridViewRow
                NewRow = WrkGrd.Rows(RwsCnt)
                NewRow.Tag = PntSvy.ObjectId

                ' Numeric identities are stored as integers, so the cell holds a number and
                ' sorting that column compares 9 and 10 as numbers rather than as text.
                If IsNumeric(PntSvy.Point) Then
                    NewRow.Cells(ColPnt).Value = GenStrings.ToInteger(PntSvy.Point)
                Else
                    NewRow.Cells(ColPnt).Value = PntSvy.Point
                End If

                NewRow.Cells(ColNtn).Value = PntSvy.Northing
                NewRow.Cells(ColEsg).Value = PntSvy.Easting
                NewRow.Cells(ColElv).Value = PntSvy.Elevation
                NewRow.Cells(ColDes).Value = PntSvy.RawDescription

                RwsCnt += 1

            Next

            ' Clearing CurrentCell removes the default selection of the first cell after loading.
            WrkGrd.CurrentCell = Nothing
            WrkGrd.AutoResizeColumns()

            WrkGrd.ResumeLayout()

        End If

    End Sub


    ''' <summary>
    ''' Moves the point's label to NewLoc after resetting any previous label placement. A NewRot of
    ''' exactly -1 means keep the current label rotation: SetLabelParm(p, loc, -1) moves the label
    ''' only, while SetLabelParm(p, loc, 0.5) also sets the rotation to 0.5.
    ''' </summary>
    Public Sub SetLabelParm(ByVal SvyPnt As SurveyPoint, ByVal NewLoc As Point3d, ByVal NewRot As Double)

        Dim CogPnt As CogoPoint
        CogPnt = SvyPnt.ObjectId.GetObject(OpenMode.ForWrite)

        CogPnt.ResetLabelLocation()
        CogPnt.LabelLocation = NewLoc

        If Not NewRot.Equals(-1) Then
            CogPnt.LabelRotation = NewRot
        End If

    End Sub


    Public Function GetAll() As List(Of SurveyPoint)

        GetAll = New List(Of SurveyPoint)

        Dim TypVal As New List(Of TypedValue)
        ' DXF start-type filter that limits the selection to COGO point entities.
        TypVal.Add(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"))

        Dim SelFil As New SelectionFilter(TypVal.ToArray)

        Dim PntSelRes As PromptSelectionResult
        PntSelRes = SupExtEditor.ActEdt.SelectAll(SelFil)

        If PntSelRes.Status = PromptStatus.OK Then

            ' The ids are copied into a list first so the progress counter can be initialised with
            ' the total before the loop.
            Dim PntOidLst As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)(PntSelRes.Value.GetObjectIds)

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating:", PntOidLst.Count)

            For Each PntOid As ObjectId In PntOidLst

                Dim PntCur As CogoPoint
                PntCur = PntOid.GetObject(OpenMode.ForRead)

                GetAll.Add(Cogo2Survey(PntCur))

                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

            Next

            ' Progress is stopped only inside the success branch, matching the only place it was
            ' started.
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

        End If

        ' Sorted by SvyPntComp, so numeric identities come out in numeric order. A failed
        ' selection, including a drawing with no points, returns an empty list.
        GetAll.Sort(AddressOf SvyPntComp)

    End Function


    ''' <summary>
    ''' Returns COGO points that the crossing window between the extents' minimum and maximum
    ''' corners touches, converted and sorted. SelectPoint uses it to find points near a click.
    ''' </summary>
    Public Function GetCrossing(ByVal ChkExt As Extents3d) As List(Of SurveyPoint)

        GetCrossing = New List(Of SurveyPoint)

        Dim TypVal As New List(Of TypedValue)
        TypVal.Add(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"))

        Dim SelFil As New SelectionFilter(TypVal.ToArray)

        Dim PntSel As PromptSelectionResult
        PntSel = SupExtEditor.ActEdt.SelectCrossingWindow(ChkExt.MinPoint, ChkExt.MaxPoint, SelFil)

        If PntSel.Status = PromptStatus.OK Then

            For Each AttObj As ObjectId In PntSel.Value.GetObjectIds
                Dim CurPnt As CogoPoint
                CurPnt = AttObj.GetObject(OpenMode.ForRead)
                GetCrossing.Add(Cogo2Survey(CurPnt))
            Next

        End If

        GetCrossing.Sort(AddressOf SvyPntComp)

    End Function


    ''' <summary>
    ''' Returns a group's points as sorted SurveyPoints. An empty name returns an empty list. The
    ''' all-points name in any casing goes through GetAll, which uses a selection. Any other group
    ''' is resolved number by number through GetPointByPointNumber.
    ''' </summary>
    Public Function GetGroup(ByVal GrpNam As String) As List(Of SurveyPoint)

        GetGroup = New List(Of SurveyPoint)

        If GenStrings.IsValid(GrpNam) Then

            If GrpNam.ToUpper = "_ALL POINTS" Then

                'Return All Points
                GetGroup = GetAll()
            Else

                'Get Point Group
                Dim PntGrpOid As ObjectId
                PntGrpOid = CivilApplication.ActiveDocument.PointGroups.Item(GrpNam)

                ' A lookup that yields a Null id fails IsValid and leaves the list empty.
                If PntGrpOid.IsValid Then

                    Dim PntGrp As PointGroup
                    PntGrp = PntGrpOid.GetObject(OpenMode.ForRead)

                    Dim PntNumLst As New List(Of UInteger)(PntGrp.GetPointNumbers)
                    Dim CogPntCol As CogoPointCollection
                    CogPntCol = CivilApplication.ActiveDocument.CogoPoints

                    For Each PntNum As UInteger In PntNumLst

                        Dim PntOid As ObjectId
                        PntOid = CogPntCol.GetPointByPointNumber(PntNum)

                        Dim CogPnt As CogoPoint
                        CogPnt = PntOid.GetObject(OpenMode.ForRead)

                        GetGroup.Add(Cogo2Survey(CogPnt))

                    Next

                End If

            End If

            GetGroup.Sort(AddressOf SvyPntComp)

        End If

    End Function


    Public Function GetList(ByVal NumLst As List(Of String)) As List(Of SurveyPoint)

        GetList = New List(Of SurveyPoint)

        GetList.Sort(AddressOf SvyPntComp)

    End Function


    ''' <summary>
    ''' Returns one more than the highest number in the "_All Points" group, or 1 when the drawing
    ''' has no groups or no points. For example, numbers 3, 17 and 9 sort to 3, 9, 17, so the result
    ''' is 17 + 1 = 18.
    ''' </summary>
    Public Function GetNext() As Integer

        Dim GetVal As Long = 0

        If CivilApplication.ActiveDocument.PointGroups.Count > 0 Then

            Dim AllPntGrpOid As ObjectId
            AllPntGrpOid = CivilApplication.ActiveDocument.PointGroups.Item("_All Points")

            If AllPntGrpOid.IsValid Then

                Dim AllPntGrp As PointGroup
                AllPntGrp = AllPntGrpOid.GetObject(OpenMode.ForRead)

                Dim PntNumLst As New List(Of UInteger)(AllPntGrp.GetPointNumbers)

                ' Sorting ascending puts the maximum last, which is the only value read.
                If PntNumLst.Count > 0 Then
                    PntNumLst.Sort()
                    GetVal = PntNumLst.Item(PntNumLst.Count - 1)
                End If

            End If

        End If

        GetNext = GetVal + 1

    End Function


    ''' <summary>
    ''' Returns every number in the "_All Points" group in ascending order, or an empty list when
    ''' there are no groups.
    ''' </summary>
    Public Function GetNumbers() As List(Of Integer)

        GetNumbers = New List(Of Integer)

        If CivilApplication.ActiveDocument.PointGroups.Count > 0 Then

            Dim AllPntGrpOid As ObjectId
            AllPntGrpOid = CivilApplication.ActiveDocument.PointGroups.Item("_All Points")

            If AllPntGrpOid.IsValid Then

                Dim AllPntGrp As PointGroup
                AllPntGrp = AllPntGrpOid.GetObject(OpenMode.ForRead)

                Dim PntNumLst As New List(Of UInteger)(AllPntGrp.GetPointNumbers)

                For Each PntNum As UInteger In PntNumLst
                    GetNumbers.Add(PntNum)
                Next

            End If

        End If

        GetNumbers.Sort()

    End Function


    ''' <summary>
    ''' Finds one point by identity through a linear scan of the "_All Points" group, opening each
    ''' point until one matches. Names compare case-insensitively. Numbers compare as exact decimal
    ''' text, so "007" does not match point 7. IsValid is set True only on a match; otherwise the
    ''' caller gets the freshly constructed SurveyPoint.
    ''' </summary>
    Public Function GetPoint(ByVal PntNam As String) As SurveyPoint

        GetPoint = New SurveyPoint

        Dim AllPntGrpOid As ObjectId
        AllPntGrpOid = CivilApplication.ActiveDocument.PointGroups.Item("_All Points")

        If AllPntGrpOid.IsValid Then

            Dim AllPntGrp As PointGroup
            AllPntGrp = AllPntGrpOid.GetObject(OpenMode.ForRead)

            Dim PntNumLst As New List(Of UInteger)(AllPntGrp.GetPointNumbers)
            Dim CogPntCol As CogoPointCollection
            CogPntCol = CivilApplication.ActiveDocument.CogoPoints

            For Each PntNum As UInteger In PntNumLst

                Dim Aprdy As Boolean = False

                Dim PntOid As ObjectId
                PntOid = CogPntCol.GetPointByPointNumber(PntNum)

                Dim CogPnt As CogoPoint
                CogPnt = PntOid.GetObject(OpenMode.ForRead)

                ' The mode is read on every iteration, and a match exits at once, so the first
                ' member in group order wins.
                If MapDefault.PntUseNam Then
                    Aprdy = CogPnt.PointName.ToUpper = PntNam.ToUpper
                Else
                    Aprdy = CogPnt.PointNumber.ToString = PntNam
                End If

                If Aprdy Then
                    GetPoint = Cogo2Survey(CogPnt)
                    GetPoint.IsValid = True
                    Exit For
                End If

            Next

        End If

    End Function

    ''' <summary>
    ''' Counts how many COGO points use each marker symbol, keyed by upper-cased symbol name. Only
    ''' points with a valid style whose marker type is UseSymbol are counted. The counts are
    ''' gathered in a SortedDictionary and then copied into a plain Dictionary in sorted key order.
    ''' </summary>
    Public Function GetSymbols() As Dictionary(Of String, Integer)

        Dim SymDic As New SortedDictionary(Of String, Integer)

        Dim TypVal As New List(Of TypedValue)
        TypVal.Add(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"))

        Dim SelFil As New SelectionFilter(TypVal.ToArray)

        Dim PntSelRes As PromptSelectionResult
        PntSelRes = SupExtEditor.ActEdt.SelectAll(SelFil)

        If PntSelRes.Status = PromptStatus.OK Then

            For Each PntOid As ObjectId In PntSelRes.Value.GetObjectIds

                Dim PntCur As CogoPoint
                PntCur = PntOid.GetObject(OpenMode.ForRead)

                If PntCur.StyleId.IsValid Then

                    Dim PntSty As Styles.PointStyle
                    PntSty = PntCur.StyleId.GetObject(OpenMode.ForRead)

                    If PntSty.MarkerType = Styles.PointMarkerDisplayType.UseSymbol Then

                        Dim SymNam As String
                        SymNam = PntSty.MarkerSymbolName.ToUpper

                        ' Upper-casing the key merges "Tree" and "TREE" into one count.
                        If Not SymDic.ContainsKey(SymNam) Then
                            SymDic.Add(SymNam, 1)
                        Else
                            SymDic(SymNam) += 1
                        End If

                    End If

                End If

            Next

        End If

        GetSymbols = New Dictionary(Of String, Integer)

        For Each SymDicItm As KeyValuePair(Of String, Integer) In SymDic
            GetSymbols.Add(SymDicItm.Key, SymDicItm.Value)
        Next

    End Function


    ''' <summary>
    ''' Returns True as soon as one point yields any entry from Extended. Extended adds a key for
    ''' each defined point property even when its value is empty, so any non-empty list returns True
    ''' whenever the drawing defines at least one point property.
    ''' </summary>
    Public Function HasExtended(PntLst As List(Of CogoPoint)) As Boolean

        HasExtended = False

        For Each CurPnt As CogoPoint In PntLst
            If Points.Extended(CurPnt).Count > 0 Then
                HasExtended = True
                Exit For
            End If
        Next

    End Function


    ''' <summary>
    ''' Returns the location of the first point whose PointName equals FndPnt exactly, with case
    ''' significant. When nothing matches, the result is the default Point3d, the origin, which a
    ''' caller cannot tell apart from a real point at 0,0,0.
    ''' </summary>
    Public Function LocationOf(PntLst As List(Of CogoPoint), ByVal FndPnt As String) As Point3d

        LocationOf = Nothing

        For Ptr As Integer = 0 To PntLst.Count - 1
            If PntLst(Ptr).PointName.Equals(FndPnt) Then
                LocationOf = PntLst(Ptr).Location
                Exit For
            End If
        Next

    End Function


    ''' <summary>
    ''' Copies a SurveyPoint's northing, easting and elevation back onto its COGO point. Returns
    ''' True only when the point is not erased, its layer is not locked and it is not flagged
    ''' IsSurveyPoint; in every other case the point is left as it was.
    ''' </summary>
    Public Function Relocate(ByRef SvyPnt As SurveyPoint) As Boolean

        Relocate = False

        If SvyPnt.ObjectId.IsErased = False Then

            Dim CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity
            CurEnt = SvyPnt.ObjectId.GetObject(OpenMode.ForRead)

            Dim LayRcd As LayerTableRecord
            LayRcd = CurEnt.LayerId.GetObject(OpenMode.ForRead)

            If LayRcd.IsLocked = False Then

                ' The point is opened a second time for write. The Using block disposes that
                ' handle when the coordinates have been set.
                Using CogPnt As CogoPoint = SvyPnt.ObjectId.GetObject(OpenMode.ForWrite)

                    If CogPnt.IsSurveyPoint = False Then
                        CogPnt.Northing = SvyPnt.Northing
                        CogPnt.Easting = SvyPnt.Easting
                        CogPnt.Elevation = SvyPnt.Elevation
                        Relocate = True
                    End If

                End Using
            End If

            ' The read handle is disposed whether or not the point was moved.
            CurEnt.Dispose()

        End If

    End Function


    Public Function Relocate(ByRef PntLst As List(Of SurveyPoint)) As Boolean

        Dim CmbVal As New List(Of Boolean)

        For Each SvyPnt As SurveyPoint In PntLst
            ' Every point is attempted even after one fails, so a single locked layer makes the
            ' combined result False while the other points still move.
            CmbVal.Add(Relocate(SvyPnt))
        Next

        Return GenBoolean.AllTrue(CmbVal)

    End Function


    ''' <summary>
    ''' Prompts for a location. Typed text is also accepted and arrives as a Keyword status; numeric
    ''' text is then looked up as a point number. A clicked location is returned as "&lt;Pick&gt;"
    ''' and then snaps to the nearest COGO point inside a pick-box square around it, taking that
    ''' point's id, location and identity.
    ''' </summary>
    Public Function SelectPoint(ByVal PmtStr As String, ByVal BasPnt As Point3d) As PickPoint

        SelectPoint = New PickPoint


        Dim PntOpt As New PromptPointOptions(vbCrLf & PmtStr)
        PntOpt.AllowNone = False
        ' Arbitrary input is what lets a user type a point number at the point prompt instead of
        ' clicking.
        PntOpt.AllowArbitraryInput = True

        If SupExtPoint3d.IsValid(BasPnt) Then
            PntOpt.BasePoint = BasPnt
            PntOpt.UseBasePoint = True
        End If

        Dim PntRes As PromptPointResult
        PntRes = SupExtEditor.ActEdt.GetPoint(PntOpt)

        If PntRes.Status = PromptStatus.Keyword Then

            ' Non-numeric text, or a number with no matching point, leaves the default result with
            ' ValPik False.
            If GenStrings.IsValid(PntRes.StringResult) Then

                If IsNumeric(PntRes.StringResult) Then

                    Dim PntNum As Integer = PntRes.StringResult
                    Dim CogPntCol As Autodesk.Civil.ApplicationServices.CivilDocument
                    CogPntCol = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                    Dim BasDb As Autodesk.AutoCAD.DatabaseServices.Database
                    BasDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                    Dim BasTrn As Autodesk.AutoCAD.DatabaseServices.Transaction
                    ' The point is opened through the caller's top transaction, so this branch
                    ' needs a transaction already open.
                    BasTrn = BasDb.TransactionManager.TopTransaction

                    ' Contains is checked first, so GetPointByPointNumber is called only for a
                    ' number that exists.
                    If Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.CogoPoints.Contains(CUInt(PntNum)) Then

                        Dim CogPnt As CogoPoint
                        CogPnt = BasTrn.GetObject(CogPntCol.CogoPoints.GetPointByPointNumber(CUInt(PntNum)), OpenMode.ForRead)

                        SelectPoint.PntOid = CogPnt.ObjectId
                        SelectPoint.PntLoc = CogPnt.Location
                        SelectPoint.PntNam = PntRes.StringResult
                        SelectPoint.ValPik = True

                    End If

                End If

            End If

        ElseIf PntRes.Status = PromptStatus.OK Then

            ' A click is valid by itself; the snap below only refines the id, location and name
            ' when a point is close enough.
            SelectPoint.PntLoc = PntRes.Value
            SelectPoint.PntNam = "<Pick>"
            SelectPoint.ValPik = True

            Dim PckSiz As Double
            ' The square's half-width is the editor's pick size. Its corners are placed at Z 0, so
            ' the crossing test works in plan.
            PckSiz = SupExtEditor.PickSize(SupExtEditor.ActEdt) * 1

            Dim CrnMin As New Point3d(PntRes.Value.X - PckSiz, PntRes.Value.Y - PckSiz, 0)
            Dim CrnMax As New Point3d(PntRes.Value.X + PckSiz, PntRes.Value.Y + PckSiz, 0)

            Dim SelArea As New Extents3d(CrnMin, CrnMax)


            Dim PntCrs As List(Of SurveyPoint)
            PntCrs = GetCrossing(SelArea)

            If PntCrs.Count > 0 Then

                ' Starting at Double.MaxValue lets the first candidate always win. Later
                ' candidates replace it only when strictly closer, so a tie keeps the earlier
                ' point in sorted order.
                Dim CurDis As Double = Double.MaxValue

                For Each PntSvy As SurveyPoint In PntCrs

                    Dim TmpDis As Double
                    TmpDis = SupExtMath.Distance(PntRes.Value, PntSvy.Location, False)

                    If TmpDis < CurDis Then

                        SelectPoint.PntOid = PntSvy.ObjectId
                        SelectPoint.PntLoc = PntSvy.Location
                        SelectPoint.PntNam = PntSvy.Point
                        SelectPoint.ValPik = True

                        CurDis = TmpDis

                    End If

                Next

            End If

        End If

    End Function


    ''' <summary>
    ''' Builds a sorted SurveyPoint list through one of five modes: All, Drawing, Group, Numbers or
    ''' Select. The mode comes from SubOpt or, when SubOpt is empty, from a keyword prompt whose
    ''' default is Drawing. The Select Case is case-sensitive, so a SubOpt that is not one of the
    ''' exact keyword texts, or a cancelled prompt, returns an empty list.
    ''' </summary>
    Public Function SelectPoints(Optional ByVal SubOpt As String = "") As List(Of SurveyPoint)

        SelectPoints = New List(Of SurveyPoint)

        If SubOpt = "" Then

            Dim KeyOpt As New PromptKeywordOptions(vbCrLf & "DS> Select Points:")

            KeyOpt.Keywords.Add("All")
            KeyOpt.Keywords.Add("Drawing")
            KeyOpt.Keywords.Add("Group")
            KeyOpt.Keywords.Add("Numbers")
            KeyOpt.Keywords.Add("Select")
            KeyOpt.Keywords.Default = "Drawing"

            Dim KeyRes As PromptResult
            KeyRes = SupExtEditor.ActEdt.GetKeywords(KeyOpt)

            ' Enter on the keyword prompt returns the default Drawing. A cancel keeps SubOpt
            ' empty, which reaches Case Else.
            If KeyRes.Status = PromptStatus.OK Or KeyRes.Status = PromptStatus.Keyword Then

                SubOpt = KeyRes.StringResult

            End If

        End If

        Dim OrgPik As Integer
        ' PICKSTYLE 0 turns off group selection while points are picked. The previous value is
        ' restored after the transaction.
        OrgPik = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("PICKSTYLE")
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("PICKSTYLE", 0)

        Dim BasDb As Autodesk.AutoCAD.DatabaseServices.Database
        BasDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        ' This transaction is only read through and is disposed without Commit, which aborts it.
        ' Every object opened inside it is opened for read.
        Using BasTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = BasDb.TransactionManager.StartTransaction


            ' Group and Select return lists from GetGroup, which opens its objects under this
            ' transaction, the innermost one open.
            Select Case SubOpt
                Case Is = "All"
                    'Return All Points

                    For Each PntOid As ObjectId In Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.CogoPoints

                        Dim PntCur As CogoPoint
                        PntCur = BasTrn.GetObject(PntOid, OpenMode.ForRead)
                        SelectPoints.Add(Cogo2Survey(PntCur))

                    Next

                Case Is = "Drawing"

                    Dim TypVal As New List(Of TypedValue)
                    TypVal.Add(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"))

                    Dim SelFil As New SelectionFilter(TypVal.ToArray)

                    Dim PntSelRes As PromptSelectionResult
                    PntSelRes = SupExtEditor.ActEdt.GetSelection(SelFil)

                    If PntSelRes.Status = PromptStatus.OK Then

                        For Each PntOid As ObjectId In PntSelRes.Value.GetObjectIds

                            Dim PntCur As CogoPoint
                            PntCur = BasTrn.GetObject(PntOid, OpenMode.ForRead)
                            SelectPoints.Add(Cogo2Survey(PntCur))

                        Next

                    End If

                Case Is = "Group"

                    Dim NamOpt As New PromptStringOptions(vbCrLf & "DS> Group Name:")
                    NamOpt.AllowSpaces = True

                    Dim NamRes As PromptResult
                    NamRes = SupExtEditor.ActEdt.GetString(NamOpt)

                    If NamRes.Status = PromptStatus.OK Then

                        ' The typed name must appear in GroupNames, checked through
                        ' GenStrings.Contains, before GetGroup is called. An unknown name returns
                        ' an empty list without a message.
                        If GenStrings.Contains(GroupNames, NamRes.StringResult, True) Then

                            SelectPoints = GetGroup(NamRes.StringResult)

                        End If
                    End If

                Case Is = "Numbers"

                    Dim BegOpt As New PromptIntegerOptions(vbCrLf & "DS> Begin Number:")
                    BegOpt.AllowZero = False
                    BegOpt.AllowNegative = False

                    Dim BegRes As PromptIntegerResult
                    BegRes = SupExtEditor.ActEdt.GetInteger(BegOpt)

                    If BegRes.Status = PromptStatus.OK Then

                        Dim EndOpt As New PromptIntegerOptions(vbCrLf & "DS> Ending Number:")
                        EndOpt.AllowZero = False
                        EndOpt.AllowNegative = False

                        Dim EndRes As PromptIntegerResult
                        EndRes = SupExtEditor.ActEdt.GetInteger(EndOpt)

                        If EndRes.Status = PromptStatus.OK Then

                            ' Every point in the drawing is opened and its number tested with
                            ' GenInteger.Between against the two entered values. Zero and
                            ' negatives are refused by the prompts.
                            For Each PntOid As ObjectId In Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.CogoPoints

                                Dim PntCur As CogoPoint
                                PntCur = BasTrn.GetObject(PntOid, OpenMode.ForRead)

                                Dim CurNum As Integer
                                CurNum = PntCur.PointNumber

                                If GenInteger.Between(CurNum, BegRes.Value, EndRes.Value) Then
                                    SelectPoints.Add(Cogo2Survey(PntCur))
                                End If

                            Next

                        End If
                    End If

                Case Is = "Select"

                    Dim CurGrp As String = ""

                    Dim PntGrp As List(Of String)
                    PntGrp = GroupNames()

                    ' GroupNames always lists "_All Points", so a count of one means the drawing
                    ' has no other group. That group is then chosen without asking, and GetGroup
                    ' returns every point.
                    If PntGrp.Count = 1 Then

                        CurGrp = PntGrp.Item(0)
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Only one group found, selection automatic !", True)

                    Else

                        ' Duplicate names are skipped because a Dictionary key can appear only
                        ' once. "_All Points" is listed with an empty description, since
                        ' GroupDescGet returns "" for it.
                        Dim GrpLst As New Dictionary(Of String, String)

                        For Each GrpNam As String In GroupNames()
                            If Not GrpLst.ContainsKey(GrpNam) Then
                                GrpLst.Add(GrpNam, GroupDescGet(GrpNam))
                            End If
                        Next

                        ' A cancelled choice is expected to come back empty, which fails the
                        ' IsValid test below.
                        CurGrp = AppSupport.SelectItem("Select Group", GrpLst, False)

                    End If

                    If GenStrings.IsValid(CurGrp) Then

                        SelectPoints = GetGroup(CurGrp)

                    End If

                Case Else

            End Select

        End Using

        ' The restore runs after the Using block, so every mode that returns normally resets
        ' PICKSTYLE before the sort.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("PICKSTYLE", OrgPik)

        ' Results are sorted here even for the modes whose lists were already sorted by GetGroup.
        SelectPoints.Sort(AddressOf SvyPntComp)

    End Function


    Public Sub SetNext(ByVal SetVal As Integer)

        Dim CmdCrePnt As Autodesk.Civil.Settings.SettingsCmdCreatePoints
        CmdCrePnt = CivilApplication.ActiveDocument.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsCmdCreatePoints)()

        ' Sets the next point number in the create-points command settings. Points created
        ' afterwards that take the next available number start from SetVal.
        CmdCrePnt.PointIdentity.NextPointNumber.Value = SetVal

    End Sub


    ''' <summary>
    ''' Overwrites only the elevation of the point behind SvyPnt; the SurveyPoint itself is not
    ''' changed.
    ''' </summary>
    Public Sub SetElevation(ByRef SvyPnt As SurveyPoint, ByVal NewElv As Double)

        Dim CurOid As ObjectId
        CurOid = SvyPnt.ObjectId

        Dim CogPnt As CogoPoint
        CogPnt = CurOid.GetObject(OpenMode.ForWrite)

        CogPnt.Elevation = NewElv

    End Sub


    Public Sub SetRotation(ByVal SvyPnt As SurveyPoint, ByVal NewRot As Double)

        Dim CogPnt As CogoPoint
        CogPnt = SvyPnt.ObjectId.GetObject(OpenMode.ForWrite)

        ' Label location, label rotation and label are all reset before the new angle is applied.
        ' A dragged label therefore returns to its default position, and both label and marker end
        ' up at NewRot.
        CogPnt.ResetLabelLocation()
        CogPnt.ResetLabelRotation()
        CogPnt.ResetLabel()

        CogPnt.LabelRotation = NewRot
        CogPnt.MarkerRotation = NewRot

    End Sub


    Public Function SetScale(ByRef PntLst As List(Of SurveyPoint), ByVal NewScl As Double) As Boolean

        SetScale = False

        Return True

    End Function


    ''' <summary>
    ''' Overwrites the point's northing, easting, elevation and raw description from SvyPnt. Layer,
    ''' identity and user-defined properties are left as they are.
    ''' </summary>
    Public Sub Update(SvyPnt As SurveyPoint)

        Dim CurOid As ObjectId
        CurOid = SvyPnt.ObjectId

        Dim CogPnt As CogoPoint
        CogPnt = CurOid.GetObject(OpenMode.ForWrite)

        CogPnt.Northing = SvyPnt.Northing
        CogPnt.Easting = SvyPnt.Easting
        CogPnt.Elevation = SvyPnt.Elevation
        CogPnt.RawDescription = SvyPnt.RawDescription

    End Sub


    ''' <summary>
    ''' Applies Update to each point in order. The function returns True whenever the loop
    ''' completes; an exception from any point propagates and leaves the remaining points unwritten.
    ''' </summary>
    Public Function Update(ByRef PntLst As List(Of SurveyPoint)) As Boolean

        Update = True

        For Each CurPnt As SurveyPoint In PntLst
            Update(CurPnt)
        Next

    End Function


#Region "Format Tables"

    ''' <summary>
    ''' Loads a format table into UseDic and returns True once the file has been read. The first two
    ''' lines are skipped as header. Each later line is split on the broken bar ¦ into a key and
    ''' eight fields. A missing file returns False and leaves UseDic untouched, but an existing file
    ''' clears UseDic before any line is parsed.
    ''' </summary>
    Public Function AutoFormatRead(ByRef UseDic As Dictionary(Of String, PointFormat), ByVal FilNam As String) As Boolean

        AutoFormatRead = False

        If IO.File.Exists(FilNam) Then

            UseDic.Clear()

            Using MapRdr As New IO.StreamReader(FilNam, System.Text.Encoding.Default)

                ' AutoFormatWrite writes its title line first and "1.0" second; both are read here
                ' only to be skipped.
                Dim CurVer As String = MapRdr.ReadLine
                Dim CurTag As String = MapRdr.ReadLine

                While Not (MapRdr.Peek < 0)

                    Dim RdLne As String = MapRdr.ReadLine
                    ' A line with fewer than nine fields throws on the missing index, and the file
                    ' is closed by Using.
                    Dim SpnLst As New List(Of String)(RdLne.Split("¦"))

                    ' Duplicate keys keep the first row. Later rows with the same key are ignored.
                    If Not UseDic.ContainsKey(SpnLst(0)) Then

                        Dim NewPnt As New PointFormat

                        NewPnt.VisSta = SpnLst(1)
                        NewPnt.InsLay = SpnLst(2)
                        NewPnt.InsCol = SpnLst(3)
                        NewPnt.PntLay = SpnLst(4)
                        NewPnt.ElvLay = SpnLst(5)
                        NewPnt.DesLay = SpnLst(6)
                        ' SclFac and RotAng are converted from text using the current culture, the
                        ' same culture ToString used when writing.
                        NewPnt.SclFac = SpnLst(7)
                        NewPnt.RotAng = SpnLst(8)

                        UseDic.Add(SpnLst(0), NewPnt)

                    End If

                End While

                MapRdr.Close()

                AutoFormatRead = True

            End Using

        End If

    End Function


    Public Function AutoFormatWrite(ByVal UseDic As Dictionary(Of String, PointFormat), ByVal FilNam As String) As Boolean

        AutoFormatWrite = False

        ' Overwrites the file, because append is False, using the same header and ¦ layout that
        ' AutoFormatRead expects, with SclFac before RotAng.
        Using MapWrt As New IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)

            MapWrt.WriteLine("Auto Format Table")
            MapWrt.WriteLine("1.0")

            For Each UseItm As KeyValuePair(Of String, PointFormat) In UseDic

                MapWrt.Write(UseItm.Key)
                MapWrt.Write("¦")
                MapWrt.Write(UseItm.Value.VisSta)
                MapWrt.Write("¦")
                MapWrt.Write(UseItm.Value.InsLay)
                MapWrt.Write("¦")
                MapWrt.Write(UseItm.Value.InsCol)
                MapWrt.Write("¦")
                MapWrt.Write(UseItm.Value.PntLay)
                MapWrt.Write("¦")
                MapWrt.Write(UseItm.Value.ElvLay)
                MapWrt.Write("¦")
                MapWrt.Write(UseItm.Value.DesLay)
                MapWrt.Write("¦")
                ' Numbers are written with the current culture, so a file written with comma
                ' decimals reads back correctly only under a culture that uses the same separator.
                MapWrt.Write(UseItm.Value.SclFac.ToString)
                MapWrt.Write("¦")
                MapWrt.Write(UseItm.Value.RotAng.ToString)
                MapWrt.WriteLine()

            Next

            MapWrt.Close()

            AutoFormatWrite = True

        End Using

    End Function

#End Region

#Region "Full Description"

    ''' <summary>
    ''' Expands a raw description by applying every DesDic pair in the dictionary's enumeration
    ''' order. Each replacement sees the output of the ones before it: with "TR" to "TREE" followed
    ''' by "TREE" to "OAK TREE", the raw text "TR 12" becomes "TREE 12" and then "OAK TREE 12".
    ''' </summary>
    Public Function FullDescParse(ByVal RawDes As String) As String

        FullDescParse = RawDes

        ' An empty table returns the raw description unchanged.
        If DesDic.Count > 0 Then

            Dim NewDes As String = RawDes

            ' Literal replacement is case-sensitive. The regular-expression branch ignores case,
            ' and its keys are patterns, so characters such as "." or "(" have their regex meaning
            ' there.
            If Not Points.DesReg Then

                For Each KeyVal As KeyValuePair(Of String, String) In DesDic
                    NewDes = NewDes.Replace(KeyVal.Key, KeyVal.Value)
                Next

            Else

                For Each KeyVal As KeyValuePair(Of String, String) In DesDic
                    NewDes = Regex.Replace(NewDes, KeyVal.Key, KeyVal.Value, RegexOptions.IgnoreCase)
                Next

            End If

            FullDescParse = NewDes

        End If

    End Function


    ''' <summary>
    ''' Loads description replacements into UseDic. Two header lines are skipped, then each line
    ''' splits on the first "|" into key and value. A missing file returns False with UseDic
    ''' unchanged, and an existing file clears UseDic before reading.
    ''' </summary>
    Public Function FullDescRead(ByRef UseDic As Dictionary(Of String, String), ByVal FilNam As String) As Boolean

        FullDescRead = False

        If IO.File.Exists(FilNam) Then

            UseDic.Clear()

            Using MapRdr As New IO.StreamReader(FilNam, System.Text.Encoding.Default)

                Dim CurNam As String = MapRdr.ReadLine
                Dim CurDsh As String = MapRdr.ReadLine

                While Not (MapRdr.Peek < 0)

                    Dim RdLne As String = MapRdr.ReadLine
                    ' Text after a second pipe is dropped, and a line without any pipe throws on
                    ' the missing second field.
                    Dim SpnLst As New List(Of String)(RdLne.Split("|"))

                    ' Duplicate keys keep the first occurrence in the file.
                    If Not UseDic.ContainsKey(SpnLst(0)) Then
                        UseDic.Add(SpnLst(0), SpnLst(1))
                    End If

                End While

                MapRdr.Close()

                FullDescRead = True

            End Using

        End If

    End Function

    ''' <summary>
    ''' Overwrites the file with the two header lines FullDescRead skips and one key|value line per
    ''' entry. A key or value containing "|" will not read back as written.
    ''' </summary>
    Public Function FullDescWrite(ByVal UseDic As Dictionary(Of String, String), ByVal FilNam As String) As Boolean

        FullDescWrite = False

        Using MapWrt As New IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)

            MapWrt.WriteLine("Description Replacement Table")
            MapWrt.WriteLine("-----------------------------")

            For Each UseItm As KeyValuePair(Of String, String) In UseDic
                MapWrt.WriteLine(UseItm.Key & "|" & UseItm.Value)
            Next

            MapWrt.Close()

            FullDescWrite = True

        End Using

    End Function

#End Region

#Region "Point Groups"

    ''' <summary>
    ''' Creates a group only when GroupObjectId, which ignores case, finds none of that name.
    ''' Returns True only when a group was created.
    ''' </summary>
    Public Function GroupAdd(ByVal GrpNam As String) As Boolean

        GroupAdd = False

        ' This guard compares the exact string "_All Points", while Add and GetGroup compare in
        ' upper case.
        If Not GrpNam = "_All Points" Then
            If GroupObjectId(GrpNam).IsNull Then
                CivilApplication.ActiveDocument.PointGroups.Add(GrpNam)
                GroupAdd = True
            End If
        End If

    End Function


    ''' <summary>
    ''' Copies the source group's query onto NewNam, creating that group if it does not exist. An
    ''' existing target has its query replaced. A missing source returns False and changes nothing.
    ''' </summary>
    Public Function GroupCopy(ByVal SrcNam As String, ByVal NewNam As String) As Boolean

        GroupCopy = False

        Dim SrcOid, NewOid As ObjectId

        SrcOid = GroupObjectId(SrcNam)
        NewOid = GroupObjectId(NewNam)

        If SrcOid.IsValid Then
            ' The target is created only when no group matches the name in any case.
            If NewOid.IsNull Then
                NewOid = CivilApplication.ActiveDocument.PointGroups.Add(NewNam)
            End If

            Dim SrcGrp, NewGrp As PointGroup

            SrcGrp = SrcOid.GetObject(OpenMode.ForRead)
            NewGrp = NewOid.GetObject(OpenMode.ForWrite)

            ' Membership is copied as query rules, not as a fixed list, so both groups are
            ' evaluated from the same include and exclude settings.
            NewGrp.SetQuery(SrcGrp.GetQuery)
            GroupCopy = True
        End If

    End Function


    ''' <summary>
    ''' Removes a named group other than "_All Points". Returns True only when a group of that name,
    ''' in any case, was found and removed.
    ''' </summary>
    Public Function GroupDelete(ByVal GrpNam As String) As Boolean

        GroupDelete = False

        If Not GrpNam = "_All Points" Then
            If GroupObjectId(GrpNam).IsValid Then
                CivilApplication.ActiveDocument.PointGroups.Remove(GrpNam)
                GroupDelete = True
            End If
        End If

    End Function


    ''' <summary>
    ''' Returns the group's description, or "" for "_All Points" or a name that matches no group.
    ''' </summary>
    Public Function GroupDescGet(ByVal GrpNam As String) As String

        GroupDescGet = ""

        If Not GrpNam = "_All Points" Then

            Dim PGOid As ObjectId
            PGOid = GroupObjectId(GrpNam)

            If PGOid.IsValid Then

                Dim PntGrp As PointGroup
                PntGrp = PGOid.GetObject(OpenMode.ForRead)

                GroupDescGet = PntGrp.Description

            End If

        End If

    End Function


    ''' <summary>
    ''' Sets the description of a named group. "_All Points" and unknown names are ignored silently.
    ''' </summary>
    Public Sub GroupDescSet(ByVal GrpNam As String, ByVal NewDes As String)

        If Not GrpNam = "_All Points" Then

            Dim PGOid As ObjectId
            PGOid = GroupObjectId(GrpNam)

            If PGOid.IsValid Then

                Dim PntGrp As PointGroup
                PntGrp = PGOid.GetObject(OpenMode.ForWrite)

                PntGrp.Description = NewDes

            End If

        End If

    End Sub


    ''' <summary>
    ''' Prompts for COGO points and puts their identities into the temporary group's include list
    ''' for the current identity mode, creating the group on first use. The exclude lists and the
    ''' other mode's include list are not changed. Returns True only when at least one point was
    ''' selected and written.
    ''' </summary>
    Public Function GroupMakeTemp() As Boolean

        GroupMakeTemp = False

        Dim TypVal As New List(Of TypedValue)
        TypVal.Add(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"))

        Dim SelFil As New SelectionFilter(TypVal.ToArray)

        Dim SelRes As PromptSelectionResult
        SelRes = SupExtEditor.ActEdt.GetSelection(SelFil)

        If SelRes.Status = PromptStatus.OK Then

            ' Identities follow MapDefault.PntUseNam so they match the include field chosen below.
            Dim GotIds As New List(Of String)
            Dim UseNam As Boolean = MapDefault.PntUseNam

            For Each PntOid As ObjectId In SelRes.Value.GetObjectIds
                Dim CogPnt As CogoPoint
                CogPnt = PntOid.GetObject(OpenMode.ForRead)
                If UseNam Then
                    GotIds.Add(CogPnt.PointName)
                Else
                    GotIds.Add(CogPnt.PointNumber.ToString)
                End If
            Next

            If GotIds.Count > 0 Then

                Dim TmpOid As ObjectId
                TmpOid = GroupObjectId(Points.PntGrpTmp)
                If TmpOid.IsNull Then
                    TmpOid = CivilApplication.ActiveDocument.PointGroups.Add(Points.PntGrpTmp)
                End If

                Dim TmpGrp As PointGroup
                TmpGrp = TmpOid.GetObject(OpenMode.ForWrite)

                Dim SqTmpGrp As StandardPointGroupQuery
                ' The cast assumes the group's query is a StandardPointGroupQuery.
                SqTmpGrp = TmpGrp.GetQuery

                ' The whole include list is replaced, not merged, so earlier temporary members
                ' drop out.
                If UseNam Then
                    SqTmpGrp.IncludeNames = RangeString(GotIds)
                Else
                    SqTmpGrp.IncludeNumbers = RangeString(GotIds)
                End If

                TmpGrp.SetQuery(SqTmpGrp)

                GroupMakeTemp = True

            End If

        End If

    End Function


    ''' <summary>
    ''' Returns group names sorted with the default string comparison. "_All Points" is always added
    ''' first, so it is present even in a drawing that reports no groups. Names already listed, as
    ''' judged by GenStrings.Contains, are skipped.
    ''' </summary>
    Public Function GroupNames() As List(Of String)

        GroupNames = New List(Of String)

        GroupNames.Add("_All Points")

        For Each PGOid As ObjectId In CivilApplication.ActiveDocument.PointGroups

            Dim PntGrp As PointGroup
            PntGrp = PGOid.GetObject(OpenMode.ForRead)

            If Not GenStrings.Contains(GroupNames, PntGrp.Name, True) Then
                GroupNames.Add(PntGrp.Name)
            End If

        Next

        GroupNames.Sort()

    End Function


    ''' <summary>
    ''' Returns the ObjectIds of a group's points by looking up each point number the group reports.
    ''' An unknown group gives an empty list.
    ''' </summary>
    Public Function GroupObjectIds(ByVal GrpNam As String) As List(Of ObjectId)

        GroupObjectIds = New List(Of ObjectId)

        Dim PGOid As ObjectId
        PGOid = GroupObjectId(GrpNam)

        If PGOid.IsValid Then

            Dim PntGrp As PointGroup
            PntGrp = PGOid.GetObject(OpenMode.ForRead)

            Dim PntNumLst As New List(Of UInteger)(PntGrp.GetPointNumbers)
            Dim CogPntCol As CogoPointCollection
            CogPntCol = CivilApplication.ActiveDocument.CogoPoints

            For Each PntNum As UInteger In PntNumLst

                Dim PntOid As ObjectId
                PntOid = CogPntCol.GetPointByPointNumber(PntNum)

                GroupObjectIds.Add(PntOid)

            Next

        End If

    End Function


    ''' <summary>
    ''' Merges identities into a group's include list for the current mode. An empty include list is
    ''' replaced by RangeString(PntLst). Otherwise the existing range is expanded with RangeList,
    ''' merged with PntLst and compressed again. For example, an include of "1-3" plus 4 and 5
    ''' should come back as "1-5" once merged and sorted.
    ''' </summary>
    Public Sub GroupPointsAdd(ByVal GrpNam As String, ByVal PntLst As List(Of String))

        If Not GrpNam = "_All Points" Then

            If PntLst.Count > 0 Then

                Dim UseNam As Boolean = MapDefault.PntUseNam

                Dim PGOid As ObjectId
                PGOid = GroupObjectId(GrpNam)

                If PGOid.IsValid Then

                    Dim PntGrp As PointGroup
                    PntGrp = PGOid.GetObject(OpenMode.ForWrite)

                    Dim SqTmp As StandardPointGroupQuery
                    SqTmp = PntGrp.GetQuery

                    Dim CurRng As String
                    ' IIf returns the field for the current identity mode as an Object, which VB
                    ' converts to String on assignment.
                    CurRng = IIf(UseNam, SqTmp.IncludeNames, SqTmp.IncludeNumbers)

                    If CurRng.Length = 0 Then

                        CurRng = RangeString(PntLst)

                    Else

                        ' Expanding before merging lets new numbers join existing runs instead of
                        ' being appended as separate entries.
                        Dim CurLst As List(Of String) = RangeList(CurRng)
                        GenStrings.Merge(CurLst, PntLst, False)
                        CurRng = RangeString(CurLst)

                    End If

                    If UseNam Then
                        SqTmp.IncludeNames = CurRng
                    Else
                        SqTmp.IncludeNumbers = CurRng
                    End If

                    PntGrp.SetQuery(SqTmp)

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Adds identities to a group's exclude list for the current mode. The include list is left as
    ''' it is, so the group's query decides how the two lists combine.
    ''' </summary>
    Public Sub GroupPointsDelete(ByVal GrpNam As String, ByVal PntLst As List(Of String))

        If Not GrpNam = "_All Points" Then

            If PntLst.Count > 0 Then

                Dim PGOid As ObjectId
                PGOid = GroupObjectId(GrpNam)

                If PGOid.IsValid Then

                    Dim UseNam As Boolean = MapDefault.PntUseNam

                    Dim PntGrp As PointGroup
                    PntGrp = PGOid.GetObject(OpenMode.ForWrite)

                    Dim SqTmp As StandardPointGroupQuery
                    SqTmp = PntGrp.GetQuery

                    Dim CurRng As String
                    ' The existing exclude range is expanded to single entries so the new
                    ' identities can be added and the whole list compressed again.
                    CurRng = IIf(UseNam, SqTmp.ExcludeNames, SqTmp.ExcludeNumbers)

                    Dim CurLst As List(Of String) = RangeList(CurRng)

                    ' Entries are appended without a duplicate check.
                    For Each PntNum As String In PntLst
                        CurLst.Add(PntNum)
                    Next

                    If CurLst.Count > 0 Then
                        CurRng = RangeString(CurLst)
                    Else
                        CurRng = ""
                    End If

                    If UseNam Then
                        SqTmp.ExcludeNames = CurRng
                    Else
                        SqTmp.ExcludeNumbers = CurRng
                    End If

                    PntGrp.SetQuery(SqTmp)

                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Replaces a group's include list for the current mode with PntLst and clears the exclude list
    ''' for that mode, so membership becomes exactly the listed identities. The other mode's fields
    ''' are left unchanged.
    ''' </summary>
    Public Sub GroupPointsSet(ByVal GrpNam As String, ByVal PntLst As List(Of String))

        If Not GrpNam = "_All Points" Then

            Dim PGOid As ObjectId
            PGOid = GroupObjectId(GrpNam)

            If PGOid.IsValid Then

                Dim PntGrp As PointGroup
                PntGrp = PGOid.GetObject(OpenMode.ForWrite)

                Dim SqTmp As StandardPointGroupQuery
                SqTmp = PntGrp.GetQuery

                Dim CurRng As String
                CurRng = RangeString(PntLst)

                If MapDefault.PntUseNam Then
                    SqTmp.ExcludeNames = ""
                    SqTmp.IncludeNames = CurRng
                Else
                    SqTmp.ExcludeNumbers = ""
                    SqTmp.IncludeNumbers = CurRng
                End If

                PntGrp.SetQuery(SqTmp)

            End If

        End If

    End Sub


    ''' <summary>
    ''' Returns the range text of a group's actual members in the current identity mode, built from
    ''' the points it holds rather than from its query strings. An unknown group returns "".
    ''' </summary>
    Public Function GroupRange(ByVal GrpNam As String) As String

        GroupRange = ""

        Dim PGOid As ObjectId
        PGOid = GroupObjectId(GrpNam)

        If PGOid.IsValid Then

            Dim PntNamLst As New List(Of String)
            Dim PntNumLst As New List(Of String)

            Dim CogPntCol As CogoPointCollection
            CogPntCol = CivilApplication.ActiveDocument.CogoPoints

            Dim PntGrp As PointGroup
            PntGrp = PGOid.GetObject(OpenMode.ForRead)

            Dim GrpNumLst As UInteger() = PntGrp.GetPointNumbers

            For Each PntNum As UInteger In GrpNumLst

                Dim PntOid As ObjectId
                PntOid = CogPntCol.GetPointByPointNumber(PntNum)

                Dim CurPnt As CogoPoint
                CurPnt = PntOid.GetObject(OpenMode.ForRead)

                ' Points without a name are left out of the name range, and points numbered 0 are
                ' left out of the number range.
                If CurPnt.PointName.Length > 0 Then
                    PntNamLst.Add(CurPnt.PointName)
                End If

                If CurPnt.PointNumber > 0 Then
                    PntNumLst.Add(CurPnt.PointNumber.ToString)
                End If

            Next

            If MapDefault.PntUseNam Then
                GroupRange = RangeString(PntNamLst)
            Else
                GroupRange = RangeString(PntNumLst)
            End If

        End If

    End Function

    ''' <summary>
    ''' Renames a group only when OldNam exists and no group matches NewNam in any case. A change of
    ''' case alone, such as "Trees" to "TREES", finds the same group as the target and returns
    ''' False.
    ''' </summary>
    Public Function GroupRename(ByVal OldNam As String, ByVal NewNam As String) As Boolean

        GroupRename = False

        Dim OldOid As ObjectId
        OldOid = GroupObjectId(OldNam)

        Dim NewOid As ObjectId
        NewOid = GroupObjectId(NewNam)

        If OldOid.IsValid Then
            If NewOid.IsNull Then
                Dim CurGrp As PointGroup
                CurGrp = OldOid.GetObject(OpenMode.ForWrite)
                CurGrp.Name = NewNam
                GroupRename = True
            End If
        End If

    End Function

#End Region

#Region "Conversion"
    ''' <summary>
    ''' Compresses point names into range text. Numeric names are sorted and consecutive runs joined
    ''' with "-", and non-numeric names follow, sorted and comma separated. For example, names 4, 1,
    ''' 2, 3, B, A give "1-4,A,B". A Nothing list returns "".
    ''' </summary>
    Public Function RangeString(ByVal PntLst As List(Of CogoPoint)) As String

        RangeString = ""

        If Not PntLst Is Nothing Then

            Dim PntNumLst As New List(Of Integer)
            Dim PntNamLst As New List(Of String)

            For Each TmpPnt As CogoPoint In PntLst
                ' Numeric names go through CUInt, so a name such as "-5" that IsNumeric accepts
                ' throws an overflow here.
                If IsNumeric(TmpPnt.PointName) Then
                    PntNumLst.Add(CUInt(TmpPnt.PointName))
                Else
                    PntNamLst.Add(TmpPnt.PointName)
                End If
            Next


            ' Sorting first is what makes neighbouring values consecutive for the run test below.
            PntNumLst.Sort()

            Dim BgnVal As String = ""
            Dim ChkVal As String = ""
            Dim InRng As Boolean = False

            For Ptr As Integer = 0 To PntNumLst.Count - 1

                BgnVal = PntNumLst(Ptr)

                If GenStrings.IsValid(ChkVal) Then

                    ' A value one above the previous one extends the current run. The run's end is
                    ' written only when the run breaks or the loop ends.
                    If CInt(BgnVal) = CInt(ChkVal) + 1 Then

                        InRng = True

                    Else
                        ' Closing a run writes "-" and the previous value before the new value
                        ' starts. For example, after 1, 2, 3 the value 7 adds "-3,7".
                        If InRng = True Then
                            RangeString = RangeString & "-" & ChkVal
                        End If
                        RangeString = RangeString & "," & BgnVal
                        InRng = False
                    End If
                End If

                ChkVal = BgnVal

                If RangeString = "" Then
                    RangeString = BgnVal
                End If

            Next

            ' A run still open after the last value gets its end here.
            If InRng = True Then RangeString = RangeString & "-" & ChkVal

            ' Names are appended after all numbers, with a leading comma only when text already
            ' exists.
            If PntNamLst.Count > 0 Then
                PntNamLst.Sort()
                For Each PntNam As String In PntNamLst
                    RangeString &= IIf(RangeString.Length > 0, ",", "") & PntNam
                Next
            End If

        End If

    End Function

    ''' <summary>
    ''' Compresses a list of identity strings into range text. The caller's list is sorted in place
    ''' by SortNumericAlpha first. Runs form only between two numeric entries, and a non-numeric
    ''' entry closes any open run. Given the order 7, 8, 10, A, the result is "7-8,10,A". An empty
    ''' list returns "".
    ''' </summary>
    Public Function RangeString(ByVal PntLst As List(Of String)) As String

        RangeString = ""

        Dim ChkVal As String = ""
        Dim BgnVal As String = ""
        Dim InRng As Boolean = False

        ' The sort changes the list the caller passed in, not a copy.
        GenStrings.SortNumericAlpha(PntLst)

        For Each BgnVal In PntLst

            If GenStrings.IsValid(ChkVal) Then
                ' Pairs with a non-numeric side never form a run, so "7" followed by "7A" gives
                ' "7,7A".
                If IsNumeric(ChkVal) AndAlso IsNumeric(BgnVal) Then
                    If GenStrings.ToInteger(BgnVal) = GenStrings.ToInteger(ChkVal) + 1 Then
                        InRng = True
                    Else
                        If InRng = True Then
                            RangeString = RangeString & "-" & ChkVal
                        End If
                        RangeString = RangeString & "," & BgnVal
                        InRng = False
                    End If
                Else
                    ' A non-numeric entry closes any open run before it is appended with a comma.
                    If InRng = True Then RangeString = RangeString & "-" & ChkVal
                    RangeString = RangeString & "," & BgnVal
                    InRng = False
                End If
            End If

            ChkVal = BgnVal

            If RangeString = "" Then
                RangeString = BgnVal
            End If

        Next

        ' An open run at the end of the list is closed with its last value.
        If InRng = True Then RangeString = RangeString & "-" & ChkVal

    End Function

    ''' <summary>
    ''' Compresses integers into range text after sorting the caller's list in place. For example,
    ''' 5, 3, 4, 9 sorts to 3, 4, 5, 9 and gives "3-5,9".
    ''' </summary>
    Public Function RangeString(ByVal PntLst As List(Of Integer)) As String

        RangeString = ""

        Dim BgnVal As Integer
        ' -1 marks "no previous value yet", so the first element only starts the text.
        Dim ChkVal As Integer = -1

        Dim InRng As Boolean = False

        ' The sort is in place, so the caller's list is reordered.
        PntLst.Sort()

        For Each BgnVal In PntLst
            If ChkVal > -1 Then
                If BgnVal = ChkVal + 1 Then
                    InRng = True
                Else
                    If InRng = True Then
                        RangeString = RangeString & "-" & ChkVal
                    End If
                    RangeString = RangeString & "," & BgnVal
                    InRng = False
                End If
            End If
            ChkVal = BgnVal
            If RangeString = "" Then
                RangeString = BgnVal
            End If
        Next

        ' An open run at the end is closed with its last value.
        If InRng = True Then RangeString = RangeString & "-" & ChkVal

    End Function

    ''' <summary>
    ''' Expands range text into single identities, the inverse of RangeString. For example,
    ''' "1-3,A,5" yields 1, 2, 3, A and 5, then sorted by SortNumericAlpha. Empty text gives an
    ''' empty list, and an entry that appears more than once is kept once.
    ''' </summary>
    Public Function RangeList(RngStr As String) As List(Of String)

        RangeList = New List(Of String)

        If GenStrings.IsValid(RngStr) Then

            Dim PntLst As New List(Of String)

            Dim SrcArr As String()
            ' Parts are split on commas and then on hyphens, so a name containing "-" whose sides
            ' are not both numeric stays whole.
            SrcArr = Split(RngStr, ",")
            Dim SrcLim As Integer = UBound(SrcArr)

            For SrcCnt = 0 To SrcLim

                Dim SubArr As String()
                SubArr = Split(SrcArr(SrcCnt), "-")
                ' A part whose text on both sides of the hyphen is numeric is read as a numeric
                ' range. Any other part is kept as a single entry.
                If SubArr.Length > 1 AndAlso IsNumeric(SubArr(0)) AndAlso IsNumeric(SubArr(1)) Then

                    Dim SubBeg As Integer = SubArr(0)
                    Dim SubEnd As Integer = SubArr(1)

                    ' A range with a zero or negative bound adds nothing.
                    If SubBeg > 0 And SubEnd > 0 Then
                        ' The loop counts upward, so a reversed range such as "5-3" adds nothing.
                        For SubCnt = SubBeg To SubEnd
                            Dim AddVal As String = SubCnt.ToString
                            If Not PntLst.Contains(AddVal) Then
                                PntLst.Add(AddVal)
                            End If
                        Next
                    End If

                Else

                    ' Single entries are kept exactly as written, including any surrounding
                    ' spaces.
                    If Not PntLst.Contains(SrcArr(SrcCnt)) Then
                        PntLst.Add(SrcArr(SrcCnt))
                    End If

                End If

            Next

            RangeList.AddRange(PntLst.ToArray)

        End If

        ' Sorting runs on the final list, so the result order does not depend on the order of the
        ' parts.
        GenStrings.SortNumericAlpha(RangeList)

    End Function

#End Region

    ''' <summary>
    ''' Converts a CogoPoint to a SurveyPoint with identity, coordinates, descriptions, ObjectId,
    ''' layer and user-defined property values, and marks it valid. Every list-building method in
    ''' this module goes through it.
    ''' </summary>
    Public Function Cogo2Survey(ByVal CogPnt As CogoPoint) As SurveyPoint

        Cogo2Survey = New SurveyPoint

        ' The identity mode decides whether Point holds the name or the decimal number, and
        ' matching, grouping and sorting elsewhere follow the same mode.
        If MapDefault.PntUseNam Then
            Cogo2Survey.Point = CogPnt.PointName.ToString
        Else
            Cogo2Survey.Point = CogPnt.PointNumber.ToString
        End If

        Cogo2Survey.Northing = CogPnt.Northing
        Cogo2Survey.Easting = CogPnt.Easting

        ' A NaN elevation, or one of -32000 or below, is not copied and the SurveyPoint keeps its
        ' own default elevation. For example, -32000 is skipped while -31999.5 is copied.
        If Not Double.IsNaN(CogPnt.Elevation) Then

            If CogPnt.Elevation > -32000 Then
                Cogo2Survey.Elevation = CogPnt.Elevation
            End If
        End If

        Cogo2Survey.RawDescription = CogPnt.RawDescription
        Cogo2Survey.FullDescription = CogPnt.FullDescription

        Cogo2Survey.ObjectId = CogPnt.ObjectId
        Cogo2Survey.Layer = CogPnt.Layer

        Cogo2Survey.IsValid = True
        ' One entry per point property defined in the document, so every converted point carries
        ' the full key set even when values are empty.
        Cogo2Survey.Extended = Points.Extended(CogPnt)

    End Function

    ''' <summary>
    ''' Finds a group by name, ignoring case, by opening each group in turn. Returns ObjectId.Null
    ''' when none matches, which is what the IsNull and IsValid tests in the group methods rely on.
    ''' </summary>
    Private Function GroupObjectId(ByVal GrpNam As String) As ObjectId

        GroupObjectId = ObjectId.Null

        For Each PGOid As ObjectId In CivilApplication.ActiveDocument.PointGroups

            Dim PntGrp As PointGroup
            PntGrp = PGOid.GetObject(OpenMode.ForRead)

            ' The first match wins, so two groups whose names differ only in case cannot both be
            ' reached through this lookup.
            If PntGrp.Name.ToUpper = GrpNam.ToUpper Then
                GroupObjectId = PGOid
                Exit For
            End If

        Next

    End Function

    ''' <summary>
    ''' Reads every point property defined in the document for one point. Each value is returned as
    ''' text under the key "Classification|Name". A property whose value cannot be read yields "",
    ''' and a NaN double yields "0". The kind of property is found by the end of its runtime type
    ''' name.
    ''' </summary>
    Public Function Extended(ByVal CogPnt As CogoPoint) As Dictionary(Of String, String)

        Extended = New Dictionary(Of String, String)

        'Do we have anything to evaluate
        If CivilApplication.ActiveDocument.PointUDPs.Count > 0 Then

            'Cycle through current user defined points
            For Each CurPrp As UDP In CivilApplication.ActiveDocument.PointUDPs

                'Always check
                If Not CurPrp Is Nothing Then

                    ' Stays "" when the type is not one of the five handled kinds or when reading
                    ' throws, because every Catch is empty.
                    Dim PrpCls As String = ""

                    Dim PrpTyp As String
                    PrpTyp = CurPrp.GetType.ToString

                    ' Select Case True runs the first Case whose test is True, testing the
                    ' type-name suffix.
                    Select Case True

                        Case PrpTyp.EndsWith("UDPBoolean")

                            Try
                                Dim UdpBln As UDPBoolean = CurPrp
                                PrpCls = CogPnt.GetUDPValue(UdpBln).ToString
                            Catch ex As Exception
                            End Try

                        Case PrpTyp.EndsWith("UDPDouble")

                            Try
                                Dim UdpDbl As UDPDouble = CurPrp
                                Dim DblVal As Double = CogPnt.GetUDPValue(UdpDbl)
                                ' NaN is reported as 0, so an unset double and a real zero look
                                ' the same in the result.
                                DblVal = IIf(Double.IsNaN(DblVal), 0, DblVal)
                                PrpCls = DblVal.ToString
                            Catch ex As Exception
                            End Try

                        Case PrpTyp.EndsWith("UDPEnumeration")

                            Try
                                Dim UdpEnm As UDPEnumeration = CurPrp
                                Dim EnmVal = CogPnt.GetUDPValue(UdpEnm)
                                PrpCls = EnmVal.ToString
                            Catch ex As Exception
                            End Try

                        Case PrpTyp.EndsWith("UDPInteger")

                            Try
                                Dim UdpInt As UDPInteger = CurPrp
                                PrpCls = CogPnt.GetUDPValue(UdpInt).ToString
                            Catch ex As Exception
                            End Try

                        Case PrpTyp.EndsWith("UDPString")

                            Try
                                Dim UdpStr As UDPString = CurPrp
                                PrpCls = CogPnt.GetUDPValue(UdpStr)
                            Catch ex As Exception
                            End Try

                    End Select

                    ' Two properties that share classification and name produce the same key; the
                    ' branch below combines them.
                    Dim PrpKey = CurPrp.ClassificationName & "|" & CurPrp.Name

                    ' A repeated key adds its value after " & ": "A" then "B" gives "A & B". An
                    ' empty later value leaves the entry unchanged, and a blank earlier value is
                    ' replaced.
                    If Not Extended.ContainsKey(PrpKey) Then
                        'Add key with value
                        Extended.Add(PrpKey, PrpCls)
                    Else
                        'Key present, append
                        If GenStrings.IsValid(PrpCls) Then
                            Dim PrpVal As String = Extended.Item(PrpKey)
                            If GenStrings.IsValid(PrpVal.Trim) Then
                                PrpVal &= " & " & PrpCls
                            Else
                                PrpVal = PrpCls
                            End If
                            Extended.Item(PrpKey) = PrpVal
                        End If
                    End If

                End If

            Next

        End If

    End Function

    ''' <summary>
    ''' Maps each point identity to its index in PntLst, in a SortedDictionary so keys enumerate in
    ''' order. Duplicate identities keep the first index.
    ''' </summary>
    Public Function NameIndex(PntLst As List(Of SurveyPoint)) As SortedDictionary(Of String, Integer)

        NameIndex = New SortedDictionary(Of String, Integer)

        For Ptr As Integer = 0 To PntLst.Count - 1

            Dim CurSrv As SurveyPoint
            CurSrv = PntLst(Ptr)

            Dim PntFrm As String = ""

            If IsNumeric(CurSrv.Point) Then
                ' Numeric identities are padded to ten digits so text ordering matches numeric
                ' ordering: "12" becomes "0000000012", which sorts before "0000000100".
                PntFrm = Format(Val(CurSrv.Point), "0000000000")
            Else
                PntFrm = CurSrv.Point
            End If

            If Not NameIndex.ContainsKey(PntFrm) Then
                NameIndex.Add(PntFrm, Ptr)
            End If

        Next

    End Function

    ''' <summary>
    ''' Comparison for List.Sort. When both identities are numeric they are compared as integers, so
    ''' "9" sorts before "10". Otherwise they are compared as strings.
    ''' </summary>
    Public Function SvyPntComp(PntOne As SurveyPoint, PntTwo As SurveyPoint) As Integer

        If IsNumeric(PntOne.Point) AndAlso IsNumeric(PntTwo.Point) Then
            If GenStrings.ToInteger(PntOne.Point) < GenStrings.ToInteger(PntTwo.Point) Then
                Return -1
            Else
                Return 1
            End If
        Else
            ' String comparison applies when either side is non-numeric, so "10" against "A"
            ' compares as text.
            If PntOne.Point < PntTwo.Point Then
                Return -1
            Else
                Return 1
            End If
        End If

    End Function

End Module
