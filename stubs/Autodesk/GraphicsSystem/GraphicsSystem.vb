' Stand-in for the host's .NET API (Autodesk.AutoCAD.GraphicsSystem): graphics kernels, off-screen devices, models and views. Nothing is rendered.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD

    ''' <summary>An interned string: equal texts give the same object.</summary>
    Public NotInheritable Class UniqueString
        Private Shared ReadOnly Pool As New Dictionary(Of String, UniqueString)
        Public ReadOnly Property Value As String
        Private Sub New(ByVal Value As String)
            Me.Value = Value
        End Sub
        Public Shared Function Intern(ByVal Value As String) As UniqueString
            SyncLock Pool
                Dim U As UniqueString = Nothing
                If Not Pool.TryGetValue(Value, U) Then U = New UniqueString(Value) : Pool(Value) = U
                Return U
            End SyncLock
        End Function
        Public Overrides Function ToString() As String
            Return Value
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.GraphicsSystem

    ''' <summary>What a graphics kernel must be able to do.</summary>
    Public Class KernelDescriptor
        Public ReadOnly Property Requirements As New List(Of UniqueString)
        Public Sub addRequirement(ByVal Requirement As UniqueString)
            If Not Requirements.Contains(Requirement) Then Requirements.Add(Requirement)
        End Sub
    End Class

    Public Class GraphicsKernel
        Implements IDisposable
        Public ReadOnly Property Descriptor As KernelDescriptor
        Friend Sub New(ByVal Descriptor As KernelDescriptor)
            Me.Descriptor = Descriptor
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A document's graphics manager: makes devices, models and views.</summary>
    Public Class Manager
        Public ReadOnly Property Document As ApplicationServices.Document
        Friend Sub New(ByVal Doc As ApplicationServices.Document)
            Document = Doc
        End Sub
        Public Shared Function AcquireGraphicsKernel(ByVal Descriptor As KernelDescriptor) As GraphicsKernel
            Return New GraphicsKernel(Descriptor)
        End Function
        Public Function CreateAutoCADOffScreenDevice(ByVal Kernel As GraphicsKernel) As Device
            Return New Device(Kernel)
        End Function
        Public Function CreateAutoCADModel(ByVal Kernel As GraphicsKernel) As Model
            Return New Model(Kernel)
        End Function
        Public Function CreateAutoCADView(ByVal Kernel As GraphicsKernel, ByVal Drawable As Object) As View
            Dim V As New View(Kernel)
            If Drawable IsNot Nothing Then V.Drawables.Add(Drawable)
            Return V
        End Function
    End Class

    ''' <summary>A drawing target of the given size holding views.</summary>
    Public Class Device
        Implements IDisposable
        Public ReadOnly Property Kernel As GraphicsKernel
        Public ReadOnly Property Views As New List(Of View)
        Public ReadOnly Property Size As System.Drawing.Size
        Friend Sub New(ByVal Kernel As GraphicsKernel)
            Me.Kernel = Kernel
        End Sub
        Public Sub OnSize(ByVal Size As System.Drawing.Size)
            _Size = Size
        End Sub
        Public Function Add(ByVal View As View) As Boolean
            If Views.Contains(View) Then Return False
            Views.Add(View) : View.Device = Me
            Return True
        End Function
        Public Function [Erase](ByVal View As View) As Boolean
            If View IsNot Nothing AndAlso View.Device Is Me Then View.Device = Nothing
            Return Views.Remove(View)
        End Function
        ''' <summary>
        ''' This is an empty body in this stub, unlike the host, which redraws the device's views
        ''' here.
        ''' </summary>
        Public Sub Update()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Views.Clear()
        End Sub
    End Class

    Public Class Model
        Implements IDisposable
        Public ReadOnly Property Kernel As GraphicsKernel
        Friend Sub New(ByVal Kernel As GraphicsKernel)
            Me.Kernel = Kernel
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A view of drawables in a model: keeps its drawables and its window (centre and height) as zooms set them.</summary>
    Public Class View
        Implements IDisposable
        Public ReadOnly Property Kernel As GraphicsKernel
        Public Property Device As Device
        Public ReadOnly Property Drawables As New List(Of Object)
        Public Property Target As Point3d
        Public Property FieldHeight As Double = 1.0
        Public Property FieldWidth As Double = 1.0
        Friend Sub New(ByVal Kernel As GraphicsKernel)
            Me.Kernel = Kernel
        End Sub
        ''' <summary>
        ''' The model argument is ignored in this stub, which only lists the drawable in Drawables,
        ''' unlike the host, which adds the drawable to that model for drawing.
        ''' </summary>
        Public Function Add(ByVal Drawable As Object, ByVal Model As Model) As Boolean
            If Drawables.Contains(Drawable) Then Return False
            Drawables.Add(Drawable)
            Return True
        End Function
        Public Function [Erase](ByVal Drawable As Object) As Boolean
            Return Drawables.Remove(Drawable)
        End Function
        Public Sub EraseAll()
            Drawables.Clear()
        End Sub
        Public Sub ZoomExtents(ByVal MinPoint As Point3d, ByVal MaxPoint As Point3d)
            Target = New Point3d((MinPoint.X + MaxPoint.X) / 2, (MinPoint.Y + MaxPoint.Y) / 2, (MinPoint.Z + MaxPoint.Z) / 2)
            FieldWidth = MaxPoint.X - MinPoint.X
            FieldHeight = MaxPoint.Y - MinPoint.Y
        End Sub
        ''' <summary>A factor above 1 zooms in (the field shrinks), below 1 zooms out.</summary>
        Public Sub Zoom(ByVal Factor As Double)
            If Factor <= 0 Then Throw New ArgumentOutOfRangeException(NameOf(Factor))
            FieldWidth /= Factor : FieldHeight /= Factor
        End Sub
        ''' <summary>
        ''' Invalidate and Update have empty bodies in this stub, unlike the host, where they mark
        ''' the view for redraw and redraw it.
        ''' </summary>
        Public Sub Invalidate()
        End Sub
        Public Sub Update()
        End Sub
        ''' <summary>The view's picture of the rectangle: the stand-in renders nothing, so a blank (white) image of that size.</summary>
        Public Function GetSnapshot(ByVal Region As System.Drawing.Rectangle) As System.Drawing.Bitmap
            Dim Bmp As New System.Drawing.Bitmap(Math.Max(1, Region.Width), Math.Max(1, Region.Height))
            Using G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Bmp)
                G.Clear(System.Drawing.Color.White)
            End Using
            Return Bmp
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
            Drawables.Clear()
            If Device IsNot Nothing Then Device.Erase(Me)
        End Sub
    End Class

End Namespace
