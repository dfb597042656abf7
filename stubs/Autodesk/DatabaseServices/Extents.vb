' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): extents boxes.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Structure Extents3d
        Private Min As Point3d, Max As Point3d, Has As Boolean
        Public Sub New(ByVal MinPoint As Point3d, ByVal MaxPoint As Point3d)
            Min = New Point3d(Math.Min(MinPoint.X, MaxPoint.X), Math.Min(MinPoint.Y, MaxPoint.Y), Math.Min(MinPoint.Z, MaxPoint.Z))
            Max = New Point3d(Math.Max(MinPoint.X, MaxPoint.X), Math.Max(MinPoint.Y, MaxPoint.Y), Math.Max(MinPoint.Z, MaxPoint.Z))
            Has = True
        End Sub
        Public ReadOnly Property MinPoint As Point3d
            Get
                Return Min
            End Get
        End Property
        Public ReadOnly Property MaxPoint As Point3d
            Get
                Return Max
            End Get
        End Property
        Public Sub AddPoint(ByVal P As Point3d)
            If Not Has Then
                Min = P : Max = P : Has = True
            Else
                Min = New Point3d(Math.Min(Min.X, P.X), Math.Min(Min.Y, P.Y), Math.Min(Min.Z, P.Z))
                Max = New Point3d(Math.Max(Max.X, P.X), Math.Max(Max.Y, P.Y), Math.Max(Max.Z, P.Z))
            End If
        End Sub
        Public Sub AddExtents(ByVal E As Extents3d)
            If Not E.Has Then Return
            AddPoint(E.Min) : AddPoint(E.Max)
        End Sub
        Public Sub [Set](ByVal MinPoint As Point3d, ByVal MaxPoint As Point3d)
            Dim E As New Extents3d(MinPoint, MaxPoint)
            Min = E.Min : Max = E.Max : Has = True
        End Sub
        Public Sub ExpandBy(ByVal V As Vector3d)
            AddPoint(Min + V) : AddPoint(Max + V)
        End Sub
        Public Sub TransformBy(ByVal M As Matrix3d)
            If Not Has Then Return
            Dim E As New Extents3d()
            For Each X As Double In {Min.X, Max.X}
                For Each Y As Double In {Min.Y, Max.Y}
                    For Each Z As Double In {Min.Z, Max.Z}
                        E.AddPoint(New Point3d(X, Y, Z).TransformBy(M))
                    Next
                Next
            Next
            Min = E.Min : Max = E.Max
        End Sub
        Public Function IsEqualTo(ByVal E As Extents3d) As Boolean
            Return Min.IsEqualTo(E.Min) AndAlso Max.IsEqualTo(E.Max)
        End Function
        Public Function IsEqualTo(ByVal E As Extents3d, ByVal Tol As Tolerance) As Boolean
            Return Min.IsEqualTo(E.Min, Tol) AndAlso Max.IsEqualTo(E.Max, Tol)
        End Function
        Public Overrides Function ToString() As String
            Return "(" & Min.ToString() & "," & Max.ToString() & ")"
        End Function
    End Structure

    Public Structure Extents2d
        Private Min As Point2d, Max As Point2d, Has As Boolean
        Public Sub New(ByVal MinPoint As Point2d, ByVal MaxPoint As Point2d)
            Min = New Point2d(Math.Min(MinPoint.X, MaxPoint.X), Math.Min(MinPoint.Y, MaxPoint.Y))
            Max = New Point2d(Math.Max(MinPoint.X, MaxPoint.X), Math.Max(MinPoint.Y, MaxPoint.Y))
            Has = True
        End Sub
        Public Sub AddPoint(ByVal P As Point2d)
            If Not Has Then
                Min = P : Max = P : Has = True
            Else
                Min = New Point2d(Math.Min(Min.X, P.X), Math.Min(Min.Y, P.Y))
                Max = New Point2d(Math.Max(Max.X, P.X), Math.Max(Max.Y, P.Y))
            End If
        End Sub
        Public Sub New(ByVal MinX As Double, ByVal MinY As Double, ByVal MaxX As Double, ByVal MaxY As Double)
            Me.New(New Point2d(MinX, MinY), New Point2d(MaxX, MaxY))
        End Sub
        Public ReadOnly Property MinPoint As Point2d
            Get
                Return Min
            End Get
        End Property
        Public ReadOnly Property MaxPoint As Point2d
            Get
                Return Max
            End Get
        End Property
    End Structure

End Namespace
