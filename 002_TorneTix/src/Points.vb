' Converts between Civil 3D COGO points in the active drawing and the SurveyPoint records the rest
' of the program works with, and manages point groups, point numbering and two text lookup tables.
' Every point-gathering path (whole drawing, crossing window, group, number range or pick) ends by
' converting each CogoPoint with Cogo2Survey and sorting the list with SvyPntComp. Add, Update and
' Relocate write SurveyPoint values back, and Add also creates any missing user-defined properties
' and group memberships. Group membership is edited by rewriting a group's standard query include
' and exclude strings, which the RangeString overloads build and RangeList reads back.
' MapDefault.PntUseNam is read at call time and decides throughout whether a point is identified
' by its name or its number. Most routines open objects with ObjectId.GetObject and so need a
' transaction already open on the active drawing; SelectPoints starts its own.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.ApplicationServices.CivilApplication
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AutoCAD
Imports DotNetSupp
Imports System.IO
Imports System.Text
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Module Points
    ''' <summary>
    ''' Name of the point group that GroupMakeTemp creates on first use and then reuses, overwriting
    ''' its include list on each call.
    ''' </summary>
    Public Const PntGrpTmp As String = "TempPointGroup"

    ''' <summary>
    ''' Shared auto format table keyed by identifier. AutoFormatRead and AutoFormatWrite take the
    ''' dictionary as an argument, so this one is filled or saved only when a caller passes it.
    ''' </summary>
    Public AutDic As New Dictionary(Of String, PointFormat)
    ''' <summary>
    ''' Keys are search text, or regex patterns when DesReg is True, and values are their
    ''' replacements. FullDescParse reads this dictionary, and while it is empty raw descriptions
    ''' pass through unchanged.
    ''' </summary>
    Public DesDic As New Dictionary(Of String, String) ' for full description replacements
    Private PntFmt As Boolean = False ' flagged as to point and description formatting
    ''' <summary>
    ''' Selects the FullDescParse mode: True applies the keys as case-insensitive regular
    ''' expressions, False uses plain case-sensitive String.Replace. It starts False, so plain
    ''' replacement is the default.
    ''' </summary>
    Private DesReg As Boolean = False ' flagged for regex for full description

    ''' <summary>
    ''' Works in two passes. The first makes sure every extended key that PointList.Analyze reports
    ''' has a UDP in its classification, creating the classification or the UDP when missing, and
    ''' caches each UDP in UdpLst. The second creates or reuses each CogoPoint and writes its
    ''' coordinates, layer, description, identity and UDP values. The returned ids follow PntLst
    ''' order. A point that already has an ObjectId is updated rather than added.
    ''' </summary>
    Public Function Add(ByRef PntLst As List(Of SurveyPoint), IgnExi As Boolean, Optional ByVal PntGrp As String = "") As List(Of ObjectId)
        Dim CogIds As New List(Of ObjectId) ' store the object ids
        Dim PntNam As New List(Of String)
        ' The collection is fetched once and used for every point added in the second pass.
        Dim CPC As CogoPointCollection = ActiveDocument.CogoPoints
        ' Classifications and UDPs created through this collection are stored in the active
        ' drawing and stay there after the call.
        Dim UdpCls As UDPClassificationCollection = UDPClassificationCollection.GetPointUDPClassifications(SupExtDatabase.ActDbs)
        ' The second pass looks up each point's raw Extended key in this dictionary, so every key
        ' on every point must be present here, or Item throws KeyNotFoundException.
        Dim ExtExi As Dictionary(Of String, Type) = PointList.Analyze(PntLst) ' extended udp test

        Dim UdpLst As New Dictionary(Of String, UDP)
        Dim HasExt As Boolean = PointList.HasExtended(PntLst) ' are there any extended properties
        If HasExt Then ' do they exist
            ' The setup inside depends only on ExtExi and not on point S. After the first point
            ' with extended data has been handled, each key is already in UdpLst, so later points
            ' add nothing.
            For S As Integer = 0 To PntLst.Count - 1
                If PntLst(S).Extended IsNot Nothing Then
                    ' create the udps if needed
                    For Each UdpNam As KeyValuePair(Of String, Type) In ExtExi
                        Dim UdpClsNam As String = AppUdpCls
                        Dim UdpPntNam As String = UdpNam.Key
                        ' A key containing "|" is split by SplitFirst and SplitLast into a
                        ' classification name and a property name. A key without "|" goes into the
                        ' AppUdpCls classification.
                        If UdpPntNam.Contains("|") Then
                            UdpClsNam = SplitFirst(UdpPntNam, "|")
                            UdpPntNam = SplitLast(UdpPntNam, "|")
                        End If
                        ' UdpLst is keyed by the upper-cased full key, so keys that differ only in
                        ' case share one UDP.
                        If Not UdpLst.ContainsKey(UdpNam.Key.ToUpper) Then
                            If Not UdpCls.Contains(UdpClsNam) Then UdpCls.Add(UdpClsNam)
                            Dim UdpClsTmp As UDPClassification = UdpCls.Item(UdpClsNam)
                            Dim UdpFnd As Boolean = False
                            ' Existing UDP names are compared case-insensitively, and a match is
                            ' reused. Running the same import twice therefore finds the UDPs made
                            ' the first time instead of creating them again.
                            For Each MyUdp As UDP In UdpClsTmp.UDPs
                                If MyUdp Is Nothing = False Then
                                    If MyUdp.Name.ToUpper.Equals(UdpPntNam.ToUpper) Then
                                        If Not UdpLst.ContainsKey(UdpNam.Key.ToUpper) Then UdpLst.Add(UdpNam.Key.ToUpper, MyUdp)
                                        UdpFnd = True
                                        Exit For
                                    End If
                                End If
                            Next
                            ' New UDPs take the upper-cased property name. The string UDP uses an
                            ' empty default, and the numeric defaults of zero are switched off. A
                            ' type other than Double, Integer or String creates no UDP, and the
                            ' value pass skips that type too.
                            If Not UdpFnd Then
                                ' A failed creation is rethrown with its original cause before
                                ' any point is written.
                                Try
                                    Select Case UdpNam.Value
                                        Case GetType(Double)
                                            Dim UdpInfDou As New AttributeTypeInfoDouble(UdpPntNam.ToUpper) With {
                                            .Description = "",
                                            .DefaultValue = 0.0,
                                            .UseDefaultValue = False
                                        }
                                            Dim UdpDou As UDPDouble = UdpClsTmp.CreateUDP(UdpInfDou)
                                            UdpLst.Add(UdpNam.Key.ToUpper, UdpDou)
                                        Case GetType(Integer)
                                            Dim UdpInfInt As New AttributeTypeInfoInt(UdpPntNam.ToUpper) With {
                                            .Description = "",
                                            .DefaultValue = 0,
                                            .UseDefaultValue = False
                                        }
                                            Dim UdpInt As UDPInteger = UdpClsTmp.CreateUDP(UdpInfInt)
                                            UdpLst.Add(UdpNam.Key.ToUpper, UdpInt)
                                        Case GetType(String)
                                            Dim UdpInfStr As New AttributeTypeInfoString(UdpPntNam.ToUpper) With {
                                            .Description = "",
                                            .DefaultValue = String.Empty,
                                            .UseDefaultValue = True
                                        }
                                            Dim UdpStr As UDPString = UdpClsTmp.CreateUDP(UdpInfStr)
                                            UdpLst.Add(UdpNam.Key.ToUpper, UdpStr)
                                    End Select
                                Catch ex As Exception
                                    Throw
                                End Try
                            End If
                        End If
                    Next
                    HasExt = True
                End If
            Next
        End If

        ' Read once, so the whole batch uses one identity mode even if the setting changes during
        ' the call.
        Dim UseAutPnt As Boolean = MapDefault.PntUseNam ' use name instead of number
        For Each PntSur As SurveyPoint In PntLst ' step throught the point list
            Dim CogTmp As ObjectId = PntSur.ObjectId ' initialize the object id
            ' The second argument asks the collection to give the new point the next free point
            ' number. Northing, Easting and Elevation are then written from the SurveyPoint
            ' fields, so those fields, not Location, decide the stored position.
            If PntSur.ObjectId.IsNull Then CogTmp = CPC.Add(PntSur.Location, True) ' use the location to create the point in the drawing
            ' Opening for write needs the caller's open transaction, and the changes are kept only
            ' when that transaction commits.
            Dim CogObj As CogoPoint = CogTmp.GetObject(OpenMode.ForWrite)
            CogObj.Northing = PntSur.Northing
            CogObj.Easting = PntSur.Easting
            CogObj.Elevation = PntSur.Elevation
            ' cogo point do not support marker display, disable to use layer marker
            CogObj.StyleId = ObjectId.Null
            CogObj.LabelStyleId = ObjectId.Null
            ' style to null
            If PntSur.Layer IsNot Nothing Then CogObj.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, PntSur.Layer, -1)
            CogObj.RawDescription = PntSur.RawDescription
            ' "<Auto>" keeps whatever identity the drawing gave the point and records only its
            ' current name or number, so it can still join PntGrp below.
            If PntSur.Point = "<Auto>" Then ' assign the current free number
                If UseAutPnt Then
                    PntNam.Add(CogObj.PointName)
                Else
                    PntNam.Add(CogObj.PointNumber)
                End If
                ' use the local setting
            ElseIf UseAutPnt Then
                ' The name is assigned exactly as given.
                CogObj.PointName = PntSur.Point
                PntNam.Add(PntSur.Point)
                ' use the name as defined
            Else ' need the number
                ' In number mode a non-numeric Point leaves the drawing's number in place and adds
                ' nothing to PntNam, so that point does not join the group. CUInt throws on a
                ' negative value. For "105", the number is set to 105 only if it differs, and
                ' "105" is recorded.
                If IsNumeric(PntSur.Point) Then
                    Dim NxtNum As UInteger = CUInt(PntSur.Point)
                    If CogObj.PointNumber.Equals(NxtNum) = False Then CogObj.PointNumber = NxtNum
                    PntNam.Add(NxtNum.ToString)
                End If
            End If
            ' Each value is converted by the type ExtExi inferred for its raw key and written
            ' through the cached UDP, looked up by the upper-cased key. Types outside the three
            ' cases are skipped silently.
            If HasExt AndAlso PntSur.Extended IsNot Nothing Then
                Dim UdpDic As Dictionary(Of String, String) = PntSur.Extended
                For Each UdpPnt As KeyValuePair(Of String, String) In UdpDic
                    Dim UdpClsNam As String = AppUdpCls
                    Dim UdpNam As String = UdpPnt.Key
                    Dim UdpVal As String = UdpPnt.Value
                    If UdpNam.Contains("|") Then
                        UdpClsNam = SplitFirst(UdpNam, "|")
                        UdpNam = SplitLast(UdpNam, "|")
                    End If
                    Dim UdpClsObj As UDPClassification = UdpCls.Item(UdpClsNam)
                    Dim UdpTyp As Type = ExtExi.Item(UdpPnt.Key)
                    Select Case UdpTyp
                        Case GetType(Double)
                            Dim UdpDou As UDPDouble = UdpLst.Item(UdpPnt.Key.ToUpper)
                            CogObj.SetUDPValue(UdpDou, ToDouble(UdpVal))
                        Case GetType(Integer)
                            Dim UdpInt As UDPInteger = UdpLst.Item(UdpPnt.Key.ToUpper)
                            CogObj.SetUDPValue(UdpInt, ToInteger(UdpVal))
                        Case GetType(String)
                            Dim UdpStr As UDPString = UdpLst.Item(UdpPnt.Key.ToUpper)
                            CogObj.SetUDPValue(UdpStr, UdpVal)
                    End Select
                Next
            End If
            ' Collected for both new and existing points, so the result has one id per input point
            ' that reached this line.
            CogIds.Add(CogObj.ObjectId) ' id the added points
        Next
        ' The name is compared case-insensitively here, so "_all points" is also left alone.
        ' Otherwise the group is created if missing and the collected identifiers are merged into
        ' its include query.
        If IsValid(PntGrp) AndAlso PntGrp.ToUpper <> "_ALL POINTS" Then
            GroupAdd(PntGrp)
            GroupPointsAdd(PntGrp, PntNam)
        End If
        Return CogIds
    End Function
    ''' <summary>
    ''' The object is opened as a generic Entity, so any erasable entity id works, not only COGO
    ''' points. The erase becomes final only when the caller's transaction commits.
    ''' </summary>
    Public Sub Delete(ByVal PntOid As ObjectId)
        Dim CogPnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(PntOid.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)
        CogPnt.Erase()
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from scratch with one row per point. An empty list returns at once and
    ''' leaves the grid's old rows and columns as they were. Each row's Tag holds the point's
    ''' ObjectId, so an edited row can be tied back to its drawing object.
    ''' </summary>
    Public Sub FillGrid(ByRef WrkGrd As DataGridView, ByRef PntLst As List(Of SurveyPoint))
        Dim NamCol, NorCol, EstCol, ElvCol, DesCol As Integer
        If PntLst.Count > 0 Then
            WrkGrd.SuspendLayout()
            WrkGrd.Rows.Clear()
            WrkGrd.Columns.Clear()
            ' add columns
            NamCol = -1
            ' Both identity modes produce the same "Point" column. The mode matters only through
            ' the values written into it below.
            If MapDefault.PntUseNam Then
                ' using point name
                NamCol = WrkGrd.Columns.Add("Point", "Point")
            Else
                ' using point number
                NamCol = WrkGrd.Columns.Add("Point", "Point")
            End If
            NorCol = WrkGrd.Columns.Add("Northing", "Northing")
            EstCol = WrkGrd.Columns.Add("Easting", "Easting")
            ElvCol = WrkGrd.Columns.Add("Elevation", "Elevation")
            DesCol = WrkGrd.Columns.Add("Description", "Description")
            WrkGrd.Columns(DesCol).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Dim RowNxt As Integer = 0
            ' All rows are created in one call and then filled by index with RowNxt. This keeps
            ' row order equal to list order.
            WrkGrd.Rows.Add(PntLst.Count)
            For Each SvyPnt As SurveyPoint In PntLst
                Dim WrkRow As DataGridViewRow = WrkGrd.Rows(RowNxt)
                WrkRow.Tag = SvyPnt.ObjectId
                ' Numeric identifiers are stored as integers so the grid sorts them numerically,
                ' for example 9 before 10. Text identifiers stay strings.
                If IsNumeric(SvyPnt.Point) Then
                    WrkRow.Cells(NamCol).Value = ToInteger(SvyPnt.Point)
                Else
                    WrkRow.Cells(NamCol).Value = SvyPnt.Point
                End If
                WrkRow.Cells(NorCol).Value() = SvyPnt.Northing
                WrkRow.Cells(EstCol).Value = SvyPnt.Easting
                WrkRow.Cells(ElvCol).Value = SvyPnt.Elevation
                WrkRow.Cells(DesCol).Value = SvyPnt.RawDescription
                RowNxt += 1
            Next
            ' Clearing the current cell leaves nothing selected after the refresh.
            WrkGrd.CurrentCell = Nothing
            WrkGrd.AutoResizeColumns() ' you can't see what you can't see
            WrkGrd.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Selects every AECC_COGO_POINT entity in the drawing through the editor, converts each one
    ''' and reports progress. If the selection does not return OK, for example because there are no
    ''' points, the result is an empty list.
    ''' </summary>
    Public Function GetAll() As List(Of SurveyPoint)
        Dim AllLst As New List(Of SurveyPoint) ' values to return
        Dim SelAll As New List(Of TypedValue) ' the filter list
        SelAll.Add(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"))
        ' the type of poin
        Dim SelFil As New SelectionFilter(SelAll.ToArray) ' the filter
        Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(SelFil)
        If SelRes.Status = PromptStatus.OK Then ' yes
            Dim PntIds As New List(Of ObjectId)(SelRes.Value.GetObjectIds)
            ' The progress meter is sized to the id count and advanced once per point, then
            ' stopped only inside this branch, so it is never started when nothing is selected.
            ProgressInit(ActEdt, "Evaluating:", PntIds.Count)
            For Each PntId As ObjectId In PntIds ' For each point
                Dim CogPnt As CogoPoint = PntId.GetObject(OpenMode.ForRead) ' open the point
                AllLst.Add(Cogo2Survey(CogPnt)) ' convert and add
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
        End If
        AllLst.Sort(AddressOf SvyPntComp) ' selections may not be in order
        Return AllLst ' return the list
    End Function

    ''' <summary>
    ''' Same conversion as GetAll, but the selection is limited to a crossing window between the
    ''' extents' minimum and maximum corners, with no progress reporting. SelectPoint uses it to
    ''' find points near a pick.
    ''' </summary>
    Public Function GetCrossing(ByVal ChkExt As Extents3d) As List(Of SurveyPoint)
        Dim AllLst As New List(Of SurveyPoint) ' values to return
        Dim SelAll As New List(Of TypedValue) ' the filter list
        SelAll.Add(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"))
        ' the type of poin
        Dim SelFil As New SelectionFilter(SelAll.ToArray) ' the filter
        Dim SelRes As PromptSelectionResult = ActEdt.SelectCrossingWindow(ChkExt.MinPoint, ChkExt.MaxPoint, SelFil)
        If SelRes.Status = PromptStatus.OK Then ' yes
            Dim PntIds() As ObjectId = SelRes.Value.GetObjectIds
            For Each PntId As ObjectId In PntIds ' For each point
                Dim CogPnt As CogoPoint = PntId.GetObject(OpenMode.ForRead) ' open the point
                AllLst.Add(Cogo2Survey(CogPnt)) ' convert and add
            Next
        End If
        AllLst.Sort(AddressOf SvyPntComp) ' selections may not be in order
        Return AllLst ' return the list
    End Function
    ''' <summary>
    ''' "_All Points", in any case, is handed to GetAll. Any other group is resolved through its
    ''' point numbers, each turned back into a CogoPoint. An empty or invalid name returns an empty
    ''' list.
    ''' </summary>
    Public Function GetGroup(ByVal GrpNam As String) As List(Of SurveyPoint)
        Dim PntLst As New List(Of SurveyPoint)
        If IsValid(GrpNam) Then
            If GrpNam.ToUpper = "_ALL POINTS" Then
                PntLst = GetAll()
            Else
                Dim PntGrpId As ObjectId = ActiveDocument.PointGroups(GrpNam)
                If PntGrpId.IsValid Then
                    Dim PntGrp As PointGroup = PntGrpId.GetObject(OpenMode.ForRead)
                    ' GetPointNumbers gives the group's current members as its query evaluates
                    ' now, not the query text itself.
                    Dim PntNums As New List(Of UInteger)(PntGrp.GetPointNumbers)
                    Dim CPC As CogoPointCollection = ActiveDocument.CogoPoints
                    For Each PntNum As UInteger In PntNums
                        Dim PntId As ObjectId = CPC.GetPointByPointNumber(PntNum)
                        Dim CogPnt As CogoPoint = PntId.GetObject(OpenMode.ForRead)
                        PntLst.Add(Cogo2Survey(CogPnt))
                    Next
                End If
            End If
            PntLst.Sort(AddressOf SvyPntComp) ' selections may not be in order
        End If
        Return PntLst
    End Function
    Public Function GetList(ByVal NumLst As List(Of String)) As List(Of SurveyPoint)
        Dim PntLst As New List(Of SurveyPoint)
        PntLst.Sort(AddressOf SvyPntComp) ' selections may not be in order
        Return PntLst
    End Function
    ''' <summary>
    ''' Returns the largest number in the "_All Points" group plus one. Numbers 1, 5 and 12 give 13,
    ''' and a drawing with no groups or no points gives 1. CInt throws OverflowException if the
    ''' largest number is Integer.MaxValue or more.
    ''' </summary>
    Public Function GetNext() As Integer
        Dim NxtPnt As Long = 0
        If ActiveDocument.PointGroups.Count > 0 Then ' is there any points yet?
            Dim PntGrpId As ObjectId = ActiveDocument.PointGroups("_All Points")
            If PntGrpId.IsValid Then
                Dim PntGrp As PointGroup = PntGrpId.GetObject(OpenMode.ForRead)
                Dim PntNums As New List(Of UInteger)(PntGrp.GetPointNumbers)
                If PntNums.Count > 0 Then
                    ' Sorting ascending puts the largest number at the last index.
                    PntNums.Sort()
                    NxtPnt = PntNums.Item(PntNums.Count - 1) ' largest point number
                End If
            End If
        End If
        Return CInt(NxtPnt + 1)
    End Function
    ''' <summary>
    ''' Returns every point number in "_All Points" as a sorted integer list, or an empty list when
    ''' the drawing has no groups. CInt throws on a point number above Integer.MaxValue.
    ''' </summary>
    Public Function GetNumbers() As List(Of Integer)
        Dim PntLst As New List(Of Integer)
        If ActiveDocument.PointGroups.Count > 0 Then ' is there any points yet?
            Dim PntGrpId As ObjectId = ActiveDocument.PointGroups("_All Points")
            If PntGrpId.IsValid Then
                Dim PntGrp As PointGroup = PntGrpId.GetObject(OpenMode.ForRead)
                Dim PntNums As New List(Of UInteger)(PntGrp.GetPointNumbers)
                For Each PntNum As UInteger In PntNums
                    PntLst.Add(CInt(PntNum))
                Next
            End If
        End If
        PntLst.Sort()
        Return PntLst
    End Function
    ''' <summary>
    ''' Searches every point in "_All Points" one by one, opening each one, so the cost grows with
    ''' the drawing. Names match case-insensitively, while numbers match by exact text, so "007"
    ''' does not find point 7. When nothing matches, the returned SurveyPoint is a fresh instance
    ''' whose IsValid was never set here.
    ''' </summary>
    Public Function GetPoint(ByVal PntNam As String) As SurveyPoint
        Dim CogPnt As New SurveyPoint
        Dim PntGrpId As ObjectId = ActiveDocument.PointGroups("_All Points")
        If PntGrpId.IsValid Then
            Dim PntGrp As PointGroup = PntGrpId.GetObject(OpenMode.ForRead)
            Dim PntNums As New List(Of UInteger)(PntGrp.GetPointNumbers)
            Dim CPC As CogoPointCollection = ActiveDocument.CogoPoints
            For Each PntNum As UInteger In PntNums
                Dim FndPnt As Boolean = False
                Dim PntId As ObjectId = CPC.GetPointByPointNumber(PntNum)
                Dim CogTmp As CogoPoint = PntId.GetObject(OpenMode.ForRead)
                If MapDefault.PntUseNam Then
                    FndPnt = CogTmp.PointName.ToUpper = PntNam.ToUpper
                Else
                    FndPnt = CogTmp.PointNumber.ToString = PntNam
                End If
                If FndPnt Then
                    CogPnt = Cogo2Survey(CogTmp)
                    CogPnt.IsValid = True
                    Exit For
                End If
            Next
        End If
        Return CogPnt
    End Function
    ''' <summary>
    ''' Counts points per marker symbol name. Only points whose style draws a symbol marker are
    ''' counted, and names are upper-cased so case variants share one entry. Points with a null
    ''' style, as Add leaves them, are skipped by the IsValid test.
    ''' </summary>
    Public Function GetSymbols() As Dictionary(Of String, Integer)
        Dim SymDic As New SortedDictionary(Of String, Integer)
        ' point marker symbols, key is symbol name, value is count
        Dim SelAll As New List(Of TypedValue) ' the filter list
        SelAll.Add(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"))
        ' the type of poin
        Dim SelFil As New SelectionFilter(SelAll.ToArray) ' the filter
        Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(SelFil)
        If SelRes.Status = PromptStatus.OK Then ' yes
            For Each PntId As ObjectId In SelRes.Value.GetObjectIds
                Dim CogPnt As CogoPoint = PntId.GetObject(OpenMode.ForRead)
                Dim StyId As ObjectId = CogPnt.StyleId ' the marker style
                If StyId.IsValid Then
                    StyId = CogPnt.StyleId
                    Dim MrkStl As PointStyle = StyId.GetObject(OpenMode.ForRead)
                    If MrkStl.MarkerType = PointMarkerDisplayType.UseSymbolForMarker Then
                        Dim MrkNam As String = MrkStl.MarkerSymbolName.ToUpper
                        If SymDic.ContainsKey(MrkNam) = False Then
                            SymDic.Add(MrkNam, 1)
                        Else
                            SymDic.Item(MrkNam) += 1
                        End If
                    End If
                End If
            Next
        End If
        ' The sorted counts are copied into the plain Dictionary that the signature returns.
        Dim GetDic As New Dictionary(Of String, Integer)
        For Each KVP As KeyValuePair(Of String, Integer) In SymDic
            GetDic.Add(KVP.Key, KVP.Value)
        Next
        Return GetDic
    End Function
    ''' <summary>
    ''' Extended adds an entry for every point UDP in the drawing, even when the value is empty. So
    ''' this returns True whenever the list is not empty and the drawing defines at least one point
    ''' UDP.
    ''' </summary>
    Public Function HasExtended(ByVal PntLst As List(Of CogoPoint)) As Boolean
        Dim hasExt As Boolean = False ' flagged true if extended
        For Each PntCgo As CogoPoint In PntLst
            If Extended(PntCgo).Count > 0 Then
                hasExt = True
                Exit For
            End If
        Next
        Return hasExt
    End Function
    ''' <summary>
    ''' Uses an exact, case-sensitive match on PointName and stops at the first hit. When nothing
    ''' matches, the result is the origin (0,0,0), which cannot be told apart from a point that
    ''' really sits at the origin.
    ''' </summary>
    Public Function LocationOf(ByVal PntLst As List(Of CogoPoint), ByVal FndPnt As String) As Point3d
        Dim PntLoc As Point3d = New Point3d ' empty location
        For PntNxt As Integer = 0 To PntLst.Count - 1
            If PntLst.Item(PntNxt).PointName.Equals(FndPnt) Then
                PntLoc = PntLst.Item(PntNxt).Location
                Exit For
            End If
        Next
        Return PntLoc ' return the location
    End Function
    Public Function Relocate(ByRef SvyPnt As SurveyPoint) As Boolean
        ' Erased points and points on locked layers are skipped, and points for which
        ' IsSurveyPoint is True are left unmoved, and give False.
        Dim Moved As Boolean = False
        ' The layer is checked through a read-only generic Entity before the point is reopened for
        ' write as a CogoPoint. A locked layer gives False without attempting the write.
        If SvyPnt.ObjectId.IsErased = False Then ' could have been erased during processing
            Dim PntObj As Autodesk.AutoCAD.DatabaseServices.Entity = SvyPnt.ObjectId.GetObject(OpenMode.ForRead)
            Dim LayObj As LayerTableRecord = PntObj.LayerId.GetObject(OpenMode.ForRead)
            If LayObj.IsLocked = False Then
                ' The Using block disposes the write-opened point at the end, and the read-opened
                ' entity is disposed separately below.
                Using CogPnt As CogoPoint = SvyPnt.ObjectId.GetObject(OpenMode.ForWrite)
                    If CogPnt.IsSurveyPoint = False Then
                        CogPnt.Northing = SvyPnt.Northing
                        CogPnt.Easting = SvyPnt.Easting
                        CogPnt.Elevation = SvyPnt.Elevation
                        Moved = True
                    End If
                End Using
            End If
            PntObj.Dispose()
        End If
        Return Moved
    End Function
    ''' <summary>
    ''' Every point is attempted no matter what earlier points returned, and the collected per-point
    ''' results are reduced by AllTrue.
    ''' </summary>
    Public Function Relocate(ByRef PntLst As List(Of SurveyPoint)) As Boolean
        Dim TstRes As New List(Of Boolean)
        For Each PntSvy As SurveyPoint In PntLst
            TstRes.Add(Relocate(PntSvy))
        Next
        Return AllTrue(TstRes)
    End Function
    ''' <summary>
    ''' Accepts either a screen pick or a typed point number. A pick first becomes a "&lt;Pick&gt;"
    ''' result at the picked location. The nearest COGO point inside a pick-box square around it
    ''' then replaces that result. Cancelling leaves the default PickPoint, whose ValPik is False.
    ''' </summary>
    Public Function SelectPoint(ByVal PmtStr As String, ByVal BasPnt As Point3d) As PickPoint
        ' Assigning Nothing to a structure gives it default field values: ValPik is False, PntOid
        ' is null and PntNam is Nothing.
        Dim CogPik As PickPoint = Nothing
        Dim PntOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & PmtStr)
        PntOpt.AllowNone = False
        ' With arbitrary input allowed, typed text that is not a point comes back with Keyword
        ' status, which the first branch handles as a point number.
        PntOpt.AllowArbitraryInput = True
        ' In a single-line If, both statements after Then depend on the condition, so UseBasePoint
        ' is set only when a valid base point was given.
        If SupExtPoint3d.IsValid(BasPnt) Then PntOpt.BasePoint = BasPnt : PntOpt.UseBasePoint = True
        Dim PntRes As PromptPointResult = ActEdt.GetPoint(PntOpt)
        If PntRes.Status = PromptStatus.Keyword Then
            If IsValid(PntRes.StringResult) AndAlso IsNumeric(PntRes.StringResult) Then
                Dim PntNum As Integer = CInt(PntRes.StringResult)
                Dim CivDoc As CivilDocument = ActiveDocument
                ' Uses the top transaction instead of starting one, so the caller must already
                ' have a transaction open. Typed text that is not numeric, or a number with no
                ' point, leaves ValPik False.
                Dim CivTra As Transaction = AcApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction
                If ActiveDocument.CogoPoints.Contains(CUInt(PntNum)) Then
                    Dim PntCgo As CogoPoint = CivTra.GetObject(CivDoc.CogoPoints.GetPointByPointNumber(CUInt(PntNum)), OpenMode.ForRead)
                    CogPik.PntOid = PntCgo.ObjectId
                    CogPik.PntLoc = PntCgo.Location
                    CogPik.PntNam = PntRes.StringResult
                    CogPik.ValPik = True
                End If
            End If
        ElseIf PntRes.Status = PromptStatus.OK Then
            CogPik.PntLoc = PntRes.Value
            CogPik.PntNam = "<Pick>"
            CogPik.ValPik = True
            ' The search square has half-width PickSize. A pick at (100,200) with size 3 searches
            ' X 97 to 103 and Y 197 to 203, at Z 0.
            Dim BoxVal As Double = PickSize(ActEdt) * 1.0
            Dim MinPnt As New Point3d(PntRes.Value.X - BoxVal, PntRes.Value.Y - BoxVal, 0.0)
            Dim MaxPnt As New Point3d(PntRes.Value.X + BoxVal, PntRes.Value.Y + BoxVal, 0.0)
            Dim CrsLst As List(Of SurveyPoint) = GetCrossing(New Extents3d(MinPnt, MaxPnt))
            If CrsLst.Count > 0 Then
                ' Keeps the candidate with the smallest SupExtMath.Distance from the pick. Of
                ' points at distances 1.2 and 2.5, the point at 1.2 wins. On a tie the first
                ' candidate found stays.
                Dim PntDst As Double = Double.MaxValue
                For Each CrsPnt As SurveyPoint In CrsLst
                    Dim PntTmp As Double = SupExtMath.Distance(PntRes.Value, CrsPnt.Location, False)
                    If PntTmp < PntDst Then
                        CogPik.PntOid = CrsPnt.ObjectId
                        CogPik.PntLoc = CrsPnt.Location
                        CogPik.PntNam = CrsPnt.Point
                        CogPik.ValPik = True
                        PntDst = PntTmp
                    End If
                Next
            End If
        End If
        Return CogPik
    End Function
    ''' <summary>
    ''' Gathers points by one of five modes, prompting for one when SubOpt is empty ("Drawing" is
    ''' the default). If the prompt is cancelled, SubOpt stays empty, no case matches, and an empty
    ''' list comes back.
    ''' </summary>
    Public Function SelectPoints(Optional ByVal SubOpt As String = "") As List(Of SurveyPoint)
        Dim PntSur As New List(Of SurveyPoint)
        If SubOpt = "" Then ' prompt for sub option
            Dim SubPmt As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Select Points:")
            SubPmt.Keywords.Add("All")
            SubPmt.Keywords.Add("Drawing")
            SubPmt.Keywords.Add("Group")
            SubPmt.Keywords.Add("Numbers")
            SubPmt.Keywords.Add("Select")
            SubPmt.Keywords.Default = "Drawing"
            Dim SubRes As PromptResult = ActEdt.GetKeywords(SubPmt)
            If SubRes.Status = PromptStatus.OK Or SubRes.Status = PromptStatus.Keyword Then SubOpt = SubRes.StringResult
        End If
        ' PICKSTYLE is set to 0 while selecting so that picking one object does not select a whole
        ' AutoCAD group, and the saved value is restored after the Using block.
        Dim PntStt As Integer = CInt(AcApp.GetSystemVariable("PICKSTYLE"))
        AcApp.SetSystemVariable("PICKSTYLE", 0)
        ' This transaction is only read from and is disposed without Commit. "Group" and "Select"
        ' open their objects through GetGroup, which relies on this transaction being the open
        ' one.
        Using Trans As Transaction = AcApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Select Case SubOpt
                Case "All" ' return the entire drawing
                    ' Walks the whole CogoPoints collection directly instead of using an editor
                    ' selection.
                    For Each PntId As ObjectId In ActiveDocument.CogoPoints
                        Dim CogPnt As CogoPoint = Trans.GetObject(PntId, OpenMode.ForRead)
                        PntSur.Add(Cogo2Survey(CogPnt))
                    Next
                Case "Drawing" ' drawing crossing window
                    Dim SelAll As New List(Of TypedValue) ' the filter list
                    SelAll.Add(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"))
                    ' the type of poin
                    Dim SelFil As New SelectionFilter(SelAll.ToArray) ' the filter
                    ' Lets the user pick points on screen, with the filter passing only COGO point
                    ' entities.
                    Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
                    If SelRes.Status = PromptStatus.OK Then
                        Dim PntIds() As ObjectId = SelRes.Value.GetObjectIds
                        For Each PntId As ObjectId In PntIds ' For each point
                            Dim CogPnt As CogoPoint = Trans.GetObject(PntId, OpenMode.ForRead) ' open the point
                            PntSur.Add(Cogo2Survey(CogPnt)) ' convert and add
                        Next
                    End If
                Case "Group" ' points from a group
                    Dim StrOpt As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Group Name:")
                    StrOpt.AllowSpaces = True
                    Dim StrRes As PromptResult = ActEdt.GetString(StrOpt)
                    ' The typed name must appear in GroupNames, checked through Contains with its
                    ' third argument set, before GetGroup is called.
                    If StrRes.Status = PromptStatus.OK AndAlso Contains(GroupNames,
                                                                        StrRes.StringResult, True) Then
                        PntSur = GetGroup(StrRes.StringResult)
                    End If
                Case "Numbers" ' a range of point numbers
                    Dim IntOpt As PromptIntegerOptions = New PromptIntegerOptions(vbCrLf & "DS> Begin Number:")
                    ' Both bounds must be positive integers. Between decides which point numbers
                    ' fall in the range.
                    IntOpt.AllowZero = False : IntOpt.AllowNegative = False
                    Dim IntRes As PromptIntegerResult = ActEdt.GetInteger(IntOpt)
                    If IntRes.Status = PromptStatus.OK Then
                        Dim IntEnd As PromptIntegerOptions = New PromptIntegerOptions(vbCrLf & "DS> Ending Number:")
                        IntEnd.AllowZero = False : IntEnd.AllowNegative = False
                        Dim IntFin As PromptIntegerResult = ActEdt.GetInteger(IntEnd)
                        If IntFin.Status = PromptStatus.OK Then
                            For Each PntId As ObjectId In ActiveDocument.CogoPoints
                                Dim CogPnt As CogoPoint = Trans.GetObject(PntId, OpenMode.ForRead) ' open the point
                                If Between(CInt(CogPnt.PointNumber), IntRes.Value, IntFin.Value) Then
                                    PntSur.Add(Cogo2Survey(CogPnt)) ' convert and add
                                End If
                            Next
                        End If
                    End If
                Case "Select"
                    Dim GrpNam As String = ""
                    Dim GrpLst As List(Of String) = GroupNames()
                    ' GroupNames always includes "_All Points", so a single entry means the
                    ' drawing has no other group and that one is used without asking.
                    If GrpLst.Count = 1 Then
                        GrpNam = GrpLst(0)
                        EchoString(ActEdt, "DS> Only one group found, selection automatic !", True)
                    Else
                        ' The picker shows each group with its description. "_All Points" gets an
                        ' empty description because GroupDescGet skips it.
                        Dim GrpDic As New Dictionary(Of String, String)
                        For Each GrpTmp As String In GroupNames()
                            If GrpDic.ContainsKey(GrpTmp) = False Then GrpDic.Add(GrpTmp, GroupDescGet(GrpTmp))
                        Next
                        GrpNam = SelectItem("Select Group", GrpDic, False)
                    End If
                    If IsValid(GrpNam) Then PntSur = GetGroup(GrpNam)
            End Select
        End Using
        AcApp.SetSystemVariable("PICKSTYLE", PntStt)
        PntSur.Sort(AddressOf SvyPntComp) ' selections may not be in order
        Return PntSur
    End Function
    ''' <summary>
    ''' Resets the label to its default position before moving it to NewLoc. A rotation of -1.0
    ''' means keep the current label rotation.
    ''' </summary>
    Public Sub SetLabelParm(ByVal SvyPnt As SurveyPoint, ByVal NewLoc As Point3d, ByVal NewRot As Double)
        Dim CogPnt As CogoPoint = SvyPnt.ObjectId.GetObject(OpenMode.ForWrite)
        CogPnt.ResetLabelLocation()
        CogPnt.LabelLocation = NewLoc
        If NewRot.Equals(-1.0) = False Then
            CogPnt.LabelRotation = NewRot
        End If
    End Sub
    ''' <summary>
    ''' Writes the drawing's create-points setting, so the next point created with the next free
    ''' number gets SetVal. CUInt throws on a negative value.
    ''' </summary>
    Public Sub SetNext(ByVal SetVal As Integer)
        Dim NxtNum As UInteger = CUInt(SetVal)
        ActiveDocument.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsCmdCreatePoints).PointIdentity.NextPointNumber.Value = NxtNum
    End Sub
    Public Sub SetElevation(ByRef SvyPnt As SurveyPoint, ByVal NewElv As Double)
        Dim CogPnt As CogoPoint = SvyPnt.ObjectId.GetObject(OpenMode.ForWrite)
        CogPnt.Elevation = NewElv
    End Sub
    ''' <summary>
    ''' Resets the label location, the label rotation and the label itself, then gives the label and
    ''' the marker the same rotation.
    ''' </summary>
    Public Sub SetRotation(ByVal SvyPnt As SurveyPoint, ByVal NewRot As Double)
        Dim CogPnt As CogoPoint = SvyPnt.ObjectId.GetObject(OpenMode.ForWrite)
        CogPnt.ResetLabelLocation()
        CogPnt.ResetLabelRotation()
        CogPnt.ResetLabel()
        CogPnt.LabelRotation = NewRot
        CogPnt.MarkerRotation = NewRot
    End Sub
    Public Function SetScale(ByRef PntLst As List(Of SurveyPoint), ByVal NewScl As Double) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Writes only the coordinates and raw description. Layer, name, number and UDP values on the
    ''' drawing point stay as they are.
    ''' </summary>
    Public Sub Update(ByVal SvyPnt As SurveyPoint)
        Dim CogPnt As CogoPoint = SvyPnt.ObjectId.GetObject(OpenMode.ForWrite)
        CogPnt.Northing = SvyPnt.Northing
        CogPnt.Easting = SvyPnt.Easting
        CogPnt.Elevation = SvyPnt.Elevation
        CogPnt.RawDescription = SvyPnt.RawDescription
    End Sub
    ''' <summary>
    ''' Updates every point in list order. A point that fails to open throws out of the loop, and
    ''' the points before it stay changed in the caller's transaction.
    ''' </summary>
    Public Function Update(ByRef PntLst As List(Of SurveyPoint)) As Boolean
        Dim Res As Boolean = True
        For Each SvyPnt As SurveyPoint In PntLst
            Update(SvyPnt)
        Next
        Return Res
    End Function
    ''' <summary>
    ''' Reads a file laid out as AutoFormatWrite produces it: two heading lines, then one record per
    ''' line with nine fields split on "¦". When the file is missing, the function returns False and
    ''' leaves UseDic untouched. Otherwise the dictionary is cleared first. For a repeated
    ''' identifier the first record wins.
    ''' </summary>
    Public Function AutoFormatRead(ByRef UseDic As Dictionary(Of String, PointFormat), ByVal FilNam As String) As Boolean
        Dim Reading As Boolean = False
        If File.Exists(FilNam) Then
            UseDic.Clear()
            Using InpStr As New StreamReader(FilNam, Encoding.Default)
                InpStr.ReadLine() ' the heading is not needed
                InpStr.ReadLine() ' the version is not needed
                Do While InpStr.Peek >= 0
                    Dim RecIn As String = InpStr.ReadLine
                    ' A line with fewer than nine fields throws ArgumentOutOfRangeException. Scale
                    ' and rotation go through CDbl, which uses the current culture, so the file
                    ' reads back correctly under the culture it was written in.
                    Dim DatOut As New List(Of String)(RecIn.Split("¦"c))
                    If UseDic.ContainsKey(DatOut.Item(0)) = False Then
                        'Id(0) = Identification
                        Dim SrvPnt As New PointFormat
                        ' Field order after the identifier is visibility state, insert layer,
                        ' insert color, point layer, elevation layer, description layer, scale,
                        ' then rotation, the same order AutoFormatWrite uses.
                        SrvPnt.VisSta = DatOut.Item(1)
                        SrvPnt.InsLay = DatOut.Item(2)
                        SrvPnt.InsCol = DatOut.Item(3)
                        SrvPnt.PntLay = DatOut.Item(4)
                        SrvPnt.ElvLay = DatOut.Item(5)
                        SrvPnt.DesLay = DatOut.Item(6)
                        SrvPnt.SclFac = CDbl(DatOut.Item(7))
                        SrvPnt.RotAng = CDbl(DatOut.Item(8))
                        UseDic.Add(DatOut.Item(0), SrvPnt)
                    End If
                Loop
                InpStr.Close()
                Reading = True
            End Using
        End If
        Return Reading
    End Function
    ''' <summary>
    ''' Overwrites FilNam. The two heading lines are the ones AutoFormatRead skips. Numbers are
    ''' written with the current culture's ToString. A write failure throws out of the Using block
    ''' instead of returning False.
    ''' </summary>
    Public Function AutoFormatWrite(ByVal UseDic As Dictionary(Of String, PointFormat), ByVal FilNam As String) As Boolean
        Dim Writing As Boolean = False
        Using OutStr As New StreamWriter(FilNam, False, Encoding.Default)
            OutStr.WriteLine("Auto Format Table")
            OutStr.WriteLine("1.0")
            For Each KvpFmt As KeyValuePair(Of String, PointFormat) In UseDic
                OutStr.Write(KvpFmt.Key) ' identifier
                OutStr.Write("¦")
                OutStr.Write(KvpFmt.Value.VisSta) ' visibility state
                OutStr.Write("¦")
                OutStr.Write(KvpFmt.Value.InsLay) ' insert layer
                OutStr.Write("¦")
                OutStr.Write(KvpFmt.Value.InsCol) ' insert color
                OutStr.Write("¦")
                OutStr.Write(KvpFmt.Value.PntLay) ' point layer
                OutStr.Write("¦")
                OutStr.Write(KvpFmt.Value.ElvLay) ' elev layer
                OutStr.Write("¦")
                OutStr.Write(KvpFmt.Value.DesLay) ' description layer
                OutStr.Write("¦")
                OutStr.Write(KvpFmt.Value.SclFac.ToString) ' scale
                OutStr.Write("¦")
                OutStr.Write(KvpFmt.Value.RotAng.ToString) ' rotation
                OutStr.WriteLine()
            Next
            OutStr.Close()
            Writing = True
        End Using
        Return Writing
    End Function
    ''' <summary>
    ''' Applies every replacement in DesDic, in the order the dictionary enumerates them, each to
    ''' the result of the one before, so replacements chain. If "TR"→"TREE" comes before "TREE"→"OAK
    ''' TREE", raw "TR 12" becomes "OAK TREE 12".
    ''' </summary>
    Public Function FullDescParse(ByVal RawDes As String) As String
        Dim ParDes As String = RawDes ' the default is just raw description
        If DesDic.Count > 0 Then
            Dim NamDes As String = RawDes
            If DesReg = False Then
                For Each DesRep As KeyValuePair(Of String, String) In DesDic
                    NamDes = NamDes.Replace(DesRep.Key, DesRep.Value)
                Next
            Else
                For Each DesRep As KeyValuePair(Of String, String) In DesDic
                    NamDes = System.Text.RegularExpressions.Regex.Replace(NamDes, DesRep.Key, DesRep.Value, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Next
            End If
            ParDes = NamDes
        End If
        Return ParDes
    End Function
    ''' <summary>
    ''' Reads two heading lines, then Key|Value pairs, after clearing UseDic. A missing file returns
    ''' False and leaves the dictionary as it was. A line without "|" throws. Only the text up to a
    ''' second "|" is kept as the value. For a repeated key the first line wins.
    ''' </summary>
    Public Function FullDescRead(ByRef UseDic As Dictionary(Of String, String), ByVal FilNam As String) As Boolean
        Dim Reading As Boolean = False
        If File.Exists(FilNam) Then
            UseDic.Clear()
            Using InpStr As New StreamReader(FilNam, Encoding.Default)
                InpStr.ReadLine() ' this will just be heading informaiton
                InpStr.ReadLine() ' this will just be heading informaiton
                Do While InpStr.Peek >= 0
                    Dim RecIn As String = InpStr.ReadLine
                    Dim DatOut As New List(Of String)(RecIn.Split("|"c))
                    If UseDic.ContainsKey(DatOut.Item(0)) = False Then
                        UseDic.Add(DatOut.Item(0), DatOut.Item(1))
                    End If
                Loop
                InpStr.Close()
                Reading = True
            End Using
        End If
        Return Reading
    End Function
    ''' <summary>
    ''' Writes the two heading lines that FullDescRead skips, then one Key|Value line per entry. A
    ''' key containing "|" does not read back intact, because the reader splits on the first "|".
    ''' </summary>
    Public Function FullDescWrite(ByVal UseDic As Dictionary(Of String, String), ByVal FilNam As String) As Boolean
        Dim Writing As Boolean = False
        Using OutStr As New StreamWriter(FilNam, False, Encoding.Default)
            OutStr.WriteLine("Description Replacement Table")
            OutStr.WriteLine("-----------------------------")
            For Each DesPnt As KeyValuePair(Of String, String) In UseDic
                OutStr.WriteLine(DesPnt.Key & "|" & DesPnt.Value)
            Next
            OutStr.Close()
            Writing = True
        End Using
        Return Writing
    End Function
    ''' <summary>
    ''' The "_All Points" test is exact text. A group is added only when GroupObjectId finds no
    ''' group of that name in any case, so True means a group was created.
    ''' </summary>
    Public Function GroupAdd(ByVal GrpNam As String) As Boolean
        Dim Added As Boolean = False
        If GrpNam <> "_All Points" Then
            If GroupObjectId(GrpNam).IsNull Then
                ActiveDocument.PointGroups.Add(GrpNam)
                Added = True
            End If
        End If
        Return Added
    End Function
    ''' <summary>
    ''' Copies only the source's query onto the target, creating the target when no group of that
    ''' name exists and overwriting an existing target's query. Returns False when the source group
    ''' is not found.
    ''' </summary>
    Public Function GroupCopy(ByVal SrcNam As String, ByVal NewNam As String) As Boolean
        Dim Copied As Boolean = False
        Dim SrcId As ObjectId = GroupObjectId(SrcNam)
        Dim NewId As ObjectId = GroupObjectId(NewNam)
        If SrcId.IsValid Then
            If NewId.IsNull Then NewId = ActiveDocument.PointGroups.Add(NewNam)
            Dim SrcPgp As PointGroup = SrcId.GetObject(OpenMode.ForRead)
            Dim NewPgp As PointGroup = NewId.GetObject(OpenMode.ForWrite)
            NewPgp.SetQuery(SrcPgp.GetQuery)
            Copied = True
        End If
        Return Copied
    End Function
    ''' <summary>
    ''' Removes the group only when it exists, matched case-insensitively, and never when the name
    ''' is exactly "_All Points".
    ''' </summary>
    Public Function GroupDelete(ByVal GrpNam As String) As Boolean
        Dim Deleted As Boolean = False
        If GrpNam <> "_All Points" Then
            If GroupObjectId(GrpNam).IsValid Then
                ActiveDocument.PointGroups.Remove(GrpNam)
                Deleted = True
            End If
        End If
        Return Deleted
    End Function
    ''' <summary>
    ''' Returns an empty string for "_All Points" and for a group that is not found.
    ''' </summary>
    Public Function GroupDescGet(ByVal GrpNam As String) As String
        Dim DesGrl As String = ""
        If GrpNam <> "_All Points" Then
            Dim GrpId As ObjectId = GroupObjectId(GrpNam)
            If GrpId.IsValid Then
                Dim PntGrp As PointGroup = GrpId.GetObject(OpenMode.ForRead)
                DesGrl = PntGrp.Description
            End If
        End If
        Return DesGrl
    End Function
    Public Sub GroupDescSet(ByVal GrpNam As String, ByVal NewDes As String)
        If GrpNam <> "_All Points" Then
            Dim GrpId As ObjectId = GroupObjectId(GrpNam)
            If GrpId.IsValid Then
                Dim PntGrp As PointGroup = GrpId.GetObject(OpenMode.ForWrite)
                PntGrp.Description = NewDes
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds or refreshes TempPointGroup from a screen selection. The picked names or numbers,
    ''' depending on the identity mode, are compressed by RangeString into the query's include list,
    ''' which replaces the previous one. Returns False when the selection is cancelled.
    ''' </summary>
    Public Function GroupMakeTemp() As Boolean
        Dim Created As Boolean = False
        Dim SelAll As New List(Of TypedValue) ' the filter list
        SelAll.Add(New TypedValue(DxfCode.Start, "AECC_COGO_POINT")) ' the type of poin
        Dim SelFil As New SelectionFilter(SelAll.ToArray) ' the filter
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If SelRes.Status = PromptStatus.OK Then
            Dim GrpNam As New List(Of String)
            Dim MthUdp As Boolean = MapDefault.PntUseNam
            Dim PntIds() As ObjectId = SelRes.Value.GetObjectIds
            For Each PntId As ObjectId In PntIds ' For each point
                Dim CogPnt As CogoPoint = PntId.GetObject(OpenMode.ForRead)
                If MthUdp Then
                    GrpNam.Add(CogPnt.PointName)
                Else
                    GrpNam.Add(CogPnt.PointNumber.ToString)
                End If
            Next
            If GrpNam.Count > 0 Then ' will the group be added
                Dim GrpId As ObjectId = GroupObjectId(PntGrpTmp)
                If GrpId.IsNull Then GrpId = ActiveDocument.PointGroups.Add(PntGrpTmp)
                Dim PngGrp As PointGroup = GrpId.GetObject(OpenMode.ForWrite)
                Dim StdQry As StandardPointGroupQuery = PngGrp.GetQuery
                If MthUdp Then
                    StdQry.IncludeNames = RangeString(GrpNam)
                Else
                    StdQry.IncludeNumbers = RangeString(GrpNam)
                End If
                PngGrp.SetQuery(StdQry)
                Created = True

            End If
        End If
        Return Created
    End Function
    ''' <summary>
    ''' Always starts with "_All Points", so it is listed even before the drawing has one. Drawing
    ''' groups are added unless Contains with its third argument set already finds the name, and the
    ''' list is sorted.
    ''' </summary>
    Public Function GroupNames() As List(Of String)
        Dim TmpLst As New List(Of String)
        TmpLst.Add("_All Points")
        For Each PntGrpId As ObjectId In ActiveDocument.PointGroups
            Dim PntGrp As PointGroup = PntGrpId.GetObject(OpenMode.ForRead)
            If Contains(TmpLst, PntGrp.Name, True) = False Then TmpLst.Add(PntGrp.Name)
        Next
        TmpLst.Sort()
        Return TmpLst
    End Function
    ''' <summary>
    ''' Returns the ids of the group's current members, resolved through their point numbers, or an
    ''' empty list for an unknown group.
    ''' </summary>
    Public Function GroupObjectIds(ByVal GrpNam As String) As List(Of ObjectId)
        Dim ObjIds As New List(Of ObjectId)
        Dim GrpId As ObjectId = GroupObjectId(GrpNam)
        If GrpId.IsValid Then
            Dim PntGrp As PointGroup = GrpId.GetObject(OpenMode.ForRead)
            Dim PntNums As New List(Of UInteger)(PntGrp.GetPointNumbers)
            Dim PntCnt As CogoPointCollection = ActiveDocument.CogoPoints
            For Each PntNum As UInteger In PntNums
                ObjIds.Add(PntCnt.GetPointByPointNumber(PntNum))
            Next
        End If
        Return ObjIds
    End Function
    ''' <summary>
    ''' Adds identifiers to a group's include list for the current identity mode. An empty include
    ''' list is simply replaced. Otherwise the existing range is expanded by RangeList and merged
    ''' with PntLst by Merge, then compressed again. For example, if Merge adds 4 and 7 to "1-3",
    ''' RangeString gives "1-4,7".
    ''' </summary>
    Public Sub GroupPointsAdd(ByVal GrpNam As String, ByVal PntLst As List(Of String))
        If GrpNam <> "_All Points" Then
            If PntLst.Count > 0 Then
                Dim UsNam As Boolean = MapDefault.PntUseNam
                Dim GrpId As ObjectId = GroupObjectId(GrpNam)
                If GrpId.IsValid Then
                    Dim PntGrp As PointGroup = GrpId.GetObject(OpenMode.ForWrite)
                    Dim StdQry As StandardPointGroupQuery = PntGrp.GetQuery
                    Dim GrpRng As String = IIf(UsNam, StdQry.IncludeNames,
                                               StdQry.IncludeNumbers)
                    If GrpRng.Length = 0 Then
                        GrpRng = RangeString(PntLst)
                    Else
                        Dim GrpLst As List(Of String) = RangeList(GrpRng)
                        Merge(GrpLst, PntLst, False)
                        GrpRng = RangeString(GrpLst)
                    End If
                    If UsNam Then
                        StdQry.IncludeNames = GrpRng
                    Else
                        StdQry.IncludeNumbers = GrpRng
                    End If
                    PntGrp.SetQuery(StdQry)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes points by adding them to the group's exclude list, not by cutting them from the
    ''' include list. With an empty ExcludeNumbers, deleting {"5"} gives "5", and later deletions
    ''' are appended to the expanded existing range.
    ''' </summary>
    Public Sub GroupPointsDelete(ByVal GrpNam As String, ByVal PntLst As List(Of String))
        If GrpNam <> "_All Points" Then
            If PntLst.Count > 0 Then
                Dim GrpOid As ObjectId = GroupObjectId(GrpNam)
                If GrpOid.IsValid Then
                    Dim UsNam As Boolean = MapDefault.PntUseNam
                    Dim PntGrp As PointGroup = GrpOid.GetObject(OpenMode.ForWrite)
                    Dim StdQry As StandardPointGroupQuery = PntGrp.GetQuery
                    Dim GrpRng As String = IIf(UsNam, StdQry.ExcludeNames,
                                               StdQry.ExcludeNumbers)
                    Dim GrpLst As List(Of String) = RangeList(GrpRng)
                    For Each PntNam As String In PntLst
                        GrpLst.Add(PntNam)
                    Next
                    If GrpLst.Count > 0 Then
                        GrpRng = RangeString(GrpLst)
                    Else
                        GrpRng = ""
                    End If
                    If UsNam Then
                        StdQry.ExcludeNames = GrpRng
                    Else
                        StdQry.ExcludeNumbers = GrpRng
                    End If
                    PntGrp.SetQuery(StdQry)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces the include list for the current identity mode with PntLst and clears the matching
    ''' exclude list, so the group ends up holding exactly those points. The other mode's lists are
    ''' left alone.
    ''' </summary>
    Public Sub GroupPointsSet(ByVal GrpNam As String, ByVal PntLst As List(Of String))
        If GrpNam <> "_All Points" Then
            Dim GrpOid As ObjectId = GroupObjectId(GrpNam)
            If GrpOid.IsValid Then
                Dim PntGrp As PointGroup = GrpOid.GetObject(OpenMode.ForWrite)
                Dim PngQry As StandardPointGroupQuery = PntGrp.GetQuery
                Dim TmpStr As String = RangeString(PntLst)
                If MapDefault.PntUseNam Then
                    PngQry.ExcludeNames = ""
                    PngQry.IncludeNames = TmpStr
                Else
                    PngQry.ExcludeNumbers = ""
                    PngQry.IncludeNumbers = TmpStr
                End If
                PntGrp.SetQuery(PngQry)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the group's actual members and returns either their names or their numbers compressed
    ''' into range text, as the identity mode chooses. Empty names and zero numbers are left out.
    ''' </summary>
    Public Function GroupRange(ByVal GrpNam As String) As String
        Dim GrpRng As String = ""
        Dim GrpOid As ObjectId = GroupObjectId(GrpNam)
        If GrpOid.IsValid Then
            Dim AlpLst As New List(Of String)
            Dim NumLst As New List(Of String)
            Dim CogCpc As CogoPointCollection = ActiveDocument.CogoPoints
            Dim PntGrp As PointGroup = GrpOid.GetObject(OpenMode.ForRead)
            For Each PntNum As UInteger In PntGrp.GetPointNumbers
                Dim PntOid As ObjectId = CogCpc.GetPointByPointNumber(PntNum)
                Dim PntCgo As CogoPoint = PntOid.GetObject(OpenMode.ForRead)
                If PntCgo.PointName.Length > 0 Then AlpLst.Add(PntCgo.PointName)
                If PntCgo.PointNumber > 0 Then NumLst.Add(PntCgo.PointNumber.ToString)
            Next
            If MapDefault.PntUseNam Then
                GrpRng = RangeString(AlpLst)
            Else
                GrpRng = RangeString(NumLst)
            End If
        End If
        Return GrpRng
    End Function
    ''' <summary>
    ''' Renames only when the old group exists and no group, in any case, already uses the new name.
    ''' </summary>
    Public Function GroupRename(ByVal OldNam As String, ByVal NewNam As String) As Boolean
        Dim Renamed As Boolean = False
        Dim OldPgp As ObjectId = GroupObjectId(OldNam)
        Dim NewPgp As ObjectId = GroupObjectId(NewNam)
        If OldPgp.IsValid AndAlso NewPgp.IsNull Then
            Dim PntGrp As PointGroup = OldPgp.GetObject(OpenMode.ForWrite)
            PntGrp.Name = NewNam
            Renamed = True
        End If
        Return Renamed
    End Function
    ''' <summary>
    ''' Numeric point names are gathered as integers and compressed into runs, and non-numeric names
    ''' follow in sorted order. Names 3,1,2,7,"A" sort to 1,2,3,7. Run 1-3 closes at 7, giving
    ''' "1-3,7", and then ",A" is appended. A repeated number does not continue a run, so 1,1 gives
    ''' "1,1".
    ''' </summary>
    Public Function RangeString(ByVal PntLst As List(Of CogoPoint)) As String
        Dim RngTxt As String = ""
        Dim RngInd As New List(Of Integer)
        Dim RngStr As New List(Of String)
        If PntLst Is Nothing = False Then
            For Each PntTmp As CogoPoint In PntLst
                If IsNumeric(PntTmp.PointName) Then
                    ' CUInt throws on a negative or overflowing numeric name before CInt is
                    ' reached.
                    RngInd.Add(CInt(CUInt(PntTmp.PointName)))
                Else
                    RngStr.Add(PntTmp.PointName)
                End If
            Next
            RngInd.Sort()
            Dim Chk As Boolean
            Dim NxtInt As String = ""
            Dim LasInt As String = ""
            For RngNxt As Integer = 0 To RngInd.Count - 1
                NxtInt = RngInd.Item(RngNxt)
                If IsValid(LasInt) Then
                    If CInt(NxtInt) = CInt(LasInt) + 1 Then
                        Chk = True
                    Else
                        If Chk Then RngTxt &= "-" & LasInt
                        RngTxt &= "," & NxtInt
                        Chk = False
                    End If
                End If
                LasInt = NxtInt
                If RngTxt = "" Then RngTxt = NxtInt
            Next
            If Chk Then RngTxt &= "-" & LasInt
            If RngStr.Count > 0 Then
                RngStr.Sort()
                For Each NamTmp As String In RngStr
                    RngTxt &= IIf(RngTxt.Length > 0, ",", "")
                    RngTxt &= NamTmp
                Next
            End If
        End If
        Return RngTxt
    End Function
    ''' <summary>
    ''' Sorts with SortNumericAlpha, then collapses consecutive numeric items into "first-last". A
    ''' text item ends any open run and is appended by itself. If the order is 5,6,7,9,B, the result
    ''' is "5-7,9,B".
    ''' </summary>
    Public Function RangeString(ByVal PntLst As List(Of String)) As String
        Dim RngTxt As String = ""
        Dim LasUdp As String = ""
        Dim Chk As Boolean = False
        SortNumericAlpha(PntLst)
        For Each NxtUdp As String In PntLst
            If IsValid(LasUdp) Then
                If IsNumeric(LasUdp) AndAlso IsNumeric(NxtUdp) Then
                    If ToInteger(NxtUdp) = ToInteger(LasUdp) + 1 Then
                        Chk = True
                    Else
                        If Chk Then RngTxt &= "-" & LasUdp
                        RngTxt &= "," & NxtUdp
                        Chk = False
                    End If
                Else
                    If Chk Then RngTxt &= "-" & LasUdp
                    RngTxt &= "," & NxtUdp
                    Chk = False
                End If
            End If
            LasUdp = NxtUdp
            If RngTxt = "" Then RngTxt = NxtUdp
        Next
        If Chk Then RngTxt &= "-" & LasUdp
        Return RngTxt
    End Function
    ''' <summary>
    ''' The list is sorted in place, which also reorders the caller's list. LasInt starting at -1
    ''' means no previous value. {4,2,3,9} sorts to 2,3,4,9 and gives "2-4,9".
    ''' </summary>
    Public Function RangeString(ByVal PntLst As List(Of Integer)) As String
        Dim RngTxt As String = ""
        Dim LasInt As Integer = -1
        Dim Chk As Boolean = False
        PntLst.Sort()
        For Each NxtInt As Integer In PntLst
            If LasInt > -1 Then
                If NxtInt = LasInt + 1 Then
                    Chk = True
                Else
                    If Chk Then RngTxt &= "-" & LasInt
                    RngTxt &= "," & NxtInt
                    Chk = False
                End If
            End If
            LasInt = NxtInt
            If RngTxt = "" Then RngTxt = CStr(NxtInt)
        Next
        If Chk Then RngTxt &= "-" & LasInt
        Return RngTxt
    End Function
    ''' <summary>
    ''' Inverse of RangeString: "1-3,5,A" expands to 1,2,3,5,A, and duplicates are dropped. An item
    ''' with numbers on both sides of "-" is read as a numeric range; any other item, such as the
    ''' name "TP-1", is kept as it is.
    ''' </summary>
    Public Function RangeList(ByVal RngStr As String) As List(Of String)
        Dim RngLst As New List(Of String)
        If IsValid(RngStr) Then
            Dim TmpLst As New List(Of String)
            Dim RngSpl() As String = Split(RngStr, ",")
            For SplNum As Integer = 0 To UBound(RngSpl)
                ' An item is expanded only when the text on both sides of its first "-" is
                ' numeric. "5-" leaves an empty right side and so is kept as text. For "1-2-3"
                ' only 1 and 2 are used.
                If InStr(RngSpl(SplNum), "-") AndAlso IsNumeric(Split(RngSpl(SplNum), "-")(0)) AndAlso IsNumeric(Split(RngSpl(SplNum), "-")(1)) Then
                        Dim RngBeg As Integer = Nothing
                    Dim RngEnd As Integer = Nothing
                    Dim PntDas() As String = Split(RngSpl(SplNum), "-")
                    RngBeg = CInt(PntDas(0))
                    RngEnd = CInt(PntDas(1))
                    ' Both ends must be positive. A range such as "0-3" adds nothing, and a
                    ' reversed range such as "9-3" also adds nothing because the loop runs zero
                    ' times.
                    If RngBeg > 0 And RngEnd > 0 Then
                        For RngNum As Integer = RngBeg To RngEnd
                            Dim PntNum As String = RngNum.ToString
                            If TmpLst.Contains(PntNum) = False Then
                                TmpLst.Add(PntNum)
                            End If
                        Next
                    End If
                Else
                    If TmpLst.Contains(RngSpl(SplNum)) = False Then
                        TmpLst.Add(RngSpl(SplNum))
                    End If
                End If
            Next
            RngLst.AddRange(TmpLst.ToArray)
        End If
        ' The whole result is sorted with SortNumericAlpha, so expanded ranges and text items come
        ' out in one combined order.
        SortNumericAlpha(RngLst)

        Return RngLst
    End Function
    ''' <summary>
    ''' Copies identity in the current mode, together with coordinates, both descriptions, ObjectId,
    ''' layer and every point UDP value, and marks the record valid.
    ''' </summary>
    Public Function Cogo2Survey(ByVal CogPnt As CogoPoint) As SurveyPoint
        Dim SvyPnt As New SurveyPoint
        If MapDefault.PntUseNam Then
            SvyPnt.Point = CogPnt.PointName.ToString
        Else
            SvyPnt.Point = CogPnt.PointNumber.ToString
        End If
        SvyPnt.Northing = CogPnt.Northing
        SvyPnt.Easting = CogPnt.Easting
        ' An elevation that is NaN or at or below -32000 is not copied, so the SurveyPoint keeps
        ' its own default elevation.
        If Double.IsNaN(CogPnt.Elevation) = False AndAlso CogPnt.Elevation > -32000 Then
            SvyPnt.Elevation = CogPnt.Elevation
        End If
        SvyPnt.RawDescription = CogPnt.RawDescription
        SvyPnt.FullDescription = CogPnt.FullDescription
        SvyPnt.ObjectId = CogPnt.ObjectId
        SvyPnt.Layer = CogPnt.Layer
        SvyPnt.IsValid = True
        SvyPnt.Extended = Extended(CogPnt)
        Return SvyPnt
    End Function
    ''' <summary>
    ''' Case-insensitive linear search over the drawing's groups. It returns ObjectId.Null when
    ''' nothing matches, which callers test with IsNull or IsValid.
    ''' </summary>
    Private Function GroupObjectId(ByVal GrpNam As String) As ObjectId
        Dim GrpOid As ObjectId = ObjectId.Null
        For Each PntGrpId As ObjectId In ActiveDocument.PointGroups
            Dim PntGrp As PointGroup = PntGrpId.GetObject(OpenMode.ForRead)
            If PntGrp.Name.ToUpper = GrpNam.ToUpper Then
                GrpOid = PntGrpId
                Exit For
            End If
        Next
        Return GrpOid
    End Function
    ''' <summary>
    ''' Maps a sortable key to the list index of the first point with that key. Numeric points are
    ''' zero-padded to ten digits so the SortedDictionary's text order matches numeric order: "7"
    ''' becomes "0000000007" and sorts before "0000000012". Later duplicates are ignored.
    ''' </summary>
    Public Function NameIndex(ByVal PntLst As List(Of SurveyPoint)) As SortedDictionary(Of String, Integer)
        Dim NamInd As New SortedDictionary(Of String, Integer)
        For NamNxt As Integer = 0 To PntLst.Count - 1
            Dim SvyTmp As SurveyPoint = PntLst.Item(NamNxt)
            Dim SvyNam As String = ""
            If IsNumeric(SvyTmp.Point) Then
                SvyNam = Format(Val(SvyTmp.Point), "0000000000")
            Else
                SvyNam = SvyTmp.Point
            End If
            If NamInd.ContainsKey(SvyNam) = False Then NamInd.Add(SvyNam, NamNxt)
        Next
        Return NamInd
    End Function
    ''' <summary>
    ''' Compares numerically only when both identifiers are numeric. Otherwise it compares them as
    ''' strings, so "10" against "A" is a string comparison. Returns -1 when the first is smaller
    ''' and 1 in every other case, equal values included.
    ''' </summary>
    Public Function SvyPntComp(ByVal PntOne As SurveyPoint, ByVal PntTwo As SurveyPoint) As Integer
        Dim SrtVal As Integer
        If IsNumeric(PntOne.Point) AndAlso IsNumeric(PntTwo.Point) Then
            If ToInteger(PntOne.Point) < ToInteger(PntTwo.Point) Then
                SrtVal = -1
            Else
                SrtVal = 1
            End If
        Else
            If PntOne.Point < PntTwo.Point Then
                SrtVal = -1
            Else
                SrtVal = 1
            End If
        End If
        Return SrtVal
    End Function
    ''' <summary>
    ''' Returns one "Classification|Name" entry for every point UDP defined in the drawing, holding
    ''' this point's value as text and an empty string when it has none. Boolean, double,
    ''' enumeration, integer and string UDPs are read; any other kind stays empty.
    ''' </summary>
    Public Function Extended(ByVal CogPnt As CogoPoint) As Dictionary(Of String, String)
        Dim hasExt As New Dictionary(Of String, String)
        If ActiveDocument.PointUDPs.Count > 0 Then ' is going to be extended data
            For Each UdpTmp As UDP In ActiveDocument.PointUDPs
                If UdpTmp Is Nothing = False Then
                    Dim TmpStr As String = ""
                    ' The runtime type name is matched by suffix and the value is read through a
                    ' cast. Any exception while reading leaves TmpStr empty instead of stopping
                    ' the loop.
                    Dim CMprty As String = UdpTmp.GetType.ToString
                    ' write out class name in case this has been saved in as 2011 drawing and code did not recognize these types
                    If CMprty.EndsWith("UDPBoolean") Then
                        Try
                            Dim PntUdp As UDPBoolean = CType(UdpTmp, UDPBoolean)
                            TmpStr = CogPnt.GetUDPValue(PntUdp).ToString
                        Catch ex As Exception
                        End Try
                    ElseIf CMprty.EndsWith("UDPDouble") Then
                        Try
                            Dim PntUdp As UDPDouble = CType(UdpTmp, UDPDouble)
                            Dim DblVal As Double = CogPnt.GetUDPValue(PntUdp)
                            ' A NaN double is reported as "0".
                            DblVal = IIf(Double.IsNaN(DblVal), 0.0, DblVal)
                            TmpStr = DblVal.ToString
                        Catch ex As Exception
                        End Try
                    ElseIf CMprty.EndsWith("UDPEnumeration") Then
                        Try
                            Dim PntUpd As UDPEnumeration = CType(UdpTmp, UDPEnumeration)
                            TmpStr = CogPnt.GetUDPValue(PntUpd).ToString
                        Catch ex As Exception
                        End Try
                    ElseIf CMprty.EndsWith("UDPInteger") Then
                        Try
                            Dim pntUdp As UDPInteger = CType(UdpTmp, UDPInteger)
                            TmpStr = CogPnt.GetUDPValue(pntUdp).ToString
                        Catch ex As Exception
                        End Try
                    ElseIf CMprty.EndsWith("UDPString") Then
                        Try
                            Dim PntUdp As UDPString = CType(UdpTmp, UDPString)
                            TmpStr = CogPnt.GetUDPValue(PntUdp)
                        Catch ex As Exception
                        End Try
                    End If
                    Dim FulNam As String = UdpTmp.ClassificationName & "|" & UdpTmp.Name
                    ' When two UDPs share a full name, non-empty values are joined with " & ".
                    ' Values "" and "4.2" give "4.2", and values "1.5" and "4.2" give "1.5 & 4.2".
                    If hasExt.ContainsKey(FulNam) = False Then
                        hasExt.Add(FulNam, TmpStr)
                    Else
                        If IsValid(TmpStr) Then
                            Dim TmpVal As String = hasExt(FulNam)
                            If IsValid(TmpVal.Trim) Then
                                TmpVal = TmpVal & " & " & TmpStr
                            Else
                                TmpVal = TmpStr
                            End If
                            hasExt(FulNam) = TmpVal
                        End If
                    End If

                End If
            Next UdpTmp
        End If
        Return hasExt
    End Function
    ''' <summary>
    ''' Result of SelectPoint. PntNam is the typed number, the nearest point's identifier or
    ''' "&lt;Pick&gt;", and ValPik becomes True once a location has been chosen. PntOid stays null
    ''' when no COGO point was found.
    ''' </summary>
    Public Structure PickPoint
        Dim PntNam As String
        Dim PntLoc As Point3d
        Dim PntOid As ObjectId
        Dim ValPik As Boolean
    End Structure

    ''' <summary>
    ''' One record of the auto format table. The fields are the eight values that follow the
    ''' identifier in each file line, read and written by AutoFormatRead and AutoFormatWrite.
    ''' </summary>
    Public Structure PointFormat
        Dim VisSta, InsLay, InsCol, PntLay, ElvLay, DesLay As String
        Dim RotAng, SclFac As Double
    End Structure
End Module
