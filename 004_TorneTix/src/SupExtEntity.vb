' Collects helper routines that read and change AutoCAD and Civil 3D entities: annotation text,
' area and elevation, reflected property lists, splitting and copying curves, XData and Xrecord
' storage, extents, closure tests, colour and linetype resolution, and sampled point lists. Most
' routines open related objects through ObjectId.GetObject, so a transaction must already be
' running on the entity's database. Break and XdataSet use the database's top transaction, Area2D
' and SetExtended add new objects through SupExtEditor.ActTrn, and BreakupAll starts and commits
' its own. Points dispatches on the runtime type name and calls itself on temporary polylines,
' arcs and circles that it builds for Mline, Catchment, Pipe and Structure objects.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Drawing
Imports System.Reflection
Imports DotNetSupp
Imports CivilDb = Autodesk.Civil.DatabaseServices

Public Module SupExtEntity
#Region "Attributes/Annotation Text"

    ''' <summary>
    ''' Comma-separated DXF type names of the annotation kinds, in the form that an entity-type
    ''' selection filter accepts as one value.
    ''' </summary>
    Public Const AnnFltStr As String = "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE"

    ''' <summary>
    ''' Limits an entity prompt to dimensions, leaders, multileaders, MText and single-line text,
    ''' passing the exact-match flag for each class. AutoCAD requires SetRejectMessage to be called
    ''' on the options before AddAllowedClass, so the caller must set it before calling this.
    ''' </summary>
    Public Sub AddAllowed(ByRef SelOpt As PromptEntityOptions)

        SelOpt.AddAllowedClass(GetType(Dimension), True)
        SelOpt.AddAllowedClass(GetType(Leader), True)
        SelOpt.AddAllowedClass(GetType(MLeader), True)
        SelOpt.AddAllowedClass(GetType(MText), True)
        SelOpt.AddAllowedClass(GetType(DBText), True)

    End Sub

    ''' <summary>
    ''' The type tests cover every kind that GetText and SetText handle. They also accept attribute
    ''' references and feature control frames, which AddAllowed does not offer at a prompt.
    ''' </summary>
    Public Function HasText(AnnEnt As Entity) As Boolean

        If TypeOf AnnEnt Is AttributeReference Then Return True
        If TypeOf AnnEnt Is Dimension Then Return True
        If TypeOf AnnEnt Is Leader Then Return True
        If TypeOf AnnEnt Is MText Then Return True
        If TypeOf AnnEnt Is DBText Then Return True
        If TypeOf AnnEnt Is FeatureControlFrame Then Return True
        If TypeOf AnnEnt Is MLeader Then Return True

        Return False

    End Function

    ''' <summary>
    ''' IncCod chooses between MText Contents, which keeps inline formatting codes, and Text, which
    ''' strips them. The flag only matters for MText, MText attributes, leader annotations and
    ''' multileaders. Any type that is not handled returns an empty string.
    ''' </summary>
    Public Function GetText(AnnEnt As Entity, Optional IncCod As Boolean = True) As String

        GetText = ""

        ' AttributeReference derives from DBText, so it must be tested before the DBText branch
        ' below. Otherwise an attribute would be read through TextString and the MText attribute
        ' case would never be reached.
        If TypeOf AnnEnt Is AttributeReference Then
            With DirectCast(AnnEnt, AttributeReference)
                If .IsMTextAttribute Then
                    With .MTextAttribute
                        GetText = IIf(IncCod, .Contents, .Text)
                    End With
                Else
                    GetText = .TextString
                End If
            End With
        ElseIf TypeOf AnnEnt Is Dimension Then
            With DirectCast(AnnEnt, Dimension)
                ' DimensionText is the override string, so an empty result means the dimension
                ' shows its measured value.
                GetText = .DimensionText
            End With
        Else
            If TypeOf AnnEnt Is Leader Then
                With DirectCast(AnnEnt, Leader)
                    ' The leader's annotation is a separate database object, so it is opened
                    ' through its id. This needs an active transaction, and a leader with no
                    ' annotation returns an empty string.
                    Dim OleOid As ObjectId = .Annotation
                    If OleOid.IsValid Then
                        With DirectCast(.Annotation.GetObject(OpenMode.ForRead), MText)
                            GetText = IIf(IncCod, .Contents, .Text)
                        End With
                    End If
                End With
            ElseIf TypeOf AnnEnt Is MText Then
                With DirectCast(AnnEnt, MText)
                    GetText = IIf(IncCod, .Contents, .Text)
                End With
            ElseIf TypeOf AnnEnt Is DBText Then
                With DirectCast(AnnEnt, DBText)
                    GetText = .TextString
                End With
            ElseIf TypeOf AnnEnt Is FeatureControlFrame Then
                With DirectCast(AnnEnt, FeatureControlFrame)
                    GetText = .Text
                End With
            ElseIf TypeOf AnnEnt Is MLeader Then
                With DirectCast(AnnEnt, MLeader)
                    If .MText IsNot Nothing Then GetText = IIf(IncCod, .MText.Contents, .MText.Text)
                End With
            End If
        End If

    End Function

    ''' <summary>
    ''' Mirrors GetText type by type, writing TxtStr to the same property that GetText reads. TxtStr
    ''' may carry MText formatting codes wherever Contents is set. The entity must already be open
    ''' for write, except for a leader, whose annotation is opened for write here. Types that are
    ''' not handled are left unchanged.
    ''' </summary>
    Public Sub SetText(ByRef AnnEnt As Entity, TxtStr As String)

        If TypeOf AnnEnt Is AttributeReference Then
            With DirectCast(AnnEnt, AttributeReference)
                If .IsMTextAttribute Then
                    ' The MText attribute is taken out, edited, assigned back, and
                    ' UpdateMTextAttribute is called so that the attribute regenerates from the
                    ' new contents.
                    Dim AttTxt As MText = .MTextAttribute
                    AttTxt.Contents = TxtStr
                    .MTextAttribute = AttTxt
                    .UpdateMTextAttribute()
                Else
                    .TextString = TxtStr
                End If
            End With
        ElseIf TypeOf AnnEnt Is Dimension Then
            With DirectCast(AnnEnt, Dimension)
                .DimensionText = TxtStr
            End With
        Else
            If TypeOf AnnEnt Is Leader Then

                With DirectCast(AnnEnt, Leader)
                    If .Annotation.IsValid Then
                        Dim OleTxt As MText = .Annotation.GetObject(OpenMode.ForWrite)
                        OleTxt.Contents = TxtStr
                    End If
                End With

            ElseIf TypeOf AnnEnt Is MText Then
                With DirectCast(AnnEnt, MText)
                    .Contents = TxtStr
                End With
            ElseIf TypeOf AnnEnt Is DBText Then
                With DirectCast(AnnEnt, DBText)
                    .TextString = TxtStr
                End With
            ElseIf TypeOf AnnEnt Is FeatureControlFrame Then
                With DirectCast(AnnEnt, FeatureControlFrame)
                    .Text = TxtStr
                End With
            ElseIf TypeOf AnnEnt Is MLeader Then
                With DirectCast(AnnEnt, MLeader)
                    ' The multileader's MText is read, changed and assigned back, so the new
                    ' contents are written into the multileader.
                    Dim MldTxt As MText = .MText
                    MldTxt.Contents = TxtStr
                    .MText = MldTxt
                End With
            End If
        End If

    End Sub

#End Region
#Region "Properties"

    ''' <summary>
    ''' Chooses the method by the DXF class name of the entity's ObjectId, so the entity must be
    ''' database-resident. Regions and splines return their Area as is. The three polyline classes
    ''' return Area only when closed and 0 when open. A hatch is measured through a field.
    ''' Catchments and all other classes return 0.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Area2D(ChkEnt As Entity) As Double

        Area2D = 0.0

        Dim EntIdn As ObjectId = ChkEnt.ObjectId
        Dim ClsNam As String = EntIdn.ObjectClass.Name

        If ClsNam = "AeccCatchment" Then

        ElseIf ClsNam = "AcDbHatch" Then

            ' The hatch area is read by placing a temporary MText whose field refers to the
            ' hatch's Area property, evaluating that field and parsing the text it produces. The
            ' MText is appended to the current space and added to SupExtEditor.ActTrn, so a
            ' transaction must be open.
            Using OlePnt As New MText

                EntIdn = SupExtDatabase.ActDbs.CurrentSpaceId

                Dim CurSpc As BlockTableRecord =
                    EntIdn.GetObject(OpenMode.ForWrite)

                EntIdn = ChkEnt.ObjectId

                ' ObjectId.ToString gives the id in parentheses, for example "(2128654848)".
                ' Stripping the parentheses leaves the bare number that the _ObjId field code
                ' expects.
                Dim PrpObjId As String =
                    EntIdn.ToString().Replace("(", "").Replace(")", "")

                OlePnt.Contents = "%<\AcObjProp Object(%<\_ObjId " & PrpObjId & ">%).Area>%"

                ' The field text only gets an extension dictionary and a Field object once the
                ' MText is in the database. For this reason the MText is appended before the
                ' dictionaries are read.
                CurSpc.AppendEntity(OlePnt)

                SupExtEditor.ActTrn.AddNewlyCreatedDBObject(OlePnt, True)

                EntIdn = OlePnt.ExtensionDictionary
                Dim RacDic As DBDictionary = EntIdn.GetObject(OpenMode.ForRead)

                ' Fields of an MText are kept under the ACAD_FIELD entry of its extension
                ' dictionary, and the text field sits under the key TEXT.
                EntIdn = RacDic.GetAt("ACAD_FIELD")
                Dim AcdDic As DBDictionary = EntIdn.GetObject(OpenMode.ForRead)

                EntIdn = AcdDic.GetAt("TEXT")
                Dim TxtFld As Field = EntIdn.GetObject(OpenMode.ForWrite)

                TxtFld.Evaluate()

                ' Evaluate writes the formatted value into Contents. Only text that VB's IsNumeric
                ' accepts is converted, otherwise the result stays 0, and the temporary MText is
                ' erased either way.
                If IsNumeric(OlePnt.Contents) Then Area2D = CType(OlePnt.Contents, Double)
                OlePnt.Erase()

            End Using

        ElseIf ClsNam = "AcDbRegion" Then

            Dim RegEnt As Autodesk.AutoCAD.DatabaseServices.Region = ChkEnt

            Area2D = RegEnt.Area

        ElseIf ClsNam = "AcDbPolyline" Then

            Dim PlyLin As Polyline = ChkEnt

            If PlyLin.Closed Then Area2D = PlyLin.Area

        ElseIf ClsNam = "AcDb2dPolyline" Then

            Dim PlyLin As Polyline2d = ChkEnt

            If PlyLin.Closed Then Area2D = PlyLin.Area

        ElseIf ClsNam = "AcDb3dPolyline" Then

            Dim PlyLin As Polyline3d = ChkEnt

            If PlyLin.Closed Then Area2D = PlyLin.Area

        ElseIf ClsNam = "AcDbSpline" Then

            Dim SplCrv As Spline = ChkEnt

            Area2D = SplCrv.Area

        End If

    End Function

    ''' <summary>
    ''' Hatches and lightweight polylines carry their own Elevation. Any other entity gives the Z of
    ''' its extents centre, but only when SupExtExtents3d.Depth reports 0 for those extents. All
    ''' remaining cases return 0, which cannot be told apart from a real elevation of 0.
    ''' </summary>
    Public Function GetElevation(PrcEnt As Entity) As Double

        GetElevation = 0.0

        If TypeOf PrcEnt Is Hatch Then

            Dim BndHat As Hatch = PrcEnt

            GetElevation = BndHat.Elevation

        ElseIf TypeOf PrcEnt Is Polyline Then

            Dim PlyLin As Polyline = PrcEnt

            GetElevation = PlyLin.Elevation

        ElseIf SupExtExtents3d.Depth(PrcEnt.GeometricExtents) = 0 Then

            GetElevation = SupExtExtents3d.Center(PrcEnt.GeometricExtents).Z

        End If

    End Function

    ''' <summary>
    ''' Uses the same three cases as GetElevation, and the entity must be open for write. A flat
    ''' entity is moved by the difference between the target and the Z of its extents centre. For
    ''' example, a centre at Z 5 and NewElv 12 give a displacement of (0, 0, 7). Entities with depth
    ''' are left unchanged.
    ''' </summary>
    Public Sub SetElevation(PrcEnt As Entity, NewElv As Double)

        If TypeOf PrcEnt Is Hatch Then

            Dim BndHat As Hatch = PrcEnt

            BndHat.Elevation = NewElv

        ElseIf TypeOf PrcEnt Is Polyline Then

            Dim PlyLin As Polyline = PrcEnt

            PlyLin.Elevation = NewElv

        ElseIf SupExtExtents3d.Depth(PrcEnt.GeometricExtents) = 0 Then

            Dim OlaElv As Double = SupExtExtents3d.Center(PrcEnt.GeometricExtents).Z

            Dim OfsVec As New Vector3d(0, 0, NewElv - OlaElv)

            PrcEnt.TransformBy(Matrix3d.Displacement(OfsVec))

        End If

    End Sub

    ''' <summary>
    ''' Reads every public property of the runtime type by reflection. A getter that throws, or that
    ''' returns Nothing and so fails at ToString, is skipped silently. A name seen twice makes Add
    ''' throw, so its first value is kept. Entries go into a SortedDictionary and are then copied in
    ''' key order into the returned Dictionary.
    ''' </summary>
    Public Function Properties(ChkEnt As Entity) As Dictionary(Of String, String)

        Dim SrtDic As New SortedDictionary(Of String, String)

        Dim PrpArr() As PropertyInfo = ChkEnt.GetType.GetProperties

        For Each PrpInf As PropertyInfo In PrpArr

            Try

                SrtDic.Add(PrpInf.Name, PrpInf.GetValue(ChkEnt, Nothing).ToString)

            Catch ex As Exception

            End Try

        Next

        Dim PrpDic As New Dictionary(Of String, String)

        For Each PrpKvp As KeyValuePair(Of String, String) In SrtDic

            PrpDic.Add(PrpKvp.Key, PrpKvp.Value)

        Next

        Return PrpDic

    End Function

    ''' <summary>
    ''' Matching against ExcLst is by exact, case-sensitive property name. A Nothing list returns
    ''' every public property of the runtime type.
    ''' </summary>
    Public Function PropertyList(ChkEnt As Entity, Optional ExcLst As List(Of String) = Nothing) As List(Of PropertyInfo)

        Dim PrpLst As New List(Of PropertyInfo)(ChkEnt.GetType.GetProperties)

        If ExcLst IsNot Nothing Then

            Dim PrpIdx As Integer = 0

            Dim DelLst As New List(Of Integer)

            For Each PrpInf As PropertyInfo In PrpLst

                If ExcLst.Contains(PrpInf.Name) Then DelLst.Add(PrpIdx)

                PrpIdx += 1

            Next

            ' The indices are removed from highest to lowest so that each removal does not shift
            ' the ones still pending. With matches at 2 and 5, removing 2 first would move the
            ' second match to index 4.
            DelLst.Reverse()

            For Each PrpIdx In DelLst

                PrpLst.RemoveAt(PrpIdx)

            Next

        End If

        Return PrpLst

    End Function

#End Region
#Region "Methods"

    ''' <summary>
    ''' Splits a curve at the given points and appends the pieces to the block that owns the
    ''' original, inside the database's top transaction, so one must be running. It returns the new
    ''' ids. An empty PntLst, an entity that is not a Curve, or any error caught below gives an
    ''' empty or partial list. The original is erased only when DelOrg is set and every piece was
    ''' appended.
    ''' </summary>
    Public Function Break(ChkEnt As Entity, PntLst As List(Of Point3d), Optional DelOrg As Boolean = False) As List(Of ObjectId)

        Break = New List(Of ObjectId)

        If PntLst.Count > 0 Then

            With SupExtDatabase.ActDbs.TransactionManager.TopTransaction

                Using Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument()

                    ' The owner block is opened for write, and the last argument forces it open
                    ' even when it is on a locked layer.
                    Dim CurSpc As BlockTableRecord =
                        .GetObject(ChkEnt.BlockId, OpenMode.ForWrite, False, True)

                    Try

                        Using SegCrv As Curve = DirectCast(ChkEnt, Curve).Clone()

                        Dim OrgPnt As New Point3dCollection

                        For Each ObrPnt As Point3d In PntLst

                            ' Each requested point is replaced by its nearest point on the curve,
                            ' without extending the curve, so GetSplitCurves receives locations on
                            ' the curve. Points off the curve are pulled onto it.
                            OrgPnt.Add(SegCrv.GetClosestPointTo(ObrPnt, False))

                        Next

                        Dim SegObj As DBObjectCollection = SegCrv.GetSplitCurves(OrgPnt)

                        If SegObj.Count > 0 Then

                            For Each SegEnt As Entity In SegObj

                                ' XData is copied only when the original has some, and
                                ' SetPropertiesFrom then copies the common entity properties such
                                ' as layer and colour.
                                If ChkEnt.XData IsNot Nothing Then SegEnt.XData = ChkEnt.XData

                                SegEnt.SetPropertiesFrom(ChkEnt)

                                CurSpc.AppendEntity(SegEnt)

                                .AddNewlyCreatedDBObject(SegEnt, True)

                                Break.Add(SegEnt.ObjectId)

                            Next

                            If DelOrg Then

                                ChkEnt.UpgradeOpen()

                                ChkEnt.Erase()

                            End If

                        End If
                        End Using

                    Catch ex As Exception

                    End Try

                End Using

            End With

        End If

        Return Break

    End Function

    ''' <summary>
    ''' Flattens lines, arcs and lightweight polylines to Z 0, exploding polylines into their
    ''' segments. It then intersects every pair of those curves, breaks each line and arc at the
    ''' intersection points lying on it, and erases exact duplicates. Entities of other types are
    ''' opened but not kept in the result. All work runs in one transaction that is committed at the
    ''' end, so an exception leaves the drawing unchanged. The return value is the List(Of ObjectId)
    ''' of surviving curves.
    ''' </summary>
    Public Function BreakupAll(OidLst As List(Of ObjectId), Optional AllExt As Boolean = False) As Object

        Dim CrvLst As New List(Of ObjectId)

        Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim CurSpc As BlockTableRecord = SupExtDatabase.ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite)

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Objects ... ", False)
            GenSystem.DoEvents()

            For Each EntOid As ObjectId In OidLst

                Dim PrcEnt As Entity = EntOid.GetObject(OpenMode.ForWrite)

                If TypeOf PrcEnt Is Arc Then

                    Dim ArcEnt As Arc = PrcEnt

                    ' After the centre drops to Z 0, the start and end angles are set again with
                    ' SupExtMath.AngleMath from the centre to the arc's current end points.
                    ArcEnt.Center = New Point3d(ArcEnt.Center.X, ArcEnt.Center.Y, 0)
                    ArcEnt.StartAngle = SupExtMath.AngleMath(ArcEnt.Center, ArcEnt.StartPoint)
                    ArcEnt.EndAngle = SupExtMath.AngleMath(ArcEnt.Center, ArcEnt.EndPoint)

                    CrvLst.Add(EntOid)

                ElseIf TypeOf PrcEnt Is Line Then

                    Dim LinEnt As Line = PrcEnt

                    LinEnt.StartPoint = New Point3d(LinEnt.StartPoint.X, LinEnt.StartPoint.Y, 0)
                    LinEnt.EndPoint = New Point3d(LinEnt.EndPoint.X, LinEnt.EndPoint.Y, 0)

                    CrvLst.Add(EntOid)

                ElseIf TypeOf PrcEnt Is Polyline Then

                    Dim PlyLin As Polyline = PrcEnt

                    ' Elevation is set to 0 before exploding so that the resulting segments
                    ' already lie at Z 0. The polyline is erased and replaced by its pieces only
                    ' when Explode produced some, otherwise it drops out of the result.
                    PlyLin.Elevation = 0

                    Dim ExpLst As New DBObjectCollection

                    PrcEnt.Explode(ExpLst)

                    If ExpLst.Count > 0 Then

                        For Each ExpEnt As Entity In ExpLst

                            ExpEnt.SetPropertiesFrom(PrcEnt)

                            CurSpc.AppendEntity(ExpEnt)

                            ActTrn.AddNewlyCreatedDBObject(ExpEnt, True)

                            CrvLst.Add(ExpEnt.ObjectId)

                        Next

                        PrcEnt.Erase()

                    End If

                End If

            Next

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Determining Points ... ", False)
            GenSystem.DoEvents()

            Dim PntLst As New List(Of Point3d)

            Dim IntPnt As New Point3dCollection

            ' Each ordered pair is intersected, so every two curves are tested in both directions.
            ' ExtendBoth also reports crossings of extended lines and full arc circles, and the
            ' 0.01 test further down keeps only points that lie on the curve being broken.
            For Each SrcOid As ObjectId In CrvLst

                For Each TrgOid As ObjectId In CrvLst

                    If Not SrcOid.Equals(TrgOid) Then

                        Dim SrcCrv As Curve = SrcOid.GetObject(OpenMode.ForRead)
                        Dim TrgCrv As Curve = TrgOid.GetObject(OpenMode.ForRead)

                        SrcCrv.IntersectWith(TrgCrv, Intersect.ExtendBoth, IntPnt, IntPtr.Zero, IntPtr.Zero)

                        If IntPnt.Count > 0 Then

                            For Each ObjPnt As Point3d In IntPnt

                                PntLst.Add(ObjPnt)

                            Next

                        End If

                    End If

                Next

            Next

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Auditing Points ...    ", False)
            GenSystem.DoEvents()

            Dim UnqLst As New List(Of Point3d)

            ' Sorting first with SupExtPoint3d.Point3dByXY means the comparison with the previous
            ' kept point removes runs of equal points. The first point seeds both the list and the
            ' comparison value, so the loop skips it. An empty list adds nothing.
            PntLst.Sort(AddressOf SupExtPoint3d.Point3dByXY)

            Dim LstPnt As Point3d

            If PntLst.Count > 0 Then LstPnt = PntLst(0) : UnqLst.Add(LstPnt)

            For Each ChkPnt As Point3d In PntLst

                If Not ChkPnt.Equals(LstPnt) Then

                    UnqLst.Add(ChkPnt)

                    LstPnt = ChkPnt

                End If

            Next

            PntLst = UnqLst

            ' With a debugger attached, a DBPoint is placed at each unique intersection. These
            ' points are committed with the transaction and stay in the current space.
            If Debugger.IsAttached Then

                For Each DbgPnt As Point3d In PntLst

                    Using PntEnt As New DBPoint(DbgPnt)

                        CurSpc.AppendEntity(PntEnt)

                        ActTrn.AddNewlyCreatedDBObject(PntEnt, True)

                    End Using

                Next

            End If

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Breaking At Points ... ", False)
            GenSystem.DoEvents()

            Dim NewLst As New List(Of ObjectId)
            Dim OldLst As New List(Of ObjectId)

            For Each CrvOid As ObjectId In CrvLst

                Dim PrcCrv As Curve = CrvOid.GetObject(OpenMode.ForWrite)

                Dim BrkLst As New List(Of Point3d)

                For Each BrkPnt As Point3d In PntLst

                    ' A point breaks this curve only when the curve's nearest point lies within
                    ' 0.01 of it and is not an end point. For a line from (0,0,0) to (10,0,0), the
                    ' point (5,0,0) is kept, while (15,0,0) from an extension has its nearest
                    ' point at (10,0,0), 5 away, and is dropped. The intersection point itself is
                    ' stored, not the nearest point.
                    Dim ClsPnt As Point3d = PrcCrv.GetClosestPointTo(BrkPnt, False)

                    If SupExtPoint3d.DistanceTo(ClsPnt, BrkPnt, False) < 0.01 AndAlso
                       Not ClsPnt.Equals(PrcCrv.StartPoint) AndAlso
                       Not ClsPnt.Equals(PrcCrv.EndPoint) AndAlso
                       Not BrkLst.Contains(BrkPnt) Then

                        BrkLst.Add(BrkPnt)

                    End If

                Next

                If BrkLst.Count > 0 Then

                    If TypeOf PrcCrv Is Arc Then

                        Dim ArcCrv As Arc = PrcCrv

                        ' Keying by curve parameter orders the start point, break points and end
                        ' point along the arc. The end points go in first, so a break point with
                        ' the same parameter as one of them is skipped. Two break points give four
                        ' keys and three new arcs from consecutive pairs.
                        Dim PrmDic As New SortedDictionary(Of Double, Point3d)

                        PrmDic.Add(PrcCrv.GetParameterAtPoint(PrcCrv.StartPoint), PrcCrv.StartPoint)
                        PrmDic.Add(PrcCrv.GetParameterAtPoint(PrcCrv.EndPoint), PrcCrv.EndPoint)

                        For Each PrmPnt As Point3d In BrkLst

                            Dim PrmVal As Double = PrcCrv.GetParameterAtPoint(PrmPnt)

                            If Not PrmDic.ContainsKey(PrmVal) Then PrmDic.Add(PrcCrv.GetParameterAtPoint(PrmPnt), PrmPnt)

                        Next

                        BrkLst.Clear()

                        For Each PrmKvp As KeyValuePair(Of Double, Point3d) In PrmDic

                            BrkLst.Add(PrmKvp.Value)

                        Next

                        Dim CenPnt As New Point2d(ArcCrv.Center.X, ArcCrv.Center.Y)

                        For BrkIdx As Integer = 0 To BrkLst.Count - 2

                            Using NewArc As New Arc

                                NewArc.Center = ArcCrv.Center
                                NewArc.Radius = ArcCrv.Radius
                                NewArc.StartAngle = SupExtMath.AngleMath(ArcCrv.Center, BrkLst(BrkIdx + 0))
                                NewArc.EndAngle = SupExtMath.AngleMath(ArcCrv.Center, BrkLst(BrkIdx + 1))

                                NewArc.SetPropertiesFrom(ArcCrv)

                                CurSpc.AppendEntity(NewArc)

                                ActTrn.AddNewlyCreatedDBObject(NewArc, True)

                                NewLst.Add(NewArc.ObjectId)

                            End Using

                        Next

                    ElseIf TypeOf PrcCrv Is Line Then

                        ' The line's own ends are added to the break points, and
                        ' SupExtPoint3d.SortByDist orders the list relative to the start point.
                        ' Consecutive pairs then become the new lines, so n break points give n +
                        ' 1 lines.
                        BrkLst.Add(PrcCrv.StartPoint)
                        BrkLst.Add(PrcCrv.EndPoint)

                        SupExtPoint3d.SortByDist(BrkLst, PrcCrv.StartPoint)

                        For BrkIdx As Integer = 0 To BrkLst.Count - 2

                            Using NewLin As New Line(BrkLst(BrkIdx), BrkLst(BrkIdx + 1))

                                NewLin.SetPropertiesFrom(PrcCrv)

                                CurSpc.AppendEntity(NewLin)

                                ActTrn.AddNewlyCreatedDBObject(NewLin, True)

                                NewLst.Add(NewLin.ObjectId)

                            End Using

                        Next

                    End If

                    ' The replaced curve is erased at once, but its id is only noted here. It is
                    ' removed from CrvLst after the loop, because changing a list during For Each
                    ' over it throws.
                    OldLst.Add(CrvOid)

                    PrcCrv.Erase()

                End If

            Next

            For Each NewOid As ObjectId In NewLst

                CrvLst.Add(NewOid)

            Next

            For Each OldOid As ObjectId In OldLst

                CrvLst.Remove(OldOid)

            Next

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Duplicate Checking ... ", False)
            GenSystem.DoEvents()

            Dim ArcLst As New List(Of ObjectId)
            Dim LinLst As New List(Of ObjectId)

            For Each ChkOid As ObjectId In CrvLst

                ' Erased ids are skipped, and only arcs and lines take part in the duplicate
                ' check.
                If Not ChkOid.IsErased Then

                    Dim ChkEnt As Entity = ChkOid.GetObject(OpenMode.ForWrite)

                    If TypeOf ChkEnt Is Arc Then

                        ArcLst.Add(ChkOid)

                    ElseIf TypeOf ChkEnt Is Line Then

                        LinLst.Add(ChkOid)

                    End If

                End If

            Next

            Dim DupLst As New List(Of ObjectId)

            For Each SrcOid As ObjectId In ArcLst

                For Each TrgOid As ObjectId In ArcLst

                    ' A source that is already marked as a duplicate is not compared again. When
                    ' arcs A and B are identical, A marks B, and B is then skipped as a source, so
                    ' A survives instead of both being erased. Arcs match only when the centre,
                    ' start point and end point are all equal.
                    If Not SrcOid.Equals(TrgOid) AndAlso Not DupLst.Contains(SrcOid) Then

                        Dim SrcArc As Arc = SrcOid.GetObject(OpenMode.ForRead)
                        Dim TrgArc As Arc = TrgOid.GetObject(OpenMode.ForRead)

                        If SrcArc.Center.Equals(TrgArc.Center) AndAlso
                           SrcArc.StartPoint.Equals(TrgArc.StartPoint) AndAlso
                           SrcArc.EndPoint.Equals(TrgArc.EndPoint) Then

                            DupLst.Add(TrgOid)

                        End If

                    End If

                Next

            Next

            ' Lines count as duplicates when their end points match in the same order or in
            ' reverse order, and the same rule keeps the first line of each group.
            For Each SrcOid As ObjectId In LinLst

                For Each TrgOid As ObjectId In LinLst

                    If Not SrcOid.Equals(TrgOid) AndAlso Not DupLst.Contains(SrcOid) Then

                        Dim SrcLin As Line = SrcOid.GetObject(OpenMode.ForRead)
                        Dim TrgLin As Line = TrgOid.GetObject(OpenMode.ForRead)

                        If SrcLin.StartPoint.Equals(TrgLin.StartPoint) AndAlso
                           SrcLin.EndPoint.Equals(TrgLin.EndPoint) Then

                            DupLst.Add(TrgOid)

                        ElseIf SrcLin.StartPoint.Equals(TrgLin.EndPoint) AndAlso
                               SrcLin.EndPoint.Equals(TrgLin.StartPoint) Then

                            DupLst.Add(TrgOid)

                        End If

                    End If

                Next

            Next

            For Each DupOid As ObjectId In DupLst

                Dim DupEnt As Entity = DupOid.GetObject(OpenMode.ForWrite)

                DupEnt.Erase()

                CrvLst.Remove(DupOid)

            Next

            ActTrn.Commit()

        End Using

        Return CrvLst

    End Function

    ''' <summary>
    ''' DeepCloneObjects copies the entity into the block that owns it, so the copy lands in the
    ''' same space. IdMapping then gives the new id for the source id. The displacement is applied
    ''' only when OfsVec is not the zero vector, and a transaction is needed to open the copy.
    ''' </summary>
    Public Function Copy(ChkEnt As Entity, OfsVec As Vector3d) As ObjectId

        Copy = ObjectId.Null

        Using ObjLst As New ObjectIdCollection

            Using IdnMap As New IdMapping

                ObjLst.Add(ChkEnt.ObjectId)

                ChkEnt.Database.DeepCloneObjects(ObjLst, ChkEnt.BlockId, IdnMap, False)

                Dim NewObj As ObjectId = IdnMap(ChkEnt.ObjectId).Value

                If Not OfsVec.Equals(New Vector3d) Then

                    Dim OlePnt As Entity = NewObj.GetObject(OpenMode.ForWrite)

                    OlePnt.TransformBy(Matrix3d.Displacement(OfsVec))

                End If

                Copy = NewObj

            End Using

        End Using

    End Function

    ''' <summary>
    ''' A zero displacement leaves the geometry unchanged but passes the entity through TransformBy,
    ''' which records it as modified. The entity must be open for write.
    ''' </summary>
    Public Sub Update(ChkEnt As Entity)

        ChkEnt.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, 0)))

    End Sub

#End Region
#Region "Extended Data - Overrule Spec"

    ''' <summary>
    ''' Assigning a buffer that holds only the application name removes that application's XData and
    ''' leaves other applications' XData in place. The entity is upgraded to write when it is open
    ''' for read.
    ''' </summary>
    Public Sub XdataDelete(ByRef PrcEnt As Entity, AppNam As String)

        If Not PrcEnt.IsWriteEnabled Then PrcEnt.UpgradeOpen()

        PrcEnt.XData = New ResultBuffer(New TypedValue() {New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam)})

    End Sub

    ''' <summary>
    ''' Returns the XData of one application as two parallel arrays, Int16 type codes and values,
    ''' with the application-name entry first. The names are checked first because
    ''' GetXDataForApplication gives Nothing for an application the entity has no data for. When the
    ''' data is absent or empty, the result is False and RetTyp and RetDat are left unchanged.
    ''' </summary>
    Public Function XdataGet(PrcEnt As Entity, AppNam As String, ByRef RetTyp As Array, ByRef RetDat As Array) As Boolean

        XdataGet = Nothing

        If XdataNames(PrcEnt).Contains(AppNam) Then

            Dim ResBuf As Array = PrcEnt.GetXDataForApplication(AppNam).AsArray()

            If ResBuf.Length > 0 Then

                Dim Ndx As Int32 = 0

                Dim Typ(ResBuf.Length - 1) As Int16 : Dim Val(ResBuf.Length - 1) As Object

                For Each Dat As TypedValue In ResBuf

                    Dim ResLin As TypedValue = Dat

                    Typ(Ndx) = ResLin.TypeCode

                    Val(Ndx) = ResLin.Value

                    Ndx += 1

                Next

                RetTyp = Typ : RetDat = Val

                Return True

            End If

        End If

    End Function

    ''' <summary>
    ''' Collects the name of every application that has XData on the entity, in stored order. An
    ''' entity without XData gives an empty list.
    ''' </summary>
    Public Function XdataNames(ByRef PrcEnt As Entity) As List(Of String)

        XdataNames = New List(Of String)

        If PrcEnt.XData IsNot Nothing Then

            Dim ResLin As TypedValue

            For Each Dat As TypedValue In PrcEnt.XData

                ResLin = Dat

                If ResLin.TypeCode = DxfCode.ExtendedDataRegAppName Then XdataNames.Add(ResLin.Value.ToString)

            Next

        End If

    End Function

    ''' <summary>
    ''' AddTyp and AddDat are parallel arrays, and AddDat(0) must be the application name, which is
    ''' registered in the RegAppTable when missing. The whole buffer is then assigned to the entity,
    ''' which must already be open for write because no upgrade is done here. This needs the
    ''' database's top transaction, and any exception returns False.
    ''' </summary>
    Public Function XdataSet(ByRef PrcEnt As Entity, AddTyp As Array, AddDat As Array) As Boolean

        XdataSet = False

        Dim ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction

        Try

            Using RegTbl As RegAppTable = ActTrn.GetObject(SupExtDatabase.ActDbs.RegAppTableId, OpenMode.ForWrite)

                With RegTbl

                    If .Has(AddDat(0)) = False Then

                        Using RegApp As New RegAppTableRecord

                            RegApp.Name = AddDat(0)

                            .Add(RegApp)

                            ActTrn.AddNewlyCreatedDBObject(RegApp, True)

                        End Using

                    End If

                End With

                Using ResBuf As New ResultBuffer

                    For Val As Integer = 0 To UBound(AddTyp, 1)

                        ResBuf.Add(New TypedValue(AddTyp(Val), AddDat(Val)))

                    Next

                    PrcEnt.XData = ResBuf

                End Using

                Return True

            End Using

        Catch ex As Exception

            Return False

        End Try

    End Function

#End Region
#Region "Extended Data - Dictionary"

    ''' <summary>
    ''' Reads a key and value from each string entry of the form key¦value, splitting at the first
    ''' separator. For example, "Owner¦North¦A" gives key Owner and value "North¦A". Entries with no
    ''' separator, or with the separator first so that the key would be empty, are ignored. Keys are
    ''' compared without case, and the first occurrence of a key wins. An application with no XData
    ''' gives an empty dictionary.
    ''' </summary>
    Public Function GetExtended(PrcEnt As Entity, Optional AppNam As String = "DSMW_XDATA") As Dictionary(Of String, String)

        GetExtended = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Dim XdtObj As Object = PrcEnt.GetXDataForApplication(AppNam)

        If XdtObj IsNot Nothing Then

            Dim ResBuf As Array = XdtObj.AsArray

            If ResBuf.Length > 0 Then

                For Each Dat As TypedValue In ResBuf

                    Dim ResLin As TypedValue = Dat

                    If ResLin.TypeCode = DxfCode.ExtendedDataAsciiString Then

                        Dim DatStr As String = CType(ResLin.Value, String)

                        Dim Pipe As Int32 = DatStr.IndexOf("¦")

                        If Pipe > 0 Then

                            Dim KeyStr As String = DatStr.Substring(0, Pipe)
                            Dim ValStr As String = DatStr.Substring(Pipe + 1)

                            If Not GetExtended.ContainsKey(KeyStr) Then GetExtended.Add(KeyStr, ValStr)
                        End If

                    End If

                Next

            End If

        End If

    End Function

    ''' <summary>
    ''' Writes the pairs in the format GetExtended reads: the application name as the first entry,
    ''' then one string key¦value per pair, in the dictionary's enumeration order. The application
    ''' is registered first when missing, and the new record is added through SupExtEditor.ActTrn.
    ''' An empty dictionary returns False and leaves the entity's XData unchanged.
    ''' </summary>
    Public Function SetExtended(ByRef PrcEnt As Entity, SetDic As Dictionary(Of String, String), Optional AppNam As String = "DSMW_XDATA") As Boolean

        SetExtended = False

        If SetDic.Count > 0 Then

            Using RegTbl As RegAppTable = SupExtDatabase.ActDbs.RegAppTableId.GetObject(OpenMode.ForWrite)
                If Not RegTbl.Has(AppNam) Then

                    Using RegApp As New RegAppTableRecord

                        RegApp.Name = AppNam
                        RegTbl.Add(RegApp)
                        SupExtEditor.ActTrn.AddNewlyCreatedDBObject(RegApp, True)

                    End Using

                End If
            End Using

            Using ResBuf As New ResultBuffer

                ResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))

                For Each EntKvp As KeyValuePair(Of String, String) In SetDic

                    Dim DatStr As String = EntKvp.Key & "¦" & EntKvp.Value

                    ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatStr))

                Next

                If Not PrcEnt.IsWriteEnabled Then PrcEnt.UpgradeOpen()

                PrcEnt.XData = ResBuf

                Return True

            End Using

        End If

    End Function

#End Region
#Region "Extended Record - Dictionary"

    ''' <summary>
    ''' Returns the Data of the Xrecord stored under DicKey in the entity's extension dictionary. An
    ''' entity without an extension dictionary, or without that key, gives Nothing. An open
    ''' transaction is needed for the GetObject calls.
    ''' </summary>
    Public Function XRecordGet(ByRef PrcEnt As Entity, DicKey As String) As ResultBuffer

        XRecordGet = Nothing

        Dim XrdDic As ObjectId = PrcEnt.ExtensionDictionary

        If XrdDic.IsValid Then

            Dim RacDic As DBDictionary = XrdDic.GetObject(OpenMode.ForRead)

            If RacDic.Contains(DicKey) Then

                Dim XrdPtr As ObjectId = RacDic(DicKey)

                Dim XrdObj As Xrecord = XrdPtr.GetObject(OpenMode.ForRead)

                Return XrdObj.Data

            End If

        End If

    End Function
    ''' <summary>
    ''' The key must pass GenStrings.IsValid, otherwise the result is False. A missing extension
    ''' dictionary is created, which needs the entity open for write. An existing entry under DicKey
    ''' is left untouched, yet True is still returned, so calling this twice with different data
    ''' keeps the first Xrecord.
    ''' </summary>
    Public Function XRecordSet(ByRef PrcEnt As Entity, DicKey As String, ResBuf As ResultBuffer) As Boolean

        XRecordSet = False

        If GenStrings.IsValid(DicKey) Then

            Dim XrdDic As ObjectId = PrcEnt.ExtensionDictionary

            If XrdDic.IsNull Then

                PrcEnt.CreateExtensionDictionary() : XrdDic = PrcEnt.ExtensionDictionary

            End If

            Dim DicObj As DBDictionary = XrdDic.GetObject(OpenMode.ForWrite)

            If Not DicObj.Contains(DicKey) Then

                Dim XrdObj As New Xrecord With {.Data = ResBuf}

                DicObj.SetAt(DicKey, XrdObj)
                PrcEnt.Database.TransactionManager.AddNewlyCreatedDBObject(XrdObj, True)

            End If

            Return True

        End If

    End Function

#End Region
#Region "Extents3D"

    ''' <summary>
    ''' The first entity's extents replace the default empty Extents3d instead of being added to it,
    ''' so the origin is not pulled into the box. An empty list returns that default value.
    ''' </summary>
    Public Function Extents(ChkLst As List(Of Entity)) As Extents3d

        Extents = New Extents3d
        Dim HasExt As Boolean = False

        For Each ChkEnt In ChkLst

            If HasExt Then Extents.AddExtents(ChkEnt.GeometricExtents) Else Extents = ChkEnt.GeometricExtents
            HasExt = True

        Next

    End Function

#End Region
#Region "Lines, Segments And Points"

    ''' <summary>
    ''' Matches on the short runtime type name, so a subclass with another name falls through to
    ''' False. Catchments and faces count as closed whatever their data. Every unlisted type,
    ''' circles and ellipses included, returns False.
    ''' </summary>
    Public Function IsClosed(ChkEnt As Entity) As Boolean

        IsClosed = False

        Select Case ChkEnt.GetType.Name

            Case "Catchment"

                IsClosed = True

            Case "Face"

                IsClosed = True

            Case "FeatureLine"

                Dim FeaLin As CivilDb.FeatureLine = ChkEnt

                IsClosed = FeaLin.Closed

            Case "Mline"

                Dim MulLin As Mline = ChkEnt

                IsClosed = MulLin.IsClosed

            Case "Polyline"

                Dim PlyLin As Polyline = ChkEnt

                IsClosed = PlyLin.Closed

            Case "Polyline2d"

                Dim PlyLin As Polyline2d = ChkEnt

                IsClosed = PlyLin.Closed

            Case "Polyline3d"

                Dim PlyLin As Polyline3d = ChkEnt

                IsClosed = PlyLin.Closed

            Case "Spline"

                Dim SplCrv As Spline = ChkEnt

                IsClosed = SplCrv.Closed

            Case "SurveyFigure"

                Dim SrvFig As CivilDb.SurveyFigure = ChkEnt

                IsClosed = SrvFig.Closed

        End Select

    End Function

    Public Function IsCurve(ChkEnt As Entity) As Boolean

        ' The accepted names come from the comma-separated SupExtCurve.CurveTypes, which is split
        ' again on each call.
        Dim TypLst As New List(Of String)(SupExtCurve.CurveTypes.Split(","c))

        Return TypLst.Contains(ChkEnt.GetType.Name)

    End Function

    ''' <summary>
    ''' Includes Face and Mline, which are not Curve types, and leaves out arcs, circles and
    ''' ellipses.
    ''' </summary>
    Public Function IsLinear(ChkEnt As Entity) As Boolean

        Dim TypLst As New List(Of String)({"Face", "Line", "Mline", "Polyline", "Polyline2d", "Polyline3d", "Spline"})

        Return TypLst.Contains(ChkEnt.GetType.Name)

    End Function

    ''' <summary>
    ''' Lightweight polylines are upgraded to write and permanently set to elevation 0 before the
    ''' test. A non-planar curve is replaced by its projection along Z onto the XY plane, while
    ''' planar curves are used as they are, whatever their Z. Only real crossings are reported, not
    ''' crossings of extensions. Projected copies are disposed afterwards, and if either entity is
    ''' not a Curve the list stays empty.
    ''' </summary>
    Public Function IntersectPoints(PriEnt As Entity, SecEnt As Entity) As List(Of Point3d)

        Dim PntLst As New List(Of Point3d)

        Dim NrmVec As New Vector3d(0, 0, 1)
        Dim OrgPnt As New Point3d(0, 0, 0)

        Dim PrjPln As New Plane(OrgPnt, NrmVec)

        If TypeOf PriEnt Is Polyline Then

            Dim PriPly As Polyline = PriEnt

            PriPly.UpgradeOpen()

            PriPly.Elevation = 0

        End If

        If TypeOf SecEnt Is Polyline Then

            Dim SecPly As Polyline = SecEnt

            SecPly.UpgradeOpen()

            SecPly.Elevation = 0

        End If

        Dim PriCrv As Curve = TryCast(PriEnt, Curve)

        If PriCrv IsNot Nothing Then

            If Not PriCrv.IsPlanar Then PriCrv = PriCrv.GetProjectedCurve(PrjPln, NrmVec)

            Dim SecCrv As Curve = TryCast(SecEnt, Curve)

            If SecCrv IsNot Nothing Then

                If Not SecCrv.IsPlanar Then SecCrv = SecCrv.GetProjectedCurve(PrjPln, NrmVec)

                Dim IntPnt As New Point3dCollection

                PriCrv.IntersectWith(SecCrv, Intersect.OnBothOperands, IntPnt, IntPtr.Zero, IntPtr.Zero)

                PntLst = SupExtPntCollection.ToList3D(IntPnt)

                If PriCrv IsNot PriEnt Then PriCrv.Dispose()
                If SecCrv IsNot SecEnt Then SecCrv.Dispose()

            End If

        End If

        Return PntLst

    End Function

#End Region
#Region "Linetype  Is Named Or By Des [BYLAYER, BYBLOCK]"

    ''' <summary>
    ''' A ByLayer linetype is resolved to the name of the layer's linetype. Any other value, ByBlock
    ''' included, is returned as stored on the entity.
    ''' </summary>
    Public Function LtypeShown(ChkEnt As Entity) As String

        LtypeShown = "Continuous"

        If String.Equals(ChkEnt.Linetype, "BYLAYER", StringComparison.OrdinalIgnoreCase) Then

            Dim LayRcd As LayerTableRecord = ChkEnt.LayerId.GetObject(OpenMode.ForRead)
            Dim LtpRcd As LinetypeTableRecord = LayRcd.LinetypeObjectId.GetObject(OpenMode.ForRead)
            LtypeShown = LtpRcd.Name

        Else

            LtypeShown = ChkEnt.Linetype

        End If

    End Function

#End Region
#Region "Multi-vertex lines"

    Public Function MultiPoint(ChkEnt As Entity) As Boolean

        MultiPoint = False

        Select Case ChkEnt.GetType.Name

            ' Polyline2d is not among these names, although Points handles it.
            Case "Mline", "Polyline", "Polyline3d", "Spline", "FeatureLine"

                Return True

        End Select

    End Function

    ''' <summary>
    ''' Returns points chosen by the runtime type name, with unlisted types giving an empty list.
    ''' TarSeg 0 usually means defining points or vertices, and a positive TarSeg is a target
    ''' spacing along the object. The value -1 selects SupExtCurve.DeCurved for alignments,
    ''' polylines, feature lines and survey figures, while a negative TarSeg on an arc selects a
    ''' tessellated CircularArc3d. Closed shapes mostly repeat their first point at the end.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Points(ChkEnt As Entity, Optional TarSeg As Double = 0) As List(Of Point3d)

        Points = New List(Of Point3d)

        Dim TypNam As String = ChkEnt.GetType.Name

        Select Case TypNam

            Case "Alignment"

                With DirectCast(ChkEnt, CivilDb.Alignment)

                    If TarSeg = -1 Then

                        Points = SupExtCurve.DeCurved(DirectCast(.BaseCurve, Polyline))

                    ElseIf TarSeg = 0 Then

                        Dim StaSet() As CivilDb.Station = .GetStationSet(CivilDb.StationTypes.All, 0)

                        For Each TarSta In StaSet

                            Points.Add(SupExtPoint2d.To3D(TarSta.Location))

                        Next

                    Else

                        ' The loop stops at the last whole step, so the alignment's end is only
                        ' included when Length is a multiple of TarSeg. A length of 25 with TarSeg
                        ' 10 gives stations 0, 10 and 20. A negative step other than -1 runs no
                        ' iterations.
                        For TarSta As Double = 0 To .Length Step TarSeg

                            Dim SegPnt As Point3d = .GetPointAtDist(TarSta)

                            Points.Add(SegPnt)

                        Next

                    End If

                End With

            Case "Arc"

                Dim ArcEnt As Arc = DirectCast(ChkEnt, Arc)

                With ArcEnt

                    If TarSeg = 0 Then

                        Points.Add(.StartPoint)
                        Points.Add(.EndPoint)

                    ElseIf TarSeg > 0 Then

                        Points.Add(.StartPoint)

                        ' The arc is divided into CInt(Length / TarSeg) equal parts, so the
                        ' spacing is adjusted to fit the length. A length of 25 with TarSeg 10
                        ' rounds 2.5 to 2 under banker's rounding, giving parts of 12.5 and points
                        ' at 12.5 and 25 before EndPoint is added.
                        Dim SegIdv As Double = .Length / CInt(.Length / TarSeg)

                        For TarIdv As Double = SegIdv To .Length Step SegIdv

                            Points.Add(.GetPointAtDist(TarIdv))

                        Next

                        Points.Add(.EndPoint)

                    Else

                        Using ArcGeo As New CircularArc3d(.StartPoint, SupExtArc.MidPoint(ArcEnt), .EndPoint)

                            Points.Add(ArcGeo.StartPoint)
                            Points.AddRange(ExtCircularArc.Points(ArcGeo, 0.05).ToArray())
                            Points.Add(ArcGeo.EndPoint)

                        End Using

                    End If

                End With

            Case "BlockReference"

                With DirectCast(ChkEnt, BlockReference)

                    Points.Add(.Position)

                End With

            Case "Catchment"

                ' The catchment is exploded to a block reference, which is exploded again, and
                ' only the first resulting object is used when it is a Polyline or a Polyline3d. A
                ' Polyline3d is appended to model space inside this transaction. The Abort below
                ' rolls that back, so nothing remains in the drawing.
                Using ActTrn As Transaction = ChkEnt.Database.TransactionManager.StartTransaction

                    With DirectCast(ChkEnt, CivilDb.Catchment)

                        Dim CmpLst As New DBObjectCollection

                        .Explode(CmpLst)

                        Using RefObj As BlockReference = CmpLst(0)

                            Dim ObjLst As New DBObjectCollection

                            RefObj.Explode(ObjLst)

                            If TypeOf ObjLst(0) Is Polyline Then

                                Using PlnCrv As Polyline = ObjLst(0)

                                    Points = SupExtEntity.Points(PlnCrv, TarSeg)

                                End Using

                            ElseIf TypeOf ObjLst(0) Is Polyline3d Then

                                Dim CurSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                                Using Plyln As Polyline3d = ObjLst(0)

                                    CurSpc.AppendEntity(Plyln)

                                    ActTrn.AddNewlyCreatedDBObject(Plyln, True)

                                    Points = SupExtEntity.Points(Plyln, TarSeg)

                                End Using

                            End If

                        End Using

                    End With

                    ActTrn.Abort()

                End Using

            Case "Circle"

                With DirectCast(ChkEnt, Circle)

                    If TarSeg = 0 Then

                        Points.Add(.Center)

                    Else

                        ' For any nonzero TarSeg the circle is sampled every 12 degrees from 0 to
                        ' 360 inclusive, giving 31 points whose first and last coincide. The
                        ' TarSeg value itself is not used.
                        Dim SegIdv As Double = 0.0

                        Do

                            Dim TarPnt As Point3d = SupExtMath.PntPolar(.Center, SegIdv, .Radius, Double.MinValue)

                            Points.Add(TarPnt) : SegIdv += 12

                        Loop While SegIdv <= 360.0

                    End If

                End With

            Case "CogoPoint"

                With DirectCast(ChkEnt, CivilDb.CogoPoint)

                    Points.Add(.Location)

                End With

            Case "Ellipse"

                With DirectCast(ChkEnt, Ellipse)

                    If TarSeg <> 0 Then

                        ' The full length comes from the distance at EndParam. A negative TarSeg
                        ' samples it in 50 equal steps, a positive one steps by TarSeg, and TarSeg
                        ' 0 returns no points.
                        Dim ElpArc As Double = .GetDistanceAtParameter(.EndParam)

                        Dim SegInv As Double = ElpArc / 50

                        If TarSeg > 0 Then SegInv = TarSeg

                        For SegIdv As Double = 0 To ElpArc Step SegInv

                            Points.Add(.GetPointAtDist(SegIdv))

                        Next

                    End If

                End With

            Case "Face"

                With DirectCast(ChkEnt, Face)

                    For Idv As Int32 = 0 To 3

                        Points.Add(.GetVertexAt(Idv))

                    Next

                    ' The four face vertices are followed by the first vertex again, giving five
                    ' points that close the outline.
                    Points.Add(Points.Item(0))

                End With

            Case "FeatureLine"

                Dim FeaLin As CivilDb.FeatureLine = DirectCast(ChkEnt, CivilDb.FeatureLine)

                With FeaLin

                    If TarSeg = -1 Then

                        Points = SupExtCurve.DeCurved(.BaseCurve)

                    ElseIf .EndParam > 0 Then

                        ' Feature line vertices sit at whole parameter values, so stepping by 1
                        ' from 0 to EndParam visits each vertex.
                        For Vrt As Double = 0 To .EndParam

                            Points.Add(.GetPointAtParameter(Vrt))

                        Next

                        If TarSeg > 0 Then

                            SupExtPoint3d.PurgeDups(Points, True)

                            Dim SegDic As New SortedDictionary(Of Double, Point3d)

                            For Each ObjVrt As Point3d In Points

                                Dim ObjDst As Double = .GetDistAtPoint(ObjVrt)

                                ' On a closed feature line the closing vertex lies at distance 0
                                ' again. Its key becomes the 2D length instead, so it sorts last
                                ' and does not clash with the start.
                                If ObjDst = 0 And SegDic.ContainsKey(ObjDst) Then

                                    SegDic.Add(SupExtCurve.Length2D(FeaLin), ObjVrt)

                                Else

                                    SegDic.Add(ObjDst, ObjVrt)

                                End If

                            Next

                            For PtrVrt As Int32 = 0 To Points.Count - 2

                                Dim SrcPnt As Point3d = Points.Item(PtrVrt + 0)
                                Dim TrgPnt As Point3d = Points.Item(PtrVrt + 1)

                                Dim SrcDst As Double = .GetDistAtPoint(SrcPnt)
                                Dim TrgDst As Double = .GetDistAtPoint(TrgPnt)

                                Dim LinLen As Double = TrgDst - SrcDst

                                ' Each span between consecutive vertices is split into CInt(span /
                                ' TarSeg) equal parts. A 25-unit span with TarSeg 10 gives parts
                                ' of 12.5. Keys already present, such as the next vertex's
                                ' distance, are not added twice, and the SortedDictionary rebuilds
                                ' the list in order along the line.
                                Dim SegLen As Double = LinLen / CInt(LinLen / TarSeg)

                                For SegDst As Double = SrcDst + SegLen To SrcDst + LinLen Step SegLen

                                    If Not SegDic.ContainsKey(SegDst) Then

                                        SegDic.Add(SegDst, .GetPointAtDist(SegDst))

                                    End If

                                Next

                            Next

                            Points.Clear()

                            For Each ObjKvp As KeyValuePair(Of Double, Point3d) In SegDic

                                Points.Add(ObjKvp.Value)

                            Next

                        End If

                    End If

                End With

            Case "Leader"

                Dim LdrEnt As Leader = DirectCast(ChkEnt, Leader)

                Points.Add(SupExtLeader.TipPoint(LdrEnt))
                Points.Add(SupExtLeader.BasePoint(LdrEnt))

            Case "MLeader"

                Dim MldEnt As MLeader = DirectCast(ChkEnt, MLeader)

                Points.Add(SupExtLeader.TipPoint(MldEnt))
                Points.Add(SupExtLeader.BasePoint(MldEnt))

            Case "Mline"

                With DirectCast(ChkEnt, Mline)

                    ' A temporary lightweight polyline through the Mline vertices, with the same
                    ' closed flag, is sampled instead. Converting the vertices to 2D drops their Z
                    ' values.
                    Using Marker As New Polyline(.NumberOfVertices)

                        For Idv As Int32 = 0 To .NumberOfVertices - 1

                            Marker.AddVertexAt(Idv, SupExtPoint3d.To2D(.VertexAt(Idv)), 0, 0, 0)

                        Next

                        Marker.Closed = .IsClosed

                        Points = SupExtEntity.Points(Marker, TarSeg)

                    End Using

                End With

            Case "MText"

                With DirectCast(ChkEnt, MText)

                    Points.Add(.Location)

                End With

            Case "Line"

                With DirectCast(ChkEnt, Line)

                    Points.Add(.StartPoint)

                    If TarSeg > 0 Then

                        ' The same equal-part rule as for arcs applies. A 30-unit line with TarSeg
                        ' 10 gives parts of 10 and points at 10, 20 and 30 between the start point
                        ' and EndPoint.
                        Dim SegIdv As Double = .Length / CInt(.Length / TarSeg)

                        For TarIdv As Double = SegIdv To .Length Step SegIdv

                            Points.Add(.GetPointAtDist(TarIdv))

                        Next

                    End If

                    Points.Add(.EndPoint)

                End With

            Case "ParcelSegment"

                Dim ParSeg As CivilDb.ParcelSegment = DirectCast(ChkEnt, CivilDb.ParcelSegment)

                    ' Vertices of the segment's base curve are taken at whole parameter values,
                    ' and the base curve is disposed afterwards.
                    Using TmpCrv As Curve = ParSeg.BaseCurve

                        For Idv As Double = 0 To TmpCrv.EndParam

                            Points.Add(TmpCrv.GetPointAtParameter(Idv))

                        Next

                    End Using

            Case "Pipe"

                With DirectCast(ChkEnt, CivilDb.Pipe)

                    If .SubEntityType = CivilDb.PipeSubEntityType.Straight Then

                        Points.Add(.StartPoint)
                        Points.Add(.EndPoint)

                    ElseIf .SubEntityType = CivilDb.PipeSubEntityType.Curved Then

                        ' A curved pipe is rebuilt as a temporary Arc from its 2D centre, radius
                        ' and angles and sampled through the Arc case. When the 2D arc is not
                        ' clockwise, the Arc is rotated 180 degrees about its centre first. Pipe
                        ' sub-entity types other than straight and curved give no points.
                        Dim PipCrv As CircularArc2d = .Curve2d
                        Dim StrAng As Double = PipCrv.StartAngle
                        Dim EndAng As Double = PipCrv.EndAngle
                        Using ArcObj As New Arc(SupExtPoint2d.To3D(PipCrv.Center), PipCrv.Radius, StrAng, EndAng)
                            If PipCrv.IsClockWise = False Then
                                ArcObj.TransformBy(Matrix3d.Rotation(Math.PI, New Vector3d(0.0, 0.0, 1.0), ArcObj.Center))
                            End If
                            Points = SupExtEntity.Points(ArcObj, TarSeg)
                        End Using

                    End If
                End With

            Case "DBPoint"

                With DirectCast(ChkEnt, DBPoint)

                    Points.Add(.Position)

                End With

            Case "PolyFaceMesh"

                With DirectCast(ChkEnt, PolyFaceMesh)

                    ' Iterating the mesh yields its sub-entity ids. Only vertex records contribute
                    ' positions, so face records are skipped, and the mesh must be
                    ' database-resident with a transaction open.
                    For Each MshVrt As ObjectId In DirectCast(ChkEnt, PolyFaceMesh)

                        Dim SegEnt As Entity = MshVrt.GetObject(OpenMode.ForRead)

                        If TypeOf SegEnt Is PolyFaceMeshVertex Then

                            With DirectCast(SegEnt, PolyFaceMeshVertex)

                                Points.Add(.Position)

                            End With

                        End If

                    Next

                End With

            Case "Polyline"

                With DirectCast(ChkEnt, Polyline)

                    ' TarSeg 0 gives each vertex, and a positive TarSeg also adds equal-part
                    ' points over the span that starts at each vertex. The last vertex's span ends
                    ' at EndParam, which for a closed polyline is the closing segment. A 30-unit
                    ' span with TarSeg 10 gives points at distances 10, 20 and 30 from its start.
                    ' TarSeg at or below -1 uses DeCurved instead.
                    If TarSeg > -1 Then

                        For Idv As Int32 = 0 To .NumberOfVertices - 1

                            Points.Add(.GetPoint3dAt(Idv))

                            If TarSeg > 0 Then

                                Dim StrSeg As Double = (DirectCast(ChkEnt, Curve)).GetDistanceAtParameter(GenInteger.ToDouble(Idv))

                                Dim EndSeg As Double = 0.0

                                If Idv < .NumberOfVertices - 1 Then

                                    EndSeg = (DirectCast(ChkEnt, Curve)).GetDistanceAtParameter(Idv + 1)

                                Else

                                    EndSeg = (DirectCast(ChkEnt, Curve)).GetDistanceAtParameter(DirectCast(ChkEnt, Curve).EndParam)

                                End If

                                Dim Distnc As Double = EndSeg - StrSeg

                                Dim SegInt As Double = Distnc / CInt(Distnc / TarSeg)

                                For AddSeg As Double = StrSeg + SegInt To StrSeg + Distnc Step SegInt

                                    Points.Add(DirectCast(ChkEnt, Curve).GetPointAtDist(AddSeg))

                                Next

                            End If

                        Next

                        If .Closed Then

                            ' A closed polyline gets its first point appended unless the last
                            ' point already matches it within SupExtPoint3d.FuzzEquals.
                            If Not SupExtPoint3d.FuzzEquals(SupExtPoint3d.First(Points), SupExtPoint3d.Last(Points), True) Then

                                Points.Add(Points.Item(0))

                            End If

                        End If

                    Else

                        Points = SupExtCurve.DeCurved(DirectCast(ChkEnt, Polyline))

                    End If

                End With

            Case "Polyline2d"

                With DirectCast(ChkEnt, Polyline2d)

                    ' Vertices of a database-resident polyline are opened through their ids,
                    ' skipping erased ones. For a polyline that is not in a database, the loop
                    ' takes the vertex objects directly. TarSeg is ignored, and closed polylines
                    ' repeat the first point without a fuzzy check.
                    If ChkEnt.ObjectId.IsResident Then

                        For Each ObjVrt As ObjectId In DirectCast(ChkEnt, Polyline2d)

                            If Not ObjVrt.IsErased Then

                                Dim PlyVrt As Vertex2d = ObjVrt.GetObject(OpenMode.ForRead)

                                Points.Add(PlyVrt.Position)

                            End If

                        Next

                    Else

                        For Each PlyVrt As Vertex2d In DirectCast(ChkEnt, Polyline2d)

                            Points.Add(PlyVrt.Position)

                        Next
                    End If
                    If .Closed Then Points.Add(Points.Item(0))

                End With

            Case "Polyline3d"

                With DirectCast(ChkEnt, Polyline3d)

                    ' Points are collected only when the parameter range starts at 0 and has a
                    ' nonzero end, and otherwise the list stays empty.
                    If .StartParam.Equals(0.0) Then

                        If Not .EndParam.Equals(0.0) Then

                            For TmpPrm As Double = 0 To .EndParam

                                Points.Add(.GetPointAtParameter(TmpPrm))

                            Next

                            If .Closed AndAlso
                              Not SupExtPoint3d.FuzzEquals(SupExtPoint3d.First(Points), SupExtPoint3d.Last(Points), True) Then

                                Points.Add(Points.Item(0))

                            End If

                            If TarSeg > 0 Then

                                SupExtPoint3d.PurgeDups(Points, True)

                                Dim SegDic As New SortedDictionary(Of Double, Point3d)

                                For Each ObjVrt As Point3d In Points

                                    ' Here a vertex whose distance is already a key is dropped,
                                    ' unlike the feature line case. The spans between vertices are
                                    ' measured as straight distances.
                                    Dim ObjDst As Double = .GetDistAtPoint(ObjVrt)

                                    If Not SegDic.ContainsKey(ObjDst) Then
                                        SegDic.Add(ObjDst, ObjVrt)
                                    End If

                                Next

                                For PtrVrt As Int32 = 0 To Points.Count - 2

                                    Dim SrcPnt As Point3d = Points.Item(PtrVrt + 0)
                                    Dim TrgPnt As Point3d = Points.Item(PtrVrt + 1)

                                    Dim SrcDst As Double = .GetDistAtPoint(SrcPnt)
                                    Dim LinLen As Double = SrcPnt.DistanceTo(TrgPnt)
                                    Dim SegLen As Double = LinLen / CInt(LinLen / TarSeg)

                                    For SegDst As Double = SrcDst + SegLen To SrcDst + LinLen Step SegLen

                                        If Not SegDic.ContainsKey(SegDst) Then SegDic.Add(SegDst, .GetPointAtDist(SegDst))

                                    Next

                                Next

                                Points.Clear()

                                For Each ObjKvp As KeyValuePair(Of Double, Point3d) In SegDic

                                    Points.Add(ObjKvp.Value)

                                Next

                            End If

                        End If

                    End If

                End With

            Case "RasterImage"

                Points = SupExtRasterRef.Corners(DirectCast(ChkEnt, RasterImage))

                Points.Add(Points.Item(0))

            Case "Solid"

                With DirectCast(ChkEnt, Solid)

                    ' A solid stores its third and fourth corners in crossed order, so the points
                    ' are taken as 0, 1, 3, 2 to follow the outline, and then 0 again to close it.
                    Points.Add(.GetPointAt(0))
                    Points.Add(.GetPointAt(1))
                    Points.Add(.GetPointAt(3))
                    Points.Add(.GetPointAt(2))
                    Points.Add(.GetPointAt(0))

                End With

            Case "Spline"

                With DirectCast(ChkEnt, Spline)

                    If TarSeg = 0 Then

                        ' With TarSeg 0, fit points are used when the spline has them, otherwise
                        ' points at whole parameter values from StartParam to EndParam. Spline
                        ' parameters are not vertex indices, so the count depends on the spline's
                        ' parameter range.
                        If .HasFitData Then

                            For FitPts As Int32 = 0 To .NumFitPoints - 1

                                Points.Add(.GetFitPointAt(FitPts))

                            Next

                        Else

                            For SplParam As Double = .StartParam To .EndParam

                                Points.Add(.GetPointAtParameter(SplParam))

                            Next

                        End If

                    ElseIf TarSeg <> 0 Then

                        ' A negative TarSeg samples in 100 equal steps of the length, and a
                        ' positive one steps by TarSeg. Interior points stop one step short of the
                        ' length, and the exact StartPoint and EndPoint are added around them.
                        Dim SplLen As Double = .GetDistanceAtParameter(.EndParam)

                        Dim SegInt As Double = SplLen / 100

                        If TarSeg > 0 Then SegInt = TarSeg

                        Points.Add(.StartPoint)

                        For SegLen As Double = SegInt To SplLen - SegInt Step SegInt

                            Dim EndPnt As Point3d = .GetPointAtDist(SegLen)
                            Points.Add(New Point3d(EndPnt.X, EndPnt.Y, EndPnt.Z))

                        Next

                        Points.Add(.EndPoint)

                    End If

                    If .Closed Then
                        Points.Add(Points.Item(0))
                    End If

                End With

            Case "Structure"

                With DirectCast(ChkEnt, CivilDb.Structure)

                    If .BoundingShape = CivilDb.BoundingShapeType.Cylinder Then

                        ' A cylindrical structure is sampled as a temporary circle at its
                        ' StartPoint with half its diameter as radius. TarSeg 0 therefore gives
                        ' only the centre, and any other value gives 31 points.
                        Dim CirRad As Double = .DiameterOrWidth * 0.5
                        Using CirObj As New Circle(.StartPoint, New Vector3d(0, 0, 1), CirRad)
                            Points = SupExtEntity.Points(CirObj, TarSeg)
                        End Using

                    ElseIf .BoundingShape = CivilDb.BoundingShapeType.Box Then

                        ' A box structure becomes a closed rectangle of five points. The direction
                        ' comes from GenMath.Math2Azimuth of the rotation, and the two end centres
                        ' lie half the Length on either side of Position. Each corner is offset by
                        ' half the width at 90 or 270 degrees from that direction, at Position's
                        ' Z. Any other bounding shape gives only the Position.
                        Dim RecCen As Double = GenMath.Math2Azimuth(.Rotation)
                        Dim RecWid As Double = .DiameterOrWidth * 0.5
                        Dim CenDst As Double = .Length * 0.5
                        Dim PlsPnt As Point3d = SupExtMath.PntPolar(.Position, RecCen, CenDst, Double.MinValue)
                        Dim MnsPnt As Point3d = SupExtMath.PntPolar(.Position, RecCen + 180, CenDst, Double.MinValue)
                        Points.Add(SupExtMath.PntPolar(PlsPnt, (RecCen + 270.0), RecWid, .Position.Z))
                        Points.Add(SupExtMath.PntPolar(MnsPnt, (RecCen + 270.0), RecWid, .Position.Z))
                        Points.Add(SupExtMath.PntPolar(MnsPnt, (RecCen + 90.0), RecWid, .Position.Z))
                        Points.Add(SupExtMath.PntPolar(PlsPnt, (RecCen + 90.0), RecWid, .Position.Z))
                        Points.Add(Points.Item(0))

                    Else

                        Points.Add(.Position)

                    End If

                End With

            Case "SurveyFigure"

                Dim SrvFig As CivilDb.SurveyFigure = DirectCast(ChkEnt, CivilDb.SurveyFigure)

                With SrvFig

                    ' Nothing is collected unless EndParam is positive. A negative TarSeg other
                    ' than -1 also gives an empty list.
                    If .EndParam > 0 Then

                        If TarSeg = -1 Then
                            If TypeOf .BaseCurve Is Polyline Then
                                Points = SupExtCurve.DeCurved(DirectCast(.BaseCurve, Polyline))
                            ElseIf TypeOf .BaseCurve Is Polyline3d Then
                                Points = SupExtCurve.Points(DirectCast(.BaseCurve, Polyline3d))
                            End If
                        ElseIf TarSeg = 0 Then
                            For TarVtx As Double = 0 To .EndParam
                                Points.Add(.GetPointAtParameter(TarVtx))
                            Next
                        ElseIf TarSeg > 0 Then
                            ' Positive spacing steps from 0 up to the figure's 2D length, so the
                            ' end is included only when that length is a multiple of TarSeg.
                            For TarVtx As Double = 0 To SupExtCurve.Length2D(SrvFig) Step TarSeg
                                Dim TarPnt As Point3d = .GetPointAtDist(TarVtx)
                                Points.Add(TarPnt)
                            Next
                        End If

                    End If

                End With

            Case "DBText"

                With DirectCast(ChkEnt, DBText)

                    Points.Add(.Position)

                End With

        End Select

    End Function

#End Region
#Region "Color Is Named Or Index [BYLAYER, BYBLOCK]"

    ''' <summary>
    ''' Only a ByLayer entity, colour index 256, is resolved. An ACI layer colour gives its index,
    ''' and a layer with a true colour gives the nearest ACI from LookUpAci. For an entity with any
    ''' other colour index, the initial 256 is returned unchanged.
    ''' </summary>
    Public Function ColorShown(ChkEnt As Entity) As Int32

        ColorShown = 256

        If ChkEnt.Color.ColorIndex = 256 Then

            Dim LayRcd As LayerTableRecord = ChkEnt.LayerId.GetObject(OpenMode.ForRead)

            If LayRcd.Color.ColorMethod = Autodesk.AutoCAD.Colors.ColorMethod.ByAci Then

                ColorShown = LayRcd.Color.ColorIndex

            Else

                ColorShown =
                    Autodesk.AutoCAD.Colors.EntityColor.LookUpAci(LayRcd.Color.Red, LayRcd.Color.Green, LayRcd.Color.Blue)

            End If

        End If

    End Function

#End Region
#Region "Color Is RBG [BYLAYER, BYBLOCK]"

    ''' <summary>
    ''' A ByLayer entity takes the layer's colour, while any other entity takes its own colour
    ''' value, returned as a System.Drawing.Color. Alpha is applied only when the entity's
    ''' transparency is set by alpha, using the layer's alpha for ByLayer colour. When reading that
    ''' alpha throws, the colour is returned fully opaque with alpha 255.
    ''' </summary>
    Public Function TrueColor(ChkEnt As Entity) As Color

        If ChkEnt.ColorIndex = 256 Then

            Dim LayRcd As LayerTableRecord = ChkEnt.LayerId.GetObject(OpenMode.ForRead)

            TrueColor = LayRcd.Color.ColorValue

            If ChkEnt.Transparency.IsByAlpha Then

                Try

                    TrueColor = Color.FromArgb(LayRcd.Transparency.Alpha, TrueColor.R, TrueColor.G, TrueColor.B)

                Catch ex As Exception

                    TrueColor = Color.FromArgb(255, TrueColor.R, TrueColor.G, TrueColor.B)

                End Try

            End If

        Else

            TrueColor = ChkEnt.Color.ColorValue

            If ChkEnt.Transparency.IsByAlpha Then

                Try

                    TrueColor = Color.FromArgb(ChkEnt.Transparency.Alpha, TrueColor.R, TrueColor.G, TrueColor.B)

                Catch ex As Exception

                    TrueColor = Color.FromArgb(255, TrueColor.R, TrueColor.G, TrueColor.B)

                End Try

            End If

        End If

    End Function

#End Region
#Region "Internal Methods"

    ''' <summary>
    ''' A line gives one segment. A lightweight polyline gives one segment per vertex pair, with the
    ''' bulge taken from the starting vertex. Any other type returns an empty list.
    ''' </summary>
    Public Function Segments(ChkEnt As Entity) As List(Of Segment)

        Segments = New List(Of Segment)

        If TypeOf ChkEnt Is Line Then

            With DirectCast(ChkEnt, Line)

                Dim NewSeg As New Segment

                NewSeg.BegPnt = .StartPoint
                NewSeg.EndPnt = .EndPoint

                Segments.Add(NewSeg)

            End With

        ElseIf TypeOf ChkEnt Is Polyline Then

            With DirectCast(ChkEnt, Polyline)

                ' An open polyline with n vertices gives n - 1 segments, and a closed one gives n,
                ' the last running from the final vertex back to vertex 0. A closed four-vertex
                ' polyline yields the segments 0-1, 1-2, 2-3 and 3-0. A polyline with one vertex
                ' gives a bound of -1, so no segments at all.
                Dim TrmPnt As Integer =
                    IIf(.Closed, .NumberOfVertices - 1, .NumberOfVertices - 2)

                For Vrt = 0 To TrmPnt

                    Dim SrcPtr As Integer
                    Dim TrgPtr As Integer

                    If Vrt < .NumberOfVertices - 1 Then
                        SrcPtr = Vrt : TrgPtr = Vrt + 1
                    Else
                        SrcPtr = .NumberOfVertices - 1 : TrgPtr = 0
                    End If

                    Dim NewSeg As New Segment

                    NewSeg.BegPnt = .GetPoint3dAt(SrcPtr)
                    NewSeg.EndPnt = .GetPoint3dAt(TrgPtr)
                    NewSeg.BulFac = .GetBulgeAt(SrcPtr)

                    Segments.Add(NewSeg)

                Next

            End With

        End If

    End Function

#End Region
End Module
