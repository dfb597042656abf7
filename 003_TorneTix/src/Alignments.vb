' Builds and queries civil alignments for the rest of the program. CreateFromPoly turns a vertex
' list into an alignment: AlignmentWriteXml writes a temporary LandXML file, the -LANDXMLIN
' command imports it, and the new alignment is then found and read back through GetInfo into an
' AlignInfo record. GetList and GetDictionary build "site | name" labels, and GetObjectId splits
' such a label to find the alignment again. PointLocation and StationOffset convert between
' station/offset and northing/easting. Most functions open objects with GetObject and do not start
' a transaction, so their callers must already have one open.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings
Imports DotNetSupp
Imports System.Text

Module Alignments
	''' <summary>
	''' Record filled by GetInfo. A default value (Nothing) leaves every field zero or null and
	''' ValAli False, so callers can test ValAli to tell a real result from a miss.
	''' </summary>
	Public Structure AlignInfo
		Public AliNam As String
		Public AliSit As String
		Public AliDes As String
		Public BegSta As Double
		Public EndSta As Double
		Public NumPts As Integer
		Public BegPnt As Point3d
		Public EndPnt As Point3d
		Public ExtBox As Extents3d
		Public TotLen As Double
		Public HorOid As ObjectId
		Public VerOid As ObjectId
		Public XtrOid As ObjectId
		Public ValAli As Boolean
	End Structure
	''' <summary>
	''' Returns a default AlignInfo with ValAli False when no alignment is found after the import.
	''' If several alignments qualify, each one overwrites the result, so the last one found is
	''' returned.
	''' </summary>
	Public Function CreateFromPoly(VtxLst As List(Of Vertex3d), AliNam As String, BegSta As Double,
								   Optional PviLst As List(Of Point2d) = Nothing) As AlignInfo
		CreateFromPoly = Nothing
		Dim OldOid As ObjectId = ObjectId.Null
		Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
			' Records the last entity before the import so that only objects added by -LANDXMLIN
			' are scanned afterwards. If the drawing is empty, OldOid is invalid and every
			' alignment is new.
			OldOid = Utils.EntLast()
			ActTrn.Commit()
		End Using
		' The same file name in the temp folder is used on every call, and the file is deleted at
		' the end.
		Dim XmlFil As String = Path.GetTempPath() & "tempfile.xml"
		AlignmentWriteXml(XmlFil, VtxLst, AliNam, BegSta, PviLst)
		Dim RetVal As Integer = 0
		' With FILEDIA at 0, the import takes its file path from the command arguments instead of
		' opening a dialog. Both variables are set back to 1 afterwards, not to the values they
		' had before.
		Application.SetSystemVariable("CMDECHO", 0)
		Application.SetSystemVariable("FILEDIA", 0)
		Using RbFromUser As New ResultBuffer
			RbFromUser.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "-LANDXMLIN"))
			RbFromUser.Add(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, XmlFil))
			RetVal = RunCommand(RbFromUser)
		End Using
		Application.SetSystemVariable("FILEDIA", 1)
		Application.SetSystemVariable("CMDECHO", 1)
		If OldOid.IsValid Then
			Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
				Dim CurOid As ObjectId = ObjectId.Null
				' Walks the drawing forward from the recorded entity with EntNext until a null id
				' comes back, so only entities created after the import are checked.
				Do
					CurOid = Utils.EntNext(OldOid)
					If CurOid.IsValid Then
						Dim CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CurOid.GetObject(OpenMode.ForRead)
						If TypeOf CurEnt Is Alignment Then
							Dim CurAli As Alignment = CurEnt
							CreateFromPoly = GetInfo(CurAli.ObjectId)
						End If
					End If
					OldOid = CurOid
				Loop While CurOid.IsNull = False
				ActTrn.Commit()
			End Using
		Else
			Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
				' Without a reference entity every alignment in the document is read, and the last
				' one in GetAlignmentIds is the one returned.
				For Each CurOid As ObjectId In CivilApplication.ActiveDocument.GetAlignmentIds
					CreateFromPoly = GetInfo(CurOid)
				Next
				ActTrn.Commit()
			End Using
		End If
		File.Delete(XmlFil)
	End Function
	''' <summary>
	''' Keys have the form "site | name". Site "Main" and alignment "A1" give "Main | A1". A
	''' siteless alignment, or one whose site name is invalid or throws, gets "&lt;None&gt;". Two
	''' alignments with the same label make Add throw an ArgumentException.
	''' </summary>
	Public Function GetDictionary() As Dictionary(Of String, ObjectId)
		Dim DidInfo As New SortedDictionary(Of String, ObjectId)
		Dim CurOid As ObjectId
		Dim CurAli As Alignment
		Dim CurNam As String
		For Each CurOid In CivilApplication.ActiveDocument.GetAlignmentIds
			CurAli = CurOid.GetObject(OpenMode.ForRead)
			CurNam = "<None>"
			If CurAli.IsSiteless = False Then
				Try
					If GenStrings.IsValid(CurAli.SiteName) Then CurNam = CurAli.SiteName
				Catch ex As Exception
				End Try
			End If
			DidInfo.Add(CurNam & " | " & CurAli.Name, CurOid)
		Next
		' The sorted entries are copied into a case-insensitive dictionary, so lookups such as
		' "main | a1" also match. Labels that differ only by case make Add throw here.
		GetDictionary = New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
		For Each CurKvp As KeyValuePair(Of String, ObjectId) In DidInfo
			GetDictionary.Add(CurKvp.Key, CurKvp.Value)
		Next
	End Function
	''' <summary>
	''' An invalid id returns the default record with ValAli False.
	''' </summary>
	Public Function GetInfo(AliOid As ObjectId) As AlignInfo
		GetInfo = Nothing
		If AliOid.IsValid Then
			Dim CurAli As Alignment = AliOid.GetObject(OpenMode.ForRead)
			GetInfo.AliNam = CurAli.Name
			GetInfo.AliDes = CurAli.Description
			GetInfo.AliSit = CurAli.SiteName
			GetInfo.BegSta = CurAli.StartingStation
			GetInfo.EndSta = CurAli.EndingStation
			' The vertex count comes from the alignment's base curve, read as a Polyline.
			GetInfo.NumPts = TryCast(CurAli.BaseCurve, Polyline).NumberOfVertices
			GetInfo.BegPnt = CurAli.StartPoint
			GetInfo.EndPnt = CurAli.EndPoint
			GetInfo.ExtBox = CurAli.GeometricExtents
			GetInfo.HorOid = CurAli.ObjectId
			' TotLen is a difference of stations. For example, stations 100 to 350 give 250.
			GetInfo.TotLen = GetInfo.EndSta - GetInfo.BegSta
			GetInfo.ValAli = True
		End If
	End Function
	''' <summary>
	''' Expects the "site | name" label that GetList and GetDictionary produce.
	''' </summary>
	Public Function GetInfo(AliNam As String) As AlignInfo
		GetInfo = Nothing
		Dim AliOid As ObjectId = ObjectId.Null
		AliOid = GetObjectId(AliNam)
		GetInfo = GetInfo(AliOid)
	End Function
	Public Function GetList() As List(Of String)
		GetList = New List(Of String)
		Dim CurAli As Alignment
		Dim CurNam As String
		For Each CurOid As ObjectId In CivilApplication.ActiveDocument.GetAlignmentIds
			CurAli = CurOid.GetObject(OpenMode.ForRead)
			CurNam = "<None>"
			If CurAli.IsSiteless = False Then
				Try
					If GenStrings.IsValid(CurAli.SiteName) Then CurNam = CurAli.SiteName
				Catch ex As Exception
				End Try
			End If
			GetList.Add(CurNam & " | " & CurAli.Name)
		Next
		GetList.Sort()
	End Function
	''' <summary>
	''' The label "Main | A1" becomes "Main|A1" and splits into {"Main","A1"}. Only the second part
	''' is compared, ignoring case, so the site is ignored and the first alignment with that name
	''' wins. The text must contain a "|" for element 1 to exist.
	''' </summary>
	Public Function GetObjectId(AliNam As String) As ObjectId
		GetObjectId = ObjectId.Null
		If GenStrings.IsValid(AliNam) Then
			Dim AliNamLst As List(Of String) = AliNam.Replace(" | ", "|").Split("|").ToList
			Dim CurAli As Alignment
			For Each CurOid As ObjectId In CivilApplication.ActiveDocument.GetAlignmentIds()
				CurAli = CurOid.GetObject(OpenMode.ForRead)
				If CurAli.Name.ToUpper = AliNamLst(1).ToUpper Then
					GetObjectId = CurAli.ObjectId
					Exit For
				End If
			Next
		End If
	End Function
	''' <summary>
	''' Returns Nothing for an invalid id. Otherwise it returns the alignment's base curve cast to
	''' Polyline, with its elevation set to 0.
	''' </summary>
	Public Function GetPolyLine(AliOid As ObjectId) As Polyline
		GetPolyLine = Nothing
		If AliOid.IsValid Then
			Dim ActEnt As Autodesk.AutoCAD.DatabaseServices.Entity = AliOid.GetObject(OpenMode.ForRead)
			Dim ActAli As Alignment = AliOid.GetObject(OpenMode.ForRead)
			GetPolyLine = CType(ActAli.BaseCurve, Polyline)
			GetPolyLine.Elevation = 0
		End If
	End Function
	''' <summary>
	''' Arguments are taken as northing then easting, while the alignment's PointLocation returns
	''' easting then northing, hence the swapped order in the call. Only PointNotOnEntityException
	''' is turned into False; any other exception propagates.
	''' </summary>
	Public Function PointLocation(AliOid As ObjectId, StaVal As Double, OfsVal As Double, ByRef RetNor As Double,
								  ByRef RetEas As Double) As Boolean
		PointLocation = False
		Dim ActAli As Alignment = AliOid.GetObject(OpenMode.ForRead)
		Try
			ActAli.PointLocation(StaVal, OfsVal, RetEas, RetNor)
			PointLocation = True
		Catch exNoPnt As PointNotOnEntityException
		End Try
	End Function
	''' <summary>
	''' Returns every feature line in the alignment's site, keyed by name and ignoring case. A
	''' siteless alignment has an invalid SiteId and gives an empty dictionary.
	''' </summary>
	Public Function RelatedFigures(AliOid As ObjectId) As Dictionary(Of String, ObjectId)
		RelatedFigures = New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
		Dim CurAli As Alignment = AliOid.GetObject(OpenMode.ForRead)
		Dim SiteOid As ObjectId = CurAli.SiteId
		If SiteOid.IsValid Then
			Dim CurSit As Site = SiteOid.GetObject(OpenMode.ForRead)
			Dim FeaLst As ObjectIdCollection = CurSit.GetFeatureLineIds()
			Dim CurFtl As FeatureLine
			For Each FtlOid As ObjectId In FeaLst
				CurFtl = FtlOid.GetObject(OpenMode.ForRead)
				RelatedFigures.Add(CurFtl.Name, FtlOid)
			Next
		End If
	End Function
	''' <summary>
	''' The second argument of AddAllowedClass requests an exact type match. A cancelled prompt
	''' returns the default record with ValAli False. On success it echoes, for example, "DS&gt;
	''' Alignment: A1 (100.00 &gt; 350.00)".
	''' </summary>
	Public Function SelectAlignment() As AlignInfo
		SelectAlignment = Nothing
		Dim prpEnt As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
		prpEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
		prpEnt.AddAllowedClass(GetType(Alignment), True)
		Dim prrEnt As PromptEntityResult = ActEdt.GetEntity(prpEnt)
		If prrEnt.Status = PromptStatus.OK Then
			Dim AliOid As ObjectId = prrEnt.ObjectId
			Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
				SelectAlignment = GetInfo(AliOid)
				EchoString(ActEdt, "DS> Alignment: " & SelectAlignment.AliNam & " (" & SelectAlignment.BegSta.ToString("0.00") & " > " & SelectAlignment.EndSta.ToString("0.00") & ")", True)
			End Using
		End If
	End Function
	''' <summary>
	''' The filter keeps only entities whose DXF start name is AECC_ALIGNMENT. A cancelled or empty
	''' selection has a null Value and returns an empty list.
	''' </summary>
	Public Function SelectAlignments() As List(Of ObjectId)
		SelectAlignments = New List(Of ObjectId)
		Dim FltVal As New List(Of TypedValue)
		FltVal.Add(New TypedValue(DxfCode.Start, "AECC_ALIGNMENT"))
		Dim SelFil As New SelectionFilter(FltVal.ToArray)
		Dim SelRst As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(FltVal.ToArray))
		If SelRst.Value IsNot Nothing Then SelectAlignments.AddRange(SelRst.Value.GetObjectIds())
	End Function
	''' <summary>
	''' Builds a .NET custom numeric format from the drawing's station settings. Precision 2 with
	''' two digits left of the plus gives "#0+00.00", which formats 1234.5 as "12+34.50". Any other
	''' delimiter position keeps MapDefault.AliStaFmt.
	''' </summary>
	Public Function StationFormat(AliOid As ObjectId) As String
		StationFormat = MapDefault.AliStaFmt
		Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
		Dim SetSta As SettingsAmbient.SettingsStation = ActDoc.Settings.DrawingSettings.AmbientSettings.Station
		Dim SetPlc As String = "." & StrDup(CInt(SetSta.Precision.Value), "0")
		Select Case SetSta.StationDelimiterPosition.Value
			Case StationDelimiterPositionType.OneDigitLeftOfThePlus
				StationFormat = "#0+0" & SetPlc
			Case StationDelimiterPositionType.TwoDigitLeftOfThePlus
				StationFormat = "#0+00" & SetPlc
			Case StationDelimiterPositionType.ThreeDigitLeftOfThePlus
				StationFormat = "#0+000" & SetPlc
			Case StationDelimiterPositionType.FourDigitLeftOfThePlus
				StationFormat = "#0+0000" & SetPlc
			Case StationDelimiterPositionType.FiveDigitLeftOfThePlus
				StationFormat = "#0+00000" & SetPlc
		End Select
	End Function
	''' <summary>
	''' Takes northing then easting and passes them swapped, in the order the alignment call
	''' expects. If the point is off the alignment, it returns False with station and offset left at
	''' 0.
	''' </summary>
	Public Function StationOffset(AliOid As ObjectId, ChkNor As Double, ChkEas As Double, ByRef RetSta As Double,
								  ByRef RetOfs As Double) As Boolean
		StationOffset = False
		RetSta = 0
		RetOfs = 0
		Dim ActAli As Alignment = AliOid.GetObject(OpenMode.ForRead)
		Try
			ActAli.StationOffset(ChkEas, ChkNor, RetSta, RetOfs)
			If ActAli.StationEquations.Count > 0 Then
				Dim StaStr As String = ActAli.GetStationStringWithEquations(RetSta)
				StaStr = StaStr.Replace("+", "")
				RetSta = GenStrings.ToDouble(StaStr)
			End If
			StationOffset = True
		Catch exNoPnt As PointNotOnEntityException
		End Try
	End Function
	''' <summary>
	''' The name is escaped so quotes, apostrophes, ampersands and angle brackets cannot break the
	''' attributes. Every coordinate is written as "Y X" with eight decimals in invariant culture,
	''' so the decimal separator is always a point.
	''' </summary>
	Private Sub AlignmentWriteXml(XmlFil As String, VtxLst As List(Of Vertex3d), AliNam As String, BegSta As Double,
								  Optional PviLst As List(Of Point2d) = Nothing)
		Dim XmlNam As String = System.Security.SecurityElement.Escape(AliNam)
		Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
			Using RetFil As New StreamWriter(XmlFil, False, Encoding.UTF8)
				RetFil.WriteLine("<?xml version=" & GenStrings.InQuotes("1.0", """") & "?>")
				RetFil.WriteLine("<LandXML xmlns=" & GenStrings.InQuotes("http://www.landxml.org/schema/LandXML-1.2", """") &
								 " xmlns:xsi=" & GenStrings.InQuotes("http://www.w3.org/2001/XMLSchema-instance", """") &
								 " xsi:schemaLocation=" & GenStrings.InQuotes("http://www.landxml.org/schema/LandXML-1.0/LandXML-1.0.Xsd", """") &
								 " version=" & GenStrings.InQuotes("1.0", """") & " date=" & GenStrings.InQuotes("2005-03-01", """") &
								 " time=" & GenStrings.InQuotes("15:12:52", """") & " readOnly=" & GenStrings.InQuotes("false", """") &
								 " language=" & GenStrings.InQuotes("English", """") & ">")
				RetFil.WriteLine(StrDup(2, " ") & "<Alignments>")
				RetFil.WriteLine(StrDup(4, " ") & "<Alignment name='" & XmlNam & "' staStart='" & BegSta.ToString(Globalization.CultureInfo.InvariantCulture) &
								 "' length='" & Vertex3dList.Length(VtxLst).ToString(Globalization.CultureInfo.InvariantCulture) & "'>")
				RetFil.WriteLine(StrDup(6, " ") & "<CoordGeom>")
				Dim CurPts, NxtPts As Point3d
				Dim CurBlg As Double
				' Segment i runs from vertex i to vertex i+1 and uses the bulge of vertex i. n
				' vertices give n-1 segments, and fewer than two vertices give none.
				For IdxVtx As Integer = 0 To VtxLst.Count - 2
					CurPts = VtxLst(IdxVtx + 0).Point
					NxtPts = VtxLst(IdxVtx + 1).Point
					CurBlg = VtxLst(IdxVtx).Bulge
					' Only an exact zero bulge is written as a straight Line. Any other bulge
					' becomes an arc, so a tiny non-zero bulge still produces a Curve element.
					If CurBlg.Equals(0) Then
						RetFil.WriteLine(StrDup(8, " ") & "<Line>")
						RetFil.WriteLine(StrDup(10, " ") & "<Start>" & CurPts.Y.ToString("F8", Globalization.CultureInfo.InvariantCulture) & " " & CurPts.X.ToString("F8", Globalization.CultureInfo.InvariantCulture) & "</Start>")
						RetFil.WriteLine(StrDup(10, " ") & "<End>" & NxtPts.Y.ToString("F8", Globalization.CultureInfo.InvariantCulture) & " " & NxtPts.X.ToString("F8", Globalization.CultureInfo.InvariantCulture) & "</End>")
						RetFil.WriteLine(StrDup(8, " ") & "</Line>")
					Else
						' The points are flattened to 2D and raised back to 3D so the arc lies in
						' the XY plane whatever the vertex Z values are. A bulge of 1 describes a
						' half circle, so a chord of 10 gives radius 5. The arc direction sets rot
						' to cw or ccw.
						Using ArcVal As CircularArc3d = CircularArcBy.ChordBulge(To3D(SupExtPoint3d.To2D(CurPts)), To3D(SupExtPoint3d.To2D(NxtPts)), CurBlg, ArcDirFromBulge(CurBlg))
							RetFil.WriteLine(StrDup(8, " ") & "<Curve rot='" & IIf(ExtCircularArc.Clockwise(ArcVal), "cw", "ccw") & "' radius='" & ArcVal.Radius.ToString(Globalization.CultureInfo.InvariantCulture) & "' crvType='arc'>")
							RetFil.WriteLine(StrDup(10, " ") & "<Start>" & CurPts.Y.ToString("F8", Globalization.CultureInfo.InvariantCulture) & " " & CurPts.X.ToString("F8", Globalization.CultureInfo.InvariantCulture) & "</Start>")
							RetFil.WriteLine(StrDup(10, " ") & "<Center>" & ArcVal.Center.Y.ToString("F8", Globalization.CultureInfo.InvariantCulture) & " " & ArcVal.Center.X.ToString("F8", Globalization.CultureInfo.InvariantCulture) & "</Center>")
							RetFil.WriteLine(StrDup(10, " ") & "<End>" & NxtPts.Y.ToString("F8", Globalization.CultureInfo.InvariantCulture) & " " & NxtPts.X.ToString("F8", Globalization.CultureInfo.InvariantCulture) & "</End>")
							RetFil.WriteLine(StrDup(8, " ") & "</Curve>")
						End Using
					End If
				Next
				RetFil.WriteLine(StrDup(6, " ") & "</CoordGeom>")
				' The profile block is written only when the PVI list has exactly as many entries
				' as the vertex list; otherwise it is left out with no error. Each PVI is written
				' as X then Y in invariant culture.
				If PviLst IsNot Nothing Then
					If PviLst.Count = VtxLst.Count Then
						RetFil.WriteLine(StrDup(4, " ") & "<Profile name='" & XmlNam & "'>")
						RetFil.WriteLine(StrDup(6, " ") & "<ProfAlign name='" & "PVI List - " & XmlNam & "'>")
						For Each CurPvi As Point2d In PviLst
							RetFil.WriteLine(StrDup(8, " ") & "<PVI>" & CurPvi.X.ToString(Globalization.CultureInfo.InvariantCulture) & " " & CurPvi.Y.ToString(Globalization.CultureInfo.InvariantCulture) & "</PVI>")
						Next
						RetFil.WriteLine(StrDup(6, " ") & "</ProfAlign>")
						RetFil.WriteLine(StrDup(4, " ") & "</Profile>")
					End If
				End If
				RetFil.WriteLine(StrDup(4, " ") & "</Alignment>")
				RetFil.WriteLine(StrDup(2, " ") & "</Alignments>")
				RetFil.WriteLine("</LandXML>")
				RetFil.Close()
			End Using
			ActTrn.Commit()
		End Using
	End Sub
End Module
