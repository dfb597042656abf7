'   Polygon clipping with the Clipper (v6) style calls the program makes: Clipper, IntPoint, PolyType, ClipType,
'   PolyFillType, AddPath and Execute. The clipping itself is handed on to the Clipper2 library.

Namespace ClipEngine

    Public Enum ClipType
        ctIntersection
        ctUnion
        ctDifference
        ctXor
    End Enum

    Public Enum PolyType
        ptSubject
        ptClip
    End Enum

    Public Enum PolyFillType
        pftEvenOdd
        pftNonZero
        pftPositive
        pftNegative
    End Enum

    ''' <summary>A vertex on the integer grid Clipper works on; callers scale their coordinates up before and down after.</summary>
    Public Structure IntPoint
        Public X As Long
        Public Y As Long

        Public Sub New(ByVal X As Long, ByVal Y As Long)
            Me.X = X
            Me.Y = Y
        End Sub

        Public Overrides Function ToString() As String
            Return X & "," & Y
        End Function
    End Structure

    ''' <summary>
    ''' Collects subject and clip paths and clips them. A closed path needs at least three vertices, an open one two;
    ''' Execute clears the solution and fills it with the closed result paths.
    ''' </summary>
    Public Class Clipper

        Private _Clp As New Clipper2Lib.Clipper64()

        Public Sub New(Optional ByVal InitOptions As Integer = 0)
        End Sub

        Public Function AddPath(ByVal Pth As List(Of IntPoint), ByVal PolTyp As PolyType, ByVal Closed As Boolean) As Boolean
            If Pth Is Nothing Then Return False
            If Pth.Count < If(Closed, 3, 2) Then Return False
            Dim Pt6 As New Clipper2Lib.Path64(Pth.Count)
            For Each Pnt As IntPoint In Pth
                Pt6.Add(New Clipper2Lib.Point64(Pnt.X, Pnt.Y))
            Next
            If Not Closed Then
                If PolTyp = PolyType.ptClip Then Return False
                _Clp.AddOpenSubject(Pt6)
            ElseIf PolTyp = PolyType.ptSubject Then
                _Clp.AddSubject(Pt6)
            Else
                _Clp.AddClip(Pt6)
            End If
            Return True
        End Function

        Public Function AddPaths(ByVal Pths As List(Of List(Of IntPoint)), ByVal PolTyp As PolyType, ByVal Closed As Boolean) As Boolean
            Dim RetVal As Boolean = False
            For Each Pth As List(Of IntPoint) In Pths
                If AddPath(Pth, PolTyp, Closed) Then RetVal = True
            Next
            Return RetVal
        End Function

        Public Function Execute(ByVal ClpTyp As ClipType, ByVal Solution As List(Of List(Of IntPoint)),
                                Optional ByVal FilTyp As PolyFillType = PolyFillType.pftEvenOdd) As Boolean
            Return Execute(ClpTyp, Solution, FilTyp, FilTyp)
        End Function

        Public Function Execute(ByVal ClpTyp As ClipType, ByVal Solution As List(Of List(Of IntPoint)),
                                ByVal SubFil As PolyFillType, ByVal ClpFil As PolyFillType) As Boolean
            ' Clipper2 takes one fill rule for subject and clip paths; the subject's is used.
            Solution.Clear()
            Dim Res As New Clipper2Lib.Paths64()
            If Not _Clp.Execute(ToClip2(ClpTyp), ToFill2(SubFil), Res) Then Return False
            For Each Pt6 As Clipper2Lib.Path64 In Res
                Dim Pth As New List(Of IntPoint)(Pt6.Count)
                For Each Pnt As Clipper2Lib.Point64 In Pt6
                    Pth.Add(New IntPoint(Pnt.X, Pnt.Y))
                Next
                Solution.Add(Pth)
            Next
            Return True
        End Function

        Public Sub Clear()
            _Clp.Clear()
        End Sub

        Private Shared Function ToClip2(ByVal ClpTyp As ClipType) As Clipper2Lib.ClipType
            Select Case ClpTyp
                Case ClipType.ctIntersection : Return Clipper2Lib.ClipType.Intersection
                Case ClipType.ctUnion : Return Clipper2Lib.ClipType.Union
                Case ClipType.ctDifference : Return Clipper2Lib.ClipType.Difference
                Case Else : Return Clipper2Lib.ClipType.Xor
            End Select
        End Function

        Private Shared Function ToFill2(ByVal FilTyp As PolyFillType) As Clipper2Lib.FillRule
            Select Case FilTyp
                Case PolyFillType.pftNonZero : Return Clipper2Lib.FillRule.NonZero
                Case PolyFillType.pftPositive : Return Clipper2Lib.FillRule.Positive
                Case PolyFillType.pftNegative : Return Clipper2Lib.FillRule.Negative
                Case Else : Return Clipper2Lib.FillRule.EvenOdd
            End Select
        End Function

    End Class

End Namespace
