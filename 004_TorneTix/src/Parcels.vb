' Reads and writes Civil 3D sites and parcels that callers name with a "Site | Parcel" string.
' Most lookups split that string at the bar, match the site name and then the parcel name without
' regard to case, and open objects from the active document. Details, Dictionary and List instead
' read through the database's top transaction, so a transaction must already be open when they are
' called. CollectLabels gathers parcel segment label text and replaces course tags such as C1 or
' L3 with values read from segment tables, which ToDataTable turns into DataTables. GetData,
' GetExtended and SetExtended fill a ParcelInfo record and read or write property-set values, and
' AddPolyline turns a polyline into a new parcel through the COM interface.
Imports System.Collections.Specialized

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.Aec.ApplicationServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Imports Autodesk.Aec.DatabaseServices
Imports Autodesk.Aec.PropertyData.DatabaseServices

Imports DotNetSupp
Imports SupExtEditor
Imports SupExtPoint3d
Imports SupExtDictionary
Imports SupExtDatabase
Imports SupExtPoints2d
Imports SupExtPolyline
Imports SupExtCurve
Imports SupExtColor

Public Module Parcels
    Private Const DatAid As String = "DSPS_EXTDATA"
    Public Function AddByName(ParNam As String, Optional ParDes As String = "") As Boolean
        AddByName = False
    End Function
    Public Function AddPolyline(ParNam As String, PlnOid As ObjectId, Optional ParDes As String = "") As ObjectId

        'Initialize
        AddPolyline = ObjectId.Null

        'Variables
        Dim ParNms As String = ParNam.Replace(" | ", "|")
        ' Turns "Site | Parcel" into a two-item list: "North | Lot 12" becomes "North|Lot 12" and
        ' then {"North", "Lot 12"}. A name with no bar gives a single item, which then serves as
        ' both the site name and the parcel name. Only the first two items are ever used.
        Dim ParNam1 As List(Of String) = New List(Of String)(ParNms.Split("|"c))
        Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
        ' The site id for the first name part comes from CivCommon.AddSite.
        Dim SitOid As ObjectId = CivCommon.AddSite(ActDoc, ParNam1(0))
        Dim SitObj As Site = SitOid.GetObject(OpenMode.ForWrite)
        ' Snapshot of the site's parcel ids before the add, so the new parcel can be found
        ' afterwards as the id that was not there before.
        Dim SegIds As ObjectIdCollection = SitObj.GetParcelIds
        Dim ComObj As Object = SitObj.AcadObject
        Dim PlnObj As Polyline = PlnOid.GetObject(OpenMode.ForWrite)
        Dim CadPln As Object = PlnObj.AcadObject

        'Try to get the parcel id from the command
        Dim RetVal As Object = ComObj.ParcelSegments.AddFromEntity(CadPln, False)
        Dim SegIds1 As ObjectIdCollection = SitObj.GetParcelIds
        ' The new parcel is looked for first at the end of the id list, then at the start, and
        ' finally by scanning for the first id missing from the snapshot. If every id was already
        ' present, the result stays ObjectId.Null and no naming is done.
        If SegIds1.Count > 0 AndAlso Not SegIds.Contains(SegIds1(SegIds1.Count - 1)) Then
            AddPolyline = SegIds1(SegIds1.Count - 1)
        ElseIf SegIds1.Count > 0 AndAlso Not SegIds.Contains(SegIds1(0)) Then
            AddPolyline = SegIds1(0)
        Else
            For Each SegIdTst As ObjectId In SegIds1
                If Not SegIds.Contains(SegIdTst) Then
                    AddPolyline = SegIdTst
                    Exit For
                End If
            Next
        End If

        'Parcel id was found
        If AddPolyline.IsValid Then
            Dim SegObj As Parcel = AddPolyline.GetObject(OpenMode.ForWrite)
            ' With one name part the parcel takes that name, with two it takes the second part,
            ' and with three or more its name is left as it is. The description is always written.
            If ParNam1.Count = 1 Then SegObj.Name = ParNam1(0)
            If ParNam1.Count = 2 Then SegObj.Name = ParNam1(1)
            SegObj.Description = ParDes
        End If

    End Function
    Public Function DescGet(ParNam As String) As String
        DescGet = ""
        ' TransPush and TransPop bracket the lookup, and the Finally block makes sure the pop runs
        ' even when the lookup throws.
        TransPush(ActEdt)
        Try

        'Variables
        Dim ParNms As String = ParNam.Replace(" | ", "|")
        ' Same site/parcel split as in AddPolyline.
        Dim ParNam1 As List(Of String) = New List(Of String)(ParNms.Split("|"c))
        Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
        For Each SitOid As ObjectId In ActDoc.GetSiteIds
            Dim SitObj As Site = SitOid.GetObject(OpenMode.ForRead)
            ' Exit For below leaves only the parcel loop, so if a later site has the same name and
            ' a parcel of the same name, its description replaces the earlier one. The result is
            ' an empty string when nothing matches.
            If SitObj.Name.ToUpper = ParNam1(0).ToUpper Then
                For Each ParOid As ObjectId In SitObj.GetParcelIds
                    Dim ParObj As Parcel = ParOid.GetObject(OpenMode.ForRead)
                    ' Math.Min(1, Count - 1) picks index 1 when two parts were given and index 0
                    ' when only one was, so "North" looks for a parcel named "North" inside site
                    ' "North".
                    If ParObj.Name.ToUpper = ParNam1(Math.Min(1, ParNam1.Count - 1)).ToUpper Then
                        DescGet = ParObj.Description
                        Exit For
                    End If
                Next
            End If
        Next

        Finally
        TransPop(ActEdt)
        End Try
    End Function
    Public Function DescPut(ParNam As String, NewDes As String) As Boolean
        DescPut = False
    End Function
    Public Function CollectLabels() As List(Of PntLabType)
        CollectLabels = New List(Of PntLabType)

        'No labels yet
        EchoString(ActEdt, "DS> Collecting Boundary Labels ... ", False)
        ' Lets the editor message show before the selection and the explode work start.
        DoEvents()

        'No labels at all ?
        Dim SelTyp As List(Of TypedValue) = New List(Of TypedValue)
        SelTyp.Add(New TypedValue(DxfCode.Start, "AECC_PARCEL_SEGMENT_LABEL"))
        Dim SelFil As SelectionFilter = New SelectionFilter(SelTyp.ToArray)
        ' Selects every parcel segment label in the drawing by its DXF entity type. When nothing
        ' matches, Value is Nothing and the function returns an empty list.
        Dim TypRes As PromptSelectionResult = ActEdt.SelectAll(SelFil)

        'Collect labels
        If Not TypRes.Value Is Nothing Then

            'Variables
            Dim ObjLst As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
            Dim ObjOids As ObjectIdCollection = New ObjectIdCollection(TypRes.Value.GetObjectIds)
            ' The transaction below is never committed, so it is aborted when its Using block ends
            ' and no change to the opened labels is kept.
            Dim ActDbs As Database = Application.DocumentManager.MdiActiveDocument.Database

            'Start a new transaction and get the label
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                'Loop through all labels
                For Each LabOid As ObjectId In ObjOids

                    'Get some data for the label
                    Dim LabObj As GeneralSegmentLabel = LabOid.GetObject(OpenMode.ForWrite)
                    Dim LabInf As AnchorInfo = LabObj.AnchorInfo
                    Dim LabPnt As PntLabType = Nothing
                    ' The label's anchor location becomes the point stored with its text.
                    LabPnt.PntLoc = LabInf.Location

                    'Explode label block
                    LabPnt.LabStr = ""
                    Dim BlkAtr As DBObjectCollection = New DBObjectCollection
                    LabObj.Explode(BlkAtr)
                    ' Only the first exploded object is used, and it is cast to a block reference.
                    ' A label that explodes into nothing is left out of the result entirely.
                    If BlkAtr.Count > 0 Then
                        Using BlkRef As BlockReference = CType(BlkAtr(0), BlockReference)

                            'Loop through block elements
                            Dim RefAtr As New DBObjectCollection
                            BlkRef.Explode(RefAtr)
                            For Each RefObj As Object In RefAtr
                                If TypeOf (RefObj) Is MText Then
                                    Dim TxtStr As String = CType(RefObj, MText).Text
                                    TxtStr = StripDouble(TxtStr).Trim
                                    ' Text that reads like a bearing, starting with N or S and
                                    ' ending with E or W, loses its spaces, so "N 45°30' E"
                                    ' becomes "N45°30'E".
                                    If (TxtStr.StartsWith("N") Or TxtStr.StartsWith("S")) AndAlso _
                                    (TxtStr.EndsWith("E") Or TxtStr.EndsWith("W")) Then
                                        TxtStr = TxtStr.Replace(" ", "")
                                    End If
                                    TxtStr = TxtStr.Replace(vbCrLf, " ")
                                    ' Pads single-digit degrees to two digits so bearings match
                                    ' the table values, which get the same treatment further down.
                                    TxtStr = TxtStr.Replace("N0°", "N00°")
                                    TxtStr = TxtStr.Replace("S0°", "S00°")
                                    ' Pieces longer than one character are joined with a single
                                    ' space between them. A lone apostrophe is followed by a
                                    ' space, and any other single character is appended with no
                                    ' space at all.
                                    If TxtStr.Length > 1 Then
                                        LabPnt.LabStr &= IIf((LabPnt.LabStr.Length > 0), " ", "")
                                        LabPnt.LabStr &= TxtStr
                                    ElseIf TxtStr = "'" Then
                                        LabPnt.LabStr &= TxtStr & " "
                                    Else
                                        LabPnt.LabStr &= TxtStr
                                    End If
                                End If
                                ' Exploded pieces are new objects that are never added to the
                                ' database, so every piece is disposed, whether or not it is
                                ' MText.
                                RefObj.Dispose()
                            Next

                        End Using

                        'Get rid of leading and trailing spaces
                        LabPnt.LabStr = LabPnt.LabStr.Trim

                        'Can a course number be retrieved from the label ?
                        If LabPnt.LabStr.StartsWith("C") Or LabPnt.LabStr.StartsWith("L") Then
                            Dim CouNum As String = LabPnt.LabStr.Substring(1)
                            If IsNumeric(CouNum) Then ObjLst.Add(LabPnt.LabStr, CollectLabels.Count)
                        End If

                        'Done
                        CollectLabels.Add(LabPnt)
                    End If

                Next

                'Get extended data
                If ObjLst.Count > 0 Then

                    'Variables
                    Dim Bearin As Boolean = False
                    Dim CogLst As List(Of Point2d) = New List(Of Point2d)
                    Dim PntLst As List(Of PntLabType) = New List(Of PntLabType)
                    Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument

                    'Get the Oids of the parcel segment tables
                    Dim ColOid As ObjectIdCollection = ActDoc.GetParcelSegmentTableIds
                    Dim SrcDgd As List(Of String) = _
                        New List(Of String)(New String() {"BEARING", "DISTANCE", "LENGTH"})
                    For Each StyOid As ObjectId In ColOid

                        'Extract the parcel table
                        Dim TblObj As ParcelSegmentTable = ActTrn.GetObject(StyOid, OpenMode.ForRead)

                        'Convert to data table
                        Dim DatTbl As DataTable = ToDataTable(TblObj)

                        'Pick up data
                        For Each ObjPar As KeyValuePair(Of String, Integer) In ObjLst

                            'Loop through all records
                            For RowIdx As Integer = 0 To DatTbl.Rows.Count - 1
                                Dim DatRow As DataRow = DatTbl.Rows(RowIdx)

                                'Get data when found
                                If DatRow(0) = ObjPar.Key Then

                                    'Save bearing and length
                                    Dim Course As String = ""
                                    ' For curves, any column whose name contains LENGTH, DELTA or
                                    ' RADIUS is added in column order, giving text such as
                                    ' "L=25.00 D=12°00'00\" R=120.00".
                                    If ObjPar.Key.StartsWith("C") Then
                                        For ColIdx As Integer = 1 To DatTbl.Columns.Count - 1
                                            Dim ColNam As String = DatTbl.Columns(ColIdx).ColumnName.ToUpper
                                            If ColNam.Contains("LENGTH") Then
                                                Course &= IIf(IsValid(Course), " ", "")
                                                Course &= "L=" & DatRow(ColIdx)
                                            ElseIf ColNam.Contains("DELTA") Then
                                                Course &= IIf(IsValid(Course), " ", "")
                                                Course &= "D=" & DatRow(ColIdx)
                                            ElseIf ColNam.Contains("RADIUS") Then
                                                Course &= IIf(IsValid(Course), " ", "")
                                                Course &= "R=" & DatRow(ColIdx)
                                            End If
                                        Next
                                    ElseIf ObjPar.Key.StartsWith("L") Then
                                        Dim Bear1 As String = ""
                                        Dim Lngth As String = ""
                                        For ColIdx As Integer = 1 To DatTbl.Columns.Count - 1
                                            Dim ColNam As String = DatTbl.Columns(ColIdx).ColumnName.ToUpper
                                            If ColNam.Contains("BEARING") Then
                                                Bear1 = StripSpaces(DatRow(ColIdx).ToString)
                                                Bear1 = Bear1.Replace("N0°", "N00°")
                                                Bear1 = Bear1.Replace("S0°", "S00°")
                                            ElseIf ColNam.Contains("LENGTH") Then
                                                Lngth = StripSpaces(DatRow(ColIdx).ToString)
                                            End If
                                        Next
                                        If IsValid(Bear1) AndAlso IsValid(Lngth) Then
                                            Course = StripSpaces(Bear1) & " " & StripSpaces(Lngth)
                                        End If
                                    End If

                                    'Save the label
                                    Dim ParLbl As PntLabType = Nothing
                                    ' The label keeps its original location and only its text is
                                    ' replaced.
                                    ParLbl.PntLoc = CollectLabels(ObjPar.Value).PntLoc
                                    ParLbl.LabStr = Course.Trim
                                    CollectLabels(ObjPar.Value) = ParLbl

                                End If
                            Next
                        Next
                    Next
                End If
            End Using
        End If

        'Make parcel labels like the text
        Dim BasTxt As List(Of String)
        For LblIdx As Integer = 0 To CollectLabels.Count - 1
            Dim ChgPnt As Boolean = False
            Dim LblLoc As Point3d = CollectLabels(LblIdx).PntLoc
            Dim LblTxt As String = CollectLabels(LblIdx).LabStr
            BasTxt = New List(Of String)(LblTxt.Split(" "c))
            ' A two-word label made of a number followed by a bearing is reordered, so "125.50
            ' N45°30'E" becomes "N45°30'E 125.50". This gives the same bearing-then-length order
            ' that table lookups produce.
            If BasTxt.Count = 2 AndAlso IsNumeric(BasTxt(0)) Then
                If BasTxt(1).StartsWith("N") OrElse BasTxt(1).StartsWith("S") Then
                    LblTxt = BasTxt(1) & " " & BasTxt(0)
                    ChgPnt = True
                End If
            End If
            If ChgPnt Then
                Dim LblNew As PntLabType = Nothing
                LblNew.PntLoc = LblLoc
                LblNew.LabStr = LblTxt
                CollectLabels(LblIdx) = LblNew
            End If
        Next

        'Done
        EchoString(ActEdt, "DS> Collecting Boundary Labels ... Done.", True)
        DoEvents()

    End Function
    Public Function Delete(ParNam As String, Optional DelObj As Boolean = False) As Boolean
        Delete = False
    End Function
    Public Function Details() As List(Of ParcelInfo)
        Details = New List(Of ParcelInfo)
        Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim ActDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' TopTransaction is Nothing unless a transaction is already open, so callers must start
        ' one before calling.
        Dim ActTrn As Transaction = ActDbs.TransactionManager.TopTransaction
        For Each SitOid As ObjectId In ActDoc.GetSiteIds

            'Process all sites
            Dim SitObj As Site = ActTrn.GetObject(SitOid, OpenMode.ForRead)
            ' Sites whose names start with "{" or end with "}" are skipped here and in Dictionary
            ' and List.
            If Not SitObj.Name.StartsWith("{") AndAlso Not SitObj.Name.EndsWith("}") Then
                For Each ParOid As ObjectId In SitObj.GetParcelIds

                    'Process all parcels
                    Dim ParObj As Parcel = ActTrn.GetObject(ParOid, OpenMode.ForRead)
                    Dim ExtObj As ParcelInfo = Nothing
                    ExtObj.AreVal = ParObj.Area
                    ExtObj.CenPnt = ParObj.Centroid
                    ExtObj.DesVal = ParObj.Description
                    ExtObj.ObjOid = ParObj.ObjectId
                    ExtObj.ParNam = ParObj.Name
                    ' The perimeter comes from Length2D. Details fills no address, label point,
                    ' number, tax id or colors.
                    ExtObj.PerVal = Length2D(ParObj)
                    Dim BasObj As Autodesk.AutoCAD.DatabaseServices.Entity = ParObj.BaseCurve
                    ' A 3D polyline base curve is converted to a 2D Polyline, and any other base
                    ' curve is stored as it is.
                    If TypeOf (BasObj) Is Polyline3d Then ExtObj.PlnObj = SupExtPolyline.ToPolyline(CType(BasObj, Polyline3d)) Else ExtObj.PlnObj = BasObj
                    ExtObj.ClkWis = Clockwise(ExtObj.PlnObj)
                    ExtObj.SitNam = SitObj.Name
                    ExtObj.ValPar = True
                    Details.Add(ExtObj)

                Next
            End If
        Next
    End Function
    Public Function Dictionary() As Dictionary(Of String, ObjectId)
        Dictionary = New Dictionary(Of String, ObjectId)
        Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim ActDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim ActTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.TopTransaction
        For Each SitOid As ObjectId In ActDoc.GetSiteIds

            'Process all sites
            Dim SitObj As Site = ActTrn.GetObject(SitOid, OpenMode.ForRead)
            If Not SitObj.Name.StartsWith("{") AndAlso Not SitObj.Name.EndsWith("}") Then
                For Each ParOid As ObjectId In SitObj.GetParcelIds
                    Dim ParObj As Parcel = ActTrn.GetObject(ParOid, OpenMode.ForRead)
                    ' Keys use the same "Site | Parcel" form that the name-based lookups accept.
                    ' Dictionary.Add raises an exception if one site holds two parcels with the
                    ' same name.
                    Dictionary.Add(SitObj.Name & " | " & ParObj.Name, ParObj.ObjectId)
                Next
            End If
        Next
    End Function
    Public Sub HighLight(ParNam As String, ShoLit As Boolean)

    End Sub
    Public Function Extents(ParNam As String) As Extents3d
        Dim ObjExt As Extents3d = New Extents3d
        Return ObjExt
    End Function
    Public Function List() As List(Of String)
        List = New List(Of String)
        Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim ActDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim ActTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.TopTransaction
        For Each SitOid As ObjectId In ActDoc.GetSiteIds

            'Process all sites
            Dim SitObj As Site = ActTrn.GetObject(SitOid, OpenMode.ForRead)
            If Not SitObj.Name.StartsWith("{") AndAlso Not SitObj.Name.EndsWith("}") Then
                Dim ParLst As List(Of String) = New List(Of String)
                For Each ParOid As ObjectId In SitObj.GetParcelIds
                    Dim ParObj As Parcel = ActTrn.GetObject(ParOid, OpenMode.ForRead)
                    ParLst.Add(ParObj.Name)
                Next
                ' Parcel names are sorted within each site, and then the combined list is sorted
                ' again, so the final order comes from the second sort.
                SortNumericAlpha(ParLst)
                For Each ParStr As String In ParLst
                    List.Add(SitObj.Name & " | " & ParStr)
                Next
            End If
        Next
        SortNumericAlpha(List)
    End Function
    Public Function ObjectAdd(ParNam As String, AddOid As ObjectId) As Boolean
        ObjectAdd = False
    End Function
    Public Function ObjectList(ParNam As String) As List(Of String)
        ObjectList = New List(Of String)
    End Function
    Public Function ObjectRemove(ParNam As String, AddOid As ObjectId) As Boolean
        ObjectRemove = False
    End Function
    Public Function Polyline(ParObj As Parcel) As Polyline
        Polyline = ParObj.BaseCurve
    End Function
    Public Function Rename(OldNam As String, NewNam As String) As Boolean
        Rename = False
    End Function
    Public Function GetObjectId(ParNam As String) As ObjectId
        GetObjectId = ObjectId.Null

        'Variables
        Dim ParNms As String = ParNam.Replace(" | ", "|")
        Dim ParNam1 As List(Of String) = New List(Of String)(ParNms.Split("|"c))
        For Each SitOid As ObjectId In CivilApplication.ActiveDocument.GetSiteIds
            Dim SitObj As Site = SitOid.GetObject(OpenMode.ForRead)
            If SitObj.Name.ToUpper = ParNam1(0).ToUpper Then
                For Each ParOid As ObjectId In SitObj.GetParcelIds
                    Dim ParObj As Parcel = ParOid.GetObject(OpenMode.ForRead)
                    If ParObj.Name.ToUpper = ParNam1(Math.Min(1, ParNam1.Count - 1)).ToUpper Then
                        GetObjectId = ParObj.ObjectId
                        Exit For
                    End If
                Next
            End If
        Next
    End Function
    Public Function ParcelSegments(ParObj As Parcel) As List(Of Segment)
        ParcelSegments = New List(Of Segment)
        ' Segments are read through the parcel's COM object, loop by loop. Each segment's start
        ' and end X and Y are kept, with Z set to 0.
        Dim ComObj As Object = ParObj.AcadObject
        Dim LopCnt As Integer = ComObj.ParcelLoops.Count
        For LopIdx As Integer = 0 To LopCnt - 1
            Dim LopObj As Object = ComObj.ParcelLoops(LopIdx)
            For SegIdx As Integer = 0 To CInt(LopObj.Count - 1)
                Dim SegStr As Segment = New Segment
                Dim SegObj As Object = LopObj.Item(SegIdx)
                SegStr.BegPnt = New Point3d(SegObj.StartX, SegObj.StartY, 0)
                SegStr.EndPnt = New Point3d(SegObj.EndX, SegObj.EndY, 0)
                ' Segments that expose no Bulge property throw when it is read, and they are
                ' recorded as straight with a bulge of 0.
                Try
                    SegStr.BulFac = SegObj.Bulge
                Catch ex As System.Exception
                    SegStr.BulFac = 0.0
                End Try
                ' TagDbl holds the loop index, so a caller can split the flat list back into its
                ' loops.
                SegStr.TagDbl = GenInteger.ToDouble(LopIdx)
                ParcelSegments.Add(SegStr)
            Next
        Next
    End Function
    Public Function GetData(ParNam As String, Optional ExtDat As Boolean = False) As ParcelInfo
        GetData = Nothing

        'Variables
        Dim ParNms As String = ParNam.Replace(" | ", "|")
        Dim ParNam1 As List(Of String) = New List(Of String)(ParNms.Split("|"c))
        Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
        For Each SitOid As ObjectId In ActDoc.GetSiteIds
            Dim SitObj As Site = SitOid.GetObject(OpenMode.ForRead)
            If SitObj.Name.ToUpper = ParNam1(0).ToUpper Then
                For Each ParOid As ObjectId In SitObj.GetParcelIds
                    Dim ParObj As Parcel = ParOid.GetObject(OpenMode.ForRead)
                    ' Same name matching as in DescGet. Only the first matching parcel in the
                    ' first matching site is used, because ValPar stops both loops.
                    If ParObj.Name.ToUpper = ParNam1(Math.Min(1, ParNam1.Count - 1)).ToUpper Then

                        'Save the data
                        GetData.AddVal = Address(ParObj)
                        GetData.AreVal = ParObj.Area
                        GetData.CenPnt = ParObj.Centroid
                        GetData.DesVal = ParObj.Description
                        ' The parcel's area label location is stored as the label point.
                        GetData.LabPnt = ParObj.AreaSelectionLabelLocation
                        GetData.ObjOid = ParObj.ObjectId
                        GetData.ParNam = ParObj.Name
                        GetData.ParNum = ParObj.Number
                        GetData.SitNam = SitObj.Name
                        GetData.TaxIdv = TaxId(ParObj)
                        Dim BasObj As Autodesk.AutoCAD.DatabaseServices.Entity = ParObj.BaseCurve
                        If TypeOf (BasObj) Is Polyline Then
                            GetData.PlnObj = CType(BasObj, Polyline)
                        ElseIf TypeOf (BasObj) Is Polyline3d Then
                            Dim Pl3dSrc As Polyline3d = CType(BasObj, Polyline3d)
                            GetData.PlnObj = ToPolyline(Pl3dSrc)
                        End If
                        ' The winding is computed from whichever polyline was obtained above. The
                        ' border default is white and the fill default is transparent, and these
                        ' remain unless the style gives other values.
                        GetData.ClkWis = Clockwise(GetData.PlnObj)
                        GetData.ColBdr = System.Drawing.Color.White
                        GetData.ColFil = System.Drawing.Color.Transparent

                        'Get parcel style
                        Dim StyPar As ParcelStyle = ParObj.StyleId.GetObject(OpenMode.ForRead)
                        Dim DisStyl As DisplayStyle = _
                            StyPar.GetDisplayStylePlan(ParcelDisplayStyleType.AreaFill)
                        ' Color index 256 means ByLayer, so the fill color is taken from the layer
                        ' named in the area-fill display style. With ByLayer and no alpha
                        ' transparency on the layer, the fill stays transparent.
                        If DisStyl.Color.ColorIndex = 256 Then

                            'Get layer color
                            Dim LayObj As LayerTableRecord = _
                                CType(LayerNameReference(ActDbs)(DisStyl.Layer).GetObject(OpenMode.ForRead), LayerTableRecord)
                            Dim LayCol As System.Drawing.Color = LayObj.Color.ColorValue

                            'Is fill by transparency ?
                            If LayObj.Transparency.IsByAlpha Then
                                Try
                                    GetData.ColFil = System.Drawing.Color.FromArgb( _
                                        LayObj.Transparency.Alpha, _
                                        LayCol.R, _
                                        LayCol.G, _
                                        LayCol.B)
                                Catch ex As System.Exception
                                    ' If the layer's alpha cannot build a color, the fill uses the
                                    ' layer color fully opaque.
                                    GetData.ColFil = System.Drawing.Color.FromArgb( _
                                        255, _
                                        LayCol.R, _
                                        LayCol.G, _
                                        LayCol.B)
                                End Try
                            End If

                        Else
                            'Get AutoCAD color
                            GetData.ColFil = ACI2System(DisStyl.Color.ColorIndex)
                        End If
                        DisStyl = StyPar.GetDisplayStylePlan(ParcelDisplayStyleType.Segments)
                        ' The border color comes from the Segments display style's color index as
                        ' it is, without any layer lookup.
                        GetData.ColBdr = ACI2System(DisStyl.Color.ColorIndex)

                        'Parcel found
                        GetData.ValPar = True
                        Exit For
                    End If
                Next
            End If
            ' Leaves the site loop once a parcel has been found. If nothing matched, the default
            ' record is returned with ValPar set to False.
            If GetData.ValPar Then Exit For
        Next

        'Extended data requested
        If ExtDat Then GetData.ExtDat = GetExtended(ParNam)

    End Function
    Public Function GetExtended(ParNam As String) As Dictionary(Of String, String)
        ' Keys are compared without regard to case, so "taxid" and "TaxId" refer to the same
        ' entry.
        GetExtended = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim ParFnd As Boolean = False

        'Variables
        Dim ParNms As String = ParNam.Replace(" | ", "|")
        Dim ParNam1 As List(Of String) = New List(Of String)(ParNms.Split("|"c))
        Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
        For Each SitOid As ObjectId In ActDoc.GetSiteIds
            Dim SitObj As Site = SitOid.GetObject(OpenMode.ForRead)
            If SitObj.Name.ToUpper = ParNam1(0).ToUpper Then
                For Each ParOid As ObjectId In SitObj.GetParcelIds
                    Dim ParObj As Parcel = ParOid.GetObject(OpenMode.ForRead)
                    If ParObj.Name.ToUpper = ParNam1(Math.Min(1, ParNam1.Count - 1)).ToUpper Then

                        Dim ParCom As Object = SitObj.AcadObject
                        Dim ParGob As Object = ParObj.AcadObject

                        'Get the properties
                        Dim ParSet As Object = ParCom.Parcels.Properties.GetUserDefinedPropertyClassification(2)

                        'Retrieve the user defined properties names and values
                        If Not ParSet Is Nothing Then
                            Dim ClaNam As String = ParSet.Name
                            For Each ParPro As Object In ParSet.UserDefinedProperties
                                Dim ProNam As String = ParPro.Name
                                Dim ProVal As String = ParGob.GetUserDefinedPropertyValue(ParPro.Name)
                                GetExtended.Add(ClaNam & "|" & ProNam, ProVal)
                            Next
                        End If

                        'Get extension dictionary of parcel
                        Dim ObjExt As ObjectId = ParObj.ExtensionDictionary

                        'UDP's added to the parcel
                        If ObjExt.IsValid Then

                            Dim AecStr As String = "AEC_PROPERTY_SETS"
                            Dim ObjDic As DBDictionary = ObjExt.GetObject(OpenMode.ForRead)
                            ' Property sets attached to the parcel live under AEC_PROPERTY_SETS in
                            ' its extension dictionary. Each set's definition lists the properties
                            ' to read.
                            If ObjDic.Contains(AecStr) Then

                                'User defined properties container found
                                Dim ContOid As ObjectId = ObjDic.GetAt(AecStr)
                                Dim ContDic As DBDictionary = ContOid.GetObject(OpenMode.ForRead)
                                For Each SetEnt As DictionaryEntry In ContDic

                                    'Property set with user defined values
                                    Dim PrpSet As Object = SetEnt.Value.GetObject(OpenMode.ForRead)
                                    Dim ClaDef As Object = PrpSet.PropertySetDefinition.GetObject(OpenMode.ForRead)
                                    For Each UsrPro As Object In ClaDef.Definitions

                                        'Loop through all properties in the property set
                                        Dim ProVal As String = ""
                                        ' Automatic properties are computed from the definition
                                        ' for this parcel, while manual ones are read from the
                                        ' stored set. Keys have the form "SetName|Property".
                                        If UsrPro.Automatic Then
                                            ProVal = ClaDef.GetValue(UsrPro.Id, ParOid, _
                                                                     New ObjectIdCollection).ToString
                                        Else
                                            ProVal = PrpSet.GetAt(UsrPro.Id).ToString
                                        End If

                                        'Add key value pair to the dictionary
                                        GetExtended.Add(PrpSet.PropertySetDefinitionName & "|" & UsrPro.Name, ProVal)

                                    Next
                                Next
                            End If
                        End If

                        'Get standard values
                        TrySetValue(GetExtended, "Number", ParObj.Number.ToString)
                        TrySetValue(GetExtended, "Address", CivCommon.Address(ParObj))
                        TrySetValue(GetExtended, "Site", CivCommon.SiteName(ParObj))
                        TrySetValue(GetExtended, "TaxId", CivCommon.TaxId(ParObj).ToString)

                        'Done
                        ParFnd = True
                        Exit For
                    End If
                Next
            End If
            If ParFnd Then Exit For
        Next
    End Function
    Public Sub SetExtended(ParNam As String, _
                           ParDic As Dictionary(Of String, String), _
                           Optional FldLst As List(Of GenDataTable.DataField) = Nothing)

        'Create the Data Property Set Definition if it doesn't exist
        Dim ActDbs As Database = SupExtDatabase.ActDbs()
        Dim ComLib As DictionaryPropertySetDefinitions = _
            New DictionaryPropertySetDefinitions(ActDbs)
        Dim ClaNam As String = "Unclassified"
        ' The "Unclassified" property set definition is created once, limited to Parcel objects,
        ' and registered both in the definitions dictionary and with the open transaction ActTrn.
        If Not ComLib.Has(ClaNam, ActTrn) Then
            Dim ComDef As PropertySetDefinition = New PropertySetDefinition
            ComDef.SetToStandard(ActDbs)
            ComDef.SubSetDatabaseDefaults(ActDbs)
            ComDef.Description = "C3DTools Property Set Definition"
            Dim ClaFil As StringCollection = New StringCollection
            ClaFil.Add("Parcel")
            ComDef.SetAppliesToFilter(ClaFil, False)
            ComLib.AddNewRecord(ClaNam, ComDef)
            ActTrn.AddNewlyCreatedDBObject(ComDef, True)
        End If

        'Open the Dictionary Property Set Definition Object for write
        Dim ComOid As ObjectId = ComLib.GetAt(ClaNam)
        Dim ComObj As PropertySetDefinition = ComOid.GetObject(OpenMode.ForWrite)

        'Put extended data attributes in the Property Set Definition if they don't exist
        For Each ParEle As KeyValuePair(Of String, String) In ParDic

            'Build the property definition
            Dim ComTyp As String = "C"
            Dim NewDef As PropertyDefinition = New PropertyDefinition
            NewDef.SetToStandard(ActDbs)
            NewDef.SubSetDatabaseDefaults(ActDbs)
            NewDef.Name = ParEle.Key
            NewDef.Description = "C3DTools Added Property"
            NewDef.DataType = Autodesk.Aec.PropertyData.DataType.Text
            NewDef.DefaultData = ""
            ' Without a field list every property is Text. A matching numeric field gives Real
            ' when it has decimals and Integer when it has none, so FldTyp "N" with FldDec 2 leads
            ' to "D" and a Real property with default 0.0.
            If Not FldLst Is Nothing Then

                'Retrieve numeric property
                For Each DatFld As GenDataTable.DataField In FldLst
                    If DatFld.FldNam.Equals(ParEle.Key) Then
                        If DatFld.FldTyp = "N" Then
                            ComTyp = CStr(IIf(DatFld.FldDec > 0, "D", "I"))
                            Exit For
                        Else
                            ComTyp = "C"
                            Exit For
                        End If
                    End If
                Next
            End If

            'Set default value
            Select Case ComTyp
                Case "D"
                    NewDef.DataType = Autodesk.Aec.PropertyData.DataType.Real
                    NewDef.DefaultData = 0.0
                Case "I"
                    NewDef.DataType = Autodesk.Aec.PropertyData.DataType.Integer
                    NewDef.DefaultData = 0
                Case Else
                    NewDef.DataType = Autodesk.Aec.PropertyData.DataType.Text
                    NewDef.DefaultData = ""
            End Select

            'Add property
            If ComObj.Definitions.IndexOf(NewDef.Name) = -1 Then
                ComObj.Definitions.Add(NewDef)
            End If

        Next

        'Does the parcel exist ?
        Dim ParOid As ObjectId = GetObjectId(ParNam)
        If ParOid.IsValid Then

            'Open the parcel
            Dim ParObj As Parcel = ParOid.GetObject(OpenMode.ForWrite)

            'Add the data property set definition to the parcel
            PropertyDataServices.AddPropertySet(ParObj, ComObj.ObjectId)

            'Set the property data
            For Each PrpOid As ObjectId In PropertyDataServices.GetPropertySets(ParObj)

                'Write the data values
                Using ComSet As PropertySet = PrpOid.GetObject(OpenMode.ForWrite)
                    ' Only the "Unclassified" set is written. Each value is converted to the
                    ' stored property's type, so an existing Text property receives the raw
                    ' string.
                    If ComSet.PropertySetDefinitionName = ClaNam Then
                        Using SetDef As PropertySetDefinition = _
                            ComSet.PropertySetDefinition.GetObject(OpenMode.ForWrite)
                            For Each DefPro As PropertyDefinition In SetDef.Definitions
                                If ComSet.IsWriteEnabled Then
                                    For Each ParEle As KeyValuePair(Of String, String) In ParDic
                                        If DefPro.Name = ParEle.Key Then
                                            Dim PntIdx As Integer = ComSet.PropertyNameToId(DefPro.Name)
                                            Dim PntVal As String = ParEle.Value
                                            Select Case DefPro.DataType
                                                Case Autodesk.Aec.PropertyData.DataType.Real
                                                    ComSet.SetAt(PntIdx, GenStrings.ToDouble(PntVal))
                                                Case Autodesk.Aec.PropertyData.DataType.Integer
                                                    ComSet.SetAt(PntIdx, GenStrings.ToInteger(PntVal))
                                                Case Else
                                                    ComSet.SetAt(PntIdx, PntVal)
                                            End Select
                                        End If
                                    Next
                                End If
                            Next
                        End Using
                    End If
                End Using
            Next
        End If
    End Sub
    Public Function ToDataTable(TblObj As ParcelSegmentTable) As DataTable
        ToDataTable = New DataTable

        'Variables
        Dim ObjOut As DBObjectCollection = New DBObjectCollection
        ' Exploding the table yields a block reference, which is exploded again into MText cells.
        TblObj.Explode(ObjOut)

        'Process the content
        If ObjOut.Count > 0 Then

            'Get the strings in a sorted dictionary
            Dim BlkRef As BlockReference = CType(ObjOut(0), BlockReference)
            Dim DctPnt As SortedDictionary(Of Point2d, String) = _
                New SortedDictionary(Of Point2d, String)(New SortPoints2d)
            Dim TitGot As Boolean = False
            Using BlkRef

                'Get attributes from block
                Dim RefAtr As DBObjectCollection = New DBObjectCollection
                BlkRef.Explode(RefAtr)
                For Each RefObj As Object In RefAtr

                    'MText contains attributes
                    If TypeOf (RefObj) Is MText Then

                        'Attribute value
                        Dim AtrBlk As MText = CType(RefObj, MText)
                        ' The first MText piece encountered becomes the table name, and every
                        ' later piece is keyed by its 2D location. SortPoints2d decides the order
                        ' in which the cells are read back.
                        If TitGot Then

                            'Store the content in a dictionary
                            DctPnt.Add(To2D(AtrBlk.Location), AtrBlk.Text)

                        Else

                            'Store the title of the table
                            ToDataTable.TableName = RefObj.Text
                            TitGot = True
                        End If
                    End If

                    'Cleanup
                    RefObj.Dispose()
                Next
            End Using

            'Fill the data table
            Dim ColCol As List(Of Double) = New List(Of Double)
            For Each DctEnt As KeyValuePair(Of Point2d, String) In DctPnt
                ' Columns are counted as distinct X positions rounded to 4 decimals, and rows as
                ' the cell count divided by the column count. For example, 12 cells at 3 X
                ' positions give 4 rows.
                Dim DatVal As Double = Math.Round(DctEnt.Key.X, 4)
                If Not ColCol.Contains(DatVal) Then ColCol.Add(DatVal)
            Next
            Dim ColIdx As Integer = 0
            Dim ColMax As Integer = ColCol.Count
            Dim RowIdx As Integer = 0
            Dim RowMax As Integer = CType(DctPnt.Count / ColMax, Integer)
            Dim DatArr(ColMax - 1, RowMax - 1) As String
            ' Cells are placed row by row: the first ColMax sorted entries form row 0, the header,
            ' the next ColMax form row 1, and so on.
            For Each DctEnt As KeyValuePair(Of Point2d, String) In DctPnt
                If ColIdx = ColMax Then
                    ColIdx = 0
                    RowIdx += 1
                End If
                DatArr(ColIdx, RowIdx) = DctEnt.Value
                ColIdx += 1
            Next
            For ColIdx = 0 To ColMax - 1
                Dim ColNam As String = DatArr(ColIdx, 0)
                Dim IsNum As Boolean = True
                ' A column is typed Double only when every data row below the header is numeric.
                ' With no data rows the check never fails, so the column is typed Double.
                For RowIdx = 1 To RowMax - 1
                    If Not IsNumeric(DatArr(ColIdx, RowIdx)) Then
                        IsNum = False
                        Exit For
                    End If
                Next
                If IsNum Then
                    ToDataTable.Columns.Add(ColNam, GetType(Double))
                Else
                    ToDataTable.Columns.Add(ColNam, GetType(String))
                End If
            Next
            ' Row 0 supplies the column names and is not added as data.
            For RowIdx = 1 To RowMax - 1
                Dim NewLin As DataRow = ToDataTable.Rows.Add()
                For ColIdx = 0 To ColMax - 1
                    NewLin.Item(ColIdx) = DatArr(ColIdx, RowIdx)
                Next
            Next
        End If
    End Function
    ''' <summary>
    ''' Parcel record filled by Details and GetData. ValPar is True only when the record came from
    ''' an existing parcel, so a default instance reads as not found.
    ''' </summary>
    Public Structure ParcelInfo
        Public AddVal As String
        Public AreVal As Double
        Public CenPnt As Point3d
        Public ClkWis As Boolean
        Public ColBdr As System.Drawing.Color
        Public ColFil As System.Drawing.Color
        Public DesVal As String
        Public LabPnt As Point3d
        Public ObjOid As ObjectId
        Public ObjCnt As Integer
        Public ParNam As String
        Public ParNum As Integer
        Public PerVal As Double
        Public PlnObj As Polyline
        Public SitNam As String
        Public TaxIdv As String
        ''' <summary>
        ''' Filled only when GetData is called with ExtDat set to True.
        ''' </summary>
        Public ExtDat As Dictionary(Of String, String)
        Public ValPar As Boolean
    End Structure
End Module
