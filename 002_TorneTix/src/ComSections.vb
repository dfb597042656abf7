' Selects Civil 3D section views and moves their settings into and out of SectViewData records.
' ViewGetSelection filters a selection by the DXF type name of section views, either prompting the
' user or taking the whole drawing. It then reads each view through ViewGetParameters, and
' ViewSetParameters writes a record back to the view named by its OidVal. Other routines switch a
' view's automatic ranges, collect the points of the sections on a view's sample line, and let the
' user pick a sample line group by number.
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports TorneTix.DotNetSupp
Partial Module ComSections

#Region "Public Structures"
    ''' <summary>
    ''' Snapshot of a section view's editable settings plus its id and drawn extents. ValRes marks a
    ''' record that was filled from a view.
    ''' </summary>
    Public Structure SectViewData
        Public NamStr As String
        Public DesStr As String
        Public OidVal As ObjectId
        Public ElvMin As Double
        Public ElvMax As Double
        Public GeoMin As Point3d
        Public GeoMax As Point3d
        Public OfsLft As Double
        Public OfsRgt As Double
        Public ValRes As Boolean
    End Structure
#End Region

    Public Function ViewGetSelection(Optional GetAll As Boolean = False) As List(Of SectViewData)
        Dim ValLst As New List(Of SectViewData)
        Dim SchLst As New List(Of TypedValue)
        ' DxfCode.Start matches the entity type name, so only section views pass the filter.
        SchLst.Add(New TypedValue(DxfCode.Start, "AECC_GRAPH_SECTION_VIEW"))
        Dim SchFil As New SelectionFilter(SchLst.ToArray)
        Dim SelRes As PromptSelectionResult = Nothing
        ' SelectAll takes every matching object without prompting. GetSelection asks the user, and
        ' a cancel or empty pick gives a non-OK status, which leaves the list empty.
        If GetAll Then
            SelRes = ActEdt.SelectAll(SchFil)
        Else
            SelRes = ActEdt.GetSelection(SchFil)
        End If
        If SelRes.Status = PromptStatus.OK Then
            Dim SelCol() As ObjectId = SelRes.Value.GetObjectIds()
            For ObjCou As Integer = 0 To SelCol.Length - 1 Step 1
                Dim CurVie As SectViewData = ViewGetParameters(SelCol(ObjCou))
                If CurVie.ValRes Then ValLst.Add(CurVie)
            Next
        End If
        Return ValLst
    End Function

    ''' <summary>
    ''' Writes back the name, description and both ranges. GeoMin, GeoMax and ValRes are ignored
    ''' here.
    ''' </summary>
    Public Sub ViewSetParameters(ByVal DatRec As SectViewData)
        Dim SecVue As SectionView = DatRec.OidVal.GetObject(OpenMode.ForWrite)
        With SecVue
            .Name = DatRec.NamStr
            .Description = DatRec.DesStr
            .ElevationMin = DatRec.ElvMin
            .ElevationMax = DatRec.ElvMax
            .OffsetLeft = DatRec.OfsLft
            .OffsetRight = DatRec.OfsRgt
        End With
    End Sub

    ''' <summary>
    ''' One flag drives both the elevation range mode and the offset range mode, so this routine
    ''' cannot set them separately.
    ''' </summary>
    Public Sub ViewSetAutoStatus(ByVal VueOid As ObjectId, ByVal NewSta As Boolean)
        Dim SecVue As SectionView = VueOid.GetObject(OpenMode.ForWrite)
        SecVue.IsElevationRangeAutomatic = NewSta
        SecVue.IsOffsetRangeAutomatic = NewSta
    End Sub

    ''' <summary>
    ''' Returns one point list per section of the view's sample line, in GetSectionIds order,
    ''' keeping the X and Y of each section point.
    ''' </summary>
    Public Function ViewGetPoints(ByVal VueOid As ObjectId) As List(Of List(Of Point2d))
        Dim PtsLst As New List(Of List(Of Point2d))
        Dim SecVue As SectionView = VueOid.GetObject(OpenMode.ForWrite)
        Dim SmpOid As ObjectId = SecVue.SampleLineId
        Dim SmpLin As SampleLine = SmpOid.GetObject(OpenMode.ForRead)
        Dim SecIds As ObjectIdCollection = SmpLin.GetSectionIds
        For Each SecOid As ObjectId In SecIds
            Dim SecVar As Autodesk.Civil.DatabaseServices.Section = SecOid.GetObject(OpenMode.ForRead)
            Dim PntLst As New List(Of Point2d)
            For Each SecPnt As SectionPoint In SecVar.SectionPoints
                PntLst.Add(New Point2d(SecPnt.Location.X, SecPnt.Location.Y))
            Next
            PtsLst.Add(PntLst)
        Next
        Return PtsLst
    End Function

#Region "Private Functions"

    Public Function ChooseSeriesName(ByVal AliOid As ObjectId) As String
        Dim CsnNam As String = ""
        Dim CurIdx As Integer = 0
        Dim AllNam As List(Of String) = GetSeriesNames(AliOid)
        ' Names are numbered from 1 in the sorted order from GetSeriesNames. With three groups,
        ' entering 2 picks AllNam(1).
        If AllNam.Count > 1 Then
            For Each CurNam As String In AllNam
                EchoString(ActEdt, Format(CurIdx + 1, "") & ". " & CurNam, True)
                CurIdx += 1
            Next
            Dim GrpOpt As New PromptIntegerOptions("" & vbCrLf & "DS> Process Group:")
            GrpOpt.AllowZero = False
            GrpOpt.AllowNegative = False
            GrpOpt.DefaultValue = 1
            GrpOpt.UseDefaultValue = True
            Dim GrpRes As PromptIntegerResult = ActEdt.GetInteger(GrpOpt)
            ' A cancelled prompt or a number above the count leaves CsnNam empty, and the prompt
            ' itself refuses zero and negatives. A single group is returned without prompting, and
            ' with no groups the result is empty.
            If GrpRes.Status = PromptStatus.OK AndAlso GrpRes.Value <= AllNam.Count Then CsnNam = AllNam.Item(GrpRes.Value - 1)
        ElseIf AllNam.Count = 1 Then
            CsnNam = AllNam.Item(0)
        End If
        Return CsnNam
    End Function

#End Region
End Module
