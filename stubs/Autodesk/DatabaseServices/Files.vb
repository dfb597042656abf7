' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): drawing files in the stand-in's own plain text format.
'
' The format (one writer and one reader for every class, by reflection over the objects' fields):
'   TORNETIX-DRAWING 1
'   DATABASE
'     Clayer = 1A                 (database fields; object references as hex handles, 0 for none)
'   OBJECT 1F Autodesk.AutoCAD.DatabaseServices.Line 1A    (handle, class, owner handle)
'     StartPoint = 0,0,0
'     Layer = "0"
'     Entities[] = 20             (one line per list item, in order)
' Strings are quoted with \" \\ \n escapes; numbers are invariant; enums by name; points x,y[,z];
' other structures and plain classes as {Field = value; ...}; values of type Object as Type:value.
Imports System.Reflection
Imports System.Globalization
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum DwgVersion
        Current = 0
        Newest = 0
        AC1015 = 23
        AC1018 = 25
        AC1021 = 27
        AC1024 = 31
        AC1027 = 33
        AC1032 = 36
    End Enum

    Partial Public Class Database
        ''' <summary>
        ''' Version is ignored and the file is written in this stub's own plain text format, unlike
        ''' the host's SaveAs, which writes a DWG file of the requested version.
        ''' </summary>
        Public Sub SaveAs(ByVal FileName As String, ByVal Version As DwgVersion)
            DrawingFile.Write(Me, FileName)
            Me.Filename = FileName
        End Sub
        ''' <summary>
        ''' Mode, AllowCPConversion and Password are ignored. Only files in this stub's own text
        ''' format can be read, whereas the host's ReadDwgFile reads DWG files.
        ''' </summary>
        Public Sub ReadDwgFile(ByVal FileName As String, ByVal Mode As IO.FileShare, ByVal AllowCPConversion As Boolean, ByVal Password As String)
            If Not IO.File.Exists(FileName) Then Throw New Runtime.Exception(Runtime.ErrorStatus.FileNotFound, FileName)
            DrawingFile.Read(Me, FileName)
            Me.Filename = FileName
        End Sub
        ''' <summary>
        ''' Precision and Version are ignored and the output is this stub's text format, not the DXF
        ''' file the host's DxfOut writes.
        ''' </summary>
        Public Sub DxfOut(ByVal FileName As String, ByVal Precision As Integer, ByVal Version As DwgVersion)
            DrawingFile.Write(Me, FileName)
        End Sub
        ''' <summary>
        ''' LogFilename is ignored and the input must be in this stub's text format, whereas the
        ''' host's DxfIn reads DXF files.
        ''' </summary>
        Public Sub DxfIn(ByVal FileName As String, ByVal LogFilename As String)
            If Not IO.File.Exists(FileName) Then Throw New Runtime.Exception(Runtime.ErrorStatus.FileNotFound, FileName)
            DrawingFile.Read(Me, FileName)
        End Sub
    End Class

    ''' <summary>Stand-in's own: the generic writer and reader of drawing files.</summary>
    Friend NotInheritable Class DrawingFile
        Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Private Shared ReadOnly Skip As String() = {"Db", "HandleValue", "Owner", "ErasedFlag", "OpenedForWrite", "Slot"}

        ''' <summary>The fields written for a type: its own and its bases', minus the bookkeeping ones and those marked NoFile.</summary>
        Private Shared Function Fields(ByVal T As Type) As List(Of FieldInfo)
            Dim Lst As New List(Of FieldInfo)
            While T IsNot Nothing AndAlso T IsNot GetType(Object) AndAlso T IsNot GetType(ValueType)
                For Each F As FieldInfo In T.GetFields(Flags)
                    If Skip.Contains(F.Name) OrElse F.IsInitOnly AndAlso Not F.FieldType.IsValueType AndAlso Not F.Name.StartsWith("_") Then Continue For
                    If F.GetCustomAttribute(Of System.Runtime.CompilerServices.CompilerGeneratedAttribute)() IsNot Nothing AndAlso Not F.Name.StartsWith("_") Then Continue For
                    If GetType([Delegate]).IsAssignableFrom(F.FieldType) Then Continue For
                    Dim Pn As String = FieldName(F)
                    Dim Pr As PropertyInfo = F.DeclaringType.GetProperty(Pn, Flags)
                    If Pr IsNot Nothing AndAlso Pr.GetCustomAttribute(Of NoFileAttribute)() IsNot Nothing Then Continue For
                    If Not Supported(F.FieldType) Then Continue For
                    Lst.Add(F)
                Next
                T = T.BaseType
            End While
            Return Lst
        End Function

        Private Shared Function FieldName(ByVal F As FieldInfo) As String
            Return If(F.Name.StartsWith("_"), F.Name.Substring(1), F.Name)
        End Function

        Private Shared Function ListItemType(ByVal T As Type) As Type
            If T.IsGenericType AndAlso T.GetGenericTypeDefinition() Is GetType(StateList(Of )) Then Return T.GetGenericArguments()(0)
            Return Nothing
        End Function

        Private Shared Function Supported(ByVal T As Type) As Boolean
            Dim It As Type = ListItemType(T)
            If It IsNot Nothing Then Return Supported(It)
            If T.IsPrimitive OrElse T.IsEnum OrElse T Is GetType(String) OrElse T Is GetType(Object) OrElse T Is GetType(ObjectId) OrElse T Is GetType(Colors.Color) Then Return True
            If GetType(DBObject).IsAssignableFrom(T) Then Return True
            If T Is GetType(Point3d) OrElse T Is GetType(Point2d) OrElse T Is GetType(Vector3d) OrElse T Is GetType(Vector2d) OrElse T Is GetType(Double()) Then Return True
            If T.Namespace IsNot Nothing AndAlso T.Namespace.StartsWith("Autodesk") AndAlso (T.IsValueType OrElse T.GetConstructor(Flags, Nothing, Type.EmptyTypes, Nothing) IsNot Nothing) Then Return True
            Return False
        End Function

        ' ---------------------------------------------------------------- writing

        Friend Shared Sub Write(ByVal Db As Database, ByVal FileName As String)
            Dim Sb As New Text.StringBuilder()
            Sb.AppendLine("TORNETIX-DRAWING 1")
            Sb.AppendLine("DATABASE")
            WriteFields(Sb, Db)
            For Each Obj As DBObject In Db.Objects.Values
                If Obj.IsErased Then Continue For
                Sb.AppendLine("OBJECT " & Obj.HandleValue.ToString("X") & " " & Obj.GetType().FullName & " " & If(Obj.Owner Is Nothing, "0", Obj.Owner.HandleValue.ToString("X")))
                WriteFields(Sb, Obj)
            Next
            IO.File.WriteAllText(FileName, Sb.ToString())
        End Sub

        Private Shared Sub WriteFields(ByVal Sb As Text.StringBuilder, ByVal Obj As Object)
            For Each F As FieldInfo In Fields(Obj.GetType())
                Dim V As Object = F.GetValue(Obj)
                Dim It As Type = ListItemType(F.FieldType)
                If It IsNot Nothing Then
                    For Each Item As Object In CType(V, IEnumerable)
                        If TypeOf Item Is DBObject AndAlso DirectCast(Item, DBObject).IsErased Then Continue For
                        Sb.AppendLine("  " & FieldName(F) & "[] = " & Encode(Item, It))
                    Next
                Else
                    Sb.AppendLine("  " & FieldName(F) & " = " & Encode(V, F.FieldType))
                End If
            Next
        End Sub

        Private Shared Function D(ByVal X As Double) As String
            Return X.ToString("R", Inv)
        End Function

        Private Shared Function Encode(ByVal V As Object, ByVal T As Type) As String
            If T Is GetType(Object) Then
                If V Is Nothing Then Return "Nothing"
                Return V.GetType().FullName & ":" & Encode(V, V.GetType())
            End If
            If T Is GetType(String) Then
                If V Is Nothing Then Return "Nothing"
                Return """" & CStr(V).Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t") & """"
            End If
            If T.IsEnum Then Return V.ToString()
            If T Is GetType(Double) Then Return D(CDbl(V))
            If T Is GetType(Single) Then Return CSng(V).ToString("R", Inv)
            If T.IsPrimitive Then Return Convert.ToString(V, Inv)
            If T Is GetType(ObjectId) Then Return DirectCast(V, ObjectId).Handle.Value.ToString("X")
            If GetType(DBObject).IsAssignableFrom(T) Then Return If(V Is Nothing, "0", DirectCast(V, DBObject).HandleValue.ToString("X"))
            If T Is GetType(Colors.Color) Then Return If(V Is Nothing, "Nothing", V.ToString())
            If T Is GetType(Point3d) Then Dim P As Point3d = CType(V, Point3d) : Return D(P.X) & "," & D(P.Y) & "," & D(P.Z)
            If T Is GetType(Vector3d) Then Dim P As Vector3d = CType(V, Vector3d) : Return D(P.X) & "," & D(P.Y) & "," & D(P.Z)
            If T Is GetType(Point2d) Then Dim P As Point2d = CType(V, Point2d) : Return D(P.X) & "," & D(P.Y)
            If T Is GetType(Vector2d) Then Dim P As Vector2d = CType(V, Vector2d) : Return D(P.X) & "," & D(P.Y)
            If T Is GetType(Double()) Then Return If(V Is Nothing, "Nothing", "[" & String.Join(",", CType(V, Double()).Select(Function(X) D(X))) & "]")
            If V Is Nothing Then Return "Nothing"
            Dim Parts As New List(Of String)
            For Each F As FieldInfo In Fields(T)
                If ListItemType(F.FieldType) IsNot Nothing Then Continue For
                Parts.Add(FieldName(F) & " = " & Encode(F.GetValue(V), F.FieldType))
            Next
            Return "{" & String.Join("; ", Parts) & "}"
        End Function

        ' ---------------------------------------------------------------- reading

        Friend Shared Sub Read(ByVal Db As Database, ByVal FileName As String)
            Dim Lines As String() = IO.File.ReadAllLines(FileName)
            If Lines.Length = 0 OrElse Not Lines(0).StartsWith("TORNETIX-DRAWING") Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "not a drawing of the stand-in: " & FileName)
            ' First pass: make every object with its handle.
            Dim Made As New Dictionary(Of Long, DBObject)
            Dim Owners As New Dictionary(Of DBObject, Long)
            Dim Asm As Assembly = GetType(DBObject).Assembly
            For Each Ln As String In Lines
                If Not Ln.StartsWith("OBJECT ") Then Continue For
                Dim P As String() = Ln.Split(" "c)
                Dim T As Type = Asm.GetType(P(2), True)
                Dim Obj As DBObject = CType(Activator.CreateInstance(T, True), DBObject)
                Obj.HandleValue = Long.Parse(P(1), NumberStyles.HexNumber)
                Made(Obj.HandleValue) = Obj
                Owners(Obj) = Long.Parse(P(3), NumberStyles.HexNumber)
            Next
            ' The database takes the new objects in place of its own.
            Db.Objects.Clear()
            Dim MaxH As Long = 0
            For Each Kv In Made
                Kv.Value.Db = Db
                Db.Objects(Kv.Key) = Kv.Value
                MaxH = Math.Max(MaxH, Kv.Key)
            Next
            For Each Kv In Owners
                If Kv.Value <> 0 Then Kv.Key.Owner = Made(Kv.Value)
            Next
            ' Second pass: the fields.
            Dim Cur As Object = Nothing
            Dim Cleared As New HashSet(Of String)
            For Each Ln As String In Lines.Skip(1)
                If Ln.Trim() = "" OrElse Ln.TrimStart().StartsWith("'") Then Continue For
                If Ln = "DATABASE" Then Cur = Db : Cleared.Clear() : Continue For
                If Ln.StartsWith("OBJECT ") Then Cur = Made(Long.Parse(Ln.Split(" "c)(1), NumberStyles.HexNumber)) : Cleared.Clear() : Continue For
                Dim Eq As Integer = Ln.IndexOf("="c)
                Dim Name As String = Ln.Substring(0, Eq).Trim()
                Dim Txt As String = Ln.Substring(Eq + 1).Trim()
                Dim IsItem As Boolean = Name.EndsWith("[]")
                If IsItem Then Name = Name.Substring(0, Name.Length - 2)
                Dim F As FieldInfo = Fields(Cur.GetType()).FirstOrDefault(Function(X) FieldName(X).Equals(Name, StringComparison.OrdinalIgnoreCase))
                If F Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "unknown field " & Name & " of " & Cur.GetType().Name)
                If IsItem Then
                    Dim L As IList = CType(F.GetValue(Cur), IList)
                    If Cleared.Add(Name) Then L.Clear()
                    L.Add(Decode(Txt, ListItemType(F.FieldType), Made))
                Else
                    F.SetValue(Cur, Decode(Txt, F.FieldType, Made))
                End If
            Next
            Db.NextHandle = Math.Max(Db.NextHandle, MaxH + 1)
        End Sub

        Private Shared Function Decode(ByVal Txt As String, ByVal T As Type, ByVal Made As Dictionary(Of Long, DBObject)) As Object
            Txt = Txt.Trim()
            If Txt = "Nothing" AndAlso Not T.IsValueType Then Return Nothing
            If T Is GetType(Object) Then
                Dim C As Integer = Txt.IndexOf(":"c)
                Dim Vt As Type = Type.GetType(Txt.Substring(0, C))
                If Vt Is Nothing Then Vt = GetType(DBObject).Assembly.GetType(Txt.Substring(0, C), True)
                Return Decode(Txt.Substring(C + 1), Vt, Made)
            End If
            If T Is GetType(String) Then Return Unquote(Txt)
            If T.IsEnum Then Return [Enum].Parse(T, Txt, True)
            If T.IsPrimitive Then Return Convert.ChangeType(Txt, T, Inv)
            If T Is GetType(ObjectId) Then
                Dim H As Long = Long.Parse(Txt, NumberStyles.HexNumber)
                Return If(H = 0 OrElse Not Made.ContainsKey(H), ObjectId.Null, New ObjectId(Made(H)))
            End If
            If GetType(DBObject).IsAssignableFrom(T) Then
                Dim H As Long = Long.Parse(Txt, NumberStyles.HexNumber)
                Return If(H = 0 OrElse Not Made.ContainsKey(H), Nothing, Made(H))
            End If
            If T Is GetType(Colors.Color) Then Return Colors.Color.Parse(Txt)
            Dim N As Double() = Nothing
            If T Is GetType(Point3d) OrElse T Is GetType(Vector3d) OrElse T Is GetType(Point2d) OrElse T Is GetType(Vector2d) Then
                N = Txt.Split(","c).Select(Function(X) Double.Parse(X.Trim(), Inv)).ToArray()
                If T Is GetType(Point3d) Then Return New Point3d(N(0), N(1), If(N.Length > 2, N(2), 0))
                If T Is GetType(Vector3d) Then Return New Vector3d(N(0), N(1), If(N.Length > 2, N(2), 0))
                If T Is GetType(Point2d) Then Return New Point2d(N(0), N(1))
                Return New Vector2d(N(0), N(1))
            End If
            If T Is GetType(Double()) Then
                Dim Inner As String = Txt.Trim("["c, "]"c)
                If Inner.Trim() = "" Then Return New Double() {}
                Return Inner.Split(","c).Select(Function(X) Double.Parse(X.Trim(), Inv)).ToArray()
            End If
            ' A structure or plain class: {Field = value; ...}
            ' Held as ValueType so that Visual Basic does not copy a boxed structure before each SetValue.
            Dim Obj As ValueType = Nothing, Cls As Object = Nothing
            If T.IsValueType Then Obj = CType(Activator.CreateInstance(T, True), ValueType) Else Cls = Activator.CreateInstance(T, True)
            Dim Fs As List(Of FieldInfo) = Fields(T)
            For Each Part As String In SplitTop(Txt.Substring(1, Txt.Length - 2))
                Dim Eq As Integer = Part.IndexOf("="c)
                If Eq < 0 Then Continue For
                Dim Nm As String = Part.Substring(0, Eq).Trim()
                Dim F As FieldInfo = Fs.FirstOrDefault(Function(X) FieldName(X).Equals(Nm, StringComparison.OrdinalIgnoreCase))
                If F Is Nothing Then Continue For
                If Obj IsNot Nothing Then F.SetValue(Obj, Decode(Part.Substring(Eq + 1), F.FieldType, Made)) Else F.SetValue(Cls, Decode(Part.Substring(Eq + 1), F.FieldType, Made))
            Next
            Return If(Obj IsNot Nothing, CObj(Obj), Cls)
        End Function

        ''' <summary>Splits at semicolons outside quotes and braces.</summary>
        Private Shared Function SplitTop(ByVal Txt As String) As List(Of String)
            Dim Res As New List(Of String)
            Dim Depth As Integer = 0, InQ As Boolean = False, Start As Integer = 0
            For I As Integer = 0 To Txt.Length - 1
                Dim C As Char = Txt(I)
                If InQ Then
                    If C = "\"c Then
                        I += 1
                    ElseIf C = """"c Then
                        InQ = False
                    End If
                ElseIf C = """"c Then
                    InQ = True
                ElseIf C = "{"c Then
                    Depth += 1
                ElseIf C = "}"c Then
                    Depth -= 1
                ElseIf C = ";"c AndAlso Depth = 0 Then
                    Res.Add(Txt.Substring(Start, I - Start)) : Start = I + 1
                End If
            Next
            If Start < Txt.Length Then Res.Add(Txt.Substring(Start))
            Return Res
        End Function

        Private Shared Function Unquote(ByVal Txt As String) As String
            If Not Txt.StartsWith("""") Then Return Txt
            Dim Sb As New Text.StringBuilder()
            For I As Integer = 1 To Txt.Length - 2
                Dim C As Char = Txt(I)
                If C = "\"c AndAlso I < Txt.Length - 2 Then
                    I += 1
                    Select Case Txt(I)
                        Case "n"c : Sb.Append(vbLf)
                        Case "r"c : Sb.Append(vbCr)
                        Case "t"c : Sb.Append(vbTab)
                        Case Else : Sb.Append(Txt(I))
                    End Select
                Else
                    Sb.Append(C)
                End If
            Next
            Return Sb.ToString()
        End Function
    End Class

End Namespace
