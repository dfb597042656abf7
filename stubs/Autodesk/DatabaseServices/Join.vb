' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): joining curves onto a lightweight polyline; the dictionary enumerator.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public MustInherit Class Entity
        ''' <summary>Joins the given entities onto this one; answers the indexes of those joined.</summary>
        Public Overridable Function JoinEntities(ByVal OtherEntities As Entity()) As IntegerCollection
            Throw New Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable)
        End Function
    End Class

    Partial Public Class Polyline
        ''' <summary>
        ''' Lines, arcs and polylines whose one end meets this polyline's start or end are added there
        ''' (reversed where needed), repeated until none more meets; answers the indexes joined.
        ''' </summary>
        Public Overrides Function JoinEntities(ByVal OtherEntities As Entity()) As IntegerCollection
            Dim Joined As New IntegerCollection()
            Dim Found As Boolean = True
            While Found AndAlso Not IsClosed
                Found = False
                For Idx As Integer = 0 To OtherEntities.Length - 1
                    If Joined.Contains(Idx) Then Continue For
                    Dim Piece As List(Of PlVertex) = JoinVertices(OtherEntities(Idx))
                    If Piece Is Nothing OrElse Piece.Count < 2 Then Continue For
                    If Verts.Count = 0 Then
                        For Each V As PlVertex In Piece : Verts.Add(V) : Next
                        Joined.Add(Idx) : Found = True : Continue For
                    End If
                    Dim MyBeg As Point2d = Verts(0).Point
                    Dim MyEnd As Point2d = Verts(Verts.Count - 1).Point
                    Dim PcBeg As Point2d = Piece(0).Point
                    Dim PcEnd As Point2d = Piece(Piece.Count - 1).Point
                    If MyEnd.IsEqualTo(PcEnd) OrElse MyBeg.IsEqualTo(PcBeg) Then
                        Piece = JoinReverse(Piece)
                        PcBeg = Piece(0).Point : PcEnd = Piece(Piece.Count - 1).Point
                    End If
                    If MyEnd.IsEqualTo(PcBeg) Then
                        Dim Last As PlVertex = Verts(Verts.Count - 1)
                        Last.Bulge = Piece(0).Bulge
                        Verts(Verts.Count - 1) = Last
                        For PcIdx As Integer = 1 To Piece.Count - 1 : Verts.Add(Piece(PcIdx)) : Next
                    ElseIf MyBeg.IsEqualTo(PcEnd) Then
                        For PcIdx As Integer = Piece.Count - 2 To 0 Step -1 : Verts.Insert(0, Piece(PcIdx)) : Next
                    Else
                        Continue For
                    End If
                    Joined.Add(Idx) : Found = True
                Next
            End While
            Return Joined
        End Function

        Private Shared Function JoinVertices(ByVal Ent As Entity) As List(Of PlVertex)
            Dim Lst As New List(Of PlVertex)
            If TypeOf Ent Is Polyline Then
                Dim Pln As Polyline = DirectCast(Ent, Polyline)
                For Idx As Integer = 0 To Pln.Verts.Count - 1 : Lst.Add(Pln.Verts(Idx)) : Next
                If Pln.IsClosed AndAlso Lst.Count > 0 Then Lst.Add(New PlVertex With {.Point = Lst(0).Point})
            ElseIf TypeOf Ent Is Line Then
                Dim Lin As Line = DirectCast(Ent, Line)
                Lst.Add(New PlVertex With {.Point = New Point2d(Lin.StartPoint.X, Lin.StartPoint.Y)})
                Lst.Add(New PlVertex With {.Point = New Point2d(Lin.EndPoint.X, Lin.EndPoint.Y)})
            ElseIf TypeOf Ent Is Arc Then
                Dim Arc As Arc = DirectCast(Ent, Arc)
                Dim Blg As Double = Math.Tan(Arc.TotalAngle / 4) * If(Arc.Normal.Z < 0, -1, 1)
                Lst.Add(New PlVertex With {.Point = New Point2d(Arc.StartPoint.X, Arc.StartPoint.Y), .Bulge = Blg})
                Lst.Add(New PlVertex With {.Point = New Point2d(Arc.EndPoint.X, Arc.EndPoint.Y)})
            Else
                Return Nothing
            End If
            Return Lst
        End Function

        Private Shared Function JoinReverse(ByVal Lst As List(Of PlVertex)) As List(Of PlVertex)
            Dim Rev As New List(Of PlVertex)
            For Idx As Integer = Lst.Count - 1 To 0 Step -1
                Dim V As PlVertex = Lst(Idx)
                V.Bulge = If(Idx > 0, -Lst(Idx - 1).Bulge, 0)
                Rev.Add(V)
            Next
            Return Rev
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>Steps through a dictionary's entries, in order.</summary>
    Public NotInheritable Class DbDictionaryEnumerator
        Implements IEnumerator(Of DBDictionaryEntry)
        Private ReadOnly Entries As List(Of DBDictionaryEntry)
        Private Pos As Integer = -1
        Friend Sub New(ByVal Entries As List(Of DBDictionaryEntry))
            Me.Entries = Entries
        End Sub
        Public ReadOnly Property Current As DBDictionaryEntry Implements IEnumerator(Of DBDictionaryEntry).Current
            Get
                Return Entries(Pos)
            End Get
        End Property
        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return Entries(Pos)
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            If Pos < Entries.Count Then Pos += 1
            Return Pos < Entries.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            Pos = -1
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
