Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Extents3d helpers. Every test is inclusive of the box edges. The Boolean argument of Encloses and
''' Overlaps is Use2d: True ignores Z.
''' </summary>
Public Module SupExtExtents3d

#Region "Center"
    ''' <summary>
    ''' Each coordinate is the mean of min and max; a box from (0,0,0) to (10,4,2) has its center at
    ''' (5,2,1).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Center(ByVal ExtBox As Extents3d) As Point3d
        Return New Point3d((ExtBox.MinPoint.X + ExtBox.MaxPoint.X) * 0.5, (ExtBox.MinPoint.Y + ExtBox.MaxPoint.Y) * 0.5, (ExtBox.MinPoint.Z + ExtBox.MaxPoint.Z) * 0.5)
    End Function
#End Region

#Region "CornerTics"
    ''' <summary>
    ''' Two tic segments at each corner, along the box edges, each a tenth of the shorter side long.
    ''' </summary>
    Public Function CornerTics(ByVal ExtBox As Extents3d) As List(Of Segment)
        CornerTics = New List(Of Segment)
        ' The tic length comes from the shorter plan side, so a 20 by 8 box gets tics 0.8 long at
        ' every corner.
        Dim TicLen As Double = Math.Min(Width(ExtBox), Height(ExtBox)) * 0.1
        ' The corner order is lower left, lower right, upper right, upper left. The loop below
        ' reads neighbours from that order, and it resets each Z to the box bottom.
        Dim CrnPts As List(Of Point3d) = Points2D(ExtBox)
        For IntI As Integer = 0 To 3
            Dim CurPnt As Point3d = New Point3d(CrnPts(IntI).X, CrnPts(IntI).Y, ExtBox.MinPoint.Z)
            ' Adding 1 or 3 Mod 4 reaches the next or previous corner and wraps without going
            ' negative: corner 0 gets next 1 (lower right) and previous 3 (upper left).
            Dim NxtPnt As Point3d = New Point3d(CrnPts((IntI + 1) Mod 4).X, CrnPts((IntI + 1) Mod 4).Y, ExtBox.MinPoint.Z)
            Dim PrvPnt As Point3d = New Point3d(CrnPts((IntI + 3) Mod 4).X, CrnPts((IntI + 3) Mod 4).Y, ExtBox.MinPoint.Z)
            ' The edge vector is normalized and then scaled, so each tic runs exactly TicLen from
            ' the corner toward its neighbour, whatever the side length.
            CornerTics.Add(New Segment With {.BegPnt = CurPnt, .EndPnt = CurPnt + CurPnt.GetVectorTo(NxtPnt).GetNormal * TicLen})
            CornerTics.Add(New Segment With {.BegPnt = CurPnt, .EndPnt = CurPnt + CurPnt.GetVectorTo(PrvPnt).GetNormal * TicLen})
        Next
    End Function
#End Region

#Region "Depth"
    <System.Runtime.CompilerServices.Extension()>
    Public Function Depth(ByVal ExtBox As Extents3d) As Double
        Return ExtBox.MaxPoint.Z - ExtBox.MinPoint.Z
    End Function
#End Region

#Region "Encloses"
    <System.Runtime.CompilerServices.Extension()>
    Public Function Encloses(ByVal ExtBox As Extents3d, ByVal ChkPnt As Point3d, ByVal Use2d As Boolean) As Boolean
        ' Strict comparisons make the test inclusive, so a point lying on a box edge counts as
        ' enclosed.
        If ChkPnt.X < ExtBox.MinPoint.X OrElse ChkPnt.X > ExtBox.MaxPoint.X Then Return False
        If ChkPnt.Y < ExtBox.MinPoint.Y OrElse ChkPnt.Y > ExtBox.MaxPoint.Y Then Return False
        ' With Use2d the Z check is skipped, so any elevation passes when X and Y are inside.
        If Not Use2d AndAlso (ChkPnt.Z < ExtBox.MinPoint.Z OrElse ChkPnt.Z > ExtBox.MaxPoint.Z) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' True when ChkExt lies wholly inside ExtBox.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Encloses(ByVal ExtBox As Extents3d, ByVal ChkExt As Extents3d, ByVal Use2d As Boolean) As Boolean
        ' A box lies inside another exactly when its min and max corners both do. With Use2d, Z is
        ' ignored for both corners.
        Return Encloses(ExtBox, ChkExt.MinPoint, Use2d) AndAlso Encloses(ExtBox, ChkExt.MaxPoint, Use2d)
    End Function
#End Region

#Region "ExpandBy"
    ''' <summary>
    ''' The box grown by ExpDst on every side (Z too).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ExpandBy(ByVal ExtBox As Extents3d, ByVal ExpDst As Double) As Extents3d
        ' The same distance goes on all three axes, and a negative ExpDst shrinks the box: 0..10
        ' grown by 1 gives -1..11.
        Dim ExpVec As New Vector3d(ExpDst, ExpDst, ExpDst)
        Return New Extents3d(ExtBox.MinPoint - ExpVec, ExtBox.MaxPoint + ExpVec)
    End Function
#End Region

#Region "Height"
    <System.Runtime.CompilerServices.Extension()>
    Public Function Height(ByVal ExtBox As Extents3d) As Double
        Return ExtBox.MaxPoint.Y - ExtBox.MinPoint.Y
    End Function
#End Region

#Region "Initialize"
    ''' <summary>
    ''' Resets the box to the widest one, so every point and box lies inside it (no limit).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Initialize(ByRef ExtBox As Extents3d)
        ' Encloses and Overlaps return True against this box for any finite input. Width, Height
        ' and Depth overflow to positive infinity, since MaxValue minus MinValue exceeds the
        ' Double range.
        ExtBox = New Extents3d(New Point3d(Double.MinValue, Double.MinValue, Double.MinValue), New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue))
    End Sub
#End Region

#Region "IsValid"
    ''' <summary>
    ''' False for an empty box (a minimum above its maximum, as a new Extents3d holds).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsValid(ByVal ExtBox As Extents3d) As Boolean
        ' Every axis is checked, and equal min and max still count as valid, so a box around a
        ' single point passes.
        Return ExtBox.MinPoint.X <= ExtBox.MaxPoint.X AndAlso ExtBox.MinPoint.Y <= ExtBox.MaxPoint.Y AndAlso ExtBox.MinPoint.Z <= ExtBox.MaxPoint.Z
    End Function
#End Region

#Region "Corners"
    ''' <summary>
    ''' All four plan corners take MinPoint.Z, so they lie on the bottom face of the box.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function LowerLeft(ByVal ExtBox As Extents3d) As Point3d
        Return New Point3d(ExtBox.MinPoint.X, ExtBox.MinPoint.Y, ExtBox.MinPoint.Z)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function LowerRight(ByVal ExtBox As Extents3d) As Point3d
        Return New Point3d(ExtBox.MaxPoint.X, ExtBox.MinPoint.Y, ExtBox.MinPoint.Z)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function UpperLeft(ByVal ExtBox As Extents3d) As Point3d
        Return New Point3d(ExtBox.MinPoint.X, ExtBox.MaxPoint.Y, ExtBox.MinPoint.Z)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function UpperRight(ByVal ExtBox As Extents3d) As Point3d
        Return New Point3d(ExtBox.MaxPoint.X, ExtBox.MaxPoint.Y, ExtBox.MinPoint.Z)
    End Function
#End Region

#Region "Overlaps"
    Public Function Overlaps(ByVal ExtBox As Extents3d, ByVal ChkExt As Extents3d, ByVal Use2d As Boolean) As Boolean
        ' Two boxes are apart only when one lies wholly past the other on some axis. Touching
        ' counts as overlap: X spans 0..10 and 10..20 overlap.
        If ChkExt.MaxPoint.X < ExtBox.MinPoint.X OrElse ChkExt.MinPoint.X > ExtBox.MaxPoint.X Then Return False
        If ChkExt.MaxPoint.Y < ExtBox.MinPoint.Y OrElse ChkExt.MinPoint.Y > ExtBox.MaxPoint.Y Then Return False
        ' With Use2d the Z separation is not tested, so boxes at different elevations overlap if
        ' their plans do.
        If Not Use2d AndAlso (ChkExt.MaxPoint.Z < ExtBox.MinPoint.Z OrElse ChkExt.MinPoint.Z > ExtBox.MaxPoint.Z) Then Return False
        Return True
    End Function
#End Region

#Region "Points2D"
    ''' <summary>
    ''' The four corners at Z 0, counter-clockwise from the lower left.
    ''' </summary>
    Public Function Points2D(ByVal ExtBox As Extents3d) As List(Of Point3d)
        ' CornerTics depends on this counter-clockwise order to find each corner's neighbours.
        Return New List(Of Point3d) From {
            New Point3d(ExtBox.MinPoint.X, ExtBox.MinPoint.Y, 0), New Point3d(ExtBox.MaxPoint.X, ExtBox.MinPoint.Y, 0),
            New Point3d(ExtBox.MaxPoint.X, ExtBox.MaxPoint.Y, 0), New Point3d(ExtBox.MinPoint.X, ExtBox.MaxPoint.Y, 0)}
    End Function
#End Region

#Region "Points3D"
    ''' <summary>
    ''' The eight corners: the bottom four counter-clockwise from the lower left, then the top four.
    ''' </summary>
    Public Function Points3D(ByVal ExtBox As Extents3d) As List(Of Point3d)
        Points3D = New List(Of Point3d)
        ' The bottom corners come first and the top corners follow in the same order, so items i
        ' and i+4 share X and Y.
        For Each CurZ As Double In {ExtBox.MinPoint.Z, ExtBox.MaxPoint.Z}
            For Each CrnPnt As Point3d In Points2D(ExtBox)
                Points3D.Add(New Point3d(CrnPnt.X, CrnPnt.Y, CurZ))
            Next
        Next
    End Function
#End Region

#Region "SetMinZ / SetMaxZ"
    ''' <summary>
    ''' Extents3d is a structure with read-only corners, so the box is rebuilt and written back
    ''' through ByRef.
    ''' </summary>
    Public Sub SetMinZ(ByRef ExtBox As Extents3d, ByVal MinZ As Double)
        ExtBox = New Extents3d(New Point3d(ExtBox.MinPoint.X, ExtBox.MinPoint.Y, MinZ), ExtBox.MaxPoint)
    End Sub

    Public Sub SetMaxZ(ByRef ExtBox As Extents3d, ByVal MaxZ As Double)
        ExtBox = New Extents3d(ExtBox.MinPoint, New Point3d(ExtBox.MaxPoint.X, ExtBox.MaxPoint.Y, MaxZ))
    End Sub
#End Region

#Region "To2D"
    ''' <summary>
    ''' Z is dropped, and the min and max X and Y carry over unchanged.
    ''' </summary>
    Public Function To2D(ByVal ExtBox As Extents3d) As Extents2d
        Return New Extents2d(ExtBox.MinPoint.X, ExtBox.MinPoint.Y, ExtBox.MaxPoint.X, ExtBox.MaxPoint.Y)
    End Function
#End Region

#Region "Width"
    <System.Runtime.CompilerServices.Extension()>
    Public Function Width(ByVal ExtBox As Extents3d) As Double
        Return ExtBox.MaxPoint.X - ExtBox.MinPoint.X
    End Function
#End Region

End Module
