' Shared helpers for a Civil 3D add-in that find or add sites and styles, build name and id lookup
' tables for styles, read label text, and query TIN and grid surfaces. Label text is read by
' exploding a label into a block reference, exploding that block again and reading its MText
' pieces, disposing each exploded piece afterwards. Many lookups open objects through the
' database's top transaction or ObjectId.GetObject, so callers must already have a transaction
' running; TextString and RectPoints start their own and abort it. Results come back as plain
' lists, tuples and dictionaries, with ObjectId.Null, Point3d.Origin, an empty string or -32767
' when nothing is found.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports System.Text
Public Module CivCommon

    ''' <summary>
    ''' One name serves as the basic style for both parcels and surfaces; the Basic and BasicId
    ''' functions add a style of this name when it is missing.
    ''' </summary>
    Public Const SurStyBas As String = "Border Only"

    Public NewFeatureLineName As String = ""

    Public Function Address(ParObj As Parcel) As String
        Return ""
    End Function

    Public Function TaxId(ParObj As Parcel) As String
        Return ""
    End Function

    Public Function CivAppStr() As String
        'use the registry to find the current version of Civil3D running so that there is nomental conflict
        Dim AppKey As String = HostApplicationServices.Current.MachineRegistryProductRootKey
        ' The product root key comes from the running host, so the release read here belongs to
        ' the session that loaded this code.
        Using regKey As RegistryKey = Global.Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AppKey)
        Dim verStr As String = TryCast(regKey.GetValue("Release"), String) ' will be something like "1999.1.23.559"
        Dim verLst As List(Of String) = New List(Of String)(verStr.Split(New [Char]() {"."c}))
        Dim strApp As String = "AeccXUiLand.AeccApplication." & verLst(0) & "." & verLst(1)
        Return strApp
        End Using
    End Function

    ''' <summary>
    ''' Runs the offset feature command on OfsOid toward PikPnt with the given horizontal and
    ''' vertical offsets, then returns the ids that NewObjectIds reports for the "GRADING" filter.
    ''' The last object id is taken before the command runs, so only objects made after that point
    ''' can be told apart from older ones.
    ''' </summary>
    Public Function Get3dOffsets(OfsOid As ObjectId, PikPnt As Point3d, _
                                 OfsHor As Double, OfsVer As Double) As List(Of ObjectId)
        'set up a temp list to pass back !!!
        Dim retLst As New List(Of ObjectId)
        'and turn echo off while doing this !!!
        Core.Application.SetSystemVariable("CMDECHO", 0)
        'get the last grip id !!!
        Dim lstOid As ObjectId = LastObjectId(ActDbs)
        'creat a result buffer for the command operation !!!
        Using myResBuf As New ResultBuffer
            ' The values are queued in the order the command prompts for them: command name,
            ' horizontal offset, source object, side point, vertical offset, and an empty string
            ' that ends the command input.
            myResBuf.Add(New TypedValue(5005, "_OFFSETFEATURE"))
            myResBuf.Add(New TypedValue(5001, OfsHor))
            myResBuf.Add(New TypedValue(5006, OfsOid))
            myResBuf.Add(New TypedValue(5009, PikPnt))
            myResBuf.Add(New TypedValue(5001, OfsVer))
            myResBuf.Add(New TypedValue(5005, ""))
            Dim resVal As Integer = RunCommand(myResBuf)
            If resVal = -5001 Then EchoString(ActEdt, "DS> Command Execution Failed !!!", True)
        End Using
        'get the new objects to see if we need to label them !!!
        Dim newLst As List(Of ObjectId) = NewObjectIds(ActDbs, lstOid, New List(Of String)(New String() {"GRADING"}))
        'load the return stuff -- gunna need this twice !!!
        For Each thObj As ObjectId In newLst
            ' The ids are copied one by one into a separate list, so the caller gets its own list
            ' rather than the one NewObjectIds returned.
            retLst.Add(thObj)
        Next
        'turn echo back on !!!
        Core.Application.SetSystemVariable("CMDECHO", 1)
        'and go home !!!
        Return retLst
    End Function

    ''' <summary>
    ''' Takes a late-bound label object, so Explode is resolved at run time. It returns the text,
    ''' the centroid of the MText boundary and the rotation. Every MText found overwrites the
    ''' result, so with several MText pieces the last one wins. With none, the result is Nothing.
    ''' </summary>
    Public Function AeccLabelInfo(LabObj As Object) As Tuple(Of String, Point3d, Double)
        Dim retVal As Tuple(Of String, Point3d, Double) = Nothing
        Dim aclLst As New DBObjectCollection
        LabObj.Explode(aclLst)
        'check that we have only a single block entity !!!
        If aclLst.Count > 0 Then
            ' Only the first exploded entity is read, and it must be a BlockReference for this
            ' assignment to succeed.
            Using aclBlk As BlockReference = aclLst(0)
                Dim aclCol As New DBObjectCollection
                aclBlk.Explode(aclCol)
                For Each thObj In aclCol
                    If TypeOf (thObj) Is MText Then
                        Using acMtx As MText = thObj
                            Dim labTxt As String = acMtx.Text
                            ' The location is the centroid of the text's boundary, not the MText
                            ' insertion point, so it stays at the visual middle of the text
                            ' whatever its justification.
                            Dim labLoc As Point3d = Centroid(Boundary(acMtx), SupExtPoint3d.CentroidMethod.Standard)
                            Dim labRot As Double = acMtx.Rotation
                            retVal = Tuple.Create(labTxt, labLoc, labRot)
                            'sadly we can't do much more (at the moment at least) !!!
                        End Using
                    End If
                    ' Exploded entities are not database-resident, so each one is disposed here
                    ' after it has been read.
                    thObj.Dispose()
                Next
            End Using
        End If
        'now return the value !!!
        Return retVal
    End Function

    ''' <summary>
    ''' Same explode path as AeccLabelInfo, but it keeps only the plain Text of the last MText and
    ''' returns "" when the label yields no block or no MText.
    ''' </summary>
    Public Function AeccLabelText(LabObj As Object) As String
        Dim retVal As String = ""
        Dim aclLst As New DBObjectCollection
        LabObj.Explode(aclLst)
        'check that we have only a single block entity !!!
        If aclLst.Count > 0 Then
            Using aclBlk As BlockReference = aclLst(0)
                Dim aclCol As New DBObjectCollection
                aclBlk.Explode(aclCol)
                For Each thObj In aclCol
                    If TypeOf (thObj) Is MText Then
                        retVal = CType(thObj, MText).Text
                    End If
                    thObj.Dispose()
                Next
            End Using
        End If
        'now return the value !!!
        Return retVal
    End Function

    Public Function CatchmentAdd(CatNam As String, PntLst As List(Of Point3d), SurOid As ObjectId) As ObjectId
        Return ObjectId.Null
    End Function

    ''' <summary>
    ''' Matches site names case-insensitively, so "North" finds an existing "NORTH" instead of
    ''' creating a second site. A name rejected by IsValid returns ObjectId.Null without searching
    ''' or creating anything.
    ''' </summary>
    Public Function AddSite(CivDoc As CivilDocument, SitNam As String) As ObjectId
        Dim retOid As ObjectId = ObjectId.Null
        If DotNetSupp.GenStrings.IsValid(SitNam) Then
            'so the string is good search existing sites
            For Each acOid As ObjectId In CivDoc.GetSiteIds
                Dim acSit As Site = acOid.GetObject(OpenMode.ForRead)
                If acSit.Name.ToUpper = SitNam.ToUpper Then
                    retOid = acOid
                    Exit For
                End If
            Next
            'check if we still got nothing
            If Not retOid.IsValid Then retOid = Site.Create(CivDoc, SitNam)
        End If
        'ok pass back the new or old oid
        Return retOid
    End Function

    ''' <summary>
    ''' Only the "FL" class is handled; any other ObjectCls returns ObjectId.Null. It reads through
    ''' the top transaction, so a transaction must already be open. The name match ignores case, and
    ''' a new style is added only when none matches.
    ''' </summary>
    Public Function AddStyle(CivDoc As CivilDocument, ObjCls As String, StyNam As String) As ObjectId
        Dim retOid As ObjectId = ObjectId.Null
        Dim curDwg As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim curDbs As Database = curDwg.Database
        Dim topTrn As Transaction = curDbs.TransactionManager.TopTransaction
        Select Case ObjCls
            Case "FL" 'FeatureLine
                Dim fndOne As Boolean = False
                For Each acOid As ObjectId In CivDoc.Styles.FeatureLineStyles
                    Dim objSty As FeatureLineStyle = topTrn.GetObject(acOid, OpenMode.ForRead)
                    If objSty.Name.ToUpper = StyNam.ToUpper Then
                        retOid = acOid
                        fndOne = True
                        Exit For
                    End If
                Next
                If Not fndOne Then
                    retOid = CivDoc.Styles.FeatureLineStyles.Add(StyNam)
                End If
        End Select
        Return retOid
    End Function

    ''' <summary>
    ''' Builds one entry per note label, holding its anchor location and all its MText text joined
    ''' together. Labels that explode to nothing are skipped, so the list can be shorter than the
    ''' label count.
    ''' </summary>
    Public Function NoteLabels(CivDoc As CivilDocument) As List(Of SupExtEditor.PntLabType)
        Dim retLst As New List(Of SupExtEditor.PntLabType)
        'first we need the actual coll !!!
        Dim aclCol As ObjectIdCollection = CivDoc.GetNoteLabelIds()
        If aclCol.Count > 0 Then
            For Each acOid As ObjectId In aclCol
                Dim acNot As NoteLabel = acOid.GetObject(OpenMode.ForRead)
                Dim tmpVal As New SupExtEditor.PntLabType
                tmpVal.PntLoc = acNot.AnchorInfo.Location
                tmpVal.LabStr = ""
                Dim acCol As New DBObjectCollection
                acNot.Explode(acCol)
                If acCol.Count > 0 Then
                    Using acBlk As BlockReference = acCol(0)
                        Dim blkCol As New DBObjectCollection
                        acBlk.Explode(blkCol)
                        Dim labTxt As String = ""
                        For Each thObj In blkCol
                            If TypeOf (thObj) Is MText Then
                                labTxt = CType(thObj, MText).Text
                                ' Each piece is cleaned and has its line breaks turned into spaces
                                ' before it is appended. Pieces are joined with no separator, so
                                ' "A" and "B" become "AB".
                                labTxt = DotNetSupp.GenStrings.StripDouble(labTxt).Trim
                                labTxt = labTxt.Replace(vbCrLf, " ")
                                tmpVal.LabStr &= labTxt
                            End If
                            thObj.Dispose()
                        Next
                    End Using
                    tmpVal.LabStr = tmpVal.LabStr.Trim
                    retLst.Add(tmpVal)
                End If
            Next
        End If
        Return retLst
    End Function

    ''' <summary>
    ''' Unlike NoteLabels, this reads MText Contents, which keeps the inline formatting codes, and
    ''' then applies the same cleanup.
    ''' </summary>
    Public Function TextString(NotObj As NoteLabel) As String
        Dim retStr As String = ""
        Using acTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim acCol As New DBObjectCollection
            NotObj.Explode(acCol)
            If acCol.Count > 0 Then
                Using acBlk As BlockReference = acCol(0)
                    Dim aclCol As New DBObjectCollection
                    acBlk.Explode(aclCol)
                    Dim labTxt As String = ""
                    For Each thObj In aclCol
                        If TypeOf (thObj) Is MText Then
                            labTxt = CType(thObj, MText).Contents
                            labTxt = DotNetSupp.GenStrings.StripDouble(labTxt).Trim
                            labTxt = labTxt.Replace(vbCrLf, " ")
                            retStr &= labTxt
                        End If
                        thObj.Dispose()
                    Next
                End Using
            End If
            ' The transaction only wraps the reads; aborting it leaves the drawing unchanged.
            acTrn.Abort()
        End Using
        Return retStr.Trim
    End Function

    ''' <summary>
    ''' Keys are style names compared with case, unlike the Reference functions below, and Add
    ''' throws if the same name appears twice.
    ''' </summary>
    Public Function ParcelstyleDictionary(CivDoc As CivilDocument) As Dictionary(Of String, ObjectId)
        Dim retDic As New Dictionary(Of String, ObjectId)
        Dim curDwg As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim curDbs As Database = curDwg.Database
        Dim tsTrn As Transaction = curDbs.TransactionManager.TopTransaction
        For Each stlId As ObjectId In CivDoc.Styles.ParcelStyles
            Dim stlObj As ParcelStyle = tsTrn.GetObject(stlId, OpenMode.ForRead)
            retDic.Add(stlObj.Name, stlObj.ObjectId)
        Next
        Return retDic
    End Function

    Public Function ParcelstyleBasic(CivDoc As CivilDocument) As String
        ' Called only so that the basic style exists; the returned id is discarded.
        ParcelstyleBasicId(CivDoc)
        'ok now return the basic style name !!!
        Return SurStyBas
    End Function

    Public Function ParcelstyleBasicId(CivDoc As CivilDocument) As ObjectId
        'basic lines style !!!
        If Not CivDoc.Styles.ParcelStyles.Contains(SurStyBas) Then CivDoc.Styles.ParcelStyles.Add(SurStyBas)
        ' After the Contains check, Item is expected to find the style by name, whether it already
        ' existed or was just added.
        Return CivDoc.Styles.ParcelStyles.Item(SurStyBas)
    End Function

    ''' <summary>
    ''' Keyed by id, so duplicate names cannot collide here.
    ''' </summary>
    Public Function PointLabelDictionary(CivDoc As CivilDocument) As Dictionary(Of ObjectId, String)
        Dim retDic As New Dictionary(Of ObjectId, String)
        For Each acOid As ObjectId In CivDoc.Styles.LabelStyles.PointLabelStyles.LabelStyles
            Dim objSty As LabelStyle = acOid.GetObject(OpenMode.ForRead)
            retDic.Add(acOid, objSty.Name)
        Next
        Return retDic
    End Function

    Public Function PointLabelReference(CivDoc As CivilDocument) As Dictionary(Of String, ObjectId)
        ' Name keys ignore case, so two styles whose names differ only in case make Add throw.
        Dim retDic As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        For Each acOid As ObjectId In CivDoc.Styles.LabelStyles.PointLabelStyles.LabelStyles
            Dim objSty As LabelStyle = acOid.GetObject(OpenMode.ForRead)
            retDic.Add(objSty.Name, acOid)
        Next
        Return retDic
    End Function

    Public Function PointStyleDictionary(CivDoc As CivilDocument) As Dictionary(Of ObjectId, String)
        Dim retDic As New Dictionary(Of ObjectId, String)
        For Each acOid As ObjectId In CivDoc.Styles.PointStyles
            Dim objSty As PointStyle = acOid.GetObject(OpenMode.ForRead)
            retDic.Add(acOid, objSty.Name)
        Next
        Return retDic
    End Function

    Public Function PointStyleReference(CivDoc As CivilDocument) As Dictionary(Of String, ObjectId)
        Dim retDic As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        For Each acOid As ObjectId In CivDoc.Styles.PointStyles
            Dim objSty As PointStyle = acOid.GetObject(OpenMode.ForRead)
            retDic.Add(objSty.Name, acOid)
        Next
        Return retDic
    End Function

    Public Function SiteDictionary(CivDoc As CivilDocument) As Dictionary(Of String, ObjectId)
        'now get the proper dictionary !!!
        Dim retDic As New Dictionary(Of String, ObjectId)
        Dim curDwg As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim curDbs As Database = curDwg.Database
        Dim tsTrn As Transaction = curDbs.TransactionManager.TopTransaction
        For Each acOid As ObjectId In CivDoc.GetSiteIds
            Dim objSit As Site = tsTrn.GetObject(acOid, OpenMode.ForRead)
            ' A site is left out if its name starts with "{" or ends with "}". Both "{temp}" and
            ' "temp}" are excluded; "temp" is kept.
            If Not objSit.Name.StartsWith("{") AndAlso Not objSit.Name.EndsWith("}") Then
                retDic.Add(objSit.Name, objSit.ObjectId)
            End If
        Next
        'all done - pass back the dictionary !!!
        Return retDic
    End Function

    Public Function SurfaceStyleDictionary(CivDoc As CivilDocument) As Dictionary(Of String, ObjectId)
        Dim retDic As New Dictionary(Of String, ObjectId)
        Dim curDwg As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim curDbs As Database = curDwg.Database
        Dim tsTrn As Transaction = curDbs.TransactionManager.TopTransaction
        For Each rmlId As ObjectId In CivDoc.Styles.SurfaceStyles
            Dim surSty As SurfaceStyle = tsTrn.GetObject(rmlId, OpenMode.ForRead)
            retDic.Add(surSty.Name, surSty.ObjectId)
        Next
        Return retDic
    End Function

    Public Function SurfaceStyleBasic(CivDoc As CivilDocument) As String
        'use the main function so we always have the basic style object !!!
        Dim stlId As ObjectId = SurfaceStyleBasicId(CivDoc)
        Return SurStyBas
    End Function

    ''' <summary>
    ''' Same pattern as ParcelstyleBasicId, applied to surface styles.
    ''' </summary>
    Public Function SurfaceStyleBasicId(CivDoc As CivilDocument) As ObjectId
        If Not CivDoc.Styles.SurfaceStyles.Contains(SurStyBas) Then CivDoc.Styles.SurfaceStyles.Add(SurStyBas)
        Return CivDoc.Styles.SurfaceStyles.Item(SurStyBas)
    End Function

    Public Function SurfaceSlopeLabelDictionary(CivDoc As CivilDocument) As Dictionary(Of String, ObjectId)
        Dim retDic As New Dictionary(Of String, ObjectId)
        For Each acOid As ObjectId In CivDoc.Styles.LabelStyles.SurfaceLabelStyles.SlopeLabelStyles
            Dim objSty As LabelStyle = acOid.GetObject(OpenMode.ForRead)
            retDic.Add(objSty.Name, objSty.ObjectId)
        Next
        Return retDic
    End Function

    Public Function SiteName(ParObj As Parcel) As String
        'first get the parent
        Dim retVal As String = ""
        ' Parent is read late-bound from the COM object through reflection, and FromAcadObject
        ' turns that COM parent back into an ObjectId. GetObject then needs an open transaction.
        Dim paoId As Object = ParObj.AcadObject.GetType.InvokeMember("Parent", BindingFlags.GetProperty, Nothing, ParObj.AcadObject, Nothing)
        'now find the object from the parent
        Dim objSit As Site = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(paoId).GetObject(OpenMode.ForRead)
        retVal = objSit.Name
        Return retVal
    End Function

    ''' <summary>
    ''' Only TIN and grid surfaces are handled; any other surface type returns an empty collection.
    ''' </summary>
    Public Function ExtractContoursAt(SurObj As Autodesk.Civil.DatabaseServices.Surface, UseElv As Double) As ObjectIdCollection
        Dim retCol As New ObjectIdCollection
        If TypeOf (SurObj) Is TinSurface Then
            Dim tinObj As TinSurface = SurObj
            retCol = tinObj.ExtractContoursAt(UseElv)
        ElseIf TypeOf (SurObj) Is GridSurface Then
            Dim grdObj As GridSurface = SurObj
            retCol = grdObj.ExtractContoursAt(UseElv)
        End If
        Return retCol
    End Function

    Public Function CreateFromFiles(CivDoc As CivilDocument, FilLst As List(Of String)) As ObjectId
        'create a grid surface and add the ascii file to it
        'create surface (grid surface)
        Dim gridId As ObjectId = GridSurface.Create(ActDbs, DotNetSupp.GenDateTime.DateTimeKey(Nothing), 1, 1, 0)
        Dim gridSur As Autodesk.Civil.DatabaseServices.GridSurface = gridId.GetObject(OpenMode.ForWrite)
        For Each filStr In FilLst
            gridSur.DEMFilesDefinition.AddDEMFile(filStr)
        Next
        'and return the value !!!
        Return gridId
    End Function

    Public Function ElevationAt(TinObj As TinSurface, ChkPnt As Point3d) As Double
        ' -32767 is returned when the point lies off the surface or the call rejects its
        ' arguments, so callers must test for it before using the value as an elevation.
        Dim retVal As Double = -32767
        Try
            retVal = TinObj.FindElevationAtXY(ChkPnt.X, ChkPnt.Y)
        Catch eMe As Autodesk.Civil.PointNotOnEntityException
        Catch eMa As System.ArgumentException
        End Try
        Return retVal
    End Function

    Public Function GetTrianglesBasic(TinObj As TinSurface) As List(Of Triangle)
        Dim retLst As New List(Of Triangle)
        For Each trnObj As TinSurfaceTriangle In TinObj.Triangles
            ' Every triangle gets index 0. Use GetTrianglesIndexed when vertex indices are needed.
            retLst.Add(New Triangle(trnObj.Vertex1.Location, trnObj.Vertex2.Location, trnObj.Vertex3.Location, 0))
        Next
        Return retLst
    End Function

    ''' <summary>
    ''' Each triangle corner gets the position of that vertex in a list of the surface vertex
    ''' locations sorted by XY, not in the surface's own vertex order.
    ''' </summary>
    Public Function GetTrianglesIndexed(TinObj As TinSurface) As List(Of Triangle)
        Dim retLst As New List(Of Triangle)
        Dim newLst As New List(Of Point3d)
        Dim tvtCol As TinSurfaceVertexCollection = TinObj.Vertices
        For Each tvtPnt As TinSurfaceVertex In tvtCol
            newLst.Add(tvtPnt.Location)
        Next
        'now sort on XY comparison BUT allow for equal in xy values!!!
        newLst.Sort(AddressOf Point3dByXY)
        ' BinarySearch only works if this comparer orders points the same way Point3dByXY sorted
        ' them. Otherwise searches can miss points that are in the list.
        Dim myCmp As New Compare3dByXY
        Dim tvtLst As TinSurfaceTriangleCollection = TinObj.Triangles
        For Each trnObj As TinSurfaceTriangle In tvtLst
            Dim pnt1 As Point3d = trnObj.Vertex1.Location
            Dim pnt2 As Point3d = trnObj.Vertex2.Location
            Dim pnt3 As Point3d = trnObj.Vertex3.Location
            Dim ind1 As Integer = newLst.BinarySearch(pnt1, myCmp)
            Dim ind2 As Integer = newLst.BinarySearch(pnt2, myCmp)
            Dim ind3 As Integer = newLst.BinarySearch(pnt3, myCmp)
            ' A negative search result falls back to a linear IndexOf, which returns -1 if the
            ' point is still not found.
            If ind1 < 0 Then ind1 = newLst.IndexOf(pnt1)
            If ind2 < 0 Then ind2 = newLst.IndexOf(pnt2)
            If ind3 < 0 Then ind3 = newLst.IndexOf(pnt3)
            Dim newTri As New Triangle(pnt1, pnt2, pnt3, ind1, ind2, ind3)
            retLst.Add(newTri)
        Next
        Return retLst
    End Function

    Public Function Intersection(TinObj As TinSurface, PriPnt As Point3d, SecPnt As Point3d) As Point3d
        Dim retPnt As Point3d = Point3d.Origin
        Try
            ' The ray starts at PriPnt and points toward SecPnt with unit length. When there is no
            ' hit or the arguments are rejected, the caught exception leaves Point3d.Origin as the
            ' result, which looks the same as a real hit at the origin.
            Dim inVec As Vector3d = PriPnt.GetVectorTo(SecPnt).GetNormal
            retPnt = TinObj.GetIntersectionPoint(PriPnt, inVec)
        Catch eMe As Autodesk.Civil.PointNotOnEntityException
        Catch eMa As System.ArgumentException
        End Try
        Return retPnt
    End Function

    ''' <summary>
    ''' Explodes the view frame and, for each polyline inside it, adds four corners starting at
    ''' vertex 3 and then 0, 1, 2. Each polyline therefore needs at least four vertices, and two
    ''' polylines would give eight points.
    ''' </summary>
    Public Function RectPoints(FrmObj As ViewFrame) As List(Of Point3d)
        Dim retLst As New List(Of Point3d)
        Using acTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim acCol As New DBObjectCollection
            FrmObj.Explode(acCol)
            If acCol.Count > 0 Then
                Using acBlk As BlockReference = acCol(0)
                    Dim aclCol As New DBObjectCollection
                    acBlk.Explode(aclCol)
                    For Each thObj In aclCol
                        If TypeOf (thObj) Is Polyline Then
                            Dim ptlObj As Polyline = thObj
                            retLst.Add(To3D(ptlObj.GetPoint2dAt(3)))
                            retLst.Add(To3D(ptlObj.GetPoint2dAt(0)))
                            retLst.Add(To3D(ptlObj.GetPoint2dAt(1)))
                            retLst.Add(To3D(ptlObj.GetPoint2dAt(2)))
                        End If
                        thObj.Dispose()
                    Next
                End Using
            End If
            ' Aborting only closes the read-only transaction. The exploded entities were never
            ' added to the drawing.
            acTrn.Abort()
        End Using
        Return retLst
    End Function

End Module
