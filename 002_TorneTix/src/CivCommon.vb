Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports DbObj = Autodesk.AutoCAD.DatabaseServices.DBObject
Imports ObjId = Autodesk.AutoCAD.DatabaseServices.ObjectId

Imports Microsoft.Win32
Imports System.Reflection.BindingFlags

Imports DotNetSupp

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices

Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

''' <summary>
''' Shared Civil 3D helpers. Most read objects through ObjectId.GetObject or the top transaction, so
''' callers must already have a transaction open.
''' </summary>
Public Module CivCommon

''' <summary>
''' A value in the form of String stores the name of a feature line style.
''' </summary>

Public Const SurStyBas As String = "Border Only"

''' <summary>
''' A value in the form of String stores feature line name.
''' </summary>

Public NewFeatureLineName As String = ""

    '==================================================================================================================================

   Function Address(ParObj As Parcel) As String
        Address = ""
    End Function   'End Address 


   Function TaxId(ParObj As Parcel) As String
        TaxId = ""
    End Function


#Region "Civil 3D Basics: CivilModule Extensions"

''' <summary>
''' Returns value in the form of String stores Civil 3D product prog ID.
''' </summary>

Function CivAppStr() As String

    ' The product's registry key holds a Release value. Its first two dot-separated parts form the
    ' suffix of the COM program ID, so the value must have at least two parts.
    Dim RegKey As String = HostApplicationServices.Current.MachineRegistryProductRootKey
    Dim BasKey As String
    Using ProKey As RegistryKey = Registry.LocalMachine.OpenSubKey(RegKey, False)
        BasKey = TryCast(ProKey.GetValue("Release"), String)
    End Using
    Dim AllVal As New List(Of String)(BasKey.Split("."c))

    CivAppStr = "AeccXUiLand.AeccApplication." & AllVal(0) & "." & AllVal(1)

End Function

''' <summary>
''' Returns value in the form of a list of offset feature lines ID.
''' </summary>
''' <param name="OfsOid">Entity object ID to be used for offset.</param>
''' <param name="PikPnt">Object pick point.</param>
''' <param name="OfsHor">Offset increment.</param>
''' <param name="OfsVer">Final offset distance.</param>
''' <returns>List(Of ObjectId)</returns>

Function Get3dOffsets(OfsOid As ObjId,
                      PikPnt As Point3d,
                      OfsHor As Double,
                      OfsVer As Double) _
                     As List(Of ObjId)

    Dim OfsLst As New List(Of ObjId)

    ' Command echo is turned off so the scripted prompts do not print while the command runs.
    Acad.SetSystemVariable("CMDECHO", 0)

    ' The last object ID is captured before the command runs. That way only objects the command
    ' creates after this point are collected below.
    Dim LasOid As ObjId = SupExtDataBase.LastObjectId(SupExtDataBase.ActDbs)
    Dim UsrCmd As String = "_OFFSETFEATURE"

    ' The command reads these values in order, one per prompt. Reordering them sends an answer to
    ' the wrong prompt. The codes are AutoCAD result types: 5005 string, 5001 real, 5006 entity
    ' name, 5009 3D point.
    Using OblBuf As New ResultBuffer
        OblBuf.Add(New TypedValue(5005, UsrCmd))
        OblBuf.Add(New TypedValue(5001, OfsHor))
        OblBuf.Add(New TypedValue(5006, OfsOid))
        OblBuf.Add(New TypedValue(5009, PikPnt))
        OblBuf.Add(New TypedValue(5001, OfsVer))
        ' The closing empty string acts as Enter and ends the command.
        OblBuf.Add(New TypedValue(5005, ""))
        ' -5001 is the AutoCAD error result code. On failure a message is echoed, but whatever
        ' objects did get created are still collected.
        If SupExtEditor.RunCommand(OblBuf) = -5001 Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Command Execution Failed !!!", True)
        End If
    End Using

    ' Only new objects matching the "GRADING" filter are returned, so any other objects the
    ' command creates are left out.
    Dim AllOfs As List(Of ObjId) = SupExtDataBase.NewObjectIds(SupExtDataBase.ActDbs, LasOid,
                                                               New List(Of String) From {"GRADING"})

    For Each NewOid As ObjId In AllOfs
        OfsLst.Add(NewOid)
    Next

    Acad.SetSystemVariable("CMDECHO", 1)

    Return OfsLst

End Function

''' <summary>
''' Returns value in the form of String stores text string, it's upper left point, and rotation.
''' </summary>
''' <param name="LabObj">Central label object.</param>
''' <returns>Tuple(Of String, Point3d, Double)</returns>

Function AeccLabelInfo(LabObj As Object) As Tuple(Of String, Point3d, Double)

    AeccLabelInfo = Nothing

    Dim LabGrp As New DBObjectCollection

    ' LabObj is late bound, so Explode is resolved at run time. The label explodes to a block
    ' reference, which is exploded again to reach its text.
    LabObj.Explode(LabGrp)

    ' Returns Nothing when the label explodes to nothing, and also when the block holds no MText.
    If Not LabGrp.Count > 0 Then Exit Function

    Using LabBlk As BlockReference = CType(LabGrp(0), BlockReference)

        Dim AllObj As New DBObjectCollection

        LabBlk.Explode(AllObj)

        For Each Obj As Object In AllObj

            ' If the block holds several MText objects, the last one wins.
            If TypeOf Obj Is MText Then

                Using MtObj As MText = CType(Obj, MText)

                    Dim LabVal As String = MtObj.Text
                    ' The point returned is the centroid of the text boundary, whatever the
                    ' summary says.
                    Dim UplPnt As Point3d = SupExtPoint3d.Centroid(SupExtText.Boundary(MtObj),
                                                                   SupExtPoint3d.CentroidMethod.Standard)
                    Dim UplRot As Double = MtObj.Rotation

                    AeccLabelInfo = Tuple.Create(LabVal, UplPnt, UplRot)

                End Using

            End If

            Call Obj.Dispose

        Next Obj

    End Using

End Function

''' <summary>
''' Returns value in the form of String stores central label text string.
''' </summary>
''' <param name="LabObj">Central label object.</param>
''' <returns>String</returns>

Function AeccLabelText(LabObj As Object) As String

    AeccLabelText = ""

    Dim LabGrp As New DBObjectCollection

    LabObj.Explode(LabGrp)

    If Not LabGrp.Count > 0 Then Exit Function

    Using LabBlk As BlockReference = CType(LabGrp(0), BlockReference)

        Dim AllObj As New DBObjectCollection

        LabBlk.Explode(AllObj)

        For Each Obj As Object In AllObj

            ' Only the last MText's plain text is kept. The result is empty if there is none.
            If TypeOf Obj Is MText Then AeccLabelText = CType(Obj, MText).Text

            Call Obj.Dispose

        Next Obj

    End Using

End Function

#End Region

#Region "Civil 3D Basics: Civil3DModule Extensions"

''' <summary>
''' Returns value in the form of ObjectId for the catchment surface added based on point list.
''' </summary>
''' <param name="CatNam">Surface name.</param>
''' <param name="PntLst">Import point list.</param>
''' <param name="SurOid">Catchment Surface traget refernece.</param>
''' <returns>ObjectI</returns>

Function CatchmentAdd(CatNam As String,
                      PntLst As List(Of Point3d),
                      SurOid As ObjId) _
                     As ObjId
    CatchmentAdd = ObjId.Null
End Function

''' <summary>
''' Returns value in the form of ObjectId of the site with the given name, created when missing.
''' </summary>
''' <param name="CivDoc">Active drawing.</param>
''' <param name="SitNam">Object to become parcel parent.</param>
''' <returns>ObjectI</returns>

Function AddSite(CivDoc As CivilDocument, SitNam As String) As ObjId

    AddSite = ObjId.Null

    ' An invalid name returns ObjId.Null and creates nothing.
    If GenStrings.IsValid(SitNam) Then

        For Each SitOid As ObjId In CivDoc.GetSiteIds

            Dim SitObj As Site = CType(SitOid.GetObject(OpenMode.ForRead), Site)

            ' Names are compared without regard to case, so an existing "Main" site is reused for
            ' a request for "MAIN".
            If SitObj.Name.ToUpper = SitNam.ToUpper Then

                AddSite = SitOid

                Exit For

            End If

        Next SitOid

        If Not AddSite.IsValid Then

            AddSite = Site.Create(CivDoc, SitNam)

        End If

    End If

End Function

''' <summary>
''' Returns value in the form of String stores note label text information.
''' </summary>
''' <param name="CivDoc">Active drawing.</param>
''' <returns>List(Of PntLabType)</returns>

Function NoteLabels(CivDoc As CivilDocument) As List(Of SupExtEditor.PntLabType)

    Dim LabLst As New List(Of SupExtEditor.PntLabType)

    Dim NotOid As ObjectIdCollection = CivDoc.GetNoteLabelIds

    If NotOid.Count > 0 Then

        For Each Oid As ObjId In NotOid

            Dim NotLab As NoteLabel = CType(Oid.GetObject(OpenMode.ForRead), NoteLabel)
            Dim LabTyp As New SupExtEditor.PntLabType With {.PntLoc = NotLab.AnchorInfo.Location,
                                                            .LabStr = ""}
            Dim AllObj As New DBObjectCollection

            NotLab.Explode(AllObj)

            ' A note label that explodes to nothing is left out of the list entirely.
            If AllObj.Count > 0 Then

                Using LabBlk As BlockReference = CType(AllObj(0), BlockReference)

                    Dim AllMtx As New DBObjectCollection

                    LabBlk.Explode(AllMtx)

                    Dim LabTxt As String = ""

                    For Each BlkObj As Object In AllMtx

                        If TypeOf BlkObj Is MText Then

                            LabTxt = CType(BlkObj, MText).Text
                            ' Each MText piece is trimmed and line breaks become spaces. Pieces
                            ' are then joined with no separator.
                            LabTxt = GenStrings.StripDouble(LabTxt).Trim.Replace(vbCrLf, " ")
                            LabTyp.LabStr &= LabTxt

                        End If

                        Call BlkObj.Dispose

                    Next BlkObj

                End Using

                LabTyp.LabStr = LabTyp.LabStr.Trim

                LabLst.Add(LabTyp)

            End If

        Next Oid

    End If

    Return LabLst

End Function

''' <summary>
''' Returns text string value in the form of a report label.
''' </summary>

Function TextString(NotObj As NoteLabel) As String

    TextString = ""

    Using AppTrn As Transaction = SupExtDataBase.ActDbs.TransactionManager.StartTransaction

        Dim AllObj As New DBObjectCollection

        NotObj.Explode(AllObj)

        If AllObj.Count > 0 Then

            Using LabBlk As BlockReference = CType(AllObj(0), BlockReference)

                Dim AllMtx As New DBObjectCollection

                LabBlk.Explode(AllMtx)

                Dim LabTxt As String = ""

                For Each BlkObj As Object In AllMtx

                    If TypeOf BlkObj Is MText Then

                        ' Contents keeps MText formatting codes, unlike Text used in NoteLabels.
                        ' The two functions can therefore return different strings for the same
                        ' label.
                        LabTxt = CType(BlkObj, MText).Contents

                        LabTxt = GenStrings.StripDouble(LabTxt).Trim.Replace(vbCrLf, " ")

                        TextString &= LabTxt

                    End If

                    Call BlkObj.Dispose

                Next BlkObj

            End Using

        End If

        Call AppTrn.Abort

    End Using

    TextString = TextString.Trim

End Function

''' <summary>
''' Returns value in the form of dictionary with parcel name and object ID.
''' </summary>
''' <param name="CivDoc">Active drawing.</param>
''' <returns>Dictionary(Of String, ObjectId)</returns>

Function ParcelstyleDictionary(CivDoc As CivilDocument) As Dictionary(Of String, ObjectId)

    Dim LayDic As New Dictionary(Of String, ObjectId)

    ' This needs an open top transaction, or the lookup below has nothing to read through.
    ' Dictionary.Add throws if two styles share a name, and the keys are case-sensitive.
    Dim AppTrn As Transaction = Acad.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction

    For Each ParOid As ObjId In CivDoc.Styles.ParcelStyles

        Dim ParObj As ParcelStyle = CType(AppTrn.GetObject(ParOid, OpenMode.ForRead), ParcelStyle)

        LayDic.Add(ParObj.Name, ParObj.ObjectId)

    Next ParOid

    Return LayDic

End Function

''' <summary>
''' Returns value in the form of String stores parcel style name.
''' </summary>
''' <param name="CivDoc">Active drawing.</param>
''' <returns>String</returns>

Function ParcelstyleBasic(CivDoc As CivilDocument) As String
    ' Creates "Border Only" if missing, then returns that fixed name. The same name is shared with
    ' the surface style helpers.
    Call ParcelstyleBasicId(CivDoc)
    Return SurStyBas
End Function

''' <summary>
''' Returns value in the form of ObjectId stores basic parcel style.
''' </summary>
''' <param name="CivDoc">Active drawing.</param>
'''<returns>ObjectI</returns>

Function ParcelstyleBasicId(CivDoc As CivilDocument) As ObjId

    ' A missing style is added with default settings, so repeated calls never create duplicates.
    If CivDoc.Styles.ParcelStyles.Contains(SurStyBas) = False Then
        CivDoc.Styles.ParcelStyles.Add(SurStyBas)
    End If

    ParcelstyleBasicId = CivDoc.Styles.ParcelStyles(SurStyBas)

End Function


''' <summary>
''' Returns value in the form of dictionary with point label object ID and its corresponding name.
''' </summary>
''' <param name="CivDoc">Active drawing.</param>
''' <returns>Dictionary(Of ObjectId, String)</returns>

Function PointLabelDictionary(CivDoc As CivilDocument) As Dictionary(Of ObjId, String)

    PointLabelDictionary = New Dictionary(Of ObjId, String)

    For Each LabOid As ObjId In CivDoc.Styles.LabelStyles.PointLabelStyles.LabelStyles

        Dim LabSty As LabelStyle = CType(LabOid.GetObject(OpenMode.ForRead), LabelStyle)

        PointLabelDictionary.Add(LabOid, LabSty.Name)

    Next LabOid

End Function

''' <summary>
''' Returns value in the form of case-insensitive dictionary with point label name and its corresponding object ID.
''' </summary>
''' <param name="CivDoc">Active drawing.</param>
''' <returns>Dictionary(Of String, ObjectId)</returns>

Function PointLabelReference(CivDoc As CivilDocument) As Dictionary(Of String, ObjId)

    ' Keys ignore case, so two style names differing only in case would make Add throw.
    PointLabelReference = New Dictionary(Of String, ObjId)(StringComparer.OrdinalIgnoreCase)

    For Each LabOid As ObjId In CivDoc.Styles.LabelStyles.PointLabelStyles.LabelStyles

        Dim LabSty As LabelStyle = CType(LabOid.GetObject(OpenMode.ForRead), LabelStyle)

        PointLabelReference.Add(LabSty.Name, LabOid)

    Next LabOid

End Function

''' <summary>
''' Returns value in the form of dictionary with point style object ID and it's corresponding name.
''' </summary>
''' <param name="CivDoc">Active drawing.</param>
''' <returns>Dictionary(Of ObjectId, String)</returns>

Function PointStyleDictionary(CivDoc As CivilDocument) As Dictionary(Of ObjId, String)

    PointStyleDictionary = New Dictionary(Of ObjId, String)

    For Each StyOid As ObjId In CivDoc.Styles.PointStyles

        Dim PntSty As PointStyle = CType(StyOid.GetObject(OpenMode.ForRead), PointStyle)

        PointStyleDictionary.Add(StyOid, PntSty.Name)

    Next StyOid

End Function

''' <summary>
''' Returns value in the form of dictionary with point style name and it's corresponding object ID.
''' </summary>
''' <param name="CivDoc">Active drawing.</param>
''' <returns>Dictionary(Of String, ObjectId)</returns>

Function PointStyleReference(CivDoc As CivilDocument) As Dictionary(Of String, ObjId)

    PointStyleReference = New Dictionary(Of String, ObjId)(StringComparer.OrdinalIgnoreCase)

    For Each StyOid As ObjId In CivDoc.Styles.PointStyles

        Dim PntSty As PointStyle = CType(StyOid.GetObject(OpenMode.ForRead), PointStyle)

        PointStyleReference.Add(PntSty.Name, StyOid)

    Next StyOid

End Function

''' <summary>
''' Returns value in the form of dictionary with site name and its corresponding object ID.
''' </summary>
''' <param name="CivDoc">Active drawing.</param>
''' <returns>Dictionary(Of String, ObjectId)</returns>

Function SiteDictionary(CivDoc As CivilDocument) As Dictionary(Of String, ObjId)

    Dim SitDic As New Dictionary(Of String, ObjId)

    Dim AppTrn As Transaction = Acad.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction

    For Each SitOid As ObjId In CivDoc.GetSiteIds

        Dim SitObj As Site = CType(AppTrn.GetObject(SitOid, OpenMode.ForRead), Site)

        ' A site is skipped if its name starts with "{" or ends with "}". For example, "{A" and
        ' "A}" are both left out.
        If SitObj.Name.StartsWith("{") = False AndAlso SitObj.Name.EndsWith("}") = False Then

            SitDic.Add(SitObj.Name, SitObj.ObjectId)

        End If

    Next SitOid

    Return SitDic

End Function


''' <summary>
''' Returns value in the form of dictionary with surface style name and it's corresponding object ID.
''' </summary>
''' <param name="CivDoc">Active drawing.</param>
'''<returns>Dictionary(Of String, ObjectId)</returns>

Function SurfaceStyleDictionary(CivDoc As CivilDocument) As Dictionary(Of String, ObjId)

    SurfaceStyleDictionary = New Dictionary(Of String, ObjId)

    Dim AppTrn As Transaction = Acad.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction

    For Each SurOid As ObjId In CivDoc.Styles.SurfaceStyles

        Dim SurSty As SurfaceStyle = DirectCast(AppTrn.GetObject(SurOid, OpenMode.ForRead), SurfaceStyle)

        SurfaceStyleDictionary.Add(SurSty.Name, SurSty.ObjectId)

    Next SurOid

End Function

''' <summary>
''' Returns value in the form of String stores basic surface style.
''' </summary>
''' <param name="CivDoc">Active drawing.</param>
''' <returns>String</returns>

Function SurfaceStyleBasic(CivDoc As CivilDocument) As String
    Call SurfaceStyleBasicId(CivDoc)
    Return SurStyBas
End Function

''' <summary>
''' Returns value in the form of ObjectId stores basic surface style.
''' </summary>
''' <param name="CivDoc">Active drawing.</param>
'''<returns>ObjectI</returns>

Function SurfaceStyleBasicId(CivDoc As CivilDocument) As ObjId

    ' Same rule as ParcelstyleBasicId: the style is created on first use and looked up by name
    ' afterwards.
    If CivDoc.Styles.SurfaceStyles.Contains(SurStyBas) = False Then
        CivDoc.Styles.SurfaceStyles.Add(SurStyBas)
    End If

    SurfaceStyleBasicId = CivDoc.Styles.SurfaceStyles(SurStyBas)

End Function

''' <summary>
''' Returns value in the form of dictionay with surface slope and object ID stored as key stores surface slope label style.
''' </summary>
''' <param name="CivDoc">Active drawing.></param>
''' <returns>Dictionary(Of String, ObjectId)</returns>

Function SurfaceSlopeLabelDictionary(CivDoc As CivilDocument) As Dictionary(Of String, ObjectID)

    SurfaceSlopeLabelDictionary = New Dictionary(Of String, ObjectId)

    For Each LabOid As ObjId In CivDoc.Styles.LabelStyles.SurfaceLabelStyles.SlopeLabelStyles

        Dim SloSty As LabelStyle = CType(LabOid.GetObject(OpenMode.ForRead), LabelStyle)
        SurfaceSlopeLabelDictionary.Add(SloSty.Name, SloSty.ObjectId)

    Next LabOid

End Function

''' <summary>
''' Returns value in the form of String stores name of the site object used for parcel parent.
''' </summary>
''' <param name="ParObj">Active parcel object.</param>
''' <returns>String</returns>

Function SiteName(ParObj As Parcel) As String

    ' The parcel's parent is read from its COM object through reflection and then converted back
    ' to a database object.
    Dim ParSit As Site = CType(DbObj.FromAcadObject(ParObj.AcadObject.GetType().InvokeMember("Parent", GetProperty,
                                Nothing, ParObj.AcadObject, Nothing)).GetObject(OpenMode.ForRead), Site)

    Return ParSit.Name

End Function

''' <summary>
''' Extracts contours at given distance from the surface.
''' </summary>
''' <param name="SurObj">Civil 3D surface object.</param>
''' <param name="UseElv">Elevation of the contour to be created from the source surface.</param>
''' <returns>ObjectIdCollection</returns>
''' <remarks>No result if a surface type is other than Civil 3D TIN or Grid Surface.</remarks>

Function ExtractContoursAt(SurObj As Autodesk.Civil.DatabaseServices.Surface,
                           UseElv As Double) _
                          As ObjectIdCollection

    ' Surfaces other than TIN and grid return this empty collection.
    ExtractContoursAt = New ObjectIdCollection

    If TypeOf SurObj Is TinSurface Then

        ExtractContoursAt = CType(SurObj, TinSurface).ExtractContoursAt(UseElv)

    ElseIf TypeOf SurObj Is GridSurface Then

        ExtractContoursAt = CType(SurObj, GridSurface).ExtractContoursAt(UseElv)

    End If

End Function

''' <summary>
''' Create a grid surface from a collection of grid files.
''' </summary>
''' <param name="FilLst">List of grid file names.</param>
''' <returns>ObjectId</returns>

Function CreateFromFiles(CivDoc As CivilDocument, FilLst As List(Of String)) As ObjId

    ' The grid is created with spacing 1 by 1 and orientation 0, named by GenDateTime.DateTimeKey.
    ' DEM files are then added in list order.
    CreateFromFiles = GridSurface.Create(SupExtDataBase.ActDbs, GenDateTime.DateTimeKey, 1, 1, 0)
    Dim GrdObj As GridSurface = CType(CreateFromFiles.GetObject(OpenMode.ForWrite), GridSurface)

    For Each GrdFil As String In FilLst
        GrdObj.DEMFilesDefinition.AddDEMFile(GrdFil)
    Next GrdFil

End Function

''' <summary>
''' Returns value in the form of double stores value in the form of single precision between TIN elevation and vertical distance to the surface draped point.
''' </summary>
''' <param name="TinObj">Civil 3D TIN Surface.</param>
''' <param name="ChkPnt">Test point.</param>
''' <returns>Double</returns>

Function ElevationAt(TinObj As TinSurface,
                     ChkPnt As Point3d) _
                    As Double

    ' -32767 is returned unchanged when the point lies off the surface or the arguments are
    ' rejected. Callers must test for it.
    ElevationAt = -32767

    Try

        ElevationAt = TinObj.FindElevationAtXY(ChkPnt.X, ChkPnt.Y)

    Catch ex0 As Autodesk.Civil.PointNotOnEntityException

    Catch ex1 As System.ArgumentException

    End Try

End Function

''' <summary>
''' Returns value in the form of a list of triangles from drawing's TIN surface.
''' </summary>
''' <param name="TinObj">Civil 3D TIN Surface object.</param>
''' <returns>List(Of Triangle)</returns>

Function GetTrianglesBasic(TinObj As TinSurface) As List(Of Triangle)

    Dim AllTri As New List(Of Triangle)

    For Each TriObj As TinSurfaceTriangle In TinObj.Triangles
        AllTri.Add(New Triangle(TriObj.Vertex1.Location, TriObj.Vertex2.Location, TriObj.Vertex3.Location, 0))
    Next TriObj

    Return AllTri

End Function

''' <summary>
''' Returns value in the form of a list of triangles from drawing's TIN surface with point index added.
''' </summary>
''' <param name="TinObj">Civil 3D TIN Surface object.</param>
''' <returns>List(Of Triangle)</returns>

Function GetTrianglesIndexed(TinObj As TinSurface) As List(Of Triangle)

    Dim AllTri As New List(Of Triangle)

    Dim AllPnt As New List(Of Point3d)
    Dim AllVrt As TinSurfaceVertexCollection = TinObj.Vertices
    For Each VrtObj As TinSurfaceVertex In AllVrt
        AllPnt.Add(VrtObj.Location)
    Next VrtObj

    AllPnt.Sort(AddressOf SupExtPoint3d.Point3dByXY)

    Dim ZD3 As Compare3dByXY = New Compare3dByXY

    Dim AllTin As TinSurfaceTriangleCollection = TinObj.Triangles

    For Each TriObj As TinSurfaceTriangle In AllTin

        Dim PntVrt1 As Point3d = TriObj.Vertex1.Location
        Dim PntVrt2 As Point3d = TriObj.Vertex2.Location
        Dim PntVrt3 As Point3d = TriObj.Vertex3.Location

        ' A binary search is only valid because AllPnt was sorted by XY above. Compare3dByXY must
        ' order points the same way as Point3dByXY, or matches will be missed.
        Dim PntIdx1 As Integer = AllPnt.BinarySearch(PntVrt1, ZD3)
        Dim PntIdx2 As Integer = AllPnt.BinarySearch(PntVrt2, ZD3)
        Dim PntIdx3 As Integer = AllPnt.BinarySearch(PntVrt3, ZD3)

        ' If the binary search misses, a linear exact-equality search is used instead. That can
        ' still return -1. Indices refer to positions in the sorted list, not to the surface's own
        ' vertex order.
        If PntIdx1 < 0 Then PntIdx1 = AllPnt.IndexOf(PntVrt1)
        If PntIdx2 < 0 Then PntIdx2 = AllPnt.IndexOf(PntVrt2)
        If PntIdx3 < 0 Then PntIdx3 = AllPnt.IndexOf(PntVrt3)

        Dim TriTin As New Triangle(PntVrt1, PntVrt2, PntVrt3, PntIdx1, PntIdx2, PntIdx3)

        AllTri.Add(TriTin)

    Next TriObj

    Return AllTri

End Function

''' <summary>
''' Returns value in the form of Point3D stores the intersection point between surface and line.
''' </summary>
''' <param name="TinObj">Civil 3D TIN Surface.</param>
''' <param name="PriPnt">First line point.</param>
''' <param name="SecPnt">Secondh line point.</param>
''' <returns>Point3D</returns>

Public Function Intersection(TinObj As TinSurface,
                             PriPnt As Point3d,
                             SecPnt As Point3d) _
                            As Point3d

    ' Point3d.Origin is returned when no intersection is found. A real hit at the origin looks the
    ' same.
    Intersection = Point3d.Origin

    Try

        ' The direction runs from PriPnt toward SecPnt and is normalized before the surface is
        ' queried.
        Dim UseVec As Vector3d = PriPnt.GetVectorTo(SecPnt).GetNormal
        Intersection = TinObj.GetIntersectionPoint(PriPnt, UseVec)

    Catch ex0 As Autodesk.Civil.PointNotOnEntityException

    Catch ex1 As System.ArgumentException

    End Try

End Function

''' <summary>
''' Returns value in the form of Point3d collection stores start from lower left, VIUA Table Box top point then clockwise.
''' </summary>
''' <param name="FrmObj">VIUA Table Box View Frame.</param>
''' <returns>List(Of Point3d)</returns>

Function RectPoints(FrmObj As ViewFrame) As List(Of Point3d)

    RectPoints = New List(Of Point3d)

    Using AppTrn As Transaction = SupExtDataBase.ActDbs.TransactionManager.StartTransaction

        Dim AllObj As New DBObjectCollection

        FrmObj.Explode(AllObj)

        If AllObj.Count > 0 Then

            Using FrmBlk As BlockReference = CType(AllObj(0), BlockReference)

                Dim AllBlk As New DBObjectCollection

                FrmBlk.Explode(AllBlk)

                For Each BlkGet As Object In AllBlk

                    If TypeOf BlkGet Is Polyline Then

                        Dim PolObj As Polyline = CType(BlkGet, Polyline)

                        ' The corners are added starting at vertex 3, then 0, 1 and 2. The
                        ' polyline needs at least four vertices. Each polyline found adds four
                        ' points, so the list length is a multiple of four.
                        RectPoints.Add(PolObj.GetPoint2dAt(3).To3D)
                        RectPoints.Add(PolObj.GetPoint2dAt(0).To3D)
                        RectPoints.Add(PolObj.GetPoint2dAt(1).To3D)
                        RectPoints.Add(PolObj.GetPoint2dAt(2).To3D)

                    End If

                    Call BlkGet.Dispose

                Next BlkGet

            End Using

        End If

        ' Aborting is enough here because nothing is written. The exploded objects are not in the
        ' database and are disposed one by one.
        Call AppTrn.Abort

    End Using

End Function


#End Region

End Module
