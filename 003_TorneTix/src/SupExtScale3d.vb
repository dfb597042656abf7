' Comparisons and averages over the three factors of a Scale3d.
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Public Module SupExtScale3d

#Region "AllEqual"
    <System.Runtime.CompilerServices.Extension()>
    Public Function AllEqual(ByVal SclFac As Scale3d) As Boolean
        ' Comparison is exact with no tolerance, so 1.0 and 0.9999999 count as different.
        Return SclFac.X.Equals(SclFac.Y) AndAlso SclFac.Y.Equals(SclFac.Z)
    End Function
#End Region

#Region "Average"
    <System.Runtime.CompilerServices.Extension()>
    Public Function Average(ByVal SclFac As Scale3d) As Double
        ' A zero Z is taken as a 2D scale and left out, so (2,4,0) gives 3. The three-factor
        ' branch multiplies by a truncated third, so (1,2,3) gives 1.99999998.
        If SclFac.Z.Equals(0) Then
            Return (SclFac.X + SclFac.Y) * 0.5
        Else
            Return (SclFac.X + SclFac.Y + SclFac.Z) * 0.33333333
        End If
    End Function
#End Region

#Region "Average2d"
    <System.Runtime.CompilerServices.Extension()>
    Public Function Average2d(ByVal SclFac As Scale3d) As Double
        Return (SclFac.X + SclFac.Y) * 0.5
    End Function
#End Region

#Region "Equal"
    <System.Runtime.CompilerServices.Extension()>
    Public Function [Equal](ByVal SclFac As Scale3d, ByVal NumDec As Integer) As Boolean
        Dim MapTpp As Boolean = False
        ' Each factor goes through GenDouble.RoundTo with NumDec before comparing, X against Y and
        ' then Y against Z.
        If GenDouble.RoundTo(SclFac.X, NumDec).Equals(GenDouble.RoundTo(SclFac.Y, NumDec)) Then
            If GenDouble.RoundTo(SclFac.Y, NumDec).Equals(GenDouble.RoundTo(SclFac.Z, NumDec)) Then
                MapTpp = True
            End If
        End If
        Return MapTpp
    End Function
#End Region

End Module
