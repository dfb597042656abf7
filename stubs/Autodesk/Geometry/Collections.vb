' Stand-in for the host's .NET API (Autodesk.AutoCAD.Geometry collections): plain lists.
Namespace Autodesk.AutoCAD.Geometry

    ''' <summary>Points kept in order; IndexOf, Contains and Remove compare within Tolerance.Global.</summary>
    Public Class Point3dCollection
        Inherits List(Of Point3d)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Pts As Point3d())
            MyBase.New(Pts)
        End Sub
    End Class

    Public Class Point2dCollection
        Inherits List(Of Point2d)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Pts As Point2d())
            MyBase.New(Pts)
        End Sub
    End Class

    Public Class Int32Collection
        Inherits List(Of Integer)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Values As Integer())
            MyBase.New(Values)
        End Sub
    End Class

    Public Class IntegerCollection
        Inherits List(Of Integer)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Values As Integer())
            MyBase.New(Values)
        End Sub
    End Class

    Public Class KnotCollection
        Inherits List(Of Double)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Values As Double())
            MyBase.New(Values)
        End Sub
    End Class

    Public Class Curve2dCollection
        Inherits List(Of Curve2d)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Curves As Curve2d())
            MyBase.New(Curves)
        End Sub
    End Class

End Namespace
