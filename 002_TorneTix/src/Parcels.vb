' Reads and writes Civil 3D parcel data in the active drawing, finding parcels by a combined name
' "Site | Parcel" that is split on the bar; a name with no bar is used as both the site name and
' the parcel name. GetData, DescGet, GetExtended and GetObjectId walk every site and then its
' parcels, match names case-insensitively, and stop at the first matching parcel. CollectLabels
' explodes parcel segment labels into plain text. For labels that hold only a table tag, it
' replaces that text with values read from parcel segment tables through ToDataTable. SetExtended
' makes sure an "Unclassified" property set definition holds one property per key, attaches that
' set to the parcel and writes the values. Details, Dictionary and List read objects through the
' database's top transaction, so the caller must already have a transaction open.
Imports System.Drawing
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Aec.PropertyData
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports DotNetSupp
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Module Parcels

#Region "API"

    Private Const DatAid As String = "DSPS_EXTDATA"
    ''' <summary>
    ''' Filled by GetData, and in part by Details. ValPar is True only after a parcel was found and
    ''' its fields copied, so callers check it before trusting any other field.
    ''' </summary>
    Public Structure ParcelInfo
        Public AddVal As String                                                         'Adress Value
        Public AreVal As Double                                                         'Area Value
        Public CenPnt As Point3d                                                        'Centroid Point
        Public ClkWis As Boolean                                                        'Clockwise
        Public ColBdr As Color                                                          'Border Color
        Public ColFil As Color                                                          'Fill Color
        Public DesVal As String                                                         'Description Value
        Public LabPnt As Point3d                                                        'Label Location
        Public ObjOid As ObjectId                                                       'Object ObjectId
        Public ObjCnt As Integer                                                        'Entity Count
        Public ParNam As String                                                         'Parcel Name
        Public ParNum As Integer                                                        'Parcel Number
        Public PerVal As Double                                                         'Perimeter Value
        Public PlnObj As Polyline                                                       'Polyline Curve
        Public SitNam As String                                                         'Site Name
        Public TaxIdv As String                                                         'Tax ID Value
        ''' <summary>
        ''' Filled only when GetData is called with ExtDat True. Keys look like
        ''' "Definition|Property", plus the fixed keys Number, Address, Site and TaxId.
        ''' </summary>
        Public ExtDat As Dictionary(Of String, String)                                  'Extended Data
        Public ValPar As Boolean                                                        'Valid Parcel
    End Structure
    Public Function AddByName(ParNam As String, Optional ParDes As String = "") As Boolean

        Return False

    End Function
    ''' <summary>
    ''' Adds the polyline's segments as parcel segments to the site named by the first name part and
    ''' returns the id of the parcel that appears as a result. If no new parcel can be found, it
    ''' returns ObjectId.Null.
    ''' </summary>
    Public Function AddPolyline(ParNam As String, PlnOid As ObjectId, Optional ParDes As String = "") As ObjectId

        Dim AddOid As ObjectId = ObjectId.Null                                          'Result Object Id  

        ' The " | " form is reduced to "|" before splitting, so "North | Lot 5" gives ["North",
        ' "Lot 5"] and "North" gives ["North"].
        Dim NamLst As New List(Of String)(ParNam.Replace(" | ", "|").Split("|"))        'Make List From Extended Name

        Dim SitOid As ObjectId = CivCommon.AddSite(CivilApplication.ActiveDocument, NamLst(0))
        Dim SitObj As Site = SitOid.GetObject(OpenMode.ForWrite)

        ' The parcel ids are recorded before the segments are added, so the new parcel can be
        ' recognised as an id that is not in this earlier list.
        Dim ParLst As ObjectIdCollection = SitObj.GetParcelIds                          'Get Size Of Parcel List
        ' The add goes through the late-bound COM object of the site. The polyline is opened for
        ' write and passed as its COM object.
        SitObj.AcadObject.ParcelSegments.AddFromEntity(CType(PlnOid.GetObject(OpenMode.ForWrite), Polyline).AcadObject, False) 'Add Polyline

        Dim LstLst As ObjectIdCollection = SitObj.GetParcelIds

        ' The new parcel is looked for first at the end of the list, then at the start, then by
        ' scanning every id. Each branch accepts only an id that was not in the earlier list, so
        ' if nothing new was created, AddOid stays Null.
        If LstLst.Count > 0 AndAlso Not ParLst.Contains(LstLst(LstLst.Count - 1)) Then  'If Last Not In List

            AddOid = LstLst(LstLst.Count - 1)
        ElseIf LstLst.Count > 0 AndAlso Not ParLst.Contains(LstLst(0)) Then             'If First Not In List

            AddOid = LstLst(0)
        Else                                                                            'For Each Lot

            For Each LodOid As ObjectId In LstLst

                If Not ParLst.Contains(LodOid) Then

                    AddOid = LodOid
                    Exit For
                End If

            Next

        End If

        ' A Null id fails IsValid, so when no parcel was created nothing is renamed and Null is
        ' returned.
        If AddOid.IsValid Then                                                          'If Valid

            With CType(AddOid.GetObject(OpenMode.ForWrite), Parcel)

                ' With one name part the parcel takes the site's name; with two it takes the
                ' second part. With three or more parts the name Civil 3D assigned is kept. The
                ' description is always written, and is empty by default.
                If NamLst.Count = 1 Then
                    .Name = NamLst(0)                                                   'Set Name
                ElseIf NamLst.Count = 2 Then
                    .Name = NamLst(1)                                                   'Set Name
                End If
                .Description = ParDes                                                   'Set Description
            End With
        End If
        Return AddOid

    End Function
    ''' <summary>
    ''' Builds one text entry per parcel segment label, placed at the label's anchor point. Labels
    ''' whose text is a table tag such as "C4" or "L12" get the matching row values from the
    ''' drawing's parcel segment tables. Two-word labels with the length before the bearing are then
    ''' reordered.
    ''' </summary>
    Public Function CollectLabels() As List(Of PntLabType)                              'Collect Labels

        Dim ResLst As New List(Of PntLabType)

        ' The prompt is written and events are pumped so the message shows before the selection,
        ' which can take a while.
        ActEdt.EchoString("DS> Collecting Boundary Labels ... ", False)                 'Echo String
        GenSystem.DoEvents()                                                            'Allow Events To Execute
        
        Dim RshTyp As New List(Of TypedValue)                                           'Type List
        ' Group code 0 filters by entity type name, so only parcel segment labels are selected.
        RshTyp.Add(New TypedValue(0, "AECC_PARCEL_SEGMENT_LABEL"))                      'Add Label AutoCAD Type

        Dim RshFtr As New SelectionFilter(RshTyp.ToArray)                               'Result Filter
        Dim RshRes As PromptSelectionResult = ActEdt.SelectAll(RshFtr)                  'Command Result

        ' When nothing matches, Value is Nothing, and an empty list is returned after the closing
        ' echo.
        If RshRes.Value IsNot Nothing Then                                              'If Not Nothing

            ' Maps each tag string to its index in ResLst, so a table row found later can
            ' overwrite the right entry.
            Dim DicData As New Dictionary(Of String, Integer)                           'LabelStrings And Index

            Dim BlkCol As New ObjectIdCollection(RshRes.Value.GetObjectIds)

            Using ActTrn = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction 'Begin Transaction

                For Each BlkOid As ObjectId In BlkCol                                   'For Each ObjectId

                    Dim GenLab As GeneralSegmentLabel = BlkOid.GetObject(OpenMode.ForWrite)
                    Dim AncInf As AnchorInfo = GenLab.AnchorInfo

                    Dim LabTmp As New PntLabType                                        'Procedure Template Variable
                    LabTmp.PntLoc = AncInf.Location
                    LabTmp.LabStr = ""

                    Dim ObjCol As New DBObjectCollection                                'Collate Objects
                    ' Exploding the label gives a block reference as its first object. Exploding
                    ' that block reference in turn gives the MText pieces read below, and only
                    ' that first object is used.
                    GenLab.Explode(ObjCol)                                              'Explode Label

                    If ObjCol.Count > 0 Then                                                'If Results

                        Using ObjBlk As BlockReference = ObjCol(0)                          'Create Block

                            Dim SubCol As New DBObjectCollection
                            ObjBlk.Explode(SubCol)

                            For Each SubObj In SubCol                                   'For Each Object

                                If TypeOf SubObj Is MText Then                          'If String

                                    Dim BasTxt As String = DirectCast(SubObj, MText).Text
                                    BasTxt = StripDouble(BasTxt).Trim

                                    ' Bearing text starts with N or S and ends with E or W, and
                                    ' has all its spaces removed. For example, "N 45°30'00" E"
                                    ' becomes "N45°30'00"E".
                                    If (BasTxt.StartsWith("N") Or
                                       BasTxt.StartsWith("S")) AndAlso
                                       (BasTxt.EndsWith("E") Or
                                       BasTxt.EndsWith("W")) Then

                                        BasTxt = BasTxt.Replace(" ", "")
                                    End If

                                    ' Line breaks are turned into spaces after the bearing step,
                                    ' so a bearing split across lines keeps one space at the
                                    ' break.
                                    BasTxt = BasTxt.Replace(vbCrLf, " ")
                                    ' Single-digit degrees are padded to two digits: "N0°15'20"E"
                                    ' becomes "N00°15'20"E". "N05°" does not contain "N0°" and is
                                    ' left as it is.
                                    BasTxt = BasTxt.Replace("N0°", "N00°")
                                    BasTxt = BasTxt.Replace("S0°", "S00°")

                                    ' Pieces longer than one character are joined with a single
                                    ' space. A lone foot mark is appended with a space after it,
                                    ' and any other single character is appended directly. For
                                    ' example, "125.00" followed by "'" gives "125.00' ", and the
                                    ' trailing space is trimmed afterwards.
                                    If BasTxt.Length > 1 Then
                                        LabTmp.LabStr += IIf(LabTmp.LabStr.Length > 0, " ", "") + BasTxt
                                    ElseIf BasTxt = "'" Then                            'Foot
                                        LabTmp.LabStr += BasTxt + " "
                                    Else
                                        LabTmp.LabStr += BasTxt
                                    End If

                                End If

                                ' Exploded pieces are not in the database, so each one is disposed
                                ' after it has been read.
                                SubObj.Dispose()                                        'Dispose Of Object

                            Next

                        End Using

                        LabTmp.LabStr = LabTmp.LabStr.Trim

                        ' A tag is "C" or "L" followed by a numeric rest. "C12" qualifies, while
                        ' "Lot" and a bare "C" do not, because IsNumeric is False for "ot" and for
                        ' an empty string.
                        If (LabTmp.LabStr.StartsWith("C") Or
                           LabTmp.LabStr.StartsWith("L")) AndAlso
                           IsNumeric(LabTmp.LabStr.Substring(1)) Then

                            DicData.Add(LabTmp.LabStr, ResLst.Count)
                        End If

                        ' Every exploded label is kept, including ones whose text is empty. The
                        ' index recorded above matches this position.
                        ResLst.Add(LabTmp)                                              'Add To List

                    End If

                Next

                If DicData.Count > 0 Then                                               'If Data Collected

                    ' Every parcel segment table is searched. A tag found in more than one table
                    ' ends up with the values from the last table that matched.
                    Dim TblIds As ObjectIdCollection = CivilApplication.ActiveDocument.GetParcelSegmentTableIds

                    For Each TblOid As ObjectId In TblIds

                        Dim TblObj As ParcelSegmentTable = ActTrn.GetObject(TblOid, OpenMode.ForRead)
                        Dim DatTbl As DataTable = ToDataTable(TblObj)

                        For Each DicKvp As KeyValuePair(Of String, Integer) In DicData

                            For TblCne As Integer = 0 To DatTbl.Rows.Count - 1      'For Each Row

                                Dim DatRow As DataRow = DatTbl.Rows(TblCne)         'Get Data Row

                                ' Column 0 of the converted table holds the tag, so a row matches
                                ' when its first cell equals the label text exactly.
                                If DatRow(0) = CStr(DicKvp.Key) Then                'If String Matches

                                    Dim BasStr As String = ""

                                    ' Curve rows produce "L=… D=… R=…" pieces in the table's
                                    ' column order, chosen by whether the upper-cased header
                                    ' contains LENGTH, DELTA or RADIUS. Other columns are ignored.
                                    If DicKvp.Key.StartsWith("C") Then

                                        For Col As Integer = 1 To DatTbl.Columns.Count - 1

                                            Dim ColNam As String = DatTbl.Columns(Col).ColumnName.ToUpper

                                            If ColNam.Contains("LENGTH") Then

                                                BasStr &= IIf(BasStr.IsValid, " ", "")
                                                BasStr &= "L=" & DatRow(Col)

                                            ElseIf ColNam.Contains("DELTA") Then

                                                BasStr &= IIf(BasStr.IsValid, " ", "")
                                                BasStr &= "D=" & DatRow(Col)

                                            ElseIf ColNam.Contains("RADIUS") Then

                                                BasStr &= IIf(BasStr.IsValid, " ", "")
                                                BasStr &= "R=" & DatRow(Col)
                                            End If

                                        Next

                                    ElseIf DicKvp.Key.StartsWith("L") Then

                                        ' Line rows need both a BEARING column and a LENGTH
                                        ' column. If either is missing, BasStr stays empty and the
                                        ' label's text becomes empty.
                                        Dim BrgStr As String = ""
                                        Dim LenStr As String = ""

                                        For Col As Integer = 1 To DatTbl.Columns.Count - 1

                                            Dim ColNam As String = DatTbl.Columns(Col).ColumnName.ToUpper

                                            If ColNam.Contains("BEARING") Then

                                                BrgStr = DatRow(Col).ToString.StripSpaces
                                                ' The same degree padding as for label text is
                                                ' applied, so table bearings and exploded bearings
                                                ' share one form.
                                                BrgStr = BrgStr.Replace("N0°", "N00°")
                                                BrgStr = BrgStr.Replace("S0°", "S00°")

                                            ElseIf ColNam.Contains("LENGTH") Then

                                                LenStr = DatRow(Col).ToString.StripSpaces
                                            End If

                                        Next

                                        If BrgStr.IsValid AndAlso LenStr.IsValid Then
                                            BasStr = BrgStr.StripSpaces + " " + LenStr.StripSpaces
                                        End If

                                    End If

                                    ' A new entry replaces the old one. It keeps the anchor
                                    ' location and changes only the text.
                                    Dim TmpLab As New PntLabType
                                    TmpLab.PntLoc = ResLst(DicKvp.Value).PntLoc
                                    TmpLab.LabStr = BasStr.Trim
                                    ResLst(DicKvp.Value) = TmpLab

                                End If

                            Next

                        Next

                    Next

                End If

            End Using

            Dim HadFix As Boolean                                                       'Had Fix

            ' A final pass over every label, whether or not it came from a table.
            For Rowl As Integer = 0 To ResLst.Count - 1                                 'For Each Label

                HadFix = False                                                          'Clear Flag
                Dim LabPnt As Point3d = ResLst(Rowl).PntLoc                             'Get Location
                Dim LabStr As String = ResLst(Rowl).LabStr                              'Get Label
                Dim LabLst As New List(Of String)(LabStr.Split(" "))                    'Create List

                ' A two-word label whose first word is numeric and whose second starts with N or S
                ' is swapped. For example, "125.00 N45°30'00"E" becomes "N45°30'00"E 125.00".
                If LabLst.Count = 2 AndAlso IsNumeric(LabLst(0)) Then                   'Two Items

                    If LabLst(1).StartsWith("N") OrElse
                       LabLst(1).StartsWith("S") Then

                        LabStr = LabLst(1) + " " + LabLst(0)                            'Set New Order
                        HadFix = True
                    End If
                End If

                If HadFix Then

                    Dim TmpLab As New PntLabType
                    TmpLab.PntLoc = LabPnt
                    TmpLab.LabStr = LabStr
                    ResLst(Rowl) = TmpLab
                End If
            Next

        End If

        ActEdt.EchoString("DS> Collecting Boundary Labels ... Done.", True)
        DotNetSupp.GenSystem.DoEvents()
        Return ResLst

    End Function
    ''' <summary>
    ''' Looks up one parcel by its combined name and fills a ParcelInfo with address, area,
    ''' centroid, label point, boundary polyline, winding direction and colours taken from its
    ''' style. Objects are opened through ObjectId.GetObject, which needs an open transaction.
    ''' </summary>
    Public Function GetData(ParNam As String,
                            Optional ExtDat As Boolean = False) As ParcelInfo

        Dim ResVal As New ParcelInfo

        ' ParNam carries both parts; a one-part name is both the site and the parcel name.
        Dim NamLst As New List(Of String)(ParNam.Replace(" | ", "|").Split("|"))        'Make List From Extended Name

        For Each SitOid As ObjectId In CivilApplication.ActiveDocument.GetSiteIds       'For Each Site

            Dim SitObj As Site = SitOid.GetObject(OpenMode.ForRead)                     'Open For Read

            If SitObj.Name.ToUpper = NamLst(0).ToUpper Then                             'If Matchup

                For Each ParOid As ObjectId In SitObj.GetParcelIds                      'For Each Parcel

                    Dim ParObj As Parcel = ParOid.GetObject(OpenMode.ForRead)           'Open For Read

                    ' Math.Min picks index 1 when there are two or more parts, and index 0 when
                    ' there is one. So "Lots" looks for parcel "Lots" inside site "Lots".
                    If ParObj.Name.ToUpper = NamLst(Math.Min(1, NamLst.Count - 1)).ToUpper Then 'If Matchup

                        With ResVal
                            .AddVal = CivCommon.Address(ParObj)                         'Get Address
                            .AreVal = ParObj.Area                                       'Get Area Value
                            .CenPnt = ParObj.Centroid                                   'Get Centroid Point
                            .DesVal = ParObj.Description                                'Get Description Value
                            .LabPnt = ParObj.AreaSelectionLabelLocation                 'Get Label Location Point
                            .ObjOid = ParObj.ObjectId                                   'Get ObjectId
                            .ParNam = ParObj.Name                                       'Get Name
                            .ParNum = ParObj.Number                                     'Get Number
                            .SitNam = SitObj.Name                                       'Get Site Name
                            .TaxIdv = CivCommon.TaxId(ParObj)                           'Get Tax IDentifier

                            ' The boundary is read as the base curve of the AEC entity the parcel
                            ' derives from.
                            Dim ObjEnt As Autodesk.AutoCAD.DatabaseServices.Entity = DirectCast(ParObj, Autodesk.Aec.DatabaseServices.Entity).BaseCurve

                            ' A 2D base curve is used as it is, and a 3D one is converted with
                            ' ToPolyline, so ClkWis is always read from a 2D polyline.
                            If TypeOf ObjEnt Is Polyline Then                           '2d Polyline Base Curve
                                .PlnObj = ObjEnt

                            ElseIf TypeOf ObjEnt Is Polyline3d Then                     '3d Polyline Base Curve

                                Dim PL3dTmp As Polyline3d = ObjEnt
                                .PlnObj = PL3dTmp.ToPolyline
                            End If
                            .ClkWis = .PlnObj.Clockwise

                            ' White border and transparent fill are the defaults. Each is replaced
                            ' below when the style gives a colour.
                            .ColBdr = Color.White                                       'Set Border Color
                            .ColFil = Color.Transparent                                 'Set Fill Color

                            Dim StyObj As ParcelStyle = ParObj.StyleId.GetObject(OpenMode.ForRead)
                            Dim BasFil As DisplayStyle = StyObj.GetDisplayStylePlan(ParcelDisplayStyleType.Fill)

                            ' Colour index 256 means ByLayer, so the fill colour comes from the
                            ' layer named in the fill display style.
                            If BasFil.Color.ColorIndex = 256 Then                       'VIA LAYER

                                Dim LayObj As LayerTableRecord = LayerNameReference(ActDbs)(BasFil.Layer).GetObject(OpenMode.ForRead)
                                Dim LayCol As Color = LayObj.Color.ColorValue           'Layer Color

                                ' Alpha is taken from the layer only when its transparency is
                                ' by-alpha. Otherwise ColFil stays Transparent even though a layer
                                ' colour was read.
                                If LayObj.Transparency.IsByAlpha Then                   'Has Transparency
                                    Try
                                        ' FromArgb throws for alpha outside 0–255. In that case
                                        ' the layer colour is used fully opaque.
                                        .ColFil = Color.FromArgb(LayObj.Transparency.Alpha, LayCol.R, LayCol.G, LayCol.B)
                                    Catch Ex As Exception
                                        .ColFil = Color.FromArgb(255, LayCol.R, LayCol.G, LayCol.B)
                                    End Try
                                End If

                            Else
                                .ColFil = ACI2System(CShort(BasFil.Color.ColorIndex))
                            End If

                            Dim BasBdr As DisplayStyle = StyObj.GetDisplayStylePlan(ParcelDisplayStyleType.Segments)
                            ' The border colour is always converted from the colour index of the
                            ' segments display style, with no ByLayer branch.
                            .ColBdr = ACI2System(CShort(BasBdr.Color.ColorIndex))

                            .ValPar = True                                              'Set Valid Parcel        

                        End With

                        Exit For
                    End If

                Next
            End If

            ' The site loop ends as soon as a parcel has been filled. If none matched, ValPar
            ' stays False and every other field keeps its default.
            If ResVal.ValPar Then Exit For

        Next

        ' Extended data is looked up again by name through GetExtended, not taken from the parcel
        ' found above.
        If ExtDat Then                                                                  'Get Extended Data

            ResVal.ExtDat = GetExtended(ParNam)
        End If

        Return ResVal

    End Function
    Public Function Delete(ParNam As String, Optional DelObj As Boolean = False) As Boolean

        Return False

    End Function
    ''' <summary>
    ''' Returns the description of the named parcel, or an empty string when no site and parcel
    ''' match.
    ''' </summary>
    Public Function DescGet(ParNam As String) As String

        Dim ResDes As String = ""

        ' The push is paired with the pop in the Finally block, so it is undone even if opening an
        ' object throws.
        ActEdt.TransPush

        Try

        Dim NamLst As New List(Of String)(ParNam.Replace(" | ", "|").Split("|"))        'Make List From Extended Name

        For Each SitOid As ObjectId In CivilApplication.ActiveDocument.GetSiteIds       'For Each Site

            Dim SitObj As Site = SitOid.GetObject(OpenMode.ForRead)                     'Open For Read

            If SitObj.Name.ToUpper = NamLst(0).ToUpper Then                             'If Matchup

                For Each ParOid As ObjectId In SitObj.GetParcelIds                      'For Each Parcel

                    Dim ParObj As Parcel = ParOid.GetObject(OpenMode.ForRead)           'Open For Read

                    If ParObj.Name.ToUpper = NamLst(Math.Min(1, NamLst.Count - 1)).ToUpper Then 'If Matchup

                        ResDes = ParObj.Description                                     'Get Description
                        Exit For
                    End If

                Next
            End If

        Next

        Finally
            ActEdt.TransPop()
        End Try

        Return ResDes

    End Function
    Public Function DescPut(ParNam As String, NewDes As String) As Boolean          'Put Description

        Return False

    End Function
    ''' <summary>
    ''' Returns one ParcelInfo for every parcel in every site except those whose name starts with
    ''' "{" or ends with "}". Only area, centroid, description, id, name, perimeter, boundary,
    ''' winding, site and ValPar are filled; address, number, label point and colours stay at their
    ''' defaults.
    ''' </summary>
    Public Function Details() As List(Of ParcelInfo)

        Dim ResLst As New List(Of ParcelInfo)
        Dim ActCmd As CivilDocument = CivilApplication.ActiveDocument                           'Active Drawing
        ' TopTransaction is the caller's open transaction, and every object below is opened
        ' through it.
        Dim ActTrn As Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction                  'Active Transaction

        For Each SitOid As ObjectId In ActCmd.GetSiteIds                                        'For Each ObjectId

            Dim SitObj As Site = ActTrn.GetObject(SitOid, OpenMode.ForRead)                     'Ope For Read

            ' Both tests must pass to keep a site, so a name that only starts with "{" or only
            ' ends with "}" is still skipped.
            If Not SitObj.Name.StartsWith("{") AndAlso Not SitObj.Name.EndsWith("}") Then      'Exclude System Sites

                For Each ParOid As ObjectId In SitObj.GetParcelIds                              'For Each ObjectId

                    Dim ParObj As Parcel = ActTrn.GetObject(ParOid, OpenMode.ForRead)           'Open Drawing Database Object

                    Dim TmpVal As New ParcelInfo                                                'Create New ParcelInfo Structure
                    TmpVal.AreVal = ParObj.Area                                                 'Get Area
                    TmpVal.CenPnt = ParObj.Centroid                                             'Get Centeroid
                    TmpVal.DesVal = ParObj.Description                                          'Get Description
                    TmpVal.ObjOid = ParObj.ObjectId                                             'Get Object ObjectId
                    TmpVal.ParNam = ParObj.Name                                                 'Parcel Name
                    ' The 2D length of the parcel is stored as its perimeter.
                    TmpVal.PerVal = ParObj.Length2D                                             'Get Perimeter
                    Dim BasCrv As Autodesk.AutoCAD.DatabaseServices.Entity = DirectCast(ParObj, Autodesk.Aec.DatabaseServices.Entity).BaseCurve
                    ' A 3D base curve is converted; any other curve is assigned directly as the
                    ' Polyline field.
                    If TypeOf BasCrv Is Polyline3d Then
                        TmpVal.PlnObj = DirectCast(BasCrv, Polyline3d).ToPolyline              'Convert 3d Polyline
                    Else
                        TmpVal.PlnObj = BasCrv                                                 'Get Polyline
                    End If
                    TmpVal.ClkWis = TmpVal.PlnObj.Clockwise                                     'Get Clockwise State
                    TmpVal.SitNam = SitObj.Name                                                 'Site Name
                    TmpVal.ValPar = True

                    ResLst.Add(TmpVal)                                                          'Add To List

                Next

            End If

        Next

        Return ResLst

    End Function
    ''' <summary>
    ''' Maps each "Site | Parcel" name to its parcel id, using the same site exclusion as Details.
    ''' The keys are in the form that GetData, GetExtended and GetObjectId accept.
    ''' </summary>
    Public Function Dictionary() As Dictionary(Of String, ObjectId)                 'Parcel Dictionary

        Dim ResDic As New Dictionary(Of String, ObjectId)                           'Create Dictionary

        Dim ActCmd As CivilDocument = CivilApplication.ActiveDocument
        Dim ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction

        For Each SitOid As ObjectId In ActCmd.GetSiteIds

            Dim SitObj As Site = ActTrn.GetObject(SitOid, OpenMode.ForRead)

            If Not SitObj.Name.StartsWith("{") AndAlso Not SitObj.Name.EndsWith("}") Then

                For Each ParOid As ObjectId In SitObj.GetParcelIds

                    Dim ParObj As Parcel = ActTrn.GetObject(ParOid, OpenMode.ForRead)

                    ResDic.Add(SitObj.Name + " | " + ParObj.Name, ParObj.ObjectId)
                Next
            End If

        Next

        Return ResDic

    End Function
    ''' <summary>
    ''' Collects every extended value of the named parcel into a case-insensitive dictionary. It
    ''' draws on the COM user-defined property classification, the AEC property sets attached to the
    ''' parcel, and four fixed fields. If no parcel matches, the dictionary is empty.
    ''' </summary>
    Public Function GetExtended(ParNam As String) As Dictionary(Of String, String)  'Extended Data

        Dim ResDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) 'Create Dictionary
        Dim RshBol As Boolean = False

        Dim NamLst As New List(Of String)(ParNam.Replace(" | ", "|").Split("|"))        'Make List From Extended Name

        For Each SitOid As ObjectId In CivilApplication.ActiveDocument.GetSiteIds       'For Each Site

            Dim SitObj As Site = SitOid.GetObject(OpenMode.ForRead)                     'Open For Read

            If SitObj.Name.ToUpper = NamLst(0).ToUpper Then                             'If Matchup

                For Each ParOid As ObjectId In SitObj.GetParcelIds                      'For Each Parcel

                    Dim ParObj As Parcel = ParOid.GetObject(OpenMode.ForRead)           'Open For Read

                    If ParObj.Name.ToUpper = NamLst(Math.Min(1, NamLst.Count - 1)).ToUpper Then 'If Matchup

                        ' The COM objects are late bound, so the property and method names below
                        ' are resolved at run time.
                        Dim AcdSit As Object = SitObj.AcadObject                        'Extended Data
                        Dim AcdPar As Object = ParObj.AcadObject
                        ' Only the classification at index 2 of the site's parcel properties is
                        ' read. Its keys become "ClassificationName|PropertyName".
                        Dim PsdDef As Object = AcdSit.Parcels.Properties.GetUserDefinedPropertyClassification(2)

                        If PsdDef IsNot Nothing Then                                    'If Found

                            Dim DefNam As String = PsdDef.Name                          'Get Name

                            For Each PntDef As Object In PsdDef.UserDefinedProperties

                                Dim TagNam As String = PntDef.Name
                                Dim TagVal As String = AcdPar.GetUserDefinedPropertyValue(PntDef.Name)
                                ResDic.Add(DefNam + "|" + TagNam, TagVal)               'SetValue
                            Next

                        End If

                        ' A parcel without an extension dictionary has no property sets, so this
                        ' section is skipped and only the classification and fixed values are
                        ' returned.
                        Dim RadExt As ObjectId = ParObj.ExtensionDictionary     'Extension Dictionary

                        If RadExt.IsValid Then  'If Valid Dictionary

                            ' Property sets are stored under this key in the parcel's extension
                            ' dictionary. Each entry points to a property set object.
                            Dim RadKey As String = "AEC_PROPERTY_SETS"          'Property Set Key
                            Dim ActDic As DBDictionary = RadExt.GetObject(OpenMode.ForRead)

                            If ActDic.Contains(RadKey) Then

                                Dim ActOid As ObjectId = ActDic.GetAt(RadKey)
                                Dim RadDic As DBDictionary = ActOid.GetObject(OpenMode.ForRead)

                                For Each DicEnt As DictionaryEntry In RadDic

                                    Dim RadEnt As Object = DicEnt.Value.GetObject(OpenMode.ForRead)
                                    Dim RadDic2 As Object = RadEnt.PropertySetDefinition.GetObject(OpenMode.ForRead)

                                    For Each DicEnt2 As Object In RadDic2.Definitions

                                        Dim ActTxt As String = ""

                                        ' Automatic properties are worked out by their definition
                                        ' for this parcel, while manual ones are read from the
                                        ' stored set. Both are turned into text.
                                        If DicEnt2.Automatic Then   'Customized

                                            ActTxt = RadDic2.GetValue(DicEnt2.Id, ParOid, New ObjectIdCollection).ToString
                                        Else

                                            ActTxt = RadEnt.GetAt(DicEnt2.Id).ToString
                                        End If

                                        ' The key joins the property set definition name and the
                                        ' property name with "|", the same form SetExtended uses
                                        ' for property names under "Unclassified".
                                        ResDic.Add(RadEnt.PropertySetDefinitionName & "|" & DicEnt2.Name, ActTxt)
                                    Next

                                Next

                            End If

                        End If

                        ' The fixed fields go in through TrySetValue, so they can sit alongside
                        ' values read above under the same keys.
                        SupExtDictionary.TrySetValue(ResDic, "Number", ParObj.Number.ToString)  'Set Number Value
                        SupExtDictionary.TrySetValue(ResDic, "Address", CivCommon.Address(ParObj))        'Set Address 
                        SupExtDictionary.TrySetValue(ResDic, "Site", CivCommon.SiteName(ParObj))          'Set Site
                        SupExtDictionary.TrySetValue(ResDic, "TaxId", CivCommon.TaxId(ParObj).ToString)   'Set Tax Identifier

                        ' The flag ends the site loop after the first matching parcel, as in
                        ' GetData.
                        RshBol = True
                        Exit For
                    End If

                Next
            End If

            If RshBol Then Exit For

        Next

        Return ResDic

    End Function
    ''' <summary>
    ''' Ensures the "Unclassified" property set definition exists and applies to parcels, adds a
    ''' property for each new key in ParDic, then attaches the set to the named parcel and writes
    ''' every value. FldLst picks each new property's type: a field with FldTyp "N" and FldDec above
    ''' 0 becomes Real, FldTyp "N" with FldDec 0 becomes Integer, and anything else, or a key not in
    ''' FldLst, becomes Text.
    ''' </summary>
    Public Sub SetExtended(ParNam As String, ParDic As Dictionary(Of String, String),
                           Optional FldLst As List(Of DotNetSupp.GenDataTable.DataField) = Nothing) 'Set Extended
                                                                                        'Field List Order [FieldName],{C,D,I}
        Dim ActDwg As Database = SupExtDatabase.ActDbs()                                'Active Database
        Dim DicNam As String = "Unclassified"                                           'Dictionary name

        Dim DupDic As New DictionaryPropertySetDefinitions(ActDwg)                      'Open Dictionary

        ' The definition is built only when the dictionary does not yet have it, so later calls
        ' reuse it and only add new properties.
        If Not DupDic.Has(DicNam, ActTrn) Then                                          'Create New

            Dim DupDef As New PropertySetDefinition                                     'Build Set Definition      
            DupDef.SetToStandard(ActDwg)
            DupDef.SubSetDatabaseDefaults(ActDwg)
            DupDef.Description = "C3DTools Property Set Definition"
            Dim ActCol As New Specialized.StringCollection
            ActCol.Add("Parcel")
            ' The applies-to filter limits this property set definition to Parcel objects.
            DupDef.SetAppliesToFilter(ActCol, False)                                    'Apply to Parcel Only to Parcel 
            DupDic.AddNewRecord(DicNam, DupDef)                                         'Add To Dictionary
            ' A new object added to a dictionary must also be added to the transaction so that it
            ' is committed with it.
            ActTrn.AddNewlyCreatedDBObject(DupDef, True)                                'Add To Transaction
        End If

        Dim DicOid As ObjectId = DupDic.GetAt(DicNam)                                   'Get Property Containter
        Dim ActDcl As PropertySetDefinition = DicOid.GetObject(OpenMode.ForWrite)

        For Each ParRec As KeyValuePair(Of String, String) In ParDic                'For Each Property Key

            Dim NamTyp As String = "C"                                              'Object Name

            ' A definition is built for every key but added only when no property of that name
            ' exists. An existing property therefore keeps its first type, even if FldLst now says
            ' otherwise.
            Dim DupDef As New PropertyDefinition
            DupDef.SetToStandard(ActDwg)
            DupDef.SubSetDatabaseDefaults(ActDwg)
            DupDef.Name = ParRec.Key                                                    'Assign
            DupDef.Description = "C3DTools Added Property"
            DupDef.DataType = DataType.Text                                             'Set Data Type Character
            DupDef.DefaultData = ""                                                     'Set Default Data

            If FldLst IsNot Nothing Then                                                'If Valid

                For Each FldTmp As DotNetSupp.GenDataTable.DataField In FldLst          'For Each Field

                    ' Field names are matched case-sensitively, and the first match decides the
                    ' type. For example, FldNam "Acres" with FldTyp "N" and FldDec 2 gives "D",
                    ' which means Real with default 0.0.
                    If FldTmp.FldNam.Equals(ParRec.Key) Then

                        If FldTmp.FldTyp = "N" Then
                            NamTyp = IIf(FldTmp.FldDec > 0, "D", "I")
                        Else
                            NamTyp = "C"
                        End If

                        Exit For
                    End If

                Next

            End If

            If NamTyp = "D" Then
                DupDef.DataType = DataType.Real                                         'Set Data Type Real
                DupDef.DefaultData = 0.0
            ElseIf NamTyp = "I" Then
                DupDef.DataType = DataType.Integer                                      'Set Data Type Integer
                DupDef.DefaultData = 0
            Else
                DupDef.DataType = DataType.Text                                         'Set Data Type Character
                DupDef.DefaultData = ""
            End If

            Dim HasDef As Boolean = False
            For Each ExtDef As PropertyDefinition In ActDcl.Definitions
                If ExtDef.Name = ParRec.Key Then HasDef = True
            Next

            If Not HasDef Then
                ActDcl.Definitions.Add(DupDef)                                          'Add Key Definition To Dictionary
            End If
        Next

        ' The parcel is looked up after the definition is updated, so the set attached below
        ' already has every key. If the name matches no parcel, the definition changes remain but
        ' no values are written.
        Dim ParOid As ObjectId = GetObjectId(ParNam)                                    'Get Parcel Object

        If ParOid.IsValid Then                                                          'If Valid

            Dim ParObj As Parcel = ParOid.GetObject(OpenMode.ForWrite)                  'Open For Write
            PropertyDataServices.AddPropertySet(ParObj, ActDcl.ObjectId)                'Add Property Set
            Dim PrpCol As ObjectIdCollection = PropertyDataServices.GetPropertySets(ParObj)

            For Each ObjTmp As ObjectId In PrpCol

                Using PrpSet As PropertySet = ObjTmp.GetObject(OpenMode.ForWrite)       'Open For Write

                    ' Only the set built from "Unclassified" is written. Any other property sets
                    ' on the parcel are left as they are.
                    If PrpSet.PropertySetDefinitionName = DicNam Then                   'If Valid Name

                        Dim OidDef As ObjectId = PrpSet.PropertySetDefinition           'Get Definition

                        Using DefObj As PropertySetDefinition = OidDef.GetObject(OpenMode.ForWrite) 'Open Definition
                            For Each ParDef As PropertyDefinition In DefObj.Definitions 'For Each Definition

                                If PrpSet.IsWriteEnabled Then                           'If Write Enabled

                                    For Each ParTmp As KeyValuePair(Of String, String) In ParDic

                                        If ParDef.Name = ParTmp.Key Then                'If Names Match

                                            Dim NamIdx As Integer = PrpSet.PropertyNameToId(ParDef.Name)
                                            Dim DatVal As String = ParTmp.Value         'Set Data Field

                                            Select Case ParDef.DataType

                                                Case DataType.Integer

                                                    PrpSet.SetAt(NamIdx, CStr(DatVal).ToInteger)

                                                Case DataType.Real

                                                    PrpSet.SetAt(NamIdx, CStr(DatVal).ToDouble)

                                                Case Else

                                                    PrpSet.SetAt(NamIdx, DatVal)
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
    Public Sub HighLight(ByVal ParNam As String, ByVal ShoLit As Boolean)           'Highlight


    End Sub
    Public Function Extents(ParNam As String) As Extents3d                          'Parcel Extents

        Return New Extents3d

    End Function
    ''' <summary>
    ''' Returns "Site | Parcel" for every parcel outside the excluded sites. Names are sorted within
    ''' each site and then the whole list is sorted again, so the final order comes from the second
    ''' sort.
    ''' </summary>
    Public Function List() As List(Of String)                                       'List Of Parcel Name

        Dim ResLst As New List(Of String)                                           'Create List

        Dim ActCmd As CivilDocument = CivilApplication.ActiveDocument
        Dim ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction

        For Each SitOid As ObjectId In ActCmd.GetSiteIds

            Dim SitObj As Site = ActTrn.GetObject(SitOid, OpenMode.ForRead)

            If Not SitObj.Name.StartsWith("{") AndAlso Not SitObj.Name.EndsWith("}") Then

                Dim LotLst As New List(Of String)

                For Each ParOid As ObjectId In SitObj.GetParcelIds

                    Dim ParObj As Parcel = ActTrn.GetObject(ParOid, OpenMode.ForRead)

                    LotLst.Add(ParObj.Name)
                Next

                LotLst.SortNumericAlpha                                             'Sort List Numeric Then Alpha

                For Each ParStr As String In LotLst

                    ResLst.Add(SitObj.Name + " | " + ParStr)
                Next
            End If

        Next

        ResLst.SortNumericAlpha                                                     'Sort List Numeric Then Alpha
        Return ResLst

    End Function
    Public Function ObjectAdd(ParNam As String, AddOid As ObjectId) As Boolean      'Add Object

        Return False

    End Function
    Public Function ObjectList(ParNam As String) As List(Of String)

        Return New List(Of String)

    End Function
    Public Function ObjectRemove(ParNam As String, AddOid As ObjectId) As Boolean  'Remove Object

        Return False

    End Function
    Public Function Rename(OldNam As String, NewNam As String) As Boolean           'Rename Parcel

        Return False

    End Function
#End Region

#Region "Support"

    ''' <summary>
    ''' Same name matching as GetData, but it returns only the parcel id, or ObjectId.Null when
    ''' nothing matches. SetExtended depends on this lookup.
    ''' </summary>
    Public Function GetObjectId(ParNam As String) As ObjectId                       'Parcel Address

        Dim ResOid As ObjectId = ObjectId.Null

        Dim NamLst As New List(Of String)(ParNam.Replace(" | ", "|").Split("|"))    'Make List From Extended Name

        For Each SitOid As ObjectId In CivilApplication.ActiveDocument.GetSiteIds   'For Each Site

            Dim SitObj As Site = SitOid.GetObject(OpenMode.ForRead)                 'Open For Read

            If SitObj.Name.ToUpper = NamLst(0).ToUpper Then                         'If Matchup

                For Each ParOid As ObjectId In SitObj.GetParcelIds                  'For Each Parcel

                    Dim ParObj As Parcel = ParOid.GetObject(OpenMode.ForRead)       'Open For Read

                    If ParObj.Name.ToUpper = NamLst(Math.Min(1, NamLst.Count - 1)).ToUpper Then 'If Matchup

                        ResOid = ParObj.ObjectId
                        Exit For
                    End If

                Next
            End If

        Next

        Return ResOid

    End Function
    ''' <summary>
    ''' Converts each leg of each parcel loop, read through COM, into a Segment. Start and end
    ''' points are flattened to Z 0, and the loop index is stored in TagDbl, so legs of the second
    ''' loop carry 1.0.
    ''' </summary>
    Public Function ParcelSegments(ParObj As Parcel) As List(Of Segment)            'Parcel Segments

        Dim ResPar As New List(Of Segment)

        Dim TstObj As Object = ParObj.AcadObject

        For Cne As Integer = 0 To TstObj.ParcelLoops.Count - 1

            Dim TmpLop As Object = TstObj.ParcelLoops(Cne)

            For Leg As Integer = 0 To TmpLop.Count - 1

                Dim LegTmp As New Segment
                Dim TmpLeg As Object = TmpLop.Item(Leg)

                LegTmp.BegPnt = New Point3d(TmpLeg.StartX, TmpLeg.StartY, 0.0)          'Copy Begin Point
                LegTmp.EndPnt = New Point3d(TmpLeg.EndX, TmpLeg.EndY, 0.0)              'Copy End Point

                ' Reading Bulge on a leg that does not expose it throws, and the bulge is then
                ' recorded as 0.0, the value for a straight leg.
                Try
                    LegTmp.BulFac = TmpLeg.Bulge
                Catch Ex As Exception
                    LegTmp.BulFac = 0.0
                End Try

                LegTmp.TagDbl = Cne.ToDouble
                ResPar.Add(LegTmp)
            Next
        Next
        Return ResPar

    End Function
    ''' <summary>
    ''' Turns a parcel segment table into a DataTable by exploding it to MText. The first text
    ''' becomes the table name, row 0 of the grid becomes the column headers, and the later rows
    ''' become data rows. Every column comes out as either Double or String.
    ''' </summary>
    Public Function ToDataTable(TblObj As ParcelSegmentTable) As DataTable          'Create DataTable

        Dim ResTbl As New DataTable
        Dim ObjCol As New DBObjectCollection
        TblObj.Explode(ObjCol)

        If ObjCol.Count > 0 Then                                                    'If Results

            ' Cells are keyed by their insertion point and ordered by the SortPoints2d comparer.
            ' That order decides how the texts are poured into the grid below.
            Dim ResDic As New SortedDictionary(Of Point2d, String)(New SortPoints2d)
            Dim HadBlk As Boolean = False

            Using ObjBlk As BlockReference = ObjCol(0)                              'Create Block

                Dim SubCol As New DBObjectCollection
                ObjBlk.Explode(SubCol)

                For Each SubObj In SubCol                                           'For Each Object

                    If TypeOf SubObj Is MText Then                                  'If String

                        With DirectCast(SubObj, MText)
                            ' The first MText met is taken as the title and stored as TableName.
                            ' Every later one becomes a cell.
                            If HadBlk Then                                          'Has Block

                                ResDic.Add(.Location.To2D, .Text)                   'Add To Dictionary
                            Else
                                ResTbl.TableName = SubObj.Text
                                HadBlk = True
                            End If
                        End With

                    End If

                    SubObj.Dispose()                                                'Clear Data

                Next

            End Using

            ' Each distinct X rounded to 4 decimals counts as one column, so texts in one column
            ' whose X differs only past the fourth decimal are still counted once.
            Dim HorLst As New List(Of Double)
            For Each ObjKvp As KeyValuePair(Of Point2d, String) In ResDic
                Dim Tst1 As Double = Math.Round(ObjKvp.Key.X, 4)
                If Not HorLst.Contains(Tst1) Then HorLst.Add(Tst1)
            Next

            Dim ColCnt As Integer = 0                                               'Column Count
            Dim RowCnt As Integer = 0                                               'Row Count
            Dim ColMax As Integer = HorLst.Count                                    'Maximum Column Count
            ' The row count is the number of cells divided by the number of columns. For example,
            ' 12 cell texts over 3 columns give 4 rows: one header row and three data rows.
            Dim RowMax As Integer = ResDic.Count / ColMax                           'Maximum Row Count
            Dim StrAry As String(,) = New String(ColMax - 1, RowMax - 1) {}         'String Array

            ' Cells are written column by column, and a new row starts each time ColMax cells have
            ' been placed, following the dictionary's sorted order.
            For Each ObjKvp As KeyValuePair(Of Point2d, String) In ResDic          'For Each Object

                If ColCnt = ColMax Then                                             'If Column Count Max Value

                    ColCnt = 0                                                      'Clear Column Count
                    RowCnt += 1                                                     'Add One To Row Count
                End If

                StrAry(ColCnt, RowCnt) = ObjKvp.Value                               'Copy Value
                ColCnt += 1                                                         'Add One To Column Count
            Next

            For Cols As Integer = 0 To ColMax - 1

                Dim ColFld As String = StrAry(Cols, 0)
                Dim NumFlg As Boolean = True

                ' A column is Double only when every data cell passes IsNumeric. A table with only
                ' a header row never enters this loop, so its columns all become Double.
                For Rows As Integer = 1 To RowMax - 1                               'Check For Numeric Data Type

                    If Not IsNumeric(StrAry(Cols, Rows)) Then

                        NumFlg = False
                        Exit For
                    End If
                Next

                If NumFlg Then
                    ResTbl.Columns.Add(ColFld, GetType(Double))
                Else
                    ResTbl.Columns.Add(ColFld, GetType(String))
                End If

            Next

            ' Row 0 held the headers, so data rows start at 1. The cell strings are converted to
            ' the column type when they are assigned.
            For Rows As Integer = 1 To RowMax - 1

                Dim NewRow As DataRow = ResTbl.Rows.Add()

                For Cols As Integer = 0 To ColMax - 1

                    NewRow(Cols) = StrAry(Cols, Rows)
                Next
            Next

        End If

        Return ResTbl

    End Function
    ''' <summary>
    ''' Returns the parcel's base curve cast to Polyline. GetData and Details read the same curve
    ''' but also handle the Polyline3d case.
    ''' </summary>
    Public Function Polyline(ParObj As Parcel) As Polyline                          'Boundary Polyline

        Return DirectCast(ParObj, Autodesk.Aec.DatabaseServices.Entity).BaseCurve

    End Function
#End Region

End Module
