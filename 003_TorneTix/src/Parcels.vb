' Reads and changes Civil 3D parcels in the active drawing, each found by a name of the form "Site
' | Parcel", where a one-part name is read as both the site name and the parcel name and matching
' ignores case. GetObjectId does the name lookup that many members build on, and GetData, DescGet
' and GetExtended repeat the same site-then-parcel walk. Drawing objects are tied to a parcel by
' storing their handles as xdata under DatAid; the two private ObjectIds overloads read and
' rewrite that list whole for ObjectAdd, ObjectRemove, ObjectList, Delete and GetData. GetExtended
' gathers values from user-defined properties and AEC property sets, SetExtended writes them into
' an "Unclassified" property set, and CollectLabels and ToDataTable turn segment labels and
' segment tables into plain text. Most members open objects through ObjectId.GetObject or the top
' transaction, so callers are expected to have a transaction open.
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports DotNetSupp


Public Module Parcels
   ''' <summary>
   ''' Registered application name of the xdata on each parcel that lists its tied objects; item 0
   ''' of that xdata is this name and every later item is a handle.
   ''' </summary>
   Const DatAid As String = "DSPS_EXTDATA"


   Public Function AddByName(ByVal ParNam As String, Optional ByVal ParDes As String = "") As Boolean
      ' A site's parcels have no Add: a parcel forms from a closed outline, which ObjectAdd gives
      ' it. A name that is not yet a parcel returns False; an existing one takes the description.
      If Not ParNam.Contains("|") Then ParNam = ParNam & "|" & ParNam
      Dim ParOid As ObjectId = GetObjectId(ParNam)
      ' The description is written only when the parcel was found and ParDes passes
      ' GenStrings.IsValid; the return value reports only whether the parcel exists.
      If ParOid.IsValid AndAlso GenStrings.IsValid(ParDes) Then DescPut(ParNam, ParDes)
      Return ParOid.IsValid
   End Function

   ''' <summary>
   ''' Builds a parcel from a polyline in the site named by the first part of ParNam, using
   ''' CivCommon.AddSite to get that site. It finds the new parcel by comparing the site's parcel
   ''' ids before and after the segments are added. It returns ObjectId.Null when no new id appears,
   ''' for example when the outline closes no region.
   ''' </summary>
   Public Function AddPolyline(ByVal ParNam As String, ByVal PlnOid As ObjectId, Optional ByVal ParDes As String = "") As ObjectId
      Dim RtnOid As ObjectId = ObjectId.Null
      ' Only the exact " | " form is collapsed before splitting, so "Site A | Lot 3" gives ["Site
      ' A", "Lot 3"], while "Site A |Lot 3" keeps the trailing space in "Site A ".
      Dim ParNams As New List(Of String)(ParNam.Replace(" | ", "|").Split(CChar("|")))
      Dim CiDoc As CivilDocument = CivilApplication.ActiveDocument
      Dim SitOid As ObjectId = CivCommon.AddSite(CiDoc, ParNams(0))
      Dim SitObj As Site = CType(SitOid.GetObject(OpenMode.ForWrite), Site)
      ' Snapshot of the parcel ids taken before the outline is added; the lookup below treats any
      ' id missing from it as the new parcel.
      Dim ParOids As ObjectIdCollection = SitObj.GetParcelIds()
      Dim SitCom As Object = SitObj.AcadObject
      Dim PlnObj As Polyline = CType(PlnOid.GetObject(OpenMode.ForWrite), Polyline)
      Dim PlnCom As Object = PlnObj.AcadObject
      ' Segments are added through the COM object with late binding, so no compile-time check
      ' covers ParcelSegments or AddFromEntity.
      Dim SegCom As Object = SitCom.ParcelSegments.AddFromEntity(PlnCom, False)
      Dim ParOids2 As ObjectIdCollection = SitObj.GetParcelIds()
      ' The new parcel is usually the last id: before {A, B} and after {A, B, C} picks C. The
      ' first id is checked next, and failing both, every id is scanned for one absent from the
      ' snapshot.
      If ParOids2.Count > 0 AndAlso Not ParOids.Contains(ParOids2.Item(ParOids2.Count - 1)) Then
         RtnOid = ParOids2.Item(ParOids2.Count - 1)
      ElseIf ParOids2.Count > 0 AndAlso Not ParOids.Contains(ParOids2.Item(0)) Then
         RtnOid = ParOids2.Item(0)
      Else
         For Each ParOid As ObjectId In ParOids2
            If Not ParOids.Contains(ParOid) Then RtnOid = ParOid : Exit For
         Next
      End If
      If RtnOid.IsValid Then
         Dim ParObj As Parcel = CType(RtnOid.GetObject(OpenMode.ForWrite), Parcel)
         ' With one part the parcel takes that part; with two parts it takes the second. With
         ' three or more parts the name the site gave it is left unchanged.
         If ParNams.Count = 1 Then
            ParObj.Name = ParNams.Item(0)
         ElseIf ParNams.Count = 2 Then
            ParObj.Name = ParNams.Item(1)
         End If
         ' The description is always written, so the default leaves whatever ParDes holds, even
         ' when nothing was passed.
         ParObj.Description = ParDes
      End If
      Return RtnOid
   End Function

   ''' <summary>
   ''' Returns one entry per parcel segment label in the drawing, holding the label's anchor point
   ''' and its joined text. Labels that show only a table tag such as "C3" or "L12" have their text
   ''' replaced with values from the parcel segment tables. A last pass reorders two-word "distance
   ''' bearing" texts into "bearing distance".
   ''' </summary>
   Public Function CollectLabels() As List(Of PntLabType)
      Dim RtnVar As New List(Of PntLabType)
      ' The status line is written before the selection and completed at the end with "Done.",
      ' with GenSystem.DoEvents after each call.
      EchoString(ActEdt, "DS> Collecting Boundary Labels ... ", False)
      GenSystem.DoEvents()
      Dim FilLst As New List(Of TypedValue)
      ' The filter matches the DXF type name of parcel segment labels, so SelectAll scans the
      ' whole drawing rather than asking the user.
      FilLst.Add(New TypedValue(DxfCode.Start, "AECC_PARCEL_SEGMENT_LABEL"))
      Dim SlfSlc As New SelectionFilter(FilLst.ToArray)
      Dim ObjSet As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(FilLst.ToArray))
      ' With nothing selected Value is Nothing; the list comes back empty and only the status
      ' lines are written.
      If ObjSet.Value IsNot Nothing Then
         ' Maps a tag text such as "L12" to that label's index in RtnVar. Dictionary.Add throws
         ' when two labels show the same tag.
         Dim LetDic As New Dictionary(Of String, Integer)
         Dim SegOids As New ObjectIdCollection(ObjSet.Value.GetObjectIds)
         Dim AcdDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
         Using AcdTrn As Transaction = AcdDbs.TransactionManager.StartTransaction()
            For Each SegOid As ObjectId In SegOids
               ' Each label is opened through the top transaction, which is AcdTrn started just
               ' above.
               Dim SegLab As GeneralSegmentLabel = CType(SegOid.GetObject(OpenMode.ForWrite), GeneralSegmentLabel)
               Dim LabAch As AnchorInfo = SegLab.AnchorInfo
               Dim PntLab As New PntLabType
               PntLab.PntLoc = LabAch.Location
               PntLab.LabStr = ""
               Dim BlkFrg As New DBObjectCollection
               ' Exploding a label yields a block reference first, and only item 0 is used.
               ' Exploding that reference gives the pieces whose MText is read, and a label that
               ' explodes to nothing is not added at all.
               SegLab.Explode(BlkFrg)
               If BlkFrg.Count > 0 Then
                  Using BlkRef As BlockReference = CType(BlkFrg.Item(0), BlockReference)
                     Dim SegFra As New DBObjectCollection
                     BlkRef.Explode(SegFra)
                     For Each SegObj As Object In SegFra
                        If TypeOf SegObj Is MText Then
                           Dim MtxObj As MText = CType(SegObj, MText)
                           Dim TxtStr As String = MtxObj.Text
                           TxtStr = GenStrings.StripDouble(TxtStr).Trim
                           ' A piece that starts with N or S and ends with E or W is read as a
                           ' bearing and loses its spaces, so "N 45°30' E" becomes "N45°30'E".
                           If (TxtStr.StartsWith("N") Or TxtStr.StartsWith("S")) Then
                              If (TxtStr.EndsWith("E") Or TxtStr.EndsWith("W")) Then
                                 TxtStr = TxtStr.Replace(" ", "")
                              End If
                           End If
                           TxtStr = TxtStr.Replace(ControlChars.CrLf, " ")
                           ' A single-digit zero degree is padded so that "N0°12'" becomes
                           ' "N00°12'"; "N10°" holds no "N0°" and is left alone.
                           TxtStr = TxtStr.Replace("N0°", "N00°")
                           TxtStr = TxtStr.Replace("S0°", "S00°")
                           ' Pieces longer than one character are joined with a space, a lone "'"
                           ' gets a trailing space, and any other single character is glued on
                           ' directly. For example, "N45°30'15"E" and "120.50" join to
                           ' "N45°30'15"E 120.50".
                           If TxtStr.Length > 1 Then
                              PntLab.LabStr &= IIf(PntLab.LabStr.Length > 0, " ", "") & TxtStr
                           ElseIf TxtStr = "'" Then
                              PntLab.LabStr &= TxtStr & " "
                           Else
                              PntLab.LabStr &= TxtStr
                           End If
                        End If
                        ' Exploded pieces do not belong to the database, so each one is disposed
                        ' here whether or not it was MText.
                        SegObj.Dispose()
                     Next
                  End Using
                  PntLab.LabStr = PntLab.LabStr.Trim
                  ' A text of a C or L followed by a number, such as "L12" (rest "12"), is
                  ' recorded as a tag under RtnVar.Count, the index the entry takes on the next
                  ' line; "Line" has "ine" as its rest and stays an ordinary label.
                  If PntLab.LabStr.StartsWith("C") Or PntLab.LabStr.StartsWith("L") Then
                     Dim SubStr As String = PntLab.LabStr.Substring(1)
                     If IsNumeric(SubStr) Then LetDic.Add(PntLab.LabStr, RtnVar.Count)
                  End If
                  RtnVar.Add(PntLab)
               End If
            Next
            ' Segment tables are read only when at least one tag label was found.
            If LetDic.Count > 0 Then
               Dim MatChd As Boolean = False
               Dim ExtPnts As New List(Of Point2d)
               Dim SltSet As New List(Of PntLabType)
               Dim Civdoc As CivilDocument = CivilApplication.ActiveDocument
               Dim ParSgbs As ObjectIdCollection = Civdoc.GetParcelSegmentTableIds()
               Dim BrgTyps As New List(Of String)(New String() {"BEARING", "DISTANCE", "LENGTH"})
               For Each ParSgbOid As ObjectId In ParSgbs
                  Dim ParSgbTbl As ParcelSegmentTable = CType(AcdTrn.GetObject(ParSgbOid, OpenMode.ForRead), ParcelSegmentTable)
                  ' ToDataTable gives column 0 the tag of each row, and the other columns are
                  ' named by the table's header texts.
                  Dim TblDat As DataTable = ToDataTable(ParSgbTbl)
                  For Each LetVal As KeyValuePair(Of String, Integer) In LetDic
                     For RowIdx As Integer = 0 To TblDat.Rows.Count - 1
                        Dim DatRow As DataRow = TblDat.Rows(RowIdx)
                        ' Every table is searched for every tag, so when several tables hold a row
                        ' for the same tag, the table read last decides the text.
                        If DatRow.Item(0) = LetVal.Key Then
                           Dim LetBrg As String = ""
                           ' A curve tag joins the length, delta and radius columns in column
                           ' order, for example "L=25.00 D=12°00'00" R=120.00"; a column whose
                           ' header holds none of the three words is skipped.
                           If LetVal.Key.StartsWith("C") Then
                              For ColIdx As Integer = 1 To TblDat.Columns.Count - 1
                                 Dim ParTyp As String = TblDat.Columns.Item(ColIdx).ColumnName.ToUpper
                                 If ParTyp.Contains("LENGTH") Then
                                    LetBrg &= IIf(GenStrings.IsValid(LetBrg), " ", "") & "L=" & DatRow.Item(ColIdx)
                                 ElseIf ParTyp.Contains("DELTA") Then
                                    LetBrg &= IIf(GenStrings.IsValid(LetBrg), " ", "") & "D=" & DatRow.Item(ColIdx)
                                 ElseIf ParTyp.Contains("RADIUS") Then
                                    LetBrg &= IIf(GenStrings.IsValid(LetBrg), " ", "") & "R=" & DatRow.Item(ColIdx)
                                 End If
                              Next
                           ElseIf LetVal.Key.StartsWith("L") Then
                              Dim BrgVal As String = ""
                              Dim LenVal As String = ""

                              For ColIdx As Integer = 1 To TblDat.Columns.Count - 1
                                 Dim ParTyp As String = TblDat.Columns.Item(ColIdx).ColumnName.ToUpper
                                 If ParTyp.Contains("BEARING") Then
                                    BrgVal = GenStrings.StripSpaces(DatRow.Item(ColIdx).ToString)
                                    BrgVal = BrgVal.Replace("N0°", "N00°")
                                    BrgVal = BrgVal.Replace("S0°", "S00°")

                                 ElseIf ParTyp.Contains("LENGTH") Then
                                    LenVal = GenStrings.StripSpaces(DatRow.Item(ColIdx).ToString)
                                 End If
                              Next
                              ' A line tag becomes "bearing length", such as "N00°15'30"E 100.00",
                              ' only when both columns gave a value; otherwise LetBrg stays empty
                              ' and the label's text is cleared.
                              If GenStrings.IsValid(BrgVal) AndAlso GenStrings.IsValid(LenVal) Then
                                 LetBrg = GenStrings.StripSpaces(BrgVal) & " " & GenStrings.StripSpaces(LenVal)
                              End If
                           End If
                           ' The entry is rebuilt with the label's original anchor point, so only
                           ' its text changes.
                           Dim PntLab As New PntLabType
                           PntLab.PntLoc = RtnVar.Item(LetVal.Value).PntLoc
                           PntLab.LabStr = LetBrg.Trim
                           RtnVar(LetVal.Value) = PntLab
                        End If
                     Next
                  Next
               Next
            End If
         End Using
         ' Runs after the transaction has closed and touches only strings. "120.50 N45°30'15"E"
         ' splits into two words, the first numeric and the second starting with N, so it becomes
         ' "N45°30'15"E 120.50"; texts of any other shape are kept as they are.
         For ExtIdx As Integer = 0 To RtnVar.Count - 1
            Dim MatChd As Boolean = False
            Dim PntLoc As Point3d = RtnVar.Item(ExtIdx).PntLoc
            Dim LabVal As String = RtnVar.Item(ExtIdx).LabStr
            Dim ValLst As New List(Of String)(LabVal.Split(CChar(" ")))
            If ValLst.Count = 2 Then
               If IsNumeric(ValLst.Item(0)) Then
                  If ValLst.Item(1).StartsWith("N") OrElse ValLst.Item(1).StartsWith("S") Then
                     LabVal = ValLst.Item(1) & " " & ValLst.Item(0)
                     MatChd = True
                  End If
               End If
            End If
            If MatChd Then
               Dim SltSet As New PntLabType
               SltSet.PntLoc = PntLoc
               SltSet.LabStr = LabVal
               RtnVar.Item(ExtIdx) = SltSet
            End If
         Next
      End If
      EchoString(ActEdt, "DS> Collecting Boundary Labels ... Done.", True)
      GenSystem.DoEvents()
      Return RtnVar
   End Function

   ''' <summary>
   ''' One parcel's values: GetData fills every field (ExtDat only when asked), and Details fills a
   ''' subset, leaving the rest at their defaults. ValPar is True only for a parcel that was found,
   ''' so a miss returns the structure with ValPar False. PlnObj is Nothing when the base curve is
   ''' neither a Polyline nor a Polyline3d.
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
      Public ExtDat As Dictionary(Of String, String)
      Public ValPar As Boolean
   End Structure

   ''' <summary>
   ''' Walks sites and parcels like GetObjectId, fills a ParcelInfo from the first match, and stops
   ''' both loops. When nothing matches, the structure comes back with ValPar False, and ExtDat is
   ''' still filled if asked.
   ''' </summary>
   Public Function GetData(ByVal ParNam As String, Optional ByVal ExtDat As Boolean = False) As ParcelInfo
      Dim RtnVal As New ParcelInfo
      Dim ParNams As New List(Of String)(ParNam.Replace(" | ", "|").Split(CChar("|")))
      For Each SitOid As ObjectId In CivilApplication.ActiveDocument.GetSiteIds()
         Dim SitObj As Site = CType(SitOid.GetObject(OpenMode.ForRead), Site)
         If SitObj.Name.ToUpper = ParNams(0).ToUpper Then
            For Each ParOid As ObjectId In SitObj.GetParcelIds()
               Dim ParObj As Parcel = CType(ParOid.GetObject(OpenMode.ForRead), Parcel)
               ' ParNam holds "Site | Parcel"; a one-part name is both, as in AddPolyline. Site
               ' and parcel names are matched ignoring case, and the first matching parcel wins.
               If ParObj.Name.ToUpper = ParNams(Math.Min(1, ParNams.Count - 1)).ToUpper Then
                  RtnVal.AddVal = CivCommon.Address(ParObj)
                  RtnVal.AreVal = ParObj.Area
                  RtnVal.PerVal = SupExtCurve.Length2D(ParObj)
                  RtnVal.CenPnt = ParObj.Centroid
                  RtnVal.DesVal = ParObj.Description
                  RtnVal.LabPnt = ParObj.AreaSelectionLabelLocation
                  RtnVal.ObjOid = ParObj.ObjectId
                  RtnVal.ParNam = ParObj.Name
                  RtnVal.ParNum = ParObj.Number
                  RtnVal.SitNam = SitObj.Name
                  RtnVal.TaxIdv = CivCommon.TaxId(ParObj)
                  ' The count comes from the DatAid xdata and leaves out handles of erased
                  ' objects.
                  RtnVal.ObjCnt = ObjectIds(ParObj).Count
                  ' A Polyline base curve is used as is and a Polyline3d is converted; any other
                  ' curve leaves PlnObj Nothing, and that Nothing is what Clockwise receives.
                  Dim BasCrv As Autodesk.AutoCAD.DatabaseServices.Entity = ParObj.BaseCurve()
                  If TypeOf BasCrv Is Polyline Then
                     RtnVal.PlnObj = CType(BasCrv, Polyline)
                  ElseIf TypeOf BasCrv Is Polyline3d Then
                     Dim BasPl3 As Polyline3d = CType(BasCrv, Polyline3d)
                     RtnVal.PlnObj = SupExtPolyline.ToPolyline(BasPl3)
                  End If
                  RtnVal.ClkWis = SupExtPolyline.Clockwise(RtnVal.PlnObj)
                  ' Defaults that the style lookup below replaces; the fill stays Transparent when
                  ' its color is ByLayer and the layer has no alpha transparency.
                  RtnVal.ColBdr = System.Drawing.Color.White
                  RtnVal.ColFil = System.Drawing.Color.Transparent
                  Dim ParSty As ParcelStyle = CType(ParObj.StyleId.GetObject(OpenMode.ForRead), ParcelStyle)
                  Dim DisSty As DisplayStyle = ParSty.GetDisplayStylePlan(ParcelDisplayStyleType.AreaFill)
                  ' Color index 256 means ByLayer, so the fill color is taken from the layer of
                  ' the AreaFill display style, with the layer's alpha added when its transparency
                  ' is set by alpha.
                  If DisSty.Color.ColorIndex = 256 Then
                     Dim AcdDbs As Database = SupExtDatabase.ActDbs()
                     Dim LayOid As ObjectId = SupExtDatabase.LayerNameReference(AcdDbs)(DisSty.Layer)
                     Dim LayTbl As LayerTableRecord = CType(LayOid.GetObject(OpenMode.ForRead), LayerTableRecord)
                     Dim LayCol As System.Drawing.Color = LayTbl.Color.ColorValue
                     If LayTbl.Transparency.IsByAlpha Then
                        ' If building the color with the layer's alpha fails, the layer color is
                        ' used fully opaque (alpha 255).
                        Try
                           RtnVal.ColFil = System.Drawing.Color.FromArgb(LayTbl.Transparency.Alpha, LayCol.R, LayCol.G, LayCol.B)
                        Catch ex As System.Exception
                           RtnVal.ColFil = System.Drawing.Color.FromArgb(255, LayCol.R, LayCol.G, LayCol.B)
                        End Try
                     End If
                  Else
                     ' A fill color set directly on the display style is converted from its ACI
                     ' number.
                     RtnVal.ColFil = SupExtColor.ACI2System(DisSty.Color.ColorIndex)
                  End If
                  ' The border color comes from the Segments display style of the same parcel
                  ' style.
                  DisSty = ParSty.GetDisplayStylePlan(ParcelDisplayStyleType.Segments)
                  RtnVal.ColBdr = SupExtColor.ACI2System(DisSty.Color.ColorIndex)
                  RtnVal.ValPar = True
                  Exit For
               End If
            Next
         End If
         If RtnVal.ValPar = True Then Exit For
      Next
      ' GetExtended looks the parcel up again by name, so ExtDat describes the first parcel that
      ' matches ParNam.
      If ExtDat Then RtnVal.ExtDat = GetExtended(ParNam)
      Return RtnVal
   End Function

   ''' <summary>
   ''' Erases the named parcel and returns whether it was found. With DelObj, the tied objects are
   ''' erased first, using the list read from xdata before the parcel itself goes.
   ''' </summary>
   Public Function Delete(ByVal ParNam As String, Optional ByVal DelObj As Boolean = False) As Boolean
      Dim ParOid As ObjectId = GetObjectId(ParNam)
      If ParOid.IsValid Then
         Dim ParObj As Parcel = CType(ParOid.GetObject(OpenMode.ForWrite), Parcel)
         ' With DelObj the drawing objects tied to the parcel go with it.
         If DelObj Then
            For Each ObjOid As ObjectId In ObjectIds(ParObj)
               ObjOid.GetObject(OpenMode.ForWrite).Erase()
            Next
         End If
         ParObj.Erase()
      End If
      Return ParOid.IsValid
   End Function

   Public Function DescGet(ByVal ParNam As String) As String
      Dim RtnVar As String = ""
      ' TransPush comes before the lookup and TransPop is in Finally, so the pop runs even when
      ' the lookup throws.
      TransPush(ActEdt)
      Try
      Dim ParNams As New List(Of String)(ParNam.Replace(" | ", "|").Split(CChar("|")))
      For Each SitOid As ObjectId In CivilApplication.ActiveDocument.GetSiteIds()
         Dim SitObj As Site = CType(SitOid.GetObject(OpenMode.ForRead), Site)
         If SitObj.Name.ToUpper = ParNams(0).ToUpper Then
            For Each ParOid As ObjectId In SitObj.GetParcelIds()
               Dim ParObj As Parcel = CType(ParOid.GetObject(OpenMode.ForRead), Parcel)
               If ParObj.Name.ToUpper = ParNams(Math.Min(1, ParNams.Count - 1)).ToUpper Then
                  ' The first matching parcel's description is returned; with no match the result
                  ' is the empty string set at the top.
                  RtnVar = ParObj.Description
                  Exit For
               End If
            Next
         End If
      Next
      Finally
      TransPop(ActEdt)
      End Try
      Return RtnVar
   End Function

   ''' <summary>
   ''' Overwrites the description of the named parcel with NewDes, empty or not, and returns whether
   ''' the parcel was found.
   ''' </summary>
   Public Function DescPut(ByVal ParNam As String, ByVal NewDes As String) As Boolean
      Dim ParOid As ObjectId = GetObjectId(ParNam)
      If ParOid.IsValid Then
         Dim ParObj As Parcel = CType(ParOid.GetObject(OpenMode.ForWrite), Parcel)
         ParObj.Description = NewDes
      End If
      Return ParOid.IsValid
   End Function

   ''' <summary>
   ''' Lists every parcel of every listed site with its area, centroid, description, name,
   ''' perimeter, outline and orientation. It uses the current top transaction and starts none, so
   ''' it needs one already open.
   ''' </summary>
   Public Function Details() As List(Of ParcelInfo)
      Dim RtnVal As New List(Of ParcelInfo)
      Dim CiDoc As CivilDocument = CivilApplication.ActiveDocument
      Dim AcdDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
      Dim AcdTrn As Transaction = AcdDbs.TransactionManager.TopTransaction
      For Each SitOid As ObjectId In CiDoc.GetSiteIds()
         Dim SitObj As Site = AcdTrn.GetObject(SitOid, OpenMode.ForRead)
         ' A site is skipped when its name starts with "{" or ends with "}", so "{Temp}", "{Temp"
         ' and "Temp}" are all left out.
         If Not SitObj.Name.StartsWith("{") AndAlso Not SitObj.Name.EndsWith("}") Then
            For Each ParcelId As ObjectId In SitObj.GetParcelIds()
               Dim ParcelObj As Parcel = AcdTrn.GetObject(ParcelId, OpenMode.ForRead)
               Dim ParcelInf As New ParcelInfo
               ParcelInf.AreVal = ParcelObj.Area
               ParcelInf.CenPnt = ParcelObj.Centroid
               ParcelInf.DesVal = ParcelObj.Description
               ParcelInf.ObjOid = ParcelObj.ObjectId
               ParcelInf.ParNam = ParcelObj.Name
               ParcelInf.PerVal = SupExtCurve.Length2D(ParcelObj)
               ' As in GetData, a Polyline3d base curve is converted to a Polyline.
               Dim BasCrv As Autodesk.AutoCAD.DatabaseServices.Entity = ParcelObj.BaseCurve()
               ' Unlike GetData, a base curve that is neither a Polyline3d nor a Polyline makes
               ' this cast throw instead of leaving PlnObj empty.
               If TypeOf BasCrv Is Polyline3d Then ParcelInf.PlnObj = SupExtPolyline.ToPolyline(CType(BasCrv, Polyline3d)) Else ParcelInf.PlnObj = CType(BasCrv, Polyline)
               ParcelInf.ClkWis = SupExtPolyline.Clockwise(ParcelInf.PlnObj)
               ParcelInf.SitNam = SitObj.Name
               ParcelInf.ValPar = True
               RtnVal.Add(ParcelInf)
            Next
         End If
      Next
      Return RtnVal
   End Function

   ''' <summary>
   ''' Maps "Site | Parcel" to the parcel's id for every parcel in the listed sites, using the same
   ''' site-name filter as Details. The keys use " | ", which the name parsing elsewhere collapses
   ''' back, and two parcels with the same name in one site make Add throw.
   ''' </summary>
   Public Function Dictionary() As Dictionary(Of String, ObjectId)
      Dim RtnVar As New Dictionary(Of String, ObjectId)
      Dim CiDoc As CivilDocument = CivilApplication.ActiveDocument
      Dim AcdDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
      Dim AcdTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
      For Each SitOid As ObjectId In CiDoc.GetSiteIds()
         Dim SitObj As Site = AcdTrn.GetObject(SitOid, OpenMode.ForRead)
         If Not SitObj.Name.StartsWith("{") AndAlso Not SitObj.Name.EndsWith("}") Then
            For Each ParcelId As ObjectId In SitObj.GetParcelIds()
               Dim ParcelObj As Parcel = AcdTrn.GetObject(ParcelId, OpenMode.ForRead)
               RtnVar.Add(SitObj.Name & " | " & ParcelObj.Name, ParcelObj.ObjectId)
            Next
         End If
      Next
      Return RtnVar
   End Function

   ''' <summary>
   ''' Collects property values of the named parcel into a dictionary whose keys ignore case. Keys
   ''' are "classification|field" for user-defined properties and "set definition|property" for AEC
   ''' property sets, and Number, Address, Site and TaxId are then set through TrySetValue. When no
   ''' parcel matches, the dictionary comes back empty.
   ''' </summary>
   Public Function GetExtended(ByVal ParNam As String) As Dictionary(Of String, String)
      Dim RtnVar As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
      Dim ObjFnd As Boolean = False
      Dim ParNams As New List(Of String)(ParNam.Replace(" | ", "|").Split(CChar("|")))
      For Each SitOid As ObjectId In CivilApplication.ActiveDocument.GetSiteIds()
         Dim SitObj As Site = CType(SitOid.GetObject(OpenMode.ForRead), Site)
         If SitObj.Name.ToUpper = ParNams(0).ToUpper Then
            For Each ParOid As ObjectId In SitObj.GetParcelIds()
               Dim ParObj As Parcel = CType(ParOid.GetObject(OpenMode.ForRead), Parcel)
               If ParObj.Name.ToUpper = ParNams(Math.Min(1, ParNams.Count - 1)).ToUpper Then
                  Dim SitCom As Object = SitObj.AcadObject
                  Dim ParCom As Object = ParObj.AcadObject
                  ' Classification 2 is read through the site's COM object, and each of its
                  ' properties is read by name from the parcel's COM object.
                  Dim PlcDic As Object = SitCom.Parcels.Properties.GetUserDefinedPropertyClassification(2)
                  If PlcDic IsNot Nothing Then
                     Dim DicNam As String = PlcDic.Name
                     For Each PrpFld As Object In PlcDic.UserDefinedProperties
                        Dim FldNam As String = PrpFld.Name
                        Dim VarVal As String = CStr(ParCom.GetUserDefinedPropertyValue(PrpFld.Name))
                        ' Add throws on a repeated key, and because keys ignore case, names
                        ' differing only in case count as repeats.
                        RtnVar.Add(DicNam & "|" & FldNam, VarVal)
                     Next
                  End If
                  Dim ParExt As ObjectId = ParObj.ExtensionDictionary
                  If ParExt.IsValid Then
                     Dim DatSet As String = "AEC_PROPERTY_SETS"
                     Dim DbsDic As DBDictionary = CType(ParExt.GetObject(OpenMode.ForRead), DBDictionary)
                     ' AEC property sets sit in the parcel's extension dictionary under
                     ' "AEC_PROPERTY_SETS", one entry per attached set.
                     If DbsDic.Contains(DatSet) Then
                        Dim DSetOid As ObjectId = DbsDic.GetAt(DatSet)
                        Dim DSetDic As DBDictionary = CType(DSetOid.GetObject(OpenMode.ForRead), DBDictionary)
                        Using DbdIter As DbDictionaryEnumerator = DSetDic.GetEnumerator
                           While DbdIter.MoveNext
                              Dim DicEnt As System.Collections.DictionaryEntry = DbdIter.Current()
                              Dim AecDic As Object = DicEnt.Value.GetObject(OpenMode.ForRead)
                              Dim DefIdx As Object = AecDic.PropertySetDefinition.GetObject(OpenMode.ForRead)
                              For Each AecDef As Object In DefIdx.Definitions
                                 Dim VarVal As String = ""
                                 ' Automatic properties have no stored value, so they are worked
                                 ' out by the set definition for this parcel; the others are read
                                 ' from the set itself.
                                 If AecDef.Automatic Then
                                    VarVal = DefIdx.GetValue(AecDef.Id, ParOid, New ObjectIdCollection).ToString
                                 Else
                                    VarVal = AecDic.GetAt(AecDef.Id).ToString
                                 End If
                                 RtnVar.Add(AecDic.PropertySetDefinitionName & "|" & AecDef.Name, VarVal)
                              Next
                           End While
                        End Using
                     End If
                  End If
                  SupExtDictionary.TrySetValue(RtnVar, "Number", ParObj.Number.ToString)
                  SupExtDictionary.TrySetValue(RtnVar, "Address", CivCommon.Address(ParObj))
                  SupExtDictionary.TrySetValue(RtnVar, "Site", CivCommon.SiteName(ParObj))
                  SupExtDictionary.TrySetValue(RtnVar, "TaxId", CivCommon.TaxId(ParObj).ToString)
                  ObjFnd = True
                  Exit For
               End If
            Next
         End If
         If ObjFnd Then Exit For
      Next
      Return RtnVar
   End Function

   ''' <summary>
   ''' Makes sure a property set definition named "Unclassified" exists and applies to Parcel
   ''' objects, and adds a property for each key of ParDic it lacks. It then attaches that set to
   ''' the named parcel and writes each value converted to its property's type. The definitions are
   ''' added even when no parcel matches the name.
   ''' </summary>
   Public Sub SetExtended(ByVal ParNam As String, ByVal ParDic As Dictionary(Of String, String), Optional ByVal FldLst As List(Of DotNetSupp.GenDataTable.DataField) = Nothing)
      Dim AcdDbs As Database = SupExtDatabase.ActDbs()
      Dim DicNam As String = "Unclassified"
      Dim DefDic As New DictionaryPropertySetDefinitions(AcdDbs)
      If Not DefDic.Has(DicNam, SupExtEditor.ActTrn) Then
         Dim SetDef As New PropertySetDefinition()
         SetDef.SetToStandard(AcdDbs)
         SetDef.SubSetDatabaseDefaults(AcdDbs)
         SetDef.Description = "C3DTools Property Set Definition"
         Dim StrCom As New Specialized.StringCollection()
         StrCom.Add("Parcel")
         SetDef.SetAppliesToFilter(StrCom, False)
         DefDic.AddNewRecord(DicNam, SetDef)
         ' The new definition is registered with the active transaction here, before GetAt below
         ' opens it through its id.
         SupExtEditor.ActTrn.AddNewlyCreatedDBObject(SetDef, True)
      End If
      Dim DicOid As ObjectId = DefDic.GetAt(DicNam)
      Dim SetDef2 As PropertySetDefinition = CType(DicOid.GetObject(OpenMode.ForWrite), PropertySetDefinition)
      For Each ParVal As KeyValuePair(Of String, String) In ParDic
         Dim FldTyp As String = "C"
         Dim ParDef As New PropertyDefinition
         ParDef.SetToStandard(AcdDbs)
         ParDef.SubSetDatabaseDefaults(AcdDbs)
         ParDef.Name = ParVal.Key
         ParDef.Description = "C3DTools Added Property"
         ParDef.DataType = Autodesk.Aec.PropertyData.DataType.Text
         ParDef.DefaultData = ""
         ' The type comes from the FldLst entry whose FldNam equals the key exactly, including
         ' case: "N" with FldDec 2 gives "D" (Real, default 0.0), "N" with FldDec 0 gives "I"
         ' (Integer, default 0), and any other type, or a key with no entry, gives Text.
         If FldLst IsNot Nothing Then
            For Each FldDef As DotNetSupp.GenDataTable.DataField In FldLst
               If FldDef.FldNam.Equals(ParVal.Key) Then
                  If FldDef.FldTyp = "N" Then
                     FldTyp = IIf(FldDef.FldDec > 0, "D", "I")
                  Else
                     FldTyp = "C"
                  End If
                  Exit For
               End If
            Next
         End If
         Select Case FldTyp
            Case "D"
               ParDef.DataType = Autodesk.Aec.PropertyData.DataType.Real
               ParDef.DefaultData = 0.0
            Case "I"
               ParDef.DataType = Autodesk.Aec.PropertyData.DataType.Integer
               ParDef.DefaultData = 0
            Case Else
               ParDef.DataType = Autodesk.Aec.PropertyData.DataType.Text
               ParDef.DefaultData = ""
         End Select
         ' A property already in the definition keeps its own type, and the ParDef built for it on
         ' this pass is not added.
         If SetDef2.Definitions.IndexOf(ParVal.Key) = -1 Then SetDef2.Definitions.Add(ParDef)
      Next
      Dim ParOid As ObjectId = GetObjectId(ParNam)
      If ParOid.IsValid Then
         Dim ParObj As Parcel = CType(ParOid.GetObject(OpenMode.ForWrite), Parcel)
         PropertyDataServices.AddPropertySet(ParObj, SetDef2.ObjectId)
         Dim SetCol As ObjectIdCollection = PropertyDataServices.GetPropertySets(ParObj)
         For Each SetOid As ObjectId In SetCol
            Using AecSet As PropertySet = CType(SetOid.GetObject(OpenMode.ForWrite), PropertySet)
               If AecSet.PropertySetDefinitionName = DicNam Then
                  Dim DefIdx As ObjectId = AecSet.PropertySetDefinition
                  Using AecDef As PropertySetDefinition = CType(DefIdx.GetObject(OpenMode.ForWrite), PropertySetDefinition)
                     For Each PrpDef As PropertyDefinition In AecDef.Definitions
                        ' A value is written only when the property set is open for write and its
                        ' property name matches a key of ParDic exactly.
                        If AecSet.IsWriteEnabled Then
                           For Each ParVal As KeyValuePair(Of String, String) In ParDic
                              If PrpDef.Name = ParVal.Key Then
                                 Dim PrpIdx As Integer = AecSet.PropertyNameToId(PrpDef.Name)
                                 Dim VarStr As String = ParVal.Value
                                 Select Case PrpDef.DataType
                                    Case Autodesk.Aec.PropertyData.DataType.Real
                                       AecSet.SetAt(PrpIdx, DotNetSupp.GenStrings.ToDouble(VarStr))
                                    Case Autodesk.Aec.PropertyData.DataType.Integer
                                       AecSet.SetAt(PrpIdx, DotNetSupp.GenStrings.ToInteger(VarStr))
                                    Case Else
                                       AecSet.SetAt(PrpIdx, VarStr)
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

   ''' <summary>
   ''' Turns the parcel's on-screen highlight on or off; nothing in the drawing database changes,
   ''' and a name with no parcel does nothing.
   ''' </summary>
   Public Sub HighLight(ByVal ParNam As String, ByVal ShoLit As Boolean)
      Dim ParOid As ObjectId = GetObjectId(ParNam)
      If ParOid.IsValid Then
         Dim ParObj As Parcel = CType(ParOid.GetObject(OpenMode.ForRead), Parcel)
         If ShoLit Then ParObj.Highlight() Else ParObj.Unhighlight()
      End If
   End Sub

   ''' <summary>
   ''' A name with no parcel returns a default Extents3d.
   ''' </summary>
   Public Function Extents(ByVal ParNam As String) As Extents3d
      Dim RtnVal As New Extents3d
      Dim ParOid As ObjectId = GetObjectId(ParNam)
      If ParOid.IsValid Then RtnVal = CType(ParOid.GetObject(OpenMode.ForRead), Parcel).GeometricExtents
      Return RtnVal
   End Function

   ''' <summary>
   ''' Returns "Site | Parcel" for every parcel of the listed sites, with the same site-name filter
   ''' as Details. Parcel names are sorted within each site, and the whole list is then sorted again
   ''' by GenStrings.SortNumericAlpha, so the final order comes from that second sort.
   ''' </summary>
   Public Function List() As List(Of String)
      Dim RtnVal As New List(Of String)
      Dim CiDoc As CivilDocument = CivilApplication.ActiveDocument
      Dim AcdDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
      Dim AcdTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
      For Each SitOid As ObjectId In CiDoc.GetSiteIds()
         Dim SitObj As Site = AcdTrn.GetObject(SitOid, OpenMode.ForRead)
         If Not SitObj.Name.StartsWith("{") AndAlso Not SitObj.Name.EndsWith("}") Then
            Dim ParLst As New List(Of String)
            For Each ParOid As ObjectId In SitObj.GetParcelIds()
               Dim ParObj As Parcel = AcdTrn.GetObject(ParOid, OpenMode.ForRead)
               ParLst.Add(ParObj.Name)
            Next
            GenStrings.SortNumericAlpha(ParLst)
            For Each ParNam As String In ParLst
               RtnVal.Add(SitObj.Name & " | " & ParNam)
            Next
         End If
      Next
      GenStrings.SortNumericAlpha(RtnVal)
      Return RtnVal
   End Function

   ''' <summary>
   ''' Ties AddOid to the named parcel and returns whether the parcel exists afterwards. The object
   ''' is read only when no parcel matches, so an existing parcel never needs AddOid opened.
   ''' </summary>
   Public Function ObjectAdd(ByVal ParNam As String, ByVal AddOid As ObjectId) As Boolean
      If Not ParNam.Contains("|") Then ParNam = ParNam & "|" & ParNam
      Dim ParOid As ObjectId = GetObjectId(ParNam)
      ' A closed polyline added to a name that is not yet a parcel forms the parcel.
      If Not ParOid.IsValid AndAlso TypeOf AddOid.GetObject(OpenMode.ForRead) Is Polyline Then ParOid = AddPolyline(ParNam, AddOid)
      If ParOid.IsValid Then
         ' The id list is read, extended only when the id is not already in it, and written back
         ' whole. Writing it back also drops handles of erased objects, which the reader left out.
         Dim ParObj As Parcel = CType(ParOid.GetObject(OpenMode.ForWrite), Parcel)
         Dim ObjOids As List(Of ObjectId) = ObjectIds(ParObj)
         If Not ObjOids.Contains(AddOid) Then ObjOids.Add(AddOid)
         ObjectIds(ParObj, ObjOids)
      End If
      Return ParOid.IsValid
   End Function

   ''' <summary>
   ''' The type of each drawing object tied to the parcel (POLYLINE, LINE, ARC, MTEXT ...), a block
   ''' reference by its block's name (LOTPOINT).
   ''' </summary>
   Public Function ObjectList(ByVal ParNam As String) As List(Of String)
      Dim RtnVal As New List(Of String)
      Dim ParOid As ObjectId = GetObjectId(ParNam)
      If ParOid.IsValid Then
         For Each ObjOid As ObjectId In ObjectIds(CType(ParOid.GetObject(OpenMode.ForRead), Parcel))
            Dim ObjEnt As Entity = CType(ObjOid.GetObject(OpenMode.ForRead), Entity)
            ' Any other entity is reported by its .NET class name in upper case, so a DBText gives
            ' "DBTEXT".
            If TypeOf ObjEnt Is BlockReference Then
               RtnVal.Add(CType(ObjEnt, BlockReference).Name)
            Else
               RtnVal.Add(ObjEnt.GetType.Name.ToUpper)
            End If
         Next
      End If
      Return RtnVal
   End Function

   ''' <summary>
   ''' Unties AddOid from the named parcel and returns True only when it was in the list. The xdata
   ''' is rewritten either way, which drops handles of erased objects.
   ''' </summary>
   Public Function ObjectRemove(ByVal ParNam As String, ByVal AddOid As ObjectId) As Boolean
      Dim RtnVal As Boolean = False
      Dim ParOid As ObjectId = GetObjectId(ParNam)
      If ParOid.IsValid Then
         Dim ParObj As Parcel = CType(ParOid.GetObject(OpenMode.ForWrite), Parcel)
         Dim ObjOids As List(Of ObjectId) = ObjectIds(ParObj)
         RtnVal = ObjOids.Remove(AddOid)
         ObjectIds(ParObj, ObjOids)
      End If
      Return RtnVal
   End Function

   ''' <summary>
   ''' The drawing objects tied to a parcel, kept as handles (1005) in the parcel's DatAid xdata;
   ''' erased ones are passed over.
   ''' </summary>
   Private Function ObjectIds(ByVal ParObj As Parcel) As List(Of ObjectId)
      Dim RtnVal As New List(Of ObjectId)
      Dim XType As Array = Nothing, XData As Array = Nothing
      If SupExtEntity.XdataGet(ParObj, DatAid, XType, XData) Then
         ' Starts at 1 to skip the application name at index 0. Each remaining item's text is
         ' parsed as a hexadecimal handle and looked up without creating an id.
         For XIdx As Integer = 1 To XData.Length - 1
            Dim ObjOid As ObjectId = ParObj.Database.GetObjectId(False, New Handle(Long.Parse(XData(XIdx).ToString, Globalization.NumberStyles.HexNumber)), 0)
            If ObjOid.IsValid AndAlso Not ObjOid.IsErased Then RtnVal.Add(ObjOid)
         Next
      End If
      Return RtnVal
   End Function

   ''' <summary>
   ''' Replaces the parcel's DatAid xdata with the application name followed by one handle entry
   ''' (1005) per id, in list order. An empty list writes only the name, which the reader turns into
   ''' an empty list.
   ''' </summary>
   Private Sub ObjectIds(ByVal ParObj As Parcel, ByVal ObjOids As List(Of ObjectId))
      Dim XType As New List(Of Integer) From {DxfCode.ExtendedDataRegAppName}
      Dim XData As New List(Of Object) From {DatAid}
      For Each ObjOid As ObjectId In ObjOids
         XType.Add(DxfCode.ExtendedDataHandle) : XData.Add(ObjOid.Handle)
      Next
      SupExtEntity.XdataSet(ParObj, XType.ToArray, XData.ToArray)
   End Sub

   Public Function Rename(ByVal OldNam As String, ByVal NewNam As String) As Boolean
      Dim ParOid As ObjectId = GetObjectId(OldNam)
      If ParOid.IsValid Then
         ' The last part of the new name names the parcel; the parcel stays in its site.
         Dim ParNams As New List(Of String)(NewNam.Replace(" | ", "|").Split(CChar("|")))
         Dim ParObj As Parcel = CType(ParOid.GetObject(OpenMode.ForWrite), Parcel)
         ' Only the last part names the parcel, so "Site B | Lot 9" renames it to "Lot 9" in its
         ' current site, and the site part is ignored.
         ParObj.Name = ParNams(ParNams.Count - 1)
      End If
      Return ParOid.IsValid
   End Function

   ''' <summary>
   ''' The shared lookup: "Site | Parcel" is split, the site and parcel names are compared in upper
   ''' case, and the first matching parcel in a site is taken. A one-part name indexes
   ''' ParNams(Math.Min(1, 0)), so "Lot 5" needs both a site and a parcel called "Lot 5". With no
   ''' match the result is ObjectId.Null.
   ''' </summary>
   Public Function GetObjectId(ByVal ParNam As String) As ObjectId
      Dim RtnVal As ObjectId = ObjectId.Null
      Dim ParNams As New List(Of String)(ParNam.Replace(" | ", "|").Split(CChar("|")))
      For Each SitOid As ObjectId In CivilApplication.ActiveDocument.GetSiteIds()
         Dim SitObj As Site = CType(SitOid.GetObject(OpenMode.ForRead), Site)
         If SitObj.Name.ToUpper = ParNams(0).ToUpper Then
            For Each ParOid As ObjectId In SitObj.GetParcelIds()
               Dim ParObj As Parcel = CType(ParOid.GetObject(OpenMode.ForRead), Parcel)
               If ParObj.Name.ToUpper = ParNams(Math.Min(1, ParNams.Count - 1)).ToUpper Then
                  RtnVal = ParObj.ObjectId
                  ' Exit For leaves only the parcel loop, so a later site with the same name and a
                  ' matching parcel would replace the id found here.
                  Exit For
               End If
            Next
         End If
      Next
      Return RtnVal
   End Function

   ''' <summary>
   ''' Lists the segments of every loop of the parcel through its COM object. Each segment holds the
   ''' start and end XY at Z 0 and its bulge, and its loop index is stored as a double in TagDbl, so
   ''' segments of the second loop carry 1.0.
   ''' </summary>
   Public Function ParcelSegments(ByVal ParObj As Parcel) As List(Of Segment)
      Dim RtnVal As New List(Of Segment)
      Dim ParCom As Object = ParObj.AcadObject()
      Dim ParCnt As Integer = ParCom.ParcelLoops.Count
      For ParIte As Integer = 0 To ParCnt - 1
         Dim SegLst As Object = ParCom.ParcelLoops(ParIte)
         For SegIdx As Integer = 0 To (SegLst.Count - 1)
            Dim AcdSeg As New Segment
            Dim SegItm As Object = SegLst.Item(SegIdx)
            AcdSeg.BegPnt = New Point3d(SegItm.StartX, SegItm.StartY, 0)
            AcdSeg.EndPnt = New Point3d(SegItm.EndX, SegItm.EndY, 0)
            ' A segment whose Bulge cannot be read is taken as straight, with a bulge of 0.
            Try
               AcdSeg.BulFac = SegItm.Bulge
            Catch ex As System.Exception
               AcdSeg.BulFac = 0.0
            End Try
            AcdSeg.TagDbl = GenInteger.ToDouble(ParIte)
            RtnVal.Add(AcdSeg)
         Next
      Next
      Return RtnVal
   End Function

   ''' <summary>
   ''' Turns a parcel segment table into a DataTable by exploding it to its MText. The first text
   ''' becomes TableName, and the rest are keyed by their 2D location in the order set by
   ''' SortPoints2d. Distinct X positions make the columns, the first row gives the column names,
   ''' and the later rows give the data. When the table explodes to nothing, an empty DataTable is
   ''' returned.
   ''' </summary>
   Public Function ToDataTable(ByVal TblObj As ParcelSegmentTable) As DataTable
      Dim RtnVar As New DataTable
      Dim DbsCol As New DBObjectCollection
      TblObj.Explode(DbsCol)
      If DbsCol.Count > 0 Then
         Dim TxtXyd As Boolean = False
         Dim TxtDic As New SortedDictionary(Of Point2d, String)(New SortPoints2d)
         Using BlkRef As BlockReference = CType(DbsCol.Item(0), BlockReference)
            Dim SegFra As New DBObjectCollection
            BlkRef.Explode(SegFra)
            For Each SegObj As Object In SegFra
               If TypeOf SegObj Is MText Then
                  Dim MtxObj As MText = CType(SegObj, MText)
                  If TxtXyd Then
                     ' Texts are keyed by location, so two texts at the same point make Add throw.
                     TxtDic.Add(SupExtPoint3d.To2D(MtxObj.Location), MtxObj.Text)
                  Else
                     RtnVar.TableName = SegObj.Text
                     TxtXyd = True
                  End If
               End If
               SegObj.Dispose()
            Next
         End Using
         Dim XydLst As New List(Of Double)
         For Each XydKey As Point2d In TxtDic.Keys
            ' X is rounded to four decimals so that cells of one column with tiny position
            ' differences count as one column.
            Dim XydVal As Double = Math.Round(XydKey.X, 4)
            If Not XydLst.Contains(XydVal) Then XydLst.Add(XydVal)
         Next
         Dim XydIdx As Integer = 0
         Dim YntIdx As Integer = 0
         Dim XydCnt As Integer = XydLst.Count
         ' Rows are the number of texts divided by the number of columns: 3 distinct X positions
         ' and 12 texts give 4 rows, a header row and three data rows.
         Dim YntCnt As Integer = CInt(TxtDic.Count / XydCnt)
         Dim TblAry(XydCnt - 1, YntCnt - 1) As String

         ' The array is filled column by column and wraps to the next row after XydCnt cells,
         ' which relies on the sorted order giving one row's cells at a time in column order.
         For Each TxtItm As KeyValuePair(Of Point2d, String) In TxtDic
            If XydIdx = XydCnt Then
               XydIdx = 0
               YntIdx += 1
            End If
            TblAry(XydIdx, YntIdx) = TxtItm.Value
            XydIdx += 1
         Next

         For XydIdx = 0 To (XydCnt - 1)
            Dim FldNam As String = TblAry(XydIdx, 0)
            Dim FldDbl As Boolean = True
            For YntIdx = 1 To (YntCnt - 1)
               If Not IsNumeric(TblAry(XydIdx, YntIdx)) Then
                  FldDbl = False
                  Exit For
               End If
            Next
            ' A column is typed Double only when every data cell below its header is numeric;
            ' otherwise it holds strings.
            If FldDbl Then
               RtnVar.Columns.Add(FldNam, GetType(Double))
            Else
               RtnVar.Columns.Add(FldNam, GetType(String))
            End If
         Next
         ' Data rows start at 1 because row 0 of the array holds the column names.
         For YntIdx = 1 To (YntCnt - 1)
            Dim DatRow As DataRow = RtnVar.Rows.Add()
            For XydIdx = 0 To (XydCnt - 1)
               DatRow(XydIdx) = TblAry(XydIdx, YntIdx)
            Next
         Next
      End If
      Return RtnVar
   End Function

   ''' <summary>
   ''' Returns the base curve as a Polyline; a base curve of another type makes the cast throw,
   ''' whereas GetData and Details convert a Polyline3d.
   ''' </summary>
   Public Function Polyline(ByVal ParObj As Parcel) As Polyline
      Return CType(ParObj.BaseCurve, Polyline)
   End Function

End Module
