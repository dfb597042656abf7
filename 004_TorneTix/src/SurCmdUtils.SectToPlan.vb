' Adds four related drawing commands behind one keyword prompt and saves the chosen keyword and
' its settings in the registry under "SurCnvSec". Breaks places numbered text labels at
' endpoint-snapped picks. Tag places two-line MText holding a station and an elevation, with each
' new station default stepped by the saved interval. Interval changes that step. Process takes an
' alignment and a selection of section polylines, Breaks text and Tag MText, and redraws each
' section polyline in plan as a 3D polyline located from its nearest tag. It also joins vertices
' that carry the same label into one 3D polyline per label, so Tag and Breaks annotation must
' exist before Process runs.
Imports System.Math
Imports DotNetSupp
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module SurCmdUtils

    ''' <summary>
    ''' Only one branch runs per call, and any prompt that does not return OK ends that branch.
    ''' Entities already committed in earlier rounds of a loop stay in the drawing.
    ''' </summary>
    Public Sub SectToPlan()

        ' Read once from the registry, this value serves as the Interval prompt's default and as
        ' the Tag branch's station step. The Interval branch changes it, but no other branch runs
        ' in the same call, so Tag always uses the saved value.
        Dim WX_Interval As Double  '...Section to Plan (Interval)

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '...Current Default Value Settings
        '
        WX_Interval = CDbl(GenRegistry.RegGetValue("C3DTools", "SurCnvSec", "IntOpt", 100.0))
        ' The echo shows two decimals, so an interval of 100 appears as 100.00.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Interval (" & WX_Interval.ToString("0.00") & ")", True)
        '
        '...Assign Options
        Dim WS_Options As New PromptKeywordOptions(vbCrLf & "DS> Option ")
        ' After upper-casing, the four keywords match the four Case labels below.
        WS_Options.Keywords.Add("Breaks")
        WS_Options.Keywords.Add("Interval")
        WS_Options.Keywords.Add("Process")
        WS_Options.Keywords.Add("Tag")
        '
        '...Get Previous Value
        WS_Options.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "SurCnvSec", "KeyOpt", "Tag"))
        ' The default keyword is the last saved choice, so pressing Enter repeats the previous
        ' option. A cancelled prompt skips all branches and saves nothing.
        Dim WS_Result As PromptResult = SupExtEditor.ActEdt.GetKeywords(WS_Options)
        If WS_Result.Status = PromptStatus.OK Then
            '
            '...Save Selection
            GenRegistry.RegPutValue("C3DTools", "SurCnvSec", "KeyOpt", WS_Result.StringResult)
            '
            '...Branch
            Select Case WS_Result.StringResult.ToUpper
                '
                '...Breaks
            Case "BREAKS"
                '
                '...Before Breaks Start Get Previous Value
                Dim WS_IdString As New PromptStringOptions(vbCrLf & "DS> Break ID String:")
                ' Every '#' in the template is replaced by a running number, so the default "EP#"
                ' produces EP1, EP2, EP3 and so on.
                WS_IdString.DefaultValue = CStr(GenRegistry.RegGetValue("C3DTools", "SurCnvSec", "IdsOpt", "EP#"))
                WS_IdString.UseDefaultValue = True
                Dim WS_Result1 As PromptResult = SupExtEditor.ActEdt.GetString(WS_IdString)
                ' A cancel here leaves the branch before OSMODE is read or changed, so there is
                ' nothing to restore.
                If WS_Result1.Status = PromptStatus.OK Then
                    '
                    '...Save Selection
                    GenRegistry.RegPutValue("C3DTools", "SurCnvSec", "IdsOpt", WS_Result1.StringResult)
                    '
                    '...Get & Set Osnap Mode
                    Dim WI_OsnapSet As Integer = CInt(Application.GetSystemVariable("OSMODE"))
                    '
                    '...Echo
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Osnap set to EndPoint ...", True)
                    '
                    '...Set Osnap
                    Application.SetSystemVariable("OSMODE", 1)
                    '
                    '...Crude ID String Renumber
                    Dim WI_Renumber As Integer = 1
                    '
                    '...Select Break Points
                    Do
                        '
                        '...Selection
                        Dim WS_LocOpts As New PromptPointOptions(vbCrLf & "DS> Break Point:")
                        ' AllowNone lets Enter end the loop. Enter, like Escape, gives a status
                        ' other than OK, so the loop exits and the original OSMODE is put back.
                        WS_LocOpts.AllowNone = True
                        Dim WS_Locate As PromptPointResult = SupExtEditor.ActEdt.GetPoint(WS_LocOpts)
                        If WS_Locate.Status = PromptStatus.OK Then
                            ' Each round starts again from the saved template, so the substitution
                            ' always uses that round's number and never a previous result.
                            Dim IdString As String = WS_Result1.StringResult
                            '
                            '...String Substitution
                            IdString = IdString.Replace("#", WI_Renumber.ToString)

                            ' Each label is committed in its own transaction, so labels placed
                            ' before the loop ends are kept.
                            Using LtrTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                Dim LtrSpace As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                '
                                Dim WS_Text As New DBText
                                WS_Text.SetDatabaseDefaults()
                                WS_Text.TextString = IdString
                                ' The height is a quarter of the drawing's TEXTSIZE; a TEXTSIZE of
                                ' 2.0 gives labels 0.5 high.
                                WS_Text.Height = SupExtDatabase.ActDbs.Textsize * 0.25
                                WS_Text.HorizontalMode = TextHorizontalMode.TextCenter
                                WS_Text.VerticalMode = TextVerticalMode.TextBottom
                                ' With centre/bottom justification, the alignment point fixes
                                ' where the text sits. Process looks labels up by this point in 2D
                                ' against polyline vertices, so the endpoint snap is what makes
                                ' the two match exactly.
                                WS_Text.AlignmentPoint = WS_Locate.Value
                                LtrSpace.AppendEntity(WS_Text)
                                LtrTrans.AddNewlyCreatedDBObject(WS_Text, True)
                                LtrTrans.Commit()
                            End Using
                            '
                        Else
                            '
                            Exit Do
                            '
                        End If
                        '
                        '...Increment Number
                        WI_Renumber += 1
                        '
                    Loop
                    '
                    '...Reset Osnap
                    Application.SetSystemVariable("OSMODE", WI_OsnapSet)
                    '
                End If
                '
            Case "INTERVAL"
                '
                Dim WS_Interval As New PromptDoubleOptions(vbCrLf & "DS> Interval Value:")
                ' The prompt defaults to the current interval, so pressing Enter keeps it.
                WS_Interval.DefaultValue = WX_Interval
                Dim WS_Result1 As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(WS_Interval)
                If WS_Result1.Status = PromptStatus.OK Then
                    WX_Interval = WS_Result1.Value
                    ' Only a confirmed value is saved; a cancel leaves the stored interval
                    ' unchanged.
                    GenRegistry.RegPutValue("C3DTools", "SurCnvSec", "IntOpt", WX_Interval)
                Else
                    '
                    Exit Select
                    '
                End If
                '
            Case "PROCESS" '...All Alignments Only Please
                '
                Dim WA_Al As Alignments.AlignInfo = Alignments.SelectAlignment()
                ' An invalid horizontal alignment id means no alignment was chosen, so the branch
                ' ends before anything is selected.
                If WA_Al.HorOid.IsValid = False Then Exit Select
                '
                '...Advise
                SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Section Polylines, Break & Tag Annotation  ...")
                '
                Dim WL_TypeVal As New List(Of TypedValue)
                ' Group code 0 filters by entity type. After this filter, any selected object that
                ' is not TEXT or MTEXT is treated as a section polyline.
                WL_TypeVal.Add(New TypedValue(0, "LWPOLYLINE,MTEXT,TEXT")) '...For now
                Dim WS_Filt As New SelectionFilter(WL_TypeVal.ToArray)
                Dim WS_Result1 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(WS_Filt)
                If WS_Result1.Status <> PromptStatus.OK Then Exit Select
                '
                Dim WS_VertExag As New PromptDoubleOptions(vbCrLf & "DS> Exaggeration:")
                WS_VertExag.DefaultValue = 1.0#
                Dim WS_Result2 As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(WS_VertExag)
                If WS_Result2.Status <> PromptStatus.OK Then
                    Exit Select
                End If
                '
                Using LtrTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim LtrSpace As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    '
                    Dim WL_Polys As New List(Of ObjectId)
                    ' Holds the layer of the first text found for each label, used later for that
                    ' label's connecting polyline.
                    Dim WD_TextLayr As New Dictionary(Of String, ObjectId)
                    ' Maps each label's 2D alignment point to its string. Dictionary.Add throws if
                    ' two texts share one point, and that ends the transaction without a commit.
                    Dim WD_TagLocat As New Dictionary(Of Point2d, String)
                    ' Maps each tag MText's location to the station (X) and elevation (Y) read
                    ' from its contents.
                    Dim WD_TagSecPt As New Dictionary(Of Point3d, Point2d)
                    ' For each label, keeps the plan points keyed by station. Because the
                    ' dictionary is sorted, the label's connecting polyline runs in ascending
                    ' station order.
                    Dim WD_SecTagPt As New Dictionary(Of String, SortedDictionary(Of Double, Point3d))
                    '
                    '...Sort Out Annotation
                    For Each WO_Id As ObjectId In WS_Result1.Value.GetObjectIds
                        '
                        Dim WO_Ent As Entity = CType(WO_Id.GetObject(OpenMode.ForRead), Entity)
                        '
                        If TypeOf WO_Ent Is DBText Then
                            Dim WO_Text As DBText = CType(WO_Ent, DBText)
                            WD_TagLocat.Add(SupExtPoint3d.To2D(WO_Text.AlignmentPoint), WO_Text.TextString)
                            ' Only the first text of each label creates the layer and point
                            ' entries; later texts with the same string reuse them.
                            If WD_SecTagPt.ContainsKey(WO_Text.TextString) = False Then
                                WD_TextLayr.Add(WO_Text.TextString, WO_Text.LayerId)
                                WD_SecTagPt.Add(WO_Text.TextString, New SortedDictionary(Of Double, Point3d))
                            End If
                        ElseIf TypeOf WO_Ent Is MText Then
                            Dim WO_Text As MText = CType(WO_Ent, MText)
                            Dim WL_Values As New List(Of String)(WO_Text.Text.Split(New Char() {ChrW(13)}))
                            Dim WX_StaVal As Double = GenStrings.ToDouble(WL_Values.Item(0))
                            Dim WX_ElvVal As Double = GenStrings.ToDouble(WL_Values.Item(1))
                            Dim WP_TagPont As New Point3d(WO_Text.Location.X, WO_Text.Location.Y, WX_ElvVal)
                            ' With the MiddleCenter attachment that Tag sets, the MText location
                            ' is the point picked in Tag. That point serves as the section's
                            ' reference origin.
                            WD_TagSecPt.Add(WO_Text.Location, New Point2d(WX_StaVal, WX_ElvVal))
                        Else
                            WL_Polys.Add(WO_Id)
                        End If
                        '
                    Next
                    '
                    '...Set Tag Locations by Station
                    If WD_TagSecPt.Count > 0 Then
                        '...Loop Section Plylns
                        For Each WO_Ob As ObjectId In WL_Polys
                            '
                            Dim WO_Pl As Polyline = CType(WO_Ob.GetObject(OpenMode.ForRead), Polyline)
                            ' A section is matched to its tag from the centre of its bounding box.
                            Dim WP_Cl As Point3d = SupExtExtents3d.Center(WO_Pl.GeometricExtents)
                            '
                            '...Locate Station
                            Dim WP_Sta As New List(Of Point2d)
                            Dim WX_Sta As Double = 0.0#
                            Dim WX_Elv As Double = 0.0#
                            Dim WP_Ins As New Point3d
                            ' Starting at MaxValue ensures the first tag tested is always accepted
                            ' as the closest so far.
                            Dim WX_Dst As Double = Double.MaxValue
                            '
                            For Each WP_Kvp As KeyValuePair(Of Point3d, Point2d) In WD_TagSecPt
                                '
                                '...Distance From Section Center To Tag
                                Dim WX_Test As Double = SupExtMath.Distance(WP_Cl, WP_Kvp.Key, False)
                                '
                                '...Find Closest
                                If WX_Test < WX_Dst Then
                                    ' The nearest tag's station and elevation become this
                                    ' section's reference, and its location becomes the origin
                                    ' that vertex offsets and heights are measured from. Each
                                    ' section therefore needs its own tag placed nearer to it than
                                    ' any other section's tag.
                                    WX_Sta = WP_Kvp.Value.X
                                    WX_Elv = WP_Kvp.Value.Y
                                    WP_Ins = WP_Kvp.Key
                                    WX_Dst = WX_Test
                                End If
                                '
                            Next
                            '
                            '...Have Insertion Location
                            '...Now Locate & Add Vertices Locations
                            Dim WL_Locates As New List(Of Point3d)
                            '
                            For WI_Cn As Integer = 0 To WO_Pl.NumberOfVertices - 1
                                '
                                Dim WP_Vtps As Point2d = WO_Pl.GetPoint2dAt(WI_Cn)
                                ' Offset is the unscaled horizontal distance from the tag, and the
                                ' height above the tag is divided by the exaggeration. For
                                ' example, a vertex 12 right and 3 above a tag of elevation 100
                                ' gives offset 12 and elevation 103 at exaggeration 1, or 101.5 at
                                ' exaggeration 2.
                                Dim WX_Offs As Double = WP_Vtps.X - WP_Ins.X
                                Dim WX_Elev As Double = (WP_Vtps.Y - WP_Ins.Y) / WS_Result2.Value
                                Dim WX_Topo As Double = WX_Elv + WX_Elev
                                '
                                Dim WZ_Stao As Double
                                Dim WZ_Elev As Double
                                '
                                If Alignments.PointLocation(WA_Al.HorOid, WX_Sta, WX_Offs, WZ_Elev, WZ_Stao) = True Then
                                    WL_Locates.Add(New Point3d(WZ_Stao, WZ_Elev, WX_Topo))
                                    '
                                    If WD_TagLocat.ContainsKey(WP_Vtps) Then
                                        Dim WS_Tag As String = WD_TagLocat.Item(WP_Vtps)
                                        Dim WD_Tags As SortedDictionary(Of Double, Point3d) = WD_SecTagPt.Item(WS_Tag)
                                        ' Points are keyed by section station, so each label keeps
                                        ' only the first point found at a given station. A later
                                        ' section with the same tag station adds nothing for that
                                        ' label.
                                        If WD_Tags.ContainsKey(WX_Sta) = False Then
                                            WD_Tags.Add(WX_Sta, New Point3d(WZ_Stao, WZ_Elev, WX_Topo))
                                        End If
                                        WD_SecTagPt.Item(WS_Tag) = WD_Tags
                                    End If
                                    '
                                End If
                                '
                            Next
                            '
                            Using WO_Pl3 As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(WL_Locates), False)
                                WO_Pl3.SetDatabaseDefaults()
                                ' The new 3D polyline copies display properties such as layer and
                                ' colour from the section polyline it came from.
                                WO_Pl3.SetPropertiesFrom(WO_Pl)
                                LtrSpace.AppendEntity(WO_Pl3)
                                LtrTrans.AddNewlyCreatedDBObject(WO_Pl3, True)
                            End Using
                            '
                        Next
                        '
                        For Each WP_Kvp As KeyValuePair(Of String, SortedDictionary(Of Double, Point3d)) In WD_SecTagPt
                            '
                            Dim WL_Tagpts As New List(Of Point3d)
                            '
                            For Each WP_Pnt As KeyValuePair(Of Double, Point3d) In WP_Kvp.Value
                                WL_Tagpts.Add(WP_Pnt.Value)
                            Next
                            '
                            Using WO_Pl3 As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(WL_Tagpts), False)
                                WO_Pl3.SetDatabaseDefaults()
                                ' The connecting polyline goes on the layer of the label's first
                                ' text.
                                WO_Pl3.LayerId = WD_TextLayr.Item(WP_Kvp.Key)
                                LtrSpace.AppendEntity(WO_Pl3)
                                LtrTrans.AddNewlyCreatedDBObject(WO_Pl3, True)
                            End Using
                        Next
                    Else
                        '
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: No Tag Mtext Objects Selected !!!", True)
                        '
                    End If
                    '
                    LtrTrans.Commit()
                End Using
                '
            Case "TAG"
                '
                Dim WS_Elev As Double
                ' The station starts at 0, so the first station default is 0.
                Dim WS_Station As Double
                '
                '...Locate 2D Point
                Do
                    Dim WS_Locate As New PromptPointOptions(vbCrLf & "DS> Mark Point:")
                    Dim WS_Result1 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(WS_Locate)
                    If WS_Result1.Status <> PromptStatus.OK Then
                        Exit Do
                    End If
                    '
                    '...Station
                    Dim WS_Stao As New PromptDoubleOptions(vbCrLf & "DS> Station Value:")
                    ' After the first tag, the default is the previous station plus the interval.
                    ' With an interval of 100, entering 1000 makes the next default 1100.
                    WS_Stao.DefaultValue = WS_Station
                    WS_Stao.UseDefaultValue = True
                    Dim WS_Result2 As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(WS_Stao)
                    If WS_Result2.Status <> PromptStatus.OK Then
                        Exit Do
                    End If
                    '
                    '...Elevation
                    Dim WS_Elev1 As New PromptDoubleOptions(vbCrLf & "DS> Elevation Value:")
                    ' The elevation default repeats the last elevation entered.
                    WS_Elev1.DefaultValue = WS_Elev
                    WS_Elev1.UseDefaultValue = True
                    Dim WS_Result4 As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(WS_Elev1)
                    If WS_Result4.Status <> PromptStatus.OK Then
                        Exit Do
                    End If
                    '
                    Using LtrTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Dim LtrSpace As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                        '
                        Dim WS_MText As New MText
                        WS_MText.SetDatabaseDefaults()
                        ' "\P" is the MText paragraph break, which puts the station on the first
                        ' line and the elevation on the second, the order Process reads them in.
                        WS_MText.Contents = WS_Result2.Value.ToString & "\P" & WS_Result4.Value.ToString
                        ' The MiddleCenter attachment makes Location the picked point, which
                        ' Process uses as the tag's reference location.
                        WS_MText.Attachment = AttachmentPoint.MiddleCenter
                        WS_MText.Location = WS_Result1.Value
                        ' A width of 0 turns off wrapping, so the two values stay on their own
                        ' lines.
                        WS_MText.Width = 0.0#
                        LtrSpace.AppendEntity(WS_MText)
                        LtrTrans.AddNewlyCreatedDBObject(WS_MText, True)
                        ' Each tag is committed on its own, so tags placed before a cancel are
                        ' kept.
                        LtrTrans.Commit()
                    End Using
                    '
                    '...Prepare Next Round
                    WS_Elev = WS_Result4.Value
                    ' Steps by WX_Interval, the saved interval read at the top.
                    WS_Station = WS_Result2.Value + WX_Interval
                Loop
                '
            End Select
        End If
    End Sub


End Module
