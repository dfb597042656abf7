' Provides Civil 3D section commands that work on the sample lines of a chosen alignment. They
' write cross-section geometry to a .geo text file and read a .RASexport.sdf file back into
' polylines, labels, levee lines and TIN surfaces. They also move sample line ends, report surface
' points at offsets, place note labels in section views, rename sample lines and resize section
' views. Most commands follow one sequence: pick an alignment, pick a sample line group through
' ChooseSeriesName, get the station-keyed ids from GetSampleIds, then read or rewrite each line's
' points inside a transaction that is committed at the end. Several commands store their keyword
' and numeric choices under the registry key named by their strCmdNam, so the next run offers them
' as defaults.
#Region "Imports Directives"

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Imports DotNetSupp

Imports System.Drawing
Imports System.Data
Imports System.Windows.Forms
#End Region

''' <summary>
''' The module keeps no fields of its own. Every public Sub is a complete command that reaches the
''' editor and drawing through ActEdt and ActDbs and opens its own transaction, so commands share
''' nothing between runs except registry defaults.
''' </summary>
Module SecCmdUtils

#Region "Section Command Methods"

    ''' <summary>
    ''' Builds the .geo text as a list of lines and saves it only if the user confirms a file name.
    ''' Optional open polylines are sorted into begin and end banks by which side of the centerline
    ''' they lie on. A surface and a sample line group are then chosen. The header, stream network
    ''' (alignment vertices draped on the surface) and one CROSS-SECTION block per sample line
    ''' follow in GetSampleIds order. Each block carries cut line XY, sampled surface XYZ and, when
    ''' banks were given, bank positions and reach lengths.
    ''' </summary>
    Public Sub HecRasExport()

        'Set Default Command Help ...
        SupExtEditor.SetCommandHelp(ActEdt, "")

        Dim strCmdNam As String = "SecHecExp"

        'Select Alignment Centerline ...
        Dim ainGen As AlignInfo = SelectAlignment()
        If Not ainGen.HorOid.IsValid Then Exit Sub

        '----------------------------------------
        'Optional Bank Polylines Detection ...
        '----------------------------------------

        'Initialize Outlets ...
        Dim oidSte As ObjectId = ObjectId.Null
        ' Both bank ids stay ObjectId.Null unless an open polyline is picked for that side.
        ' Null.IsValid is False, which is how later steps skip the BANK POSITIONS and REACH
        ' LENGTHS output.
        Dim oidDex As ObjectId = ObjectId.Null

        'Initialize Selection Filter Criteria List ...
        Dim oFilters As New List(Of TypedValue)

        SupExtEditor.EchoString(ActEdt, "DS> Optional Bank Polylines ...", True)

        oFilters.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))

        'Select LwPlines crossing Sample Lines ...
        Dim oFilter As New Autodesk.AutoCAD.EditorInput.SelectionFilter(oFilters.ToArray)
        ' The status is not checked; only a Nothing Value (cancelled or empty pick) skips bank
        ' detection, and the export carries on without banks.
        Dim oPsr As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ActEdt.GetSelection(oFilter)

        'Check Selection ...
        If Not oPsr.Value Is Nothing Then

            'Start New Database Transaction ...
            Using oTrx As Transaction = ActDbs.TransactionManager.StartTransaction

                'Loop Through Selected Objects ...
                For Each oid As ObjectId In oPsr.Value.GetObjectIds

                    'Reference Polyline Object ...
                    Dim oPly As Polyline = oid.GetObject(OpenMode.ForWrite)

                    'Process Open Polylines ...
                    If Not oPly.Closed Then

                        'Initialize Variables ...
                        Dim dblSta As Double = 0.0
                        Dim dblOff As Double = 0.0
                        ' dblOfs sums the signed offsets of all vertices, so the side holding most
                        ' of the polyline decides its sign. For example, vertex offsets -12, -10
                        ' and -11 sum to -33 and make a begin bank, while 9 and 11 sum to 20 and
                        ' make an end bank. A sum of exactly 0 goes to the end bank.
                        Dim dblOfs As Double = 0.0

                        'Loop Through Polyline Vertices ...
                        For i As Integer = 0 To oPly.NumberOfVertices - 1

                            'Get Xy Location ...
                            Dim pt2 As Point2d = oPly.GetPoint2dAt(i)

                            'Get Offset at Location ...
                            StationOffset(ainGen.HorOid, pt2.Y, pt2.X, dblSta, dblOff)

                            'Increment Total Offset ...
                            dblOfs += dblOff

                        Next i

                        'Assign Either Begin or End Bank LwPline Outlets ...
                        If dblOfs < 0.0 Then
                            ' If several open polylines fall on the same side, each overwrites the
                            ' id before it, so only the last one in selection order is used for
                            ' that side.
                            oidSte = oPly.ObjectId
                        Else
                            oidDex = oPly.ObjectId
                        End If

                    End If

                Next

                'Commit Database Transaction ...
                oTrx.Commit()

            End Using

        End If

        '----------------------------------------
        'Add Sample Pt Info into Collection ...
        '----------------------------------------

        ' Start New Database Transaction ...
        Using oTrx As Transaction = ActDbs.TransactionManager.StartTransaction

            'Select Surface Top Elevation ...
            Dim genSur As SurfaceInfo = Surfaces.EditorSelect

            'Check Selected Surface ...
            If genSur.ValRes Then

                'Choose Section Series Name ...
                Dim strSrs As String = ChooseSeriesName(ainGen.HorOid)

                ' An invalid or cancelled series name leaves oLst empty, so no file dialog
                ' appears; the transaction is still committed.
                If GenStrings.IsValid(strSrs) Then

                    'Initialize List for Future Items ...
                    Dim oLst As New List(Of String)

                    '----------------------
                    'Sample Tin Surface(s) Found along with Profile Surface ...
                    '----------------------

                    Dim dblSEl As Double = Surfaces.ElevAtPoint(ainGen.BegPnt, genSur.SurNam)
                    Dim dblEEl As Double = Surfaces.ElevAtPoint(ainGen.EndPnt, genSur.SurNam)
                    Dim bRev As Boolean = (dblEEl > dblSEl)
                    ' The surface elevation is compared at the alignment start and end. For
                    ' example, 101.2 at the start and 104.8 at the end sets bRev, which swaps the
                    ' two bank ids, is passed to GetSampleIds, and makes each section's cut and
                    ' surface lists reverse below. Equal elevations leave bRev False.
                    If bRev Then GenSystem.SwapWith(oidSte, oidDex)

                    '----------------------
                    'Sample Point(s) Found ...
                    '----------------------

                    Dim oDic As Dictionary(Of Double, ObjectId) = GetSampleIds _
                        (ainGen.HorOid, strSrs, bRev)
                    ' With no sample lines found, only a message is echoed; oLst stays empty and
                    ' the save dialog is skipped.
                    If oDic.Count > 0 Then

                        SupExtEditor.EchoString(ActEdt, "DS> Total of (" & oDic.Count & ") Sample Objects Found ...", False)

                        'Prepend Reference String to Output List ...
                        Dim strAlgHnd As String = SupExtObjectId.HandleString(ainGen.HorOid)
                        Dim strSurHnd As String = SupExtObjectId.HandleString(Surfaces.GetObjectId(genSur.SurNam))
                        ' The stream id joins the upper-cased handles of the alignment and the
                        ' surface with a hyphen, e.g. "1A2F-3B0C". The same string is repeated in
                        ' the REACH and every CROSS-SECTION block, which ties them together.
                        Dim strStream As String = strAlgHnd.ToUpper & "-" & strSurHnd.ToUpper

                        '----------------------------------------
                        'Stream Network Data ...
                        '----------------------------------------

                        '1. Stream Reach ID (Geom Assembly)
                        oLst.Add(strStream)

                        '2. Blank Line.
                        oLst.Add("")

                        '3. Section Info ...
                        'From the 1D Cross Sections with Tables from GUI Manual

                        oLst.Add("# Geometry input file created on " & Now.ToString("F"))
                        oLst.Add("# by AlreMex (http://www.alremex.example) C3DTools/MapWorks products.")

                        '4. Blank Line.
                        oLst.Add("")

                        '5. Section Header.
                        oLst.Add("BEGIN HEADER:")

                        '6. Number of Reaches ...
                        oLst.Add("  NUMBER OF REACHES: 1")

                        '7. Number of Cross Sections ...
                        oLst.Add("  NUMBER OF CROSS-SECTIONS: " & oDic.Count)

                        '8. Units ...
                        'METRIC/ENGLISH
                        oLst.Add("  UNITS: " & InsUniDes())

                        '7.End Header
                        oLst.Add("END HEADER:")

                        '8. Blank Line.
                        oLst.Add("")

                        '9. Begin Stream Network
                        'From the 1D Cross Sections with Tables from GUI Manual
                        oLst.Add("BEGIN STREAM NETWORK:")

                        ' This list holds every vertex of the alignment polyline, not just its two
                        ' ends. Each one becomes a numbered ENDPOINT and a CENTERLINE row.
                        Dim pt3EndPntList As New List(Of Point3d)


                        '10. Stream endpoints ...
                        'From the 1D Cross Sections with Tables from GUI Manual
                        Dim oPoly As Polyline = GetPolyLine(ainGen.HorOid)

                        ' The loop must finish before the Finally disposes oPoly, because the
                        ' points are copied out of it here. ElevatePoints then replaces their Z
                        ' with the surface elevation.
                        Try
                            For i As Integer = 0 To oPoly.NumberOfVertices - 1

                                pt3EndPntList.Add(oPoly.GetPoint3dAt(i))

                            Next
                            'Elevate EndPnt List ...
                            Surfaces.ElevatePoints(pt3EndPntList, genSur.SurNam)

                        Finally
                            If Not oPoly Is Nothing Then oPoly.Dispose()
                        End Try

                        ' Endpoint numbers are 1-based and follow vertex order. For example, an
                        ' alignment polyline with 3 vertices gives ENDPOINT rows 1 to 3 and a
                        ' reach running FROM POINT 1 TO POINT 3.
                        For n As Integer = 1 To pt3EndPntList.Count

                            Dim pt3EndPnt As Point3d = pt3EndPntList(n - 1)
                            oLst.Add(String.Format("  ENDPOINT: {0:F2}, {1:F2}, {2:F2}, {3}",
                               pt3EndPnt.X, pt3EndPnt.Y, pt3EndPnt.Z, n))

                        Next

                        'Create REACH Sections Info
                        oLst.Add("")
                        oLst.Add("REACH:")

                        oLst.Add("  STREAM ID: " & strStream)
                        oLst.Add("  REACH ID: " & ainGen.AliNam)
                        oLst.Add("  FROM POINT: 1")
                        ' TO POINT is the vertex count, so the reach spans the whole endpoint list
                        ' written above.
                        oLst.Add("  TO POINT: " & pt3EndPntList.Count)

                        oLst.Add("")
                        oLst.Add("  CENTERLINE:")

                        For n As Integer = 1 To pt3EndPntList.Count

                            Dim pt3End As Point3d = pt3EndPntList(n - 1)
                            Dim dblPkSta As Double = 0.0
                            Dim dblPkOff As Double = 0.0
                            ' StationOffset takes Y before X, matching its northing-then-easting
                            ' order elsewhere in the module. Its Boolean result is ignored here,
                            ' so a vertex it cannot place keeps station 0.0.
                            StationOffset(ainGen.HorOid, pt3End.Y, pt3End.X, dblPkSta, dblPkOff)

                            ' Each CENTERLINE row is the draped vertex followed by its station
                            ' along the alignment, all to two decimals.
                            oLst.Add(String.Format("    {0:F2}, {1:F2}, {2:F2}, {3:F2}", pt3End.X, pt3End.Y, pt3End.Z, dblPkSta))

                        Next

                        oLst.Add("END:")

                        '11. Blank Line.
                        oLst.Add("")

                        '12. End Stream Networl
                        'From the 1D Cross Sections with Tables from GUI Manual
                        oLst.Add("END STREAM NETWORK:")

                        '13. Blank Line.
                        oLst.Add("")

                        '14. Begin Cross-Section
                        oLst.Add("BEGIN CROSS-SECTIONS:")

                        '16x. Blank Line.
                        oLst.Add("")

                        '----------------------------------------

                        Dim intSec As Integer = 0
                        ' These values carry from one section to the next. oSta is the previous
                        ' station, and the two Prv points are the previous bank crossings. Their
                        ' initial values are never read, because intSec = 0 blocks every use on
                        ' the first section.
                        Dim oSta As Double = 0.0
                        Dim oBegBnkPrv As Point3d
                        Dim oEndBnkPrv As Point3d
                        Dim oBegBnkInt As Point3d
                        Dim oEndBnkInt As Point3d
                        ' Sections are written in the enumeration order of the dictionary returned
                        ' by GetSampleIds. That order decides which block receives each reach
                        ' length.
                        For Each oKvp As KeyValuePair(Of Double, ObjectId) In oDic


                            ' lstCln holds the sample line's own vertices. Surfaces.Samples then
                            ' yields the surface points along them, and these become the CUT LINE
                            ' and SURFACE LINE lists.
                            Dim lstCln As List(Of Point3d) = GetSamplePoints(oKvp.Value, False)

                            Dim ptsEntZ As List(Of Point3d) = Surfaces.Samples _
                                (genSur.SurNam, lstCln)

                            ' Both lists are reversed together so cut line and surface line keep
                            ' the same direction once bRev has swapped the banks.
                            If bRev Then
                                lstCln.Reverse()
                                ptsEntZ.Reverse()
                            End If


                            '-----------------------------------
                            oLst.Add("  CROSS-SECTION:")

                            '1. Stream ID.
                            oLst.Add("    STREAM ID: " & strStream)
                            '2. Reach ID.
                            'ainGen.AliNam = Section Alignment Name
                            oLst.Add("    REACH ID: " & ainGen.AliNam)
                            '3. Station.
                            oLst.Add(String.Format("    STATION: {0:F2}", oKvp.Key))

                            '------------------------------------------
                            'Add Bank Stations ...
                            '------------------------------------------

                            'Bank Position has two integers to define (1) Begining bank postion 
                            'and (2) Ending bank postion for each cross section respectively.
                            If oidSte.IsValid Or oidDex.IsValid Then

                                ' -1.0 means that bank was not found for this section. Any found
                                ' position is a ratio from 0 to 1, so the > -1.0 test below
                                ' separates the two cases.
                                Dim dblBegBnkPos As Double = -1.0
                                Dim dblEndBnkPos As Double = -1.0

                                'Reach Length has three numerical fields to define 
                                '(1) Left overbank length, 
                                '(2) Main Channel length, 
                                '(3) Right bank length.
                                'We output the station of each cross section in the 
                                'second field of reach length. 
                                'The first and third fields could retain zero-length 
                                'as they represent no width.
                                Dim dblLftLen As Double = 0.0
                                ' Both side lengths stay 0.0 unless a bank crossing is found on
                                ' this section and a previous one exists.
                                Dim dblRgtLen As Double = 0.0

                                ' The cut line is flattened to Z = 0 before it becomes a polyline.
                                ' This keeps intersections in plan and makes GetDistAtPoint and
                                ' Length horizontal distances.
                                Dim poly As Polyline = SupExtPoint3d.ToPolyline _
                                    (SupExtPoint3d.Flattened(lstCln, 0.0))

                                Try

                                    If oidSte.IsValid Then

                                        Dim ptcPtcl As New Point3dCollection

                                        Dim lwPltl1 As Polyline = oidSte.GetObject(OpenMode.ForRead)

                                        ' ExtendBoth lets a bank polyline that stops short of the
                                        ' cut line still count. Only a single crossing is
                                        ' accepted; zero or several crossings leave the position
                                        ' at -1.0.
                                        poly.IntersectWith(lwPltl1, Intersect.ExtendBoth,
                                            ptcPtcl, IntPtr.Zero, IntPtr.Zero)

                                        If ptcPtcl.Count = 1 Then

                                            dblBegBnkPos = (poly.GetDistAtPoint _
                                                (ptcPtcl(0)) / poly.Length)
                                            oBegBnkInt = ptcPtcl(0)

                                            'Get Distance 
                                            If intSec > 0 Then
                                                ' The left reach length is measured along the
                                                ' begin-bank polyline by SupExtCurve.Between, from
                                                ' the previous section's crossing to this one. If an
                                                ' earlier section missed the bank, the last crossing
                                                ' that was found is used.
                                                dblLftLen = SupExtCurve.Between(lwPltl1, oBegBnkPrv, oBegBnkInt)
                                            End If

                                        End If

                                    End If

                                    If oidDex.IsValid Then

                                        Dim ptcPtcl As New Point3dCollection

                                        Dim lwPltl2 As Polyline = oidDex.GetObject(OpenMode.ForRead)

                                        poly.IntersectWith(lwPltl2, Intersect.ExtendBoth,
                                            ptcPtcl, IntPtr.Zero, IntPtr.Zero)

                                        If ptcPtcl.Count = 1 Then

                                            ' Same ratio as the begin bank, measured from the cut
                                            ' line start. For example, a crossing at 30 on a
                                            ' 40-long cut line gives 0.7500.
                                            dblEndBnkPos = (poly.GetDistAtPoint(ptcPtcl(0)) /
                                                poly.Length)
                                            oEndBnkInt = ptcPtcl(0)

                                            'Get Distance 
                                            If intSec > 0 Then
                                                ' The right reach length uses the end-bank polyline
                                                ' in the same way as the left uses the begin bank.
                                                dblRgtLen = SupExtCurve.Between(lwPltl2, oEndBnkPrv, oEndBnkInt)
                                            End If


                                        End If

                                    End If

                                Finally

                                    ' The temporary cut-line polyline is disposed whether or not
                                    ' an intersection call throws.
                                    If Not poly Is Nothing Then poly.Dispose()

                                End Try

                                ' A BANK POSITIONS line is written only when both banks were
                                ' crossed once. A single found bank contributes to reach lengths
                                ' but not to positions.
                                If dblBegBnkPos > -1.0 AndAlso dblEndBnkPos > -1.0 Then

                                    oLst.Add(String.Format("    BANK POSITIONS: {0:F4}, {1:F4}", dblBegBnkPos, dblEndBnkPos))

                                End If

                                ' Reach lengths are placed one block back. Each non-last section
                                ' leaves a marker line, and the next section replaces the newest
                                ' marker with its own distances from the previous section. For
                                ' example, stations 0, 20 and 50 give block 0 the line for |20-0|
                                ' = 20 and block 20 the line for |50-20| = 30. The last block gets
                                ' no marker and so no reach-length line.
                                If intSec > 0 Then

                                    Dim reachstr As String = String.Format("    REACH LENGTHS: {0:F4}, {1:F4}, {2:F4}", _
                                   dblLftLen, Math.Abs(oKvp.Key - oSta), dblRgtLen)

                                    ' The search runs backwards so the newest marker, the one left
                                    ' by the previous section, is the one replaced.
                                    For i As Integer = oLst.Count - 1 To 0 Step -1

                                        If oLst(i) = "***LASTPLACEMARKER***" Then

                                            oLst(i) = reachstr

                                            Exit For

                                        End If

                                    Next

                                End If

                                'We use last place marker "***LASTPLACEMARKER***" 
                                'in list before reach length to ensure the correct 
                                'order of all items in each cross section block

                                If intSec < oDic.Count - 1 Then oLst.Add("***LASTPLACEMARKER***")

                            End If

                            ' Cut line coordinates use default number formatting rather than F2,
                            ' so they keep full precision.
                            oLst.Add("")
                            oLst.Add("    CUT LINE:")

                            'Loop through sorted XY list
                            For Each pt As Point3d In lstCln

                                oLst.Add(String.Format("      {0}, {1}", pt.X, pt.Y))

                            Next

                            oLst.Add("")
                            oLst.Add("    SURFACE LINE:")

                            'Loop through sorted XY list
                            For Each pt As Point3d In ptsEntZ

                                ' Surface points carry the sampled elevation and are rounded to
                                ' two decimals.
                                oLst.Add(String.Format("      {0:F2}, {1:F2}, {2:F2}", _
                                    pt.X, pt.Y, pt.Z))

                            Next

                            oLst.Add("")
                            oLst.Add("  END:")
                            oLst.Add("")

                            oLst.Add("")


                            ' The current station and bank crossings become the previous values
                            ' for the next section's reach lengths.
                            oSta = oKvp.Key
                            oBegBnkPrv = oBegBnkInt
                            oEndBnkPrv = oEndBnkInt

                            intSec += 1

                        Next

                        '16z. End Cross-Samples
                        oLst.Add("END CROSS-SECTIONS:")
                        ' The list now holds the complete document in write order, including any
                        ' markers left from sections that were never followed by another.
                        oLst.Add("")

                    Else

                        'If or empty Sample Ids Dictionary ...
                        SupExtEditor.EchoString(ActEdt, "DS> No Sample Objects Found !!!", True)

                    End If

                    'Export HEC-RAS SDF File ...
                    If oLst.Count > 0 Then

                        ' The dialog proposes the drawing's folder plus the alignment name with a
                        ' .geo extension. Cancelling writes nothing, but the transaction is still
                        ' committed.
                        Using oSfd As New SaveFileDialog

                            oSfd.Filter = "HEC-RAS Geometry Files (*.geo)|*.geo"
                            oSfd.Title = "Designate Output File"
                            oSfd.FileName = SupExtEditor.DwgPath(ActEdt) & ainGen.AliNam & ".geo"
                            If oSfd.ShowDialog = DialogResult.OK Then

                                'Save List to File ...
                                GenStrings.SaveFile(oLst, oSfd.FileName)

                            End If

                        End Using

                    End If

                End If

            End If

            'Commit Database Transaction ...
            oTrx.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Reads a .RASexport.sdf file in two passes over the same line array. The first pass draws
    ''' every CENTERLINE, CUT LINE and POLYGON block as a polyline on a layer named after the file
    ''' and block type, with an MText label when a station or id preceded it. The second pass tracks
    ''' header and cross-section blocks to gather profile names, cut lines, bank and levee positions
    ''' and water elevations. From these it builds one TIN surface per profile, a closed boundary
    ''' polyline and levee polylines.
    ''' </summary>
    Public Sub HecRasImport()

        'Set Default Command Help ...
        SupExtEditor.SetCommandHelp(ActEdt, "")

        Dim strCmdNam As String = "SecHecImp"

        Using oOfd As New OpenFileDialog

            ' The filter matches only names ending in .RASexport.sdf. The file's stem without that
            ' suffix becomes the layer prefix for the first pass.
            oOfd.Filter = "HEC-RAS GIS Export Files (*.sdf)|*.RASexport.sdf"
            oOfd.Title = "Select Text File"
            If oOfd.ShowDialog = DialogResult.OK Then

                'Get Filename ...
                Dim strProj As String = IO.Path.GetFileNameWithoutExtension _
                    (oOfd.FileName).Replace(".RASexport", "")

                '------------------------------------------------
                'Initialize Tracking Variable(s) ...
                '------------------------------------------------

                Dim strKey As String = ""

                ' Sorted by station, so dblMin and dblMax later pick the outermost cut lines for
                ' the border.
                Dim dicSec As New SortedDictionary(Of Double, List(Of Point3d))

                ' Maps each levee id from the LEVEE POSITIONS rows to its points across all
                ' sections.
                Dim dicLevee As New Dictionary(Of String, List(Of Point3d))

                ' Maps each profile name to the cut-line points raised to that profile's water
                ' elevation, collected across all sections.
                Dim dicWater As New Dictionary(Of String, List(Of Point3d))

                '------------------------------------------------
                'Parse SDF File into Sections List ...
                '------------------------------------------------

                Dim lstFil As New List(Of String)(IO.File.ReadAllLines _
                    (oOfd.FileName))

                Dim strLin As String
                Dim dblSta As Double
                Dim n As Integer = 0
                Dim strPrf As String = ""
                Dim strTmp As String = ""
                Dim strTyp As String = ""
                Dim dblKey As Double = -1.0


                ' Headers are matched against the trimmed, upper-cased line, so "Cut Line:"
                ' matches too.
                Dim lstTyp As New List(Of String) From {"CENTERLINE:", _
                    "CUT LINE:", "POLYGON:"}

                Dim lstLbl As New List(Of KeyValuePair(Of String, List(Of Point3d)))

                ' First pass: strPrf remembers the last STATION, PROFILE ID or REACH ID seen and
                ' is attached to the next geometry block only, then cleared.
                Do While n < lstFil.Count()

                    'Get Line ...
                    strTmp = lstFil(n).Trim

                    'Extract Profile and Sample Station ...
                    If strTmp.ToUpper.StartsWith("STATION:") Then
                        dblKey = DotNetSupp.GenStrings.ToDouble(GenStrings.SplitLast(strTmp, ":"))
                        ' A STATION gives a two-decimal label such as "12.50". A later PROFILE ID
                        ' or REACH ID before the block replaces it.
                        strPrf = dblKey.ToString("0.00")

                    ElseIf strTmp.ToUpper.StartsWith("PROFILE ID:") Then
                        strPrf = GenStrings.SplitLast(strTmp, ":").Trim

                    ElseIf strTmp.ToUpper.StartsWith("REACH ID:") Then
                        strPrf = GenStrings.SplitLast(strTmp, ":").Trim

                    ElseIf lstTyp.Contains(strTmp.ToUpper) Then

                        'Increment to First Data Line ...
                        n += 1

                        'Get Line Type ...
                        strTyp = strTmp.Replace(":", "")

                        'Initialize Point List ...
                        Dim pnts As New List(Of Point3d)

                        'Extract Points ...
                        Dim blnStp As Boolean = False
                        ' Point rows are read until a line containing a colon. That line is left
                        ' at n, and the outer increment then steps past it without testing it as a
                        ' header.
                        While Not blnStp

                            'Get Line ...
                            strTmp = lstFil(n)

                            'Check for Next Line Type ...
                            If Not strTmp.Contains(":") Then

                                ' Data lines are read untrimmed and parsed as XYZ by Str2P3D.
                                pnts.Add(SupExtPoint3d.Str2P3D(strTmp, "XYZ"))

                                n += 1

                            Else

                                blnStp = True

                            End If

                        End While

                        'Create Line Types Object Descript ...
                        strTyp = CStr(IIf(GenStrings.IsValid(strPrf), strTyp & "|" & strPrf, strTyp))

                        'Update Line Types ...
                        lstLbl.Add(New KeyValuePair(Of String, List(Of Point3d))(strTyp, pnts))

                        'Clear Profile Name ...
                        strPrf = ""

                    End If

                    'Increment Index ...
                    n += 1

                Loop

                '------------------------------------------------
                'GIS Labels ...
                '------------------------------------------------

                If lstLbl.Count > 0 Then

                    'Start New Database Transaction ...
                    Using oTrx As Transaction = ActDbs.TransactionManager.StartTransaction

                        Dim ms As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)

                        For Each lblKv As KeyValuePair(Of String, List(Of Point3d)) In lstLbl

                            ' Keys look like "CUT LINE|12.50". The part before the bar names the
                            ' layer and the part after becomes the MText. A numeric label is
                            ' reformatted through FmtStation to two decimals, while text ids are
                            ' used as they stand.
                            Dim strLbl As String = lblKv.Key
                            Dim strMtx As String = ""
                            If lblKv.Key.Contains("|") Then

                                strLbl = GenStrings.SplitFirst(lblKv.Key, "|")
                                strMtx = GenStrings.SplitLast(lblKv.Key, "|")

                                If IsNumeric(strMtx) Then
                                    strMtx = GenFormat.FmtStation _
                                        (GenStrings.ToDouble(strMtx), 2)
                                End If

                            End If

                            Dim oEnt As Autodesk.AutoCAD.DatabaseServices.Entity = SupExtBlockRec.AddPolylineX(ms, lblKv.Value, Nothing)
                            ' Each block type gets its own layer, e.g. file "Creek.RASexport.sdf"
                            ' puts cut lines on "Creek (CUT LINE)".
                            oEnt.LayerId = SupExtDatabase.LayerAdd(ActDbs, strProj & " (" & strLbl & ")", -1)

                            If GenStrings.IsValid(strMtx) Then

                                Dim pt3Loc As Point3d = lblKv.Value(0)
                                ' The label sits at the block's first point and is rotated to the
                                ' direction from the first to the second point, so it needs at
                                ' least two points.
                                Dim dblAng As Double = SupExtMath.AngleMath _
                                    (lblKv.Value(0), lblKv.Value(1))

                                Dim oMtx As MText = SupExtBlockRec.AddMtext(ms, pt3Loc, _
                                    dblAng, AttachmentPoint.BottomLeft, strMtx).GetObject _
                                    (OpenMode.ForWrite)

                                ' The label shares the polyline's layer, so both turn on and off
                                ' together.
                                oMtx.LayerId = oEnt.LayerId

                            End If

                        Next

                        'Commit Database Transaction ...
                        oTrx.Commit()

                    End Using

                End If

                '------------------------------------------------
                'Parse Cross Sections ...
                '------------------------------------------------

                Dim dblInc As Integer = 0
                Dim dblMin As Double = Double.MaxValue
                ' These start at opposite extremes so the first station read sets both.
                Dim dblMax As Double = Double.MinValue

                Dim lstStr As New List(Of String)
                Dim pntStr As New List(Of Point3d)
                Dim pnt3L As New List(Of Point3d)
                ' pntStr holds the current section's cut line and is reused by the following BANK,
                ' LEVEE and WATER lines. pnt3L and pnt3R collect every cut line's first and last
                ' points for the border.
                Dim pnt3R As New List(Of Point3d)

                'Initialize Stream Name ...
                Dim strStm As String = GenDateTime.DateTimeKey(Nothing)

                'Loop through Section List ...
                n = 0
                ' Second pass: strKey is "HDR" inside the header, "SEC" inside a cross-section and
                ' empty after END:. Only lines inside one of those two blocks are parsed.
                While n < lstFil.Count

                    'Get Line ...
                    strLin = lstFil(n).Trim

                    If GenStrings.IsValid(strLin) Then

                        If strLin.ToUpper = "BEGIN HEADER:" Then

                            strKey = "HDR"

                        ElseIf strLin.ToUpper = "CROSS-SECTION:" Then

                            strKey = "SEC"

                        ElseIf strLin.ToUpper = "END:" Then

                            strKey = ""

                        Else

                            If strKey = "HDR" Then

                                If strLin.ToUpper.StartsWith("NUMBER OF PROFILES:") Then
                                    ' The profile count must come before PROFILE NAMES. For
                                    ' example, "NUMBER OF PROFILES: 2" makes the next two raw
                                    ' lines the names, and n skips past them.
                                    dblInc = CInt(GenStrings.SplitLast(strLin, ":"))
                                ElseIf strLin.ToUpper = "PROFILE NAMES:" Then
                                    For i As Integer = 0 To dblInc - 1
                                        lstStr.Add(lstFil(n + i + 1))
                                    Next
                                    n += dblInc
                                End If

                            ElseIf strKey = "SEC" Then

                                If strLin.ToUpper.StartsWith("STREAM ID:") Then
                                    ' A STREAM ID replaces the time-based default name used for
                                    ' surface and layer names.
                                    strStm = GenStrings.SplitLast(strLin, ":")
                                ElseIf strLin.ToUpper.StartsWith("STATION:") Then
                                    dblSta = GenStrings.ToDouble(GenStrings.SplitLast(strLin, ":"))
                                ElseIf strLin.ToUpper = "CUT LINE:" Then
                                    ' The cut line is read the same way as in the first pass, but
                                    ' n is left on the last point row. The loop's own increment
                                    ' then lands on the terminating line.
                                    pntStr.Clear()
                                    Dim blnStp As Boolean = False
                                    While Not blnStp
                                        strTmp = lstFil(n + 1)
                                        If Not strTmp.Contains(":") Then
                                            pntStr.Add(SupExtPoint3d.Str2P3D(strTmp, "XYZ"))
                                            n += 1
                                        Else
                                            blnStp = True
                                        End If
                                    End While

                                    'Add Side Points to List ...
                                    pnt3L.Add(SupExtPoint3d.First(pntStr))
                                    ' The first and last cut-line points mark this section's left
                                    ' and right edges for the surface border. Adding a second
                                    ' section with an equal station makes the SortedDictionary Add
                                    ' throw.
                                    pnt3R.Add(SupExtPoint3d.Last(pntStr))

                                    'Add Profile Tuture Points ...
                                    dicSec.Add(dblSta, SupExtPoint3d.EndsStriped _
                                        (SupExtPoint3d.Flattened(pntStr, 0.0)))

                                    'Populate Border Point Collection ...
                                    dblMin = Math.Min(dblMin, dblSta)
                                    ' The range of stations read so far picks the first and last
                                    ' cut lines for the border.
                                    dblMax = Math.Max(dblMax, dblSta)

                                ElseIf strLin.ToUpper.StartsWith("BANK POSITIONS:") Then

                                    'Get Bank Positions ...
                                    Dim pl As Polyline = SupExtPoint3d.ToPolyline(pntStr)
                                    ' BANK POSITIONS needs a CUT LINE earlier in the same section,
                                    ' since it uses pntStr. Each comma value is turned into a
                                    ' point on the cut line by PointAtPerc, and InsertOnline adds
                                    ' it to pntStr.
                                    Try
                                        strTmp = GenStrings.SplitLast(strLin, ":").Trim
                                        Dim lstPos As List(Of String) = strTmp.Split(",").ToList
                                        For Each strPos As String In lstPos
                                            Dim pt3 As Point3d = SupExtCurve.PointAtPerc(pl, _
                                            GenStrings.ToDouble(strPos), True)
                                            Dim blnIns As Boolean = SupExtPoint3d.InsertOnline _
                                                (pntStr, pt3)
                                        Next
                                    Finally
                                        ' The section's stored points are refreshed so the added
                                        ' bank points reach the border built from dicSec.
                                        If Not pl Is Nothing Then pl.Dispose()
                                    End Try

                                    'Update Profile Tuture Points ...
                                    dicSec.Item(dblSta) = SupExtPoint3d.EndsStriped(SupExtPoint3d.Flattened(pntStr, 0.0))

                                ElseIf strLin.ToUpper = "LEVEE POSITIONS:" Then

                                    'Levee Position Data ...
                                    ' 471 200.000,35,909.874,20,158.491

                                    'Get Centerline as Polyline ...
                                    Dim pl As Polyline = SupExtPoint3d.ToPolyline(pntStr)
                                    Try

                                        'Cycle Through Section at Appropriate Location ...
                                        Dim blnStp As Boolean = False
                                        ' Each levee row is read as three comma fields: id,
                                        ' position along the cut line, and elevation. The position
                                        ' is turned into plan XY, the third field becomes Z, and
                                        ' the point is grouped under its id.
                                        While Not blnStp
                                            strTmp = lstFil(n + 1).Trim
                                            If Not strTmp.Contains(":") Then
                                                Dim strPos As List(Of String) = strTmp.Split(",").ToList
                                                Dim pt1 As Point3d = SupExtCurve.PointAtPerc(pl, GenStrings.ToDouble(strPos(1)), True)
                                                Dim pt3 As New Point3d(pt1.X, pt1.Y, GenStrings.ToDouble(strPos(2)))

                                                If Not dicLevee.ContainsKey(strPos(0)) Then
                                                    dicLevee.Add(strPos(0), New List(Of Point3d) From {pt3})
                                                Else
                                                    dicLevee(strPos(0)).Add(pt3)
                                                End If

                                                n += 1
                                            Else
                                                blnStp = True
                                            End If
                                        End While

                                    Finally
                                        If Not pl Is Nothing Then pl.Dispose()
                                    End Try


                                ElseIf strLin.ToUpper.StartsWith("WATER ELEVATION:") Then

                                    '700 -326.000,18200.54

                                    'Get Water Elevation List
                                    strTmp = strLin.Substring(strLin.IndexOf(":") + 1).Trim
                                    ' The text after the first colon is split on commas after
                                    ' removing spaces, giving one elevation per profile.
                                    Dim lstElv As List(Of String) = GenStrings.StripSpaces(strTmp).Split(",").ToList

                                    'Associate ith Elevation to each Stream Line Segment
                                    If lstElv.Count = lstStr.Count Then
                                        ' For example, with profiles "PF 1" and "PF 2" and values
                                        ' "100.5,101.2", every cut-line point is copied twice with
                                        ' Z set to 100.5 and to 101.2. Lines whose value count
                                        ' differs from the profile count are ignored.
                                        Dim kdx As Integer = 0
                                        For Each strWat As String In lstStr
                                            Dim lstVal As New List(Of Point3d)
                                            For Each pt3 As Point3d In pntStr
                                                Dim pt3New As New Point3d(pt3.X, pt3.Y, GenStrings.ToDouble(lstElv(kdx)))
                                                lstVal.Add(pt3New)
                                            Next
                                            If Not dicWater.ContainsKey(strWat) Then
                                                dicWater.Add(strWat, lstVal)
                                            Else
                                                Dim lstOld As List(Of Point3d) = dicWater(strWat)
                                                For Each pt3 As Point3d In lstVal
                                                    lstOld.Add(pt3)
                                                Next
                                                dicWater(strWat) = lstOld
                                            End If
                                            kdx += 1
                                        Next
                                    End If

                                End If
                            End If
                        End If
                    End If

                    'Increment Index ...
                    n += 1

                End While

                '------------------------------------------------
                'Create Surface Border Polyline ...
                '------------------------------------------------

                If dicWater.Count > 0 Then

                    ' The border is assembled as a ring: left edges flat, the first-station cut
                    ' line, right edges reversed, then the last-station cut line reversed. Nothing
                    ' is built when no water elevations were read, so no surfaces, border or
                    ' levees appear.
                    Dim pt3Bdr As New List(Of Point3d)

                    pt3Bdr.AddRange _
                        (SupExtPoint3d.Flattened(pnt3L, 0.0).ToArray)

                    pt3Bdr.AddRange(dicSec(dblMin).ToArray)

                    pt3Bdr.AddRange _
                        (SupExtPoint3d.Flattened(SupExtPoint3d.Reversed(pnt3R), _
                        0.0))

                    pt3Bdr.AddRange(SupExtPoint3d.Reversed(dicSec(dblMax)))

                    'Start New Database Transaction ...
                    Using oTrx As Transaction = ActDbs.TransactionManager.StartTransaction

                        Dim ms As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)

                        For Each kvpLee As KeyValuePair(Of String, List(Of _
                            Point3d)) In dicWater

                            'Get Point3d List Reference ...
                            Dim lstLee As List(Of Point3d) = kvpLee.Value

                            Dim stm As Date = Now
                            ' Duplicates are purged first, so the point count tested next is of
                            ' distinct points.
                            SupExtPoint3d.PurgeDups(lstLee, False)

                            ' At least three points are needed to form a triangle, so profiles
                            ' with fewer are skipped.
                            If lstLee.Count > 2 Then

                                Dim objLyr As String = strStm & " (" & kvpLee.Key & ")"

                                SupExtEditor.EchoString(ActEdt, "DS> Creating TinSurface [" & objLyr & "]" & " with (" & lstLee.Count & ") Points ... ", False)

                                ' Pending messages are processed so the echoed line shows before
                                ' the rebuild runs.
                                DotNetSupp.GenSystem.DoEvents()

                                Dim doc As CivilDocument = CivilApplication.ActiveDocument

                                If Not CivilApplication.ActiveDocument.Styles.SurfaceStyles.Contains("Border Only") Then
                                    CivilApplication.ActiveDocument.Styles.SurfaceStyles.Add("Border Only")
                                End If
                                ' A "Border Only" surface style is created the first time it is
                                ' missing and is reused after that.
                                Dim oid As ObjectId = CivilApplication.ActiveDocument.Styles.SurfaceStyles("Border Only")

                                ' The surface is named from the stream and profile, e.g.
                                ' "1A2F-3B0C (PF 1)".
                                Dim tin1 As ObjectId = Autodesk.Civil.DatabaseServices.TinSurface.Create(objLyr, oid)
                                Dim ts1 As Autodesk.Civil.DatabaseServices.TinSurface = tin1.GetObject(OpenMode.ForWrite)
                                ts1.Description = "Created with AlreMex HEC-RAS Import"

                                'Add Vertices ...
                                ts1.AddVertices(SupExtPntCollection.ToCollection(lstLee))

                                'Add Border Boundaries ...
                                ts1.BoundariesDefinition.AddBoundaries _
                                    (SupExtPntCollection.ToCollection(pt3Bdr), 1.0, SurfaceBoundaryType.DataClip, True)

                                'Rebuild Surface ...
                                ts1.Rebuild()

                                ' The same message is echoed again with the elapsed seconds since
                                ' stm.
                                SupExtEditor.EchoString(ActEdt, "DS> Creating TinSurface [" & objLyr & "]" & " with (" & lstLee.Count & ") Points ... " & Now.Subtract(stm).TotalSeconds.ToString("0.000 Seconds"), True)

                                DotNetSupp.GenSystem.DoEvents()

                            End If
                        Next

                        'Add Polyline to Drawing ...
                        Dim poly As Polyline = SupExtBlockRec.AddPolylineX(ms, pt3Bdr, Nothing)
                        poly.LayerId = SupExtDatabase.LayerAdd(ActDbs, strStm & " (Boundary)", -1)
                        ' The border is drawn as a closed polyline on its own "(Boundary)" layer.
                        poly.Closed = True

                        ' Levees are drawn only inside the water-elevation branch, so a file
                        ' without water elevations gets no levee lines.
                        If dicLevee.Count > 0 Then

                            Dim oidLyr As ObjectId = SupExtDatabase.LayerAdd(ActDbs, _
                                strStm & " (Levees)", -1)

                            For Each lveKvp As KeyValuePair(Of String, List(Of _
                                Point3d)) In dicLevee

                                Dim objLee As Autodesk.AutoCAD.DatabaseServices.Entity = SupExtBlockRec.AddPolylineX(ms, lveKvp.Value, Nothing)
                                objLee.LayerId = oidLyr

                            Next

                        End If

                        'Commit Database Transaction ...
                        oTrx.Commit()

                    End Using

                End If

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Moves the two end points of each sample line in the chosen group while keeping the middle
    ''' point pts(1) as the pivot. The keyword decides the new ends: a fixed distance, a distance
    ''' increment, a scale factor, or the first crossing with picked linear objects or with a
    ''' surface's outer border. SetSamplePoints writes each result back inside the one transaction.
    ''' </summary>
    Public Sub SampleExtend()

        'Set Default Command Help ...
        SupExtEditor.SetCommandHelp(ActEdt, "")

        Dim strCmdNam As String = "SecSmpExt"

        'Select Alignment Centerline ...
        Dim ainGen As AlignInfo = SelectAlignment()
        If Not ainGen.HorOid.IsValid Then Exit Sub

        ' Start New Database Transaction ...
        Using oTrx As Transaction = ActDbs.TransactionManager.StartTransaction

            'Choose Section Series Name ...
            Dim strSrs As String = ChooseSeriesName(ainGen.HorOid)

            If GenStrings.IsValid(strSrs) Then

                '----------------------
                'Sample Point(s) Found ...
                '----------------------

                Dim oDic As Dictionary(Of Double, ObjectId) = GetSampleIds _
                    (ainGen.HorOid, strSrs, False)
                If oDic.Count > 0 Then

                    SupExtEditor.EchoString(ActEdt, "DS> Total of (" & oDic.Count & ") Sample Objects Found ...", False)

                    '--------------------------------------------

                    Dim pkoExt As New PromptKeywordOptions _
                        ("" & vbLf & "DS> Extend Method:")

                    pkoExt.Keywords.Add("Absolute")
                    pkoExt.Keywords.Add("Increment")
                    pkoExt.Keywords.Add("Objects")
                    pkoExt.Keywords.Add("Percent")
                    pkoExt.Keywords.Add("Surface")

                    pkoExt.AllowNone = True
                    ' The last keyword used, stored in the registry, becomes the default. Absolute
                    ' is used when nothing has been stored yet.
                    pkoExt.Keywords.Default = CStr _
                        (GenRegistry.RegGetValue("C3DTools", strCmdNam, "ExtMth", "Absolute"))

                    ' Get System Input
                    Dim oPsr As PromptResult = ActEdt.GetKeywords(pkoExt)

                    'Return Method Chosen ...
                    If oPsr.Status = PromptStatus.OK Then

                        'Set Registry Entry
                        GenRegistry.RegPutValue("C3DTools", strCmdNam, "ExtMth", oPsr.StringResult)

                        ' Every case reads a sample line as three points: pts(0) and pts(2) are
                        ' the ends and pts(1) is the pivot they are measured from.
                        Select Case oPsr.StringResult


                            Case "Absolute"

                                Dim prodAbs As New PromptDoubleOptions("" & vbCrLf & "DS> Absolute Value:")
                                Dim prdAbs As PromptDoubleResult = ActEdt.GetDouble(prodAbs)

                                If prdAbs.Status = PromptStatus.OK Then
                                    For Each kvp As KeyValuePair(Of Double, ObjectId) In oDic
                                        Dim pts As List(Of Point3d) = GetSamplePoints(kvp.Value, False)
                                        ' Absolute puts both ends at the entered distance from
                                        ' pts(1), each along its own original direction. For
                                        ' example, a value of 30 makes ends that were 18 and 25
                                        ' out both 30 out.
                                        pts(0) = SupExtMath.PntPolar(pts(1), SupExtMath.Azimuth(pts(1), pts(0)), _
                                                prdAbs.Value, Double.MinValue)
                                        pts(2) = SupExtMath.PntPolar(pts(1), SupExtMath.Azimuth(pts(1), pts(2)), _
                                                prdAbs.Value, Double.MinValue)
                                        SetSamplePoints(kvp.Value, pts)
                                    Next
                                End If

                            Case "Increment"
                                Dim prodInc As New PromptDoubleOptions("" & vbCrLf & "DS> Increment Value:")
                                Dim prdInc As PromptDoubleResult = ActEdt.GetDouble(prodInc)

                                If prdInc.Status = PromptStatus.OK Then
                                    For Each kvp As KeyValuePair(Of Double, ObjectId) In oDic
                                        Dim pts As List(Of Point3d) = GetSamplePoints(kvp.Value, False)
                                        ' Increment adds the value to each end's current distance.
                                        ' For example, ends at 20 and 25 with an increment of 5
                                        ' become 25 and 30; a negative value shortens them.
                                        pts(0) = SupExtMath.PntPolar(pts(1), SupExtMath.Azimuth( _
                                                    pts(1), pts(0)), SupExtMath.Distance(pts(1), _
                                                    pts(0), False) + prdInc.Value, Double.MinValue)
                                        pts(2) = SupExtMath.PntPolar(pts(1), SupExtMath.Azimuth _
                                        (pts(1), pts(2)), SupExtMath.Distance(pts(1), _
                                        pts(2), False) + prdInc.Value, Double.MinValue)
                                        SetSamplePoints(kvp.Value, pts)
                                    Next
                                End If

                            Case "Objects", "Surface"

                                ' Collects straight segments between consecutive points of the
                                ' picked objects or of the surface border. The two halves of every
                                ' sample line are then tested against these segments.
                                Dim segs As New List(Of Segment)

                                If oPsr.StringResult = "Objects" Then

                                    'Initialize Selection Filter Criteria List ...
                                    Dim oFilters As New List(Of TypedValue)
                                    ' The "*" filter lets any entity type through. Entities that
                                    ' yield fewer than two points from SupExtEntity.Points add no
                                    ' segments.
                                    oFilters.Add(New TypedValue(DxfCode.Start, "*"))

                                    SupExtEditor.EchoString(ActEdt, "DS> Select Linear Objects ...", True)

                                    'Request User Select a Valid Figure ...
                                    Dim oFilter As New Autodesk.AutoCAD.EditorInput.SelectionFilter(oFilters.ToArray)
                                    Dim oPsr2 As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ActEdt.GetSelection(oFilter)

                                    If oPsr2.Status = PromptStatus.OK Then

                                        'Loop through Selected Object(s) ...
                                        For Each oid As ObjectId In oPsr2.Value.GetObjectIds

                                            Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = oid.GetObject(OpenMode.ForWrite)

                                            Dim pts As List(Of Point3d) = SupExtEntity.Points(ent, -1.0)

                                            If pts.Count > 1 Then
                                                For i As Integer = 0 To pts.Count - 2
                                                    segs.Add(New Segment(pts(i), pts(i + 1)))
                                                Next
                                            End If

                                        Next

                                    End If

                                ElseIf oPsr.StringResult = "Surface" Then

                                    'Select Surface Top Elevation ...
                                    Dim genSur As SurfaceInfo = Surfaces.EditorSelect

                                    'Check Selected Surface ...
                                    If genSur.ValRes Then

                                        'Get Outer Border Points ...
                                        Dim pts As List(Of Point3d) = Surfaces.OuterBorder(genSur.ObjOid)

                                        ' The border points become consecutive segments; no
                                        ' segment joins the last point back to the first.
                                        For i As Integer = 0 To pts.Count - 2
                                            segs.Add(New Segment(pts(i), pts(i + 1)))
                                        Next

                                    End If

                                End If

                                If segs.Count > 0 Then

                                    For Each kvp As KeyValuePair(Of Double, ObjectId) In oDic

                                        'Flag to Consider Reset ...
                                        Dim blnRes As Boolean = False

                                        Dim pts As List(Of Point3d) = GetSamplePoints(kvp.Value, False)

                                        ' Each half runs from the pivot outward and is lengthened
                                        ' by Extend(100.0, True) so it can reach objects beyond
                                        ' its current end.
                                        Dim seg1 As New Segment(pts(1), pts(0))
                                        Dim seg2 As New Segment(pts(1), pts(2))

                                        seg1.Extend(100.0, True)
                                        seg2.Extend(100.0, True)

                                        For Each seg As Segment In segs
                                            ' The first segment in list order that gives a valid
                                            ' intersection wins; it need not be the nearest.
                                            Dim pt2 As Point2d = seg1.IntersectPoint(seg)
                                            If SupExtPoint2d.IsValid(pt2) Then

                                                pts(0) = SupExtPoint2d.To3D(pt2)
                                                blnRes = True
                                                Exit For

                                            End If
                                        Next

                                        For Each seg As Segment In segs
                                            Dim pt2 As Point2d = seg2.IntersectPoint(seg)
                                            If SupExtPoint2d.IsValid(pt2) Then

                                                pts(2) = SupExtPoint2d.To3D(pt2)
                                                blnRes = True
                                                Exit For

                                            End If
                                        Next

                                        ' The sample line is rewritten only if at least one end
                                        ' found a crossing.
                                        If blnRes Then SetSamplePoints(kvp.Value, pts)

                                    Next

                                End If

                            Case "Percent"
                                Dim prodPct As New PromptDoubleOptions("" & vbCrLf & "DS> Scale Factor:")
                                Dim prdPct As PromptDoubleResult = ActEdt.GetDouble(prodPct)

                                If prdPct.Status = PromptStatus.OK Then
                                    For Each kvp As KeyValuePair(Of Double, ObjectId) In oDic
                                        Dim pts As List(Of Point3d) = GetSamplePoints(kvp.Value, False)
                                        ' Percent multiplies each end's distance by the factor.
                                        ' For example, 1.5 turns ends at 20 and 25 into 30 and
                                        ' 37.5, and 0.5 halves them.
                                        pts(0) = SupExtMath.PntPolar(pts(1), SupExtMath.Azimuth( _
                                                    pts(1), pts(0)), SupExtMath.Distance(pts(1), _
                                                    pts(0), False) * prdPct.Value, Double.MinValue)
                                        pts(2) = SupExtMath.PntPolar(pts(1), SupExtMath.Azimuth _
                                        (pts(1), pts(2)), SupExtMath.Distance(pts(1), _
                                        pts(2), False) * prdPct.Value, Double.MinValue)
                                        SetSamplePoints(kvp.Value, pts)
                                    Next
                                End If

                        End Select

                    End If

                    '--------------------------------------------

                Else

                    'If or empty Sample Ids Dictionary ...
                    SupExtEditor.EchoString(ActEdt, "DS> No Sample Objects Found !!!", True)

                End If

            End If

            'Commit Database Transaction ...
            oTrx.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Reports surface points across each sample line of the chosen group as station and offset
    ''' rows in a grid. With "All", every surface sample along the line is used. Otherwise the
    ''' sample line is split at its centre vertex into left and right polylines, and each requested
    ''' offset is measured along one of them, then given the surface elevation. The points become
    ''' COGO points or on-screen dots depending on the Yes/No choice.
    ''' </summary>
    Public Sub SampleExport()

        'Clear All Transient Graphics ...
        SupExtEditor.DrawClear(ActEdt)

        'Set Default Command Help ...
        SupExtEditor.SetCommandHelp(ActEdt, "")

        Dim strCmdNam As String = "SecSmpExp"

        'Select Alignment Centerline ...
        Dim ainGen As AlignInfo = SelectAlignment()
        If Not ainGen.HorOid.IsValid Then Exit Sub

        ' Start New Database Transaction ...
        Using oTrx As Transaction = ActDbs.TransactionManager.StartTransaction

            'Select Surface Top Elevation ...
            Dim genSur As SurfaceInfo = Surfaces.EditorSelect

            'Check Selected Surface ...
            If genSur.ValRes Then

                'Choose Section Series Name ...
                Dim strSrs As String = ChooseSeriesName(ainGen.HorOid)

                If GenStrings.IsValid(strSrs) Then

                    '----------------------
                    'Sample Point(s) Found ...
                    '----------------------

                    Dim oDic As Dictionary(Of Double, ObjectId) = GetSampleIds _
                        (ainGen.HorOid, strSrs, False)
                    If oDic.Count > 0 Then

                        'Prompt for Desired Offset Values ...
                        SupExtEditor.EchoString(ActEdt, "DS> Enter All to process all Tin intersections crossing sample,", True)
                        SupExtEditor.EchoString(ActEdt, "DS> or specific offsets separated by commas (like -10,0,10).", True)

                        Dim pso As New PromptStringOptions("" & vbCrLf & "DS> Desired Offsets:")
                        pso.DefaultValue = "All"

                        Dim psr As PromptResult = ActEdt.GetString(pso)

                        If (psr.Status = PromptStatus.OK) Then

                            '--------------------------------------------

                            Dim pkoCgo As New PromptKeywordOptions _
                                ("" & vbLf & "DS> Generate CogoPoints:")

                            pkoCgo.Keywords.Add("Yes")
                            pkoCgo.Keywords.Add("No")

                            pkoCgo.AllowNone = True
                            ' The last Yes/No answer, kept in the registry, becomes the default;
                            ' No is used if none is stored.
                            pkoCgo.Keywords.Default = CStr _
                                (GenRegistry.RegGetValue("C3DTools", strCmdNam, _
                                "GenPts", "No"))

                            ' Get System Input
                            Dim oPsr As PromptResult = ActEdt.GetKeywords(pkoCgo)

                            If oPsr.Status = PromptStatus.OK Then

                                'Set Registry Entry
                                GenRegistry.RegPutValue("C3DTools", strCmdNam, "GenPts", oPsr.StringResult)

                                'Intialize Desired Offset Processing List ...
                                Dim lst1 As New List(Of Double)

                                'If a distinct value is entered do the following. 
                                'Otherwise, process all points crossing sections.
                                If Not psr.StringResult = "All" Then

                                    'Loop through Speced Offsets ...
                                    For Each strOfs As String In psr.StringResult.Split(",").ToList

                                        'Add Disered Offset List ...
                                        lst1.Add(GenStrings.ToDouble(strOfs))

                                    Next

                                End If

                                SupExtEditor.EchoString(ActEdt, "DS> (" & oDic.Count & ") Sample Objects Found ...", False)

                                'Initialize Point List for Future Creation ...
                                Dim lstStm As New List(Of SurveyPoint)

                                'Initialize Point Group Name ...
                                Dim oGrp As String = ainGen.AliNam & "-" & strSrs

                                Dim dtgVue As New System.Windows.Forms.DataGridView

                                Try

                                    With dtgVue

                                        .AllowUserToAddRows = False
                                        .RowHeadersVisible = False

                                        .Columns.Add("COL000", "Station")
                                        .Columns.Add("COL001", "Offset")
                                        .Columns.Add("COL002", "Northing")
                                        .Columns.Add("COL003", "Easting")
                                        .Columns.Add("COL004", "Elevation")

                                        ' The grid is built off screen; each section adds one row
                                        ' with its station, followed by one row per point with
                                        ' only the offset and coordinate columns filled.
                                        .Tag = "Section Sample Report"

                                    End With

                                    '-----------------------------

                                    'Loop through Available Sections in Processing Dictionary ...
                                    For Each kvp As KeyValuePair(Of Double, ObjectId) In oDic

                                        'Calculate Index Value ...
                                        Dim intInd As Integer = dtgVue.Rows.Add

                                        'Output Section Station ...
                                        dtgVue.Item(0, intInd).Value = kvp.Key

                                        'Initialize Sorted Surface Descriptor & Offset Dictionaries ...
                                        Dim oDic3 As New SortedDictionary(Of Double, Point3d)
                                        ' Both dictionaries are keyed by offset, so rows come out
                                        ' from most negative to most positive offset. An offset
                                        ' appearing twice in one section makes Add throw.
                                        Dim oDic2 As New SortedDictionary(Of Double, Point3d)


                                        'Get Xyz Points along Centerline ...
                                        Dim lstCln As List(Of Point3d) = GetSamplePoints(kvp.Value, False)

                                        'Cacluate Surface Elevation from List of 
                                        'Section Points and Add to Processing List ...
                                        If psr.StringResult = "All" Then

                                            'Use ALL Points Cutting Section ...
                                            Dim oLst As List(Of Point3d) = Surfaces.Samples _
                                                (genSur.SurNam, lstCln)

                                            'Loop through Section Points and 
                                            'Calculate Surface Elevation ...
                                            For Each pt3 As Point3d In oLst

                                                Dim pkoOfs3 As Double = 0.0
                                                Dim pkoSta3 As Double = 0.0

                                                ' Points that StationOffset cannot place on the
                                                ' alignment are dropped.
                                                If StationOffset(ainGen.HorOid, pt3.Y, _
                                                    pt3.X, pkoSta3, pkoOfs3) Then

                                                    oDic3.Add(pkoOfs3, pt3)

                                                End If

                                            Next

                                        Else

                                            'Calculate List Section Maximum Offset ...
                                            Dim ptMax As New Point3d 'Maximum Offset Hit
                                            For Each pt3 As Point3d In lstCln

                                                Dim pkoOfs2 As Double = 0.0
                                                Dim pkoSta2 As Double = 0.0

                                                If StationOffset(ainGen.HorOid, pt3.Y, pt3.X, _
                                                    pkoSta2, pkoOfs2) Then

                                                    ' Offsets within 0.0001 of zero are snapped to
                                                    ' exactly 0.0 so the centre vertex can be found by
                                                    ' key below.
                                                    If Math.Abs(pkoOfs2) < 0.0001 Then pkoOfs2 = 0.0
                                                    oDic2.Add(pkoOfs2, pt3)

                                                End If

                                            Next

                                            'Deturmine Offset Maximum from Smallest Available Negative & Positive Value ...

                                            'Add Centerline First ...
                                            If oDic2.ContainsKey(0.0) Then

                                                ' Requested offsets are computed only when a sample
                                                ' vertex lies at offset 0.0 (within 0.0001, snapped
                                                ' above). Otherwise the section gets no points.
                                                Dim lstL2 As New List(Of Point3d)
                                                ' Negative offsets go left and positive go right.
                                                ' The zero vertex is added to both so each polyline
                                                ' starts at the centreline. The left list is
                                                ' reversed to run from the centre outward, matching
                                                ' the right.
                                                Dim lstR2 As New List(Of Point3d)

                                                For Each kvp2 As KeyValuePair(Of Double, Point3d) In oDic2

                                                    If kvp2.Key < 0.0 Then
                                                        lstL2.Add(kvp2.Value)
                                                    ElseIf kvp2.Key > 0.0 Then
                                                        lstR2.Add(kvp2.Value)
                                                    ElseIf kvp2.Key = 0.0 Then
                                                        'Add Centerline Point to Both Sides ...
                                                        lstL2.Add(kvp2.Value)
                                                        lstR2.Add(kvp2.Value)

                                                        'Otherwise, accept the value ...
                                                        ptMax = kvp2.Value

                                                    End If

                                                Next

                                                'Reverse Left Side Coordinate List for Reach Consistancy ...
                                                lstL2.Reverse()

                                                'Create Left & Right Multipoint Polylines ...
                                                Dim oLL2 As Polyline = SupExtPoint3d.ToPolyline(lstL2)
                                                ' Both polylines are temporary and built only to
                                                ' measure distances along the two halves.
                                                Dim oLR2 As Polyline = SupExtPoint3d.ToPolyline(lstR2)

                                                Try

                                                    'Loop through Xyz List for Future Elevation Calculation ...
                                                    For Each _off As Double In lst1

                                                        'Calculate Applicable End Point ...
                                                        Dim pt3Off As New Point3d
                                                        ' A negative offset is measured along the left half
                                                        ' by its absolute value, a positive one along the
                                                        ' right half, and zero uses the centre vertex. For
                                                        ' example, -10 gives the point 10 along the left
                                                        ' half from the centre.
                                                        If _off < 0.0 Then pt3Off = SupExtCurve.PointAtDist(oLL2, Math.Abs(_off), False)
                                                        If _off > 0.0 Then pt3Off = SupExtCurve.PointAtDist(oLR2, Math.Abs(_off), False)
                                                        If _off = 0.0 Then pt3Off = ptMax

                                                        'Calculate Descriptor Elevation ...
                                                        Dim dblSEl As Double = Surfaces.ElevAtPoint(pt3Off, genSur.SurNam)

                                                        'Add Elevation to Sorted Dictionary ... Southing = Elevation ...
                                                        oDic3.Add(_off, New Point3d(pt3Off.X, _
                                                        pt3Off.Y, dblSEl))

                                                    Next

                                                Finally

                                                    'Desposed of Temporary LwPolyline Objects ...
                                                    oLL2.Dispose()
                                                    ' Both temporary polylines are disposed even if an
                                                    ' elevation lookup throws.
                                                    oLR2.Dispose()

                                                End Try

                                            End If

                                            'Clear Offset Sorted Dictionary ...
                                            oDic2.Clear()

                                        End If

                                        'Add New Stems to Polyline and Kind List ...
                                        For Each kvp3 As KeyValuePair(Of Double, Point3d) In oDic3

                                            Dim sPnt As New SurveyPoint
                                            sPnt.Point = "<Auto>"
                                            sPnt.Northing = kvp3.Value.Y
                                            sPnt.Easting = kvp3.Value.X
                                            sPnt.Elevation = kvp3.Value.Z
                                            ' The raw description records station and offset to
                                            ' three decimals, e.g. "S:120.000 O:-10.000".
                                            sPnt.RawDescription = "S:" & kvp.Key.ToString("F3") & " O:" & kvp3.Key.ToString("F3")
                                            sPnt.Layer = oGrp
                                            lstStm.Add(sPnt)

                                            ' Each point gets its own row; the station column
                                            ' stays blank because the section's station row sits
                                            ' above.
                                            Dim intInd1 As Integer = dtgVue.Rows.Add

                                            'Insert Offset Value ...
                                            dtgVue.Item(1, intInd1).Value = kvp3.Key.ToString("F3")

                                            'Add Point Objects with Elevation Values ...
                                            dtgVue.Item(2, intInd1).Value = kvp3.Value.Y.ToString("F3")
                                            dtgVue.Item(3, intInd1).Value = kvp3.Value.X.ToString("F3")
                                            dtgVue.Item(4, intInd1).Value = kvp3.Value.Z.ToString("F3")

                                        Next


                                    Next

                                    'Show Sample Locations ...
                                    If oPsr.StringResult = "No" Then

                                        For Each sPnt As SurveyPoint In lstStm
                                            ' With No chosen, dots are drawn before the grid is
                                            ' shown so the points can be seen while the grid is
                                            ' open.
                                            SupExtEditor.DrawDot(ActEdt, sPnt.Location, 5)
                                        Next

                                    End If

                                    'Display Output Values ...
                                    SupExtDataGrid.PromptOutput(dtgVue)

                                Finally

                                    'Desposed of Temporary DataGridView Object ...
                                    If Not dtgVue Is Nothing Then dtgVue.Dispose()

                                End Try

                                'Place Offset Points in Drawing ...
                                If oPsr.StringResult = "Yes" Then

                                    'Create Points Out of Collection ...
                                    If Points.Add(lstStm, True, oGrp).Count < lstStm.Count Then

                                        'Output Error Message ...
                                        SupExtEditor.EchoString(ActEdt, "DS> Error Creating One or More Points !!!", True)

                                    End If

                                Else

                                    'Loop through Sample List ...
                                    For Each sPnt As SurveyPoint In lstStm
                                        ' Any answer other than Yes ends here, with dots drawn
                                        ' instead of creating points.
                                        SupExtEditor.DrawDot(ActEdt, sPnt.Location, 5)
                                    Next

                                End If

                            End If

                        End If

                        '--------------------------------------------

                    Else

                        'If or empty Sample Ids Dictionary ...
                        SupExtEditor.EchoString(ActEdt, "DS> No Sample Objects Found !!!", True)

                    End If

                End If

            End If

            'Commit Database Transaction ...
            oTrx.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Places note labels in section views where picked linear figures cross the sample lines of a
    ''' chosen group. It first gathers one LabelData per crossing, holding station, offset and
    ''' surface elevation. It then converts each offset and elevation to drawing XY in every section
    ''' view of that sample line and creates a note label there. The label uses the chosen general
    ''' note style, the first marker style, the figure's layer and the figure's name as text.
    ''' </summary>
    Public Sub SampleLabelViews()

        'Set Default Command Help ...
        SupExtEditor.SetCommandHelp(ActEdt, "")

        Dim strCmdNam As String = "SecLabVue"

        'Select Alignment Centerline ...
        Dim ainGen As AlignInfo = SelectAlignment()
        If Not ainGen.HorOid.IsValid Then Exit Sub

        'Initialize Selection Filter Criteria List ...
        Dim oFilters As New List(Of TypedValue)

        SupExtEditor.EchoString(ActEdt, "DS> Select Figures to Intersect ...", True)

        ' The filter admits lines, arcs, splines, polylines and several Civil object types. Only
        ' those that cast to Curve are used later.
        oFilters.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))

        'Select Figure crossing Sample Lines ...
        Dim oFilter As New Autodesk.AutoCAD.EditorInput.SelectionFilter(oFilters.ToArray)
        Dim oPsr As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ActEdt.GetSelection(oFilter)

        'Check Selection ...
        If Not oPsr.Value Is Nothing Then

            'Start New Database Transaction ...
            Using oTrx As Transaction = ActDbs.TransactionManager.StartTransaction

                'Select Surface Top Elevation ...
                Dim genSur As SurfaceInfo = Surfaces.EditorSelect

                'Check Selected Surface ...
                If genSur.ValRes Then

                    'Process Notes ...
                    Dim oDci As New Dictionary(Of Integer, ObjectId)

                    'Get the current document and database
                    Dim acDoc As CivilDocument = CivilApplication.ActiveDocument

                    Dim oLss As LabelStyleCollection = acDoc.Styles.LabelStyles.GeneralNoteLabelStyles
                    ' Styles are listed 1-based on the command line while oDci stores them
                    ' 0-based. The chosen number minus one therefore finds the style.
                    For i As Integer = 0 To oLss.Count - 1

                        'Get Style ObjectID ...
                        Dim oid As ObjectId = oLss(i)

                        'Open Label Style for read
                        Dim oLbs As LabelStyle = oid.GetObject(OpenMode.ForRead)

                        SupExtEditor.EchoString(ActEdt, Format(i + 1) & ". " & oLbs.Name, True)
                        oDci.Add(i, oid)

                    Next

                    Dim ptio As New PromptIntegerOptions("" & vbCrLf & "DS> Style Number:")
                    ptio.DefaultValue = 1
                    ptio.LowerLimit = 1
                    ' The upper limit equals the number of listed styles, so any number out of
                    ' range is refused by the prompt.
                    ptio.UpperLimit = oDci.Count

                    Dim ptir As PromptIntegerResult = ActEdt.GetInteger(ptio)

                    If ptir.Status = PromptStatus.OK Then

                        'Choose Section Series Name ...
                        Dim strSrs As String = ChooseSeriesName(ainGen.HorOid)

                        If GenStrings.IsValid(strSrs) Then

                            'Initialize Object Creation Parameters ...
                            Dim lstDta As New List(Of LabelData)

                            'Initialize Figure List ...
                            Dim lstFig As New List(Of ObjectId)(oPsr.Value.GetObjectIds)

                            'Reference Surace Object for Elevation Calculation ...
                            Dim sur As Autodesk.Civil.DatabaseServices.Surface = genSur.ObjOid.GetObject(OpenMode.ForRead)

                            '----------------------
                            'Sample Point(s) Found ...
                            '----------------------

                            Dim oDic As Dictionary(Of Double, ObjectId) = _
                                GetSampleIds(ainGen.HorOid, strSrs, False)

                            SupExtEditor.EchoString(ActEdt, "DS> Total of (" & oDic.Count & ") Sample Objects Found ...", True)

                            For Each kvp2 As KeyValuePair(Of Double, ObjectId) In oDic

                                ' The sample line's points are fetched with the True flag and
                                ' turned into a polyline to intersect with each figure.
                                Dim lstZ2 As List(Of Point3d) = GetSamplePoints(kvp2.Value, True)

                                For Each oid2 As ObjectId In lstFig

                                    Dim pttl2 As New Point3dCollection

                                    ' A multiline or catchment passes the filter but is no curve, so it is passed over.
                                    Dim flet As Autodesk.AutoCAD.DatabaseServices.Curve = TryCast(oid2.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Curve)
                                    If flet Is Nothing Then Continue For
                                    ' The figure is flattened before intersecting so crossings are
                                    ' found in plan regardless of its elevations.
                                    Dim crv3 As Autodesk.AutoCAD.DatabaseServices.Curve = SupExtCurve.Flattened(flet)

                                    Using poly2 As Polyline = SupExtPoint3d.ToPolyline _
                                        (lstZ2)

                                        ' OnBothOperands counts only crossings that lie on both
                                        ' the sample line and the figure, with no extension of
                                        ' either.
                                        poly2.IntersectWith(crv3, Intersect.OnBothOperands, _
                                            pttl2, IntPtr.Zero, IntPtr.Zero)

                                    End Using

                                    ' Only the flattened copy is disposed; flet itself is still
                                    ' read below for its layer and name.
                                    If Not crv3 Is Nothing Then crv3.Dispose()

                                    If pttl2.Count > 0 Then

                                        Dim dblDis2 As Double = 0.0
                                        Dim dblOfs2 As Double = 0.0

                                        For Each pt2 As Point3d In pttl2

                                            'Calculate Z Location ...
                                            Dim dblElv2 As Double = sur.FindElevationAtXY(pt2.X, pt2.Y)

                                            ' Crossings that StationOffset cannot place are
                                            ' skipped, and a LabelData is kept for each one it
                                            ' can.
                                            If StationOffset(ainGen.HorOid, pt2.Y, pt2.X, _
                                                dblDis2, dblOfs2) Then

                                                Dim oDto As New LabelData

                                                oDto.LayOid = flet.LayerId
                                                oDto.SmpOid = kvp2.Value
                                                oDto.SmpSta = dblDis2
                                                oDto.SmpOfs = dblOfs2
                                                oDto.SmpElv = dblElv2
                                                oDto.LabPnt = pt2
                                                oDto.LabStr = GenFigures.GetNameDesc(flet).Item1

                                                lstDta.Add(oDto)

                                            End If

                                        Next

                                    End If

                                Next

                            Next

                            'Release Surface Object Reference ...
                            sur = Nothing

                            'Add Desired Strings ...
                            If lstDta.Count > 0 Then

                                'Initialize Style ObjectIds ...
                                Dim oid2 As ObjectId = oDci(ptir.Value - 1)
                                ' The first marker style in the document is used for every label.
                                Dim oid3 As ObjectId = acDoc.Styles.MarkerStyles(0)

                                For Each oDto As LabelData In lstDta

                                    Dim oCrl As SampleLine = oDto.SmpOid.GetObject(OpenMode.ForRead)

                                    ' One label is made in every section view of the sample line,
                                    ' so a line with two views gets two labels per crossing.
                                    For Each oid4 As ObjectId In oCrl.GetSectionViewIds

                                        'Initialize Section View Location ...
                                        Dim dblXLc As Double = 0.0
                                        Dim dblYLc As Double = 0.0

                                        Dim svw As SectionView = oid4.GetObject(OpenMode.ForRead)

                                        ' Views where the offset and elevation fall outside the
                                        ' view get no label.
                                        If svw.FindXYAtOffsetAndElevation _
                                        (oDto.SmpOfs, oDto.SmpElv, dblXLc, dblYLc) Then

                                            Dim pt3Lbl As New Point3d(dblXLc, dblYLc, 0.0)
                                            Dim oid5 As ObjectId = Autodesk.Civil.DatabaseServices.NoteLabel.Create(pt3Lbl, oid2, oid3)
                                            Dim lblAno As Autodesk.Civil.DatabaseServices.NoteLabel = oid5.GetObject(OpenMode.ForWrite)
                                            lblAno.LayerId = oDto.LayOid
                                            ' The text sits 10 units north of the anchor point and
                                            ' is turned a quarter turn, since the rotation is
                                            ' pi/2.
                                            lblAno.LabelLocation = SupExtPoint3d.North(pt3Lbl, 10.0)
                                            lblAno.RotationAngle = (Math.PI / 2.0)
                                            ' The first text component of the style is overridden
                                            ' with the figure's name.
                                            lblAno.SetTextComponentOverride(lblAno.GetTextComponentIds()(0), oDto.LabStr)

                                        End If
                                    Next
                                Next
                            End If
                        End If
                    End If
                End If


                'Commit Database Transaction ...
                oTrx.Commit()

            End Using

        End If

    End Sub

    ''' <summary>
    ''' Renames every sample line of a chosen group in the order GetSampleIds returns them, wrapping
    ''' each new name in the entered prefix and suffix. Alpha uses letters, Number uses consecutive
    ''' integers, Retain keeps the current name, and Station uses the formatted station.
    ''' </summary>
    Public Sub SampleRename()

        'Set Default Command Help ...
        SupExtEditor.SetCommandHelp(ActEdt, "")

        Dim strCmdNam As String = "SecSmpRen"

        'Select Alignment Centerline ...
        Dim ainGen As AlignInfo = SelectAlignment()
        If Not ainGen.HorOid.IsValid Then Exit Sub

        ' Start New Database Transaction ...
        Using oTrx As Transaction = ActDbs.TransactionManager.StartTransaction

            'Choose Section Series Name ...
            Dim strSrs As String = ChooseSeriesName(ainGen.HorOid)

            If GenStrings.IsValid(strSrs) Then

                '----------------------
                'Sample Point(s) Found ...
                '----------------------

                Dim oDic As Dictionary(Of Double, ObjectId) = GetSampleIds _
                    (ainGen.HorOid, strSrs, False)

                SupExtEditor.EchoString(ActEdt, "DS> Total of (" & oDic.Count & ") Sample Objects Found ...", True)

                '--------------------------------------------

                Dim pkoOpt As New PromptKeywordOptions("" & vbCrLf & "DS> Process Method:")

                pkoOpt.Keywords.Add("Alpha")
                pkoOpt.Keywords.Add("Number")
                pkoOpt.Keywords.Add("Retain")
                pkoOpt.Keywords.Add("Station")
                pkoOpt.Keywords.Default = CStr _
                    (GenRegistry.RegGetValue("C3DTools", strCmdNam, "MthOpt", "Station"))

                ' Get System Input
                Dim oPsr As PromptResult = ActEdt.GetKeywords(pkoOpt)

                'Return Method Chosen ...
                If oPsr.Status = PromptStatus.OK Then

                    'Set Registry Entry
                    GenRegistry.RegPutValue _
                        ("C3DTools", strCmdNam, "MthOpt", oPsr.StringResult)

                    'Request Name Prefix ...
                    Dim opsPrf As New PromptStringOptions("" & vbCrLf & "DS> Prefix:")
                    ' Spaces are allowed so a prefix such as "XS " keeps its trailing space.
                    opsPrf.AllowSpaces = True

                    Dim psoPrf As PromptResult = ActEdt.GetString(opsPrf)

                    If psoPrf.Status = PromptStatus.OK Then

                        'Request Name Suffix ...
                        Dim opsPst As New PromptStringOptions("" & vbCrLf & "DS> Suffix:")
                        opsPst.AllowSpaces = True

                        Dim psoPst As PromptResult = ActEdt.GetString(opsPst)

                        If psoPst.Status = PromptStatus.OK Then

                            Select Case oPsr.StringResult

                                Case "Alpha"

                                    Dim psoLet As New PromptStringOptions("" & vbCrLf & "DS> Beginning Letters:")

                                    psoLet.DefaultValue = "A"
                                    psoLet.UseDefaultValue = True

                                    Dim psrLet As PromptResult = ActEdt.GetString(psoLet)

                                    If psrLet.Status = PromptStatus.OK Then

                                        Dim strLet As String = psrLet.StringResult
                                        ' Asc reads only the first character. For example, "C"
                                        ' gives 67 - 64 = 3, so the first line gets prefix & "C-C"
                                        ' & suffix and the next letter comes from ColumnLetter(4).
                                        Dim lngLet As Integer = Asc(strLet) - 64

                                        For Each kvp As KeyValuePair(Of Double, ObjectId) In oDic

                                            Dim strOut As String = _
                                                psoPrf.StringResult & strLet & "-" & strLet & _
                                                psoPst.StringResult

                                            ComSections.SetSampleName(kvp.Value, strOut)

                                            strLet = GenExcelFunc.ColumnLetter _
                                                (lngLet + 1)

                                            lngLet += 1

                                        Next

                                    End If

                                Case "Number"

                                    Dim pioNum As New PromptIntegerOptions("" & vbCrLf & "DS> Beginning Number:")

                                    pioNum.AllowZero = False
                                    pioNum.AllowNegative = False
                                    pioNum.DefaultValue = 1
                                    pioNum.UseDefaultValue = True

                                    Dim pirNum As PromptIntegerResult = ActEdt.GetInteger(pioNum)

                                    If pirNum.Status = PromptStatus.OK Then

                                        ' The prompt refuses zero and negative values, so
                                        ' numbering starts at 1 or higher and rises by one per
                                        ' sample line.
                                        Dim lngNum As Integer = pirNum.Value

                                        For Each kvp As _
                                            KeyValuePair(Of Double, ObjectId) In oDic

                                            Dim strOut As String = _
                                                psoPrf.StringResult & lngNum.ToString & _
                                                psoPst.StringResult

                                            ComSections.SetSampleName(kvp.Value, strOut)

                                            lngNum += 1

                                        Next

                                    End If

                                Case "Retain"

                                    For Each kvp As KeyValuePair(Of Double, ObjectId) In oDic

                                        Dim cln As SampleLine = kvp.Value.GetObject(OpenMode.ForWrite)

                                        ' Retain wraps the existing name, so running it twice with
                                        ' prefix "X" gives "XXname".
                                        cln.Name = psoPrf.StringResult & cln.Name & psoPst.StringResult

                                    Next

                                Case "Station"

                                    Dim pkoFlg As New PromptKeywordOptions("" & vbCrLf & "DS> Direction:")

                                    pkoFlg.Keywords.Add("Normal")
                                    pkoFlg.Keywords.Add("Reverse")
                                    pkoFlg.Keywords.Default = CStr _
                                        (GenRegistry.RegGetValue("C3DTools", strCmdNam, "RevOpt", "Normal"))

                                    'Get System Input
                                    Dim pkrFlg As PromptResult = _
                                        ActEdt.GetKeywords(pkoFlg)

                                    'Check for Status OK
                                    If pkrFlg.Status = PromptStatus.OK Then

                                        'Reverse Sample Line List ...
                                        If pkrFlg.StringResult = "Reverse" Then

                                            Dim lst1 As New List(Of Double)
                                            Dim lst2 As New List(Of ObjectId)

                                            For Each kvp As KeyValuePair(Of Double, ObjectId) In oDic
                                                lst1.Add(kvp.Key)
                                                lst2.Add(kvp.Value)
                                            Next

                                            ' Only the stations are reversed, not the ids. For
                                            ' example, stations 0, 20 and 40 on lines A, B and C
                                            ' are reassigned as A:40, B:20 and C:0.
                                            lst1.Reverse()

                                            Dim oDic2 As New Dictionary(Of Double, ObjectId)

                                            For i As Integer = 0 To lst1.Count - 1
                                                oDic2.Add(lst1(i), lst2(i))
                                            Next

                                            oDic = oDic2

                                        End If

                                        For Each kvp As KeyValuePair(Of Double, ObjectId) In oDic
                                            ' Every line first gets a time-based key as its name,
                                            ' so a station name still held by another line in the
                                            ' group is released before it is reassigned below.
                                            ComSections.SetSampleName(kvp.Value, GenDateTime.DateTimeKey(Nothing))
                                        Next

                                        For Each kvp As KeyValuePair(Of Double, ObjectId) In oDic

                                            Dim strOut As String = _
                                                psoPrf.StringResult & _
                                                GenFormat.FmtStation(kvp.Key, 2) & _
                                                psoPst.StringResult

                                            ComSections.SetSampleName(kvp.Value, strOut)

                                        Next

                                        'Set Registry Entry
                                        GenRegistry.RegPutValue _
                                            ("C3DTools", strCmdNam, "RevOpt", pkrFlg.StringResult)

                                    End If

                            End Select

                        End If

                    End If

                End If

                '--------------------------------------------

            End If

            'Commit Database Transaction ...
            oTrx.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Changes the offset and elevation limits of the picked section views. Automatic returns them
    ''' to automatic sizing. Minimal fits each view to its own points, rounded by the entered step.
    ''' Specified applies one set of limits, defaulting to the union of the current ones, to all
    ''' picked views.
    ''' </summary>
    Public Sub ViewResize()

        'Set Default Command Help ...
        SupExtEditor.SetCommandHelp(ActEdt, "")

        Dim strCmdNam As String = "SecVueSiz"

        'Start New Database Transaction ...
        Using oTrx As Transaction = ActDbs.TransactionManager.StartTransaction

            'Request User Select Desired Views ...
            Dim okvArg As List(Of SectViewData) = ComSections.ViewGetSelection(False)
            ' With no views picked nothing is prompted and the empty transaction is committed.
            If okvArg.Count > 0 Then

                Dim pkoArg As New PromptKeywordOptions("" & vbLf & "DS> Method:")
                pkoArg.Keywords.Add("Automatic")
                pkoArg.Keywords.Add("Minimal")
                pkoArg.Keywords.Add("Specified")

                pkoArg.AllowNone = True
                pkoArg.Keywords.Default = CStr _
                    (GenRegistry.RegGetValue("C3DTools", strCmdNam, "PriMth", "Specified"))

                'Get System Input
                Dim pkrArg As PromptResult = _
                    ActEdt.GetKeywords(pkoArg)

                'Return Method Chosen ...
                If pkrArg.Status = PromptStatus.OK Then

                    'Set Registry Entry
                    GenRegistry.RegPutValue("C3DTools", strCmdNam, "PriMth", pkrArg.StringResult)

                    Select Case pkrArg.StringResult

                        Case "Automatic"

                            For Each kvp As SectViewData In okvArg
                                ComSections.ViewSetAutoStatus(kvp.OidVal, True)
                            Next

                        Case "Minimal" 'Reset View to Minimize Required Screen Space ...

                            'Request User to Specify Rounding Factor ...
                            Dim prdArg As New PromptDoubleOptions("" & vbCrLf & "DS> Round To:")
                            ' The rounding step comes from the registry and is 5.0 when none is
                            ' stored.
                            prdArg.DefaultValue() = CDbl _
                                (GenRegistry.RegGetValue("C3DTools", strCmdNam, "RndVal", 5.0))

                            Dim prrArg As PromptDoubleResult = ActEdt.GetDouble(prdArg)

                            If prrArg.Status = PromptStatus.OK Then

                                'Commit User Entry for Next Command ...
                                GenRegistry.RegPutValue("C3DTools", strCmdNam, "RndVal", prrArg.Value)

                                'Set Found Values to Minimize View Size ...
                                For Each kvp As SectViewData In okvArg

                                    'Initialize Min & Max Value ...
                                    Dim dblXLx As Double = Double.MinValue
                                    Dim dblXLn As Double = Double.MaxValue
                                    Dim dblYLx As Double = Double.MinValue
                                    Dim dblYLn As Double = Double.MaxValue


                                    ' ViewGetPoints returns lists of 2D points per view. X is
                                    ' treated as offset and Y as elevation when finding the view's
                                    ' extents.
                                    Dim lst3D As List(Of List(Of Point2d)) = ComSections.ViewGetPoints(kvp.OidVal)

                                    For Each lst2D As List(Of Point2d) In lst3D

                                        For Each oPt As Point2d In lst2D

                                            dblXLn = Math.Min(dblXLn, oPt.X)
                                            dblXLx = Math.Max(dblXLx, oPt.X)

                                            dblYLn = Math.Min(dblYLn, oPt.Y)
                                            dblYLx = Math.Max(dblYLx, oPt.Y)

                                        Next
                                    Next

                                    'Set Section View Scale Factor to Manual ...
                                    ViewSetAutoStatus(kvp.OidVal, False)

                                    ' Lower limits are rounded with the negative step and upper
                                    ' limits with the positive step, so each view keeps all its
                                    ' points inside.
                                    kvp.OfsLft = GenDouble.RoundBy(dblXLn, -prrArg.Value)
                                    kvp.OfsRgt = GenDouble.RoundBy(dblXLx, +prrArg.Value)
                                    kvp.ElvMin = GenDouble.RoundBy(dblYLn, -prrArg.Value)
                                    kvp.ElvMax = GenDouble.RoundBy(dblYLx, +prrArg.Value)

                                    ComSections.ViewSetParameters(kvp)

                                Next

                            Else
                                ' Leaving here disposes the uncommitted transaction, so nothing is
                                ' changed.
                                Exit Sub
                            End If

                        Case "Specified"

                            ' The defaults are the widest limits found among the picked views: the
                            ' smallest left offset and minimum elevation, and the largest right
                            ' offset and maximum elevation.
                            Dim dblML As Double = Double.MaxValue
                            Dim dblMR As Double = Double.MinValue
                            Dim dblML2 As Double = Double.MaxValue
                            Dim dblMR2 As Double = Double.MinValue

                            For Each kvp As SectViewData In okvArg
                                dblML = Math.Min(dblML, kvp.OfsLft)
                                dblMR = Math.Max(dblMR, kvp.OfsRgt)

                                dblML2 = Math.Min(dblML2, kvp.ElvMin)
                                dblMR2 = Math.Max(dblMR2, kvp.ElvMax)
                            Next

                            Dim pdoML As New PromptDoubleOptions _
                                ("" & vbCrLf & "DS> Offset Left:")

                            pdoML.DefaultValue = dblML
                            Dim pdrML As PromptDoubleResult = ActEdt.GetDouble(pdoML)

                            If pdrML.Status = PromptStatus.OK Then
                                dblML = pdrML.Value
                            Else
                                ' Cancelling any of the four prompts exits before any view is
                                ' changed.
                                Exit Sub
                            End If

                            Dim pdoMR As New PromptDoubleOptions _
                                ("" & vbCrLf & "DS> Offset Right:")

                            pdoMR.DefaultValue = dblMR
                            Dim pdrMR As PromptDoubleResult = ActEdt.GetDouble(pdoMR)

                            If pdrMR.Status = PromptStatus.OK Then
                                dblMR = pdrMR.Value
                            Else
                                Exit Sub
                            End If

                            Dim pdoML2 As New PromptDoubleOptions _
                                ("" & vbCrLf & "DS> Elevation Min:")

                            pdoML2.DefaultValue = dblML2
                            Dim pdrML2 As PromptDoubleResult = ActEdt.GetDouble(pdoML2)

                            If pdrML2.Status = PromptStatus.OK Then
                                dblML2 = pdrML2.Value
                            Else
                                Exit Sub
                            End If

                            Dim pdoMR2 As New PromptDoubleOptions _
                                ("" & vbCrLf & "DS> Elevation Max:")

                            pdoMR2.DefaultValue = dblMR2
                            Dim pdrMR2 As PromptDoubleResult = ActEdt.GetDouble(pdoMR2)

                            If pdrMR2.Status = PromptStatus.OK Then
                                dblMR2 = pdrMR2.Value
                            Else
                                Exit Sub
                            End If

                            ' Every picked view gets the same four limits, with auto sizing off so
                            ' they are kept.
                            For Each kvp As SectViewData In okvArg
                                kvp.OfsLft = dblML
                                kvp.OfsRgt = dblMR
                                kvp.ElvMin = dblML2
                                kvp.ElvMax = dblMR2
                                ComSections.ViewSetAutoStatus(kvp.OidVal, False)
                                ComSections.ViewSetParameters(kvp)
                            Next

                    End Select

                End If

            End If

            'Commit Database Transaction ...
            oTrx.Commit()

        End Using

    End Sub

#End Region

    ''' <summary>
    ''' Holds one figure crossing found by SampleLabelViews. Data is gathered first and labels are
    ''' created afterwards, so all crossings are known before any section view is touched.
    ''' </summary>
    Private Structure LabelData
        ''' <summary>
        ''' Layer of the crossing figure; the note label is placed on it.
        ''' </summary>
        Dim LayOid As ObjectId
        ''' <summary>
        ''' Sample line whose section views receive the label.
        ''' </summary>
        Dim SmpOid As ObjectId
        ''' <summary>
        ''' Station, offset and surface elevation at the crossing. Only offset and elevation are
        ''' used to place the label in a section view.
        ''' </summary>
        Dim SmpSta, _
        SmpOfs, _
        SmpElv As Double
        ''' <summary>
        ''' Plan position of the crossing.
        ''' </summary>
        Dim LabPnt As Point3d
        ''' <summary>
        ''' Figure name from GenFigures.GetNameDesc, used as the label's text override.
        ''' </summary>
        Dim LabStr As String
    End Structure

End Module
