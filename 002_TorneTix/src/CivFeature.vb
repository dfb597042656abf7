' Turns polylines, vertex lists and existing feature lines into Civil 3D feature lines, and
' provides helpers that read or change a feature line's points, site, surfaces and elevation. Both
' FeatureAdd overloads and FeatureUpdate produce a polyline and a matching list of elevations,
' then pass them to FeatureFromPolyline. FeatureFromPolyline creates the feature line, applies the
' elevations and style, and then erases the source polyline. FeatureUpdate also swaps object ids
' so that the caller's feature line id ends up pointing at the rebuilt geometry.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Imports CDb = Autodesk.Civil.DatabaseServices
Module CivFeature
#Region "Create Overload"
    ' Use this for polyline origin with any elevation
    Public Function FeatureAdd(ByVal PlnOid As ObjectId, ByVal SitNam As String, ByVal StyNam As String, Optional ByVal ElvLst As List(Of Double) = Nothing) As ObjectId
        Dim PlnEnt = CType(PlnOid.GetObject(OpenMode.ForRead), AcDb.Entity)
        ' When no elevations are given, the code collects one per vertex from the source, keyed on
        ' the exact runtime type name. An entity of any other type leaves the list empty.
        If ElvLst Is Nothing Then
            ElvLst = New List(Of Double)
            With PlnEnt
                Select Case .GetType.Name
                    Case "Polyline"
                        With CType(PlnEnt, Polyline)
                            ' A lightweight polyline has a single Elevation, so the same value is
                            ' repeated for each vertex; for example, 4 vertices at elevation 12.5
                            ' give {12.5, 12.5, 12.5, 12.5}.
                            For Ix = 1 To .NumberOfVertices
                                ElvLst.Add(.Elevation)
                            Next
                        End With
                    Case "Polyline2d"
                        With CType(PlnEnt, Polyline2d)
                            For Each PVx As ObjectId In CType(PlnEnt, Polyline2d)
                                ElvLst.Add(.Elevation)
                            Next
                        End With
                    Case "Polyline3d"
                        ' Each 3D vertex is opened separately, and its own Z is used.
                        For Each ObjId As ObjectId In CType(PlnEnt, Polyline3d)
                            Dim PVx = CType(ObjId.GetObject(OpenMode.ForRead), PolylineVertex3d)
                            ElvLst.Add(PVx.Position.Z)
                        Next
                    Case "FeatureLine"
                        With CType(PlnEnt, FeatureLine)
                            For Each FPnt In SupExtCurve.Points(CType(PlnEnt, FeatureLine))
                                ElvLst.Add(SupExtCurve.ElevationAtPoint(CType(PlnEnt, FeatureLine), FPnt))
                            Next
                        End With
                End Select
            End With
        End If
        Dim FeaOid = FeatureFromPolyline(PlnOid, ElvLst, SitNam, StyNam)

        ' Copies the source entity's general properties, such as layer and color, onto the new
        ' feature line.
        Dim FeaEnt As AcDb.Entity = CType(FeaOid.GetObject(OpenMode.ForWrite), AcDb.Entity)
        FeaEnt.SetPropertiesFrom(PlnEnt)

        Return FeaOid
    End Function
    Public Function FeatureAdd(ByVal VtxLst As List(Of Vertex3d), ByVal SitNam As String, ByVal StyNam As String, ByVal DrwCls As Boolean) As ObjectId
        ' Duplicates are purged before the polyline is built, so each later vertex index lines up
        ' with its index in the elevation list.
        Vertex3dList.PurgeDups(VtxLst)
        Dim PlnOid As ObjectId = ObjectId.Null
        Using DbTrn = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            Dim BltTrc = CType(SymbolUtilityServices.GetBlockModelSpaceId(SupExtDatabase.ActDbs()).GetObject(OpenMode.ForWrite), BlockTableRecord)
            Dim VtxPln As Polyline = New Polyline(VtxLst.Count)
            VtxPln.SetDatabaseDefaults()
            For Ix = 0 To VtxLst.Count - 1
                VtxPln.AddVertexAt(Ix, SupExtPoint3d.To2D(VtxLst.Item(Ix).Point), VtxLst(Ix).Bulge, 0, 0)
            Next
            ' The polyline's single elevation is set only when every vertex shares one Z.
            ' Otherwise the per-vertex Z values come from the elevation list in
            ' FeatureFromPolyline.
            If (Vertex3dList.IsFlat(VtxLst)) Then VtxPln.Elevation = VtxLst(0).Point.Z
            VtxPln.Closed = DrwCls
            BltTrc.AppendEntity(VtxPln)
            DbTrn.AddNewlyCreatedDBObject(VtxPln, True)
            PlnOid = VtxPln.ObjectId
            ' Committing here puts the polyline in the database before FeatureFromPolyline opens
            ' it by id and erases it.
            DbTrn.Commit()
        End Using
        Return FeatureFromPolyline(PlnOid, Vertex3dList.Elevations(VtxLst), SitNam, StyNam)
    End Function
    Public Function FeatureUpdate(ByVal FeaOid As ObjectId, ByVal VtxLst As List(Of Vertex3d), Optional ByVal FeaCls As Boolean = False) As ObjectId
        Vertex3dList.PurgeDups(VtxLst)
        Dim TmpOid As ObjectId = ObjectId.Null
        ' Create TEMP POLYLINE from Mass Point Data
        Using DbTrn = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
            Dim BltTrc = CType(SymbolUtilityServices.GetBlockModelSpaceId(SupExtDatabase.ActDbs()).GetObject(OpenMode.ForWrite), BlockTableRecord)
            Dim VtxPln As Polyline = New Polyline(VtxLst.Count)
            VtxPln.SetDatabaseDefaults()
            For Ix = 0 To VtxLst.Count - 1
                VtxPln.AddVertexAt(Ix, SupExtPoint3d.To2D(VtxLst.Item(Ix).Point), VtxLst(Ix).Bulge, 0, 0)
            Next
            If (Vertex3dList.IsFlat(VtxLst)) Then VtxPln.Elevation = VtxLst(0).Point.Z
            VtxPln.Closed = FeaCls
            BltTrc.AppendEntity(VtxPln)
            DbTrn.AddNewlyCreatedDBObject(VtxPln, True)
            TmpOid = VtxPln.ObjectId
            DbTrn.Commit()
        End Using
        ' Save data from FeatureLine Entity
        Dim ElvLst = Vertex3dList.Elevations(VtxLst)     '       Elevations
        ' The name, description, site and style are captured now because the replacement is built
        ' with a generated name and a blank description.
        Dim FeaLin = CType(FeaOid.GetObject(OpenMode.ForWrite), FeatureLine)
        Dim FeaNam As String = FeaLin.Name  '       Name
        Dim FeaDsc As String = FeaLin.Description '       Description
        Dim SitNam As String = SiteName(FeaLin)
        Dim StyNam As String = CStr(IIf(FeaLin.StyleId.IsValid, FeaLin.StyleName, ""))
        ' Update the grading with the temp polyline
        Dim NewOid = FeatureFromPolyline(TmpOid, ElvLst, SitNam, StyNam)
        '       MODIFY the original entity with the replacement PROPERTIES and GEOMETRY
        Dim NewFea = CType(NewOid.GetObject(OpenMode.ForWrite), CDb.FeatureLine)
        NewFea.SetPropertiesFrom(FeaLin)
        Using DbTrn = SupExtDatabase.ActDbs().TransactionManager.StartOpenCloseTransaction
            ' SwapIdWith exchanges identities, including xdata and extension dictionaries, so the
            ' caller's FeaOid now refers to the new geometry. NewOid then refers to the old
            ' object.
            DbTrn.GetObject(FeaLin.ObjectId, OpenMode.ForWrite).SwapIdWith(NewOid, True, True)
            DbTrn.Commit()
        End Using
        ' Because of the swap, this erases the old feature line, not the new one.
        SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs(), NewOid)
        ' Restores the captured name and description, which FeatureFromPolyline had replaced with
        ' a generated name and an empty string.
        If (DotNetSupp.GenStrings.IsValid(FeaNam)) Then NewFea.Name = FeaNam
        NewFea.Description = FeaDsc
        Return NewFea.ObjectId
    End Function
#End Region
#Region "Private Functions"
    ' FeatureFromPolyline creates a feature line and copies the Polyline geometry to it. If the Elevation List is a 
    ' cast of the length of the vertices the values are used to insert applied to the copied geometry. THERE IS NO 
    ' CHECK FOR THE VALIDITY OF THE COMPLETE VECTOR OF ELEVATIONS. THEY MUST BE APPROPRIATE TO POSITION.
    Private Function FeatureFromPolyline(ByVal PlnOid As ObjectId, ByVal ElvLst As List(Of Double), ByVal SitNam As String, ByVal StyNam As String) As ObjectId
        ' Requires ElvLst to hold at least one value per polyline vertex, in vertex order, when
        ' per-vertex elevations are applied.
        Dim FeaOid = ObjectId.Null
        ' SET UP THE Current Civil 3D Drawing Document 
        Dim DocCiv As CivilDocument = CivilApplication.ActiveDocument
        ' Create A FeatureLine Name
        Dim NewNam As String = System.Guid.NewGuid.ToString.ToUpper     ' This creates GLOBALLY Unique Name
        ' Check for USER SETTING of the default feature line name
        If (DotNetSupp.GenStrings.IsValid(CivCommon.NewFeatureLineName)) Then NewNam = CivCommon.NewFeatureLineName
        Dim FeaLinOid As ObjectId = ObjectId.Null
        ' DEFINE the Feature Line Site Name
        If (DotNetSupp.GenStrings.IsValid(SitNam)) Then
            Dim SitOid As ObjectId = CivCommon.AddSite(DocCiv, SitNam)
            FeaLinOid = FeatureLine.Create(NewNam, PlnOid, SitOid)
        Else
            FeaLinOid = FeatureLine.Create(NewNam, PlnOid)
        End If
        Dim FeaLin = CType(FeaLinOid.GetObject(OpenMode.ForWrite), FeatureLine)
        ' MODIFY the NEW Feature Line GEOMETRY ELEVATIONS, Data is ordered the same.
        If Not (DotNetSupp.GenDouble.IsEqual(ElvLst)) Then
            Dim GeoLst As List(Of Point3d) = New List(Of Point3d)
            If (TypeOf CType(PlnOid.GetObject(OpenMode.ForRead), AcDb.Entity) Is Polyline) Then
                Dim PlnPly = CType(PlnOid.GetObject(OpenMode.ForRead), Polyline)
                For Ix As Integer = 0 To PlnPly.NumberOfVertices - 1
                    Dim Pt2d = PlnPly.GetPoint2dAt(Ix)
                    GeoLst.Add(New Point3d(Pt2d.X, Pt2d.Y, ElvLst.Item(Ix)))
                Next
                Dim FeaPts = SupExtPntCollection.ToList3D(FeaLin.GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints))
                ' Feature line PI points may not match the polyline vertices one to one. Each PI
                ' therefore takes the Z of the nearest rebuilt vertex rather than the vertex at
                ' the same index.
                For Ix As Integer = 0 To FeaLin.PIPointsCount - 1
                    Dim FeaPnt = FeaPts.Item(Ix)
                    Dim NewMem = SupExtPoint3d.ClosestTo(GeoLst, FeaPnt, 0)
                    FeaLin.SetPointElevation(Ix, NewMem.Z)
                Next
                If Not (PlnPly.NumberOfVertices.Equals(FeaLin.PIPointsCount)) Then
                    ' A difference of one vertex is tolerated without a message; for example, 5
                    ' against 6 stays silent, while 5 against 7 echoes the warning.
                    If (Math.Abs(PlnPly.NumberOfVertices - FeaLin.PIPointsCount) > 1) Then SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Vertex Count Mismatch, Verify FeatureLine !!!", True)
                End If

            End If
        End If
        ' Update the STYLE Property, Name is case sensitive.
        If (DotNetSupp.GenStrings.IsValid(StyNam)) Then
            If Not (DocCiv.Styles.FeatureLineStyles.Contains(StyNam)) Then
                DocCiv.Styles.FeatureLineStyles.Add(StyNam)
            End If
            FeaLin.StyleId = DocCiv.Styles.FeatureLineStyles.Item(StyNam)
        End If
        FeaLin.Description = ""
        FeaOid = FeaLinOid
        ' The source polyline is always erased, so callers must not use PlnOid after this call.
        SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs(), PlnOid)
        Return FeaOid
    End Function
#End Region
#Region "Support for Feature Line"
    Public Function SurfaceIds(ByVal FeaLin As FeatureLine) As List(Of ObjectId)
        Dim SurOid As New List(Of ObjectId)
        Dim DocCiv As CivilDocument = CivilApplication.ActiveDocument
        ' Uses the top transaction, so a transaction must already be open when this is called.
        Dim DbTrn As Transaction = FeaLin.Database.TransactionManager.TopTransaction

        For Each SysObj In DocCiv.GetSurfaceIds()
            Dim Surid = CType(SysObj, ObjectId)
            Dim Surfac = CType(DbTrn.GetObject(Surid, OpenMode.ForRead), CDb.Surface)
            If TypeOf (Surfac) Is TinSurface Then
                Dim TinSur = CType(Surfac, TinSurface)
                ' Only TIN surfaces are searched, through the COM breakline collection of each
                ' surface.
                Dim BlkLst = Surfac.AcadObject.Breaklines
                For Ix As Integer = 0 To (BlkLst.Count - 1)
                    Dim BrkEnt = BlkLst(Ix).BreaklineEntities
                    For Each ObjID In BrkEnt
                        If DBObject.FromAcadObject(ObjID).Equals(FeaLin.ObjectId) Then
                            SurOid.Add(Surid)
                            ' This Exit For leaves only the inner loop, so a surface that holds
                            ' the feature line in several breaklines is added once for each of
                            ' them.
                            Exit For
                        End If
                    Next
                Next
            End If
        Next
        Return SurOid
    End Function
    Public Function GetPoints(ByVal FeaLin As FeatureLine) As List(Of Point3d)
        Dim MotPts As New List(Of Point3d)
        ' Samples at whole parameter steps; for example, EndParam 3 gives the points at 0, 1, 2
        ' and 3, while EndParam 2.5 stops at 2.
        For I As Double = 0 To FeaLin.EndParam
            MotPts.Add(FeaLin.GetPointAtParameter(I))
        Next
        Return MotPts
    End Function
    Public Sub SetElevations(ByVal FeaLin As FeatureLine, ByRef ElvLst As List(Of Double))
        ' Element i of the list sets the elevation of point i; the list is walked from start to
        ' end.
        For Ix As Integer = 0 To ElvLst.Count - 1
            FeaLin.SetPointElevation(Ix, ElvLst.Item(Ix))
        Next
    End Sub
    Public Sub Raise(ByVal FeaLin As FeatureLine, ByVal ElvInc As Double)
        Dim RaiVec As Vector3d = New Vector3d(0, 0, ElvInc)
        ' Moves the whole feature line vertically by ElvInc through a pure Z displacement.
        FeaLin.TransformBy(Matrix3d.Displacement(RaiVec))
    End Sub
    Public Function SiteName(ByVal FeaLin As FeatureLine) As String
        Dim SitNam As String = ""
        Dim DocCiv As CivilDocument = CivilApplication.ActiveDocument
        Dim DbTrn As Transaction = FeaLin.Database.TransactionManager.TopTransaction
        ' Returns an empty string when the feature line has no site.
        If (FeaLin.SiteId.IsValid) Then
            SitNam = CType(FeaLin.SiteId.GetObject(OpenMode.ForRead), Site).Name
        End If
        Return SitNam
    End Function
    Public Function ToPolyline(ByVal FeaLin As FeatureLine) As Polyline
        Dim Ppsd As Object = FeaLin.AcadObject()
        ' The COM GetPoints call returns a flat array of X, Y, Z triples.
        Dim ArrayPts As Double() = Ppsd.GetPoints      ' This returns a list of XYZ
        ' CHECK for a CLOSED FEATURE LINE and POP DUPLICATED VERTEX for closing segment.
        If (FeaLin.Closed) Then Array.Resize(ArrayPts, ArrayPts.Length - 3)
        Dim VtxCnt As Integer = ArrayPts.Length / 3
        Dim PlnPnt As Polyline = New Polyline(VtxCnt)
        PlnPnt.SetDatabaseDefaults()
        For VxIdx As Integer = 0 To VtxCnt - 1
            Dim Nor = ArrayPts(VxIdx * 3 + 0)
            Dim Eas = ArrayPts(VxIdx * 3 + 1)
            Dim NewPnt2d As Point2d = New Point2d(Nor, Eas)
            Dim XYZ() As Double = {Nor, Eas, 0}
            ' The bulge is queried at the vertex with Z set to 0, and the resulting polyline is
            ' flat.
            Dim ValBlg As Double = Ppsd.GetBulgeAtPoint(XYZ)
            PlnPnt.AddVertexAt(VxIdx, NewPnt2d, ValBlg, 0, 0)
        Next
        PlnPnt.Closed = FeaLin.Closed
        PlnPnt.LayerId = FeaLin.LayerId
        PlnPnt.Color = FeaLin.Color
        ' The polyline is returned without being added to any database; the caller owns it.
        Return PlnPnt
    End Function
#End Region
End Module
