' Drives a parcel summary form inside AutoCAD. The user ticks report fields in a grid whose
' columns hold the field key, an include flag and a column caption, and picks parcels from a list.
' GenReport then turns each selected parcel polyline into a DataTable row and renders the title,
' header and table as HTML in the WebWin browser. Grid reordering, edits and checkbox changes
' rerun GenReport whenever a parcel is selected, while the formatting controls only re-render the
' cached RepTit, RepHdr and RepTbl. Field order, flags, captions, splitter widths and the chord
' option are read from the registry on load and written back on closing.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms
Imports DotNetSupp

Public Class ParSumReport

#Region "Private Data"

    ''' <summary>
    ''' Starts True so that the formatting handlers ignore the control changes made while Load fills
    ''' the form; Load clears it at the end. It is set again while a grid cell is being edited.
    ''' </summary>
    Private IsInit As Boolean = True
    Private RepTit As String = ""
    ''' <summary>
    ''' RepHdr, RepTbl and RepTit are kept after GenReport so the formatting handlers and export
    ''' buttons can reuse the last report without recomputing it.
    ''' </summary>
    Private RepHdr As Dictionary(Of String, String)
    Private RepTbl As DataTable
    ''' <summary>
    ''' Filled on the first run that needs alignment data and reused afterwards; alignments added to
    ''' the drawing later are not picked up while the form stays open.
    ''' </summary>
    Private AliDic As New Dictionary(Of String, ObjectId)
    ''' <summary>
    ''' Filled on the first run that asks for closure fields and reused on later runs in the same
    ''' way.
    ''' </summary>
    Private LabLst As New List(Of SupExtEditor.PntLabType)
    ''' <summary>
    ''' Registry section name for this form's saved settings, also passed as the help topic key.
    ''' </summary>
    Private ObjKey As String = "ParSumRep"

#End Region

#Region "Grid Events"

    ''' <summary>
    ''' Each move button reorders the grid rows and rebuilds the report, because column order in
    ''' RepTbl follows grid row order; with no parcel selected only the grid changes.
    ''' </summary>
    Private Sub FldBot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldBot.Click
        SupExtDataGrid.MoveRowsToBottom(Me.FldGrd)
        If Not Me.ParLst.SelectedIndex < 0 Then GenReport()
    End Sub

    Private Sub FldDnn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldDnn.Click
        SupExtDataGrid.MoveRowsDown(Me.FldGrd)
        If Not Me.ParLst.SelectedIndex < 0 Then GenReport()
    End Sub

    Private Sub FldTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldTop.Click
        SupExtDataGrid.MoveRowsToTop(Me.FldGrd)
        If Not Me.ParLst.SelectedIndex < 0 Then GenReport()
    End Sub

    Private Sub FldUpp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldUpp.Click
        SupExtDataGrid.MoveRowsUp(Me.FldGrd)
        If Not Me.ParLst.SelectedIndex < 0 Then GenReport()
    End Sub

    Private Sub FldGrd_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles FldGrd.CellBeginEdit
        ' Raising IsInit during a cell edit stops the formatting handlers from re-rendering until
        ' CellEndEdit clears it and regenerates.
        Me.IsInit = True
    End Sub

    Private Sub FldGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FldGrd.CellEndEdit
        Me.IsInit = False
        If Not Me.ParLst.SelectedIndex < 0 Then GenReport()
    End Sub

    Private Sub FldGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldGrd.CurrentCellDirtyStateChanged
        If Me.FldGrd.IsCurrentCellDirty Then
            ' Checkbox cells don't raise CellEndEdit until focus leaves the cell, so the edit is
            ' committed at once so that ticking a field updates the report immediately.
            If Me.FldGrd.Columns(Me.FldGrd.CurrentCell.ColumnIndex).CellType Is GetType(DataGridViewCheckBoxCell) Then
                Me.FldGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
                If Not Me.ParLst.SelectedIndex < 0 Then GenReport()
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Builds RepHdr and RepTbl from the checked grid rows and the selected parcels, then renders
    ''' them; the grid is disabled for the duration so that no edit can re-enter while parcels are
    ''' processed.
    ''' </summary>
    Private Sub GenReport()

        'disable data grid

        Me.FldGrd.Enabled = False

        'clear report data

        Me.RepHdr = New Dictionary(Of String, String)
        ' The header holds the full drawing path and the current date and time, both rebuilt on
        ' every run.
        Me.RepHdr.Add("Drawing:", SupExtEditor.DwgFull(SupExtEditor.ActEdt))
        Me.RepHdr.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))

        'get desired data from field grid
        'collect fields to process

        Dim ClcCal As Boolean = False
        Dim ClcDim As Boolean = False
        ' Caption of the percent-of-total column, left empty unless the ParPerAre row is checked;
        ' the percentages can only be filled after every parcel area is known.
        Dim DimPer As String = ""
        ' Area of each processed parcel keyed by its list label, used later for the percent
        ' column.
        Dim PerTot As New Dictionary(Of String, Double)
        Me.RepTbl = New DataTable
        ' Name is always the first column and holds the parcel label; every other column is named
        ' by a grid caption.
        Me.RepTbl.Columns.Add("Name", GetType(String))

        ' Keys in NumInt become Int32 columns and keys in NumStr become String columns; every
        ' other key falls through to Double, which matters because only Double columns are
        ' totalled in the sums row.
        Dim NumInt As New List(Of String)({"ParNumSeg:", "ParNumVal:", "ParNumVtx:"})
        Dim NumStr As New List(Of String)({"CloDirAzi:", "CloDirBrg:", "CloRatVal:",
                                           "CloTrvDat:", "CloPntCrd:", "DimAliNam:",
                                           "ParAddVal:", "ParDesTxt:", "ParPntCrd:",
                                           "ParExtDat:", "ParOrgPnt:", "ParTaxIdv:"})
        ' Column 0 holds the key with a trailing colon, column 1 the include flag and column 2 the
        ' caption used as the DataTable column name, so two checked rows with the same caption, or
        ' a caption of Name, make Columns.Add throw.
        For r As Int32 = 0 To Me.FldGrd.RowCount - 1
            If Me.FldGrd.Item(1, r).Value = True Then
                'use the row
                If NumStr.Contains(CStr(Me.FldGrd.Item(0, r).Value)) Then
                    Me.RepTbl.Columns.Add(CStr(Me.FldGrd.Item(2, r).Value), GetType(String))
                ElseIf NumInt.Contains(CStr(Me.FldGrd.Item(0, r).Value)) Then
                    Me.RepTbl.Columns.Add(CStr(Me.FldGrd.Item(2, r).Value), GetType(Int32))
                Else
                    Me.RepTbl.Columns.Add(CStr(Me.FldGrd.Item(2, r).Value), GetType(Double))
                End If
                ' Any checked key starting with Clo turns on the closure calculation and any
                ' starting with Dim turns on the alignment search; otherwise both costly steps are
                ' skipped.
                If Me.FldGrd.Item(0, r).Value.ToString.StartsWith("Clo") Then ClcCal = True
                If Me.FldGrd.Item(0, r).Value.ToString.StartsWith("Dim") Then ClcDim = True
                If Me.FldGrd.Item(0, r).Value = "ParPerAre:" Then DimPer = CStr(Me.FldGrd.Item(2, r).Value)
            End If
        Next

        'gather labels if calling for callout data

        If ClcCal And Me.LabLst.Count = 0 Then
            ' Labels are gathered only when LabLst is still empty.
            Me.LabLst = Parcels.CollectLabels
        End If

        'gather local alignment object data for all alignments in drawing

        If ClcDim And Me.AliDic.Count = 0 Then
            ' The alignment dictionary is read inside its own transaction, and only on the first
            ' run that needs it.
            Using ATrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Me.AliDic = Alignments.GetDictionary
                ATrx.Commit()
            End Using
        End If

        'generate report data

        Using ObjTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The progress maximum is the selection count minus one, matching the zero-based loop
            ' below.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", Me.ParLst.SelectedItems.Count - 1)

            For pc As Int32 = 0 To Me.ParLst.SelectedItems.Count - 1

                Dim ParLab As String = CStr(Me.ParLst.SelectedItems(pc))

                StaLab.Text = "Evaluating Parcel (" & ParLab & ") ... "
                ' Lets the status label repaint between parcels, since the loop runs on the UI
                ' thread.
                GenSystem.DoEvents()

                'get parcel

                Dim ParInf As Parcels.ParcelInfo = Parcels.GetData(ParLab, False)
                Dim ParObj As Polyline = ParInf.PlnObj
                Dim IsClkWse As Boolean = SupExtPolyline.Clockwise(ParObj)
                ' Midpoints measured along each segment, one per segment, used later to tell which
                ' side of its chord an arc bulges to.
                Dim ParSid As List(Of Point3d) = SupExtCurve.MidPoints(ParObj)

                'gather parcel vertices

                Dim Points As List(Of Point3d) = Nothing
                Dim Bulges As List(Of Double) = Nothing
                ' Points receives the polyline vertices in order; they feed the coordinate fields,
                ' the alignment offsets and the inside test for arc areas.
                SupExtPolyline.GetData(ParObj, Points, Bulges)

                'process data, if needed

                Dim ParClo As New Dictionary(Of String, String)
                Dim CloStr As String = ""
                Dim LabStr As String = ""
                If ClcCal Then

                    'calculate closure info

                    'generate using callouts
                    'need to have all segments labeled in order for this to work

                    Dim NoNGef As Boolean = False
                    ' Maps a 1-based segment number to the upper-cased text of every callout label
                    ' lying on that segment.
                    Dim VerNdx As New Dictionary(Of Int32, String)
                    For Each PntLab As SupExtEditor.PntLabType In Me.LabLst
                        Dim ParSeg As Double = SupExtCurve.Segment(ParObj, PntLab.PntLoc)
                        If ParSeg > -1 Then
                            ' Segment returns the curve parameter under the label, or -1 when the
                            ' label is not on this parcel; for example a parameter of 2.4 lies on
                            ' the third segment, so Fix gives 2 and the key is 3.
                            Dim VerIdx As Int32 = Fix(ParSeg) + 1
                            If VerNdx.ContainsKey(VerIdx) = False Then
                                VerNdx.Add(VerIdx, PntLab.LabStr.ToUpper)
                            Else
                                ' When two labels share a segment they are joined with a space,
                                ' with the text starting with N or S kept first, so a bearing and
                                ' a distance end up as "N45E 100.00'" whichever label was read
                                ' first.
                                If VerNdx(VerIdx).StartsWith("N") Or VerNdx(VerIdx).StartsWith("S") Then
                                    VerNdx(VerIdx) = VerNdx(VerIdx).Trim & " " & PntLab.LabStr.ToUpper.Trim
                                Else
                                    VerNdx(VerIdx) = PntLab.LabStr.ToUpper.Trim & " " & VerNdx(VerIdx).Trim
                                End If
                            End If
                        End If
                    Next
                    ' Builds the CloTrvDat listing, one "(n) text" line per vertex. NoNGef is
                    ' raised when any segment has no label or a label with no space in it, and
                    ' that skips the whole closure for this parcel.
                    For VerIdx As Int32 = 1 To ParObj.NumberOfVertices
                        LabStr &= IIf(LabStr.Length > 0, vbCrLf, "")
                        If VerNdx.ContainsKey(VerIdx) Then
                            LabStr &= "(" & Format(VerIdx) & ") " & VerNdx(VerIdx)
                            If VerNdx(VerIdx).Contains(" ") = False Then NoNGef = True
                        Else
                            LabStr &= "(" & Format(VerIdx) & ")"
                            NoNGef = True
                        End If
                    Next

                    ' Traverse from the drawn start point using the label values only,
                    ' accumulating computed corners in CloStr, the signed area in TrvArea and the
                    ' travelled length in TrvDist.
                    If NoNGef = False Then

                        Dim TrvArea As Double = 0.0
                        Dim TrvDist As Double = 0.0
                        Dim CloPnt1 As Point3d = ParObj.StartPoint
                        Dim CloPnt2 As Point3d = ParObj.StartPoint
                        CloStr &= "N:" & CloPnt1.Y.ToString("0.000") & " E:" & CloPnt1.X.ToString("0.000")
                        For VerIdx As Int32 = 1 To ParObj.NumberOfVertices
                            Dim CloBrg As String = ""
                            Dim CloLen As String = ""
                            Dim VerPnt1 As Point3d = ParObj.GetPoint3dAt(VerIdx - 1)
                            ' The last segment runs from the final vertex back to vertex 0,
                            ' closing the loop.
                            Dim VerPnt2 As Point3d = ParObj.GetPoint3dAt(IIf(VerIdx < ParObj.NumberOfVertices, VerIdx, 0))
                            ' Tokens are split on single spaces, so a line segment looks like a
                            ' bearing token and a distance token, and an arc like a set of
                            ' KEY=value tokens.
                            Dim CloAry As List(Of String) = New List(Of String)(VerNdx(VerIdx).Split(" "))
                            If CloAry.Count > 1 Then
                                For Each CloSeg As String In CloAry
                                    ' A token starting with N or S and ending with E or W is taken
                                    ' as a quadrant bearing; the later one wins if there are
                                    ' several.
                                    If CloSeg.StartsWith("N") Or CloSeg.StartsWith("S") Then
                                        If CloSeg.EndsWith("E") Or CloSeg.EndsWith("W") Then
                                            CloBrg = CloSeg
                                        End If
                                    Else
                                        ' Any other token is stripped of foot marks and kept as
                                        ' the distance if it is then numeric.
                                        CloSeg = CloSeg.Replace("'", "")
                                        If IsNumeric(CloSeg) Then
                                            CloLen = CloSeg
                                        End If
                                    End If
                                Next
                                If CloBrg.Length > 0 AndAlso CloLen.Length > 0 Then
                                    Dim ObjAzi As Double = GenConvert.Brg2Az(CloBrg)
                                    Dim ObjDis As Double = CDbl(CloLen)
                                    Dim FlpAzi As Double = SupExtMath.Azimuth(VerPnt1, VerPnt2)
                                    ' Labels may state the bearing opposite to the drawn
                                    ' direction; when the two azimuths differ by 180 the label
                                    ' azimuth is turned around, so a segment drawn at 225 but
                                    ' labelled at 45 is travelled at 225.
                                    If GenDouble.FuzzEqual(Math.Abs(FlpAzi - ObjAzi), 180.0, 0.0001) Then ObjAzi += 180.0
                                    CloPnt2 = SupExtMath.PntPolar(CloPnt2, ObjAzi, ObjDis, Double.MinValue)
                                    CloStr &= vbCrLf & "N:" & CloPnt2.Y.ToString("0.000") & " E:" & CloPnt2.X.ToString("0.000")
                                    ' Trapezoid form of the shoelace formula, so the sum is the
                                    ' signed traverse area whose sign depends on travel direction;
                                    ' the absolute value is taken when it is stored.
                                    TrvArea += (CloPnt2.X - CloPnt1.X) * (CloPnt2.Y + CloPnt1.Y) * 0.5
                                    TrvDist += ObjDis
                                    CloPnt1 = CloPnt2
                                Else
                                    ' Without both a bearing and a distance the segment is treated
                                    ' as an arc described by KEY=value tokens. The -1 values mark
                                    ' items the labels did not supply.
                                    Dim RadVal As Double = -1.0 'radius
                                    Dim BrdVal As Double = 0.0 'bearing
                                    Dim ChdLen As Double = -1.0 'chord
                                    Dim DltAng As Double = -1.0 'delt
                                    Dim ArcLen As Double = -1.0 'length
                                    Dim TngLen As Double = -1.0 'tangent
                                    Dim MdlPnt As Point3d = New Point3d(0, 0, 0) 'midpoint
                                    Dim OfsPnt As Point3d = New Point3d(0, 0, 0) 'offset pnt
                                    For Each CloSeg As String In CloAry
                                        'Index (L=Arc Length, R=Radius, D=Delta Angle, T=Tangent Length, C=Chord Bearing, CC=Chord Length)

                                        If CloSeg.Substring(1, 1) = "=" Then
                                            ' The character before the "=" picks the arc value and
                                            ' the text after it, less a trailing foot mark, is its
                                            ' value; D is a degrees-minutes-seconds angle
                                            ' converted to radians.
                                            Dim FixKey As String = CloSeg.Substring(0, 1)
                                            Dim FixVal As String = CloSeg.Substring(2)
                                            If FixVal.EndsWith("'") Then FixVal = FixVal.Substring(0, FixVal.Length - 1)
                                            Select Case FixKey
                                                Case "D" : DltAng = GenMath.Deg2Rad(GenConvert.Dms2DD(FixVal))
                                                Case "L" : ArcLen = GenStrings.ToDouble(FixVal)
                                                Case "R" : RadVal = GenStrings.ToDouble(FixVal)
                                                Case CStr(Asc(63)) : DltAng = GenMath.Deg2Rad(GenConvert.Dms2DD(FixVal))
                                            End Select
                                        End If
                                    Next

                                    'need to calculate other values

                                    If TngLen = 0.0 Then TngLen = Math.Tan(DltAng * 0.25)
                                    ' Missing values are derived from the others: delta from arc
                                    ' length over radius, arc length from delta times radius.
                                    If DltAng < 0.0 Then DltAng = ArcLen / RadVal
                                    If ArcLen < 0.0 Then ArcLen = DltAng * RadVal
                                    ' Chord is 2R sin(delta/2); with R 100 and L 50, delta is 0.5
                                    ' radians and the chord is about 49.48.
                                    If ChdLen < 0.0 Then ChdLen = Math.Abs(2.0 * RadVal * Math.Sin(DltAng * 0.5))


                                    ' Area between the arc and its chord, R²(delta − sin delta)/2;
                                    ' with R 100 and delta 0.5 radians this is about 102.87.
                                    Dim ArcAre As Double = Math.Abs(RadVal * RadVal * (DltAng - Math.Sin(DltAng)) * 0.5)

                                    'calculate closure usings chord and area
                                    'need to establish crv/cnv
                                    Dim ArcBrg1 As Double = 0.0 'bearing
                                    Dim ArcBrg2 As Double = 0.0 'bearing

                                    DltAng = GenConvert.Rad2Deg(DltAng)
                                    ' Radius, radius and chord form an isosceles triangle, so each
                                    ' base angle is (180 − delta)/2 degrees; with delta 90 it is
                                    ' 45.
                                    Dim FxdAng As Double = (180.0 - DltAng) * 0.5
                                    Dim SegAzi As Double = SupExtMath.Azimuth(VerPnt1, VerPnt2)
                                    MdlPnt = ParSid(VerIdx - 1)
                                    ' The arc midpoint's side of the chord decides whether the
                                    ' centre lies left or right. With a chord azimuth of 90 and
                                    ' delta 90 on the positive side, the radial to the centre is
                                    ' 45 and the radial from the centre to the arc end is 135.
                                    If (SupExtPoint3d.WhichSide(MdlPnt, VerPnt1, VerPnt2) > 0) Then
                                        ArcBrg1 = GenMath.AzimuthNormal((SegAzi - FxdAng))
                                        ArcBrg2 = GenMath.AzimuthNormal(ArcBrg1 + 180.0 - DltAng)
                                    Else
                                        ArcBrg1 = GenMath.AzimuthNormal((SegAzi + FxdAng))
                                        ArcBrg2 = GenMath.AzimuthNormal(ArcBrg1 + 180.0 + DltAng)
                                    End If

                                    ' Walks the radius from the drawn start vertex to the centre,
                                    ' then out along the second radial to the arc end, which
                                    ' becomes the next traverse point.
                                    OfsPnt = SupExtMath.PntPolar(VerPnt1, ArcBrg1, RadVal, Double.MinValue)
                                    CloPnt2 = SupExtMath.PntPolar(OfsPnt, ArcBrg2, RadVal, Double.MinValue)
                                    CloStr &= vbCrLf & "N:" & CloPnt2.Y.ToString("0.000") & " E:" & CloPnt2.X.ToString("0.000")
                                    ' The CloChd option counts chord lengths in the total
                                    ' distance; otherwise arc lengths are used.
                                    TrvDist += CDbl(IIf(Me.CloChd.Checked, ChdLen, ArcLen))
                                    TrvArea += (CloPnt2.X - CloPnt1.X) * (CloPnt2.Y + CloPnt1.Y) * 0.5
                                    ' The chord leg's trapezoid is added first, then the segment
                                    ' area, entered as GenDouble.Inverted of it when the arc
                                    ' midpoint lies inside the vertex polygon.
                                    TrvArea += CDbl(IIf(SupExtPoint3d.Encloses(Points, MdlPnt),
                                                          GenDouble.Inverted(ArcAre),
                                                          ArcAre))
                                    CloPnt1 = CloPnt2
                                End If
                            End If
                        Next
                        Dim CloDis As Double = SupExtMath.Distance(CloPnt2, ParObj.StartPoint, False)
                        ' Misclosure is the gap from the last computed point back to the start,
                        ' and the ratio is travelled length over that gap; a 1000 traverse missing
                        ' by 0.05 gives 1/20000. A zero gap divides to an infinite Double rather
                        ' than throwing.
                        Dim CloRat As Double = TrvDist / CloDis

                        ' The keys are the field keys minus their Clo prefix and colon, so the
                        ' field loop can look them up with Substring(3, 6).
                        ParClo.Add("TrvAre", CStr(Math.Abs(TrvArea)))
                        ParClo.Add("NorDif", Math.Abs(CloPnt2.Y - ParObj.StartPoint.Y).ToString("0.00"))
                        ParClo.Add("EasDif", Math.Abs(CloPnt2.X - ParObj.StartPoint.X).ToString("0.00"))
                        ParClo.Add("DirAzi", GenFormat.FmtDmsAng(SupExtMath.Azimuth(CloPnt2, ParObj.StartPoint), 0))
                        ParClo.Add("DirBrg", GenFormat.FmtBearing(SupExtMath.Azimuth(CloPnt2, ParObj.StartPoint), 0, 0))
                        ParClo.Add("DisErr", CloDis.ToString("0.0000"))
                        ParClo.Add("TotDis", TrvDist.ToString("0.00"))
                        ' UseCom picks a grouped format, giving 1/20,000 instead of 1/20000.
                        ParClo.Add("RatVal", CStr("1/" & CloRat.ToString(IIf(Me.UseCom.Checked, "#,0", "0"))))
                    End If
                End If

                'process data, if needed

                Dim DimStr As New Dictionary(Of String, String)
                ' With no alignments in the drawing, DimStr stays empty and every Dim field is
                ' written as DBNull.
                If ClcDim And Me.AliDic.Count > 0 Then

                    'search all alignments to find the alignment closest to this parcel
                    'use min max offsets to get est depth and widths
                    'if no alignment then set to n/a

                    Dim Dist As Double
                    Dim Offs As Double
                    ' Chooses the alignment that comes closest to any vertex of the parcel by
                    ' smallest absolute offset, remembering that offset as the minimum.
                    Dim OfsMin As Double = Double.MaxValue

                    Dim AliKey As String = ""
                    For Each AliKvp As KeyValuePair(Of String, ObjectId) In Me.AliDic
                        For Each Point As Point3d In Points
                            ' StationOffset is passed the northing before the easting.
                            Alignments.StationOffset(AliKvp.Value, Point.Y, Point.X, Dist, Offs)
                            If Math.Abs(Offs) < OfsMin Then
                                AliKey = AliKvp.Key
                                OfsMin = Math.Abs(Offs)
                            End If
                        Next
                    Next

                    ' AliKey stays empty when no vertex gave an offset below Double.MaxValue,
                    ' leaving the Dim fields null.
                    If GenStrings.IsValid(AliKey) Then

                        'using alignment, establish min/max offset

                        Dim OfsMax As Double = Double.MinValue

                        ' Only the chosen alignment is used for the far side, whose largest
                        ' absolute vertex offset becomes the maximum.
                        Dim AliObj As ObjectId = Me.AliDic(AliKey)
                        For Each Point As Point3d In Points
                            Alignments.StationOffset(AliObj, Point.Y, Point.X, Dist, Offs)
                            Dim TmpOfs As Double = Math.Abs(Offs)
                            If TmpOfs > OfsMax Then OfsMax = TmpOfs
                        Next

                        ' The "| " text is removed from the alignment key before it is shown.
                        DimStr.Add("AliNam", AliKey.Replace("| ", ""))
                        DimStr.Add("MinOfs", CStr(OfsMin))
                        DimStr.Add("MaxOfs", CStr(OfsMax))
                        ' Estimated depth is the spread of vertex offsets; offsets of 20, 35 and
                        ' 140 give 140 − 20 = 120.
                        DimStr.Add("EstDep", CStr(OfsMax - OfsMin))
                        ' Width values are always written as zero.
                        DimStr.Add("AvgWid", CStr(0.0))
                        DimStr.Add("MinWid", CStr(0.0))
                        DimStr.Add("MaxWid", CStr(0.0))

                    End If

                End If

                'start new data row

                Dim NewRow As DataRow = Me.RepTbl.Rows.Add
                ' The row is added before validation, so a parcel that fails the checks below
                ' still appears with only its Name filled.
                NewRow.Item("Name") = ParLab

                'add area for percents, if needed

                PerTot.Add(ParLab, ParObj.Area)

                'gather shape centroid, if needed

                Dim ShpCen As Point3d = SupExtPoint3d.Centroid(SupExtCurve.Points(ParObj), SupExtPoint3d.CentroidMethod.Standard)

                'validate parcel area

                Dim ParVar As Double = GenDouble.Variance(ParObj.Area, ParObj.Area)
                ' Fields are filled only when the area check passes and the polyline is closed;
                ' otherwise a message goes to the command line and the row stays otherwise empty.
                If GenDouble.FuzzEqual(ParVar, 0.0, 0.00000001) Then
                    If ParObj.Closed = True Then

                        'process all fields

                        For sf As Int32 = 0 To Me.FldGrd.RowCount - 1
                            ' Walks the grid again in display order, writing each checked field
                            ' into the column named by its caption, with a value of the type
                            ' chosen when the columns were built.
                            If Me.FldGrd.Item(1, sf).Value = True Then
                                Select Case CStr(Me.FldGrd.Item(0, sf).Value)

                                    ' Address, number, tax value and description come from the
                                    ' ParcelInfo returned by Parcels.GetData.
                                    Case "ParAddVal:" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = ParInf.AddVal

                                    Case "ParExtDat:"
                                        Dim ParExt As String = ""
                                        Dim ParDic As Dictionary(Of String, String) = Parcels.GetExtended(ParLab)
                                        For Each ParKvp As KeyValuePair(Of String, String) In ParDic
                                            ParExt &= IIf(ParExt.Length > 0, vbCrLf, "")
                                            ParExt &= ParKvp.Key & ": " & ParKvp.Value
                                        Next
                                        NewRow.Item(Me.FldGrd.Item(2, sf).Value) = ParExt

                                    Case "ParTotAre:" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = ParObj.Area
                                    ' The percent column is filled after all parcels, once the
                                    ' total area is known.
                                    Case "ParPerAre" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = 0.0
                                    ' Dividing by 43,560, the square feet in an acre, gives acres
                                    ' when the drawing is in feet.
                                    Case "ParTotAcr:" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = ParObj.Area / 43560.0
                                    Case "ParTotPer:" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = ParObj.Length
                                    Case "ParPntCrd:"
                                        Dim CooStr As String = ""
                                        For Each Pnt As Point3d In Points
                                            CooStr &= IIf(CooStr.Length > 0, vbCrLf, "")
                                            CooStr &= "N:" & Pnt.Y.ToString("0.000") & " E:" & Pnt.X.ToString("0.000")
                                        Next
                                        NewRow.Item(Me.FldGrd.Item(2, sf).Value) = CooStr

                                    Case "ParNumVal:" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = ParInf.ParNum
                                    ' For a closed polyline the end parameter equals the segment
                                    ' count, so a closed four-vertex parcel reports 4.
                                    Case "ParNumSeg:" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = GenDouble.ToInteger(ParObj.EndParam)
                                    Case "ParNumVtx:" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = ParObj.NumberOfVertices
                                    Case "ParTaxIdv:" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = ParInf.TaxIdv

                                    Case "ParCenNor:" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = ShpCen.Y
                                    Case "ParCenEas:" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = ShpCen.X
                                    Case "ParDesTxt:" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = ParInf.DesVal
                                    ' CloStr and LabStr stay empty when closure was off or a
                                    ' segment lacked labels.
                                    Case "CloPntCrd:" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = CloStr
                                    Case "CloTrvDat:" : NewRow.Item(Me.FldGrd.Item(2, sf).Value) = LabStr
                                    Case "ParOrgPnt:"
                                        Dim OrgStr As String = ""
                                        ' The origin is the first vertex from GetData, northing
                                        ' above easting.
                                        OrgStr &= "N:" & Points(0).Y.ToString("0.000") & vbCrLf & "E:" & Points(0).X.ToString("0.000")
                                        NewRow.Item(Me.FldGrd.Item(2, sf).Value) = OrgStr

                                    Case Else
                                        If CStr(Me.FldGrd.Item(0, sf).Value).StartsWith("Clo") Then
                                            If ParClo.Count > 0 Then
                                                ' Strips the three-letter prefix and the colon, so
                                                ' CloTrvAre: reads ParClo("TrvAre"); when closure
                                                ' was skipped ParClo is empty and the cell is null.
                                                NewRow.Item(Me.FldGrd.Item(2, sf).Value) = ParClo(CStr(Me.FldGrd.Item(0, sf).Value).Substring(3, 6))
                                            Else
                                                NewRow.Item(Me.FldGrd.Item(2, sf).Value) = System.DBNull.Value
                                            End If
                                        ElseIf CStr(Me.FldGrd.Item(0, sf).Value).StartsWith("Dim") Then
                                            If DimStr.Count > 0 Then
                                                ' Same lookup for alignment fields, so DimEstDep:
                                                ' reads DimStr("EstDep").
                                                NewRow.Item(Me.FldGrd.Item(2, sf).Value) = DimStr(CStr(Me.FldGrd.Item(0, sf).Value).Substring(3, 6))
                                            Else
                                                NewRow.Item(Me.FldGrd.Item(2, sf).Value) = System.DBNull.Value
                                            End If
                                        End If
                                End Select
                            End If
                        Next
                    Else
                        ' Open polylines get no field values, since area, closure and centroid
                        ' need a closed boundary.
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Parcel (" & ParInf.ParNam & ") Object Is Open !!!", True)
                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Parcel (" & ParInf.ParNam & ") Area Mismatch, " & ParVar.ToString("0.0000") & "% !!!", True)
                End If
                ' The parcel polyline is disposed once its row is done, before the progress bar
                ' advances.
                ParObj.Dispose()
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            StaLab.Text = "Evaluating Parcels ... Done."
            GenSystem.DoEvents()
        End Using

        'add area percents, if needed

        If GenStrings.IsValid(DimPer) Then

            'get total area

            Dim TotPer As Double = 0.0
            ' Total area of all processed parcels, including those that failed validation, since
            ' every parcel's area is recorded.
            For Each ParKvp As KeyValuePair(Of String, Double) In PerTot
                TotPer += ParKvp.Value
            Next

            'calculate percents

            For Each ParKvp As KeyValuePair(Of String, Double) In PerTot
                For r As Int32 = 0 To Me.RepTbl.Rows.Count - 1
                    Dim RepRow As DataRow = Me.RepTbl.Rows(r)
                    Dim RepLab As String = CStr(RepRow.Item("Name"))
                    ' Each row's share of the total area in percent; areas of 2000 and 6000 give
                    ' 25 and 75.
                    RepRow.Item(DimPer) = PerTot(RepLab) / TotPer * 100.0
                Next
            Next
        End If

        'add the sums row

        Dim RepSum As DataRow = Me.RepTbl.Rows.Add
        ' Appends a totals row holding the sum of every Double column; String and Int32 columns
        ' and the Name cell stay blank.
        For Each MyCol As DataColumn In Me.RepTbl.Columns
            If MyCol.DataType.Equals(GetType(Double)) Then
                Dim DblVal As Double = 0.0
                For i As Int32 = 0 To Me.RepTbl.Rows.Count - 1
                    ' Null cells are skipped, which also skips the new totals row itself, since it
                    ' is still empty while the loop visits it.
                    If Not IsDBNull(Me.RepTbl.Rows(i).Item(MyCol.ColumnName)) Then
                        DblVal += Me.RepTbl.Rows(i).Item(MyCol.ColumnName)
                    End If
                Next
                RepSum(MyCol.ColumnName) = DblVal
            End If
        Next

        'generate report

        Me.RepTit = "Parcel Summary Report"
        ' Renders the cached title, header and table as HTML in the embedded browser with the
        ' current formatting settings.
        SupExtWebBrowser.ReportGenerate(Me.WebWin, Me.RepTit, Me.RepHdr, Me.RepTbl, Nothing)

        'enable data grid

        Me.FldGrd.Enabled = True

    End Sub

#Region "Form Events"

    ''' <summary>
    ''' Saves splitter widths, the chord option and every grid row in current order, so Load
    ''' restores the user's field order, flags and captions.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", Me.ObjKey, "HorSpl", Me.HorSpl.Panel1.Width)
        GenRegistry.RegPutValue("C3DTools", Me.ObjKey, "VerSpl", Me.VerSpl.Panel1.Width)
        GenRegistry.RegPutValue("C3DTools", Me.ObjKey, "CloChd", Me.CloChd.Checked)
        GenRegistry.RegPutValue("C3DTools", Me.ObjKey, "FldCnt", Me.FldGrd.RowCount)

        For i As Int32 = 0 To Me.FldGrd.RowCount - 1
            Dim FldKey As String = "Fld" & Format(i, "000")
            ' Each row is stored as key, flag and caption separated by ¦; CInt(True) is −1 in VB,
            ' so Math.Abs turns a ticked row into "ParTotAre¦1¦Area".
            Dim FldVal As String = CStr(Me.FldGrd.Item(0, i).Value.ToString.Replace(":", "") & "¦" & CStr(Math.Abs(CInt(Me.FldGrd.Item(1, i).Value))) & "¦" & Me.FldGrd.Item(2, i).Value)
            GenRegistry.RegPutValue("C3DTools", Me.ObjKey, FldKey, FldVal)
        Next
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is turned on in Shown, so Escape closes the form wherever focus sits.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Restores the form layout and field grid from the registry, fills the parcel list and the
    ''' formatting controls, and only then lets formatting changes take effect.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'use dark theme, if needed

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
            ' Navigating to a blank page raises Navigated, which is where the dark document
            ' colours can be applied.
            Me.WebWin.Navigate("about:blank")
        End If

        'check for debug mode

        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        'stuff html font name combo

        For Each FntFam As System.Drawing.FontFamily In FontFamily.Families
            Me.HtmFnt.Items.Add(FntFam.Name)
        Next

        'init form

        Me.HorSpl.SplitterDistance = CInt(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "HorSpl", Me.HorSpl.Panel1.Width))
        Me.VerSpl.SplitterDistance = CInt(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "VerSpl", Me.VerSpl.Panel1.Width))
        Me.CloChd.Checked = CBool(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "CloChd", False))

        'fill in report field items

        Dim FldDic As New Dictionary(Of String, String)
        ' Saved rows are read first so their order and user captions win.
        Dim FldCnt As Int32 = CInt(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "FldCnt", 0))
        For i As Int32 = 0 To FldCnt - 1
            Dim FldVal As String = CStr(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "Fld" & Format(i, "000"), ""))
            Dim FldAry As New List(Of String)(FldVal.Split(CChar("¦")))
            ' Each entry splits into key, flag and caption; the key indexes FldDic and the flag
            ' and caption are stored back joined by ¦.
            FldDic.Add(FldAry.Item(0), FldAry.Item(1) & "¦" & FldAry.Item(2))
        Next

        'make sure all report fields exist in registry

        Dim AllLst As New List(Of String)
        ' Master list of every supported field with its default flag and caption; any key not in
        ' the saved rows is added from here.
        AllLst.Add("ParTotAre¦1¦Area")
        AllLst.Add("ParTotPer¦1¦Perimeter")
        AllLst.Add("ParTotAcr¦0¦Acres")
        AllLst.Add("ParAddVal¦0¦Address")
        AllLst.Add("ParPntCrd¦0¦Coordinates")
        AllLst.Add("ParNumVal¦0¦Number")
        AllLst.Add("ParNumSeg¦0¦Segments")
        AllLst.Add("ParNumVtx¦0¦Vertices")
        AllLst.Add("ParTaxIdv¦0¦TaxIdv")
        AllLst.Add("ParCenNor¦0¦CenNorth")
        AllLst.Add("ParCenEas¦0¦CenEast")
        AllLst.Add("CloDirAzi¦0¦CloAzimuth")
        AllLst.Add("CloDirBrg¦0¦CloBearing")
        AllLst.Add("CloPntCrd¦0¦CloCoord")
        AllLst.Add("CloNorDif¦0¦CloNorth")
        AllLst.Add("CloEasDif¦0¦CloEast")
        AllLst.Add("CloTrvDat¦0¦CloData")
        AllLst.Add("CloDisErr¦0¦CloError")
        AllLst.Add("CloTotDis¦0¦CloTotal")
        AllLst.Add("CloRatVal¦0¦CloRatio")
        AllLst.Add("CloTrvAre¦0¦CloArea")
        AllLst.Add("ParDesTxt¦1¦Description")
        AllLst.Add("ParExtDat¦0¦Extended")
        AllLst.Add("DimAliNam¦0¦Alignment")
        AllLst.Add("DimMinOfs¦0¦MinOffset")
        AllLst.Add("DimMaxOfs¦0¦MaxOffset")
        AllLst.Add("DimEstDep¦0¦EstDepth")
        AllLst.Add("ParOrgPnt¦0¦ParOrgPnt")
        AllLst.Add("ParPerAre¦0¦Percent")


        ' Adds a default entry for each field that was not saved, so newly supported fields appear
        ' with their default flag.
        For Each AllFld As String In AllLst
            Dim AllAry As New List(Of String)(AllFld.Split(CChar("¦")))
            If FldDic.ContainsKey(AllAry.Item(0)) = False Then
                FldDic.Add(AllAry.Item(0), AllAry.Item(1) & "¦" & AllAry.Item(2))
            End If
        Next

        'add to data grid

        For Each FldKvp As KeyValuePair(Of String, String) In FldDic
            Dim FldAry As New List(Of String)(FldKvp.Value.Split(CChar("¦")))
            Dim FldNew As Boolean = False
            For Each FldLst As String In AllLst
                ' Keys saved in the registry but not in the master list are dropped; StartsWith
                ' matches "ParTotAre" against "ParTotAre¦1¦Area".
                If FldLst.StartsWith(FldKvp.Key) Then
                    FldNew = True
                    Exit For
                End If
            Next
            If FldNew Then
                ' The colon is put back on the key because GenReport and the field lookups compare
                ' keys with it.
                Me.FldGrd.Rows.Add(FldKvp.Key & ":", CBool(FldAry(0)), FldAry(1))
            End If
        Next

        'load the parcel list box

        Using ObjTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The parcel list is read inside a transaction on the active drawing database.
            Dim ParLst As List(Of String) = Parcels.List()
            If ParLst.Count > 0 Then Me.ParLst.Items.AddRange(ParLst.ToArray)
            ObjTrx.Commit()
        End Using

        'initialize the grid parameters

        HtmBdr.Checked = SupExtWebBrowser.ReportBorder(WebWin)
        HtmFnt.Text = SupExtWebBrowser.ReportFont(WebWin)
        ' Size and padding lists start at 1, so their index is the value minus one, while the
        ' decimals list starts at 0.
        HtmSiz.SelectedIndex = SupExtWebBrowser.ReportSize(WebWin) - 1
        HtmPad.SelectedIndex = SupExtWebBrowser.ReportPadding(WebWin) - 1
        NumDec.SelectedIndex = SupExtWebBrowser.ReportDecimals(WebWin)
        UseCom.Checked = SupExtWebBrowser.ReportCommas(WebWin)

        'reset init flag

        Me.IsInit = False

    End Sub

    ''' <summary>
    ''' Lets Load's changes paint, selects every parcel and builds the first report, then clears the
    ''' current cell and turns on KeyPreview for the Escape handler.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        'allow things to update

        GenSystem.DoEvents()

        'process parcels

        ParAllNonClick(Me.ParAll, Nothing)

        'gen report

        GenReport()

        'empty the cell

        Me.FldGrd.CurrentCell = Nothing

        'reset key preview

        Me.KeyPreview = True

    End Sub

#End Region

#Region "Bar Events"

    Private Sub ParAllNonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParAll.Click, ParNon.Click

        For c As Int32 = 0 To Me.ParLst.Items.Count - 1
            ' One handler serves both buttons: every item is selected when the sender is ParAll
            ' and deselected for any other sender.
            Me.ParLst.SetSelected(c, (sender Is Me.ParAll))
        Next

    End Sub

    Private Sub ParGen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParGen.Click
        GenReport()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, Me.ObjKey)
    End Sub

#End Region

#Region "Web Events"

    ''' <summary>
    ''' Document colours can be set only once a document exists, which is why Load navigates to a
    ''' blank page.
    ''' </summary>
    Private Sub WebWin_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs) Handles WebWin.Navigated

        'check for dark theme
        'this can only occur after winbrowser control has been fully initialized
        'and has been navigated to a document

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            Me.WebWin.Document.BackColor = Color.Black
            Me.WebWin.Document.ForeColor = Color.White
        End If

    End Sub

    Private Sub TbrBro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SupExtWebBrowser.SendToBrowser(Me.WebWin)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SupExtWebBrowser.SendToClipboard(Me.WebWin)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtWebBrowser.SendToExcel(Me.WebWin)
    End Sub

    Private Sub TbrExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExp.Click

        'make sure we can do this
        If Not Me.RepTbl Is Nothing Then
            ' A temporary grid is filled from RepTbl for file export; turning off the new-row line
            ' keeps an empty row out of the file.
            Using MyGrid As New DataGridView
                MyGrid.AllowUserToAddRows = False
                SupExtDataGrid.FillFromData(MyGrid, Me.RepTbl)
                SupExtDataGrid.SendToFile(MyGrid)
            End Using
        Else
            MsgBox("No Report Data Generated", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub TbrMtx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrMtx.Click
        SupExtWebBrowser.SendToMtext(Me.WebWin)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        Me.WebWin.ShowSaveAsDialog()
    End Sub

    ''' <summary>
    ''' Hides the form while the report is placed as a drawing table, then shows it again.
    ''' </summary>
    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click

        'hide this form

        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        'send report to table

        Using MyGrid As New DataGridView
            SupExtDataGrid.FillFromData(MyGrid, Me.RepTbl)
            SupExtDataGrid.SendToTable(MyGrid)
        End Using

        'unhide this form

        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtWebBrowser.SendToWord(Me.WebWin)
    End Sub

    ''' <summary>
    ''' Each formatting handler stores the new setting and re-renders the cached report without
    ''' recomputing parcel data, skipping the work while IsInit is True.
    ''' </summary>
    Private Sub HtmBdr_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmBdr.CheckedChanged
        If Not Me.IsInit Then
            SupExtWebBrowser.SetReportBorder(Me.WebWin, Me.HtmBdr.Checked)
            SupExtWebBrowser.ReportGenerate(Me.WebWin, Me.RepTit, Me.RepHdr, Me.RepTbl, Nothing)
        End If
    End Sub

    Private Sub HtmFnt_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmFnt.SelectedIndexChanged
        If Not Me.IsInit Then
            SupExtWebBrowser.SetReportFont(Me.WebWin, Me.HtmFnt.Text)
            SupExtWebBrowser.ReportGenerate(Me.WebWin, Me.RepTit, Me.RepHdr, Me.RepTbl, Nothing)
        End If
    End Sub

    Private Sub HtmPad_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmPad.SelectedIndexChanged
        If Not Me.IsInit Then
            SupExtWebBrowser.SetReportPadding(Me.WebWin, CInt(Me.HtmPad.Text))
            SupExtWebBrowser.ReportGenerate(Me.WebWin, Me.RepTit, Me.RepHdr, Me.RepTbl, Nothing)
        End If
    End Sub

    Private Sub HtmSiz_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HtmSiz.SelectedIndexChanged
        If Not Me.IsInit Then
            ' Only the first character of the size entry is parsed as the report size.
            SupExtWebBrowser.SetReportSize(Me.WebWin, CInt(Me.HtmSiz.Text.Substring(0, 1)))
            SupExtWebBrowser.ReportGenerate(Me.WebWin, Me.RepTit, Me.RepHdr, Me.RepTbl, Nothing)
        End If
    End Sub

    Private Sub NumDec_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumDec.SelectedIndexChanged
        If Not Me.IsInit Then
            SupExtWebBrowser.SetReportDecimals(Me.WebWin, CInt(Me.NumDec.Text))
            SupExtWebBrowser.ReportGenerate(Me.WebWin, Me.RepTit, Me.RepHdr, Me.RepTbl, Nothing)
        End If
    End Sub

    Private Sub UseCom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseCom.CheckedChanged
        If Not Me.IsInit Then
            SupExtWebBrowser.SetReportCommas(Me.WebWin, UseCom.Checked)
            SupExtWebBrowser.ReportGenerate(Me.WebWin, Me.RepTit, Me.RepHdr, Me.RepTbl, Nothing)
        End If
    End Sub

#End Region

End Class
