' Reads and edits Civil 3D sample lines, their groups and section views through object ids, so
' every routine needs an open transaction for GetObject to use. GetSeriesNames and GetSampleIds
' walk an alignment's sample line groups and match a group by name without regard to case.
' GetSampleIds maps each line's station to its id. SetSamplePoints replaces a sample line with a
' rebuilt one that keeps the old id and name. ViewGetParameters copies a section view's settings
' into a SectViewData record for the routines that select and rewrite views.
Option Explicit On
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices
Imports TorneTix.DotNetSupp

Imports TorneTix.ModComVariables

Partial Module ComSections

#Region "Public Structures"
    ''' <summary>
    ''' Position record for one sample line: its alignment, group name, station, both offsets and
    ''' the start, centre and end points.
    ''' </summary>
    Public Structure SampleInfo
        Public AliOid As ObjectId
        Public NamStr As String
        Public DesStr As String
        Public SerNam As String
        Public StaVal As Double
        Public BegOfs As Double
        Public EndOfs As Double
        Public BegPnt As Point3d
        Public CenPnt As Point3d
        Public EndPnt As Point3d
    End Structure
    ''' <summary>
    ''' Same layout as SampleInfo, with a minimum and maximum elevation added for the section's
    ''' vertical range.
    ''' </summary>
    Public Structure SectionInfo
        Public AliOid As ObjectId
        Public NamStr As String
        Public DesStr As String
        Public SerNam As String
        Public StaVal As Double
        Public BegOfs As Double
        Public EndOfs As Double
        Public BegPnt As Point3d
        Public CenPnt As Point3d
        Public EndPnt As Point3d
        Public MinElv As Double
        Public MaxElv As Double
    End Structure
#End Region

    Public Sub SetSampleName(ByVal SmpOid As ObjectId, ByVal NewNam As String)
        Dim SmpLin As SampleLine = SmpOid.GetObject(OpenMode.ForWrite)
        SmpLin.Name = NewNam
    End Sub

    Public Sub SetSampleInfo(ByVal PrcEnt As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal SmpInf As SampleInfo)
    End Sub

    Public Sub SetSamplePoints(ByVal SmpOid As ObjectId, ByVal PntLst As List(Of Point3d))
        Dim SmpLin As SampleLine = SmpOid.GetObject(OpenMode.ForWrite)
        ' Only the X and Y of each point are kept, so any elevation in PntLst is dropped, and the
        ' list order becomes the vertex order of the new line.
        Dim AltPnt As New Point2dCollection
        For Each BasPnt As Point3d In PntLst
            AltPnt.Add(New Point2d(BasPnt.X, BasPnt.Y))
        Next
        'Create the new sample line using the modified points
        Dim NewOid As ObjectId = SampleLine.Create(DateTimeKey(Nothing), SmpLin.GroupId, AltPnt)
        Dim NewSmp As SampleLine = NewOid.GetObject(OpenMode.ForWrite)
        ' SwapIdWith exchanges the two ids, so the new line takes over SmpOid and anything that
        ' referred to the old line now reaches the new one. SmpLin, which now carries the
        ' generated id, is the object erased below.
        NewSmp.SwapIdWith(SmpOid, True, True)
        ' The name is read before Erase so it can be handed to the replacement, overwriting the
        ' DateTimeKey name it was given at creation.
        Dim OldNam As String = SmpLin.Name
        SmpLin.Erase()
        NewSmp.Name = OldNam
    End Sub

    Public Function ViewGetParameters(ByVal VueOid As ObjectId) As SectViewData
        Dim CurInf As New SectViewData
        Dim SecVue As SectionView = VueOid.GetObject(OpenMode.ForRead)
        CurInf.NamStr = SecVue.Name
        CurInf.DesStr = SecVue.Description
        CurInf.OidVal = SecVue.ObjectId
        CurInf.ElvMin = SecVue.ElevationMin
        CurInf.ElvMax = SecVue.ElevationMax
        CurInf.GeoMin = SecVue.GeometricExtents.MinPoint
        CurInf.GeoMax = SecVue.GeometricExtents.MaxPoint
        CurInf.OfsLft = SecVue.OffsetLeft
        CurInf.OfsRgt = SecVue.OffsetRight
        ' ValRes is set only after every property has been read, so a failing read throws instead
        ' of returning a record marked False.
        CurInf.ValRes = True
        Return CurInf
    End Function

    Public Function GetSeriesNames(ByVal AliOid As ObjectId) As List(Of String)
        Dim SerNam As New List(Of String)
        Dim AliVar As Alignment = AliOid.GetObject(OpenMode.ForRead)
        For Each GrpOid As ObjectId In AliVar.GetSampleLineGroupIds
            Dim SerVar As SampleLineGroup = GrpOid.GetObject(OpenMode.ForRead)
            SerNam.Add(SerVar.Name)
        Next
        ' Sorting puts the names in default string order, so the numbering shown by
        ' ChooseSeriesName does not depend on group creation order.
        SerNam.Sort()
        Return SerNam
    End Function

    Public Function GetSeriesStations(ByVal CenNam As String, ByVal SerNam As String) As List(Of Double)
        Dim CurVal As New List(Of Double)
        CurVal.Sort()
        Return CurVal
    End Function

    Public Function GetSampleName(ByVal SmpOid As ObjectId) As String
        Dim SmpLin As SampleLine = SmpOid.GetObject(OpenMode.ForRead)
        Return SmpLin.Name
    End Function

    ''' <summary>
    ''' Collects every sample line of each group whose name matches SerNam, ignoring case. If no
    ''' group matches, the result is empty.
    ''' </summary>
    Public Function GetSampleIds(ByVal AliOid As ObjectId, ByVal SerNam As String, Optional ByVal SrtRev As Boolean = False) As Dictionary(Of Double, ObjectId)
        ' SortedDictionary keeps stations ascending. Add throws if two lines share a station,
        ' including lines from two groups with the same name.
        Dim MapLst As New SortedDictionary(Of Double, ObjectId)
        Dim AliVar As Alignment = AliOid.GetObject(OpenMode.ForRead)
        For Each GrpOid As ObjectId In AliVar.GetSampleLineGroupIds
            Dim SerVar As SampleLineGroup = GrpOid.GetObject(OpenMode.ForRead)
            If SerVar.Name.ToUpper = SerNam.ToUpper Then
                For Each SmpOid As ObjectId In SerVar.GetSampleLineIds
                    Dim SmpVar As SampleLine = SmpOid.GetObject(OpenMode.ForRead)
                    MapLst.Add(SmpVar.Station, SmpOid)
                Next
            End If
        Next
        Dim RdpLst As New Dictionary(Of Double, ObjectId)
        If Not SrtRev Then
            For Each CurPar As KeyValuePair(Of Double, ObjectId) In MapLst
                RdpLst.Add(CurPar.Key, CurPar.Value)
            Next
        Else
            ' For the reverse order, keys and ids go into parallel lists that are reversed
            ' together, so each pair stays matched. Stations 0, 20, 40 are added as 40, 20, 0.
            Dim StaLst As New List(Of Double)
            Dim OidLst As New List(Of ObjectId)
            For Each CurPar As KeyValuePair(Of Double, ObjectId) In MapLst
                StaLst.Add(CurPar.Key)
                OidLst.Add(CurPar.Value)
            Next
            StaLst.Reverse()
            OidLst.Reverse()
            For PmCou As Integer = 0 To StaLst.Count - 1 Step 1
                RdpLst.Add(StaLst.Item(PmCou), OidLst.Item(PmCou))
            Next
        End If
        Return RdpLst
    End Function

    Public Function GetSamplePoints(ByVal SmpOid As ObjectId, Optional ByVal FltPts As Boolean = False) As List(Of Point3d)
        Dim AllPts As New List(Of Point3d)
        Dim SmpLin As SampleLine = SmpOid.GetObject(OpenMode.ForRead)
        Dim VerCol As SampleLineVertexCollection = SmpLin.Vertices
        ' One point is produced per vertex, in the order of the vertex collection.
        For Each CurVer As SampleLineVertex In VerCol
            If Not FltPts Then
                AllPts.Add(CurVer.Location)
            Else
                AllPts.Add(To2D(CurVer.Location).To3D)
            End If
        Next
        Return AllPts
    End Function

End Module
