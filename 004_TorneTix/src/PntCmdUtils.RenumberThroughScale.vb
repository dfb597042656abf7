' Holds three point-editing commands for Civil 3D cogo points: renumber, rotate and scale.
' Renumber first fills a map from point id to target number, using one of four modes. It then
' moves every point whose number changes to a temporary number above all numbers in use, and only
' after that to its target, so that numbers swapped inside the set cannot collide. Rotate and
' Scale work on survey points picked through Points.SelectPoints. Each command keeps its last
' answers through GenRegistry under C3DTools and offers them as prompt defaults the next time.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports DotNetSupp
Partial Public Module PntCmdUtils

#Region "Edit Group"

    '#####################################################################################################################
    Public Sub Renumber()
        SetCommandHelp(ActEdt, "")
        Dim aeccPs As CogoPointCollection = CivilApplication.ActiveDocument.CogoPoints
        Dim pko As New PromptKeywordOptions(vbCrLf & "DS> Renumber Option ")
        pko.Keywords.Add("All")
        pko.Keywords.Add("Database")
        pko.Keywords.Add("Increment")
        pko.Keywords.Add("Sequential")
        pko.Keywords.Default = "All"
        ' Cancelling the mode prompt leaves before any transaction is opened.
        Dim pkr As PromptResult = ActEdt.GetKeywords(pko)
        If pkr.Status <> PromptStatus.OK Then Exit Sub

        ' Maps each point id to its target number; every mode below only fills this map, and the
        ' shared code after the Select does the renumbering.
        Dim normPnts As New Dictionary(Of ObjectId, UInteger)
        Using myT As Transaction = ActDbs.TransactionManager.StartTransaction
            Select Case pkr.StringResult.ToUpper
                Case Is = "ALL", "DATABASE"
                    Dim pio As New PromptIntegerOptions(vbCrLf & "DS> Starting Number: ")
                    ' The starting number must be positive, since targets count upward from it and
                    ' a point number below 1 is not accepted.
                    pio.AllowZero = False : pio.AllowNegative = False
                    pio.DefaultValue = 1 : pio.UseDefaultValue = True
                    Dim pir As PromptIntegerResult = ActEdt.GetInteger(pio)
                    ' Exit Select leaves the map empty, so no point changes, although the
                    ' transaction still commits.
                    If pir.Status <> PromptStatus.OK Then Exit Select
                    Dim num As Integer = pir.Value

                    If pkr.StringResult.ToUpper = "ALL" Then
                        ' Targets follow the enumeration order of the drawing's point collection;
                        ' starting at 10 with three points gives 10, 11 and 12.
                        For Each pId In aeccPs
                            normPnts.Add(pId, num)
                            num += 1
                        Next

                    ElseIf pkr.StringResult.ToUpper = "DATABASE" Then
                        Dim pts(0) As TypedValue
                        ' The DXF start-type filter matches cogo points only, so SelectAll returns
                        ' every cogo point in the drawing without prompting.
                        pts.SetValue(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"), 0)
                        Dim ptSSR As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(pts))
                        ' SelectAll gives no selection set when no cogo point is found, and then
                        ' nothing is renumbered.
                        If ptSSR.Value Is Nothing Then Exit Select
                        Dim ssObjIds As New List(Of ObjectId)
                        For Each objId As ObjectId In ptSSR.Value.GetObjectIds
                            ssObjIds.Add(objId)
                        Next
                        ' Numbers are handed out in the reverse of the order the selection
                        ' returned its ids.
                        ssObjIds.Reverse()
                        For Each objId As ObjectId In ssObjIds
                            normPnts.Add(objId, num)
                            num += 1
                        Next
                    End If

                Case Is = "INCREMENT"
                    ActEdt.WriteMessage(vbLf & "DS> Select AeccCogo Points ...")
                    Dim pts(0) As TypedValue : pts.SetValue(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"), 0)
                    Dim ptSSR As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(pts))
                    If ptSSR.Status <> PromptStatus.OK Then Exit Select
                    Dim ptCol As New ObjectIdCollection(ptSSR.Value.GetObjectIds)

                    Dim pio As New PromptIntegerOptions(vbCrLf & "DS> Amount to add (- to subtract): ")
                    pio.AllowZero = False : pio.AllowNegative = True
                    Dim pir As PromptIntegerResult = ActEdt.GetInteger(pio)
                    If pir.Status <> PromptStatus.OK Then Exit Select
                    ' A zero shift would change nothing, so it ends the mode with an empty map.
                    If pir.Value = 0 Then Exit Select

                    For Each pId As ObjectId In ptCol
                        Dim pnt As CogoPoint = pId.GetObject(OpenMode.ForRead)
                        ' A result below 1 does not fit as a point number; that point is
                        ' reported and left out.
                        Dim num As Integer = pnt.PointNumber + pir.Value
                        ' A point numbered 5 shifted by -7 gives -2, so it is reported and not
                        ' renumbered.
                        If num > 0 Then
                            normPnts.Add(pId, num)
                        Else
                            EchoString(ActEdt, "DS> Cannot Renumber (" & pnt.PointNumber & ") To (" & num & ")", True)
                        End If
                    Next

                ' Sequential works like All but only over the selected points, in the order of the
                ' selection set.
                Case Is = "SEQUENTIAL"
                    ActEdt.WriteMessage(vbLf & "DS> Select AeccCogo Points ...")
                    Dim pts(0) As TypedValue : pts.SetValue(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"), 0)
                    Dim ptSSR As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(pts))
                    If ptSSR.Status <> PromptStatus.OK Then Exit Select
                    Dim ptCol As New ObjectIdCollection(ptSSR.Value.GetObjectIds)

                    Dim pio As New PromptIntegerOptions(vbCrLf & "DS> Starting Number: ")
                    pio.AllowZero = False : pio.AllowNegative = False
                    pio.DefaultValue = 1 : pio.UseDefaultValue = True
                    Dim pir As PromptIntegerResult = ActEdt.GetInteger(pio)
                    If pir.Status <> PromptStatus.OK Then Exit Select

                    Dim num As Integer = pir.Value
                    For Each pId As ObjectId In ptCol
                        normPnts.Add(pId, num)
                        num += 1
                    Next
            End Select

            ' The display prompt and the renumbering run only when at least one target was
            ' collected.
            If normPnts.Count > 0 Then
                Dim pko2 As New PromptKeywordOptions(vbCrLf & "DS> Display Changes ")
                pko2.Keywords.Add("Yes") : pko2.Keywords.Add("No")
                ' The last Yes or No answer is stored and offered as the default; with Yes, each
                ' successful rename is echoed.
                pko2.Keywords.Default = GenRegistry.RegGetValue("C3DTools", "PntMulCmd", "RenDis", "No")
                Dim pkr2 As PromptResult = ActEdt.GetKeywords(pko2)
                If pkr2.Status = PromptStatus.OK Then
                    GenRegistry.RegPutValue("C3DTools", "PntMulCmd", "RenDis", pkr2.StringResult)
                    Dim disChg As Boolean = IIf(pkr2.StringResult = "Yes", True, False)

                    ' The highest number in the whole drawing or among the targets sets where the
                    ' temporary numbers start, so they never collide with a point or a target.
                    Dim maxNum As Integer = 0
                    For Each pId In aeccPs
                        Dim pnt As CogoPoint = pId.GetObject(OpenMode.ForRead)
                        maxNum = Math.Max(maxNum, pnt.PointNumber)
                    Next
                    ' With 40 as the drawing's highest number and 55 as the highest target, the
                    ' temporary numbers start at 56.
                    Dim idx1 As UInteger = Math.Max(maxNum, normPnts.Values.Max) + 1

                    ' Keeps only points whose number really changes, each paired with its old and
                    ' new number; points already at their target are left alone.
                    Dim chgdPnts As New Dictionary(Of ObjectId, Tuple(Of UInteger, UInteger))
                    For Each kpv In normPnts
                        Dim pnt As CogoPoint = kpv.Key.GetObject(OpenMode.ForRead)
                        Dim curNum As UInteger = pnt.PointNumber, normNum As UInteger = kpv.Value
                        If curNum <> normNum Then chgdPnts.Add(kpv.Key, Tuple.Create(Of UInteger, UInteger)(curNum, normNum))
                    Next
                    normPnts.Clear()

                    For Each chgPntKVP As KeyValuePair(Of ObjectId, Tuple(Of UInteger, UInteger)) In chgdPnts
                        ' The first pass takes every changed point off its old number before any
                        ' target is given. Swapping points 1 and 2, with 2 as the highest number,
                        ' moves them to 3 and 4 first, and then to 2 and 1, so neither step meets
                        ' an occupied number.
                        aeccPs.SetPointNumber(chgPntKVP.Key, idx1) : idx1 += 1
                    Next
                    For Each chgPntKVP As KeyValuePair(Of ObjectId, Tuple(Of UInteger, UInteger)) In chgdPnts
                        Dim oldNum As UInteger = chgPntKVP.Value.Item1, newNum As UInteger = chgPntKVP.Value.Item2
                        ' A target still held by a point outside the set is reported, and that
                        ' point goes back to its old number (it keeps its temporary one only when
                        ' another point of the set has taken the old number meanwhile).
                        If aeccPs.Contains(newNum) = False Then
                            aeccPs.SetPointNumber(chgPntKVP.Key, newNum)
                            ' The point name is set to the new number's text, so name and number
                            ' agree after a rename.
                            aeccPs.SetPointName(chgPntKVP.Key, newNum.ToString)
                            If disChg = True Then
                                EchoString(ActEdt, "DS> Point (" & oldNum & ") Renamed To (" & newNum & ")", True)
                            End If
                        Else
                            EchoString(ActEdt, "DS> Cannot Renumber (" & oldNum & ") To (" & newNum & ")", True)
                            If aeccPs.Contains(oldNum) = False Then aeccPs.SetPointNumber(chgPntKVP.Key, oldNum)
                        End If
                    Next
                End If
            End If
            ' Commits even when nothing changed, so the empty and cancelled cases end the same
            ' way.
            myT.Commit()
        End Using
        ' Regen redraws the drawing so the points show their new numbers and labels.
        ActEdt.Regen()
    End Sub

    '#####################################################################################################################
    Public Sub Rotate()
        SetCommandHelp(ActEdt, "")
        ' Registry section that holds the last snap answer for this command.
        Dim regAccName As String = "PntEdtRot"
        Using myT As Transaction = ActDbs.TransactionManager.StartTransaction
            EchoString(ActEdt, "DS> Select Points ...", True)
            Dim surPnts As List(Of SurveyPoint) = Points.SelectPoints("")
            If surPnts.Count > 0 Then
                Dim pko As New PromptKeywordOptions(vbCrLf & "DS> Snap Rotate To Geometry:")
                pko.Keywords.Add("Yes") : pko.Keywords.Add("No")
                ' The default answer comes from the stored setting; with AllowNone, an empty reply
                ' is accepted at the prompt.
                pko.AllowNone = True
                pko.Keywords.Default = GenRegistry.RegGetValue("C3DTools", regAccName, "SnpGeo", "No")
                Dim pkr As PromptResult = ActEdt.GetKeywords(pko)
                If pkr.Status = PromptStatus.OK Then
                    Dim pdo As New PromptDoubleOptions(vbCrLf & "DS> Relative Rotation Angle:")
                    pdo.DefaultValue = 0.0
                    Dim pdr As PromptDoubleResult = ActEdt.GetDouble(pdo)
                    If pdr.Status = PromptStatus.OK Then

                        ' The snap answer is stored only after an angle has been accepted, so a
                        ' cancelled angle prompt keeps the old setting.
                        GenRegistry.RegPutValue("C3DTools", regAccName, "SnpGeo", pkr.StringResult)
                        For Each surPnt In surPnts
                            Dim dbobj As Entity = surPnt.ObjectId.GetObject(OpenMode.ForWrite)
                            If pkr.StringResult = "Yes" Then
                                ' Snaps to the nearest geometry at the point's location, then to
                                ' that geometry's endpoint from there; the direction from nearest
                                ' point to endpoint gives the base angle.
                                Dim nPnt As Point3d = ActEdt.Snap("_NEA", surPnt.Location)
                                Dim ePnt As Point3d = ActEdt.Snap("_END", nPnt)
                                Dim ang As Double = DotNetSupp.GenConvert.Rad2Deg(SupExtMath.AngleMath(nPnt, ePnt))
                                ' The relative angle is added in degrees to the geometry's
                                ' direction, and the sum is converted back to radians for
                                ' SetRotation.
                                ang += pdr.Value
                                Points.SetRotation(surPnt, DotNetSupp.GenDouble.ToRadians(ang))
                            Else
                                ' Without snapping, the entered angle, taken in degrees, becomes
                                ' the point's rotation itself rather than an offset.
                                Points.SetRotation(surPnt, DotNetSupp.GenDouble.ToRadians(pdr.Value))
                            End If
                        Next
                    End If
                End If
            End If
            myT.Commit()
        End Using
    End Sub

    '#####################################################################################################################
    Public Sub Scale()
        SetCommandHelp(ActEdt, "")
        ' Selection and all prompts come before the transaction, so any cancel leaves the command
        ' with nothing changed.
        Dim surPnts As List(Of SurveyPoint) = Points.SelectPoints("")
        If surPnts.Count <= 0 Then Exit Sub
        Dim ppo As New PromptPointOptions(vbCrLf & "DS> Base Point:")
        ppo.AllowArbitraryInput = True
        Dim ppr As PromptPointResult = ActEdt.GetPoint(ppo)
        If ppr.Status <> PromptStatus.OK Then Exit Sub
        Dim pdo As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
        ' Only positive factors are accepted; zero would collapse all points onto the base point
        ' and a negative one would mirror them through it.
        pdo.AllowZero = False : pdo.AllowNegative = False
        ' The default factor is the last one stored, or 3.2808 when none is stored yet.
        pdo.DefaultValue = GenRegistry.RegGetValue("C3DTools", "PntEdtScl", "SclFac", 3.2808)
        Dim pdr As PromptDoubleResult = ActEdt.GetDouble(pdo)
        If pdr.Status <> PromptStatus.OK Then Exit Sub
        Dim pko As New PromptKeywordOptions(vbCrLf & "DS> Scale Elevations")
        pko.Keywords.Add("Yes") : pko.Keywords.Add("No")
        pko.Keywords.Default = GenRegistry.RegGetValue("C3DTools", "PntEdtScl", "SclElv", "No")
        Dim pkr As PromptResult = ActEdt.GetKeywords(pko)
        If pkr.Status <> PromptStatus.OK Then Exit Sub

        Dim bPnt As Point3d = ppr.Value
        Dim factor As Double = pdr.Value
        Dim scaleElev As String = pkr.StringResult
        ' Both answers are stored only once every prompt has succeeded.
        GenRegistry.RegPutValue("C3DTools", "PntEdtScl", "SclElv", scaleElev)
        GenRegistry.RegPutValue("C3DTools", "PntEdtScl", "SclFac", factor)

        Using myT As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each surPnt In surPnts
                ' Each coordinate is scaled about the base point; with base easting 100, point
                ' easting 110 and factor 2, the result is 100 + 10 × 2 = 120.
                surPnt.Northing = bPnt.Y + (surPnt.Northing - bPnt.Y) * factor
                surPnt.Easting = bPnt.X + (surPnt.Easting - bPnt.X) * factor
                ' Elevations are scaled about the base point's Z only with Yes; otherwise they are
                ' kept as they are.
                If scaleElev.ToUpper = "YES" Then
                    surPnt.Elevation = bPnt.Z + (surPnt.Elevation - bPnt.Z) * factor
                End If
            Next
            ' The new coordinates are set on the survey point objects, and Points.Update is called
            ' to write them back before the commit.
            Points.Update(surPnts)
            myT.Commit()
        End Using
    End Sub

#End Region

End Module
