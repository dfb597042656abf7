' Editor commands and helpers for points in the active drawing: placing a point from an alignment
' station and offset, reporting used and free point numbers, converting or unlocking selected COGO
' points, and zooming to points by ID. Each public command reads input through the active editor
' and does its database work inside a transaction on the active database. Output goes back to the
' command line through EchoString. The private structure and comparer, and the two inverse report
' helpers, format or order point data for other commands.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Partial Public Module PntCmdUtils
#Region "  Utility Subs "
    ''' <summary>
    ''' Station and offset are asked for only after a valid alignment is chosen, and any cancelled
    ''' prompt ends the command without sending anything. NumDim 3 adds a zero elevation to the
    ''' coordinate text.
    ''' </summary>
    Public Sub StaOffset(ByVal NumDim As Short)
        Dim Alignment As AlignInfo = SelectAlignment()

        If Alignment.HorOid.IsValid Then
            Dim PtrSta As New PromptDoubleOptions(vbCrLf & "DS> Station:")
            Dim StaRes As PromptDoubleResult = ActEdt().GetDouble(PtrSta)
            If StaRes.Status = PromptStatus.OK Then
                Dim PtrOff As New PromptDoubleOptions(vbCrLf & "DS> Offset:")
                Dim OffRes As PromptDoubleResult = ActEdt().GetDouble(PtrOff)
                If OffRes.Status = PromptStatus.OK Then
                    Using Action As Transaction = ActDbs().TransactionManager.StartTransaction
                        Dim Curent As Double, Northi As Double

                        ' PointLocation fills both outputs by reference and returns False when the
                        ' station or offset cannot be resolved, in which case nothing is sent.
                        If PointLocation(Alignment.HorOid, StaRes.Value, OffRes.Value, Curent, Northi) Then

                            Dim Commnd As String = ""
                            ' The second output comes first in the text, then the first, as "a,b",
                            ' and a carriage return is appended to submit it as typed input.
                            Commnd &= Northi & "," & Curent.ToString()

                            Commnd &= IIf(NumDim = 3, ",0.00", "")

                            Commnd &= vbCr

                            SendCommand(ActEdt(), Commnd, False, True, True)
                        End If

                        ' The transaction is committed whether or not a location was found.
                        Action.Commit()
                    End Using
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts from "(No Points)" and "(All Points)", which are shown unchanged when the point group
    ''' yields no usable range.
    ''' </summary>
    Public Sub Status()
        SetCommandHelp(ActEdt(), "")

        Dim UsdStr As String = "(No Points)"
        Dim FreStr As String = "(All Points)"

        Dim OldRng As String = String.Empty

        Using Action As Transaction = ActDbs().TransactionManager.StartTransaction
            ' The used-number range is read from the "_All Points" group as range text.
            OldRng = GroupRange("_All Points")

            Action.Commit()
        End Using

        If DotNetSupp.GenStrings.IsValid(OldRng) Then
            Dim UsdLst As List(Of String) = RangeList(OldRng)

            ' The last entry of the expanded list is taken as the highest used number.
            Dim UsdMax As Integer = CInt(UsdLst(UsdLst.Count - 1))

            Dim NewLst As New List(Of String)(UsdMax)
            ' Candidates are every number from 1 to that highest one. Removing each used number
            ' leaves only the gaps.
            For Idx As Integer = 1 To UsdMax
                NewLst.Add(CStr(Idx))
            Next

            For Each Numbr As String In UsdLst
                NewLst.Remove(DotNetSupp.GenStrings.ToInteger(Numbr))
            Next

            UsdStr = OldRng
            ' Example: used "1-3,6" expands to 1,2,3,6, so the maximum is 6 and the gaps are 4 and
            ' 5. Free becomes the range text for 4 and 5, a comma, then "7-2147483647".
            FreStr = IIf(NewLst.Count > 0, RangeString(NewLst) & ",", "")

            FreStr &= Format(UsdMax + 1, "") & "-" & Integer.MaxValue.ToString

            ' With no gaps the leading part is empty, and any comma is stripped from the text.
            If NewLst.Count = 0 Then FreStr = FreStr.Replace(",", "")
        End If

        EchoString(ActEdt(), "DS> Used: " & UsdStr, True)
        EchoString(ActEdt(), "DS> Free: " & FreStr, True)

    End Sub
    ''' <summary>
    ''' Works only on the selected COGO points. Survey points are rebuilt as ordinary points under
    ''' the same object ID. Other points that are locked are unlocked. Everything else is left
    ''' alone.
    ''' </summary>
    Public Sub UnlockSurvey()
        SetCommandHelp(ActEdt(), "")

        Dim FltLst As New List(Of TypedValue)
        ' The DXF start-code filter limits the selection to COGO point entities.
        FltLst.Add(New TypedValue(CInt(DxfCode.Start), "AECC_COGO_POINT"))

        Dim CpFlter As New SelectionFilter(FltLst.ToArray)

        Dim SelectSet As PromptSelectionResult = ActEdt().GetSelection(CpFlter)


        If SelectSet.Status = PromptStatus.OK Then
            Dim ConvrtdN As Integer, UnlockdN As Integer
            Dim StartDat As Date = Now

            EchoString(ActEdt(), "DS> Evaluating CogoPoints ... ", False)
            DotNetSupp.GenSystem.DoEvents()

            Using Transaction = ActDbs().TransactionManager.StartTransaction()
                Dim CurSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                Dim CogoPnt As CogoPoint

                Dim CogCol As CogoPointCollection = CivilApplication.ActiveDocument.CogoPoints

                For Each CogOid As ObjectId In SelectSet.Value.GetObjectIds()
                    CogoPnt = CType(Transaction.GetObject(CogOid, OpenMode.ForRead), CogoPoint)
                    If CogoPnt.IsSurveyPoint Then
                        Dim PntNum As Integer = CogoPnt.PointNumber
                        Dim RawDsc As String = CogoPnt.PointName
                        ' Passing Nothing places the new point at the default location with the
                        ' next free number. Coordinates and display properties are then copied
                        ' over from the survey point.
                        Dim SrvOid As ObjectId = CogCol.Add(Nothing, True)
                        Dim SrvPnt As CogoPoint = CType(SrvOid.GetObject(OpenMode.ForWrite), CogoPoint)

                        SrvPnt.Northing = CogoPnt.Northing
                        SrvPnt.Easting = CogoPnt.Easting
                        SrvPnt.Elevation = CogoPnt.Elevation
                        SrvPnt.RawDescription = CogoPnt.RawDescription
                        SrvPnt.Color = CogoPnt.Color
                        SrvPnt.Layer = CogoPnt.Layer
                        SrvPnt.LabelStyleId = CogoPnt.LabelStyleId
                        SrvPnt.LabelLocation = CogoPnt.LabelLocation
                        SrvPnt.LabelRotation = CogoPnt.LabelRotation
                        SrvPnt.ScaleXY = CogoPnt.ScaleXY
                        SrvPnt.ScaleZ = CogoPnt.ScaleZ
                        SrvPnt.StyleId = CogoPnt.StyleId

                        If CivilApplication.ActiveDocument.PointUDPs.Count > 0 Then
                            '  Wish our Survey Points had UDP

                        End If

                        ' The old point was opened for read and must be upgraded before its ID can
                        ' be swapped and it can be erased.
                        CogoPnt.UpgradeOpen()
                        ' After the swap, existing references to the original ID reach the new
                        ' point, and the erased object is the one holding the new ID.
                        SrvPnt.SwapIdWith(CogoPnt.ObjectId, True, True)
                        CogoPnt.Erase()

                        ' Number and name are applied only after the erase, so the new point takes
                        ' them over from the erased one.
                        SrvPnt.PointNumber = PntNum
                        SrvPnt.PointName = RawDsc

                        ConvrtdN += 1
                    Else
                        ' Non-survey points are opened for write only when they are actually
                        ' locked, and only those are counted.
                        If CogoPnt.IsLocked Then
                            CogoPnt.UpgradeOpen()
                            CogoPnt.IsLocked = False
                            UnlockdN += 1
                        End If
                    End If
                Next

                Transaction.Commit()
            End Using

            EchoString(ActEdt(), "DS> Evaluating CogoPoints ... " & Now.Subtract(StartDat).TotalSeconds.ToString("0.0000 Seconds"), True)
            DotNetSupp.GenSystem.DoEvents()

            EchoString(ActEdt(), "DS> Converted " & ConvrtdN & ", Unlocked " & UnlockdN & " Points", True)
        End If
    End Sub
    ''' <summary>
    ''' Record pairing a sort key with a point name and the point's object ID.
    ''' </summary>
    Private Structure DupRecType
        Public KeyStr As String
        Public PntNam As String
        Public PntOid As ObjectId
    End Structure
    ''' <summary>
    ''' Comparer that orders by key text first, then by the numeric value of the point name. With
    ''' equal keys, "10" sorts after "9" because names compare as integers, not as text.
    ''' </summary>
    Private Function DupRecComp(ByVal RecOne As DupRecType, ByVal RecTwo As DupRecType) As Integer
        If RecOne.KeyStr = RecTwo.KeyStr Then
            If DotNetSupp.GenStrings.ToInteger(RecOne.PntNam) > DotNetSupp.GenStrings.ToInteger(RecTwo.PntNam) Then
                Return 1
            ElseIf DotNetSupp.GenStrings.ToInteger(RecOne.PntNam) < DotNetSupp.GenStrings.ToInteger(RecTwo.PntNam) Then
                Return -1
            Else
                Return 0
            End If
        Else
            ' Different keys use VB string comparison, so the ordering follows the module's Option
            ' Compare setting.
            If RecOne.KeyStr > RecTwo.KeyStr Then
                Return 1
            ElseIf RecOne.KeyStr < RecTwo.KeyStr Then
                Return -1
            Else
                Return 0
            End If
        End If
    End Function
    ''' <summary>
    ''' Reports the inverse between two points on the command line: bearing and horizontal distance,
    ''' azimuth and slope distance, coordinate deltas, and slope as percent, degrees and run:rise.
    ''' </summary>
    Private Sub InverseMiddle(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d)
        Dim Azimut As Double = Azimuth(BegPnt, EndPnt)
        Dim Horizo As Double = Distance(BegPnt, EndPnt, False)
        Dim Sloped As Double = Distance(BegPnt, EndPnt, True)
        Dim Vertica As Double = EndPnt.Z - BegPnt.Z

        Dim HorDis As Double = Distance(BegPnt, EndPnt, False)
        Dim SloDis As Double = System.Math.Sqrt((HorDis ^ 2) + (Vertica ^ 2))

        ' IIf evaluates both branches, so the division still runs at zero horizontal distance, but
        ' Double division gives infinity or NaN rather than an error and the zero branch is
        ' returned. Example: horizontal 100 and vertical 5 give 5%, about 2.8624°, and 20:1.
        Dim GradPct As Double = IIf(HorDis > 0, (Vertica / HorDis) * 100, 0)
        Dim GradAng As Double = IIf(HorDis > 0, DotNetSupp.GenConvert.Rad2Deg(System.Math.Atan(Vertica / HorDis)), 0)
        Dim GradRat As Double = IIf(Vertica <> 0, System.Math.Abs(HorDis) / System.Math.Abs(Vertica), 0)

        EchoString(ActEdt(), String.Format("  BR:{0:F4}  HD:{1:F4}", DotNetSupp.GenFormat.FmtBearing(Azimut, 0, 0), Horizo), True)
        EchoString(ActEdt(), String.Format("  AZ:{0:F4}  SD:{1:F4}", DotNetSupp.GenFormat.FmtDmsAng(Azimut, 0), Sloped), True)
        EchoString(ActEdt(), String.Format("  DX:{0:F4}  DY:{1:F4}  DZ:{2:F4}", EndPnt.X - BegPnt.X, EndPnt.Y - BegPnt.Y, EndPnt.Z - BegPnt.Z), True)
        EchoString(ActEdt(), String.Format("  SL:{0:F4}%, {1:F4}°, {2:F4}:1", GradPct, GradAng, GradRat), True)
    End Sub
    Private Sub InversePoint(ByVal PntNam As String, ByVal PntLoc As Point3d)
        ' Prints the name with northing from Y, easting from X, and elevation, each to four
        ' decimals.
        EchoString(ActEdt(), String.Format("{0}  N:{1:F4}  E:{2:F4}  Z:{3:F4}", PntNam, PntLoc.Y, PntLoc.X, PntLoc.Z), True)
    End Sub
    ''' <summary>
    ''' Loads all survey points once and then prompts repeatedly for a point ID until the input is
    ''' empty or cancelled. The transaction stays open across all prompts.
    ''' </summary>
    Public Sub ZoomTo()
        SetCommandHelp(ActEdt(), "")

        Using Action As Transaction = ActDbs().TransactionManager.StartTransaction
            EchoString(ActEdt(), "DS> Collecting Points ... ", False)
            Dim SurLst As List(Of SurveyPoint) = GetAll()
            EchoString(ActEdt(), "DS> Collecting Points ... Done.", True)

            ' The "*" extents are seeded from the first point, so this count check also guards
            ' that index.
            If SurLst.Count > 0 Then
                Dim MakeEnd As Boolean = False

                While Not MakeEnd
                    Dim Selected As Boolean = False

                    Dim PtrPnt As New PromptStringOptions(vbCrLf & "DS> Point ID: ")

                    Dim PtrRes As PromptResult = ActEdt().GetString(PtrPnt)
                    If PtrRes.Status = PromptStatus.OK Then
                        If PtrRes.StringResult.Length > 0 Then
                            If PtrRes.StringResult = "*" Then
                                ' The box starts as the first point's single location and grows to
                                ' enclose every point before zooming to its corners.
                                Dim PntExt As New Extents3d(SurLst(0).Location, SurLst(0).Location)
                                For Each Point As SurveyPoint In SurLst
                                    PntExt.AddPoint(Point.Location)
                                Next

                                ZoomWindow(ActEdt(), PntExt.MinPoint, PntExt.MaxPoint)
                            Else
                                Dim FndPnt As New SurveyPoint

                                For Each SurPnt As SurveyPoint In SurLst
                                    ' The search is a linear scan for an exact match on the point
                                    ' ID text, and the first match wins.
                                    If SurPnt.Point.Equals(PtrRes.StringResult) Then
                                        FndPnt = SurPnt
                                        Exit For
                                    End If
                                Next

                                ' A default SurveyPoint stands for "not found", so IsValid decides
                                ' whether the search succeeded.
                                If FndPnt.IsValid Then
                                    ZoomCenter(ActEdt(), FndPnt.Location)

                                    EchoString(ActEdt(), String.Format("Point {0}  N:{1}  E:{2}  Z:{3}  D:{4}", FndPnt.Point, FndPnt.Northing, FndPnt.Easting, FndPnt.Elevation, FndPnt.RawDescription), True)
                                Else
                                    EchoString(ActEdt(), "DS> Point (" & PtrRes.StringResult & ") Not Found !!!", True)
                                End If

                            End If
                        Else
                            ' Pressing Enter on an empty ID ends the loop, as cancelling the
                            ' prompt does.
                            MakeEnd = True
                        End If
                    Else
                        MakeEnd = True
                    End If
                End While
            Else
                EchoString(ActEdt(), "DS> No Points Found in Drawing !!!", True)
            End If

            Action.Commit()
        End Using
    End Sub
#End Region
End Module
