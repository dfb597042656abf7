' Builds, rebuilds and queries Civil 3D feature lines. Both FeatureAdd overloads and FeatureUpdate
' end in FeatureFromPolyline, which uses the Civil COM interface to find or create the site and
' style, converts a temporary lightweight polyline into a feature line, writes its per-point
' elevations and erases the polyline. FeatureUpdate builds a fresh feature line and swaps object
' ids with the existing one, so the original id ends up on the new geometry. The other helpers
' find surfaces that use a feature line as a breakline, sample points, set elevations, raise, read
' the site name and convert back to a polyline. Calls to GetObject without a transaction, and
' TopTransaction, expect the caller to have a transaction open.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcadDb = Autodesk.AutoCAD.DatabaseServices
Imports Civ = Autodesk.Civil.DatabaseServices
Imports CivAps = Autodesk.Civil.ApplicationServices
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application

Module CivFeature
    ''' <summary>
    ''' When ElvLst is Nothing, it builds one elevation per vertex from the source entity. Polyline
    ''' and Polyline2d repeat their single Elevation, Polyline3d takes each vertex Z, and
    ''' FeatureLine uses ElevationAtPoint at each of its points. Layer, color and other common
    ''' properties are then copied from the source onto the new feature line.
    ''' </summary>
    Public Function FeatureAdd(ByVal PlnOid As ObjectId, ByVal SitNam As String, ByVal StyNam As String, Optional ByVal ElvLst As List(Of Double) = Nothing) As ObjectId
        Dim Pln As Entity = PlnOid.GetObject(OpenMode.ForRead)
        If ElvLst Is Nothing Then
            ElvLst = New List(Of Double)
            ' Dispatch is on the exact runtime class name, so any other type leaves the list
            ' empty.
            Select Case Pln.GetType.Name
                Case "Polyline"
                    Dim Pl As AcadDb.Polyline = Pln
                    For i As Integer = 1 To Pl.NumberOfVertices
                        ElvLst.Add(Pl.Elevation)
                    Next
                Case "Polyline2d"
                    Dim Pl As AcadDb.Polyline2d = Pln
                    ' Iterating a Polyline2d yields vertex ids, so each loop pass adds one entry
                    ' per vertex.
                    For Each One In Pl
                        Dim Oid As ObjectId = One
                        ElvLst.Add(Pl.Elevation)
                    Next
                Case "Polyline3d"
                    Dim Pl As AcadDb.Polyline3d = Pln
                    For Each One In Pl
                        Dim Oid As ObjectId = One
                        Dim V3d As PolylineVertex3d = Oid.GetObject(OpenMode.ForRead)
                        ElvLst.Add(V3d.Position.Z)
                    Next
                Case "FeatureLine"
                    Dim FeaLin As Civ.FeatureLine = Pln
                    For Each Pt As Point3d In FeaLin.Points
                        ElvLst.Add(FeaLin.ElevationAtPoint(Pt))
                    Next
            End Select
        End If
        ' FeatureFromPolyline erases the source entity once the feature line exists.
        Dim FeaOid As ObjectId = FeatureFromPolyline(PlnOid, ElvLst, SitNam, StyNam)
        Dim Fea As Entity = FeaOid.GetObject(OpenMode.ForWrite)
        Fea.SetPropertiesFrom(Pln)
        Return FeaOid
    End Function
    Public Function FeatureAdd(ByVal VtxLst As List(Of Vertex3d), ByVal SitNam As String, ByVal StyNam As String, ByVal DrwCls As Boolean) As ObjectId
        ' Duplicates are purged first so the polyline's vertex count and the Elevations list stay
        ' the same length.
        Vertex3dList.PurgeDups(VtxLst)
        Dim Cid As ObjectId = ObjectId.Null
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim BTRec As BlockTableRecord = SymbolUtilityServices.GetBlockModelSpaceId(SupExtDatabase.ActDbs).GetObject(OpenMode.ForWrite)
            Dim Pln As AcadDb.Polyline = New AcadDb.Polyline(VtxLst.Count)
            Pln.SetDatabaseDefaults()
            For i As Integer = 0 To VtxLst.Count - 1
                Pln.AddVertexAt(i, SupExtPoint3d.To2D(VtxLst(i).Point), VtxLst(i).Bulge, 0, 0)
            Next
            ' The polyline gets an elevation only when all vertices share one Z. Otherwise it
            ' stays at the default, and the per-vertex Z values are applied later from ElvLst.
            If VtxLst.IsFlat Then
                Pln.Elevation = VtxLst(0).Point.Z
            End If
            Pln.Closed = DrwCls
            BTRec.AppendEntity(Pln)
            Trans.AddNewlyCreatedDBObject(Pln, True)
            Cid = Pln.ObjectId
            ' The polyline must be committed before FeatureFromPolyline can look it up by handle
            ' through COM.
            Trans.Commit()
        End Using
        Dim ElvLst As List(Of Double) = VtxLst.Elevations
        Return FeatureFromPolyline(Cid, ElvLst, SitNam, StyNam)
    End Function
    Public Function FeatureUpdate(ByVal FeaOid As ObjectId, ByVal VtxLst As List(Of Vertex3d), Optional ByVal FeaCls As Boolean = False) As ObjectId
        Vertex3dList.PurgeDups(VtxLst)
        Dim PlnOid As ObjectId = ObjectId.Null
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim BTRec As BlockTableRecord = SymbolUtilityServices.GetBlockModelSpaceId(SupExtDatabase.ActDbs).GetObject(OpenMode.ForWrite)
            Dim Pln As AcadDb.Polyline = New AcadDb.Polyline(VtxLst.Count)
            Pln.SetDatabaseDefaults()
            For i As Integer = 0 To VtxLst.Count - 1
                Pln.AddVertexAt(i, SupExtPoint3d.To2D(VtxLst(i).Point), VtxLst(i).Bulge, 0, 0)
            Next
            If VtxLst.IsFlat Then
                Pln.Elevation = VtxLst(0).Point.Z
            End If
            Pln.Closed = FeaCls
            BTRec.AppendEntity(Pln)
            Trans.AddNewlyCreatedDBObject(Pln, True)
            PlnOid = Pln.ObjectId
            Trans.Commit()
        End Using
        Dim ElvLst As List(Of Double) = VtxLst.Elevations
        ' Name, description, site and style of the existing line are captured so the rebuilt line
        ' can inherit them.
        Dim FeaLin As Civ.FeatureLine = FeaOid.GetObject(OpenMode.ForWrite)
        Dim FeaNam As String = FeaLin.Name
        Dim FeaDsc As String = FeaLin.Description
        Dim SitNam As String = SiteName(FeaLin)
        Dim StyNam As String = IIf(FeaLin.StyleId.IsValid, FeaLin.StyleName, "")
        Dim FeaOid2 As ObjectId = FeatureFromPolyline(PlnOid, ElvLst, SitNam, StyNam)
        Dim FeaLin2 As Civ.FeatureLine = FeaOid2.GetObject(OpenMode.ForWrite)
        FeaLin2.SetPropertiesFrom(FeaLin)
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartOpenCloseTransaction
            Dim DbObj As DBObject = Trans.GetObject(FeaLin.ObjectId, OpenMode.ForWrite)
            ' After the swap, FeaOid refers to the rebuilt line and FeaOid2 refers to the old one.
            ' Erasing FeaOid2 therefore removes the old geometry while ids held elsewhere keep
            ' working.
            DbObj.SwapIdWith(FeaOid2, True, True)
            Trans.Commit()
        End Using
        SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, FeaOid2)
        ' If the old name is not valid, the line keeps the GUID name given by FeatureFromPolyline.
        If DotNetSupp.GenStrings.IsValid(FeaNam) Then
            FeaLin2.Name = FeaNam
        End If
        FeaLin2.Description = FeaDsc
        Return FeaLin2.ObjectId
    End Function
    Private Function FeatureFromPolyline(ByVal PlnOid As ObjectId, ByVal ElvLst As List(Of Double), ByVal SitNam As String, ByVal StyNam As String) As ObjectId
        Dim FeaOid As ObjectId = ObjectId.Null
        ' Sites and styles are matched by name, ignoring case, and are created when no match
        ' exists.
        If DotNetSupp.GenStrings.IsInvalid(SitNam) Then
            SitNam = "Common"
        End If
        Dim AcadApp As Object = Acad.AcadApplication
        Dim CivApp As Object = AcadApp.GetInterfaceObject(CivCommon.CivAppStr)
        Dim AcadDoc As Object = CivApp.ActiveDocument
        Dim AcadDbs As Object = AcadDoc.Database
        Dim AcadSits As Object = AcadDoc.Sites
        Dim AcadSit As Object = Nothing
        For Each Sit In AcadSits
            If Sit.Name.ToString.ToUpper = SitNam.ToUpper Then
                AcadSit = Sit
                Exit For
            End If
        Next
        If AcadSit Is Nothing Then
            AcadSits.Add(SitNam)
            AcadSit = AcadDoc.Sites(SitNam)
        End If
        Dim AcadSty As Object = AcadDbs.FeatureLineStyles
        Dim FeaSty As Object = Nothing
        For Each Sty In AcadSty
            If Sty.Name.ToString.ToUpper = StyNam.ToUpper Then
                FeaSty = Sty
                Exit For
            End If
        Next
        If FeaSty Is Nothing Then
            FeaSty = AcadSty.Add(StyNam)
        End If
        If AcadSit IsNot Nothing Then
            ' COM HandleToObject takes the handle as a hex string.
            Dim PlnHnd As String = PlnOid.Handle.Value.ToString("X")
            Dim Pln As Object = AcadDoc.HandleToObject(PlnHnd)
            Dim ColFea As Object = AcadSit.FeatureLines
            Dim AcadFea As Object = ColFea.AddFromPolyline(Pln.ObjectID, FeaSty)
            ' Elevations are written only when GenDouble.IsEqual returns False for the list.
            If Not DotNetSupp.GenDouble.IsEqual(ElvLst) Then
                Dim Pnts As Double() = AcadFea.GetPoints
                If Pnts IsNot Nothing Then
                    ' GetPoints returns flat x,y,z triplets. A closed line carries one point more
                    ' than the list, as ToPolyline also assumes. For example, a closed square
                    ' gives 15 doubles, so 5 points against 4 elevations, and the first elevation
                    ' is appended. This also changes the caller's list.
                    If (Pnts.Length / 3) > ElvLst.Count Then
                        ElvLst.Add(ElvLst(0))
                    End If
                    Dim j As Integer = 0
                    ' i walks the Z slots 2, 5, 8 and so on, while j walks the elevation list in
                    ' step.
                    For i As Integer = 2 To Pnts.Length Step 3
                        Pnts(i) = ElvLst(j)
                        j += 1
                    Next
                    AcadFea.SetPointsElevation(Pnts)
                End If
            End If
            ' A new GUID gives every created line a unique name.
            AcadFea.Name = Guid.NewGuid.ToString.ToUpper
            AcadFea.Description = ""
            ' The COM handle string is parsed as hex back into an ObjectId in the active database.
            Dim LngHnd As Long = Long.Parse(AcadFea.Handle, System.Globalization.NumberStyles.HexNumber)
            FeaOid = SupExtDatabase.ActDbs.GetObjectId(False, New Handle(LngHnd), 0)
            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, PlnOid)
        End If
        Return FeaOid
    End Function
    ''' <summary>
    ''' Returns each TIN surface once if any of its breaklines contains this feature line. Other
    ''' surface types are skipped, and it needs the top transaction to be open.
    ''' </summary>
    Public Function SurfaceIds(ByVal FeaLin As Civ.FeatureLine) As List(Of ObjectId)
        Dim CSrOids As New List(Of ObjectId)
        Dim CivDoc As CivAps.CivilDocument = CivAps.CivilApplication.ActiveDocument
        Dim CivTrn As Transaction = FeaLin.Database.TransactionManager.TopTransaction
        For Each Oid As ObjectId In CivDoc.GetSurfaceIds
            Dim CSur As Civ.Surface = CivTrn.GetObject(Oid, OpenMode.ForRead)
            If TypeOf CSur Is Civ.TinSurface Then
                Dim CTin As Civ.TinSurface = CSur
                Dim BLins As Object = CSur.AcadObject.Breaklines
                For i As Integer = 0 To BLins.Count - 1
                    Dim BLin As Object = BLins(i)
                    Dim Brls As Object = BLin.BreaklineEntities
                    For Each BEnt In Brls
                        Dim BEnm As ObjectId = DBObject.FromAcadObject(BEnt)
                        ' Exit For leaves only the entity loop; the next breakline is still
                        ' checked, and Contains prevents a duplicate entry.
                        If BEnm.Equals(FeaLin.ObjectId) AndAlso Not CSrOids.Contains(Oid) Then
                            CSrOids.Add(Oid)
                            Exit For
                        End If
                    Next
                Next
            End If
        Next
        Return CSrOids
    End Function
    ''' <summary>
    ''' Samples at integer parameters 0, 1, 2 up to EndParam. For example, an EndParam of 3 gives 4
    ''' points.
    ''' </summary>
    Public Function GetPoints(ByVal FeaLin As Civ.FeatureLine) As List(Of Point3d)
        Dim PtsLst As New List(Of Point3d)
        For Prm As Double = 0 To FeaLin.EndParam
            PtsLst.Add(FeaLin.GetPointAtParameter(Prm))
        Next
        Return PtsLst
    End Function
    ''' <summary>
    ''' Overwrites the Z of every returned point in order. ElvLst must hold at least as many entries
    ''' as there are points, including the repeated closing point of a closed line.
    ''' </summary>
    Public Sub SetElevations(ByVal FeaLin As Civ.FeatureLine, ByRef ElvLst As List(Of Double))
        Dim AcadOwn As Object = FeaLin.AcadObject
        Dim PntLst As New List(Of Double)
        Dim Pnts As Double() = AcadOwn.GetPoints
        If Pnts IsNot Nothing Then
            Dim j As Integer = 0
            Dim PrX As Double
            Dim PrY As Double
            For i As Integer = 2 To Pnts.Length Step 3
                PrY = Pnts(i - 1)
                PrX = Pnts(i - 2)
                Pnts(i) = ElvLst(j)
                j += 1
            Next
            AcadOwn.SetPointsElevation(Pnts)
        End If
    End Sub
    ''' <summary>
    ''' Moves the whole line vertically by ElvInc; a negative value lowers it.
    ''' </summary>
    Public Sub Raise(ByVal FeaLin As Civ.FeatureLine, ByVal ElvInc As Double)
        Dim VecPrj As Vector3d = New Vector3d(0, 0, ElvInc)
        FeaLin.TransformBy(Matrix3d.Displacement(VecPrj))
    End Sub
    ''' <summary>
    ''' Returns an empty string when the feature line belongs to no site.
    ''' </summary>
    Public Function SiteName(ByVal FeaLin As Civ.FeatureLine) As String
        Dim SitNam As String = ""
        Dim CivDoc As CivAps.CivilDocument = CivAps.CivilApplication.ActiveDocument
        Dim CivTrn As Transaction = FeaLin.Database.TransactionManager.TopTransaction
        Dim Site As Civ.Site
        Dim Oid As ObjectId = FeaLin.SiteId
        If Oid.IsValid Then
            Site = FeaLin.SiteId.GetObject(OpenMode.ForRead)
            SitNam = Site.Name
        End If
        Return SitNam
    End Function
    ''' <summary>
    ''' Returns a polyline that is not added to any database, so the caller must append it. Z values
    ''' are dropped.
    ''' </summary>
    Public Function ToPolyline(ByVal FeaLin As Civ.FeatureLine) As AcadDb.Polyline
        Dim AcadOwn As Object = FeaLin.AcadObject
        Dim Pnts As Double() = AcadOwn.GetPoints
        If FeaLin.Closed Then
            ' The repeated closing point is removed, so a closed line keeps only its distinct
            ' vertices.
            Array.Resize(Pnts, Pnts.Length() - 3)
        End If
        ' Each vertex takes three doubles, so the array length divided by 3 is the vertex count.
        Dim PlnPtn As Integer = Pnts.Length / 3
        Dim Pln As AcadDb.Polyline = New AcadDb.Polyline(PlnPtn)
        Pln.SetDatabaseDefaults()
        For i As Integer = 0 To PlnPtn - 1
            Dim VtxX As Double = Pnts(i * 3 + 0)
            Dim VtxY As Double = Pnts(i * 3 + 1)
            Dim VtxPt As Point2d = New Point2d(VtxX, VtxY)
            Dim VtxArr As Double() = New Double() {VtxX, VtxY, 0}
            ' The bulge is looked up at the vertex XY with Z set to 0.
            Dim Blg As Double = AcadOwn.GetBulgeAtPoint(VtxArr)
            Pln.AddVertexAt(i, VtxPt, Blg, 0, 0)
        Next
        Pln.Closed = FeaLin.Closed
        Pln.LayerId = FeaLin.LayerId
        Pln.Color = FeaLin.Color
        Return Pln
    End Function
End Module
