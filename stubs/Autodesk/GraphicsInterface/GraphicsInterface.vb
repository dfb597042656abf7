' Stand-in for the host's .NET API (Autodesk.AutoCAD.GraphicsInterface): drawing callbacks, transients, fonts. Nothing is rendered.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.GraphicsInterface

    Public Enum TransientDrawingMode
        DirectShortTerm = 0
        DirectTopmost = 1
        Highlight = 2
        Main = 3
        Contrast = 4
        Sprite = 5
    End Enum

    Public Class SubEntityTraits
        Public Property Color As Short
        Public Property LayerId As DatabaseServices.ObjectId
        Public Property LineWeight As Integer
    End Class

    ''' <summary>What a jig or an overrule draws: kept as lines, not rendered.</summary>
    Public Class WorldGeometry
        ''' <summary>Stand-in's own: the lines drawn so far.</summary>
        Public ReadOnly Property Lines As New List(Of Point3d())
        Public Function WorldLine(ByVal StartPoint As Point3d, ByVal EndPoint As Point3d) As Boolean
            Lines.Add({StartPoint, EndPoint})
            Return True
        End Function
        Public Function Polyline(ByVal Points As Point3dCollection, ByVal Normal As Vector3d, ByVal SubEntityMarker As IntPtr) As Boolean
            Dim Pts As New List(Of Point3d)
            For Each P As Point3d In Points
                Pts.Add(P)
            Next
            For I As Integer = 0 To Pts.Count - 2
                Lines.Add({Pts(I), Pts(I + 1)})
            Next
            Return True
        End Function
    End Class

    Public Class WorldDraw
        Public ReadOnly Property Geometry As New WorldGeometry
        Public ReadOnly Property SubEntityTraits As New SubEntityTraits
        ''' <summary>
        ''' These are fixed values in this stub: RegenAbort always reads False and IsDragging always
        ''' reads True, unlike the host, which reports the actual regeneration and drag state.
        ''' </summary>
        Public ReadOnly Property RegenAbort As Boolean
        Public ReadOnly Property IsDragging As Boolean = True
    End Class

    ''' <summary>The transient graphics of the host: the drawables added and not yet erased.</summary>
    Public Class TransientManager
        Private Shared Current As New TransientManager
        Public ReadOnly Property Transients As New List(Of Object)
        Public Shared ReadOnly Property CurrentTransientManager As TransientManager
            Get
                Return Current
            End Get
        End Property
        Public Function AddTransient(ByVal Drawable As Object, ByVal Mode As TransientDrawingMode, ByVal SubDrawingMode As Integer, ByVal ViewportNumbers As IntegerCollection) As Boolean
            If Transients.Contains(Drawable) Then Return False
            Transients.Add(Drawable)
            Return True
        End Function
        Public Function EraseTransient(ByVal Drawable As Object, ByVal ViewportNumbers As IntegerCollection) As Boolean
            Return Transients.Remove(Drawable)
        End Function
        ''' <summary>
        ''' This stub clears every transient whatever the mode, sub-mode and viewports are, unlike
        ''' the host, which erases only the transients of the given mode and sub-mode.
        ''' </summary>
        Public Sub EraseTransients(ByVal Mode As TransientDrawingMode, ByVal SubDrawingMode As Integer, ByVal ViewportNumbers As IntegerCollection)
            Transients.Clear()
        End Sub
        ''' <summary>
        ''' This is an empty body in this stub, so nothing is redrawn, unlike the host, which
        ''' redraws the changed transient.
        ''' </summary>
        Public Sub UpdateTransient(ByVal Drawable As Object, ByVal ViewportNumbers As IntegerCollection)
        End Sub
    End Class

    Public Structure FontDescriptor
        Public ReadOnly Property TypeFace As String
        Public ReadOnly Property Bold As Boolean
        Public ReadOnly Property Italic As Boolean
        Public ReadOnly Property CharacterSet As Integer
        Public ReadOnly Property PitchAndFamily As Integer
        Public Sub New(ByVal TypeFace As String, ByVal Bold As Boolean, ByVal Italic As Boolean, ByVal CharacterSet As Integer, ByVal PitchAndFamily As Integer)
            _TypeFace = TypeFace : _Bold = Bold : _Italic = Italic : _CharacterSet = CharacterSet : _PitchAndFamily = PitchAndFamily
        End Sub
    End Structure

    ''' <summary>An overrule of how objects draw; the stand-in draws nothing, so it only holds its settings.</summary>
    Public Class DrawableOverrule
        Inherits Runtime.Overrule
        Public Overridable Function WorldDraw(ByVal Drawable As Object, ByVal Wd As WorldDraw) As Boolean
            Return True
        End Function
    End Class

End Namespace
