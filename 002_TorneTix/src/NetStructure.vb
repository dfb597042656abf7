' Carries one structure's data into NetworkCreate, which builds it through StructureAdd2D and keys
' the new ObjectId by StrNam. NetPipe's BegStr and EndStr must match that name. The constructor
' sets only the name and an empty description.
Option Strict On
Option Explicit On
Option Infer Off

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Friend Structure NetStructure

#Region "Information"

    Public StrOid As ObjectId
    Public StrNam As String
    Public StrDes As String
    Public StrAng As Double
    Public StrDia As Double
    Public StrLen As Double
    Public StrWid As Double
    Public StrMat As String
    Public StrThk As Double

#End Region

#Region "Location"

    Public RimLoc As Point2d
    Public RimElv As Double
    Public SmpElv As Double
    Public InvInn As Double
    Public InvOut As Double

#End Region

#Region "Style"

    Public TypNam As String

#End Region

#Region "Constructor"

    Public Sub New(ByVal NewNam As String)
        
        StrNam = NewNam
        StrDes = ""
    End Sub

#End Region

End Structure
