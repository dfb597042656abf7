' Builds Civil 3D feature lines from polylines, from vertex lists, or as in-place replacements of
' existing feature lines, and offers helpers that read or change a feature line's points, site,
' surfaces and geometry. Every creation path ends in FeatureFromPolyline: it turns a model-space
' polyline into a feature line, applies per-vertex elevations and a style, then erases the
' polyline. FeatureAdd and FeatureUpdate therefore first commit a temporary polyline in its own
' transaction, so it exists in the database before the feature line is made from it. Several
' helpers open objects through the top transaction, so callers must have one running.
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Module CivFeature

    ''' <summary>
    ''' Source entity (Polyline, Polyline2d, Polyline3d or FeatureLine) becomes a feature line; the
    ''' source is erased inside FeatureFromPolyline, so the caller loses it.
    ''' </summary>
    Public Function FeatureAdd(ByVal PlnOid As ObjectId,
                               ByVal SitNam As String,
                               ByVal StyNam As String,
                               Optional ByVal ElvLst As List(Of Double) = Nothing) As ObjectId
        Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Entity = PlnOid.GetObject(OpenMode.ForRead)
        ' Without supplied elevations, one elevation is collected per vertex: flat polyline types
        ' repeat their single Elevation, a 3D polyline gives each vertex's Z, and a feature line
        ' gives one value per point returned by SupExtCurve.Points. Any other type leaves the list
        ' empty.
        If (ElvLst Is Nothing) Then
            ElvLst = New List(Of Double)
            Select Case PlnEnt.GetType.Name
                Case "Polyline"
                    Dim PlnObj As Polyline = PlnEnt
                    For Ctr As Integer = 1 To PlnObj.NumberOfVertices Step 1
                        ElvLst.Add(PlnObj.Elevation)
                    Next
                Case "Polyline2d"
                    Dim PlnObj As Polyline2d = PlnEnt
                    For Each Oid As ObjectId In PlnObj
                        ElvLst.Add(PlnObj.Elevation)
                    Next
                Case "Polyline3d"
                    Dim PlnObj As Polyline3d = PlnEnt
                    For Each Oid As ObjectId In PlnObj
                        Dim Vtx As PolylineVertex3d = Oid.GetObject(OpenMode.ForRead)
                        ElvLst.Add(Vtx.Position.Z)
                    Next
                Case "FeatureLine"
                    Dim FeaLin As FeatureLine = PlnEnt
                    For Each Pnt As Point3d In SupExtCurve.Points(FeaLin)
                        ElvLst.Add(SupExtCurve.ElevationAtPoint(FeaLin, Pnt))
                    Next
            End Select
        End If
        Dim Result As ObjectId = FeatureFromPolyline(PlnOid, ElvLst, SitNam, StyNam)
        Dim FeaEnt As Autodesk.AutoCAD.DatabaseServices.Entity = Result.GetObject(OpenMode.ForWrite)
        ' Copies general entity properties such as layer and color from the source onto the new
        ' feature line.
        FeaEnt.SetPropertiesFrom(PlnEnt)
        Return Result
    End Function

    ''' <summary>
    ''' Builds a lightweight polyline from the vertices, keeping their bulges, and converts it to a
    ''' feature line carrying the vertex elevations.
    ''' </summary>
    Public Function FeatureAdd(ByVal VtxLst As List(Of Vertex3d),
                               ByVal SitNam As String,
                               ByVal StyNam As String,
                               ByVal DrwCls As Boolean) As ObjectId
        ' Duplicates are removed first, so the vertex count, the polyline's vertex indices and the
        ' elevation list all stay aligned.
        Vertex3dList.PurgeDups(VtxLst)
        Dim PlnOid As ObjectId = ObjectId.Null
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BlkTrf As BlockTableRecord = SymbolUtilityServices.GetBlockModelSpaceId(ActDbs).GetObject(OpenMode.ForWrite)
            Dim NewPln As New Polyline(VtxLst.Count)
            NewPln.SetDatabaseDefaults()
            For Ctr As Integer = 0 To VtxLst.Count - 1 Step 1
                NewPln.AddVertexAt(Ctr, SupExtPoint3d.To2D(VtxLst(Ctr).Point), VtxLst(Ctr).Bulge, 0.0, 0.0)
            Next
            ' A flat list sets the polyline elevation directly; varying Z values are applied later
            ' from the elevation list.
            If (Vertex3dList.IsFlat(VtxLst)) Then
                NewPln.Elevation = VtxLst(0).Point.Z
            End If
            NewPln.Closed = DrwCls
            BlkTrf.AppendEntity(NewPln)
            Trans.AddNewlyCreatedDBObject(NewPln, True)
            PlnOid = NewPln.ObjectId
            ' The commit must come before FeatureFromPolyline, which opens the polyline by id and
            ' later erases it.
            Trans.Commit()
        End Using
        Return CivFeature.FeatureFromPolyline(PlnOid, Vertex3dList.Elevations(VtxLst), SitNam, StyNam)
    End Function

    ''' <summary>
    ''' Replaces the geometry of an existing feature line while keeping its ObjectId, so references
    ''' to that id stay on the updated line.
    ''' </summary>
    Public Function FeatureUpdate(ByVal FeaOid As ObjectId,
                                  ByVal VtxLst As List(Of Vertex3d),
                                  Optional FeaCls As Boolean = False) As ObjectId
        Vertex3dList.PurgeDups(VtxLst)
        Dim PlnOid As ObjectId = ObjectId.Null
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BlkTrf As BlockTableRecord = SymbolUtilityServices.GetBlockModelSpaceId(ActDbs).GetObject(OpenMode.ForWrite)
            Dim NewPln As New Polyline(VtxLst.Count)
            NewPln.SetDatabaseDefaults()
            For Ctr As Integer = 0 To VtxLst.Count - 1 Step 1
                NewPln.AddVertexAt(Ctr, SupExtPoint3d.To2D(VtxLst(Ctr).Point), VtxLst(Ctr).Bulge, 0.0, 0.0)
            Next
            If (Vertex3dList.IsFlat(VtxLst)) Then
                NewPln.Elevation = VtxLst(0).Point.Z
            End If
            NewPln.Closed = FeaCls
            BlkTrf.AppendEntity(NewPln)
            Trans.AddNewlyCreatedDBObject(NewPln, True)
            PlnOid = NewPln.ObjectId
            Trans.Commit()
        End Using
        Dim ElvLst As List(Of Double) = Vertex3dList.Elevations(VtxLst)

        ' Name, description, site and style are read before the replacement is built, because the
        ' old line is erased further down.
        Dim FeaObj As FeatureLine = FeaOid.GetObject(OpenMode.ForWrite)
        Dim FeaNam As String = FeaObj.Name
        Dim FeaDsc As String = FeaObj.Description
        Dim SitNam As String = SiteName(FeaObj)
        ' An invalid style gives an empty name, and FeatureFromPolyline then leaves the new line's
        ' style unchanged.
        Dim StyNam As String = IIf(FeaObj.StyleId.IsValid, FeaObj.StyleName, "")

        Dim TmpOid As ObjectId = FeatureFromPolyline(PlnOid, ElvLst, SitNam, StyNam)

        Dim NewFea As FeatureLine = TmpOid.GetObject(OpenMode.ForWrite)
        NewFea.SetPropertiesFrom(FeaObj)

        Using Trans As Transaction = ActDbs.TransactionManager.StartOpenCloseTransaction
            Dim FeaObj2 As DBObject = Trans.GetObject(FeaObj.ObjectId, OpenMode.ForWrite)
            ' After the swap, FeaOid refers to the new geometry and TmpOid to the old line, so
            ' erasing TmpOid removes the old line.
            FeaObj2.SwapIdWith(TmpOid, True, True)
            Trans.Commit()
        End Using

        ObjectErase(ActDbs, TmpOid)
        ' The old name is restored only once its former holder is erased.
        If (GenStrings.IsValid(FeaNam)) Then
            NewFea.Name = FeaNam
        End If
        NewFea.Description = FeaDsc
        Return NewFea.ObjectId
    End Function

    ''' <summary>
    ''' Each caller passes a committed polyline id and an elevation list in vertex order; the
    ''' polyline is always erased before returning.
    ''' </summary>
    Private Function FeatureFromPolyline(ByVal PlnOid As ObjectId,
                                         ByVal ElvLst As List(Of Double),
                                         ByVal SitNam As String,
                                         ByVal StyNam As String) As ObjectId
        Dim FeaOid As ObjectId = ObjectId.Null
        Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
        ' A new GUID name is used unless CivCommon.NewFeatureLineName holds a valid name.
        Dim FeaNam As String = Guid.NewGuid.ToString.ToUpper
        If (GenStrings.IsValid(CivCommon.NewFeatureLineName)) Then
            FeaNam = CivCommon.NewFeatureLineName
        End If
        Dim FeaLinOid As ObjectId = ObjectId.Null
        If (GenStrings.IsValid(SitNam)) Then
            Dim SitOid As ObjectId = CivCommon.AddSite(CivDoc, SitNam)
            FeaLinOid = FeatureLine.Create(FeaNam, PlnOid, SitOid)
        Else
            FeaLinOid = FeatureLine.Create(FeaNam, PlnOid)
        End If
        Dim FeaLin As FeatureLine = FeaLinOid.GetObject(OpenMode.ForWrite)

        ' Elevations are written only when GenDouble.IsEqual rejects the list; otherwise the
        ' polyline's own elevation is left on the feature line.
        If (Not GenDouble.IsEqual(ElvLst)) Then
            Dim NewLst As List(Of Point3d) = New List(Of Point3d)
            Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Entity = PlnOid.GetObject(OpenMode.ForRead)
            ' Only lightweight polylines receive elevations here; Polyline2d or Polyline3d sources
            ' keep whatever Create produced.
            If (TypeOf PlnEnt Is Polyline) Then
                Dim PlnObj As Polyline = PlnOid.GetObject(OpenMode.ForRead)
                For Ctr As Integer = 0 To PlnObj.NumberOfVertices - 1 Step 1
                    Dim Pnt As Point2d = PlnObj.GetPoint2dAt(Ctr)
                    NewLst.Add(New Point3d(Pnt.X, Pnt.Y, ElvLst(Ctr)))
                Next
                Dim OldLst As List(Of Point3d) = SupExtPntCollection.ToList3D(FeaLin.GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints))
                ' Each PI point takes the Z of the nearest rebuilt vertex, not the one at the same
                ' index, because the point counts can differ.
                For Ctr As Integer = 0 To FeaLin.PIPointsCount - 1 Step 1
                    Dim OldPnt As Point3d = OldLst(Ctr)
                    Dim NewPnt As Point3d = SupExtPoint3d.ClosestTo(NewLst, OldPnt, 0.0)
                    FeaLin.SetPointElevation(Ctr, NewPnt.Z)
                Next
                If (Not PlnObj.NumberOfVertices.Equals(FeaLin.PIPointsCount)) Then
                    ' Only a gap greater than one raises the warning: 5 vertices with 6 PI points
                    ' pass silently, 5 with 7 are reported.
                    If (Math.Abs(PlnObj.NumberOfVertices - FeaLin.PIPointsCount) > 1) Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Vertex Count Mismatch, Verify FeatureLine !!!", True)
                    End If
                End If
            End If
        End If

        If (GenStrings.IsValid(StyNam)) Then
            ' Missing styles are created by name before being assigned.
            If (Not CivDoc.Styles.FeatureLineStyles.Contains(StyNam)) Then
                CivDoc.Styles.FeatureLineStyles.Add(StyNam)
            End If
            FeaLin.StyleId = CivDoc.Styles.FeatureLineStyles(StyNam)
        End If

        FeaLin.Description = ""

        FeaOid = FeaLinOid
        ObjectErase(ActDbs, PlnOid)
        Return FeaOid
    End Function

    ''' <summary>
    ''' Returns every TIN surface that uses this feature line as a breakline entity, read through
    ''' the COM breakline collections; requires an open top transaction.
    ''' </summary>
    Public Function SurfaceIds(ByVal FeaLin As FeatureLine) As List(Of ObjectId)
        Dim ResLst As New List(Of ObjectId)
        Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim Trans As Transaction = FeaLin.Database.TransactionManager.TopTransaction
        For Each Oid As ObjectId In CivDoc.GetSurfaceIds
            Dim Srf As Autodesk.Civil.DatabaseServices.Surface = Trans.GetObject(Oid, OpenMode.ForRead)
            If (TypeOf Srf Is TinSurface) Then
                Dim Tin As TinSurface = Srf
                Dim BrkLinCol As Object = Srf.AcadObject.Breaklines
                For Ctr As Integer = 0 To BrkLinCol.Count - 1 Step 1
                    Dim BrkLin As Object = BrkLinCol(Ctr)
                    Dim EntCol As Object = BrkLin.BreaklineEntities
                    For Each Ent As Object In EntCol
                        If (DBObject.FromAcadObject(Ent).Equals(FeaLin.ObjectId)) Then
                            If (Not ResLst.Contains(Oid)) Then ResLst.Add(Oid)
                            ' Exit For leaves only the entity loop; the Contains test keeps a
                            ' surface listed once even when several breakline groups contain the line.
                            Exit For
                        End If
                    Next
                Next
            End If
        Next
        Return ResLst
    End Function

    ''' <summary>
    ''' Samples the line at each whole parameter: an EndParam of 3.0 gives points at 0, 1, 2 and 3;
    ''' a fractional end such as 3.5 stops at 3.
    ''' </summary>
    Public Function GetPoints(ByVal FeaLin As FeatureLine) As List(Of Point3d)
        Dim ResLst As New List(Of Point3d)
        For DblVal As Double = 0 To FeaLin.EndParam Step 1.0
            ResLst.Add(FeaLin.GetPointAtParameter(DblVal))
        Next
        Return ResLst
    End Function

    ''' <summary>
    ''' Elevation i goes to point i; the list must not be longer than the line's point count.
    ''' </summary>
    Public Sub SetElevations(ByVal FeaLin As FeatureLine, ByRef ElvLst As List(Of Double))
        For Ctr As Integer = 0 To ElvLst.Count - 1 Step 1
            FeaLin.SetPointElevation(Ctr, ElvLst(Ctr))
        Next
    End Sub

    ''' <summary>
    ''' Moves the whole line vertically; a negative ElvInc lowers it.
    ''' </summary>
    Public Sub Raise(ByVal FeaLin As FeatureLine,
                     ByVal ElvInc As Double)
        Dim ZAxVec As New Vector3d(0, 0, ElvInc)
        FeaLin.TransformBy(Matrix3d.Displacement(ZAxVec))
    End Sub

    ''' <summary>
    ''' Returns an empty string for a line with no site.
    ''' </summary>
    Public Function SiteName(ByVal FeaLin As FeatureLine) As String
        Dim ResNam As String = ""
        Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim Trans As Transaction = FeaLin.Database.TransactionManager.TopTransaction
        If (FeaLin.SiteId.IsValid) Then
            Dim Sit As Site = FeaLin.SiteId.GetObject(OpenMode.ForRead)
            ResNam = Sit.Name
        End If
        Return ResNam
    End Function

    ''' <summary>
    ''' Returns a polyline that has not been added to any database, so the caller must append it.
    ''' </summary>
    Public Function ToPolyline(ByVal FeaLin As FeatureLine) As Polyline
        Dim FeaAcd As Object = FeaLin.AcadObject
        ' COM returns a flat array of X, Y, Z triples.
        Dim PtrLst() As Double = FeaAcd.GetPoints
        ' A closed line drops its last triple (15 values become 12, giving 4 vertices); setting
        ' Closed below restores the closing segment.
        If (FeaLin.Closed) Then
            ReDim Preserve PtrLst(0 To PtrLst.Length - 3 - 1)
        End If
        Dim VtxCnt As Integer = PtrLst.Length / 3
        Dim NewPln As New Polyline(VtxCnt)
        NewPln.SetDatabaseDefaults()
        For Ctr As Integer = 0 To VtxCnt - 1 Step 1
            Dim X As Double = PtrLst(Ctr * 3 + 0)
            Dim Y As Double = PtrLst(Ctr * 3 + 1)
            Dim P2d As New Point2d(X, Y)
            Dim PntArr() As Double = New Double() {X, Y, 0.0}
            ' The bulge is looked up at the vertex with Z set to 0.
            Dim bgl As Double = FeaAcd.GetBulgeAtPoint(PntArr)
            NewPln.AddVertexAt(Ctr, P2d, bgl, 0.0, 0.0)
        Next
        NewPln.Closed = FeaLin.Closed
        NewPln.LayerId = FeaLin.LayerId
        NewPln.Color = FeaLin.Color
        Return NewPln
    End Function


End Module
