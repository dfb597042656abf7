#Region "  Imports  "

Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Aco = Autodesk.AutoCAD.Colors
Imports Adb = Autodesk.AutoCAD.DatabaseServices
Imports Aec = Autodesk.Aec
Imports Aed = Autodesk.AutoCAD.EditorInput
Imports AGp = Autodesk.AutoCAD.Geometry
Imports Amx = Autodesk.AutoCAD.Windows

Imports System.DateTime
Imports System.Text
Imports System.Windows.Forms.Form

Imports DotNetSupp

#End Region  '  Imports

Public Module SupExtPoint3d

#Region "  Enumerations  "

    Public Enum CentroidMethod As Short
        Average = 0
        Median = 1
        Standard = 2
        HalfExtents = 3
        AlwaysInside = 4
    End Enum

    ''' <summary>
    ''' Selects how SetElevByGrade reads GrdVal.
    ''' </summary>
    Public Enum GradeMethod As Short
        Degree = 1
        Percent = 2
        Ratio = 3
        Vertical = 4
    End Enum

#End Region  '  Enumerations

#Region "  Structures  "

    Public Structure Point3dPair
        Public Item1 As AGp.Point3d
        Public Item2 As AGp.Point3d

        Public Sub New(ByVal PntOne As AGp.Point3d, ByVal PntTwo As AGp.Point3d)
            Item1 = PntOne
            Item2 = PntTwo
        End Sub

        Public Function Distance2D() As Double
            Return Distance(Item1, Item2, False)
        End Function

    End Structure


#End Region  '  Structures

#Region "  Private  "

    ''' <summary>
    ''' Turns the direction from (x1,y1) to (x2,y2) into a pseudo-angle from 0 to 360 without
    ''' trigonometry. It rises the same way the true angle does, counter-clockwise from +X: east
    ''' gives 0, north 90, west 180 and south 270. Only the ordering is exact; values between the
    ''' axes are not true degrees.
    ''' </summary>
    Private Function HullAngle(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Double

        '###  Hull Angle (Private)
        ' Purpose: Algorithm to build a hull around the points (convex hull)


        Dim deltaX As Double = x2 - x1
        Dim absDeltaX As Double = Math.Abs(deltaX)
        Dim deltaY As Double = y2 - y1
        Dim absDeltaY As Double = Math.Abs(deltaY)
        Dim Angle As Double = 0.0

        ' Coincident points get 40, which becomes 3600 after the final scaling. HullGraham starts
        ' its minimum at 3600 and only takes a value below it, so a duplicate of the current hull
        ' point is never picked.
        If absDeltaX + absDeltaY = 0.0 Then
            '  both points coincide, rare situation
            Angle = 40
        Else
            ' dy / (|dx| + |dy|) lies in -1..1. For example, dx=1, dy=1 gives 0.5, which scales to
            ' 45.
            Angle = deltaY / (absDeltaX + absDeltaY)
        End If

        ' West-facing directions map to 2 - ratio, giving 1..3. South-east directions map to 4 +
        ' ratio, giving 3..4. After *90 the whole circle runs 0..360 without a jump.
        If deltaX < 0.0 Then
            Angle = 2 - Angle
        ElseIf deltaY < 0.0 Then
            Angle = 4 + Angle
        End If

        Return Angle * 90.0

    End Function
#End Region  '  Private


#Region "  Point3d Functions  "

    ''' <summary>
    ''' Orders by X, then Y, then Z.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CompareTo(ByVal PntOne As AGp.Point3d, ByVal PntTwo As AGp.Point3d) As Integer

        '###  CompareTo
        '   Purpose:  Compare one Point3D to another 3D Point - returns -1,0,+1
        '   Result: Integer

        Dim UseVal As Integer = GenDouble.Compare(PntOne.X, PntTwo.X)

        If UseVal = 0 Then
            UseVal = GenDouble.Compare(PntOne.Y, PntTwo.Y)
            If UseVal = 0 Then
                UseVal = GenDouble.Compare(PntOne.Z, PntTwo.Z)
            End If
        End If

        Return UseVal

    End Function

    ''' <summary>
    ''' Plan distance unless Use3D is set. From (0,0,0) to (3,4,12) this is 5 in plan and 13 as
    ''' slope distance.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function DistanceTo(ByVal PriPnt As AGp.Point3d, ByVal SecPnt As AGp.Point3d, ByVal Use3D As Boolean) As Double

        '###  DistanceTo
        '   Purpose:  Calculate the distance between two 3D points - Use3D to compute slope distance
        '                 if not will return actual ground distance (no slope)
        '   Result:  Double

        Dim UseDis As Double = 0.0
        Dim DifX As Double = SecPnt.X - PriPnt.X
        Dim DifY As Double = SecPnt.Y - PriPnt.Y

        If Not Use3D Then
            UseDis = Math.Sqrt(DifY * DifY + DifX * DifX)
        Else
            Dim DifZ As Double = SecPnt.Z - PriPnt.Z
            UseDis = Math.Sqrt(DifY * DifY + DifX * DifX + DifZ * DifZ)
        End If

        Return UseDis

    End Function

    ''' <summary>
    ''' Plan distance from BegPnt to where the grade line reaches DesElv. For example, Z 100 to 110
    ''' over 50 with DesElv 104 gives 20. Falling from 110 to 100, the same DesElv gives 30. It
    ''' returns 0 when DesElv is at or beyond either end or the line is level.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function DistOnLine(ByVal BegPnt As AGp.Point3d, ByVal EndPnt As AGp.Point3d, ByVal DesElv As Double) As Double

        '###  DistOnLine
        '   Purpose:  Calculate the distance on a sloped line betwwen to 3D points - When Desired Elevation (DesElv) is known
        Dim UseElv As Double = 0.0
        Dim UseDis As Double = BegPnt.DistanceTo(EndPnt, False)

        If (EndPnt.Z > BegPnt.Z) Then
            If DesElv > BegPnt.Z AndAlso DesElv < EndPnt.Z Then _
                UseElv = UseDis * ((DesElv - BegPnt.Z) / (EndPnt.Z - BegPnt.Z))
        ElseIf BegPnt.Z > EndPnt.Z Then
            If DesElv > EndPnt.Z AndAlso DesElv < BegPnt.Z Then _
                UseElv = UseDis - (UseDis * ((DesElv - EndPnt.Z) / (BegPnt.Z - EndPnt.Z)))
        End If

        Return UseElv

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Flattened(ByVal OrgPnt As AGp.Point3d, Optional NewElv As Double = 0.0) As AGp.Point3d

        '###  Flattened
        '  Purpose: Returns a flat Point from the originating Point.  New Elevation can be supplied else 0.0

        Dim NewPnt As New AGp.Point3d(OrgPnt.X, OrgPnt.Y, NewElv)

        Return NewPnt

    End Function

    ''' <summary>
    ''' Both points are rounded to AppPntDec decimals before comparison, so that rounding sets the
    ''' effective tolerance.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function FuzzEquals(ByVal PriPnt As AGp.Point3d, ByVal SecPnt As AGp.Point3d, Optional ByVal ConElv As Boolean = True) As Boolean

        '###  FuzzEquals
        '  Purpose: Checks to see if two points are equal using a fuzz factor of 1.0E-8
        '  ConElv is an optional argument to address the Z value: Default = True

        Return PntEqual(Rounded(PriPnt, AppPntDec), Rounded(SecPnt, AppPntDec), ConElv, 1.0E-08)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function HalfWayTo(ByVal PriPnt As AGp.Point3d, ByVal SecPnt As AGp.Point3d) As AGp.Point3d

        '###  HalfWayTo (Ext)
        '   Purpose:  Compute a 3D Point at half way between the two 3D Points.
        '   Input:  Primary Point (AGp.Point3d)
        '              Secondary Point (AGp.Point3d)
        '   Return:  AGp.Point3d

        Return PntOnLine(PriPnt, SecPnt, DistanceTo(PriPnt, SecPnt, False) * 0.5)

    End Function

    ''' <summary>
    ''' Each coordinate must be below 1e20 in magnitude, and the three must not sum to zero. The
    ''' origin therefore reports False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsValid(ByVal WrkPnt As AGp.Point3d) As Boolean

        '###  IsValid
        '   Purpose:   Checks to see if Point is a valid 3D Point.

        Dim UseBol As Boolean = False

        If Math.Abs(WrkPnt.X) < 10 ^ 20 Then
            If Math.Abs(WrkPnt.Y) < 10 ^ 20 Then
                If Math.Abs(WrkPnt.Z) < 10 ^ 20 Then
                    UseBol = (WrkPnt.X + WrkPnt.Y + WrkPnt.Z) <> 0
                End If
            End If
        End If

        Return UseBol

    End Function

    ''' <summary>
    ''' Scales to unit length: (3,4,0) becomes (0.6,0.8,0). A zero-length point gives NaN
    ''' coordinates.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Normalize(ByRef ChkPnt As AGp.Point3d)

        Dim hypot As Double = (ChkPnt.X ^ 2 + ChkPnt.Y ^ 2 + ChkPnt.Z ^ 2) ^ 0.5
        Dim newX As Double = ChkPnt.X / hypot
        Dim newY As Double = ChkPnt.Y / hypot
        Dim newZ As Double = ChkPnt.Z / hypot

        ChkPnt = New AGp.Point3d(newX, newY, newZ)

    End Sub

    ''' <summary>
    ''' X and Y move by the same random amount, from 0 up to 10 * UseFac. With the default, that is
    ''' up to 0.001. Z is unchanged.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Nudged(ByVal OrgPnt As AGp.Point3d, Optional ByVal UseFac As Double = 0.0001) As AGp.Point3d

        '###  Nudged
        '  Purpose: Returns a Point x 10 * UseFac from OrgPnt in random direction.

        Dim Gen As Random = New Random
        Dim V1 As Double = Gen.NextDouble() * UseFac * 10
        Dim NewPnt As AGp.Point3d

        ' After second 30 of the clock minute the shift is east and south; otherwise it is west
        ' and north.
        If System.DateTime.Now.Second > 30 Then
            NewPnt = New AGp.Point3d(GenDouble.Add(OrgPnt.X, V1), GenDouble.Subtract(OrgPnt.Y, V1), OrgPnt.Z)
        Else
            NewPnt = New AGp.Point3d(GenDouble.Subtract(OrgPnt.X, V1), GenDouble.Add(OrgPnt.Y, V1), OrgPnt.Z)
        End If

        Return NewPnt

    End Function

    ''' <summary>
    ''' DisPer is a fraction of the plan distance: 0.25 gives the quarter point.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PartWayTo(ByVal PriPnt As AGp.Point3d, ByVal SecPnt As AGp.Point3d, ByVal DisPer As Double) As AGp.Point3d

        '###  PartWayTo
        '   Purpose:  Compute a 3D Point at part way between the two 3D Points.

        Return PntOnLine(PriPnt, SecPnt, Distance(PriPnt, SecPnt, False) * DisPer)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function PointLeft(ByVal PriPnt As AGp.Point3d, ByVal SecPnt As AGp.Point3d, ByVal UseDis As Double, ByVal OfsDis As Double) As AGp.Point3d

        '###  PointLeft
        '  Purpose: Returns a Point x UseDis from PriPnt to SecPnt with offset left of OfsDis

        Dim TmpPnt As AGp.Point3d = PntPolar(PriPnt, Azimuth(PriPnt, SecPnt), UseDis, Double.MinValue)
        ' Azimuth + 270 is 90 degrees counter-clockwise from the direction of travel, which is the
        ' left side.
        Dim UsePnt As AGp.Point3d = PntPolar(TmpPnt, Azimuth(PriPnt, SecPnt) + 270, OfsDis, Double.MinValue)
        ' Elevation is interpolated along Pri to Sec by plan distance. With Z 100 and 110 over 50,
        ' UseDis 20 gives 104. Pri and Sec must differ in plan.
        Call SetElevAbsolute(UsePnt, PriPnt.Z + ((SecPnt.Z - PriPnt.Z) * (UseDis / DistanceTo(PriPnt, SecPnt, False))))

        Return UsePnt

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function PointRight(ByVal PriPnt As AGp.Point3d, ByVal SecPnt As AGp.Point3d, ByVal UseDis As Double, ByVal OfsDis As Double) As AGp.Point3d

        '###  PointRight
        '  Purpose: Returns a Point at UseDis from PriPnt to SecPnt with offset Right of OfsDis

        Dim TmpPnt As AGp.Point3d = PntPolar(PriPnt, Azimuth(PriPnt, SecPnt), UseDis, Double.MinValue)
        ' Azimuth + 90 is 90 degrees clockwise from the direction of travel, which is the right
        ' side.
        Dim UsePnt As AGp.Point3d = PntPolar(TmpPnt, Azimuth(PriPnt, SecPnt) + 90, OfsDis, Double.MinValue)
        Call SetElevAbsolute(UsePnt, PriPnt.Z + ((SecPnt.Z - PriPnt.Z) * (UseDis / DistanceTo(PriPnt, SecPnt, False))))

        Return UsePnt

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function PointTo(ByVal PriPnt As AGp.Point3d, ByVal SecPnt As AGp.Point3d, ByVal UseDis As Double) As AGp.Point3d

        Return PointPolar(PriPnt, Azimuth(PriPnt, SecPnt), UseDis)

    End Function

    ''' <summary>
    ''' Azimuth is in degrees, clockwise from north (+Y): X uses sine and Y uses cosine. Azimuth 90
    ''' at distance 10 moves X by +10. Z is carried from BegPnt.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PointPolar(ByVal BegPnt As AGp.Point3d, ByVal UseAzi As Double, ByVal UseDis As Double) As AGp.Point3d

        '###  PointPolar (Extension)
        '   Purpose:  Compute a 3D Point at the Desired Distance and Azimuth from the Base Point.
        '   Input:  Base Point (AGp.Point3d)
        '              Desired Azimuth in entered Degrees
        '              Desired Distance
        '   Return:  AGp.Point3d

        Dim NewY As Double = BegPnt.Y + UseDis * Math.Cos(UseAzi * Math.PI / 180.0)
        Dim NewX As Double = BegPnt.X + UseDis * Math.Sin(UseAzi * Math.PI / 180.0)
        Dim NewZ As Double = BegPnt.Z
        Dim UsePnt As New AGp.Point3d(NewX, NewY, NewZ)

        Return UsePnt

    End Function

    ''' <summary>
    ''' Math.Round rounds midpoints to even: with 0 decimals, 2.5 gives 2 and 3.5 gives 4.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Rounded(ByVal OrgPnt As AGp.Point3d, Optional ByVal NumDec As Integer = 2) As AGp.Point3d

        '###  Rounded
        '  Purpose: Returns a rounded 3D Point to the specified Number of Decimals (Default 2).

        Dim UsePnt As AGp.Point3d
        Dim NewX As Double = Math.Round(OrgPnt.X, NumDec)
        Dim NewY As Double = Math.Round(OrgPnt.Y, NumDec)
        Dim NewZ As Double = Math.Round(OrgPnt.Z, NumDec)

        UsePnt = New AGp.Point3d(NewX, NewY, NewZ)

        Return UsePnt

    End Function

    ''' <summary>
    ''' Each axis scales its offset from BasPnt: base (10,10,0), point (12,14,0) and scale 2 give
    ''' (14,18,0).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ScaleBy(ByVal PrcPnt As AGp.Point3d, ByVal BasPnt As AGp.Point3d, ByVal SclFac As AGp.Scale3d) As AGp.Point3d

        Dim NewX As Double = (PrcPnt.X - BasPnt.X) * SclFac.X
        Dim NewY As Double = (PrcPnt.Y - BasPnt.Y) * SclFac.Y
        Dim NewZ As Double = (PrcPnt.Z - BasPnt.Z) * SclFac.Z
        Dim UsePnt As New AGp.Point3d(BasPnt.X + NewX, BasPnt.Y + NewY, BasPnt.Z + NewZ)

        Return UsePnt

    End Function

    ''' <summary>
    ''' Two values give Z = 0. Any other count leaves CnvPnt unchanged, and non-numeric text throws
    ''' on conversion.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetByString(ByRef CnvPnt As AGp.Point3d, ByVal StrVal As String)

        '###  SetByString
        '  Purpose:  Sets the Point matching the StrVal formatted as X,Y or X,Y,Z

        Dim LstStr As New List(Of String)(StrVal.Split(","))

        If LstStr.Count = 2 Then
            CnvPnt = New AGp.Point3d(LstStr(0), LstStr(1), 0)
        ElseIf LstStr.Count = 3 Then
            CnvPnt = New AGp.Point3d(LstStr(0), LstStr(1), LstStr(2))
        End If

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetElevAbsolute(ByRef WrkPnt As AGp.Point3d, ByVal NewElv As Double)

        '###  SetElevAbsolute
        '   Purpose:  Sets the Point3D Elevation to NewElv

        WrkPnt = New AGp.Point3d(WrkPnt.X, WrkPnt.Y, NewElv)

    End Sub

    ''' <summary>
    ''' Interpolates by plan distance from PriPnt, without projecting WrkPnt onto the line. Points
    ''' beyond SecPnt extrapolate, and PriPnt and SecPnt must differ in plan.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetElevOnGrade(ByRef WrkPnt As AGp.Point3d, ByVal PriPnt As AGp.Point3d, ByVal SecPnt As AGp.Point3d)

        '###  SetElevOnGrade
        '   Purpose:  Sets this 3D Point elevation if on the grade Begin and End Point elevations

        Dim DifElv As Double = SecPnt.Z - PriPnt.Z
        Dim DisBeg As Double = DistanceTo(PriPnt, SecPnt, False)
        Dim DisChk As Double = DistanceTo(PriPnt, WrkPnt, False)
        Dim NewElv As Double = PriPnt.Z + (DifElv * (DisChk / DisBeg))

        WrkPnt = New AGp.Point3d(WrkPnt.X, WrkPnt.Y, NewElv)

    End Sub

    ''' <summary>
    ''' GrdVal is always added to RefPnt.Z, so a falling grade needs a negative value. Distance is
    ''' measured in plan from RefPnt. An unlisted method leaves the elevation at RefPnt.Z.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetElevByGrade(ByRef WrkPnt As AGp.Point3d, ByVal RefPnt As AGp.Point3d, ByVal GrdVal As Double, ByVal GrdMth As GradeMethod)

        '###  SetElevByGrade
        '   Purpose:  Sets this 3D Point elevation based on RefPnt and distance by Method with GradVal

        Dim UseDis As Double = DistanceTo(RefPnt, WrkPnt, False)
        Dim UseElv As Double = RefPnt.Z

        Select Case GrdMth

            Case GradeMethod.Degree
                UseElv += (UseDis * Math.Tan(GenDouble.ToRadians(GrdVal)))
            Case GradeMethod.Percent
                UseElv += (UseDis * (GrdVal / 100.0))
            Case GradeMethod.Ratio
                ' Ratio is run per unit of rise. With GrdVal 4, a 100 run rises 25.
                UseElv += (UseDis / GrdVal)
            Case GradeMethod.Vertical
                ' A vertical step ignores distance.
                UseElv += GrdVal

        End Select

        WrkPnt = New AGp.Point3d(WrkPnt.X, WrkPnt.Y, UseElv)

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetElevRelative(ByRef WrkPnt As AGp.Point3d, ByVal ElvDif As Double)

        WrkPnt = New AGp.Point3d(WrkPnt.X, WrkPnt.Y, WrkPnt.Z + ElvDif)

    End Sub

    ''' <summary>
    ''' ByRef: the caller's point is overwritten as well as returned.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Subtract(ByRef WrkPnt As AGp.Point3d, ByVal SubPnt As AGp.Point3d) As AGp.Point3d

        WrkPnt = New AGp.Point3d(WrkPnt.X - SubPnt.X, WrkPnt.Y - SubPnt.Y, WrkPnt.Z - SubPnt.Z)

        Return WrkPnt

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function West(ByVal PriPnt As AGp.Point3d, ByVal OfsDis As Double) As AGp.Point3d

        '###  West
        '  Purpose: Returns a Point x UseDis to the West of Point

        Return New AGp.Point3d(PriPnt.X - OfsDis, PriPnt.Y, PriPnt.Z)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function East(ByVal PriPnt As AGp.Point3d, ByVal OfsDis As Double) As AGp.Point3d

        '###  East
        '  Purpose: Returns a Point x UseDis to the East of Point

        Return New AGp.Point3d(PriPnt.X + OfsDis, PriPnt.Y, PriPnt.Z)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function North(ByVal PriPnt As AGp.Point3d, ByVal OfsDis As Double) As AGp.Point3d

        '###  North
        '  Purpose: Returns a Point x UseDis to the North of Point

        Return New AGp.Point3d(PriPnt.X, PriPnt.Y + OfsDis, PriPnt.Z)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function South(ByVal PriPnt As AGp.Point3d, ByVal OfsDis As Double) As AGp.Point3d

        '###  South
        '  Purpose: Returns a Point x UseDis to the South of Point

        Return New AGp.Point3d(PriPnt.X, PriPnt.Y - OfsDis, PriPnt.Z)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Up(ByVal PriPnt As AGp.Point3d, ByVal OfsDis As Double) As AGp.Point3d

        '###  Up
        '  Purpose: Returns a Point x UseDis Up from Point

        Return New AGp.Point3d(PriPnt.X, PriPnt.Y, PriPnt.Z + OfsDis)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Down(ByVal PriPnt As AGp.Point3d, ByVal OfsDis As Double) As AGp.Point3d

        '###  Down
        '  Purpose: Returns a Point x UseDis Down from Point

        Return New AGp.Point3d(PriPnt.X, PriPnt.Y, PriPnt.Z - OfsDis)

    End Function

    ''' <summary>
    ''' Rise over plan run as a plain ratio: a 2 rise over 100 gives 0.02. A level pair, or points
    ''' coincident in plan, gives 0.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function SlopeTo(ByVal PriPnt As AGp.Point3d, ByVal SecPnt As AGp.Point3d) As Double

        '###  SlopeTo (Ext)
        '   Purpose:  Compute the slope from the primary point to the secondary point as a percentage.
        '   Input:  Primary Point (AGp.Point3d)
        '              Secondary Point (AGp.Point3d)
        '   Return:  Double

        Dim UseSlp As Double = 0.0
        Dim UseDis As Double = SecPnt.Z - PriPnt.Z
        Dim UseLen As Double = DistanceTo(PriPnt, SecPnt, False)

        If (UseLen > 0) And UseDis <> 0 Then
            UseSlp = UseDis / UseLen
        End If

        Return UseSlp

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function To2D(ByVal CnvPnt As AGp.Point3d) As AGp.Point2d

        Return New AGp.Point2d(CnvPnt.X, CnvPnt.Y)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToStringXY(ByVal CnvPnt As AGp.Point3d, Optional FmtStr As String = "") As String

        '###  ToStringXY
        '  Purpose:  Returns passed Point3d as a string with no elevation.

        Return CnvPnt.X.ToString(FmtStr, System.Globalization.CultureInfo.InvariantCulture) & "," & CnvPnt.Y.ToString(FmtStr, System.Globalization.CultureInfo.InvariantCulture)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToStringXYZ(ByVal CnvPnt As AGp.Point3d, Optional FmtStr As String = "") As String

        '###  ToStringXYZ
        '  Purpose:  Returns passed Point3d as a string with elevation.

        Return CnvPnt.X.ToString(FmtStr) & "," & CnvPnt.Y.ToString(FmtStr) & "," & CnvPnt.Z.ToString(FmtStr)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToStringYX(ByVal CnvPnt As AGp.Point3d) As String

        '###  ToStringYX
        '  Purpose: Returns passed Point3D as a string with no elevation.

        Return CnvPnt.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & CnvPnt.X.ToString(System.Globalization.CultureInfo.InvariantCulture)

    End Function

    ''' <summary>
    ''' Cross product of the line and the point, taken from BegPnt. A point west of a line heading
    ''' north gives a positive sign, which is returned as -1 (left). Only an exactly zero sign is
    ''' treated as collinear.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function WhichSide(ByVal ChkPnt As AGp.Point3d, ByVal BegPnt As AGp.Point3d, ByVal EndPnt As AGp.Point3d) As Integer

        '###  WhichSide (Extension)
        '   Purpose:  Compute the Point3D's location relative to an underlying line.
        '                   Returns -1 if on left, 0 if on line, 1 if on right and 2 if outside of line.
        '   Input:  Point to Check (Point3d)
        '              Beginning Point on the line (Point3d)
        '              Ending Pont on the line (Point3d)
        '   Return:  Integer
        '   Options:  Defaults

        Dim sign As Double = (ChkPnt.Y - BegPnt.Y) * (EndPnt.X - BegPnt.X) - (EndPnt.Y - BegPnt.Y) * (ChkPnt.X - BegPnt.X)

        ' -1 if point is on the left side of line, 1 if on right side of line.
        If sign > 0 Then
            Return -1
        ElseIf sign = 0 Then
            ' For a collinear point, the azimuth shows whether it lies ahead of BegPnt. Ahead of
            ' BegPnt, it must be no farther than EndPnt. Otherwise, it is measured back from
            ' EndPnt.
            If GenDouble.FuzzEqual(Azimuth(BegPnt, EndPnt), Azimuth(BegPnt, ChkPnt), 10 ^ -3) Then
                If DistanceTo(BegPnt, ChkPnt, False) <= DistanceTo(BegPnt, EndPnt, False) Then
                    Return 0
                Else
                    Return 2
                End If
            Else
                If DistanceTo(EndPnt, ChkPnt, False) <= DistanceTo(EndPnt, BegPnt, False) Then
                    Return 0
                Else
                    Return 2
                End If
            End If
        Else
            Return 1
        End If

    End Function

    ''' <summary>
    ''' The caller's variable receives a new list; any other reference to the old list still sees
    ''' the old elevations.
    ''' </summary>
    Public Sub SetElevation(ByRef ChkPts As List(Of AGp.Point3d), ByVal SetVal As Double)

        '###  SetElevation
        '  Purpose: Update the Points in the List to a specific SetVal of elevation

        Dim NewPts As New List(Of AGp.Point3d)(ChkPts.Count)

        For Each OrgPnt As AGp.Point3d In ChkPts
            Dim UsePnt As New AGp.Point3d(OrgPnt.X, OrgPnt.Y, SetVal)
            NewPts.Add(UsePnt)
        Next

        ChkPts = NewPts

    End Sub

    ''' <summary>
    ''' The caller's variable receives a new list; any other reference to the old list is left
    ''' unchanged.
    ''' </summary>
    Public Sub Flatten(ByRef ChkPts As List(Of AGp.Point3d), Optional NewElv As Double = 0.0)

        '###  Flatten
        '     Purpose:  Changes all the passed Elevation of the Points with supplied Elevation

        Dim NewPts As New List(Of AGp.Point3d)

        For Each OrgPnt As AGp.Point3d In ChkPts
            NewPts.Add(New AGp.Point3d(OrgPnt.X, OrgPnt.Y, NewElv))
        Next

        ChkPts = New List(Of AGp.Point3d)(NewPts.ToArray)

    End Sub

#End Region  '  Point3d Functions

#Region "  Point3d Collection Functions  "

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToList(ByVal PntArr As AGp.Point3d()) As List(Of AGp.Point3d)

        '###  ToList
        '  Purpose:  Returns the Point3d Array as a List of Point3d.

        Dim ReqLst As New List(Of AGp.Point3d)

        For Each WrkPnt As AGp.Point3d In PntArr
            ReqLst.Add(WrkPnt)
        Next

        Return ReqLst

    End Function

    ''' <summary>
    ''' Trapezoid (shoelace) sum in plan. It is signed: a clockwise ring is positive and a
    ''' counter-clockwise ring negative. For example, (0,0),(0,1),(1,1),(1,0) gives +1. Fewer than
    ''' three points gives 0.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Area(ByVal ChkLst As List(Of AGp.Point3d)) As Double

        '###  Area
        '  Purpose:  Calculates the area of the given point list.  Must be closed

        Dim UseVal As Double = 0.0
        Dim BldLst As List(Of AGp.Point3d)

        If ChkLst.Count >= 3 Then

            BldLst = New List(Of AGp.Point3d)(ChkLst.ToArray)

            ' A closing duplicate is dropped; the wrap-around index below supplies the closing
            ' edge.
            If PntEqual(BldLst(BldLst.Count - 1), BldLst(0), False, 1.0E-08) Then
                BldLst.RemoveAt(BldLst.Count - 1)
            End If

            For i As Integer = 0 To BldLst.Count - 1
                Dim k As Integer = IIf(i < BldLst.Count - 1, i + 1, 0)
                UseVal += (BldLst(k).X - BldLst(i).X) * (BldLst(k).Y + BldLst(i).Y) / 2
            Next

        End If

        Return UseVal

    End Function

    ''' <summary>
    ''' An empty list divides 0 by 0 and gives NaN coordinates.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Average(ByVal PntLst As List(Of AGp.Point3d)) As AGp.Point3d

        Dim SumX As Double
        Dim SumY As Double
        Dim SumZ As Double

        For Each WrkPnt As AGp.Point3d In PntLst
            SumY += WrkPnt.Y
            SumX += WrkPnt.X
            SumZ += WrkPnt.Z
        Next

        SumY = (SumY / PntLst.Count)
        SumX = (SumX / PntLst.Count)
        SumZ = (SumZ / PntLst.Count)

        Dim UsePnt As New AGp.Point3d(SumX, SumY, SumZ)

        Return UsePnt

    End Function

    ''' <summary>
    ''' Each vertex gets a segment of length VecLen along AzimuthMiddle of its two neighbours. At
    ''' least two points are needed.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Bisectors(ByVal PntLst As List(Of AGp.Point3d), ByVal VecLen As Double, Optional ByVal ClkWis As Boolean = True) As List(Of Segment)

        '###  Bisectors
        '   Purpose:  Compute the Point List Bisectors and return List of Segments.

        Dim UseLst As New List(Of Segment)

        For i As Integer = 0 To PntLst.Count - 1
            Dim AziPri As Double = 0.0
            Dim AziSec As Double = 0.0
            If i < (PntLst.Count - 1) Then
                AziSec = Azimuth(PntLst(i), PntLst(i + 1))
                ' The first vertex has no previous point, so the reverse of its forward leg
                ' serves.
                If i = 0 Then
                    AziPri = AziSec + 180
                Else
                    AziPri = Azimuth(PntLst(i), PntLst(i - 1))
                End If
            Else
                ' The last vertex has no next point, so the reverse of its back leg serves.
                AziPri = Azimuth(PntLst(i), PntLst(i - 1))
                AziSec = AziPri + 180
            End If
            Dim PriPnt As AGp.Point3d = PntPolar(PntLst(i), AziPri, 1.0, Double.MinValue)
            Dim SecPnt As AGp.Point3d = PntPolar(PntLst(i), AziSec, 1.0, Double.MinValue)
            Dim UseAng As Double = AzimuthMiddle(PntLst(i), PriPnt, SecPnt, ClkWis)
            Dim UseSeg As New Segment
            UseSeg.BegPnt = PntLst(i)
            UseSeg.EndPnt = PntPolar(UseSeg.BegPnt, UseAng, VecLen, Double.MinValue)
            UseLst.Add(UseSeg)
        Next

        Return UseLst

    End Function

    ''' <summary>
    ''' Count 0 returns the default point at the origin. One point returns itself, and two points
    ''' return the plan halfway point. A trailing point equal to the first (within 1e-8, plan only)
    ''' is dropped before any method runs, so a closed ring is not weighted twice.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Centroid(ByVal ChkLst As List(Of AGp.Point3d), Optional CalMth As CentroidMethod = CentroidMethod.Standard) As AGp.Point3d

        ''' <summary>Get the centroid of a polyline based on the verticies</summary>
        ''' <param name="ChkLst">A list of AGp.Point3d corrdinates to find the centroid of</param>
        ''' <returns>The centroid of the polyline's verticies</returns>

        '###  Centroid
        '   Purpose:  Compute the List Centroid using the method preferred.
        '             Standard (Default) = The least desireable method but most effective based on computing a vector sum || distance.
        '                                               Calculate the vector sum from each Point to the first coordinate. Then make a
        '                                               proportional unit vector in the right direction to that sum.
        '             Average                      = Compute the axis average X,Y,Z of all Points.  This point may not be within
        '                                               the Point List.
        '             Median                         = Calculate the distance from each Point to the first, Determine the distance at
        '                                               the 50% point along the line.
        '             HalfExtents              = Compute centroid from half the based on the limiting points of the Extents.  This
        '                                               Point may not be within the Polyline List.
        '             AlwaysInside           = Compute centroid from half the based on the limiting points of the Extents.  When
        '                                               the Point is not inside the List, then half it up to four times before moving
        '                                               away from centroid at right angle.

        Dim UsePnt As New AGp.Point3d

        If ChkLst.Count > 0 Then

            Dim WrkLst As New List(Of AGp.Point3d)(ChkLst.ToArray)

            If WrkLst.Count = 1 Then  'List has one point only
                UsePnt = WrkLst(0)
            ElseIf WrkLst.Count = 2 Then  'two points return half way between them
                UsePnt = HalfWayTo(WrkLst(0), WrkLst(1))
            Else
                Dim OrgExt As Adb.Extents3d = Extents(ChkLst)

                If PntEqual(WrkLst(WrkLst.Count - 1), WrkLst(0), False, 1.0E-08) Then  'polyline closed so OK
                    WrkLst.RemoveAt(WrkLst.Count - 1)
                End If

                Select Case CalMth

                    Case CentroidMethod.Average
                        Dim SumX As Double
                        Dim SumY As Double
                        Dim SumZ As Double
                        Dim AvgX, AvgY, AvgZ As Double

                        For Each WrkPnt As AGp.Point3d In WrkLst
                            SumY += WrkPnt.Y
                            SumX += WrkPnt.X
                            SumZ += WrkPnt.Z
                        Next

                        AvgY = (SumY / WrkLst.Count)
                        AvgX = (SumX / WrkLst.Count)
                        AvgZ = (SumZ / WrkLst.Count)

                        UsePnt = New AGp.Point3d(AvgX, AvgY, AvgZ)

                    Case CentroidMethod.Median

                        Dim TmpYLst As List(Of Double) = New List(Of Double)
                        Dim TmpXLst As List(Of Double) = New List(Of Double)
                        Dim TmpZLst As List(Of Double) = New List(Of Double)

                        For Each WrkPnt As AGp.Point3d In WrkLst
                            TmpYLst.Add(WrkPnt.Y)
                            TmpXLst.Add(WrkPnt.X)
                            TmpZLst.Add(WrkPnt.Z)
                        Next

                        UsePnt = New AGp.Point3d(GenDouble.Median(TmpXLst), GenDouble.Median(TmpYLst), GenDouble.Median(TmpZLst))

                    Case CentroidMethod.Standard

                        Dim TmpLst As New List(Of AGp.Point3d)

                        For Each WrkPnt As AGp.Point3d In WrkLst
                            ' Coordinates are shifted so the extents minimum becomes the origin.
                            ' This keeps the cross products small for large survey coordinates,
                            ' and every shifted value is non-negative.
                            Dim TmpX As Double = WrkPnt.X - OrgExt.MinPoint.X
                            Dim TmpY As Double = WrkPnt.Y - OrgExt.MinPoint.Y
                            Dim TmpZ As Double = WrkPnt.Z - OrgExt.MinPoint.Z
                            TmpLst.Add(New AGp.Point3d(TmpX, TmpY, TmpZ))
                        Next

                        Dim CenX As Double = 0
                        Dim CenY As Double = 0
                        Dim CenZ As Double = 0
                        Dim UsAre As Double = Area(ChkLst)

                        WrkLst = New List(Of AGp.Point3d)(TmpLst.ToArray)

                        For i As Integer = 0 To WrkLst.Count - 1
                            Dim j As UInteger
                            'I cant use .GetBulge(i) as the bulge value refers to the segment AFTER the vertex....Bad for true centeroid calc
                            j = IIf(i < WrkLst.Count - 1, i + 1, 0)
                            Dim TmpSum As Double = WrkLst(i).X * WrkLst(j).Y - WrkLst(j).X * WrkLst(i).Y
                            CenX += (WrkLst(i).X + WrkLst(j).X) * TmpSum
                            CenY += (WrkLst(i).Y + WrkLst(j).Y) * TmpSum
                            CenZ += (WrkLst(i).Z + WrkLst(j).Z) * TmpSum
                        Next

                        ' Polygon centroid: Cx = sum((xi+xj)*cross) / (6A). For a square with
                        ' corners 0..2, this gives (1,1) before the shift back.
                        CenY = (CenY / (6 * UsAre))
                        CenX = (CenX / (6 * UsAre))
                        CenZ = (CenZ / (6 * UsAre))

                        ' Shifted coordinates are all non-negative, so the true centroid is too. A
                        ' negative X means the orientation signs of Area and the cross sum
                        ' disagree, and all three axes are negated together.
                        If CenX < 0 Then
                            CenX = -CenX
                            CenY = -CenY
                            CenZ = -CenZ
                        End If

                        CenY += OrgExt.MinPoint.Y
                        CenX += OrgExt.MinPoint.X
                        CenZ += OrgExt.MinPoint.Z

                        UsePnt = New AGp.Point3d(CenX, CenY, CenZ)

                    Case CentroidMethod.HalfExtents
                        UsePnt = OrgExt.Center

                    Case CentroidMethod.AlwaysInside
                        Dim TmpCen As AGp.Point3d = OrgExt.Center
                        ' If the extents centre falls outside the outline, horizontal rays are
                        ' cast west, then east, from the centre to half a width past the box. The
                        ' first ray that crosses the closed outline at least twice supplies the new
                        ' point, halfway between the two crossings nearest the centre.
                        If Not PntInPoly(TmpCen, OrgExt, ChkLst, True) Then
                            WrkLst = Closed(WrkLst, True)
                            ' The centre's Y, worked in doubles, can miss a Y typed at a vertex on the box's middle line by a
                            ' step of the last digit, so a flat edge there would not be met; the rays run at that typed Y.
                            TmpCen = New AGp.Point3d(TmpCen.X, WrkLst.Select(Function(WrkPnt) WrkPnt.Y).Where(Function(WrkY) Math.Abs(WrkY - TmpCen.Y) < 0.00000001).DefaultIfEmpty(TmpCen.Y).First, TmpCen.Z)
                            '    past xMin             Y           Z
                            Dim TmpBeg As New AGp.Point3d(TmpCen.X - SupExtExtents3d.Width(OrgExt), TmpCen.Y, TmpCen.Z)
                            '      past xMax             Y           Z
                            Dim TmpEnd As New AGp.Point3d(TmpCen.X + SupExtExtents3d.Width(OrgExt), TmpCen.Y, TmpCen.Z)
                            ' WrkLst was closed just above because Intersects walks only
                            ' consecutive pairs; without the closing edge a crossing would be
                            ' missed.
                            Dim UseLst As List(Of AGp.Point3d) = Intersects(WrkLst, TmpCen, TmpBeg)
                            If UseLst.Count < 2 Then
                                UseLst = Intersects(WrkLst, TmpCen, TmpEnd)
                            End If
                            If UseLst.Count >= 2 Then
                                UseLst = UseLst.OrderBy(Function(UsePt) UsePt.DistanceTo(TmpCen)).ToList
                                TmpCen = HalfWayTo(UseLst(0), UseLst(1))
                            End If
                        End If
                        ' This method always returns elevation 0.
                        UsePnt = New AGp.Point3d(TmpCen.X, TmpCen.Y, 0)

                End Select

            End If

        End If

        Return UsePnt

    End Function

    ''' <summary>
    ''' SetCls True appends the first point unless the list already ends on it. False removes that
    ''' trailing copy. Closure is compared in plan within ErrDis, and an empty list throws.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Closed(ByVal ChkLst As List(Of AGp.Point3d), ByVal SetCls As Boolean, Optional ByVal ErrDis As Double = 1.0E-08) As List(Of AGp.Point3d)

        '###  Closed
        '  Purpose:  Add/Remove End Point due to closure status and distance precision (Default = 1.0E^-8).

        Dim ReqLst As New List(Of AGp.Point3d)(ChkLst.ToArray)

        If SetCls Then
            If Not PntEqual(Last(ReqLst), First(ReqLst), False, ErrDis) Then
                ReqLst.Add(ReqLst(0))
            End If
        ElseIf Not SetCls Then
            If PntEqual(Last(ReqLst), First(ReqLst), False, ErrDis) Then
                ReqLst.RemoveAt(ReqLst.Count - 1)
            End If
        End If

        Return ReqLst

    End Function

    ''' <summary>
    ''' Per-axis box test, not a true distance, with strict "&lt;". With FuzVal 0.01, a point 0.005
    ''' off on every axis matches.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Contains(ByVal PntLst As List(Of AGp.Point3d), ByVal ChkPnt As AGp.Point3d, ByVal FuzVal As Double) As Boolean

        '###  Contains
        '  Purpose:  Checks to see if Point is contained in the main Point List

        Dim ReqBol As Boolean = False

        For Each WrkPnt As AGp.Point3d In PntLst
            If Math.Abs(WrkPnt.X - ChkPnt.X) < FuzVal Then
                If Math.Abs(WrkPnt.Y - ChkPnt.Y) < FuzVal Then
                    If Math.Abs(WrkPnt.Z - ChkPnt.Z) < FuzVal Then
                        ReqBol = True
                        Exit For
                    End If
                End If
            End If
        Next

        Return ReqBol

    End Function

    ''' <summary>
    ''' Returns the PriLst points that also appear in SecLst within 1e-8, keeping PriLst order and
    ''' duplicates.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Contains(ByVal PriLst As List(Of AGp.Point3d), ByVal SecLst As List(Of AGp.Point3d)) As List(Of AGp.Point3d)

        '###  Contains
        '  Purpose:  Check to see if Point is included in the Point List (Polyline or Closed List) - Extension

        Dim ReqLst As New List(Of AGp.Point3d)

        For Each WrkPnt As AGp.Point3d In PriLst
            If Contains(SecLst, WrkPnt, 1.0E-08) Then ReqLst.Add(WrkPnt)
        Next

        Return ReqLst

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub CheckAdd(ByRef WrkLst As List(Of AGp.Point3d), ByVal ChkPnt As AGp.Point3d)

        '###   CheckAdd
        '  PURPOSE:  Checks to see if SUPLST contains INSPNT and Adds supplied PNT to the LIST if needed.

        If WrkLst.IndexOf(ChkPnt) = -1 Then WrkLst.Add(ChkPnt)

    End Sub

    ''' <summary>
    ''' Same trapezoid sum as Area, so True here matches a positive Area. Fewer than three points
    ''' returns False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Clockwise(ByVal PntLst As List(Of AGp.Point3d)) As Boolean

        Dim Sum As Double = 0.0

        If PntLst.Count > 2 Then
            Dim Pnts() As AGp.Point3d = PntLst.ToArray
            ' The first point is appended to close the ring. An already-closed list only adds a
            ' zero-length edge, which contributes nothing.
            ReDim Preserve Pnts(UBound(Pnts) + 1)
            Pnts(UBound(Pnts)) = Pnts(0)
            For i As UInteger = 0 To UBound(Pnts) - 1
                Sum += (Pnts(i + 1).X - Pnts(i).X) * (Pnts(i + 1).Y + Pnts(i).Y) / 2
            Next
        End If

        Return Sum > 0

    End Function

    ''' <summary>
    ''' An empty list returns the origin. A single point is returned without any MinDis check. With
    ''' MinDis &gt; 0, only points within MinDis qualify, and the origin comes back if none does.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ClosestTo(ByVal ChkLst As List(Of AGp.Point3d), ByVal RefPnt As AGp.Point3d, Optional ByVal MinDis As Double = 0) As AGp.Point3d

        '###  ClosestTo
        '  Purpose:  Returns the closest Point3d in the List to the Reference Point.

        Dim UsePnt As New AGp.Point3d

        If ChkLst.Count = 1 Then
            UsePnt = ChkLst(0)
        ElseIf ChkLst.Count > 0 Then
            Dim KeyVal As Double = Double.MaxValue
            For Each WrkPnt As AGp.Point3d In ChkLst
                Dim UseDis As Double = DistanceTo(RefPnt, WrkPnt, False)
                If MinDis > 0 Then
                    If UseDis <= MinDis Then
                        If UseDis < KeyVal Then
                            KeyVal = UseDis
                            UsePnt = WrkPnt
                        End If
                    End If
                Else
                    If UseDis < KeyVal Then
                        KeyVal = UseDis
                        UsePnt = WrkPnt
                    End If
                End If
            Next
        End If

        Return UsePnt

    End Function

    ''' <summary>
    ''' Only flat lists are densified; any other list returns empty. Vertices and division points
    ''' are keyed by distance along the polyline, so they merge in order. When two land at the same
    ''' distance, the earlier-added one stays.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Densified(ByVal ChkLst As List(Of AGp.Point3d), ByVal TarDis As Double) As List(Of AGp.Point3d)

        '### Densified
        '   Purpose: Densifies a list by adding more vertexes according to an arc length defined by TarDis

        Dim UseLst As New List(Of AGp.Point3d)

        If IsFlat(ChkLst) Then

            Dim TmpLst As New SortedDictionary(Of Double, AGp.Point3d)
            Using UsePly As Adb.Polyline = DirectCast(ToPolyline(ChkLst), Adb.Polyline)
                For Each WrkPnt As AGp.Point3d In SupExtTransform.GetPoints(UsePly.ObjectId)
                    Dim UsePar As Double = UsePly.GetDistAtPoint(WrkPnt)
                    If Not TmpLst.ContainsKey(UsePar) Then TmpLst.Add(UsePar, WrkPnt)
                Next
                Dim TmpPnts As List(Of AGp.Point3d) = SupExtEntity.Points(UsePly, TarDis)
                For Each WrkPnt As AGp.Point3d In TmpPnts
                    Dim UsePar As Double = UsePly.GetDistAtPoint(WrkPnt)
                    If Not TmpLst.ContainsKey(UsePar) Then TmpLst.Add(UsePar, WrkPnt)
                Next
            End Using

            For Each WrkPnt As KeyValuePair(Of Double, AGp.Point3d) In TmpLst
                UseLst.Add(WrkPnt.Value)
            Next

        End If

        Return UseLst

    End Function

    ''' <summary>
    ''' The first entry is always 0 because the walk starts at the first point. Each later entry is
    ''' the plan length of the leg ending at that point. An empty list throws.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Distances(ByRef PntLst As List(Of AGp.Point3d)) As List(Of Double)

        '###  Distances
        '   Purpose:  Create an array of distances between each successive point in Point Array.

        Dim UseDis As Double = 0.0
        Dim BegPnt As AGp.Point3d = PntLst(0)
        Dim ReqLst As New List(Of Double)

        For Each EndPnt As AGp.Point3d In PntLst
            UseDis = Distance(BegPnt, EndPnt, False)
            ReqLst.Add(UseDis)
            BegPnt = EndPnt
        Next

        Return ReqLst

    End Function

    ''' <summary>
    ''' Must run inside a transaction already started on the active database. The points are
    ''' committed only when that transaction commits.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Draw(ByRef PntLst As List(Of AGp.Point3d))

        '###  Draw
        '  Purpose:  Draw Point list as Point Objects

        Dim TmeNow As DateTime = DateTime.Now
        Call EchoString(ActEdt(), "DS> Creating Point Objects ... ", False)
        DoEvents()

        Dim ATrs As Adb.Transaction = ActDbs.TransactionManager.TopTransaction
        Dim MspBtr As Adb.BlockTableRecord = ModelSpace(ActDbs, Adb.OpenMode.ForWrite)

        For Each DrwPnt As AGp.Point3d In PntLst
            ' Disposing the wrapper after AddNewlyCreatedDBObject leaves the point owned by the
            ' transaction.
            Using DrwObj As New Adb.DBPoint(DrwPnt)
                DrwObj.SetDatabaseDefaults()
                MspBtr.AppendEntity(DrwObj)
                ATrs.AddNewlyCreatedDBObject(DrwObj, True)
            End Using
        Next

        Call EchoString(ActEdt(), "DS> Creating Point Objects ... " & DateTime.Now.Subtract(TmeNow).TotalSeconds.ToString("0.000 Seconds"), True)
        DoEvents()

    End Sub

    ''' <summary>
    ''' Even-odd ray cast in plan. Any point within 0.0001 of a vertex is reported as not enclosed.
    ''' The list does not need to be closed.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Encloses(ByVal BndPts As List(Of AGp.Point3d), ByVal ChkPnt As AGp.Point3d) As Boolean

        '###  Encloses
        '  Purpose:  Check to see if boundary points completely encloses the Check Point.

        Dim RtnBol As Boolean = False

        If Not BndPts.Contains(ChkPnt, 0.0001) Then
            ' j trails i and starts at the last vertex, so the edge from the last point back to
            ' the first is always tested.
            Dim j As Integer = BndPts.Count - 1
            For i As Integer = 0 To BndPts.Count - 1
                If ((BndPts(i).Y < ChkPnt.Y) AndAlso (BndPts(j).Y >= ChkPnt.Y)) OrElse (BndPts(j).Y < ChkPnt.Y AndAlso BndPts(i).Y >= ChkPnt.Y) Then
                    ' The Y test above guarantees that the two Y values differ here, so this
                    ' division never divides by zero.
                    If (BndPts(i).X + (ChkPnt.Y - BndPts(i).Y) / (BndPts(j).Y - BndPts(i).Y) * (BndPts(j).X - BndPts(i).X) < ChkPnt.X) Then
                        RtnBol = Not RtnBol
                    End If
                End If
                j = i
            Next
        End If

        Return RtnBol

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Encloses(ByVal OutLst As List(Of AGp.Point3d), ByVal ChkLst As List(Of AGp.Point3d)) As Boolean

        Dim ReqBol As Boolean = True

        For Each ChkPnt As AGp.Point3d In ChkLst
            If Not Encloses(OutLst, ChkPnt, False) Then
                ReqBol = False
                Exit For
            End If
        Next

        Return ReqBol

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Encloses(ByVal ChkLst As List(Of AGp.Point3d), ByVal ChkPnt As AGp.Point3d, ByVal CntEdg As Boolean) As Boolean

        Dim UseExt As Adb.Extents3d = Extents(ChkLst)

        Return PntInPoly(ChkPnt, UseExt, ChkLst, CntEdg)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Elevations(ByVal ChkLst As List(Of AGp.Point3d)) As List(Of Double)

        Dim ElvLst As New List(Of Double)(ChkLst.Count)

        For Each WrkPnt As AGp.Point3d In ChkLst

            ElvLst.Add(WrkPnt.Z)

        Next

        Return ElvLst

    End Function

    ''' <summary>
    ''' Exactly two points returns the same list object, not a copy. Zero or one point gives an
    ''' empty list.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function EndsStriped(ByVal PrcPts As List(Of AGp.Point3d)) As List(Of AGp.Point3d)

        Dim UseLst As New List(Of AGp.Point3d)

        If PrcPts.Count = 2 Then
            UseLst = PrcPts
        ElseIf PrcPts.Count > 2 Then
            For i As Integer = 1 To PrcPts.Count - 2
                UseLst.Add(PrcPts(i))
            Next
        End If

        Return UseLst

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function EndsWith(ByVal PntLst As List(Of AGp.Point3d), ByVal ChkPnt As AGp.Point3d) As Boolean

        If PntLst.Count > 0 Then

            Return PntLst(PntLst.Count - 1).Equals(ChkPnt)

        Else

            Return False

        End If

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Extents(ByVal ChkLst As List(Of AGp.Point3d)) As Adb.Extents3d

        Dim Ext As New Adb.Extents3d

        For Each WrkPnt As AGp.Point3d In ChkLst

            Ext.AddPoint(WrkPnt)

        Next

        Return Ext

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function First(ByVal ChkLst As List(Of AGp.Point3d)) As AGp.Point3d

        Return ChkLst(0)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Flattened(ByVal PrcPts As List(Of AGp.Point3d), Optional NewElv As Double = 0.0) As List(Of AGp.Point3d)

        '###  Flattened
        '  Purpose: Returns a List of flat Points from the originating Points.  New Elevation can be supplied or 0.0 (default)

        Dim ReqLst As New List(Of AGp.Point3d)

        For Each OrgPnt As AGp.Point3d In PrcPts
            ReqLst.Add(New AGp.Point3d(OrgPnt.X, OrgPnt.Y, NewElv))
        Next

        Return ReqLst

    End Function

    ''' <summary>
    ''' Every point from BegIdx to EndIdx-1 gets an elevation proportional to the cumulative plan
    ''' length between the end elevations. For example, legs of 30 and 70 between 100 and 110 put
    ''' the middle point at 103. The point at EndIdx is not rewritten, and zero total length gives
    ''' NaN.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GradeAll(ByRef PrcLst As List(Of AGp.Point3d), Optional BegIdx As Integer = 0, Optional EndIdx As Integer = -1) As Boolean

        '###  GradeAll
        '  Purpose:  Grade the elevation of the list using a percentage based on the distance between Points.

        EndIdx = IIf(EndIdx = -1, PrcLst.Count - 1, EndIdx)

        Dim PriElv As Double = PrcLst(BegIdx).Z
        Dim SecElv As Double = PrcLst(EndIdx).Z
        Dim DifElv As Double = SecElv - PriElv
        Dim TotLen, CumLen As Double

        TotLen = 0.0

        For i As Integer = BegIdx To EndIdx - 1
            TotLen += Distance(PrcLst(i), PrcLst(i + 1), False)
        Next

        CumLen = 0.0

        For i As Integer = BegIdx To EndIdx - 1
            Dim PerLen As Double = (CumLen / TotLen)
            Dim PerDif As Double = (DifElv * PerLen)
            Dim PerElv As Double = PriElv + PerDif
            PrcLst(i) = New AGp.Point3d(PrcLst(i).X, PrcLst(i).Y, PerElv)
            CumLen += Distance(PrcLst(i), PrcLst(i + 1), False)
        Next

        Return True

    End Function

    ''' <summary>
    ''' Returns {lowest, highest} by Z, with ties keeping the first. An empty list returns two
    ''' origin points with Z Double.MaxValue and Double.MinValue.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function HighLow(ByVal WrkLst As List(Of AGp.Point3d)) As List(Of AGp.Point3d)

        '###  HighLow
        '   Purpose:  Finds and returns the Max and Min elevations in a Point3D List.

        Dim TmpNod As AGp.Point3d = New AGp.Point3d(0, 0, Double.MaxValue)
        Dim TmpTop As AGp.Point3d = New AGp.Point3d(0, 0, Double.MinValue)

        For Each WrkPnt As AGp.Point3d In WrkLst
            If WrkPnt.Z < TmpNod.Z Then TmpNod = WrkPnt
            If WrkPnt.Z > TmpTop.Z Then TmpTop = WrkPnt
        Next

        Dim ReqLst As New List(Of AGp.Point3d)
        ReqLst.Add(TmpNod)
        ReqLst.Add(TmpTop)

        Return ReqLst

    End Function

    ''' <summary>
    ''' Gift-wrap by pseudo-angle. Coordinates are passed through CInt to HullAngle, so directions
    ''' are measured between whole-unit positions. At least two points must survive the interior
    ''' filter, or TmpLst(0) fails.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function HullGraham(PntLst As List(Of AGp.Point3d)) As List(Of AGp.Point3d)

        ''' <summary>Get the convex hull around this list of Points.</summary>
        ''' <param name="PntLst">List of Points to construct a convex hull around.</param>
        ''' <returns>A List of Points forming a convex hull around the set of given points.</returns>

        Dim InlLst As List(Of AGp.Point3d) = Closed(PntLst.InteriorPts, True)
        ' Points strictly inside the quadrilateral of the four diagonal extremes cannot be hull
        ' vertices. Dropping them first shortens every later scan.
        Dim TmpLst As List(Of AGp.Point3d) = PntLst.RemoveInside(InlLst)

        ' Select a point being the smallest y (bottommost point)
        Dim StrPnt As AGp.Point3d = TmpLst(0)
        ' The start is the lowest Y, with the lowest X breaking ties. That point is certainly on
        ' the hull, and the angles from it start at 0.
        For Each WrkPnt As AGp.Point3d In TmpLst
            If WrkPnt.Y < StrPnt.Y Then StrPnt = WrkPnt
            If WrkPnt.Y = StrPnt.Y AndAlso WrkPnt.X < StrPnt.X Then StrPnt = WrkPnt
        Next

        Dim Angle As Double = 0
        Dim HulLst As New List(Of AGp.Point3d)
        Dim MinPnt As AGp.Point3d
        Dim MinAng As Double

        HulLst.Add(StrPnt)
        TmpLst.Remove(StrPnt)

        'Scan through the Point values with the least angle
        Do While True

            ' Get the Points in the general sequence that has the least angle
            StrPnt = TmpLst(0)
            MinAng = 3600
            MinPnt = HulLst(HulLst.Count - 1)
            For Each EndPnt As AGp.Point3d In TmpLst
                Dim TmpAng As Double = HullAngle(CInt(MinPnt.X), CInt(MinPnt.Y), CInt(EndPnt.X), CInt(EndPnt.Y))
                ' A candidate must not turn back below the previous edge's angle. Among the rest,
                ' the smallest angle wins, so the walk goes counter-clockwise.
                If TmpAng >= Angle AndAlso MinAng > TmpAng Then
                    MinAng = TmpAng
                    StrPnt = EndPnt
                End If
            Next

            ' The walk stops once heading back to the start is no later in angle than the best
            ' remaining candidate. At that point the hull has closed.
            Dim closeAngle As Double = HullAngle(CInt(MinPnt.X), CInt(MinPnt.Y), CInt(HulLst(0).X), CInt(HulLst(0).Y))
            If closeAngle >= Angle Then
                If MinAng >= closeAngle Then
                    Exit Do
                End If
            End If

            HulLst.Add(StrPnt)
            TmpLst.Remove(StrPnt)
            Angle = MinAng
            If TmpLst.Count = 0 Then Exit Do

        Loop

        Return HulLst

    End Function

    ''' <summary>
    ''' Jarvis march. The start is the point with the smallest X. Each step takes the candidate with
    ''' the least Angle3P measured against the previous hull point, and the walk ends when that
    ''' candidate is the start again or nothing qualifies.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function HullJarvis(PntLst As List(Of AGp.Point3d)) As List(Of AGp.Point3d)

        ''' <summary>Calculates the convex hull of this set of Points.</summary>
        ''' <param name="PntLst">List of Points to construct a convex hull around.</param>
        ''' <returns>A List of Points forming a convex hull around the set of given points.</returns>
        ''' <remarks>This method is based on the 'Gift Wrapping' (or Jarvis March) method. O(nh), n = number of points, h number of points on hull.</remarks>

        Dim InlLst As List(Of AGp.Point3d) = Closed(PntLst.InteriorPts, True)
        Dim TmpLst As List(Of AGp.Point3d) = PntLst.RemoveInside(InlLst)
        Dim HulLst As New List(Of AGp.Point3d)
        Dim FrsPnt As AGp.Point3d = Nothing
        Dim LwsXVl As Double = Double.MaxValue
        Dim IsDon As Boolean = False
        Dim MinIdx As Integer
        Dim NxtPnt As AGp.Point3d

        For Each WrkPnt As AGp.Point3d In TmpLst
            If WrkPnt.X < LwsXVl Then
                LwsXVl = WrkPnt.X
                FrsPnt = WrkPnt
            End If
        Next

        HulLst.Add(FrsPnt)
        MinIdx = 0
        ' Before the first step there is no previous hull point. A point 1 unit due north of the
        ' start stands in as the reference direction.
        NxtPnt = PntPolar(HulLst(HulLst.Count - 1), 0, 1, Double.MinValue)

        Do

            MinIdx = -1
            Dim CurAng As Double = 0.0
            Dim DifAng As Double = 360

            For i As Integer = 0 To TmpLst.Count - 1
                If Not PntEqual(TmpLst(i), HulLst(HulLst.Count - 1), False, 1.0E-08) Then
                    If Not PntEqual(TmpLst(i), NxtPnt, False, 1.0E-08) Then
                        CurAng = Angle3P(HulLst(HulLst.Count - 1), NxtPnt, TmpLst(i), True)
                        If CurAng < DifAng Then DifAng = CurAng : MinIdx = i
                    End If
                End If
            Next

            If MinIdx > -1 Then
                ' Closure is tested with elevation included (ConElv True). Candidate screening
                ' above ignores elevation.
                If Not PntEqual(TmpLst(MinIdx), HulLst(0), True, 1.0E-08) Then
                    NxtPnt = HulLst(HulLst.Count - 1)
                    HulLst.Add(TmpLst(MinIdx))
                Else
                    IsDon = True
                End If
            Else
                IsDon = True
            End If

        Loop Until IsDon

        Return HulLst

    End Function

    ''' <summary>
    ''' X and Y are compared after RoundTo(4); Z is ignored. The first match wins, and no match
    ''' gives -1.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IndexOf(ByVal ChkLst As List(Of AGp.Point3d), ByVal FndPnt As AGp.Point2d) As Integer

        Dim FndIdx As Long = -1

        For i As Integer = 0 To ChkLst.Count - 1
            If ChkLst(i).X.RoundTo(4).Equals(FndPnt.X.RoundTo(4)) Then
                If ChkLst(i).Y.RoundTo(4).Equals(FndPnt.Y.RoundTo(4)) Then
                    FndIdx = i
                    Exit For
                End If
            End If
        Next

        Return FndIdx

    End Function

    ''' <summary>
    ''' Inserts after the first leg whose azimuth from its start matches within 1e-4 and whose
    ''' length is greater than the distance to InsPnt, both measured in plan.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function InsertOnline(ByRef ChkPts As List(Of AGp.Point3d), InsPnt As AGp.Point3d) As Boolean

        '### InsertOnline(Extension)
        '  Purpose: Checks to see if the insertion point lies on the line and inserts the pt between is so

        Dim RtnBol As Boolean = False

        For i As Integer = 0 To ChkPts.Count - 2
            Dim AziBeg As Double = Azimuth(ChkPts(i + 0), ChkPts(i + 1))
            Dim DisBeg As Double = Distance(ChkPts(i + 0), ChkPts(i + 1), False)
            Dim AziChk As Double = Azimuth(ChkPts(i + 0), InsPnt)
            Dim DisChk As Double = Distance(ChkPts(i + 0), InsPnt, False)
            If AziBeg.FuzzEqual(AziChk, 1.0E-04) And DisChk < DisBeg Then
                ChkPts.Insert(i + 1, InsPnt)
                RtnBol = True
                Exit For
            End If
        Next

        Return RtnBol

    End Function

    ''' <summary>
    ''' Four diagonal extremes. RgtPnt has the least X+Y, LftPnt the greatest X-Y, TopPnt the
    ''' greatest Y-X and BotPnt the greatest X+Y. Each is a convex hull vertex. Ties keep the
    ''' earliest point, and an empty list fails on PntLst(0).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function InteriorPts(ByVal PntLst As List(Of AGp.Point3d)) As List(Of AGp.Point3d)

        ''' <summary>Get the interior extreme points in the direction of the four axis (up/right/left/bottom).</summary>
        ''' <param name="PntLst">This list of points to find the interior extreme points of.</param>
        ''' <returns>The interior extreme points of a set of points in the direction of the four axis.</returns>

        Dim RgtPnt As AGp.Point3d = PntLst(0)
        Dim LftPnt As AGp.Point3d = PntLst(0)
        Dim TopPnt As AGp.Point3d = PntLst(0)
        Dim BotPnt As AGp.Point3d = PntLst(0)

        For Each WrkPnt As AGp.Point3d In PntLst
            If -WrkPnt.X - WrkPnt.Y > -RgtPnt.X - RgtPnt.Y Then RgtPnt = WrkPnt
            If WrkPnt.X - WrkPnt.Y > LftPnt.X - LftPnt.Y Then LftPnt = WrkPnt
            If -WrkPnt.X + WrkPnt.Y > -TopPnt.X + TopPnt.Y Then TopPnt = WrkPnt
            If WrkPnt.X + WrkPnt.Y > BotPnt.X + BotPnt.Y Then BotPnt = WrkPnt
        Next

        ' The returned order, Top, Rgt, Lft, Bot, visits the corners counter-clockwise, so the
        ' list forms a simple quadrilateral.
        Return New List(Of AGp.Point3d)({TopPnt, RgtPnt, LftPnt, BotPnt})

    End Function

    ''' <summary>
    ''' Inner axis-aligned box of the diagonal-extreme quadrilateral. MaxY ends as the higher of the
    ''' two lower corners and MinY as the lower of the two upper corners. So (MinX, MaxY) is the
    ''' lower-left corner and (MaxX, MinY) the upper-right.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function InteriorExt(ByVal PntLst As List(Of AGp.Point3d)) As Adb.Extents3d

        ''' <summary>Get the interior extents of the Points..</summary>
        ''' <param name="PntLst">This list of points to find the interior extents of.</param>
        ''' <returns>The interior extents formuated fromt the interior Points.</returns>

        Dim TmpLst As List(Of AGp.Point3d) = PntLst.InteriorPts
        Dim MinX As Double = TmpLst(1).X
        Dim MaxY As Double = TmpLst(1).Y
        Dim MaxX As Double = TmpLst(2).X
        If MaxY < TmpLst(2).Y Then MaxY = TmpLst(2).Y
        If MaxX > TmpLst(3).X Then MaxX = TmpLst(3).X
        Dim MinY As Double = TmpLst(3).Y
        If MinX < TmpLst(0).X Then MinX = TmpLst(0).X
        If MinY > TmpLst(0).Y Then MinY = TmpLst(0).Y

        Return New Adb.Extents3d(New AGp.Point3d(MinX, MaxY, 0), New AGp.Point3d(MaxX, MinY, 0))

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function InteriorPts(ByVal PntLst As List(Of AGp.Point3d), ByVal BoxExt As Adb.Extents3d) As List(Of AGp.Point3d)

        ''' <summary>Get interior points as filtered from a set of Points and a bounding extent3d</summary>
        ''' <param name="PntLst">List of Points to get all interior points from.</param>
        ''' <param name="BoxExt">Extents to filter points by.</param>
        ''' <returns>Interior points from a set of Points filtered by the extent provided</returns>

        Dim ReqLst As New List(Of AGp.Point3d)

        For Each ChkPnt As AGp.Point3d In PntLst
            If SupExtExtents3d.Encloses(BoxExt, ChkPnt, True) Then
                ReqLst.Add(ChkPnt)
            End If
        Next

        Return ReqLst

    End Function

    ''' <summary>
    ''' Walks consecutive pairs only, so a closing edge counts only if the list is closed. A vertex
    ''' on a horizontal line counts for an edge only when the edge's other end is above it, and an
    ''' intersection met again (within PntEqual's tolerance) is dropped, so a vertex the outline crosses at is kept
    ''' once and one it only touches is not kept.
    ''' At an end of a flat edge along the line with the outline's inside above it, the edge met
    ''' there counts when its other end is below instead, so a flat run counts at both ends where
    ''' the inside lies on both sides of it, at neither where on neither, and once at a step, and
    ''' no halfway point between two kept crossings falls on it.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Intersects(ByVal ChkLst As List(Of AGp.Point3d), ByVal PriPnt As AGp.Point3d, ByVal SecPnt As AGp.Point3d) As List(Of AGp.Point3d)

        '###  Intersects
        '   Purpose:  Intersect the Points within the List of Element and return the Point3dCollection

        Dim UsePnt As New AGp.Point3d
        Dim ReqLst As New List(Of AGp.Point3d)
        Dim RtnVal As New List(Of Integer)({1, 3, 4, 5})
        Dim ClkWis As Boolean = Clockwise(ChkLst)
        ' A vertex typed twice (within PntEqual's tolerance) is kept once, so the flat edge met at a
        ' vertex is never the zero-length one between its copies.
        ChkLst = ChkLst.Where(Function(ChkPnt, j) j = 0 OrElse Not PntEqual(ChkPnt, ChkLst(j - 1), False)).ToList

        For i As Integer = 0 To ChkLst.Count - 2

            Dim RtnInt As Integer = PntIntDirDir(PriPnt, SecPnt, ChkLst(i), ChkLst(i + 1), UsePnt)
            ' The edge before a start met (3) or after an end met (4). Flat, it lies along the line, with the
            ' inside above it where it runs east on a counter-clockwise outline or west on a clockwise one.
            Dim FlaBeg As AGp.Point3d = If(RtnInt = 3, ChkLst(If(i = 0, ChkLst.Count - 2, i - 1)), ChkLst(i + 1))
            Dim FlaEnd As AGp.Point3d = If(RtnInt = 3, ChkLst(i), ChkLst(If(i = ChkLst.Count - 2, 1, i + 2)))
            Dim InsAbv As Boolean = FlaBeg.Y = FlaEnd.Y AndAlso (FlaEnd.X > FlaBeg.X) <> ClkWis

            If RtnVal.Contains(RtnInt) AndAlso Not (RtnInt = 3 AndAlso (ChkLst(i + 1).Y <= ChkLst(i).Y) <> InsAbv) AndAlso Not (RtnInt = 4 AndAlso (ChkLst(i).Y <= ChkLst(i + 1).Y) <> InsAbv) Then
                If ReqLst.RemoveAll(Function(ReqPnt) PntEqual(ReqPnt, UsePnt, False)) = 0 Then ReqLst.Add(UsePnt)
            End If

        Next

        Return ReqLst

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IsClosed(ByVal ChkLst As List(Of AGp.Point3d)) As Boolean

        '###  ISCLOSED
        '  PURPOSE:  Checks to see if the supplied Point list forms a closed geometry.

        Return PntEqual(ChkLst(ChkLst.Count - 1), ChkLst(0), False, 1.0E-08)

    End Function

    ''' <summary>
    ''' RndDec -1 compares Z exactly; otherwise Z is compared after RoundTo(RndDec). Empty and
    ''' single-point lists count as flat.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsFlat(ByVal ChkLst As List(Of AGp.Point3d), Optional RndDec As Integer = -1) As Boolean

        '###  IsFlat
        '   Purpose:  Checks to see if supplied List is flat/unchanged and returns true if same.

        Dim RtnBol As Boolean = True

        If ChkLst.Count > 1 Then
            If RndDec = -1 Then
                Dim OrgZ As Double = ChkLst(0).Z
                For Each WrkPnt As AGp.Point3d In ChkLst
                    If Math.Abs(WrkPnt.Z - OrgZ) > 0.0 Then
                        RtnBol = False
                        Exit For
                    End If
                Next
            Else
                Dim OrgZ As Double = ChkLst(0).Z.RoundTo(RndDec)
                For Each WrkPnt As AGp.Point3d In ChkLst
                    If Math.Abs(WrkPnt.Z.RoundTo(RndDec) - OrgZ) > 0.0 Then
                        RtnBol = False
                        Exit For
                    End If
                Next
            End If
        End If

        Return RtnBol

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IsOnLine(ByVal ChkPts As List(Of AGp.Point3d), ByVal ChkPnt As AGp.Point3d) As Boolean

        '### ISONLINE
        '   Purpose:  See if the Point lies on the Polyline and return value if True or False

        Dim RtnBol As Boolean = False

        For i As Integer = 0 To ChkPts.Count - 2
            Dim AziBeg As Double = Azimuth(ChkPts(i + 0), ChkPts(i + 1))
            Dim DisBeg As Double = Distance(ChkPts(i + 0), ChkPts(i + 1), False)
            Dim AziChk As Double = Azimuth(ChkPts(i + 0), ChkPnt)
            Dim DisChk As Double = Distance(ChkPts(i + 0), ChkPnt, False)
            If AziBeg.FuzzEqual(AziChk, 1.0E-04) And DisChk < DisBeg Then
                RtnBol = True
                Exit For
            End If
        Next

        Return RtnBol

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Last(ByVal ChkLst As List(Of AGp.Point3d)) As AGp.Point3d

        Return ChkLst(ChkLst.Count - 1)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Length(ByVal ChkLst As List(Of AGp.Point3d), Optional SlpDis As Boolean = False) As Double

        '###  Length (Extension)
        '   Purpose:  Calculate the overall length of the drawing line - Default SlpDis = False to return ground distance.

        Dim UseLen As Double = 0.0

        If ChkLst.Count > 1 Then
            For i As Integer = 0 To ChkLst.Count - 2
                UseLen += DistanceTo(ChkLst(i), ChkLst(i + 1), SlpDis)
            Next
        End If

        Return UseLen

    End Function

    ''' <summary>
    ''' CInt rounds halves to even. Five points give index 2 (2.5 goes to 2), seven give 4 (3.5 goes
    ''' to 4), and four give 2. An empty list throws.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Middle(ByVal ChkLst As List(Of AGp.Point3d)) As AGp.Point3d

        Return ChkLst(CInt(ChkLst.Count / 2))

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Moved(ByVal PrcPts As List(Of AGp.Point3d), ByVal OfsVec As AGp.Vector3d) As List(Of AGp.Point3d)

        Dim ReqLst As New List(Of AGp.Point3d)

        For Each OrgPnt As AGp.Point3d In PrcPts
            ReqLst.Add(OrgPnt.Add(OfsVec))
        Next

        Return ReqLst

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Opened(ByVal ChkLst As List(Of AGp.Point3d)) As List(Of AGp.Point3d)

        '###  Opened
        '  Purpose:  Add/Remove End Point due to closure status.

        Dim OpnLst As List(Of AGp.Point3d) = New List(Of AGp.Point3d)(ChkLst.ToArray)

        If PntEqual(OpnLst(OpnLst.Count - 1), OpnLst(0), False, 1.0E-08) Then OpnLst.RemoveAt(OpnLst.Count - 1)

        Return OpnLst

    End Function

    ''' <summary>
    ''' Each matched corner adds its own weight, 1 to 4, so a full set of four corners sums to 10.
    ''' Only a four-point list can score.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function OrthoBox(ByRef PntLst As List(Of AGp.Point3d)) As Boolean

        '###  OrthoBox
        '   Purpose:  Checks to see if this Point List has ortho the four corners of the Extents3D

        Dim FndFlg As Integer = 0

        If PntLst.Count = 4 Then
            Dim BldExt As Adb.Extents3d = Extents(PntLst)
            For Each WrkPnt As AGp.Point3d In PntLst
                If FuzzEquals(WrkPnt, LowerLeft(BldExt), False) Then
                    FndFlg += 1
                ElseIf FuzzEquals(WrkPnt, UpperLeft(BldExt), False) Then
                    FndFlg += 2
                ElseIf FuzzEquals(WrkPnt, UpperRight(BldExt), False) Then
                    FndFlg += 3
                ElseIf FuzzEquals(WrkPnt, LowerRight(BldExt), False) Then
                    FndFlg += 4
                End If
            Next
        End If

        Return FndFlg = 10

    End Function

    ''' <summary>
    ''' With KepOrd True, this keeps the first of each exactly equal point in the original order.
    ''' Otherwise, the result is sorted by X then Y, and points whose X,Y agree after rounding to 5
    ''' decimals collapse to one regardless of Z.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub PurgeDups(ByRef ChkPts As List(Of AGp.Point3d), Optional KepOrd As Boolean = False)

        '###  PurgeDups (Extension)
        '   Purpose:  Purge the Points listed of any coincident Points in either sequential order or global search.

        If ChkPts.Count > 1 Then

            Dim UsePts As New List(Of AGp.Point3d)

            If KepOrd Then
                For Each WrkPnt As AGp.Point3d In ChkPts
                    If Not UsePts.Contains(WrkPnt) Then
                        UsePts.Add(WrkPnt)
                    End If
                Next
            Else
                Dim SrtPts As New List(Of AGp.Point3d)(ChkPts)
                SrtPts.Sort(AddressOf Point3dByXY)
                UsePts.Add(SrtPts(0))
                Dim BegPnt As New AGp.Point2d
                Dim EndPnt As AGp.Point2d = SupExtPoint2d.Rounded(To2D(UsePts(0)), 5)
                ' The sorted walk restarts at the point already added, and that point matches
                ' EndPnt, so it is not added twice.
                For Each WrkPnt As AGp.Point3d In SrtPts
                    BegPnt = SupExtPoint2d.Rounded(To2D(WrkPnt), 5)
                    If Not BegPnt.Equals(EndPnt) Then
                        UsePts.Add(WrkPnt)
                        EndPnt = BegPnt
                    End If
                Next
            End If

            ChkPts = UsePts

        End If

    End Sub

    ''' <summary>
    ''' Only neighbours collapse: A,A,B,A becomes A,B,A.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub PurgeSequential(ByRef ChkPts As List(Of AGp.Point3d))

        '###  PurgeSequential (Extension)
        '   Purpose:  Remove any likes Points next the each other (Duplicates).

        Dim UsePts As New List(Of AGp.Point3d)

        If ChkPts.Count > 1 Then
            UsePts.Add(ChkPts(0))
            ' The loop starts again at the first point, which equals the seed and is skipped.
            For Each WrkPnt As AGp.Point3d In ChkPts
                If Not WrkPnt.Equals(UsePts(UsePts.Count - 1)) Then
                    UsePts.Add(WrkPnt)
                End If
            Next
            ChkPts = UsePts
        End If

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub PurgeZero(ByRef ChkPts As List(Of AGp.Point3d))

        '###  PurgeZero
        '  Purpose:  Remove any Points with zero elevation.

        If ChkPts.Count > 0 Then
            Dim UsePts As New List(Of AGp.Point3d)
            For Each WrkPnt As AGp.Point3d In ChkPts
                If Not WrkPnt.Z.Equals(0.0) Then
                    UsePts.Add(WrkPnt)
                End If
            Next
            ChkPts = UsePts
        End If

    End Sub

    ''' <summary>
    ''' The end points and any point in SavLst are always kept. An interior point is dropped only
    ''' when it continues straight through, within 1e-8 of a degree. For example, (5,0) goes from
    ''' (0,0),(5,0),(10,0).
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function RemoveInline(ByVal PntLst As List(Of AGp.Point3d), Optional SavLst As List(Of AGp.Point3d) = Nothing) As List(Of AGp.Point3d)

        '###  RemoveInline
        '   Purpose:  Remove any shape points inline as it may show with UOUHole commands.

        Dim ReqLst As New List(Of AGp.Point3d)

        For i As Integer = 0 To PntLst.Count - 1
            If i = 0 Or i = PntLst.Count - 1 Then
                ReqLst.Add(PntLst(i))
            Else
                If SavLst IsNot Nothing AndAlso SavLst.Contains(PntLst(i)) Then
                    ReqLst.Add(PntLst(i))
                Else
                    Dim AziPri As Double = Azimuth(PntLst(i), PntLst(i - 1))
                    Dim AziSec As Double = Azimuth(PntLst(i), PntLst(i + 1))
                    Dim AziChk As Double = AzimuthNormal(GenDouble.Add(AziPri, 180.0))
                    If Not GenDouble.FuzzEqual(AziChk, AziSec, 1.0E-08) Then
                        ReqLst.Add(PntLst(i))
                    End If
                End If
            End If
        Next

        Return ReqLst

    End Function

    ''' <summary>
    ''' Keeps points on or outside the box edges and drops those strictly inside.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function RemoveInside(ByVal PntLst As List(Of AGp.Point3d), ByVal UseExt As Adb.Extents3d) As List(Of AGp.Point3d)

        Dim ReqLst As New List(Of AGp.Point3d)

        For Each WrkPnt As AGp.Point3d In PntLst
            If WrkPnt.X <= UseExt.MinPoint.X OrElse
              WrkPnt.X >= UseExt.MaxPoint.X OrElse
              WrkPnt.Y <= UseExt.MinPoint.Y OrElse
              WrkPnt.Y >= UseExt.MaxPoint.Y Then
                ReqLst.Add(WrkPnt)
            End If
        Next

        Return ReqLst

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function RemoveInside(ByVal PntLst As List(Of AGp.Point3d), ByVal BndLst As List(Of AGp.Point3d)) As List(Of AGp.Point3d)

        Dim ReqLst As New List(Of AGp.Point3d)
        Dim UseExt As Adb.Extents3d = Extents(BndLst)
        Dim UsePly As List(Of AGp.Point3d) = Closed(BndLst, True)

        For Each WrkPnt As AGp.Point3d In PntLst
            ' The cheap box test screens points first; only points inside the box pay for the ray
            ' cast.
            If WrkPnt.X >= UseExt.MinPoint.X AndAlso
              WrkPnt.X <= UseExt.MaxPoint.X AndAlso
              WrkPnt.Y >= UseExt.MinPoint.Y AndAlso
              WrkPnt.Y <= UseExt.MaxPoint.Y Then
                If Not Encloses(UsePly, WrkPnt) Then
                    ReqLst.Add(WrkPnt)
                End If
            Else
                ReqLst.Add(WrkPnt)
            End If
        Next

        Return ReqLst

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Reversed(ByVal PrcPts As List(Of AGp.Point3d)) As List(Of AGp.Point3d)

        Dim ReqLst As List(Of AGp.Point3d) = New List(Of AGp.Point3d)(PrcPts.ToArray)
        ReqLst.Reverse()

        Return ReqLst

    End Function

    ''' <summary>
    ''' RotAng is added to the azimuth, so a positive angle turns clockwise about BasPnt.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Rotated(ByVal PrcPts As List(Of AGp.Point3d), ByVal BasPnt As AGp.Point3d, ByVal RotAng As Double) As List(Of AGp.Point3d)

        Dim ReqLst As New List(Of AGp.Point3d)

        For Each OrgPnt As AGp.Point3d In PrcPts
            Dim OrgAzi As Double = Azimuth(BasPnt, OrgPnt)
            Dim NewPnt As AGp.Point3d = PntPolar(BasPnt, OrgAzi + RotAng, DistanceTo(BasPnt, OrgPnt, False), OrgPnt.Z)
            ReqLst.Add(NewPnt)
        Next

        Return ReqLst

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Rounded(ByVal PrcPts As List(Of AGp.Point3d), Optional ByVal NumDec As Integer = 2) As List(Of AGp.Point3d)

        '###  Rounded
        '  Purpose: Returns a List of rounded Points to the specified Number of Decimals (Default 2).

        Dim ReqLst As New List(Of AGp.Point3d)

        For Each OrgPnt As AGp.Point3d In PrcPts
            ReqLst.Add(New AGp.Point3d(Math.Round(OrgPnt.X, NumDec), Math.Round(OrgPnt.Y, NumDec), Math.Round(OrgPnt.Z, NumDec)))
        Next

        Return ReqLst

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub Save(ByRef PntLst As List(Of AGp.Point3d), ByVal FilNam As String)

        Using Wrt As New System.IO.StreamWriter(FilNam, False, System.Text.Encoding.ASCII)

            For Each WrkPnt As AGp.Point3d In PntLst

                Wrt.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", WrkPnt.X, WrkPnt.Y, WrkPnt.Z))

            Next

            Wrt.Close()

        End Using

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Function Scaled(ByVal PrcPts As List(Of AGp.Point3d), ByVal SclFac As Double) As List(Of AGp.Point3d)

        Dim ReqLst As New List(Of AGp.Point3d)
        Dim NulPnt As New AGp.Point3d

        For Each OrgPnt As AGp.Point3d In PrcPts
            ' This resolves to the geometry library's instance Point3d.ScaleBy(factor,
            ' about-point), which wins over this module's extension. Each point scales about the
            ' origin, so factor 2 turns (3,4,5) into (6,8,10).
            ReqLst.Add(OrgPnt.ScaleBy(SclFac, NulPnt))
        Next

        Return ReqLst

    End Function

    ''' <summary>
    ''' Orders by plan distance from the fixed NeaOrg. The caller's list is emptied while working,
    ''' then replaced.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SortByDist(ByRef OrgPts As List(Of AGp.Point3d), ByVal NeaOrg As AGp.Point3d)

        Dim ReqLst As New List(Of AGp.Point3d)
        Dim NeaPnt As AGp.Point3d
        Dim NeaDis As Double

        Do While OrgPts.Count > 0
            NeaPnt = Nothing : NeaDis = Double.MaxValue
            For Each CurPnt As AGp.Point3d In OrgPts
                Dim CurDis As Double = DistanceTo(NeaOrg, CurPnt, False)
                If CurDis < NeaDis Then NeaPnt = CurPnt : NeaDis = CurDis
            Next
            ReqLst.Add(NeaPnt)
            OrgPts.Remove(NeaPnt)
        Loop

        OrgPts = ReqLst

    End Sub

    ''' <summary>
    ''' Nearest-neighbour chain: each pick becomes the origin for the next. The caller's list is
    ''' emptied while working, then replaced.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SortChain(ByRef OrgPts As List(Of AGp.Point3d), ByVal NeaOrg As AGp.Point3d)

        Dim ReqLst As New List(Of AGp.Point3d)
        Dim NeaPnt As AGp.Point3d
        Dim NeaDis As Double

        Do While OrgPts.Count > 0
            NeaPnt = Nothing : NeaDis = Double.MaxValue
            For Each CurPnt As AGp.Point3d In OrgPts
                Dim CurDis As Double = DistanceTo(NeaOrg, CurPnt, False)
                If CurDis < NeaDis Then NeaPnt = CurPnt : NeaDis = CurDis
            Next
            ReqLst.Add(NeaPnt)
            OrgPts.Remove(NeaPnt)
            NeaOrg = NeaPnt
        Loop

        OrgPts = ReqLst

    End Sub

    ''' <summary>
    ''' Grows a chain from the first point, attaching the nearest remaining point to whichever end
    ''' it is closer to. An empty list throws.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SortOrdered(ByRef ChkPts As List(Of AGp.Point3d))

        '###  SortOrdered
        '  Purpose: Reorders the Points within the List to be sequential 

        Dim SrtPts As New List(Of AGp.Point3d)
        Dim LftPts As New List(Of AGp.Point3d)(ChkPts)

        Dim OrgPnt As AGp.Point3d = LftPts(0)
        SrtPts.Add(OrgPnt)
        LftPts.Remove(OrgPnt)

        Do While LftPts.Count > 0

            Dim NeaIdx As Integer = 0
            Dim NeaPnt As AGp.Point3d = Nothing, OrgDis As Double, EndDis As Double, UseDis As Double = Double.MaxValue

            For Each OrgPnt In LftPts
                OrgDis = DistanceTo(OrgPnt, SrtPts(0), False)
                EndDis = DistanceTo(OrgPnt, SrtPts(SrtPts.Count - 1), False)
                ' A point equally close to both ends goes to the tail.
                If OrgDis < EndDis Then
                    If OrgDis < UseDis Then NeaIdx = -1 : NeaPnt = OrgPnt : UseDis = OrgDis
                Else
                    If EndDis < UseDis Then NeaIdx = 1 : NeaPnt = OrgPnt : UseDis = EndDis
                End If
            Next

            If NeaIdx = -1 Then
                SrtPts.Insert(0, NeaPnt)
            Else
                SrtPts.Add(NeaPnt)
            End If
            LftPts.Remove(NeaPnt)

        Loop

        ChkPts = SrtPts

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Function StartsWith(ByVal PntLst As List(Of AGp.Point3d), ByVal ChkPnt As AGp.Point3d) As Boolean

        If PntLst.Count > 0 Then

            Return PntLst(0).Equals(ChkPnt)

        Else

            Return False

        End If

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function To2D(ByVal ChkLst As List(Of AGp.Point3d)) As List(Of AGp.Point2d)

        Dim UseLst As New List(Of AGp.Point2d)

        For Each UsePnt As AGp.Point3d In ChkLst
            UseLst.Add(New AGp.Point2d(UsePnt.X, UsePnt.Y))
        Next

        Return UseLst

    End Function

    ''' <summary>
    ''' A flat list becomes a lightweight Polyline at the first point's elevation; otherwise a
    ''' Polyline3d is built. The entity is not added to any database.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPolyline(ByVal PntLst As List(Of AGp.Point3d)) As Adb.Entity

        '###  ToPolyline
        '  Purpose:  Return a Polyline from the Point3d List.

        Dim UseBoo As Boolean = False

        ' A closing duplicate is removed from the caller's list itself, and the polyline is marked
        ' Closed instead.
        If PntLst(PntLst.Count - 1).Equals(PntLst(0)) Then
            PntLst.RemoveAt(PntLst.Count - 1)
            UseBoo = True
        End If

        If PntLst.IsFlat Then

            '###  Polyline2d
            Dim UsePly As New Adb.Polyline(PntLst.Count)
            'you may want to set the Layer of the Line to some other layer.
            UsePly.SetDatabaseDefaults()
            For i As Integer = 0 To PntLst.Count - 1
                UsePly.AddVertexAt(i, PntLst(i).To2D, 0, 0, 0)
            Next
            UsePly.Elevation = PntLst(0).Z
            UsePly.Closed = UseBoo
            Return UsePly

        Else

            Dim MyPolyLine As New Adb.Polyline3d(Adb.Poly3dType.SimplePoly, PntLst.ToCollection, UseBoo)
            MyPolyLine.SetDatabaseDefaults()
            Return MyPolyLine

        End If

    End Function

    ''' <summary>
    ''' Keeps a point that turns by at least DefAng from the last kept direction and lies at least
    ''' MinDis from the last kept point. On a straight run it keeps a point only once MaxDis is
    ''' reached. The first and last points are always kept.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Weed(ByRef PntLst As List(Of AGp.Point3d), ByVal DefAng As Double, ByVal MinDis As Double, ByVal MaxDis As Double)

        '###  Weed
        '  Purpose:  Weed the number ofcoordinates based on parameter supplied

        Dim ChkAzi, ChkDis, CurAzi As Double
        Dim NewLst As New List(Of AGp.Point3d)

        NewLst.Add(PntLst(0))

        For i As Long = 1 To PntLst.Count - 1

            ChkAzi = Azimuth(NewLst(NewLst.Count - 1), PntLst(i))
            ChkDis = DistanceTo(NewLst(NewLst.Count - 1), PntLst(i), False)

            ' CurAzi starts at 0, so the first leg's direction is compared against north.
            If Math.Min(Math.Abs(ChkAzi - CurAzi) Mod 360.0, 360.0 - Math.Abs(ChkAzi - CurAzi) Mod 360.0) >= DefAng Then

                If ChkDis >= MinDis Then

                    NewLst.Add(PntLst(i))
                    CurAzi = ChkAzi

                End If

            Else

                If ChkDis >= MaxDis Then

                    NewLst.Add(PntLst(i))
                    CurAzi = ChkAzi

                End If

            End If

        Next

        '       Check to see if last is Endpoint
        If Not PntEqual(NewLst(NewLst.Count - 1), PntLst(PntLst.Count - 1), True, 1.0E-08) Then NewLst.Add(PntLst(PntLst.Count - 1))

        ' The caller's list is replaced only when weeding removed something.
        If NewLst.Count < PntLst.Count Then PntLst = NewLst

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Function Array2Point(ByVal DblArr As Double()) As AGp.Point3d

        Dim UsePnt As New AGp.Point3d(DblArr(0), DblArr(1), DblArr(2))

        Return UsePnt

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Point2Array(ByVal UsePnt As AGp.Point3d) As Double()

        Return New Double() {UsePnt.X, UsePnt.Y, UsePnt.Z}

    End Function

    ''' <summary>
    ''' Comparison for List.Sort: X first, then Y; Z is ignored and equality is exact.
    ''' </summary>
    Public Function Point3dByXY(ByVal PntOne As AGp.Point3d, ByVal PntTwo As AGp.Point3d) As Integer

        If PntOne.X = PntTwo.X AndAlso PntOne.Y = PntTwo.Y Then

            Return 0

        ElseIf PntOne.X < PntTwo.X Then

            Return -1

        ElseIf PntOne.X = PntTwo.X AndAlso PntOne.Y < PntTwo.Y Then

            Return -1

        Else

            Return 1

        End If

    End Function

    ''' <summary>
    ''' Comparison for List.Sort: Y first, then X; Z is ignored.
    ''' </summary>
    Public Function Point3dByYX(ByVal PntOne As AGp.Point3d, ByVal PntTwo As AGp.Point3d) As Integer

        If PntOne.Y = PntTwo.Y AndAlso PntOne.X = PntTwo.X Then

            Return 0

        ElseIf PntOne.Y < PntTwo.Y Then

            Return -1

        ElseIf PntOne.Y = PntTwo.Y AndAlso PntOne.X < PntTwo.X Then

            Return -1

        Else

            Return 1

        End If

    End Function

    Public Function Point3dByZ(ByVal PntOne As AGp.Point3d, ByVal PntTwo As AGp.Point3d) As Integer

        If PntOne.Z = PntTwo.Z Then

            Return 0

        ElseIf PntOne.Z < PntTwo.Z Then

            Return -1

        Else

            Return 1

        End If

    End Function

    ''' <summary>
    ''' Finds a point's index in an array. With PreSrt, it binary-searches on X and accepts arrays
    ''' sorted ascending or descending by X. Without PreSrt, it scans linearly with PntEqual at
    ''' 1e-8. A sorted search that finds nothing returns one less than the starting index, which is
    ''' -1 when the whole array is searched.
    ''' </summary>
    Public Function PntArrIndex(ByVal ChkPnt As AGp.Point3d, ByVal ChkPts As AGp.Point3d(), ByVal PreSrt As Boolean, ByVal ConElv As Boolean, Optional BegPos As Long = -1, Optional EndPos As Long = -1) As Long

        '  Returns a derived PntArr index based on a New Point3D visualized via suplied arguments.
        '     Also will  compare two Points together to find matches.  As such, if a Point in the
        '     Array is -3.123,-12.789,3.765 and that Point and the target is 0.000,0.000,0.000 
        '     are compared, the values will be whatever their difference it (lower close to zero).
        '  Arguments:
        '     ChkPnt :  Source point to compare against the Array Points.
        '     ChkPts :  Array of Points to use as the compare source.
        '     PreSrt :  If Points are already sorted set True else this Function will do it for you.
        '     ConElv :  Compare the elevation too else just process X and Y.
        '     BegPos :  Optional parameter to specify a starting point in the source array to begin.
        '     EndPos :  Optional parameter to specify a ending point in the source array to end.

        Dim midIdx, swpInd, LowIdx, HghIdx As Long
        Dim FndIdx As Long = -1

        LowIdx = LBound(ChkPts)
        HghIdx = UBound(ChkPts)

        If BegPos > -1 Then LowIdx = BegPos
        If EndPos > -1 Then HghIdx = EndPos

        If PreSrt Then

            ' CInt(True) is -1 in VB, so swpInd is -1 for a descending array and 0 for an
            ' ascending one. The Xor below flips the branch direction only for descending data.
            swpInd = CInt(ChkPts(LowIdx).X > ChkPts(HghIdx).X)
            FndIdx = LowIdx - 1

            Do
                midIdx = (LowIdx + HghIdx) \ 2
                If Math.Abs(ChkPts(midIdx).X - ChkPnt.X) < 0.00000001 Then
                    ' Once an X match within 1e-8 is found, the current Low..High window is
                    ' scanned linearly, and that scan compares X and Y only.
                    FndIdx = PntArrIndex(ChkPnt, ChkPts, False, False, LowIdx, HghIdx)
                    Exit Do
                ElseIf CInt(ChkPts(midIdx).X < ChkPnt.X) Xor swpInd Then
                    LowIdx = midIdx + 1
                Else
                    HghIdx = midIdx - 1
                End If
            Loop While LowIdx <= HghIdx

        Else

            For i As Integer = CInt(LowIdx) To CInt(HghIdx)
                If PntEqual(ChkPts(i), ChkPnt, ConElv, 0.00000001) Then
                    FndIdx = i
                    Exit For
                End If
            Next

        End If

        Return FndIdx

    End Function

    Public Function PntCoincident(ByVal PthPts As List(Of AGp.Point3d), ByVal SecBeg As AGp.Point3d, ByVal SecEnd As AGp.Point3d, Optional ByVal AngFuz As Double = 0.01) As Boolean

        Dim RtnBol As Boolean = False

        For i As Integer = 0 To PthPts.Count - 2
            If PntIsOnLine(PthPts(i), PthPts(i + 1), SecBeg, AngFuz) Then
                If PntIsOnLine(PthPts(i), PthPts(i + 1), SecEnd, AngFuz) Then
                    RtnBol = True
                    Exit For
                End If
            End If
        Next

        Return RtnBol

    End Function

    ''' <summary>
    ''' Interpolates by plan distance from BegPnt. From 100 to 110 over 50, a point 20 along gives
    ''' 104. BegPnt and EndPnt must differ in plan.
    ''' </summary>
    Public Function PntElevOnLine(ByVal BegPnt As AGp.Point3d, ByVal EndPnt As AGp.Point3d, ByVal ChkPnt As AGp.Point3d) As Double

        '###  PntElevOnLine
        '   Purpose:  Pass two Point3d to define a Line along with a third to be checked and return the elevation on the line.
        '   Options:  Defaults

        Dim DisEnd As Double = DistanceTo(BegPnt, ChkPnt, False)
        Dim DisCmp As Double = DistanceTo(BegPnt, EndPnt, False)

        Return BegPnt.Z + (DisEnd / DisCmp) * (EndPnt.Z - BegPnt.Z)

    End Function

    ''' <summary>
    ''' Elevation comes from the BegPnt-EndPnt line, not from the boundary. Only intersection codes
    ''' in ValInt are kept, {1} by default.
    ''' </summary>
    Public Function PntIntersects(ByVal BndPts As List(Of AGp.Point3d), ByVal BegPnt As AGp.Point3d, ByVal EndPnt As AGp.Point3d, Optional ValInt As List(Of Integer) = Nothing) As List(Of AGp.Point3d)

        '###  PntIntersects
        '   Purpose:  Intersect the Point List with the line and return the intersection Points with interpolated elevation.

        Dim ReqLst As New List(Of AGp.Point3d)

        If ValInt Is Nothing Then ValInt = New List(Of Integer)({1})
        Dim UseInt As Integer

        For i As Integer = 0 To BndPts.Count - 2
            Dim BegInt As AGp.Point3d = BndPts(i + 0)
            Dim EndInt As AGp.Point3d = BndPts(i + 1)
            Dim RtnInt As AGp.Point3d = Nothing
            UseInt = PntIntDirDir(BegPnt, EndPnt, BegInt, EndInt, RtnInt)
            If ValInt.Contains(UseInt) Then
                Dim UsDis As Double = Distance(BegPnt, RtnInt, False)
                Dim TotDis As Double = Distance(BegPnt, EndPnt, False)
                Dim DifElv As Double = (UsDis / TotDis) * (EndPnt.Z - BegPnt.Z)
                Dim UsElv As Double = BegPnt.Z + DifElv
                ReqLst.Add(New AGp.Point3d(RtnInt.X, RtnInt.Y, UsElv))
            End If
        Next

        Return ReqLst

    End Function

    ''' <summary>
    ''' Starting value for minimum searches.
    ''' </summary>
    Public Function PointMaximum() As AGp.Point3d

        '###  PointMaximum
        '   Purpose:  Returns a Point with X, Y and Z set to the maximum representable value.

        Return New AGp.Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue)

    End Function

    ''' <summary>
    ''' Double.MinValue is the most negative double, a starting value for maximum searches.
    ''' </summary>
    Public Function PointMinimum() As AGp.Point3d

        '###  PointMinimum
        '   Purpose:  Returns a Point with X, Y and Z set to the minimum representable value.

        Return New AGp.Point3d(Double.MinValue, Double.MinValue, Double.MinValue)

    End Function

    ''' <summary>
    ''' The separator is the first of tab, CRLF or space found in the text. Pieces without a comma
    ''' are skipped. Only the "X,Y,Z" order is handled; any other FldOrd returns an empty list.
    ''' </summary>
    Public Function PntParseStr(ByVal ChkStr As String, Optional FldOrd As String = "X,Y,Z") As List(Of AGp.Point3d)

        '###  PntParseStr
        '  Purpose:  Parse the string and convert to Point3D List based on FldOrd.

        Dim ReqLst As New List(Of AGp.Point3d)
        Dim FndStr As String = ""

        '       Find out which way the string is formed...
        For Each TmpStr As String In New List(Of String)({Chr(9), vbCrLf, " "})
            If ChkStr.Contains(TmpStr) Then FndStr = TmpStr : Exit For
        Next

        If GenStrings.IsValid(FndStr) Then

            ' Runs of the separator collapse to one, so repeated gaps do not produce empty pieces.
            Do While ChkStr.Contains(FndStr & FndStr)
                ChkStr = ChkStr.Replace(FndStr & FndStr, FndStr)
            Loop

            Dim StrArr As New List(Of String)(ChkStr.Split(FndStr))

            For Each ChkStr In StrArr
                If ChkStr.Contains(",") Then
                    Dim UseLst As List(Of String) = New List(Of String)(ChkStr.Split(","))
                    Select Case FldOrd
                        Case "X,Y,Z"
                            Dim X As Double = UseLst(0).StripNonNumber(True).ToDouble
                            Dim Y As Double = UseLst(1).StripNonNumber(True).ToDouble
                            Dim Z As Double
                            ' A piece with only X and Y gets Z = 0.
                            If UseLst.Count > 2 Then Z = UseLst(2).StripNonNumber(True).ToDouble
                            ReqLst.Add(New AGp.Point3d(X, Y, Z))
                    End Select
                End If
            Next

        End If

        Return ReqLst

    End Function

    ''' <summary>
    ''' A comma separator wins over a space. "NE" and "NEZ" take northing first, so "5000,2000"
    ''' becomes X 2000, Y 5000. An unknown PntOrd returns the origin.
    ''' </summary>
    Public Function Str2P3D(ByVal PntStr As String, Optional PntOrd As String = "XYZ") As AGp.Point3d

        '###  Str2P3D
        '  Purpose:  Convert a string like 123.12,543.43 into Point3d

        Dim ReqPnt As New AGp.Point3d

        '             trim string
        PntStr = PntStr.Trim
        '             strip out parenthesse
        PntStr = PntStr.Replace("(", "")
        PntStr = PntStr.Replace(")", "")
        PntStr = PntStr.StripDouble

        '             sort out formartting
        Dim FndStr As String = ""

        If PntStr.Contains(",") Then
            FndStr = ","
        ElseIf PntStr.Contains(" ") Then
            FndStr = " "
        End If

        If GenStrings.IsValid(FndStr) Then
            Dim TmpArr As List(Of String) = New List(Of String)(PntStr.Split(FndStr))
            Dim TmpXDo, TmpYDo, TmpZDo As Double
            TmpXDo = TmpArr(0).ToDouble
            TmpYDo = TmpArr(1).ToDouble
            TmpZDo = 0.0
            If TmpArr.Count = 3 Then TmpZDo = TmpArr(2).ToDouble
            If PntOrd = "XYZ" Then
                ReqPnt = New AGp.Point3d(TmpXDo, TmpYDo, TmpZDo)
            ElseIf PntOrd = "NE" Then
                ReqPnt = New AGp.Point3d(TmpYDo, TmpXDo, TmpZDo)
            ElseIf PntOrd = "NEZ" Then
                ReqPnt = New AGp.Point3d(TmpYDo, TmpXDo, TmpZDo)
            End If
        End If

        Return ReqPnt

    End Function

#End Region ' Point3D Collection Functions

End Module ' SupExtPoint3d
