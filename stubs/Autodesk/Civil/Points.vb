' Stand-in for the host's .NET API (Autodesk.Civil.DatabaseServices): COGO points, point groups, description keys and user-defined properties.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices

    ''' <summary>A COGO point: number, name, coordinates, raw description and user-defined property values.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_COGO_POINT")>
    Public Class CogoPoint
        Inherits CivilEntity

        Friend Number As UInteger
        Public Property PointName As String = ""
        Public Property Easting As Double
        Public Property Northing As Double
        Public Property Elevation As Double
        Public Property RawDescription As String = ""
        Public Property LabelStyleId As ObjectId
        Public Property LabelRotation As Double
        Public Property MarkerRotation As Double
        Public Property ScaleXY As Double = 1
        Public Property ScaleZ As Double = 1
        Public Property IsLocked As Boolean
        Friend LabelAt As Point3d?
        Friend SurveyPoint As Boolean
        Friend UdpKeys As New StateList(Of String)
        Friend UdpValues As New StateList(Of Object)

        Friend Sub New()
        End Sub

        Public Property PointNumber As UInteger
            Get
                Return Number
            End Get
            Set(ByVal Value As UInteger)
                If Value <> Number AndAlso Db IsNot Nothing AndAlso New CogoPointCollection(Db).Contains(Value) Then Throw New ArgumentException("point number in use: " & Value)
                Number = Value
            End Set
        End Property
        Public ReadOnly Property Location As Point3d
            Get
                Return New Point3d(Easting, Northing, Elevation)
            End Get
        End Property
        ''' <summary>The description after the first matching description key's format ($* the raw description, $0.. its words).</summary>
        Public ReadOnly Property FullDescription As String
            Get
                Dim K As PointDescriptionKey = PointDescriptionKey.Matching(Db, RawDescription)
                If K Is Nothing OrElse K.Format = "" Then Return RawDescription
                Dim Words As String() = RawDescription.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim Res As String = K.Format.Replace("$*", RawDescription)
                For I As Integer = 9 To 0 Step -1
                    Res = Res.Replace("$" & I, If(I < Words.Length, Words(I), ""))
                Next
                Return Res
            End Get
        End Property
        Public Property LabelLocation As Point3d
            Get
                Return If(LabelAt, Location)
            End Get
            Set(ByVal Value As Point3d)
                LabelAt = Value
            End Set
        End Property
        Public Sub ResetLabelLocation()
            LabelAt = Nothing
        End Sub
        Public Sub ResetLabelRotation()
            LabelRotation = 0
        End Sub
        Public Sub ResetLabel()
            LabelAt = Nothing : LabelRotation = 0
        End Sub
        ''' <summary>True for a point the survey database put in the drawing (kept in the drawing file).</summary>
        Public ReadOnly Property IsSurveyPoint As Boolean
            Get
                Return SurveyPoint
            End Get
        End Property
        ' No coordinate system is assigned in the stand-in: grid coordinates are the drawing's, scale 1, convergence 0.
        Public ReadOnly Property GridEasting As Double
            Get
                Return Easting
            End Get
        End Property
        Public ReadOnly Property GridNorthing As Double
            Get
                Return Northing
            End Get
        End Property
        Public ReadOnly Property Scale As Double
            Get
                Return 1
            End Get
        End Property
        Public ReadOnly Property Convergence As Double
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property Latitude As Double
            Get
                Throw New InvalidOperationException("the drawing has no coordinate system")
            End Get
        End Property
        Public ReadOnly Property Longitude As Double
            Get
                Throw New InvalidOperationException("the drawing has no coordinate system")
            End Get
        End Property

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return New Point3d() {Location}
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Dim P As Point3d = Location.TransformBy(Transform)
            Easting = P.X : Northing = P.Y : Elevation = P.Z
        End Sub

        Private Function UdpValue(ByVal Udp As UDP) As Object
            Dim I As Integer = UdpKeys.IndexOf(Udp.Key)
            Return If(I < 0, Udp.DefaultValue, UdpValues(I))
        End Function
        Private Sub SetUdp(ByVal Udp As UDP, ByVal Value As Object)
            Dim I As Integer = UdpKeys.IndexOf(Udp.Key)
            If I < 0 Then UdpKeys.Add(Udp.Key) : UdpValues.Add(Value) Else UdpValues(I) = Value
            Udp.InUse = True
        End Sub
        Public Function GetUDPValue(ByVal Udp As UDPString) As String
            Return CStr(UdpValue(Udp))
        End Function
        Public Function GetUDPValue(ByVal Udp As UDPDouble) As Double
            Return CDbl(UdpValue(Udp))
        End Function
        Public Function GetUDPValue(ByVal Udp As UDPInteger) As Integer
            Return CInt(UdpValue(Udp))
        End Function
        Public Function GetUDPValue(ByVal Udp As UDPBoolean) As Boolean
            Return CBool(UdpValue(Udp))
        End Function
        Public Function GetUDPValue(ByVal Udp As UDPEnumeration) As String
            Return CStr(UdpValue(Udp))
        End Function
        Public Sub SetUDPValue(ByVal Udp As UDPString, ByVal Value As String)
            SetUdp(Udp, Value)
        End Sub
        Public Sub SetUDPValue(ByVal Udp As UDPDouble, ByVal Value As Double)
            SetUdp(Udp, Value)
        End Sub
        Public Sub SetUDPValue(ByVal Udp As UDPInteger, ByVal Value As Integer)
            SetUdp(Udp, Value)
        End Sub
        Public Sub SetUDPValue(ByVal Udp As UDPBoolean, ByVal Value As Boolean)
            SetUdp(Udp, Value)
        End Sub
        Public Sub SetUDPValue(ByVal Udp As UDPEnumeration, ByVal Value As String)
            SetUdp(Udp, Value)
        End Sub
    End Class

    ''' <summary>The drawing's COGO points.</summary>
    Public Class CogoPointCollection
        Implements IEnumerable(Of ObjectId)
        Private ReadOnly Db As Database
        Friend Sub New(ByVal Db As Database)
            Me.Db = Db
        End Sub
        Private Function Points() As IEnumerable(Of CogoPoint)
            Return Db.AllObjects().OfType(Of CogoPoint)()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Points().Count()
            End Get
        End Property
        Public Function Contains(ByVal PointNumber As UInteger) As Boolean
            Return Points().Any(Function(P) P.Number = PointNumber)
        End Function
        Public Function Contains(ByVal Id As ObjectId) As Boolean
            Return TypeOf Id.Target Is CogoPoint AndAlso Not Id.IsErased AndAlso Id.Database Is Db
        End Function
        Public Function GetPointByPointNumber(ByVal PointNumber As UInteger) As ObjectId
            Dim P As CogoPoint = Points().FirstOrDefault(Function(Q) Q.Number = PointNumber)
            If P Is Nothing Then Throw New ArgumentException("no point numbered " & PointNumber)
            Return P.ObjectId
        End Function
        Public Sub SetPointNumber(ByVal Id As ObjectId, ByVal PointNumber As UInteger)
            CType(Id.Target, CogoPoint).PointNumber = PointNumber
        End Sub
        Public Sub SetPointName(ByVal Id As ObjectId, ByVal Name As String)
            CType(Id.Target, CogoPoint).PointName = Name
        End Sub
        ''' <summary>The next free number from the Create Points setting's next point number (which then moves on).</summary>
        Private Function NextNumber() As UInteger
            Dim Used As New HashSet(Of UInteger)(Points().Select(Function(P) P.Number))
            Dim Setting As [Settings].[Property](Of UInteger) = ApplicationServices.CivilDocument.GetCivilDocument(Db).Settings.GetSettings(Of [Settings].SettingsCmdCreatePoints)().PointIdentity.NextPointNumber
            Dim N As UInteger = Math.Max(1UI, Setting.Value)
            While Used.Contains(N)
                N += 1UI
            End While
            Setting.Value = N + 1UI
            Return N
        End Function
        Public Function Add(ByVal Location As Point3d, ByVal UseDescriptionKey As Boolean) As ObjectId
            Return Add(Location, "", UseDescriptionKey)
        End Function
        Public Function Add(ByVal Location As Point3d, ByVal RawDescription As String, ByVal UseDescriptionKey As Boolean) As ObjectId
            Dim P As New CogoPoint() With {.Number = NextNumber(), .Easting = Location.X, .Northing = Location.Y, .Elevation = Location.Z, .RawDescription = If(RawDescription, "")}
            If UseDescriptionKey Then
                Dim K As PointDescriptionKey = PointDescriptionKey.Matching(Db, P.RawDescription)
                If K IsNot Nothing Then
                    If K.ApplyStyleId Then P.StyleId = K.StyleId
                    If K.ApplyLabelStyleId Then P.LabelStyleId = K.LabelStyleId
                    If K.ApplyLayerId AndAlso Not K.LayerId.IsNull Then P.LayerId = K.LayerId
                    If K.ApplyFixedScaleFactor Then P.ScaleXY = K.FixedScaleFactor
                End If
            End If
            Return CivilEntity.AddToModel(Db, P)
        End Function
        Public Sub Remove(ByVal Id As ObjectId)
            CType(Id.Target, CogoPoint).Erase()
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Points().Select(Function(P) P.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>Which points a group takes: numbers ("1-10,15") and names (wildcards), less the excluded ones.</summary>
    Public Class StandardPointGroupQuery
        Public Property IncludeNumbers As String = ""
        Public Property ExcludeNumbers As String = ""
        Public Property IncludeNames As String = ""
        Public Property ExcludeNames As String = ""
        Public Property IncludeRawDescriptions As String = ""
        Public Property ExcludeRawDescriptions As String = ""

        Friend Function Takes(ByVal P As CogoPoint) As Boolean
            Dim Inc As Boolean = InNumbers(IncludeNumbers, P.Number) OrElse InNames(IncludeNames, P.PointName) OrElse InNames(IncludeRawDescriptions, P.RawDescription)
            Return Inc AndAlso Not (InNumbers(ExcludeNumbers, P.Number) OrElse InNames(ExcludeNames, P.PointName) OrElse InNames(ExcludeRawDescriptions, P.RawDescription))
        End Function
        Private Shared Function InNumbers(ByVal Spec As String, ByVal N As UInteger) As Boolean
            For Each Part As String In If(Spec, "").Split(","c)
                Dim P As String = Part.Trim()
                If P = "" Then Continue For
                Dim Dash As Integer = P.IndexOf("-"c, 1)
                Dim Lo As Double, Hi As Double
                If Dash > 0 Then
                    If Double.TryParse(P.Substring(0, Dash), Lo) AndAlso Double.TryParse(P.Substring(Dash + 1), Hi) AndAlso N >= Lo AndAlso N <= Hi Then Return True
                ElseIf Double.TryParse(P, Lo) AndAlso N = Lo Then
                    Return True
                End If
            Next
            Return False
        End Function
        Private Shared Function InNames(ByVal Spec As String, ByVal Name As String) As Boolean
            If String.IsNullOrEmpty(Name) Then Return False
            For Each Part As String In If(Spec, "").Split(","c)
                Dim P As String = Part.Trim()
                If P <> "" AndAlso Name.ToUpperInvariant() Like P.ToUpperInvariant() Then Return True
            Next
            Return False
        End Function
    End Class

    ''' <summary>A named group of points chosen by its query ("_All Points" takes every point).</summary>
    Public Class PointGroup
        Inherits AcDb.DBObject
        Public Property Name As String = ""
        Public Property Description As String = ""
        Friend Query As New StandardPointGroupQuery()
        Friend AllPoints As Boolean
        Friend Sub New()
        End Sub
        Public Sub SetQuery(ByVal Query As StandardPointGroupQuery)
            Me.Query = New StandardPointGroupQuery() With {.IncludeNumbers = Query.IncludeNumbers, .ExcludeNumbers = Query.ExcludeNumbers, .IncludeNames = Query.IncludeNames, .ExcludeNames = Query.ExcludeNames, .IncludeRawDescriptions = Query.IncludeRawDescriptions, .ExcludeRawDescriptions = Query.ExcludeRawDescriptions}
        End Sub
        Public Function GetQuery() As StandardPointGroupQuery
            Return New StandardPointGroupQuery() With {.IncludeNumbers = Query.IncludeNumbers, .ExcludeNumbers = Query.ExcludeNumbers, .IncludeNames = Query.IncludeNames, .ExcludeNames = Query.ExcludeNames, .IncludeRawDescriptions = Query.IncludeRawDescriptions, .ExcludeRawDescriptions = Query.ExcludeRawDescriptions}
        End Function
        Public Function GetPointNumbers() As UInteger()
            If Db Is Nothing Then Return New UInteger() {}
            Return Db.AllObjects().OfType(Of CogoPoint)().Where(Function(P) AllPoints OrElse Query.Takes(P)).Select(Function(P) P.PointNumber).OrderBy(Function(N) N).ToArray()
        End Function
        Public Function ContainsPoint(ByVal PointNumber As UInteger) As Boolean
            Return GetPointNumbers().Contains(PointNumber)
        End Function
        ''' <summary>
        ''' The body is empty in this stub. GetPointNumbers re-runs the query against every point on
        ''' each call, so membership is always current without Update. In Civil 3D, a group's points
        ''' are refreshed only when Update is called after the query or the points change.
        ''' </summary>
        Public Sub Update()
        End Sub
        Public ReadOnly Property PointsCount As Integer
            Get
                Return GetPointNumbers().Length
            End Get
        End Property
    End Class

    ''' <summary>Stand-in's own: the drawing's named objects of one kind (point groups, description key sets), by name or index.</summary>
    Public MustInherit Class NamedIdCollection(Of T As AcDb.DBObject)
        Implements IEnumerable(Of ObjectId)
        Friend ReadOnly Store As CivilStore
        Private ReadOnly Items As List(Of T)
        Private ReadOnly NameGet As Func(Of T, String)
        Private ReadOnly Make As Func(Of String, T)
        Private ReadOnly What As String
        Friend Sub New(ByVal Store As CivilStore, ByVal Items As List(Of T), ByVal NameGet As Func(Of T, String), ByVal Make As Func(Of String, T), ByVal What As String)
            Me.Store = Store : Me.Items = Items : Me.NameGet = NameGet : Me.Make = Make : Me.What = What
        End Sub
        Friend Function Live() As List(Of T)
            Return Items.Where(Function(O) Not O.IsErased).ToList()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Live().Count
            End Get
        End Property
        Public Function Contains(ByVal Name As String) As Boolean
            Return Live().Any(Function(O) String.Equals(NameGet(O), Name, StringComparison.OrdinalIgnoreCase))
        End Function
        Default Public ReadOnly Property Item(ByVal Name As String) As ObjectId
            Get
                Dim O As T = Live().FirstOrDefault(Function(Q) String.Equals(NameGet(Q), Name, StringComparison.OrdinalIgnoreCase))
                If O Is Nothing Then Throw New ArgumentException("no " & What & " " & Name)
                Return O.ObjectId
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As ObjectId
            Get
                Return Live()(Index).ObjectId
            End Get
        End Property
        Public Function Add(ByVal Name As String) As ObjectId
            If Contains(Name) Then Throw New ArgumentException(What & " exists: " & Name)
            Dim O As T = Make(Name)
            Items.Add(O)
            Dim Id As ObjectId = Store.Adopt(O)
            Dim Tr As Transaction = Store.Db?.TransactionManager.TopTransaction
            If Tr IsNot Nothing Then Tr.AddNewlyCreatedDBObject(O, True)
            Return Id
        End Function
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Live().Select(Function(O) O.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class PointGroupCollection
        Inherits NamedIdCollection(Of PointGroup)
        Friend Sub New(ByVal Db As Database)
            MyBase.New(CivilStore.ForDb(Db), CivilStore.ForDb(Db).PointGroups, Function(G) G.Name, Function(N) New PointGroup() With {.Name = N}, "point group")
            If Not Store.PointGroups.Any(Function(G) G.AllPoints) Then
                Dim All As New PointGroup() With {.Name = "_All Points", .AllPoints = True}
                Store.PointGroups.Add(All)
                Store.Adopt(All)
            End If
        End Sub
        Public Sub Remove(ByVal Name As String)
            Dim G As PointGroup = CType(Item(Name).Target, PointGroup)
            If G.AllPoints Then Throw New InvalidOperationException("the _All Points group stays")
            G.Erase()
        End Sub
        Public Sub Remove(ByVal Id As ObjectId)
            Remove(CType(Id.Target, PointGroup).Name)
        End Sub
    End Class

    ''' <summary>A description key: a code pattern and what it applies to matching points.</summary>
    Public Class PointDescriptionKey
        Inherits AcDb.DBObject
        Public Property Code As String = ""
        Public Property Format As String = "$*"
        Public Property StyleId As ObjectId
        Public Property LabelStyleId As ObjectId
        Public Property LayerId As ObjectId
        Public Property ScaleParameter As Integer
        Public Property FixedScaleFactor As Double = 1
        Public Property ApplyStyleId As Boolean
        Public Property ApplyLabelStyleId As Boolean
        Public Property ApplyLayerId As Boolean
        Public Property ApplyScaleParameter As Boolean
        Public Property ApplyFixedScaleFactor As Boolean
        Friend Sub New()
        End Sub
        ''' <summary>Whether the raw description's first word fits the code (wildcards * ? #).</summary>
        Friend Function Fits(ByVal Raw As String) As Boolean
            ' VB Like reads only * ? # and [ ] as wildcards, so '@' and '.' in a code match only
            ' themselves in this stub. Civil 3D description keys read '@' as any letter and '.' as
            ' any non-alphanumeric character.
            Dim W As String = If(Raw, "").Trim().Split(" "c)(0)
            Return W.ToUpperInvariant() Like Code.ToUpperInvariant()
        End Function
        ''' <summary>Stand-in's own: the first key of the drawing's key sets that fits the raw description.</summary>
        Friend Shared Function Matching(ByVal Db As Database, ByVal Raw As String) As PointDescriptionKey
            If Db Is Nothing Then Return Nothing
            For Each S As PointDescriptionKeySet In CivilStore.ForDb(Db).KeySets
                If S.IsErased Then Continue For
                Dim K As PointDescriptionKey = S.Keys.FirstOrDefault(Function(Q) Not Q.IsErased AndAlso Q.Fits(Raw))
                If K IsNot Nothing Then Return K
            Next
            Return Nothing
        End Function
    End Class

    Public Class PointDescriptionKeySet
        Inherits AcDb.DBObject
        Public Property Name As String = ""
        Public Property Description As String = ""
        Friend Keys As New StateList(Of PointDescriptionKey)
        Friend Sub New()
        End Sub
        Private Function Live() As List(Of PointDescriptionKey)
            Return Keys.Where(Function(K) Not K.IsErased).ToList()
        End Function
        Public Function Add(ByVal Code As String) As ObjectId
            If Contains(Code) Then Throw New ArgumentException("description key exists: " & Code)
            Dim K As New PointDescriptionKey() With {.Code = Code}
            Keys.Add(K)
            If Db IsNot Nothing Then Return Db.AddObject(K, Me)
            Return K.ObjectId
        End Function
        Public Function Contains(ByVal Code As String) As Boolean
            Return Live().Any(Function(K) String.Equals(K.Code, Code, StringComparison.OrdinalIgnoreCase))
        End Function
        Default Public ReadOnly Property Item(ByVal Code As String) As ObjectId
            Get
                Dim K As PointDescriptionKey = Live().FirstOrDefault(Function(Q) String.Equals(Q.Code, Code, StringComparison.OrdinalIgnoreCase))
                If K Is Nothing Then Throw New ArgumentException("no description key " & Code)
                Return K.ObjectId
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As ObjectId
            Get
                Return Live()(Index).ObjectId
            End Get
        End Property
        Public Function GetPointDescriptionKeyIds() As ObjectIdCollection
            Return New ObjectIdCollection(Live().Select(Function(K) K.ObjectId).ToArray())
        End Function
        Public Sub Clear()
            For Each K As PointDescriptionKey In Live()
                K.Erase()
            Next
        End Sub
    End Class

    Public Class PointDescriptionKeySetCollection
        Inherits NamedIdCollection(Of PointDescriptionKeySet)
        Private Sub New(ByVal Db As Database)
            MyBase.New(CivilStore.ForDb(Db), CivilStore.ForDb(Db).KeySets, Function(S) S.Name, Function(N) New PointDescriptionKeySet() With {.Name = N}, "description key set")
        End Sub
        Public Shared Function GetPointDescriptionKeySets(ByVal Db As Database) As PointDescriptionKeySetCollection
            Return New PointDescriptionKeySetCollection(Db)
        End Function
        Public Sub Clear()
            For Each S As PointDescriptionKeySet In Live()
                S.Erase()
            Next
        End Sub
    End Class

    ' ---- user-defined properties ----

    Public Enum AttributeTypeInfoDoubleDataType
        [Double] = 0
        Distance = 1
        Elevation = 2
        Area = 3
        Volume = 4
        Angle = 5
        Coordinate = 6
        Latitude = 7
        Longitude = 8
        Percent = 9
    End Enum

    Public MustInherit Class AttributeTypeInfo
        Implements IDisposable
        Public Property Name As String
        Public Property Description As String = ""
        Public Property UseDefaultValue As Boolean
        Friend MustOverride Function Make() As UDP
        Friend MustOverride ReadOnly Property DefaultObject As Object
        Protected Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
    Public Class AttributeTypeInfoString
        Inherits AttributeTypeInfo
        Public Property DefaultValue As String = ""
        Public Sub New(ByVal Name As String)
            MyBase.New(Name)
        End Sub
        Friend Overrides Function Make() As UDP
            Return New UDPString()
        End Function
        Friend Overrides ReadOnly Property DefaultObject As Object
            Get
                Return DefaultValue
            End Get
        End Property
    End Class
    Public Class AttributeTypeInfoDouble
        Inherits AttributeTypeInfo
        Public Property DefaultValue As Double
        Public Property DataType As AttributeTypeInfoDoubleDataType
        Public Sub New(ByVal Name As String)
            MyBase.New(Name)
        End Sub
        Friend Overrides Function Make() As UDP
            Return New UDPDouble() With {.DataType = DataType}
        End Function
        Friend Overrides ReadOnly Property DefaultObject As Object
            Get
                Return DefaultValue
            End Get
        End Property
    End Class
    Public Class AttributeTypeInfoInt
        Inherits AttributeTypeInfo
        Public Property DefaultValue As Integer
        Public Sub New(ByVal Name As String)
            MyBase.New(Name)
        End Sub
        Friend Overrides Function Make() As UDP
            Return New UDPInteger()
        End Function
        Friend Overrides ReadOnly Property DefaultObject As Object
            Get
                Return DefaultValue
            End Get
        End Property
    End Class
    Public Class AttributeTypeInfoBool
        Inherits AttributeTypeInfo
        Public Property DefaultValue As Boolean
        Public Sub New(ByVal Name As String)
            MyBase.New(Name)
        End Sub
        Friend Overrides Function Make() As UDP
            Return New UDPBoolean()
        End Function
        Friend Overrides ReadOnly Property DefaultObject As Object
            Get
                Return DefaultValue
            End Get
        End Property
    End Class

    ''' <summary>A user-defined property of a classification.</summary>
    Public MustInherit Class UDP
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property ClassificationName As String = ""
        Friend DefaultValue As Object
        Friend InUse As Boolean
        Friend Erased As Boolean
        Public ReadOnly Property IsInUsed As Boolean
            Get
                Return InUse
            End Get
        End Property
        Friend ReadOnly Property IsErased As Boolean
            Get
                Return Erased
            End Get
        End Property
        Friend ReadOnly Property Key As String
            Get
                Return ClassificationName.ToUpperInvariant() & "|" & Name.ToUpperInvariant()
            End Get
        End Property
    End Class
    Public Class UDPString
        Inherits UDP
    End Class
    Public Class UDPDouble
        Inherits UDP
        Public Property DataType As AttributeTypeInfoDoubleDataType
    End Class
    Public Class UDPInteger
        Inherits UDP
    End Class
    Public Class UDPBoolean
        Inherits UDP
    End Class
    Public Class UDPEnumeration
        Inherits UDP
    End Class

    Public Class UDPCollection
        Implements IEnumerable(Of UDP)
        Private ReadOnly Items As List(Of UDP)
        Friend Sub New(ByVal Items As IEnumerable(Of UDP))
            Me.Items = Items.ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As UDP
            Get
                Return Items(Index)
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Name As String) As UDP
            Get
                Dim U As UDP = Items.FirstOrDefault(Function(Q) String.Equals(Q.Name, Name, StringComparison.OrdinalIgnoreCase))
                If U Is Nothing Then Throw New ArgumentException("no user-defined property " & Name)
                Return U
            End Get
        End Property
        Public Function Contains(ByVal Name As String) As Boolean
            Return Items.Any(Function(Q) String.Equals(Q.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Function GetEnumerator() As IEnumerator(Of UDP) Implements IEnumerable(Of UDP).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class UDPClassification
        Inherits AcDb.DBObject
        Public Property Name As String = ""
        Friend UdpList As New StateList(Of UDP)
        Friend Sub New()
        End Sub
        Public ReadOnly Property UDPs As UDPCollection
            Get
                Return New UDPCollection(UdpList.Where(Function(U) Not U.Erased))
            End Get
        End Property
        Public Function CreateUDP(ByVal Info As AttributeTypeInfo) As UDP
            If UDPs.Contains(Info.Name) Then Throw New ArgumentException("user-defined property exists: " & Info.Name)
            Dim U As UDP = Info.Make()
            U.Name = Info.Name : U.Description = Info.Description : U.ClassificationName = Name : U.DefaultValue = Info.DefaultObject
            UdpList.Add(U)
            Return U
        End Function
        Public Sub RemoveUDP(ByVal Udp As UDP)
            Udp.Erased = True
        End Sub
        Public Sub RemoveUDP(ByVal Name As String)
            RemoveUDP(UDPs(Name))
        End Sub
    End Class

    Public Class UDPClassificationCollection
        Implements IEnumerable(Of UDPClassification)
        Private ReadOnly Store As CivilStore
        Private Sub New(ByVal Db As Database)
            Store = CivilStore.ForDb(Db)
        End Sub
        Public Shared Function GetPointUDPClassifications(ByVal Db As Database) As UDPClassificationCollection
            Return New UDPClassificationCollection(Db)
        End Function
        Private Function Live() As List(Of UDPClassification)
            Return Store.UdpClasses.Where(Function(C) Not C.IsErased).ToList()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Live().Count
            End Get
        End Property
        Public Function Contains(ByVal Name As String) As Boolean
            Return Live().Any(Function(C) String.Equals(C.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function
        Default Public ReadOnly Property Item(ByVal Name As String) As UDPClassification
            Get
                Dim C As UDPClassification = Live().FirstOrDefault(Function(Q) String.Equals(Q.Name, Name, StringComparison.OrdinalIgnoreCase))
                If C Is Nothing Then Throw New ArgumentException("no classification " & Name)
                Return C
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As UDPClassification
            Get
                Return Live()(Index)
            End Get
        End Property
        Public Function Add(ByVal Name As String) As UDPClassification
            If Contains(Name) Then Throw New ArgumentException("classification exists: " & Name)
            Dim C As New UDPClassification() With {.Name = Name}
            Store.UdpClasses.Add(C)
            Store.Adopt(C)
            Return C
        End Function
        Public Sub Remove(ByVal Name As String)
            Item(Name).Erase()
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of UDPClassification) Implements IEnumerable(Of UDPClassification).GetEnumerator
            Return Live().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
