' Computes and plots a survey traverse held in the WrkGrd grid of a partial form class. CoordCalc
' walks the grid rows in order, seeding the shared working list TrvPts from the stored survey
' points, and reduces each TR or SS observation from its occupied point to a northing, easting and
' elevation. It writes that result both into the row's raw coordinate cells and into TrvPts.
' PltBeg_Click reads those raw cells, merges them into the stored point set, writes it out, and
' then draws one two-vertex 3D polyline per drawable observation inside a single drawing
' transaction. AddRecord appends grid rows in the positional column order that the other methods
' read by name.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports DotNetSupp

Partial Public Class PntAddTraverse
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Plot button handler: the first pass saves every grid station as a stored point, and the
    ''' second pass draws the occupied-to-station lines from the refreshed point set.
    ''' </summary>
    Private Sub PltBeg_Click(sender As Object, e As EventArgs) Handles PltBeg.Click
        Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            ' Model space is opened for write inside this transaction, so every polyline appended
            ' below is committed or discarded together.
            Dim btr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Dim AllPts As List(Of SurveyPoint) = Points.GetAll()

            '***************************************************************
            '*  MAKE SURE TRAVERSE STATIONS TO BE PLOTTED GET WRITTEN OUT  *
            '***************************************************************
            Dim MrgPts As New List(Of SurveyPoint)(AllPts)
            ' The loop stops at RowCount - 2, so the final grid row is never read.
            For Row As Integer = 0 To (WrkGrd.RowCount - 2)
                Dim ShtCod As String = WrkGrd("ShtCod", Row).Value.ToString
                Dim StoPnt As String = WrkGrd("StoPnt", Row).Value.ToString
                ' An existing stored point with this number is overwritten in place with the
                ' grid's raw coordinates and description. Otherwise a new point is built.
                Dim Loc As Integer = PointList.IndexOf(MrgPts, StoPnt)
                If Loc <> -1 Then
                    Dim OnePnt As SurveyPoint = MrgPts(Loc)
                    OnePnt.Northing = Val(WrkGrd("RawNor", Row).Value)
                    OnePnt.Easting = Val(WrkGrd("RawEas", Row).Value)
                    OnePnt.Elevation = Val(WrkGrd("RawElv", Row).Value)
                    OnePnt.RawDescription = WrkGrd("PntDes", Row).FormattedValue
                    OnePnt.FullDescription = WrkGrd("PntDes", Row).FormattedValue
                    MrgPts(Loc) = OnePnt
                Else
                    Dim OnePnt As New SurveyPoint
                    OnePnt.Point = WrkGrd("StoPnt", Row).Value.ToString
                    OnePnt.Northing = Val(WrkGrd("RawNor", Row).Value)
                    OnePnt.Easting = Val(WrkGrd("RawEas", Row).Value)
                    OnePnt.Elevation = Val(WrkGrd("RawElv", Row).Value)
                    OnePnt.RawDescription = WrkGrd("PntDes", Row).FormattedValue
                    OnePnt.FullDescription = WrkGrd("PntDes", Row).FormattedValue
                    'Don't add Point 0 (ALL nulls)
                    If OnePnt.Northing <> 0 OrElse OnePnt.Easting <> 0 Then
                        ' Only reached when northing or easting is non-zero, so a row whose raw
                        ' cells are blank or zero adds no point.
                        MrgPts.Add(OnePnt)
                    End If
                End If
                'Update Progress Bar
                PntPro.Value = CInt(Row / Math.Max(WrkGrd.RowCount - 2, 1) * 100)
            Next Row
            'Write out all the points
            Points.Add(MrgPts, True, "")

            '***********************************************
            '*  DRAW TRAVERSE STATIONS AS 3D POLYLINES  *
            '***********************************************
            AllPts = Points.GetAll()
            ' AllPts is reloaded after Points.Add, so the line ends below use the coordinates just
            ' written rather than the pre-merge values.
            For Row As Integer = 0 To (WrkGrd.RowCount - 2)
                Dim DrwItm As Boolean = True
                Dim DrwLyr As String = "0"

                Dim ShtCod As String = WrkGrd("ShtCod", Row).FormattedValue
                Dim OccPnt As String = WrkGrd("OccPnt", Row).FormattedValue
                Dim StoPnt As String = WrkGrd("StoPnt", Row).FormattedValue

                ' TR and SS rows are drawn only when their check box is ticked, on the layer named
                ' in the matching text box. Any other code, such as SP, keeps DrwItm True and
                ' draws on layer "0" if both point fields are filled.
                Select Case ShtCod
                    Case "TR"
                        If PltTrl.Checked = False Then
                            DrwItm = False
                        Else
                            DrwLyr = PltTl1.Text
                        End If
                    Case "SS"
                        If PltSsl.Checked = False Then
                            DrwItm = False
                        Else
                            DrwLyr = PltSl1.Text
                        End If
                End Select
                If DrwItm = True Then
                    If OccPnt.Length > 0 Then
                        If StoPnt.Length > 0 Then
                            ' Both ends are resolved by point number from the reloaded list. Each
                            ' segment runs from the occupied point to the observed station.
                            Dim OccLoc As Point3d = PointList.LocationOf(AllPts, OccPnt)
                            Dim StoLoc As Point3d = PointList.LocationOf(AllPts, StoPnt)

                            Dim Points3D As New Point3dCollection
                            Points3D.Add(OccLoc)
                            Points3D.Add(StoLoc)

                            ' The polyline is an open SimplePoly with exactly two vertices, one
                            ' segment per grid row.
                            Using PlyObj As New Polyline3d(Poly3dType.SimplePoly, Points3D, False)
                                PlyObj.SetDatabaseDefaults()
                                PlyObj.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), DrwLyr, -1)
                                ' The entity must be appended to model space before it is
                                ' registered with the transaction; Commit then makes it permanent.
                                btr.AppendEntity(PlyObj)
                                tr.AddNewlyCreatedDBObject(PlyObj, True)
                            End Using 'PlyObj
                        End If
                    End If
                End If
                ' The percentage runs from 0 to 100 over the rows read. For example, with RowCount
                ' 6, rows 0 to 4 are divided by 4, so row 2 gives 50 and row 4 gives 100. Math.Max
                ' keeps the divisor at 1 when only one row is read.
                LinPro.Value = CInt(Row / Math.Max(WrkGrd.RowCount - 2, 1) * 100)
            Next Row
            tr.Commit()
        End Using 'tr
    End Sub

    ''' <summary>
    ''' The single-letter arguments are passed positionally to Rows.Add, so their order must match
    ''' the grid's column order.
    ''' </summary>
    Private Sub AddRecord(ByVal TG As String, ByVal OP As String, ByVal PC As String, ByVal AT As String,
        ByVal BP As String, ByVal HA As String, ByVal VA As String, ByVal SD As String,
        ByVal HI As String, ByVal HR As String, ByVal PT As String,
        ByVal NC As String, ByVal EC As String, ByVal EL As String, ByVal DE As String)
        Dim TraversePlotting As Boolean = IIf(TG = "T", True, False)
        ' The first cell is a Boolean that is True only when TG is "T". Three empty strings fill
        ' the cells between the elevation value and the description.
        WrkGrd.Rows.Add(TraversePlotting, OP, PC, AT, BP, HA, VA, SD, HI, HR, PT, NC, EC, EL, "", "", "", DE)
    End Sub

    ''' <summary>
    ''' Flag 0 recomputes every row with an editor progress meter. Flag n above 0 recomputes only
    ''' row n - 1, with no progress meter.
    ''' </summary>
    Private Sub CoordCalc(Optional ByVal Flag As Integer = 0)
        Dim Val1 As Double 'Input buffer variable
        ' The distance scale is parsed once and cached in Tag for the slope reduction below. Text
        ' that is not numeric makes CDbl throw before any row is touched.
        DisScl.Tag = CDbl(DisScl.Text)
        ' TrvPts is seeded from the stored points only while it is empty. After that it carries
        ' coordinates computed by earlier calls.
        If TrvPts.Count = 0 Then
            Dim AllPts As List(Of SurveyPoint) = Points.GetAll()
            If AllPts.Count > 0 Then
                TrvPts.AddRange(AllPts.ToArray)
            End If
        End If
        Dim start, cease As Integer
        If Flag > 0 Then
            start = Flag - 1
            cease = Flag - 1
        Else
            start = 0
            cease = WrkGrd.Rows.Count - 1
        End If
        If Flag = 0 Then SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", cease - start + 1)
        ' Column auto-sizing is switched off while cells are rewritten and restored to Fill after
        ' the loop, so the grid is not resized on every cell change.
        WrkGrd.SuspendLayout()
        For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
            WrkGrd.Columns(Coln).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        Next Coln
        WrkGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        For Row As Integer = start To cease
            ' Hidden rows are skipped entirely, including the progress bump.
            If WrkGrd.Rows(Row).Visible = True Then
                Dim ShtCod As String = Trim(WrkGrd("ShtCod", Row).Value)
                Select Case ShtCod
                    Case "SP" 'START POINT
                        ' A start point supplies known coordinates. It updates or adds its entry
                        ' in TrvPts so later rows can occupy it.
                        Dim StoPnt0 As String = Trim(WrkGrd("StoPnt", Row).Value)
                        Dim Loc As Integer = PointList.IndexOf(TrvPts, StoPnt0)
                        If Loc > -1 Then
                            Dim OnePnt As SurveyPoint = TrvPts(Loc)
                            OnePnt.Northing = Val(Trim(WrkGrd("RawNor", Row).Value))
                            OnePnt.Easting = Val(Trim(WrkGrd("RawEas", Row).Value))
                            OnePnt.Elevation = Val(Trim(WrkGrd("RawElv", Row).Value))
                            TrvPts(Loc) = OnePnt
                        Else
                            Dim OnePnt As New SurveyPoint
                            OnePnt.Point = Trim(WrkGrd("StoPnt", Row).Value)
                            OnePnt.Northing = WrkGrd("RawNor", Row).Value
                            OnePnt.Easting = WrkGrd("RawEas", Row).Value
                            ' The elevation is taken only when the cell passes GenStrings.IsValid,
                            ' so a start point may have no elevation.
                            If GenStrings.IsValid(Trim(WrkGrd("RawElv", Row).Value)) Then OnePnt.Elevation = WrkGrd("RawElv", Row).Value
                            TrvPts.Add(OnePnt)
                        End If
                    Case "TR", "SS" 'OBSERVATION POINT
                        'ADD BLANKED CELLS
                        WrkGrd("RawNor", Row).Value = ""
                        WrkGrd("RawEas", Row).Value = ""
                        WrkGrd("RawElv", Row).Value = ""
                        Dim OccPnt As String = Trim(WrkGrd("OccPnt", Row).Value)
                        Dim Loc As Integer = PointList.IndexOf(TrvPts, OccPnt)
                        If Loc > -1 Then
                            Dim Found As Boolean = True
                            Dim FrmNor As Double = TrvPts(Loc).Northing
                            Dim FrmEas As Double = TrvPts(Loc).Easting
                            Dim FrmElv As Double = TrvPts(Loc).Elevation

                            'CALCULATE AZIMUTH FROM FORWARD SIGHT
                            Dim LclVa1 As Double
                            Dim FrmCrd As Point3d
                            Dim ToCrd As Point3d
                            Dim HorAng As Double
                            Dim VerAng As Double
                            Dim ToNor As Double
                            Dim ToEas As Double
                            Dim ToElv As Double
                            Dim AngTyp As String = Trim(WrkGrd("AngTyp", Row).Value)
                            ' Val1 ends up as a decimal-degree azimuth, measured clockwise from
                            ' north, from the occupied point to the observed point.
                            Select Case AngTyp
                                Case "AZ"   'AZIMUTHS
                                    Val1 = GenConvert.Dms2DD(Trim(WrkGrd("HorAng", Row).Value))
                                Case "NE", "SE", "SW", "NW"   'BEARINGS
                                    ' The quadrant letters wrap the angle: AngTyp "SW" with angle
                                    ' text h becomes "S" + h + "W" before conversion.
                                    Val1 = GenConvert.Brg2Az(Microsoft.VisualBasic.Left(AngTyp, 1) +
                                                  Trim(WrkGrd("HorAng", Row).Value) +
                                                  Microsoft.VisualBasic.Right(AngTyp, 1))
                                Case "AL", "AR", "DL", "DR" 'INTERIOR ANGLE OR EXTERIOR DEFLECTION
                                    Dim BakPnt As String = Trim(WrkGrd("BakPnt", Row).Value)
                                    Dim Loc2 As Integer = PointList.IndexOf(TrvPts, BakPnt)
                                    If Loc2 = -1 Then
                                        Found = False
                                    Else
                                        ' The backsight azimuth is taken in plan with X as easting
                                        ' and Y as northing. The occupied point's elevation is
                                        ' ignored.
                                        FrmCrd = New Point3d(FrmEas, FrmNor, 0)
                                        ToCrd = TrvPts(Loc2).Location
                                        HorAng = SupExtMath.Azimuth(FrmCrd, ToCrd)
                                        Dim TurAng As String = Trim(WrkGrd("HorAng", Row).Value)
                                        LclVa1 = GenConvert.Dms2DD(TurAng)
                                        ' With a backsight azimuth of 90 and an angle of 45, AR
                                        ' gives 135, AL gives 405 (wrapped to 45), DL gives 225
                                        ' and DR gives 315.
                                        Select Case AngTyp 'INTERIOR ANGLE OR EXTERIOR DEFLECTION
                                            Case "AL"
                                                Val1 = HorAng + (360.0 - LclVa1)
                                            Case "AR"
                                                Val1 = HorAng + LclVa1
                                            Case "DL"
                                                Val1 = HorAng + 180.0 - LclVa1
                                            Case "DR"
                                                Val1 = HorAng + 180.0 + LclVa1
                                        End Select
                                    End If
                                Case Else
                                    Found = False
                            End Select
                            ' Only one 360 is removed, so a sum such as 900 stays above 360. The
                            ' sine and cosine used below give the same result either way.
                            If Val1 > 360 Then Val1 -= 360

                            'CALCULATE COORDINATES
                            If Found = True Then
                                ' The vertical angle becomes a zenith angle. A blank cell means 90
                                ' (level), "+5" gives 85, "-5" gives 95, and an unsigned value is
                                ' used as a zenith angle directly.
                                Dim VerAng0 As String = Trim(WrkGrd("VerAng", Row).Value)
                                If VerAng0 = "" Then
                                    VerAng = 90
                                Else
                                    If Microsoft.VisualBasic.Left(VerAng0, 1) = "+" Then
                                        VerAng = 90 - GenConvert.Dms2DD(Microsoft.VisualBasic.Right(VerAng0, Len(VerAng0) - 1))
                                    Else
                                        If Microsoft.VisualBasic.Left(VerAng0, 1) = "-" Then
                                            VerAng = 90 + GenConvert.Dms2DD(Microsoft.VisualBasic.Right(VerAng0, Len(VerAng0) - 1))
                                        Else
                                            VerAng = GenConvert.Dms2DD(VerAng0)
                                        End If
                                    End If
                                End If

                                Dim Slop As String = Trim(WrkGrd("SlpDis", Row).Value)
                                ' Despite the names, VrtDis is the plan distance, slope ×
                                ' sin(zenith) × scale, and HorDis is the height difference, slope
                                ' × cos(zenith), which is not scaled. With zenith 85, slope 100
                                ' and scale 1, these give about 99.62 and 8.72.
                                Dim VrtDis As Double = Math.Abs((Math.Sin(VerAng * (Math.PI / 180)) * Slop)) * DisScl.Tag
                                Dim HorDis As Double
                                ' Exactly 90 is forced to a zero rise, because cos of 90° in
                                ' floating point is a tiny non-zero value.
                                If VerAng = 90 Then
                                    HorDis = 0
                                Else
                                    HorDis = Math.Cos(VerAng * (Math.PI / 180)) * Slop
                                End If
                                Dim InsHgt As Double = Val(WrkGrd("InsHgt", Row).Value)
                                Dim RodHgt As Double = Val(WrkGrd("RodHgt", Row).Value)

                                ' The plan distance is applied along the azimuth: at azimuth 90,
                                ' only easting grows.
                                ToNor = FrmNor + VrtDis * Math.Cos(Val1 * (Math.PI / 180))
                                ToEas = FrmEas + VrtDis * Math.Sin(Val1 * (Math.PI / 180))
                                ' The instrument height is added and the rod height subtracted
                                ' using absolute values, so their signs are ignored. From
                                ' elevation 100 with a rise of 8.72, HI 1.5 and HR 2.0, the result
                                ' is 108.22.
                                ToElv = FrmElv + HorDis + (1.0 * Math.Abs(InsHgt)) - (1.0 * Math.Abs(RodHgt))
                                WrkGrd("RawNor", Row).Value = ToNor
                                WrkGrd("RawEas", Row).Value = ToEas
                                WrkGrd("RawElv", Row).Value = ToElv

                                'SAVE COORDINATES WHEN GO UP OR DOWN STREAM
                                Dim StoPnt0 As String = Trim(WrkGrd("StoPnt", Row).Value)
                                ' The observed point is stored back into TrvPts, so rows must be
                                ' ordered such that a station is computed before any later row
                                ' occupies it or uses it as a backsight.
                                Dim Loc2 As Integer = PointList.IndexOf(TrvPts, StoPnt0)
                                If Loc2 > -1 Then
                                    Dim OnePnt As SurveyPoint = TrvPts(Loc2)
                                    OnePnt.Northing = ToNor
                                    OnePnt.Easting = ToEas
                                    OnePnt.Elevation = ToElv
                                    TrvPts(Loc2) = OnePnt
                                Else
                                    Dim OnePnt As New SurveyPoint
                                    OnePnt.Point = StoPnt0
                                    OnePnt.Northing = ToNor
                                    OnePnt.Easting = ToEas
                                    OnePnt.Elevation = ToElv
                                    TrvPts.Add(OnePnt)
                                End If
                            End If
                        End If
                End Select
                If Flag = 0 Then SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            End If
        Next Row
        ' The Fill sizing switched off before the loop is restored here, after all cells have been
        ' written.
        WrkGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        For Coln As Integer = 0 To WrkGrd.ColumnCount - 1
            WrkGrd.Columns(Coln).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Next Coln
        WrkGrd.ResumeLayout()
        If Flag = 0 Then SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
    End Sub

End Class
