Imports System.Collections.Generic
Imports System.Reflection
Imports Microsoft.VisualBasic.ControlChars
Imports System.IO
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports DotNetSupp.GenDirInfo
Imports SupExtDatabase
Imports SupExtDimension
Imports SupExtEditor
Imports SupExtPoint3d
Imports SupExtSysVar
Imports SupExtTransaction
Imports SupGizObject

Public Module CivCommon

    Public NewFeatureLineName As String = ""
    ''' <summary>
    ''' One name is shared by the default surface style and the default parcel style.
    ''' </summary>
    Public Const SurStyBas = "Border Only"


    Public Function Address(ByVal ParObj As Parcel) As String

        Return ""

    End Function

    Public Function TaxId(ByVal ParObj As Parcel) As String

        Return ""

    End Function

    Public Function ElevationPointsCount(ByVal FeaLin As FeatureLine) As Integer

        Return 0

    End Function

    Public Function PIPointsCount(ByVal FeaLin As FeatureLine) As Integer

        Return 0

    End Function

    Public Function MaxGrade(ByVal FeaLin As FeatureLine) As Double

        Return 0

    End Function

    Public Function MinGrade(ByVal FeaLin As FeatureLine) As Double

        Return 0

    End Function

    Public Function MaxElevation(ByVal FeaLin As FeatureLine) As Double

        ' This is the top Z of the line's bounding box.
        Return FeaLin.GeometricExtents.MaxPoint.Z

    End Function

    Public Function MinElevation(ByVal FeaLin As FeatureLine) As Double

        Return FeaLin.GeometricExtents.MinPoint.Z

    End Function

    Public Function CivAppStr() As String

        Dim strKey As String = HostApplicationServices.Current.MachineRegistryProductRootKey
        Using regKey As Microsoft.Win32.RegistryKey = Registry.LocalMachine.OpenSubKey(strKey, False)
        Dim strValue = TryCast(regKey.GetValue("Release"), String)

        Dim strArray = strValue.Split("."c)
        Dim VerLst = New List(Of String)(strArray)

        ' Builds the COM ProgID from the first two dot-separated parts of the Release value, so
        ' "1.2.3" gives "AeccXUiLand.AeccApplication.1.2". Release must have at least two parts or
        ' VerLst(1) throws.
        Return "AeccXUiLand.AeccApplication." & VerLst(0) & "." & VerLst(1)
        End Using

    End Function

    Public Function Get3dOffsets(ByVal OfsOid As ObjectId,
                                 ByVal PikPnt As Point3d,
                                 ByVal OfsHor As Double,
                                 ByVal OfsVer As Double) As List(Of ObjectId)

        Dim GroMgm As New List(Of ObjectId)
        Dim LasOid As ObjectId
        Dim AutTmpLst As List(Of ObjectId)
        Dim TypVal As TypedValue
        Dim AddObjId As ObjectId

        ' Command echo is off while the command runs and is restored afterwards to its previous
        ' value.
        Dim OldEcho As Object = Application.GetSystemVariable("CMDECHO")
        Application.SetSystemVariable("CMDECHO", 0)
        Try

        Dim Dbs As Database = ActDbs()
        ' Taking the last ObjectId before the command lets NewObjectIds return only the entities
        ' the command creates.
        LasOid = LastObjectId(Dbs)

        ' Run the offset command
        Using ResBuf As New ResultBuffer
            ' Values follow the command's prompt order, and the empty text at the end answers the
            ' final prompt with Enter.
            ResBuf.Add(New TypedValue(LispDataType.Text, "_OFFSETFEATURE"))
            ResBuf.Add(New TypedValue(LispDataType.Double, OfsHor))
            ResBuf.Add(New TypedValue(LispDataType.ObjectId, OfsOid))
            ResBuf.Add(New TypedValue(LispDataType.Point3d, PikPnt))
            ResBuf.Add(New TypedValue(LispDataType.Double, OfsVer))
            ResBuf.Add(New TypedValue(LispDataType.Text, ""))
            ' A -5001 result is only echoed. The new objects are still collected, so the list may
            ' come back empty.
            If RunCommand(ResBuf) = ManagedTrans.RtError Then
                SupExtEditor.EchoString(ActEdt, "DS> Command Execution Failed !!!", True)
            End If
        End Using

        Dbs = ActDbs()
        ' Only new objects matched by the "GRADING" filter are returned.
        AutTmpLst = SupExtDatabase.NewObjectIds(Dbs, LasOid, New List(Of String)({"GRADING"}))
        For Each AddObjId In AutTmpLst
            GroMgm.Add(AddObjId)
        Next

        Return GroMgm
        Finally
            Application.SetSystemVariable("CMDECHO", OldEcho)
        End Try

    End Function

    ''' <summary>
    ''' LabObj is late-bound, so any object with an Explode(DBObjectCollection) method is accepted
    ''' and a mismatch fails only at run time.
    ''' </summary>
    Public Function AeccLabelInfo(ByVal LabObj As Object) As Tuple(Of String, Point3d, Double)

        Dim LabInfLst As Tuple(Of String, Point3d, Double) = Nothing
        Dim DbsObjCol As New DBObjectCollection

        ' The label explodes into a block reference, and exploding that yields the MText. Only the
        ' first item of the first explode is examined.
        LabObj.Explode(DbsObjCol)
        If DbsObjCol.Count > 0 Then

            Using DbsBlk As BlockReference = DbsObjCol(0)
                Dim DbsObjs As DBObjectCollection
                Dim DbsEnt As Object

                DbsObjs = New DBObjectCollection
                DbsBlk.Explode(DbsObjs)
                ' With several MText entities the last one wins. Nothing is returned when none is
                ' found.
                For Each DbsEnt In DbsObjs
                    If TypeOf DbsEnt Is MText Then
                        Using LabMTxt As MText = DbsEnt
                            Dim LabTxt As String = LabMTxt.Text
                            ' Position is the centroid of the text boundary, not the MText
                            ' insertion point.
                            Dim LabPos As Point3d = SupExtPoint3d.Centroid(SupExtText.Boundary(LabMTxt), SupExtPoint3d.CentroidMethod.Standard)
                            Dim LabRot As Double = LabMTxt.Rotation
                            LabInfLst = Tuple.Create(LabTxt, LabPos, LabRot)
                        End Using
                    End If
                    DbsEnt.Dispose()
                Next DbsEnt
            End Using

        End If

        Return LabInfLst

    End Function

    Public Function AeccLabelText(ByVal LabObj As Object) As String

        Dim LabTxt As String = ""
        Dim DbsObjCol As New DBObjectCollection

        LabObj.Explode(DbsObjCol)
        If DbsObjCol.Count > 0 Then

            Using DbsBlk As BlockReference = DbsObjCol(0)
                Dim DbsObjs As DBObjectCollection
                Dim DbsEnt As Object

                DbsObjs = New DBObjectCollection
                DbsBlk.Explode(DbsObjs)
                For Each DbsEnt In DbsObjs
                    If TypeOf DbsEnt Is MText Then
                        ' Text gives the string without MText formatting codes. The last MText
                        ' found wins, and "" is returned if there is none.
                        LabTxt = CType(DbsEnt, MText).Text
                    End If
                    DbsEnt.Dispose()
                Next DbsEnt
            End Using

        End If

        Return LabTxt

    End Function

    Public Function CatchmentAdd(ByVal CatNam As String,
                                 ByVal PntLst As List(Of Point3d),
                                 ByVal SurOid As ObjectId) As ObjectId

        Return ObjectId.Null

    End Function

    Public Function BoundaryPolyline3D(ByVal CatObj As Catchment) As Point3dCollection

        BoundaryPolyline3D = New Point3dCollection

        'REF: Open the Transaction Manager
        Using TrsTmp As Transaction = CatObj.Database.TransactionManager.StartTransaction

            '  Polyline Network
            '-------------------------------------
            Dim CatObjCol = New DBObjectCollection
            CatObj.Explode(CatObjCol)

            '  Polyline Boundary 
            '-------------------------------------
            Using NetBlk As BlockReference = CatObjCol(0)
                Dim NetObjCol As New DBObjectCollection
                NetBlk.Explode(NetObjCol)

                If TypeOf NetObjCol.Item(0) Is Polyline Then
                    Using PolBnd As Polyline = NetObjCol.Item(0)
                        BoundaryPolyline3D = SupExtPntCollection.ToCollection(SupExtCurve.Points(PolBnd))
                    End Using
                ElseIf TypeOf NetObjCol.Item(0) Is Polyline3d Then
                    ' Model space of the active database is used, so the catchment is expected to
                    ' belong to that database.
                    Dim CurMod As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    Using PolBnd As Polyline3d = NetObjCol.Item(0)
                        ' The exploded 3D polyline is not in the database. It is appended to model
                        ' space so its vertices can be read, and the Abort below rolls the append
                        ' back.
                        CurMod.AppendEntity(PolBnd)
                        TrsTmp.AddNewlyCreatedDBObject(PolBnd, True)
                        BoundaryPolyline3D = SupExtPntCollection.ToCollection(SupExtCurve.Points(PolBnd))
                    End Using
                End If
            End Using

            ' Aborting undoes the temporary append above, so the drawing is left unchanged.
            TrsTmp.Abort()
        End Using

    End Function

    Public Function AddSite(ByVal CivDoc As CivilDocument,
                            ByVal SitNam As String) As ObjectId

        Dim NewSit As ObjectId = ObjectId.Null

        '  Site Add
        '-----------------------------------------------------------------------------------------------------------------------
        If DotNetSupp.GenStrings.IsValid(SitNam) = True Then
            For Each SitOid As ObjectId In CivDoc.GetSiteIds
                Dim CurSit As Site = SitOid.GetObject(OpenMode.ForRead)
                If CurSit.Name.ToUpper = SitNam.ToUpper Then
                    NewSit = SitOid
                    Exit For
                End If
            Next
            ' Names match ignoring case, and a new site is created only when none matches. A name
            ' rejected by IsValid returns ObjectId.Null.
            If NewSit.IsValid = False Then NewSit = Autodesk.Civil.DatabaseServices.Site.Create(CivDoc, SitNam)
        End If

        AddSite = NewSit

    End Function

    Public Function AddStyle(ByVal CivDoc As CivilDocument, ByVal ObjCls As String,
                             ByVal StyNam As String) As ObjectId

        Dim NewStyOid As ObjectId = ObjectId.Null

        '  REF: Create the graph of commands for the document using model space
        Dim AutDbs As Database = Application.DocumentManager.MdiActiveDocument.Database

        '  REF: Get the current transactions from the transaction manager
        Dim DbsTrsTop = AutDbs.TransactionManager.TopTransaction

        ' Only "FL" is handled. Any other class returns ObjectId.Null.
        Select Case ObjCls
            Case "FL"

                Dim CurExi As Boolean = False
                Dim CurSty As FeatureLineStyle

                For Each StyOid In CivDoc.Styles.FeatureLineStyles
                    ' TopTransaction is Nothing when no transaction is open, so the caller must
                    ' have one.
                    CurSty = DbsTrsTop.GetObject(StyOid, OpenMode.ForRead)
                    ' Names match ignoring case, so an existing style is reused even when its case
                    ' differs from StyNam.
                    If CurSty.Name.ToUpper = StyNam.ToUpper Then
                        NewStyOid = StyOid
                        CurExi = True
                        Exit For
                    End If
                Next
                If CurExi = False Then NewStyOid = CivDoc.Styles.FeatureLineStyles.Add(StyNam)


        End Select

        Return NewStyOid

    End Function

    ''' <summary>
    ''' ObjectId.GetObject needs a transaction already open by the caller.
    ''' </summary>
    Public Function NoteLabels(ByVal CivDoc As CivilDocument) As List(Of PntLabType)

        NoteLabels = New List(Of PntLabType)
        Dim NotOidCol As ObjectIdCollection = CivDoc.GetNoteLabelIds

        If NotOidCol.Count > 0 Then
            For Each NotOid As ObjectId In NotOidCol

                Dim NotLab As NoteLabel = NotOid.GetObject(OpenMode.ForRead)
                Dim exCol As New PntLabType With {.PntLoc = NotLab.AnchorInfo.Location, .LabStr = ""}

                Dim DbsObjCol As New DBObjectCollection
                NotLab.Explode(DbsObjCol)

                ' Labels whose explode yields nothing are left out, so the list can be shorter
                ' than GetNoteLabelIds.
                If DbsObjCol.Count > 0 Then

                    Using DbsBlk As BlockReference = DbsObjCol(0)
                        Dim DbsObjs As New DBObjectCollection
                        DbsBlk.Explode(DbsObjs)

                        Dim DbsTxt As String = ""
                        For Each DbsEnt In DbsObjs
                            If TypeOf DbsEnt Is MText Then
                                DbsTxt = CType(DbsEnt, MText).Text
                                DbsTxt = DotNetSupp.GenStrings.StripDouble(DbsTxt).Trim.Replace(vbCrLf, " ")
                                ' Pieces are joined with no separator, so "A" and "B" become "AB".
                                ' Only the joined result is trimmed.
                                exCol.LabStr += DbsTxt
                            End If
                            DbsEnt.Dispose()
                        Next
                    End Using

                    exCol.LabStr = exCol.LabStr.Trim()
                    NoteLabels.Add(exCol)

                End If

            Next
        End If

    End Function

    Public Function TextString(ByVal NotObj As NoteLabel) As String

        TextString = ""

        '  REF: Open the Transaction Manager
        Using TrsTmp As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

            '  Block Explode
            '-------------------------------------

            Dim DbsObjCol As New DBObjectCollection
            NotObj.Explode(DbsObjCol)

            If DbsObjCol.Count > 0 Then

                Using DbsBlk As BlockReference = DbsObjCol(0)
                    Dim DbsObjs As New DBObjectCollection
                    DbsBlk.Explode(DbsObjs)

                    Dim DbsTxt As String = ""
                    For Each DbsEnt In DbsObjs
                        If TypeOf DbsEnt Is MText Then
                            ' Contents keeps MText formatting codes, unlike the Text property used
                            ' in NoteLabels and AeccLabelText.
                            DbsTxt = CType(DbsEnt, MText).Contents
                            DbsTxt = DotNetSupp.GenStrings.StripDouble(DbsTxt).Trim.Replace(vbCrLf, " ")
                            TextString += DbsTxt
                        End If
                        DbsEnt.Dispose()
                    Next
                End Using

            End If

            TrsTmp.Abort()
        End Using

        TextString = TextString.Trim

    End Function

    Public Function ParcelstyleDictionary(ByVal CivDoc As CivilDocument) As Dictionary(Of String, ObjectId)

        Dim StyDic As New Dictionary(Of String, ObjectId)

        '  REF: Create the graph of commands for the document using model space
        Dim AutDbs As Database = Application.DocumentManager.MdiActiveDocument.Database

        '  REF: Get the current transactions from the transaction manager
        Dim DbsTrsTop = AutDbs.TransactionManager.TopTransaction

        For Each StyOid In CivDoc.Styles.ParcelStyles
            Dim Sty As ParcelStyle = DbsTrsTop.GetObject(StyOid, OpenMode.ForRead)
            ' Keys use the default case-sensitive comparer, unlike the Reference lookups. Add
            ' throws on a repeated name.
            StyDic.Add(Sty.Name, Sty.ObjectId)
        Next

        Return StyDic

    End Function

    Public Function ParcelstyleBasic(ByVal CivDoc As CivilDocument) As String
        ' Called only so the style gets created if missing. The Id is discarded and the shared
        ' name is returned.
        ParcelstyleBasicId(CivDoc)
        Return SurStyBas
    End Function

    Public Function ParcelstyleBasicId(ByVal CivDoc As CivilDocument) As ObjectId

        If CivDoc.Styles.ParcelStyles.Contains(SurStyBas) = False Then CivDoc.Styles.ParcelStyles.Add(SurStyBas)
        Return CivDoc.Styles.ParcelStyles(SurStyBas)

    End Function

    Public Function PointLabelDictionary(ByVal CivDoc As CivilDocument) As Dictionary(Of ObjectId, String)

        Dim LabStyDic As New Dictionary(Of ObjectId, String)
        For Each LabStyOid In CivDoc.Styles.LabelStyles.PointLabelStyles.LabelStyles
            Dim LabSty As LabelStyle = LabStyOid.GetObject(OpenMode.ForRead)
            LabStyDic.Add(LabStyOid, LabSty.Name)
        Next

        Return LabStyDic

    End Function

    Public Function PointLabelReference(ByVal CivDoc As CivilDocument) As Dictionary(Of String, ObjectId)

        Dim LabStyDic As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        For Each LabStyOid In CivDoc.Styles.LabelStyles.PointLabelStyles.LabelStyles
            Dim LabSty As LabelStyle = LabStyOid.GetObject(OpenMode.ForRead)
            ' Keys ignore case, so two style names differing only in case make Add throw.
            LabStyDic.Add(LabSty.Name, LabStyOid)
        Next

        Return LabStyDic

    End Function

    Public Function PointStyleDictionary(ByVal CivDoc As CivilDocument) As Dictionary(Of ObjectId, String)

        Dim StyDic As New Dictionary(Of ObjectId, String)
        For Each StyOid In CivDoc.Styles.PointStyles
            Dim Sty As PointStyle = StyOid.GetObject(OpenMode.ForRead)
            StyDic.Add(StyOid, Sty.Name)
        Next

        Return StyDic

    End Function

    Public Function PointStyleReference(ByVal CivDoc As CivilDocument) As Dictionary(Of String, ObjectId)

        Dim StyDic As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        For Each StyOid In CivDoc.Styles.PointStyles
            Dim Sty As PointStyle = StyOid.GetObject(OpenMode.ForRead)
            ' Keys ignore case, so two style names differing only in case make Add throw.
            StyDic.Add(Sty.Name, StyOid)
        Next

        Return StyDic

    End Function

    Public Function SiteDictionary(ByVal CivDoc As CivilDocument) As Dictionary(Of String, ObjectId)

        Dim SitDic As New Dictionary(Of String, ObjectId)

        '  REF: Create the graph of commands for the document using model space
        Dim AutDbs As Database = Application.DocumentManager.MdiActiveDocument.Database

        '  REF: Get the current transactions from the transaction manager
        Dim DbsTrsTop = AutDbs.TransactionManager.TopTransaction

        For Each SitEnaOid As ObjectId In CivDoc.GetSiteIds()
            Dim SitObj As Site = CType(DbsTrsTop.GetObject(SitEnaOid, OpenMode.ForRead), Site)
            ' Names that start with "{" or end with "}" are left out, and either condition alone
            ' is enough.
            If Not (SitObj.Name.StartsWith("{") OrElse SitObj.Name.EndsWith("}")) Then
                SitDic.Add(SitObj.Name, SitObj.ObjectId)
            End If
        Next

        Return SitDic

    End Function

    Public Function SurfaceStyleDictionary(ByVal CivDoc As CivilDocument) As Dictionary(Of String, ObjectId)

        Dim StyDic As New Dictionary(Of String, ObjectId)

        '  REF: Create the graph of commands for the document using model space
        Dim AutDbs As Database = Application.DocumentManager.MdiActiveDocument.Database

        '  REF: Get the current transactions from the transaction manager
        Dim DbsTrsTop = AutDbs.TransactionManager.TopTransaction

        For Each StyOid In CivDoc.Styles.SurfaceStyles
            Dim Sty As SurfaceStyle = DbsTrsTop.GetObject(StyOid, OpenMode.ForRead)
            StyDic.Add(Sty.Name, Sty.ObjectId)
        Next

        Return StyDic

    End Function

    Public Function SurfaceStyleBasic(ByVal CivDoc As CivilDocument) As String

        Dim AutSty As ObjectId = SurfaceStyleBasicId(CivDoc)

        Return SurStyBas

    End Function

    Public Function SurfaceStyleBasicId(ByVal CivDoc As CivilDocument) As ObjectId

        ' Creating the style when missing ensures the indexer below finds it.
        If CivDoc.Styles.SurfaceStyles.Contains(SurStyBas) = False Then CivDoc.Styles.SurfaceStyles.Add(SurStyBas)
        Return CivDoc.Styles.SurfaceStyles(SurStyBas)

    End Function

    Public Function SurfaceSlopeLabelDictionary(ByVal CivDoc As CivilDocument) As Dictionary(Of String, ObjectId)

        Dim LabStyDic As New Dictionary(Of String, ObjectId)

        ' REF: Skip thru the SlopeLabelStyle collection and retrieve the Name and the ObjectId of each element in the collection
        For Each LabStyOid In CivDoc.Styles.LabelStyles.SurfaceLabelStyles.SlopeLabelStyles

            Dim LabSty As LabelStyle = LabStyOid.GetObject(OpenMode.ForRead)
            LabStyDic.Add(LabSty.Name, LabSty.ObjectId)

        Next

        Return LabStyDic

    End Function

    Public Function SiteName(ByVal ParObj As Parcel) As String

        Dim ParSit As String = ""

        ' Parent is read through late-bound COM on AcadObject, and the COM object is then mapped
        ' back to a managed Site. GetObject needs an open transaction.
        Dim CurSit As Object = ParObj.AcadObject.GetType.InvokeMember("Parent", BindingFlags.GetProperty, Nothing, ParObj.AcadObject, Nothing)
        Dim CurSitObj As Site = Autodesk.AutoCAD.DatabaseServices.DBObject.FromAcadObject(CurSit).GetObject(OpenMode.ForRead)
        ParSit = CurSitObj.Name

        Return ParSit

    End Function

    Public Function ExtractContoursAt(ByVal SurObj As Autodesk.Civil.DatabaseServices.Surface, ByVal UseElv As Double) As ObjectIdCollection

        ExtractContoursAt = New ObjectIdCollection

        ' Only TIN and grid surfaces are handled. Other surface types get an empty collection.
        If TypeOf SurObj Is TinSurface Then
            Dim TinSurObj As TinSurface = SurObj
            ExtractContoursAt = TinSurObj.ExtractContoursAt(UseElv)
        ElseIf TypeOf SurObj Is GridSurface Then
            Dim GrdSurObj As GridSurface = SurObj
            ExtractContoursAt = GrdSurObj.ExtractContoursAt(UseElv)
        End If

    End Function

    Public Function CreateFromFiles(ByVal CivDoc As CivilDocument,
                                    ByVal FilLst As List(Of String)) As ObjectId

        ' Grid spacing is 1.0 by 1.0 with orientation 0.0, and the surface name comes from
        ' DateTimeKey.
        Dim NewSurOid As ObjectId = GridSurface.Create(ActDbs(), DotNetSupp.GenDateTime.DateTimeKey, 1.0, 1.0, 0.0)

        ' Opening for write requires an open transaction. Files are added in list order, and an
        ' empty list leaves a surface with no DEM data.
        Dim NewSur As GridSurface = NewSurOid.GetObject(OpenMode.ForWrite)
        For Each DemFil In FilLst
            NewSur.DEMFilesDefinition.AddDEMFile(DemFil)
        Next

        CreateFromFiles = NewSurOid

    End Function

    Public Function ElevationAt(ByVal TinObj As TinSurface, ByVal ChkPnt As Point3d) As Double
        ' -32767.0 is returned when the point lies off the surface or the call rejects its
        ' arguments, so callers must test for it.
        ElevationAt = -32767.0
        Try
            ElevationAt = TinObj.FindElevationAtXY(ChkPnt.X, ChkPnt.Y)
        Catch Ex As Autodesk.Civil.PointNotOnEntityException
        Catch Ex As System.ArgumentException
        End Try
    End Function

    Public Function GetTrianglesBasic(ByVal TinObj As TinSurface) As List(Of Triangle)

        GetTrianglesBasic = New List(Of Triangle)

        ' Use the Triangles method to obtain a TinSurfaceTriangleCollection

        ' Then use a For Each loop to extract each triangle and the locations of
        ' its three vertices (vertex1’s location property, for example, allows us to
        ' obtain the x, y, z values for the triangle’s first vertex)
        For Each TriDlg As TinSurfaceTriangle In TinObj.Triangles
            GetTrianglesBasic.Add(New Triangle(TriDlg.Vertex1.Location, TriDlg.Vertex2.Location, TriDlg.Vertex3.Location, 0))
        Next TriDlg

    End Function

    Public Function GetTrianglesIndexed(ByVal TinObj As TinSurface) As List(Of Triangle)

        ' The idea is to create a list of points known as a vertex list. Then we will check the location of each point in the 
        ' triangle against all points in the vertex list, storing the index instaed of the point in our triangle list.

        Dim TriLst As New List(Of Triangle)
        Dim Pt1, Pt2, Pt3 As Point3d
        Dim Ndx1, Ndx2, Ndx3 As Int32
        Dim NewTri As Triangle

        ' Create a new list of points known as Vertex List
        Dim VerPntLst As New List(Of Point3d)
        ' BinarySearch below only works on a list sorted the same way as its comparer, so
        ' Point3dByXY and Compare3dByXY must order points identically.
        For Each VerTIn As TinSurfaceVertex In TinObj.Vertices
            VerPntLst.Add(VerTIn.Location)
        Next

        ' We sort the list to allow us to use a binary search, which is more efficient than the IndexOf method
        VerPntLst.Sort(AddressOf Point3dByXY)

        ' Define a comparer to use in the binary search
        Dim XYComp As New Compare3dByXY()

        ' Use the Triangles method to obtain a TinSurfaceTriangleCollection

        ' Then use a For Each loop to extract each triangle and the locations of
        ' its three vertices (vertex1’s location property, for example, allows us to
        ' obtain the x, y, z values for the triangle’s first vertex)
        For Each TmpTri As TinSurfaceTriangle In TinObj.Triangles

            ' We get each of the three vertices of the triangle
            Pt1 = TmpTri.Vertex1.Location
            Pt2 = TmpTri.Vertex2.Location
            Pt3 = TmpTri.Vertex3.Location

            ' Use the BinarySearch method to get the index of each of our points in the vertex list
            Ndx1 = VerPntLst.BinarySearch(Pt1, XYComp)
            Ndx2 = VerPntLst.BinarySearch(Pt2, XYComp)
            Ndx3 = VerPntLst.BinarySearch(Pt3, XYComp)

            ' BinarySearch will return a negative value if the item being searched for is not in the list
            ' If this happens, we use our input item to get its index with the IndexOf method
            ' Note that it would ALWAYS work this way, but it is less efficient to always use the IndexOf method
            If Ndx1 < 0 Then Ndx1 = VerPntLst.IndexOf(Pt1)
            ' If IndexOf also finds nothing it returns -1, and that value is stored in the
            ' triangle unchanged.
            If Ndx2 < 0 Then Ndx2 = VerPntLst.IndexOf(Pt2)
            If Ndx3 < 0 Then Ndx3 = VerPntLst.IndexOf(Pt3)

            ' Create the triangle and add it to the list
            NewTri = New Triangle(Pt1, Pt2, Pt3, Ndx1, Ndx2, Ndx3)
            ' Ndx values are positions in the sorted VerPntLst, not in the TinObj.Vertices order.
            ' When several vertices share an XY, BinarySearch may return any one of them.
            TriLst.Add(NewTri)
        Next TmpTri

        Return TriLst

    End Function

    Public Function Intersection(ByVal TinObj As TinSurface, ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Point3d

        Dim CurVec As Vector3d
        ' Point3d.Origin is returned when no intersection is found or the direction is rejected.
        Intersection = Point3d.Origin

        Try

            ' Get a vector filing from PriPnt to SecPnt, then normalize it to be used as a direction vector
            CurVec = PriPnt.GetVectorTo(SecPnt).GetNormal

            ' Remember that a point p = q + kz, define the point PriPnt as q and CurVec as z
            ' Get the intersection point by passing PriPnt as q (basePoint) and CurVec as z (direction)
            Intersection = TinObj.GetIntersectionPoint(PriPnt, CurVec)

        Catch ex As PointNotOnEntityException
            ' This exception will be thrown if the intersection point is not on the entity
        Catch ex As ArgumentException
            ' This exception will be thrown if the direction of the vector is parallel to the plane
        End Try

    End Function

    Public Function RectPoints(ByVal FrmObj As ViewFrame) As List(Of Point3d)

        Dim Pnts As New List(Of Point3d)

        Using TrsTmp As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

            Dim DbsObjCol As New DBObjectCollection
            FrmObj.Explode(DbsObjCol)

            If DbsObjCol.Count > 0 Then

                Using DbsBlk As BlockReference = DbsObjCol(0)
                    Dim DbsObjs As New DBObjectCollection
                    DbsBlk.Explode(DbsObjs)

                    For Each DbsEnt In DbsObjs
                        If TypeOf DbsEnt Is Polyline Then
                            Dim PolFrm As Polyline = DbsEnt
                            ' Each polyline found adds four points in the order vertex 3, 0, 1, 2,
                            ' so several polylines give several groups of four. Each one needs at
                            ' least four vertices or GetPoint2dAt throws.
                            Pnts.Add(SupExtPoint2d.To3D(PolFrm.GetPoint2dAt(3)))
                            Pnts.Add(SupExtPoint2d.To3D(PolFrm.GetPoint2dAt(0)))
                            Pnts.Add(SupExtPoint2d.To3D(PolFrm.GetPoint2dAt(1)))
                            Pnts.Add(SupExtPoint2d.To3D(PolFrm.GetPoint2dAt(2)))

                        End If
                        DbsEnt.Dispose()
                    Next
                End Using

            End If

            TrsTmp.Abort()
        End Using

        Return Pnts

    End Function

End Module
