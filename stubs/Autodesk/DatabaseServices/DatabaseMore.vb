' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): database settings, copying between drawings, views, groups, layouts.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' Imitates part of the drawing database API: unit conversion through the length of each unit
    ''' in metres, drawing-wide settings kept as plain properties, the default records and
    ''' named-object dictionaries a new drawing gets, and copying between drawings. The Insert,
    ''' Wblock, clone and xref paths each build a DbCopier, and entities bound for a block go
    ''' through CopyInto. CopyInto brings along the layers, linetypes, text styles, registered
    ''' applications and blocks they name, and the destination's same-named record wins. Layouts
    ''' live in the ACAD_LAYOUT dictionary, and LayoutManager always acts on
    ''' HostApplicationServices.WorkingDatabase, tracking the current layout by name. Plot settings
    ''' are only stored, while highlighting and closing input do nothing.
    ''' </summary>
    Public Enum UnitsValue
        Undefined = 0
        Inches = 1
        Feet = 2
        Miles = 3
        Millimeters = 4
        Centimeters = 5
        Meters = 6
        Kilometers = 7
        Microinches = 8
        Mils = 9
        Yards = 10
        Angstroms = 11
        Nanometers = 12
        Microns = 13
        Decimeters = 14
        Dekameters = 15
        Hectometers = 16
        Gigameters = 17
        Astronomical = 18
        LightYears = 19
        Parsecs = 20
        USSurveyFeet = 21
        USSurveyInch = 22
        USSurveyYard = 23
        USSurveyMile = 24
    End Enum

    Public NotInheritable Class UnitsConverter
        ''' <summary>The length of one unit in metres.</summary>
        Private Shared Function Metres(ByVal U As UnitsValue) As Double
            Select Case U
                Case UnitsValue.Inches : Return 0.0254
                Case UnitsValue.Feet : Return 0.3048
                Case UnitsValue.Miles : Return 1609.344
                Case UnitsValue.Millimeters : Return 0.001
                Case UnitsValue.Centimeters : Return 0.01
                Case UnitsValue.Meters : Return 1
                Case UnitsValue.Kilometers : Return 1000
                Case UnitsValue.Microinches : Return 0.0000000254
                Case UnitsValue.Mils : Return 0.0000254
                Case UnitsValue.Yards : Return 0.9144
                Case UnitsValue.Angstroms : Return 0.0000000001
                Case UnitsValue.Nanometers : Return 0.000000001
                Case UnitsValue.Microns : Return 0.000001
                Case UnitsValue.Decimeters : Return 0.1
                Case UnitsValue.Dekameters : Return 10
                Case UnitsValue.Hectometers : Return 100
                Case UnitsValue.Gigameters : Return 1000000000.0
                Case UnitsValue.Astronomical : Return 149597870700.0
                Case UnitsValue.LightYears : Return 9460730472580800.0
                Case UnitsValue.Parsecs : Return 30856775814913673.0
                Case UnitsValue.USSurveyFeet : Return 1200.0 / 3937.0
                Case UnitsValue.USSurveyInch : Return 100.0 / 3937.0
                Case UnitsValue.USSurveyYard : Return 3600.0 / 3937.0
                Case UnitsValue.USSurveyMile : Return 6336000.0 / 3937.0
            End Select
            Return 1
        End Function
        Public Shared Function GetConversionFactor(ByVal FromUnits As UnitsValue, ByVal ToUnits As UnitsValue) As Double
            If FromUnits = UnitsValue.Undefined OrElse ToUnits = UnitsValue.Undefined Then Return 1
            Return Metres(FromUnits) / Metres(ToUnits)
        End Function
    End Class

    Public Structure DatabaseSummaryInfo
        Public Property Title As String
        Public Property Subject As String
        Public Property Author As String
        Public Property Keywords As String
        Public Property Comments As String
        Public Property LastSavedBy As String
        Public Property RevisionNumber As String
        Public Property HyperlinkBase As String
    End Structure

    Public Class DatabaseSummaryInfoBuilder
        Public Property Title As String = ""
        Public Property Subject As String = ""
        Public Property Author As String = ""
        Public Property Keywords As String = ""
        Public Property Comments As String = ""
        Public Property LastSavedBy As String = ""
        Public Property RevisionNumber As String = ""
        Public Property HyperlinkBase As String = ""
        Public Sub New()
        End Sub
        Public Sub New(ByVal Info As DatabaseSummaryInfo)
            Title = Info.Title : Subject = Info.Subject : Author = Info.Author : Keywords = Info.Keywords
            Comments = Info.Comments : LastSavedBy = Info.LastSavedBy : RevisionNumber = Info.RevisionNumber : HyperlinkBase = Info.HyperlinkBase
        End Sub
        Public ReadOnly Property ToDatabaseSummaryInfo As DatabaseSummaryInfo
            Get
                Return New DatabaseSummaryInfo With {.Title = Title, .Subject = Subject, .Author = Author, .Keywords = Keywords, .Comments = Comments, .LastSavedBy = LastSavedBy, .RevisionNumber = RevisionNumber, .HyperlinkBase = HyperlinkBase}
            End Get
        End Property
    End Class

    Partial Public Class Database

        Public ReadOnly Property ViewTableId As ObjectId
        Public ReadOnly Property ViewportTableId As ObjectId
        Public ReadOnly Property DimStyleTableId As ObjectId
        Public Property Textsize As Double = 2.5
        Public Property Textstyle As ObjectId
        Public Property Dimscale As Double = 1
        Public Property Lunits As Integer = 2
        Public Property Luprec As Integer = 4
        Public Property Insunits As UnitsValue = UnitsValue.Meters
        Public Property Measurement As MeasurementValue = MeasurementValue.Metric
        Public Property Ltscale As Double = 1
        Public Property Pdmode As Integer
        Public Property Pdsize As Double
        Public Property Elevation As Double
        Public Property Cecolor As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256)
        Public Property Celtype As ObjectId
        Public Property Cmlscale As Double = 1
        Public Property Cmljust As Integer
        Public Property CmlstyleID As ObjectId
        Public Property Tablestyle As ObjectId
        Public Property Regenmode As Integer = 1
        Public Property Limmin As Point2d
        Public Property Limmax As Point2d = New Point2d(420, 297)
        Public Property FingerprintGuid As String = Guid.NewGuid().ToString("B").ToUpperInvariant()
        Public Property VersionGuid As String = Guid.NewGuid().ToString("B").ToUpperInvariant()
        Public Property OriginalFileName As String = ""
        Public Property SummaryInfo As DatabaseSummaryInfo
        <NoFile>
        Public Property ThumbnailBitmap As System.Drawing.Bitmap
        Friend CurrentLayoutName As String = "Model"

        ''' <summary>Stand-in's own: the records and dictionaries a new drawing starts with.</summary>
        Private Sub BuildDefaults()
            _Textstyle = CType(TextStyleTableId.Target, TextStyleTable).Item("Standard")
            _Celtype = CType(LinetypeTableId.Target, LinetypeTable).Item("ByLayer")
            CType(ViewportTableId.Target, ViewportTable).AddRecord(New ViewportTableRecord() With {.Name = "*Active"})
            CType(DimStyleTableId.Target, DimStyleTable).AddRecord(New DimStyleTableRecord() With {.Name = "Standard"})
            NodDictionary("ACAD_GROUP")
            Dim Lay As DBDictionary = NodDictionary("ACAD_LAYOUT")
            Lay.SetAt("Model", New Layout() With {.LayoutName = "Model", .ModelType = True, .BlockTableRecordId = SymbolUtilityServices.GetBlockModelSpaceId(Me), .TabOrder = 0})
            Lay.SetAt("Layout1", New Layout() With {.LayoutName = "Layout1", .BlockTableRecordId = SymbolUtilityServices.GetBlockPaperSpaceId(Me), .TabOrder = 1})
            For Each Btr As BlockTableRecord In {SymbolUtilityServices.GetBlockModelSpaceId(Me).Target, SymbolUtilityServices.GetBlockPaperSpaceId(Me).Target}
                Btr.LayoutRef = CType(Lay.Values.First(Function(L) CType(L, Layout).BlockTableRecordId.Target Is Btr), Layout)
            Next
            _Tablestyle = NodDictionary("ACAD_TABLESTYLE").SetAt("Standard", New TableStyle() With {.Name = "Standard"})
            _CmlstyleID = NodDictionary("ACAD_MLINESTYLE").SetAt("Standard", New MlineStyle() With {.Name = "Standard"})
        End Sub

        ''' <summary>Stand-in's own: the dictionary under Key in the named-objects dictionary, made when missing.</summary>
        Friend Function NodDictionary(ByVal Key As String) As DBDictionary
            Dim Nod As DBDictionary = CType(NamedObjectsDictionaryId.Target, DBDictionary)
            If Nod.Contains(Key) Then Return CType(Nod.GetAt(Key).Target, DBDictionary)
            Dim D As New DBDictionary()
            Nod.SetAt(Key, D)
            Return D
        End Function

        Public ReadOnly Property GroupDictionaryId As ObjectId
            Get
                Return NodDictionary("ACAD_GROUP").ObjectId
            End Get
        End Property
        Public ReadOnly Property LayoutDictionaryId As ObjectId
            Get
                Return NodDictionary("ACAD_LAYOUT").ObjectId
            End Get
        End Property
        Public ReadOnly Property TableStyleDictionaryId As ObjectId
            Get
                Return NodDictionary("ACAD_TABLESTYLE").ObjectId
            End Get
        End Property
        Public ReadOnly Property MLStyleDictionaryId As ObjectId
            Get
                Return NodDictionary("ACAD_MLINESTYLE").ObjectId
            End Get
        End Property
        Public ReadOnly Property LayerZero As ObjectId
            Get
                Return SymbolUtilityServices.GetLayerZeroId(Me)
            End Get
        End Property
        Public ReadOnly Property ContinuousLinetype As ObjectId
            Get
                Return SymbolUtilityServices.GetLinetypeContinuousId(Me)
            End Get
        End Property
        Public ReadOnly Property TileMode As Boolean
            Get
                Return String.Equals(CurrentLayoutName, "Model", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        ''' <summary>Stand-in's own: the extents of the model space's entities that have any.</summary>
        Private Function ModelExtents() As Extents3d?
            Dim Ms As BlockTableRecord = CType(SymbolUtilityServices.GetBlockModelSpaceId(Me).Target, BlockTableRecord)
            Dim E As New Extents3d(), Any As Boolean = False
            For Each Ent As Entity In Ms.Entities
                If Ent.IsErased OrElse Not Ent.Visible Then Continue For
                Dim Pts As IEnumerable(Of Point3d) = Nothing
                Try
                    Pts = Ent.ExtentPoints()
                Catch Ex As System.Exception
                End Try
                If Pts Is Nothing Then Continue For
                For Each P As Point3d In Pts
                    E.AddPoint(P) : Any = True
                Next
            Next
            If Not Any Then Return Nothing
            Return E
        End Function
        ''' <summary>As the host: an empty drawing has its extents the wrong way round (1E20 / -1E20).</summary>
        Public ReadOnly Property Extmin As Point3d
            Get
                Dim E As Extents3d? = ModelExtents()
                Return If(E.HasValue, E.Value.MinPoint, New Point3d(1.0E+20, 1.0E+20, 1.0E+20))
            End Get
        End Property
        Public ReadOnly Property Extmax As Point3d
            Get
                Dim E As Extents3d? = ModelExtents()
                Return If(E.HasValue, E.Value.MaxPoint, New Point3d(-1.0E+20, -1.0E+20, -1.0E+20))
            End Get
        End Property
        ''' <summary>Extmin/Extmax are worked out from the entities each time they are read.</summary>
        Public Sub UpdateExt(ByVal DoBestFit As Boolean)
        End Sub

        ''' <summary>Keeps in Ids only the objects nothing refers to (by id, by owner-free reference or by name).</summary>
        Public Sub Purge(ByVal Ids As ObjectIdCollection)
            Dim Used As New HashSet(Of DBObject)
            Dim Names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each Obj As DBObject In AllObjects()
                For Each F As Reflection.FieldInfo In ObjectState.Fields(Obj.GetType())
                    If F.Name = "Owner" OrElse F.Name = "ExtDict" Then Continue For
                    Dim V As Object = F.GetValue(Obj)
                    If TypeOf V Is ObjectId Then
                        Dim T As DBObject = DirectCast(V, ObjectId).Target
                        If T IsNot Nothing AndAlso T IsNot Obj Then Used.Add(T)
                    ElseIf TypeOf V Is DBObject AndAlso V IsNot Obj AndAlso DirectCast(V, DBObject).Owner IsNot Obj Then
                        Used.Add(DirectCast(V, DBObject))
                    End If
                Next
                Dim Ent As Entity = TryCast(Obj, Entity)
                If Ent IsNot Nothing Then Names.Add("L:" & Ent.Layer) : Names.Add("T:" & Ent.Linetype)
                If TypeOf Obj Is LayerTableRecord Then Names.Add("T:" & CType(Obj, LayerTableRecord).LinetypeName)
                If TypeOf Obj Is DBText Then Names.Add("S:" & CType(Obj, DBText).TextStyleName)
                If TypeOf Obj Is MText Then Names.Add("S:" & CType(Obj, MText).TextStyleName)
            Next
            Dim Keep As String() = {"0", "Continuous", "ByLayer", "ByBlock", "Standard", BlockTableRecord.ModelSpace, BlockTableRecord.PaperSpace}
            For I As Integer = Ids.Count - 1 To 0 Step -1
                Dim T As DBObject = Ids(I).Target
                Dim InUse As Boolean = T Is Nothing OrElse Used.Contains(T)
                If Not InUse AndAlso TypeOf T Is SymbolTableRecord Then
                    Dim Nm As String = CType(T, SymbolTableRecord).Name
                    If Keep.Contains(Nm, StringComparer.OrdinalIgnoreCase) Then InUse = True
                    If TypeOf T Is LayerTableRecord Then InUse = InUse OrElse Names.Contains("L:" & Nm) OrElse Clayer.Target Is T
                    If TypeOf T Is LinetypeTableRecord Then InUse = InUse OrElse Names.Contains("T:" & Nm)
                    If TypeOf T Is TextStyleTableRecord Then InUse = InUse OrElse Names.Contains("S:" & Nm) OrElse Textstyle.Target Is T
                    If TypeOf T Is BlockTableRecord AndAlso CType(T, BlockTableRecord).IsLayout Then InUse = True
                End If
                If InUse Then Ids.RemoveAt(I)
            Next
        End Sub

        ''' <summary>Reads linetype definitions (*NAME,description / A,dash,...) from a .lin file; Name "*" loads all.</summary>
        Public Sub LoadLineTypeFile(ByVal Name As String, ByVal FileName As String)
            Dim Path As String = HostApplicationServices.Current.FindFile(FileName, Me, FindFileHint.LinetypeFile)
            Dim Lines As String() = IO.File.ReadAllLines(Path)
            Dim Lt As LinetypeTable = CType(LinetypeTableId.Target, LinetypeTable)
            Dim Found As Boolean = False
            For I As Integer = 0 To Lines.Length - 1
                Dim Ln As String = Lines(I).Trim()
                If Not Ln.StartsWith("*") Then Continue For
                Dim C As Integer = Ln.IndexOf(","c)
                Dim Nm As String = If(C < 0, Ln.Substring(1), Ln.Substring(1, C - 1)).Trim()
                If Name <> "*" AndAlso Not String.Equals(Nm, Name, StringComparison.OrdinalIgnoreCase) Then Continue For
                Found = True
                If Lt.Has(Nm) Then Continue For
                Dim Rec As New LinetypeTableRecord() With {.Name = Nm, .AsciiDescription = If(C < 0, "", Ln.Substring(C + 1).Trim())}
                If I + 1 < Lines.Length AndAlso Lines(I + 1).Trim().StartsWith("A", StringComparison.OrdinalIgnoreCase) Then
                    Dim Dashes As New List(Of Double)
                    For Each Part As String In Lines(I + 1).Trim().Substring(1).Split(","c)
                        Dim D As Double
                        If Double.TryParse(Part.Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, D) Then Dashes.Add(D)
                    Next
                    Rec.NumDashes = Dashes.Count
                    For K As Integer = 0 To Dashes.Count - 1
                        Rec.SetDashLengthAt(K, Dashes(K))
                    Next
                    Rec.PatternLength = Dashes.Sum(Function(D) Math.Abs(D))
                End If
                Lt.AddRecord(Rec)
            Next
            If Not Found Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, "linetype " & Name & " not in " & FileName)
        End Sub

        ' ---------------------------------------------------------------- copying objects between databases

        ''' <summary>Inserts the other drawing's model space as block Name of this drawing; returns the block's id.</summary>
        Public Function Insert(ByVal BlockName As String, ByVal Source As Database, ByVal PreserveSourceDatabase As Boolean) As ObjectId
            Dim Bt As BlockTable = CType(BlockTableId.Target, BlockTable)
            If Bt.Has(BlockName) Then Return Bt(BlockName)
            Dim Btr As New BlockTableRecord() With {.Name = BlockName}
            Bt.AddRecord(Btr)
            Dim Copier As New DbCopier(Source, Me, Nothing)
            For Each Ent As Entity In Source.ModelSpaceEntities()
                Copier.CopyInto(Ent, Btr, Matrix3d.Identity)
            Next
            Return Btr.ObjectId
        End Function
        Public Function Insert(ByVal SourceBlockName As String, ByVal DestinationBlockName As String, ByVal Source As Database, ByVal PreserveSourceDatabase As Boolean) As ObjectId
            Dim Sbt As BlockTable = CType(Source.BlockTableId.Target, BlockTable)
            Dim Bt As BlockTable = CType(BlockTableId.Target, BlockTable)
            If Bt.Has(DestinationBlockName) Then Return Bt(DestinationBlockName)
            Dim Btr As New BlockTableRecord() With {.Name = DestinationBlockName}
            Bt.AddRecord(Btr)
            Dim Copier As New DbCopier(Source, Me, Nothing)
            For Each Ent As Entity In CType(Sbt(SourceBlockName).Target, BlockTableRecord).Entities.Where(Function(E) Not E.IsErased).ToList()
                Copier.CopyInto(Ent, Btr, Matrix3d.Identity)
            Next
            Return Btr.ObjectId
        End Function
        ''' <summary>Copies the other drawing's model space into this one's, transformed.</summary>
        Public Sub Insert(ByVal Transform As Matrix3d, ByVal Source As Database, ByVal PreserveSourceDatabase As Boolean)
            Dim Ms As BlockTableRecord = CType(SymbolUtilityServices.GetBlockModelSpaceId(Me).Target, BlockTableRecord)
            Dim Copier As New DbCopier(Source, Me, Nothing)
            For Each Ent As Entity In Source.ModelSpaceEntities()
                Copier.CopyInto(Ent, Ms, Transform)
            Next
        End Sub

        Friend Function ModelSpaceEntities() As List(Of Entity)
            Return CType(SymbolUtilityServices.GetBlockModelSpaceId(Me).Target, BlockTableRecord).Entities.Where(Function(E) Not E.IsErased).ToList()
        End Function

        ''' <summary>A new drawing whose model space holds copies of the block's entities (the block's origin at 0,0,0).</summary>
        Public Function Wblock(ByVal BlockId As ObjectId) As Database
            Dim Btr As BlockTableRecord = CType(BlockId.Target, BlockTableRecord)
            Dim NewDb As New Database(True, True)
            Dim Ms As BlockTableRecord = CType(SymbolUtilityServices.GetBlockModelSpaceId(NewDb).Target, BlockTableRecord)
            Dim Copier As New DbCopier(Me, NewDb, Nothing)
            Dim M As Matrix3d = Matrix3d.Displacement(Btr.Origin.GetVectorTo(Point3d.Origin))
            For Each Ent As Entity In Btr.Entities.Where(Function(E) Not E.IsErased).ToList()
                Copier.CopyInto(Ent, Ms, M)
            Next
            Return NewDb
        End Function
        ''' <summary>A copy of the whole drawing.</summary>
        Public Function Wblock() As Database
            Return Wblock(SymbolUtilityServices.GetBlockModelSpaceId(Me))
        End Function
        Public Function Wblock(ByVal Ids As ObjectIdCollection, ByVal BasePoint As Point3d) As Database
            Dim NewDb As New Database(True, True)
            Dim Ms As BlockTableRecord = CType(SymbolUtilityServices.GetBlockModelSpaceId(NewDb).Target, BlockTableRecord)
            Dim Copier As New DbCopier(Me, NewDb, Nothing)
            Dim M As Matrix3d = Matrix3d.Displacement(BasePoint.GetVectorTo(Point3d.Origin))
            For Each Id As ObjectId In Ids
                Dim Ent As Entity = TryCast(Id.Target, Entity)
                If Ent IsNot Nothing Then Copier.CopyInto(Ent, Ms, M)
            Next
            Return NewDb
        End Function

        ''' <summary>Copies the objects into the owner (a block of this drawing); Mapping gets each original's copy.</summary>
        Public Sub DeepCloneObjects(ByVal Ids As ObjectIdCollection, ByVal OwnerId As ObjectId, ByVal Mapping As IdMapping, ByVal DeferXlation As Boolean)
            CloneInto(Ids, OwnerId, Mapping)
        End Sub
        ''' <summary>Copies the objects into the owner, a block of another drawing; records they use come along.</summary>
        Public Sub WblockCloneObjects(ByVal Ids As ObjectIdCollection, ByVal OwnerId As ObjectId, ByVal Mapping As IdMapping, ByVal Cloning As DuplicateRecordCloning, ByVal DeferTranslation As Boolean)
            ' Cloning is ignored, so a record already in the destination under the same name is
            ' always kept, much as with Ignore. AutoCAD applies Replace or the name-mangling modes
            ' when they are asked for.
            CloneInto(Ids, OwnerId, Mapping)
        End Sub
        Private Sub CloneInto(ByVal Ids As ObjectIdCollection, ByVal OwnerId As ObjectId, ByVal Mapping As IdMapping)
            Dim Dest As Database = OwnerId.Database
            Dim Owner As DBObject = OwnerId.Target
            Dim Copier As New DbCopier(Me, Dest, Mapping)
            For Each Id As ObjectId In Ids
                Dim Src As DBObject = Id.Target
                If Src Is Nothing Then Continue For
                Dim Cpy As DBObject
                If TypeOf Src Is Entity AndAlso TypeOf Owner Is BlockTableRecord Then
                    Cpy = Copier.CopyInto(CType(Src, Entity), CType(Owner, BlockTableRecord), Matrix3d.Identity)
                ElseIf TypeOf Src Is SymbolTableRecord AndAlso TypeOf Owner Is SymbolTable Then
                    Cpy = Copier.Record(CType(Src, SymbolTableRecord))
                ElseIf TypeOf Owner Is DBDictionary Then
                    Cpy = CType(Src.Clone(), DBObject)
                    Dim Key As String = If(CType(Src.Owner, DBDictionary)?.NameAt(Src.ObjectId), "*")
                    CType(Owner, DBDictionary).SetAt(Key, Cpy)
                    Dest.TransactionManager.AddNewlyCreatedDBObject(Cpy, True)
                Else
                    Throw New Runtime.Exception(ErrorStatus.NotApplicable, "clone of " & Src.GetType().Name & " into " & Owner.GetType().Name)
                End If
                Mapping.Add(New IdPair(Src.ObjectId, Cpy.ObjectId, True))
            Next
        End Sub

        ''' <summary>Attaches a drawing as an external reference: a block named Name holding the drawing's model space.</summary>
        Public Function AttachXref(ByVal FileName As String, ByVal BlockName As String) As ObjectId
            Dim Bt As BlockTable = CType(BlockTableId.Target, BlockTable)
            Dim Btr As New BlockTableRecord() With {.Name = BlockName, .PathName = FileName, .XrefKind = 1}
            Bt.AddRecord(Btr)
            If IO.File.Exists(FileName) Then
                Using Src As New Database(False, True)
                    Src.ReadDwgFile(FileName, IO.FileShare.Read, True, "")
                    Dim Copier As New DbCopier(Src, Me, Nothing)
                    For Each Ent As Entity In Src.ModelSpaceEntities()
                        Copier.CopyInto(Ent, Btr, Matrix3d.Identity)
                    Next
                End Using
            End If
            Return Btr.ObjectId
        End Function

        ''' <summary>
        ''' The body is empty. AutoCAD's CloseInput reads in every object not yet loaded and, when
        ''' CloseFile is True, closes the drawing file.
        ''' </summary>
        Public Sub CloseInput(ByVal CloseFile As Boolean)
        End Sub

    End Class

    Public Enum MeasurementValue
        English = 0
        Metric = 1
    End Enum

    Public Enum DuplicateRecordCloning
        NotApplicable = 0
        Ignore = 1
        Replace = 2
        XrefMangleName = 3
        MangleName = 4
    End Enum

    ''' <summary>Stand-in's own: copies entities from one drawing into a block of another (or the same) and brings the records they name.</summary>
    Friend NotInheritable Class DbCopier
        Private ReadOnly Src As Database, Dest As Database
        Private ReadOnly Map As IdMapping
        Private ReadOnly Blocks As New Dictionary(Of BlockTableRecord, BlockTableRecord)

        Friend Sub New(ByVal Src As Database, ByVal Dest As Database, ByVal Map As IdMapping)
            Me.Src = Src : Me.Dest = Dest : Me.Map = Map
        End Sub

        ''' <summary>The destination's record of the same name (the destination's wins), copied over where missing.</summary>
        Friend Function Record(ByVal Rec As SymbolTableRecord) As SymbolTableRecord
            If Rec Is Nothing Then Return Nothing
            If Src Is Dest Then Return Rec
            Dim Tbl As SymbolTable = CType(Dest.Objects.Values.First(Function(O) O.GetType() Is Rec.Owner.GetType() AndAlso O.Owner Is Nothing), SymbolTable)
            If Tbl.Has(Rec.Name) Then Return CType(Tbl(Rec.Name).Target, SymbolTableRecord)
            If TypeOf Rec Is BlockTableRecord Then Return Block(CType(Rec, BlockTableRecord))
            Dim Cpy As SymbolTableRecord = CType(Rec.Clone(), SymbolTableRecord)
            Tbl.AddRecord(Cpy)
            If TypeOf Cpy Is LayerTableRecord Then Named(Of LinetypeTable)(CType(Cpy, LayerTableRecord).LinetypeName, Src.LinetypeTableId)
            Return Cpy
        End Function

        Private Sub Named(Of T As SymbolTable)(ByVal Name As String, ByVal SrcTableId As ObjectId)
            If String.IsNullOrEmpty(Name) Then Return
            Dim Tbl As SymbolTable = CType(SrcTableId.Target, SymbolTable)
            If Tbl.Has(Name) Then Record(CType(Tbl(Name).Target, SymbolTableRecord))
        End Sub

        Private Function Block(ByVal Btr As BlockTableRecord) As BlockTableRecord
            If Src Is Dest Then Return Btr
            Dim Got As BlockTableRecord = Nothing
            If Blocks.TryGetValue(Btr, Got) Then Return Got
            Dim Bt As BlockTable = CType(Dest.BlockTableId.Target, BlockTable)
            If Bt.Has(Btr.Name) Then Got = CType(Bt(Btr.Name).Target, BlockTableRecord) : Blocks(Btr) = Got : Return Got
            Got = New BlockTableRecord() With {.Name = Btr.Name, .Origin = Btr.Origin, .Comments = Btr.Comments}
            Bt.AddRecord(Got)
            Blocks(Btr) = Got
            For Each Ent As Entity In Btr.Entities.Where(Function(E) Not E.IsErased).ToList()
                CopyInto(Ent, Got, Matrix3d.Identity)
            Next
            Return Got
        End Function

        ''' <summary>Appends a copy of the entity, transformed, to the block; returns the copy.</summary>
        Friend Function CopyInto(ByVal Ent As Entity, ByVal Btr As BlockTableRecord, ByVal M As Matrix3d) As Entity
            Dim Cpy As Entity = CType(Ent.Clone(), Entity)
            If Src IsNot Dest Then
                Named(Of LayerTable)(Ent.Layer, Src.LayerTableId)
                Named(Of LinetypeTable)(Ent.Linetype, Src.LinetypeTableId)
                If TypeOf Ent Is DBText Then Named(Of TextStyleTable)(CType(Ent, DBText).TextStyleName, Src.TextStyleTableId)
                If TypeOf Ent Is MText Then Named(Of TextStyleTable)(CType(Ent, MText).TextStyleName, Src.TextStyleTableId)
                Dim Br As BlockReference = TryCast(Cpy, BlockReference)
                If Br IsNot Nothing AndAlso Br.BlockRec IsNot Nothing Then Br.BlockRec = Block(Br.BlockRec)
                For Each V As TypedValue In Ent.XDataList
                    If V.TypeCode = DxfCode.ExtendedDataRegAppName Then Named(Of RegAppTable)(CStr(V.Value), Src.RegAppTableId)
                Next
            End If
            If Not M.IsEqualTo(Matrix3d.Identity) Then Cpy.TransformBy(M)
            Btr.AppendEntity(Cpy)
            Dest.TransactionManager.AddNewlyCreatedDBObject(Cpy, True)
            If Map IsNot Nothing Then Map.Add(New IdPair(Ent.ObjectId, Cpy.ObjectId, True))
            Return Cpy
        End Function
    End Class

    Public Structure IdPair
        Public ReadOnly Property Key As ObjectId
        Public ReadOnly Property Value As ObjectId
        Public ReadOnly Property IsCloned As Boolean
        Public ReadOnly Property IsPrimary As Boolean
        Public ReadOnly Property IsOwnerXlated As Boolean
        Public Sub New(ByVal Key As ObjectId, ByVal Value As ObjectId, ByVal IsCloned As Boolean)
            _Key = Key : _Value = Value : _IsCloned = IsCloned : _IsPrimary = True : _IsOwnerXlated = True
        End Sub
        Public Sub New(ByVal Key As ObjectId, ByVal Value As ObjectId, ByVal IsCloned As Boolean, ByVal IsPrimary As Boolean, ByVal IsOwnerXlated As Boolean)
            _Key = Key : _Value = Value : _IsCloned = IsCloned : _IsPrimary = IsPrimary : _IsOwnerXlated = IsOwnerXlated
        End Sub
    End Structure

    ''' <summary>Originals to copies of one clone operation.</summary>
    Public Class IdMapping
        Implements IEnumerable(Of IdPair), IDisposable
        Private ReadOnly Pairs As New List(Of IdPair)
        Public Sub New()
        End Sub
        Public Sub Add(ByVal Pair As IdPair)
            Pairs.RemoveAll(Function(P) P.Key = Pair.Key)
            Pairs.Add(Pair)
        End Sub
        Default Public ReadOnly Property Item(ByVal Key As ObjectId) As IdPair
            Get
                For Each P As IdPair In Pairs
                    If P.Key = Key Then Return P
                Next
                Throw New Runtime.Exception(ErrorStatus.KeyNotFound)
            End Get
        End Property
        Public Function Contains(ByVal Key As ObjectId) As Boolean
            Return Pairs.Any(Function(P) P.Key = Key)
        End Function
        Public Function GetEnumerator() As IEnumerator(Of IdPair) Implements IEnumerable(Of IdPair).GetEnumerator
            Return Pairs.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Enum FindFileHint
        [Default] = 0
        FontFile = 1
        CompiledShapeFile = 2
        TrueTypeFontFile = 3
        EmbeddedImageFile = 4
        XRefDrawing = 5
        PatternFile = 6
        ArxApplication = 7
        FontMapFile = 8
        UnderlayFile = 9
        DataLinkFile = 10
        PhotometricWebFile = 11
        MaterialMapFile = 12
        CloudOrProjectFile = 13
        LinetypeFile = 100
    End Enum

    ''' <summary>The host's services: the working database and the file search.</summary>
    Public Class HostApplicationServices
        Private Shared Working As Database
        Private Shared ReadOnly Instance As New HostApplicationServices()
        Public Shared ReadOnly Property Current As HostApplicationServices
            Get
                Return Instance
            End Get
        End Property
        ''' <summary>The active document's database unless code has set another.</summary>
        Public Shared Property WorkingDatabase As Database
            Get
                If Working IsNot Nothing AndAlso Working.Disposed Then Working = Nothing
                Return If(Working, Applications.ActiveDatabase)
            End Get
            Set(ByVal Value As Database)
                Working = If(Value Is Applications.ActiveDatabase, Nothing, Value)
            End Set
        End Property
        ''' <summary>The stand-in's registry keys (under HKEY_LOCAL_MACHINE / HKEY_CURRENT_USER).</summary>
        Public ReadOnly Property MachineRegistryProductRootKey As String
            Get
                Return "Software\TorneTixHost\StandIn"
            End Get
        End Property
        Public ReadOnly Property UserRegistryProductRootKey As String
            Get
                Return "Software\TorneTixHost\StandIn"
            End Get
        End Property
        ''' <summary>The file as given where it exists, else by name in the drawing's folder, the current folder and the host's folder.</summary>
        Public Function FindFile(ByVal FileName As String, ByVal Db As Database, ByVal Hint As FindFileHint) As String
            ' Hint is ignored, and only the three folders below are searched. AutoCAD's FindFile
            ' also searches the host's support file search path.
            If IO.File.Exists(FileName) Then Return IO.Path.GetFullPath(FileName)
            Dim Name As String = IO.Path.GetFileName(FileName)
            Dim Dirs As New List(Of String)
            If Db IsNot Nothing AndAlso Db.Filename <> "" Then Dirs.Add(IO.Path.GetDirectoryName(IO.Path.GetFullPath(Db.Filename)))
            Dirs.Add(Environment.CurrentDirectory)
            Dirs.Add(AppDomain.CurrentDomain.BaseDirectory)
            For Each D As String In Dirs
                Dim P As String = IO.Path.Combine(D, Name)
                If IO.File.Exists(P) Then Return P
            Next
            Throw New Runtime.Exception(ErrorStatus.FileNotFound, FileName)
        End Function
    End Class

    ' ---------------------------------------------------------------- views, viewports, dimension styles

    Public Class ViewTable
        Inherits SymbolTable
    End Class

    Public Class ViewTableRecord
        Inherits SymbolTableRecord
        Public Property CenterPoint As Point2d
        Public Property Height As Double = 1
        Public Property Width As Double = 1
        Public Property Target As Point3d
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property ViewTwist As Double
        Public Property LensLength As Double = 50
        Public Property IsPaperspaceView As Boolean
        Public Property UcsOrigin As Point3d
        Public Property UcsXAxis As Vector3d = Vector3d.XAxis
        Public Property UcsYAxis As Vector3d = Vector3d.YAxis
        Public Sub SetUcsToWorld()
            UcsOrigin = Point3d.Origin : UcsXAxis = Vector3d.XAxis : UcsYAxis = Vector3d.YAxis
        End Sub
    End Class

    Public Class ViewportTable
        Inherits SymbolTable
    End Class

    Public Class ViewportTableRecord
        Inherits SymbolTableRecord
        Public Property CenterPoint As Point2d
        Public Property Height As Double = 1
        Public Property Width As Double = 1
        Public Property Target As Point3d
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property ViewTwist As Double
    End Class

    Public Class DimStyleTable
        Inherits SymbolTable
    End Class

    Public Class DimStyleTableRecord
        Inherits SymbolTableRecord
        Public Property Dimscale As Double = 1
        Public Property Dimtxt As Double = 2.5
        Public Property Dimasz As Double = 2.5
        Public ReadOnly Property IsDependent As Boolean
            Get
                Return Name.Contains("|")
            End Get
        End Property
    End Class

    Public Class MlineStyle
        Inherits DBObject
        Public Property Name As String = ""
        Public Property Description As String = ""
    End Class

    ' ---------------------------------------------------------------- groups, draw order, layouts

    ''' <summary>A named set of entities (GROUP), kept in the ACAD_GROUP dictionary.</summary>
    Public Class Group
        Inherits DBObject
        Friend Members As New StateList(Of DBObject)
        Public Property Description As String = ""
        Public Property Selectable As Boolean = True
        Friend AnonymousFlag As Boolean
        Public Sub New()
        End Sub
        Public Sub New(ByVal Description As String, ByVal Selectable As Boolean)
            Me.Description = If(Description, "") : Me.Selectable = Selectable
        End Sub
        <NoFile>
        Public Property Name As String
            Get
                Dim D As DBDictionary = TryCast(Owner, DBDictionary)
                Return If(D Is Nothing, "", D.NameAt(ObjectId))
            End Get
            Set(ByVal Value As String)
                Dim D As DBDictionary = TryCast(Owner, DBDictionary)
                If D IsNot Nothing Then D.SetName(Name, Value)
            End Set
        End Property
        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return AnonymousFlag
            End Get
        End Property
        Public Sub SetAnonymous()
            AnonymousFlag = True
            Dim D As DBDictionary = TryCast(Owner, DBDictionary)
            If D IsNot Nothing Then
                Dim N As Integer = 1
                While D.Contains("*A" & N)
                    N += 1
                End While
                D.SetName(Name, "*A" & N)
            End If
        End Sub
        Public Sub Append(ByVal Id As ObjectId)
            If Id.Target Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            If Not Members.Contains(Id.Target) Then Members.Add(Id.Target)
        End Sub
        Public Sub Append(ByVal Ids As ObjectIdCollection)
            For Each Id As ObjectId In Ids
                Append(Id)
            Next
        End Sub
        Public Sub Remove(ByVal Id As ObjectId)
            Members.Remove(Id.Target)
        End Sub
        Public Function Has(ByVal Ent As Entity) As Boolean
            Return Members.Contains(Ent)
        End Function
        Public Sub Clear()
            Members.Clear()
        End Sub
        Public ReadOnly Property NumEntities As Integer
            Get
                Return Members.Where(Function(M) Not M.IsErased).Count()
            End Get
        End Property
        Public Function GetAllEntityIds() As ObjectId()
            Return Members.Where(Function(M) Not M.IsErased).Select(Function(M) M.ObjectId).ToArray()
        End Function
        ''' <summary>The stand-in draws nothing: highlighting shows nothing.</summary>
        Public Sub SetHighlight(ByVal DoIt As Boolean)
        End Sub
    End Class

    ''' <summary>A block's draw order (SORTENTS), kept in the block's extension dictionary.</summary>
    Public Class DrawOrderTable
        Inherits DBObject
        Friend Order As New StateList(Of DBObject)
        Friend Function Full() As List(Of DBObject)
            Dim Btr As BlockTableRecord = CType(Owner?.Owner, BlockTableRecord)
            Dim Lst As List(Of DBObject) = Order.Where(Function(O) Not O.IsErased AndAlso O.Owner Is Btr).ToList()
            If Btr IsNot Nothing Then
                For Each E As Entity In Btr.Entities
                    If Not E.IsErased AndAlso Not Lst.Contains(E) Then Lst.Insert(0, E)
                Next
            End If
            Return Lst
        End Function
        ''' <summary>
        ''' HonorSortentsMask is ignored, so the stored order is always returned. In AutoCAD, the
        ''' mask is combined with the SORTENTS setting to choose between the stored order and the
        ''' plain database order.
        ''' </summary>
        Public Function GetFullDrawOrder(ByVal HonorSortentsMask As Byte) As ObjectIdCollection
            Return New ObjectIdCollection(Full().Select(Function(O) O.ObjectId).ToArray())
        End Function
        Public Sub MoveToTop(ByVal Ids As ObjectIdCollection)
            Dim Lst As List(Of DBObject) = Full()
            For Each Id As ObjectId In Ids
                Lst.Remove(Id.Target) : Lst.Add(Id.Target)
            Next
            Order.Clear() : Order.AddRange(Lst)
        End Sub
        Public Sub MoveToBottom(ByVal Ids As ObjectIdCollection)
            Dim Lst As List(Of DBObject) = Full()
            Dim K As Integer = 0
            For Each Id As ObjectId In Ids
                Lst.Remove(Id.Target) : Lst.Insert(K, Id.Target) : K += 1
            Next
            Order.Clear() : Order.AddRange(Lst)
        End Sub
    End Class

    ''' <summary>A layout (model or paper), kept in the ACAD_LAYOUT dictionary.</summary>
    Public Class Layout
        Inherits PlotSettings
        Public Property LayoutName As String = ""
        Public Property TabOrder As Integer
        Public Property BlockTableRecordId As ObjectId
        Public Property Limits As Extents2d = New Extents2d(0, 0, 420, 297)
        Public Property Extents As Extents3d
        Public Sub New()
            MyBase.New(False)
        End Sub
    End Class

    Public Enum PlotType
        Display = 0
        Extents = 1
        Limits = 2
        View = 3
        Window = 4
        Layout = 5
    End Enum

    Public Enum StdScaleType
        ScaleToFit = 0
        StdScale1To1 = 16
    End Enum

    Public Enum PlotRotation
        Degrees000 = 0
        Degrees090 = 1
        Degrees180 = 2
        Degrees270 = 3
    End Enum

    ''' <summary>Plot settings: kept as set (the stand-in plots nothing).</summary>
    Public Class PlotSettings
        Inherits DBObject
        Public Property ModelType As Boolean
        Public Property PlotSettingsName As String = ""
        Public Property PlotConfigurationName As String = ""
        Public Property CanonicalMediaName As String = ""
        Public Property PlotType As PlotType = PlotType.Layout
        Public Property StdScaleType As StdScaleType = StdScaleType.StdScale1To1
        Public Property PlotRotation As PlotRotation
        Public Property PlotWindowArea As Extents2d
        Public Sub New(ByVal ModelType As Boolean)
            Me.ModelType = ModelType
        End Sub
        Friend Sub New()
        End Sub
        Public Sub CopyFrom(ByVal Other As DBObject)
            Dim P As PlotSettings = CType(Other, PlotSettings)
            PlotConfigurationName = P.PlotConfigurationName : CanonicalMediaName = P.CanonicalMediaName : PlotType = P.PlotType
            StdScaleType = P.StdScaleType : PlotRotation = P.PlotRotation : PlotWindowArea = P.PlotWindowArea
        End Sub
    End Class

    Public Class PlotSettingsValidator
        Private Shared ReadOnly Instance As New PlotSettingsValidator()
        Public Shared ReadOnly Property Current As PlotSettingsValidator
            Get
                Return Instance
            End Get
        End Property
        ''' <summary>
        ''' Any device name is stored as given, and a null MediaName leaves the media unchanged.
        ''' AutoCAD checks the names against the installed plot configurations and throws on unknown
        ''' ones.
        ''' </summary>
        Public Sub SetPlotConfigurationName(ByVal Settings As PlotSettings, ByVal PlotDeviceName As String, ByVal MediaName As String)
            Settings.PlotConfigurationName = PlotDeviceName
            If MediaName IsNot Nothing Then Settings.CanonicalMediaName = MediaName
        End Sub
        Public Sub SetPlotWindowArea(ByVal Settings As PlotSettings, ByVal Window As Extents2d)
            Settings.PlotWindowArea = Window
        End Sub
        Public Sub SetPlotType(ByVal Settings As PlotSettings, ByVal Type As PlotType)
            Settings.PlotType = Type
        End Sub
        Public Sub SetStdScaleType(ByVal Settings As PlotSettings, ByVal Type As StdScaleType)
            Settings.StdScaleType = Type
        End Sub
        Public Sub SetPlotRotation(ByVal Settings As PlotSettings, ByVal Rotation As PlotRotation)
            Settings.PlotRotation = Rotation
        End Sub
        Public Sub SetCanonicalMediaName(ByVal Settings As PlotSettings, ByVal MediaName As String)
            Settings.CanonicalMediaName = MediaName
        End Sub
    End Class

    ''' <summary>The layouts of the working database.</summary>
    Public Class LayoutManager
        Private Shared ReadOnly Instance As New LayoutManager()
        Public Shared ReadOnly Property Current As LayoutManager
            Get
                Return Instance
            End Get
        End Property
        Private Shared Function Db() As Database
            Return HostApplicationServices.WorkingDatabase
        End Function
        Private Shared Function Dict() As DBDictionary
            Return CType(Db().LayoutDictionaryId.Target, DBDictionary)
        End Function
        Public Property CurrentLayout As String
            Get
                Return Db().CurrentLayoutName
            End Get
            Set(ByVal Value As String)
                If Not Dict().Contains(Value) Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, Value)
                Db().CurrentLayoutName = Dict().NameAt(Dict().GetAt(Value))
            End Set
        End Property
        Public ReadOnly Property LayoutCount As Integer
            Get
                Return Dict().Count
            End Get
        End Property
        Public Function GetLayoutId(ByVal Name As String) As ObjectId
            Return If(Dict().Contains(Name), Dict().GetAt(Name), ObjectId.Null)
        End Function
        Public Function LayoutExists(ByVal Name As String) As Boolean
            Return Dict().Contains(Name)
        End Function
        Public Function CreateLayout(ByVal Name As String) As ObjectId
            Dim D As DBDictionary = Dict()
            If D.Contains(Name) Then Throw New Runtime.Exception(ErrorStatus.DuplicateKey, Name)
            Dim Bt As BlockTable = CType(Db().BlockTableId.Target, BlockTable)
            Dim N As Integer = 0
            While Bt.Has(BlockTableRecord.PaperSpace & N)
                N += 1
            End While
            Dim Btr As New BlockTableRecord() With {.Name = BlockTableRecord.PaperSpace & N}
            Bt.AddRecord(Btr)
            Dim L As New Layout() With {.LayoutName = Name, .BlockTableRecordId = Btr.ObjectId, .TabOrder = D.Count}
            Btr.LayoutRef = L
            Return D.SetAt(Name, L)
        End Function
        Public Sub DeleteLayout(ByVal Name As String)
            Dim D As DBDictionary = Dict()
            If String.Equals(Name, "Model", StringComparison.OrdinalIgnoreCase) OrElse Not D.Contains(Name) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, Name)
            Dim L As Layout = CType(D.GetAt(Name).Target, Layout)
            Dim Btr As BlockTableRecord = CType(L.BlockTableRecordId.Target, BlockTableRecord)
            D.Remove(Name)
            L.Erase()
            If Btr IsNot Nothing AndAlso Not String.Equals(Btr.Name, BlockTableRecord.PaperSpace, StringComparison.OrdinalIgnoreCase) Then
                For Each E As Entity In Btr.Entities
                    E.Erase()
                Next
                Btr.Erase()
            ElseIf Btr IsNot Nothing Then
                For Each E As Entity In Btr.Entities
                    E.Erase()
                Next
            End If
            If String.Equals(CurrentLayout, Name, StringComparison.OrdinalIgnoreCase) Then Db().CurrentLayoutName = "Model"
        End Sub
        Public Sub RenameLayout(ByVal OldName As String, ByVal NewName As String)
            Dim D As DBDictionary = Dict()
            If D.Contains(NewName) Then Throw New Runtime.Exception(ErrorStatus.DuplicateKey, NewName)
            Dim L As Layout = CType(D.GetAt(OldName).Target, Layout)
            D.SetName(OldName, NewName)
            L.LayoutName = NewName
            If String.Equals(CurrentLayout, OldName, StringComparison.OrdinalIgnoreCase) Then Db().CurrentLayoutName = NewName
        End Sub
        ''' <summary>A new layout with the entities of the other copied.</summary>
        Public Sub CopyLayout(ByVal CopyName As String, ByVal NewName As String)
            Dim Src As Layout = CType(Dict().GetAt(CopyName).Target, Layout)
            Dim NewId As ObjectId = CreateLayout(NewName)
            Dim L As Layout = CType(NewId.Target, Layout)
            L.CopyFrom(Src) : L.Limits = Src.Limits
            Dim Copier As New DbCopier(Db(), Db(), Nothing)
            For Each E As Entity In CType(Src.BlockTableRecordId.Target, BlockTableRecord).Entities.Where(Function(X) Not X.IsErased).ToList()
                Copier.CopyInto(E, CType(L.BlockTableRecordId.Target, BlockTableRecord), Matrix3d.Identity)
            Next
        End Sub
    End Class


End Namespace
