' Carries one pipe's data into NetworkCreate: names, the start and end structure names with the
' ObjectIds resolved from them, size, material, and 2D end points with elevations. The constructor
' clears BegStr and EndStr, and NetworkCreate looks up structures only for names that
' GenStrings.IsValid accepts.
Option Strict On
Option Explicit On
Option Infer Off

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Friend Structure NetPipe

#Region "Information"

    Public PipOid As ObjectId
    Public PipNam As String
    Public PipDes As String
    Public BegStr As String
    Public BegOid As ObjectId
    Public EndStr As String
    Public EndOid As ObjectId
    Public PipSiz As Double
    Public PipMat As String
    Public PipThk As Double

#End Region

#Region "Location"

    Public BegPnt As Point2d
    Public BegElv As Double
    Public EndPnt As Point2d
    Public EndElv As Double

#End Region

#Region "Style"

    Public TypNam As String

#End Region

#Region "Constructor"

    Public Sub New(ByVal NewNam As String)
        
        PipNam = NewNam
        BegStr = ""
        EndStr = ""
    End Sub

#End Region

End Structure
