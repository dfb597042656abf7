' Stand-in for the host's .NET API (Autodesk.AutoCAD.Internal and Internal.PropertyInspector): entity walking, editor state, the property palette's reader.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.AutoCAD.Internal

    Public NotInheritable Class Utils

        ''' <summary>The live entities of the active drawing's model space in handle order.</summary>
        Private Shared Function ModelSpaceIds() As List(Of ObjectId)
            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
            If Doc Is Nothing Then Return New List(Of ObjectId)
            Dim Ms As BlockTableRecord = CType(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database).GetObject(OpenMode.ForRead), BlockTableRecord)
            Return Ms.Cast(Of ObjectId)().OrderBy(Function(Id) Id.Handle.Value).ToList()
        End Function

        ''' <summary>The last entity of model space (the one made last), or ObjectId.Null in an empty drawing.</summary>
        Public Shared Function EntLast() As ObjectId
            Dim Ids As List(Of ObjectId) = ModelSpaceIds()
            Return If(Ids.Count = 0, ObjectId.Null, Ids(Ids.Count - 1))
        End Function

        ''' <summary>The entity after the given one in handle order (the first for ObjectId.Null), or ObjectId.Null after the last.</summary>
        Public Shared Function EntNext(ByVal Id As ObjectId) As ObjectId
            Dim After As Long = If(Id.IsNull, Long.MinValue, Id.Handle.Value)
            For Each Nxt As ObjectId In ModelSpaceIds()
                If Nxt.Handle.Value > After Then Return Nxt
            Next
            Return ObjectId.Null
        End Function

        ''' <summary>The stand-in has no block editor.</summary>
        Public Shared ReadOnly Property IsInBlockEditor As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>Shows the command prompt again; the stand-in's command line prints its own prompt when it reads the next line.</summary>
        Public Shared Sub PostCommandPrompt()
        End Sub

        ''' <summary>The stand-in's text window is its standard output, always shown.</summary>
        Public Shared Sub ShowHideTextWindow(ByVal Show As Boolean)
        End Sub

    End Class

    Public NotInheritable Class AcAeUtilities
        ''' <summary>The block open in the block editor: none in the stand-in.</summary>
        Public Shared Function GetBlockName() As String
            Return ""
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Internal.PropertyInspector

    ''' <summary>
    ''' An entry of the property palette. The stand-in's palette shows an object's public readable properties: the name is the
    ''' property's System.ComponentModel.DisplayName where it has one, the category its System.ComponentModel.Category, else "General".
    ''' </summary>
    Public MustInherit Class Collectable
        Implements IDisposable
        Public ReadOnly Property Name As String
        Protected Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class CollectionVector
        Implements IDisposable
        Private ReadOnly Items As New List(Of Collectable)
        Friend Sub New(ByVal Items As IEnumerable(Of Collectable))
            Me.Items.AddRange(Items)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Function Item(ByVal Index As Integer) As Collectable
            Return Items(Index)
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class CategoryCollectable
        Inherits Collectable
        Public ReadOnly Property Properties As CollectionVector
        Friend Sub New(ByVal Name As String, ByVal Props As IEnumerable(Of PropertyCollectable))
            MyBase.New(Name)
            Properties = New CollectionVector(Props)
        End Sub
    End Class

    Public Class PropertyCollectable
        Inherits Collectable
        Private ReadOnly Prop As Reflection.PropertyInfo
        Friend Sub New(ByVal Name As String, ByVal Prop As Reflection.PropertyInfo)
            MyBase.New(Name)
            Me.Prop = Prop
        End Sub
        ''' <summary>Reads the property of the object behind the IUnknown pointer (from GetIUnknownFromObjectId).</summary>
        Public Function GetValue(ByVal Unknown As IntPtr, ByRef Value As Object) As Boolean
            If Unknown = IntPtr.Zero Then Return False
            Dim Obj As Object = Marshal.GetObjectForIUnknown(Unknown)
            If Obj Is Nothing OrElse Not Prop.DeclaringType.IsInstanceOfType(Obj) Then Return False
            Try
                Value = Prop.GetValue(Obj)
                Return True
            Catch Ex As Reflection.TargetInvocationException
                Return False
            End Try
        End Function
    End Class

    Public NotInheritable Class ObjectPropertyManagerPropertyUtility
        ''' <summary>An IUnknown pointer (reference counted; the caller releases it) of the object the id refers to.</summary>
        Public Shared Function GetIUnknownFromObjectId(ByVal Id As ObjectId) As IntPtr
            If Id.IsNull OrElse Id.IsErased Then Return IntPtr.Zero
            Return Marshal.GetIUnknownForObject(Id.GetObject(OpenMode.ForRead))
        End Function
    End Class

    Public NotInheritable Class ObjectPropertyManagerProperties
        ''' <summary>The object's palette entries by category, in the order the categories first appear.</summary>
        Public Shared Function GetProperties(ByVal Id As ObjectId, ByVal IsExtended As Boolean, ByVal IncludeChildren As Boolean) As CollectionVector
            If Id.IsNull Then Return New CollectionVector(New Collectable() {})
            Dim Obj As DBObject = Id.GetObject(OpenMode.ForRead)
            Dim Cats As New List(Of KeyValuePair(Of String, List(Of PropertyCollectable)))
            For Each Pi As Reflection.PropertyInfo In Obj.GetType().GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
                If Not Pi.CanRead OrElse Pi.GetIndexParameters().Length > 0 Then Continue For
                Dim Disp As ComponentModel.DisplayNameAttribute = CType(Attribute.GetCustomAttribute(Pi, GetType(ComponentModel.DisplayNameAttribute)), ComponentModel.DisplayNameAttribute)
                Dim Cat As ComponentModel.CategoryAttribute = CType(Attribute.GetCustomAttribute(Pi, GetType(ComponentModel.CategoryAttribute)), ComponentModel.CategoryAttribute)
                Dim CatName As String = If(Cat Is Nothing, "General", Cat.Category)
                Dim Idx As Integer = Cats.FindIndex(Function(C) C.Key = CatName)
                If Idx < 0 Then Cats.Add(New KeyValuePair(Of String, List(Of PropertyCollectable))(CatName, New List(Of PropertyCollectable))) : Idx = Cats.Count - 1
                Cats(Idx).Value.Add(New PropertyCollectable(If(Disp Is Nothing, Pi.Name, Disp.DisplayName), Pi))
            Next
            Return New CollectionVector(Cats.Select(Function(C) CType(New CategoryCollectable(C.Key, C.Value), Collectable)))
        End Function
    End Class

End Namespace
