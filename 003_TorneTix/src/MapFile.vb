' Holds the in-memory state of a map file: header text, a timestamp, the entities to draw, the
' target layer and flags for validity and extended data. It also tracks the file's coordinate
' extents through six running minimum and maximum fields. Callers read and set most of this state
' through plain properties, while validity and extents are exposed read-only.
Imports System.IO
Imports System.IO.Compression
Imports System.Xml

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Class MapFile

#Region "Map objects"

#Region "Private variables"

    Private _CreNam As String = ""

    Private _DesStr As String = ""

    ''' <summary>
    ''' Defaults to the moment the instance is created, not to any time read from a file.
    ''' </summary>
    Private _DatTim As Date = Now

    Private _EntLst As New List(Of Entity)

    ''' <summary>
    ''' The layer is read once when the instance is created, so later changes to the drawing's
    ''' current layer are not picked up unless LayerId is set.
    ''' </summary>
    Private _CurLay As ObjectId = SupExtDatabase.ActDbs().Clayer

    Private _ExtDat As Boolean = False

    ' Valid file format
    Private _ValMap As Boolean = False

    ' Header only
    Private _HdrOnl As Boolean = False

    ' Horizontal unit
    Private _HorUni As Integer = 0

    ' Private 8 byte vars to store the file's coordinate extents
    Private _MinEas As Double = Double.MaxValue
    ''' <summary>
    ''' The minimums start at Double.MaxValue and the maximums at Double.MinValue, so the first
    ''' coordinate compared against them replaces both bounds.
    ''' </summary>
    Private _MinNor As Double = Double.MaxValue
    Private _MinElv As Double = Double.MaxValue
    Private _MaxEas As Double = Double.MinValue
    Private _MaxNor As Double = Double.MinValue
    Private _MaxElv As Double = Double.MinValue

#End Region

#Region "For the XML extended data"

    Private _XmlDic As Dictionary(Of String, String)

    Private _XmlExc As List(Of String)

#End Region

#Region "Public properties"

    Public Property Creator As String
        Get
            Return _CreNam
        End Get
        Set(value As String)
            _CreNam = value
        End Set
    End Property

    Public Property DateTime As Date
        Get
            Return _DatTim
        End Get
        Set(value As Date)
            _DatTim = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return _DesStr
        End Get
        Set(value As String)
            _DesStr = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the same list object the class holds, so callers who add to it change
    ''' this map's entities directly.
    ''' </summary>
    Public Property Entities As List(Of Entity)
        Get
            Return _EntLst
        End Get
        Set(value As List(Of Entity))
            _EntLst = value
        End Set
    End Property

    Public Property Extended As Boolean
        Get
            Return _ExtDat
        End Get
        Set(value As Boolean)
            _ExtDat = value
        End Set
    End Property

    ''' <summary>
    ''' If no coordinate has updated the bounds, the minimum corner is (MaxValue, MaxValue,
    ''' MaxValue) and the maximum corner is (MinValue, MinValue, MinValue).
    ''' </summary>
    Public ReadOnly Property Extents() As Extents3d
        Get
            Dim ptMin = New Point3d(_MinEas, _MinNor, _MinElv)
            Dim ptMax = New Point3d(_MaxEas, _MaxNor, _MaxElv)
            Return New Extents3d(ptMin, ptMax)
        End Get
    End Property

    Public Property LayerId As ObjectId
        Get
            Return _CurLay
        End Get
        Set(value As ObjectId)
            _CurLay = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only to callers; it stays False unless the class itself sets _ValMap.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return _ValMap
        End Get
    End Property

#End Region

#End Region

End Class
