' Reads and edits Civil 3D sample lines, sample line groups (called series here) and section views
' through ObjectIds. Every routine opens objects with ObjectId.GetObject, so calls must run inside
' a caller's open top transaction. Write operations need a writable database. Sample lines are
' found through an alignment's groups by case-insensitive group name and keyed by station. Section
' views are collected by a typed selection into SectViewData records, which ViewSetParameters can
' write back. A section view reaches its sample line through SampleLineId.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk.AutoCAD.EditorInput
Imports Civil = Autodesk.Civil.DatabaseServices
Imports Acad = Autodesk.AutoCAD.DatabaseServices
Imports Geom = Autodesk.AutoCAD.Geometry


Module ComSections
    ''' <summary>
    ''' Position record for one sample line: owning alignment, group name, station, left and right
    ''' offsets, and the start, centre and end points.
    ''' </summary>
    Public Structure SampleInfo
        Public AliOid As Acad.ObjectId
        Public NamStr As String
        Public DesStr As String
        Public SerNam As String
        Public StaVal As Double
        Public BegOfs As Double
        Public EndOfs As Double
        Public BegPnt As Geom.Point3d
        Public CenPnt As Geom.Point3d
        Public EndPnt As Geom.Point3d
    End Structure
    Public Function GetSampleName(SmpOid As Acad.ObjectId) As String
        Dim SmpObj As Civil.SampleLine = SmpOid.GetObject(Acad.OpenMode.ForRead)
        Return SmpObj.Name
    End Function
    ''' <summary>
    ''' Collects the sample lines of every group whose name matches SerNam ignoring case, keyed by
    ''' station. The SortedDictionary puts them in ascending order. Two lines at the same station,
    ''' even in different matching groups, make Add throw. With SrtRev set, entries are inserted
    ''' highest station first: stations 0, 20, 40 are added as 40, 20, 0. No matching group gives an
    ''' empty dictionary.
    ''' </summary>
    Public Function GetSampleIds(AliOid As Acad.ObjectId, SerNam As String, Optional SrtRev As Boolean = False) As Dictionary(Of Double, Acad.ObjectId)
        Dim SrtLst As New SortedDictionary(Of Double, Acad.ObjectId)
        Dim AliObj As Civil.Alignment = AliOid.GetObject(Acad.OpenMode.ForRead)
        For Each SmpGrpOid As Acad.ObjectId In AliObj.GetSampleLineGroupIds
            Dim SmpGrpObj As Civil.SampleLineGroup = SmpGrpOid.GetObject(Acad.OpenMode.ForRead)
            If SmpGrpObj.Name.ToUpper = SerNam.ToUpper Then
                For Each SmpOid As Acad.ObjectId In SmpGrpObj.GetSampleLineIds
                    Dim SmpObj As Civil.SampleLine = SmpOid.GetObject(Acad.OpenMode.ForRead)
                    SrtLst.Add(SmpObj.Station, SmpOid)
                Next
            End If
        Next
        Dim NewLst As New Dictionary(Of Double, Acad.ObjectId)()
        If Not SrtRev Then
            For Each PrgKey In SrtLst
                NewLst.Add(PrgKey.Key, PrgKey.Value)
            Next
        Else
            ' Keys and ids are copied into parallel lists and both are reversed, so index i still
            ' pairs each station with its own sample line.
            Dim StaLst As New List(Of Double)
            Dim OidLst As New List(Of Acad.ObjectId)
            For Each PrgKey In SrtLst
                StaLst.Add(PrgKey.Key)
                OidLst.Add(PrgKey.Value)
            Next
            StaLst.Reverse()
            OidLst.Reverse()
            For i As Integer = 0 To StaLst.Count - 1
                NewLst.Add(StaLst(i), OidLst(i))
            Next
        End If
        Return NewLst
    End Function
    ''' <summary>
    ''' Returns the vertex locations in the collection's order. With FltPts set, each location is
    ''' first converted to 2D and then back to 3D by the support helpers.
    ''' </summary>
    Public Function GetSamplePoints(SmpOid As Acad.ObjectId, Optional FltPts As Boolean = False) As List(Of Geom.Point3d)
        Dim RetPts As New List(Of Geom.Point3d)
        Dim SmpObj As Civil.SampleLine = SmpOid.GetObject(Acad.OpenMode.ForRead)
        Dim LnkCol As Civil.SampleLineVertexCollection = SmpObj.Vertices
        For Each Lnk As Civil.SampleLineVertex In LnkCol
            If Not FltPts Then
                RetPts.Add(Lnk.Location)
            Else
                RetPts.Add(SupExtPoint2d.To3D(SupExtPoint3d.To2D(Lnk.Location)))
            End If
        Next
        Return RetPts
    End Function
    Public Sub SetSampleInfo(PrcEnt As Acad.Entity, SmpInf As SampleInfo)

    End Sub
    Public Sub SetSampleName(SmpOid As Acad.ObjectId, NewNam As String)
        Dim SmpObj As Civil.SampleLine = SmpOid.GetObject(Acad.OpenMode.ForWrite)
        SmpObj.Name = NewNam
    End Sub
    ''' <summary>
    ''' Replaces a sample line's geometry by creating a new line in the same group from the points'
    ''' X and Y, so Z is ignored. SwapIdWith then gives the new line the original ObjectId, so
    ''' existing references to SmpOid reach the new geometry. The old object is erased under the
    ''' swapped id.
    ''' </summary>
    Public Sub SetSamplePoints(SmpOid As Acad.ObjectId, PntLst As List(Of Geom.Point3d))
        Dim SmpObj As Civil.SampleLine = SmpOid.GetObject(Acad.OpenMode.ForWrite)
        Dim Pts2dLst As New Geom.Point2dCollection
        For Each CurPnt3d As Geom.Point3d In PntLst
            Pts2dLst.Add(New Geom.Point2d(CurPnt3d.X, CurPnt3d.Y))
        Next
        ' The timestamp name keeps the new line's name distinct from the original while both lines
        ' exist in the group.
        Dim SmpNam As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
        Dim NewOid As Acad.ObjectId = Civil.SampleLine.Create(SmpNam, SmpObj.GroupId, Pts2dLst)
        Dim NewCom As Civil.SampleLine = NewOid.GetObject(Acad.OpenMode.ForWrite)
        NewCom.SwapIdWith(SmpOid, True, True)
        ' The original name is read from the old object before it is erased, then given to the new
        ' line once the old one is gone.
        Dim SmpNam2 As String = SmpObj.Name
        SmpObj.Erase()
        NewCom.Name = SmpNam2
    End Sub
    ''' <summary>
    ''' Group names are sorted with the default string comparer. This sorted order is what
    ''' ChooseSeriesName numbers for the user.
    ''' </summary>
    Public Function GetSeriesNames(AliOid As Acad.ObjectId) As List(Of String)
        Dim SerLst As New List(Of String)
        Dim AliObj As Civil.Alignment = AliOid.GetObject(Acad.OpenMode.ForRead)
        For Each SmpGrpOid As Acad.ObjectId In AliObj.GetSampleLineGroupIds
            Dim SmpGrpObj As Civil.SampleLineGroup = SmpGrpOid.GetObject(Acad.OpenMode.ForRead)
            SerLst.Add(SmpGrpObj.Name)
        Next
        SerLst.Sort()
        Return SerLst
    End Function
    Public Function GetSeriesStations(CenNam As String, SerNam As String) As List(Of Double)
        Dim StaLst As New List(Of Double)
        StaLst.Sort()
        Return StaLst
    End Function
    ''' <summary>
    ''' Sets one flag for both the elevation range and the offset range, so the two are always
    ''' switched together.
    ''' </summary>
    Public Sub ViewSetAutoStatus(VueOid As Acad.ObjectId, NewSta As Boolean)
        Dim VueObj As Civil.SectionView = VueOid.GetObject(Acad.OpenMode.ForWrite)
        VueObj.IsElevationRangeAutomatic = NewSta
        VueObj.IsOffsetRangeAutomatic = NewSta
    End Sub
    Public Structure SectViewData
        Public NamStr As String
        Public DesStr As String
        Public OidVal As Acad.ObjectId
        Public ElvMin As Double
        Public ElvMax As Double
        Public GeoMin As Geom.Point3d
        Public GeoMax As Geom.Point3d
        Public OfsLft As Double
        Public OfsRgt As Double
        Public ValRes As Boolean
    End Structure
    ''' <summary>
    ''' Copies name, description, elevation range, offsets and geometric extents from the view.
    ''' ValRes is set true whenever the read completes, and ViewGetSelection relies on it.
    ''' </summary>
    Public Function ViewGetParameters(VueOid As Acad.ObjectId) As SectViewData
        Dim RetRec As New SectViewData
        Dim VueObj As Civil.SectionView = VueOid.GetObject(Acad.OpenMode.ForRead)
        RetRec.NamStr = VueObj.Name
        RetRec.DesStr = VueObj.Description
        RetRec.OidVal = VueObj.ObjectId
        RetRec.ElvMin = VueObj.ElevationMin
        RetRec.ElvMax = VueObj.ElevationMax
        RetRec.GeoMin = VueObj.GeometricExtents.MinPoint
        RetRec.GeoMax = VueObj.GeometricExtents.MaxPoint
        RetRec.OfsLft = VueObj.OffsetLeft
        RetRec.OfsRgt = VueObj.OffsetRight
        RetRec.ValRes = True
        Return RetRec
    End Function
    ''' <summary>
    ''' Returns one 2D point list for each section on the view's parent sample line, in
    ''' GetSectionIds order. Each point keeps the X and Y of its section point location.
    ''' </summary>
    Public Function ViewGetPoints(VueOid As Acad.ObjectId) As List(Of List(Of Geom.Point2d))
        Dim RetLst As New List(Of List(Of Geom.Point2d))
        Dim VueObj As Civil.SectionView = VueOid.GetObject(Acad.OpenMode.ForWrite)
        Dim TmpPnt As List(Of Geom.Point2d)
        Dim SmpOid As Acad.ObjectId = SampleLineId(VueObj)
        Dim SmpObj As Civil.SampleLine = SmpOid.GetObject(Acad.OpenMode.ForRead)
        Dim SecIds As Acad.ObjectIdCollection = SmpObj.GetSectionIds()
        For Each SecOid As Acad.ObjectId In SecIds
            Dim SecObj As Civil.Section = SecOid.GetObject(Acad.OpenMode.ForRead)
            TmpPnt = New List(Of Geom.Point2d)
            For Each SecPPt As Civil.SectionPoint In SecObj.SectionPoints
                TmpPnt.Add(New Geom.Point2d(SecPPt.Location.X, SecPPt.Location.Y))
            Next
            RetLst.Add(TmpPnt)
        Next
        Return RetLst
    End Function
    ''' <summary>
    ''' The DXF start-code filter limits the selection to section view entities. GetAll selects
    ''' every one in the drawing without prompting the user. A cancelled or empty selection returns
    ''' an empty list.
    ''' </summary>
    Public Function ViewGetSelection(Optional GetAll As Boolean = False) As List(Of SectViewData)
        Dim RetLst As New List(Of SectViewData)
        Dim FltLst As New List(Of Acad.TypedValue)
        FltLst.Add(New Acad.TypedValue(CInt(Acad.DxfCode.Start), "AECC_GRAPH_SECTION_VIEW"))
        Dim FltSel As New SelectionFilter(FltLst.ToArray)
        Dim PtrSel As PromptSelectionResult = Nothing
        If GetAll Then
            PtrSel = SupExtEditor.ActEdt.SelectAll(FltSel)
        Else
            PtrSel = SupExtEditor.ActEdt.GetSelection(FltSel)
        End If
        If PtrSel.Status = PromptStatus.OK Then
            For Each VueOid As Acad.ObjectId In PtrSel.Value.GetObjectIds
                Dim VueRec As SectViewData = ViewGetParameters(VueOid)
                If VueRec.ValRes Then
                    RetLst.Add(VueRec)
                End If
            Next
        End If
        Return RetLst
    End Function
    ''' <summary>
    ''' Writes the record's name, description, elevation range and offsets back to the view whose id
    ''' is in OidVal. Extents and ValRes are not written.
    ''' </summary>
    Public Sub ViewSetParameters(DatRec As SectViewData)
        Dim VueObj As Civil.SectionView = DatRec.OidVal.GetObject(Acad.OpenMode.ForWrite)
        VueObj.Name = DatRec.NamStr
        VueObj.Description = DatRec.DesStr
        VueObj.ElevationMin = DatRec.ElvMin
        VueObj.ElevationMax = DatRec.ElvMax
        VueObj.OffsetLeft = DatRec.OfsLft
        VueObj.OffsetRight = DatRec.OfsRgt
    End Sub
    ''' <summary>
    ''' Same fields as SampleInfo plus a minimum and maximum elevation.
    ''' </summary>
    Public Structure SectionInfo
        Public AliOid As Acad.ObjectId
        Public NamStr As String
        Public DesStr As String
        Public SerNam As String
        Public StaVal As Double
        Public BegOfs As Double
        Public EndOfs As Double
        Public BegPnt As Geom.Point3d
        Public CenPnt As Geom.Point3d
        Public EndPnt As Geom.Point3d
        Public MinElv As Double
        Public MaxElv As Double
    End Structure
    ''' <summary>
    ''' With two or more groups, prints them numbered from 1 in sorted order and asks for a positive
    ''' integer, defaulting to 1. For example, with groups A, B and C, entering 2 returns B.
    ''' Entering 4 or cancelling returns an empty string. With exactly one group it is returned
    ''' without a prompt. With no groups the result is an empty string.
    ''' </summary>
    Public Function ChooseSeriesName(AliOid As Acad.ObjectId) As String
        Dim RetStr As String = ""
        Dim Indx As Integer = 0
        Dim SerLst As List(Of String) = GetSeriesNames(AliOid)
        If SerLst.Count > 1 Then
            For Each SerStr In SerLst
                SupExtEditor.EchoString(SupExtEditor.ActEdt, Format(Indx + 1, "") & ". " + SerStr, True)
                Indx = Indx + 1
            Next
            Dim PtrDes As New PromptIntegerOptions(vbCrLf & "DS> Process Group:")
            PtrDes.AllowZero = False
            PtrDes.AllowNegative = False
            PtrDes.DefaultValue = 1
            PtrDes.UseDefaultValue = True
            Dim USelD As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(PtrDes)
            ' The prompt already rules out zero and negative values, so only the upper bound is
            ' checked before the 1-based value is turned into an index.
            If USelD.Status = PromptStatus.OK AndAlso USelD.Value <= SerLst.Count Then
                RetStr = SerLst(USelD.Value - 1)
            End If
        ElseIf SerLst.Count = 1 Then
            RetStr = SerLst(0)
        End If
        Return RetStr
    End Function
    ''' <summary>
    ''' Treats the section view's parent entity as its sample line. ViewGetPoints opens the returned
    ''' id as a SampleLine.
    ''' </summary>
    Public Function SampleLineId(VueObj As Civil.SectionView) As Acad.ObjectId
        Return VueObj.ParentEntityId
    End Function
End Module
