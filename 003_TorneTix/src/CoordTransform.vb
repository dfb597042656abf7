' Fits a linear 3D coordinate transformation from three tie points given in a source system A and
' a target system B, then applies it to single points or to lists of points. Callers set the six
' point properties, call Interpolate with a type code, and only then call Transform. Interpolate
' fills a 9-row augmented matrix, solves it with SolveLinearSystem and stores the translation,
' rotation and scale coefficients in fields that Transform reads. The type code given to
' Interpolate is kept and decides which formula Transform uses, so Interpolate must run first. The
' coefficient properties can also be set by hand, but Transform still depends on the stored type
' code.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports System.Runtime.InteropServices

''' <summary>
''' This class loads up source (system A) and target (system B) sets of 3 tie points
''' in the AutoCAD world coordinate system. The goal is to interpolate the coordinate
''' transformation between the two systems. If this is successful, then points from the
''' terrain model will be found and transformed for export. 28 Aug 2014
''' </summary>
''' <remarks></remarks>
Public Class CoordTransform
    ''' <summary>
    ''' Has the same signature as the list overload of Transform, so that overload can be bound to
    ''' it.
    ''' </summary>
    Public Delegate Sub ProjTran(ByRef PntLst As List(Of Point3d))

    ''' <summary>
    ''' Three points from the Source system
    ''' </summary>
    ''' <remarks></remarks>
    Dim _Point1A As Point3d = New Point3d
    ''' <summary>
    ''' All six tie points start at the origin. Any point left unset still enters Interpolate as (0,
    ''' 0, 0), which drops its coordinate terms from its rows and leaves those rows fixing
    ''' translation alone.
    ''' </summary>
    Public Property FirstPointSystemA() As Point3d
        Get
            Return _Point1A
        End Get
        Set(ByVal value As Point3d)
            _Point1A = value
        End Set
    End Property

    Dim _Point2A As Point3d = New Point3d
    Public Property SecondPointSystemA() As Point3d
        Get
            Return _Point2A
        End Get
        Set(ByVal value As Point3d)
            _Point2A = value
        End Set
    End Property

    Dim _Point3A As Point3d = New Point3d
    Public Property ThirdPointSystemA() As Point3d
        Get
            Return _Point3A
        End Get
        Set(ByVal value As Point3d)
            _Point3A = value
        End Set
    End Property

    ''' <summary>
    ''' Three points from the target system
    ''' </summary>
    ''' <remarks></remarks>
    Dim _Point1B As Point3d = New Point3d
    ''' <summary>
    ''' Point n in system B is the target for point n in system A. The pairing is by position, so
    ''' reordering one set but not the other changes the fit.
    ''' </summary>
    Public Property FirstPointSystemB() As Point3d
        Get
            Return _Point1B
        End Get
        Set(ByVal value As Point3d)
            _Point1B = value
        End Set
    End Property

    Dim _Point2B As Point3d = New Point3d
    Public Property SecondPointSystemB() As Point3d
        Get
            Return _Point2B
        End Get
        Set(ByVal value As Point3d)
            _Point2B = value
        End Set
    End Property

    Dim _Point3B As Point3d = New Point3d
    Public Property ThirdPointSystemB() As Point3d
        Get
            Return _Point3B
        End Get
        Set(ByVal value As Point3d)
            _Point3B = value
        End Set
    End Property


    ''' <summary>
    ''' Variables to hold transformation parameter values based on the three tie points
    ''' </summary>
    ''' <remarks></remarks>
    Dim _TrnTyp As Int32
    ''' <summary>
    ''' Scale fields hold the excess over 1, so 0 means no change of scale; _SclFacA is the uniform
    ''' value read only by the similarity case. Rotation fields are plain linear coefficients in the
    ''' Transform formulas, not sines or cosines.
    ''' </summary>
    Dim _SclFacA As Double
    Dim _SclFacX As Double
    Dim _SclFacY As Double
    Dim _SclFacZ As Double
    Dim _RotAngX As Double
    Dim _RotAngY As Double
    Dim _RotAngZ As Double
    Dim _TrnValX As Double
    Dim _TrnValY As Double
    Dim _TrnValZ As Double

    ''' <summary>
    ''' 28 Aug 2014. Put tie points into the matrix to solve for A matrix based on three tie
    ''' points, a source matrix in one coordinate system, and a target matrix in a different
    ''' system. Uses Gauss's Elimination method to perform these operations.
    ''' </summary>
    ''' <param name="TrnTyp">1=Affine, 2=Similarity, 3=Rigid</param>
    ''' <remarks></remarks>
    Public Sub Interpolate(ByVal TrnTyp As Int32)
        ' Stored before solving so Transform later picks the matching formula. A code other than
        ' 1, 2 or 3 is kept too, matches no case here and leaves all coefficients as they were.
        _TrnTyp = TrnTyp
        Dim Elements(,) As Double
        Select Case TrnTyp
            ' Nine equations, an X, Y and Z row per point, in nine unknowns: columns 0-2 are
            ' translation, 3-5 are rotation X, Y and Z, and 6-8 are the full scale per axis.
            ' Columns 9-11 stay zero and column 12 is the right-hand side. Each row is the case 1
            ' formula of Transform with the coefficients as unknowns, e.g. the X row is Tx + Sx·X
            ' - Rz·Y + Ry·Z = B.X.
            Case 1
                'Transformation includes translation, scale, and rotation coefficients
                ReDim Elements(8, 12)
                'Point 1 in A
                Elements(0, 0) = 1.0#
                Elements(0, 4) = _Point1A.Z
                Elements(0, 5) = -_Point1A.Y
                Elements(0, 6) = _Point1A.X
                Elements(0, 12) = _Point1B.X

                Elements(1, 1) = 1.0#
                Elements(1, 3) = -_Point1A.Z
                Elements(1, 5) = _Point1A.X
                Elements(1, 7) = _Point1A.Y
                Elements(1, 12) = _Point1B.Y

                Elements(2, 2) = 1.0#
                Elements(2, 3) = _Point1A.Y
                Elements(2, 4) = -_Point1A.X
                Elements(2, 8) = _Point1A.Z
                Elements(2, 12) = _Point1B.Z


                'Point 2 in A
                Elements(3, 0) = 1.0#
                Elements(3, 4) = _Point2A.Z
                Elements(3, 5) = -_Point2A.Y
                Elements(3, 6) = _Point2A.X
                Elements(3, 12) = _Point2B.X

                Elements(4, 1) = 1.0#
                Elements(4, 3) = -_Point2A.Z
                Elements(4, 5) = _Point2A.X
                Elements(4, 7) = _Point2A.Y
                Elements(4, 12) = _Point2B.Y

                Elements(5, 2) = 1.0#
                Elements(5, 3) = _Point2A.Y
                Elements(5, 4) = -_Point2A.X
                Elements(5, 8) = _Point2A.Z
                Elements(5, 12) = _Point2B.Z


                'Point 3 in A
                Elements(6, 0) = 1.0#
                Elements(6, 4) = _Point3A.Z
                Elements(6, 5) = -_Point3A.Y
                Elements(6, 6) = _Point3A.X
                Elements(6, 12) = _Point3B.X

                Elements(7, 1) = 1.0#
                Elements(7, 3) = -_Point3A.Z
                Elements(7, 5) = _Point3A.X
                Elements(7, 7) = _Point3A.Y
                Elements(7, 12) = _Point3B.Y

                Elements(8, 2) = 1.0#
                Elements(8, 3) = _Point3A.Y
                Elements(8, 4) = -_Point3A.X
                Elements(8, 8) = _Point3A.Z
                Elements(8, 12) = _Point3B.Z

                Dim vSolution() As Double
                vSolution = SolveLinearSystem(Elements)
                _TrnValX = vSolution(0)
                _TrnValY = vSolution(1)
                _TrnValZ = vSolution(2)
                _RotAngX = vSolution(3)
                _RotAngY = vSolution(4)
                _RotAngZ = vSolution(5)
                ' The solver returns 1 plus the excess, so a solved 1.002 is stored as 0.002 and
                ' Transform adds the 1 back.
                _SclFacX = vSolution(6) - 1.0#
                _SclFacY = vSolution(7) - 1.0#
                _SclFacZ = vSolution(8) - 1.0#

            ' Same rows as case 1 but with one shared scale unknown in column 6 for all three
            ' axes, giving seven unknowns for nine equations; columns 7-9 stay zero and column 10
            ' is the right-hand side. After elimination the two rows not used as pivots end with
            ' zero diagonals and are skipped in back substitution, so only entries 0-6 of the
            ' result are read.
            Case 2
                'It includes translation, uniform scale, and rotation coefficients

                ReDim Elements(8, 10)
                'Point 1 in A
                Elements(0, 0) = 1.0#
                Elements(0, 4) = _Point1A.Z
                Elements(0, 5) = -_Point1A.Y
                Elements(0, 6) = _Point1A.X
                Elements(0, 10) = _Point1B.X

                Elements(1, 1) = 1.0#
                Elements(1, 3) = -_Point1A.Z
                Elements(1, 5) = _Point1A.X
                Elements(1, 6) = _Point1A.Y
                Elements(1, 10) = _Point1B.Y

                Elements(2, 2) = 1.0#
                Elements(2, 3) = _Point1A.Y
                Elements(2, 4) = -_Point1A.X
                Elements(2, 6) = _Point1A.Z
                Elements(2, 10) = _Point1B.Z


                'Point 2 in A
                Elements(3, 0) = 1.0#
                Elements(3, 4) = _Point2A.Z
                Elements(3, 5) = -_Point2A.Y
                Elements(3, 6) = _Point2A.X
                Elements(3, 10) = _Point2B.X

                Elements(4, 1) = 1.0#
                Elements(4, 3) = -_Point2A.Z
                Elements(4, 5) = _Point2A.X
                Elements(4, 6) = _Point2A.Y
                Elements(4, 10) = _Point2B.Y

                Elements(5, 2) = 1.0#
                Elements(5, 3) = _Point2A.Y
                Elements(5, 4) = -_Point2A.X
                Elements(5, 6) = _Point2A.Z
                Elements(5, 10) = _Point2B.Z


                'Point 3 in A
                Elements(6, 0) = 1.0#
                Elements(6, 4) = _Point3A.Z
                Elements(6, 5) = -_Point3A.Y
                Elements(6, 6) = _Point3A.X
                Elements(6, 10) = _Point3B.X

                Elements(7, 1) = 1.0#
                Elements(7, 3) = -_Point3A.Z
                Elements(7, 5) = _Point3A.X
                Elements(7, 6) = _Point3A.Y
                Elements(7, 10) = _Point3B.Y

                Elements(8, 2) = 1.0#
                Elements(8, 3) = _Point3A.Y
                Elements(8, 4) = -_Point3A.X
                Elements(8, 6) = _Point3A.Z
                Elements(8, 10) = _Point3B.Z

                Dim vSolution() As Double
                vSolution = SolveLinearSystem(Elements)
                _TrnValX = vSolution(0)
                _TrnValY = vSolution(1)
                _TrnValZ = vSolution(2)

                _RotAngX = vSolution(3)
                _RotAngY = vSolution(4)
                _RotAngZ = vSolution(5)

                ' Kept in _SclFacA for Transform and copied to the three per-axis fields so
                ' ScaleX, ScaleY and ScaleZ report it.
                _SclFacA = vSolution(6) - 1.0#
                _SclFacX = _SclFacA
                _SclFacY = _SclFacA
                _SclFacZ = _SclFacA
            ' Scale is fixed at 1, so the X, Y and Z terms of each source point move to the
            ' right-hand side as B minus A. Six unknowns remain in columns 0-5, columns 6-8 stay
            ' zero and column 9 holds those differences. For example A = (100, 0, 0) and B = (102,
            ' 0, 0) put 2 in the X row.
            Case 3
                'It includes translation and rotation coefficients
                ReDim Elements(8, 9)
                'Point 1 in A
                Elements(0, 0) = 1.0#
                Elements(0, 4) = _Point1A.Z
                Elements(0, 5) = -_Point1A.Y
                Elements(0, 9) = _Point1B.X - _Point1A.X

                Elements(1, 1) = 1.0#
                Elements(1, 3) = -_Point1A.Z
                Elements(1, 5) = _Point1A.X
                Elements(1, 9) = _Point1B.Y - _Point1A.Y

                Elements(2, 2) = 1.0#
                Elements(2, 3) = _Point1A.Y
                Elements(2, 4) = -_Point1A.X
                Elements(2, 9) = _Point1B.Z - _Point1A.Z


                'Point 2 in A
                Elements(3, 0) = 1.0#
                Elements(3, 4) = _Point2A.Z
                Elements(3, 5) = -_Point2A.Y
                Elements(3, 9) = _Point2B.X - _Point2A.X

                Elements(4, 1) = 1.0#
                Elements(4, 3) = -_Point2A.Z
                Elements(4, 5) = _Point2A.X
                Elements(4, 9) = _Point2B.Y - _Point2A.Y

                Elements(5, 2) = 1.0#
                Elements(5, 3) = _Point2A.Y
                Elements(5, 4) = -_Point2A.X
                Elements(5, 9) = _Point2B.Z - _Point2A.Z


                'Point 3 in A
                Elements(6, 0) = 1.0#
                Elements(6, 4) = _Point3A.Z
                Elements(6, 5) = -_Point3A.Y
                Elements(6, 9) = _Point3B.X - _Point3A.X

                Elements(7, 1) = 1.0#
                Elements(7, 3) = -_Point3A.Z
                Elements(7, 5) = _Point3A.X
                Elements(7, 9) = _Point3B.Y - _Point3A.Y

                Elements(8, 2) = 1.0#
                Elements(8, 3) = _Point3A.Y
                Elements(8, 4) = -_Point3A.X
                Elements(8, 9) = _Point3B.Z - _Point3A.Z

                Dim vSolution() As Double
                vSolution = SolveLinearSystem(Elements)

                ' Transform's case 3 never reads these values. The scale properties read 0.0 after
                ' a rigid solve, the same excess over 1 convention as cases 1 and 2.
                _SclFacX = 0.0#
                _SclFacY = 0.0#
                _SclFacZ = 0.0#

                _TrnValX = vSolution(0)
                _TrnValY = vSolution(1)
                _TrnValZ = vSolution(2)

                _RotAngX = vSolution(3)
                _RotAngY = vSolution(4)
                _RotAngZ = vSolution(5)

        End Select

    End Sub

    ''' <summary>
    ''' Setting the rotation, scale or translation properties changes what Transform applies without
    ''' re-solving; a later Interpolate overwrites them.
    ''' </summary>
    Public Property RotationX() As Double
        Get
            Return _RotAngX
        End Get
        Set(ByVal value As Double)
            _RotAngX = value
        End Set
    End Property

    Public Property RotationY() As Double
        Get
            Return _RotAngY
        End Get
        Set(ByVal value As Double)
            _RotAngY = value
        End Set
    End Property

    Public Property RotationZ() As Double
        Get
            Return _RotAngZ
        End Get
        Set(ByVal value As Double)
            _RotAngZ = value
        End Set
    End Property

    ''' <summary>
    ''' Read and written as the excess over 1. Setting it affects Transform only after a case 1
    ''' solve, because case 2 reads _SclFacA and case 3 ignores scale.
    ''' </summary>
    Public Property ScaleX() As Double
        Get
            Return _SclFacX
        End Get
        Set(ByVal value As Double)
            _SclFacX = value
        End Set
    End Property

    Public Property ScaleY() As Double
        Get
            Return _SclFacY
        End Get
        Set(ByVal value As Double)
            _SclFacY = value
        End Set
    End Property

    Public Property ScaleZ() As Double
        Get
            Return _SclFacZ
        End Get
        Set(ByVal value As Double)
            _SclFacZ = value
        End Set
    End Property


    ''' <summary>
    ''' Listing 4.3 from Numerial Analysis by Yang &amp; Hsu Yi-Yan
    ''' </summary>
    ''' <remarks></remarks>
    Dim _NumRow As Int32
    ''' <summary>
    ''' Working copy of the augmented matrix and its size are held as fields, so every solve on one
    ''' instance shares them.
    ''' </summary>
    Dim _NumCol As Int32
    Dim _MatDat(,) As Double
    ''' <summary>
    ''' Reduces the augmented matrix by Gauss-Jordan elimination with partial pivoting and returns
    ''' the last column, one value per row. It does not throw on a singular system: pivots at or
    ''' below _PrcVal count as zero and their rows are left unscaled. Example: rows [0, 1 | 2] and
    ''' [2, 0 | 4] are swapped by pivoting, need no elimination, and normalize to the solution (2,
    ''' 2).
    ''' </summary>
    Private Function SolveLinearSystem(ByVal UseMat(,) As Double) As Double()
        _NumRow = UseMat.GetLength(0)
        _NumCol = UseMat.GetLength(1)
        ' The caller's array is copied so it stays unchanged.
        ReDim _MatDat(UseMat.GetLength(0) - 1, UseMat.GetLength(1) - 1)
        For r = 0 To UseMat.GetLength(0) - 1
            For c = 0 To UseMat.GetLength(1) - 1
                _MatDat(r, c) = UseMat(r, c)
            Next
        Next

        Dim kp, kstar As Int32
        Dim m As Double
        kp = 0 : m = 0.0#
        ' Forward pass over every column except the last row's. Here k indexes both the pivot row
        ' and the pivot column.
        For k = 0 To _NumRow - 2
            kstar = k
            'Find kth pivot
            Dim tmp As Double = System.Math.Abs(_MatDat(k, k))
            ' Partial pivoting: the row from k down with the largest absolute entry in column k
            ' becomes the pivot, so no division uses a zero or tiny value when a larger one
            ' exists. Ties keep the earlier row because the test is strictly greater.
            For i = k + 1 To _NumRow - 1
                If System.Math.Abs(_MatDat(i, k)) > tmp Then
                    tmp = System.Math.Abs(_MatDat(i, k))
                    kstar = i
                End If
            Next
            kp = kstar
            ' Whole rows are swapped, right-hand side included, so each equation stays intact.
            If kp <> k Then
                Dim Temp As Double = 0
                For j = 0 To _NumCol - 1
                    Temp = _MatDat(k, j)
                    _MatDat(k, j) = _MatDat(kp, j)
                    _MatDat(kp, j) = Temp
                Next
            End If
            ' Each lower row has m times the pivot row subtracted. Columns before k are already
            ' zero in both rows, so only k+1 onward are updated. Column k is then zeroed directly,
            ' which also clears entries too small to eliminate.
            If System.Math.Abs(_MatDat(k, k)) > _PrcVal Then
                For I = k + 1 To _NumRow - 1
                    If System.Math.Abs(_MatDat(I, k)) > _PrcVal Then
                        m = _MatDat(I, k) / _MatDat(k, k)
                        For J = k + 1 To _NumCol - 1
                            _MatDat(I, J) -= m * _MatDat(k, J)
                        Next
                    End If
                    _MatDat(I, k) = 0
                Next
            Else
                ' A pivot no larger than _PrcVal is forced to exactly zero so the later passes see
                ' the column as having no usable pivot.
                _MatDat(k, k) = 0
            End If
        Next
        ' Backward pass from the last row up clears the entries above each usable diagonal,
        ' leaving the matrix diagonal except in columns that had no pivot. Row i is zero left of
        ' i, so only columns after i need updating.
        For i = _NumRow - 1 To 1 Step -1
            If System.Math.Abs(_MatDat(i, i)) > _PrcVal Then
                For j = i - 1 To 0 Step -1
                    If System.Math.Abs(_MatDat(j, i)) > _PrcVal Then
                        m = _MatDat(j, i) / _MatDat(i, i)
                        For k = i + 1 To _NumCol - 1
                            _MatDat(j, k) -= m * _MatDat(i, k)
                        Next
                    End If
                    _MatDat(j, i) = 0
                Next
            End If
        Next
        ' Divides each row by its diagonal so the last column holds the unknown. Rows with a zero
        ' diagonal keep their unscaled right-hand side.
        For ii = 0 To _NumRow - 1
            If System.Math.Abs(_MatDat(ii, ii)) > _PrcVal Then
                For jj = ii + 1 To _NumCol - 1
                    _MatDat(ii, jj) /= _MatDat(ii, ii)
                Next
                _MatDat(ii, ii) = 1.0#
            End If
        Next

        ' Length is the row count, nine for every case. Case 1 reads all nine entries, case 2
        ' reads entries 0-6 and case 3 reads entries 0-5.
        Dim solu(_NumRow - 1) As Double
        For I = 0 To _NumRow - 1
            solu(I) = _MatDat(I, _NumCol - 1)
        Next

        Return solu
    End Function


    ''' <summary>
    ''' Applies the stored coefficients to one point as a linear map. Each output coordinate is the
    ''' translation plus the matching input coordinate times its scale (1 plus the excess) plus
    ''' rotation terms from the other two coordinates. Example for case 1 with TranslationX 10,
    ''' ScaleX 0.5 and all rotations zero: X = 2 maps to 10 + 1.5 × 2 = 13.
    ''' </summary>
    Public Function Transform(ByVal ChkPnt As Point3d) As Point3d
        Dim tmpPnt As Point3d
        Dim I As Double = 0.0
        Dim J As Double = 0.0
        Dim K As Double = 0.0

        ' Before any Interpolate, or after one with an unknown code, no case matches and the
        ' origin is returned, since I, J and K start at zero.
        Select Case _TrnTyp
            Case 1
                I = _TrnValX + (1 + _SclFacX) * ChkPnt.X() - _RotAngZ * ChkPnt.Y() + _RotAngY * ChkPnt.Z()
                J = _TrnValY + _RotAngZ * ChkPnt.X() + (1 + _SclFacY) * ChkPnt.Y() - _RotAngX * ChkPnt.Z()
                K = _TrnValZ - _RotAngY * ChkPnt.X() + _RotAngX * ChkPnt.Y() + (1 + _SclFacZ) * ChkPnt.Z()
            Case 2
                ' Reads _SclFacA, not the per-axis fields, so setting ScaleX, ScaleY or ScaleZ has
                ' no effect here.
                I = _TrnValX + (1 + _SclFacA) * ChkPnt.X() - _RotAngZ * ChkPnt.Y() + _RotAngY * ChkPnt.Z()
                J = _TrnValY + _RotAngZ * ChkPnt.X() + (1 + _SclFacA) * ChkPnt.Y() - _RotAngX * ChkPnt.Z()
                K = _TrnValZ - _RotAngY * ChkPnt.X() + _RotAngX * ChkPnt.Y() + (1 + _SclFacA) * ChkPnt.Z()
            Case 3
                ' Coordinates pass through with factor 1, matching the B minus A right-hand side
                ' used in the rigid solve.
                I = _TrnValX + ChkPnt.X() - _RotAngZ * ChkPnt.Y() + _RotAngY * ChkPnt.Z()
                J = _TrnValY + _RotAngZ * ChkPnt.X() + ChkPnt.Y() - _RotAngX * ChkPnt.Z()
                K = _TrnValZ - _RotAngY * ChkPnt.X() + _RotAngX * ChkPnt.Y() + ChkPnt.Z()
        End Select

        tmpPnt = New Point3d(I, J, K)
        Return tmpPnt
    End Function

    ''' <summary>
    ''' Replaces each list element in place with its transformed point. An empty list is left as is.
    ''' </summary>
    Public Sub Transform(ByRef PntLst As List(Of Point3d))
        Dim I As Integer, P As Point3d
        For I = 0 To PntLst.Count - 1
            P = PntLst(I) : PntLst(I) = Transform(P)
        Next
    End Sub

    Public Property TranslationX() As Double
        Get
            Return _TrnValX
        End Get
        Set(ByVal value As Double)
            _TrnValX = value
        End Set
    End Property

    Public Property TranslationY() As Double
        Get
            Return _TrnValY
        End Get
        Set(ByVal value As Double)
            _TrnValY = value
        End Set
    End Property

    Public Property TranslationZ() As Double
        Get
            Return _TrnValZ
        End Get
        Set(ByVal value As Double)
            _TrnValZ = value
        End Set
    End Property

    ''' <summary>
    ''' Absolute threshold below which the solver treats a value as zero; it is not scaled to the
    ''' size of the matrix entries.
    ''' </summary>
    Private Const _PrcVal As Double = 0.00000001
End Class
