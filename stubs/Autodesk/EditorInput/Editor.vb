' Stand-in for the host's .NET API (Autodesk.AutoCAD.EditorInput): the command line, its prompts and selections.
Imports System.Globalization
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn

Namespace Autodesk.AutoCAD.EditorInput

    ''' <summary>
    ''' Each prompt prints its message (with keywords and default as the host shows them) and takes the next line of HostIO:
    ''' empty = Enter; *Cancel* or end of input = Cancel; a keyword (or its unique start); a point x,y[,z] (or @dx,dy[,dz]);
    ''' an entity: its handle in hex, optionally followed by the picked point; a selection: handles separated by spaces, or ALL;
    ''' 'NAME runs that command transparently and prompts again. Invalid input gives a message and the prompt again.
    ''' </summary>
    Partial Public Class Editor
        Public ReadOnly Property Document As Document
        Private ImpliedIds As ObjectId() = {}
        Private ForcedPick As Boolean

        ''' <summary>Stand-in's own: set when a prompt was cancelled, so the host can raise CommandCancelled.</summary>
        Friend Shared CancelSeen As Boolean

        Public Event PointMonitor As PointMonitorEventHandler

        Friend Sub New(ByVal Doc As Document)
            Document = Doc
        End Sub

        Public Property CurrentUserCoordinateSystem As Matrix3d = Matrix3d.Identity

        Public Sub WriteMessage(ByVal Message As String, ParamArray Parameter As Object())
            HostIO.Write(If(Parameter Is Nothing OrElse Parameter.Length = 0, Message, String.Format(Message, Parameter)))
        End Sub

        ' ---- what the host draws: nothing visible in the stand-in ----
        Public Sub Regen()
        End Sub
        ''' <summary>
        ''' Empty in this stub, so nothing is redrawn; in AutoCAD it refreshes the drawing window
        ''' with changes not yet shown.
        ''' </summary>
        Public Sub UpdateScreen()
        End Sub
        ''' <summary>
        ''' Empty in this stub; in AutoCAD it updates the tiled viewports from the viewport settings
        ''' held in the database.
        ''' </summary>
        Public Sub UpdateTiledViewportsFromDatabase()
        End Sub
        ''' <summary>
        ''' Empty in this stub, so no temporary vector appears; in AutoCAD it draws one on screen
        ''' until the next redraw.
        ''' </summary>
        Public Sub DrawVector(ByVal From As Point3d, ByVal [To] As Point3d, ByVal Color As Integer, ByVal Highlighted As Boolean)
        End Sub
        Public Sub TurnForcedPickOn()
            ' Only this flag is set, and no prompt in this stub reads it, so picking works the
            ' same either way; in AutoCAD forced pick keeps the pickbox cursor on during the
            ' prompts that follow.
            ForcedPick = True
        End Sub
        Public Sub TurnForcedPickOff()
            ForcedPick = False
        End Sub
        ''' <summary>
        ''' Object snap at a point: of the curves and points within the aperture (as PickedAt), the snap point of the named modes
        ''' (_END, _MID, _CEN, _NOD, _NEA; END and MID by segment of a polyline) nearest the input. No object there: the point stays.
        ''' </summary>
        Public Function Snap(ByVal SnapMode As String, ByVal Input As Point3d) As Point3d
            Dim Modes As String() = SnapMode.ToUpperInvariant().Replace("_", "").Split(","c).Select(Function(M) M.Trim()).ToArray()
            Dim Best As Point3d = Input, BestDis As Double = Double.MaxValue
            Using Tr As Transaction = Document.Database.TransactionManager.StartTransaction()
                For Each Pth As FullSubentityPath In PickedAt(Input)
                    Dim Ent As Entity = CType(Tr.GetObject(Pth.GetObjectIds()(0), OpenMode.ForRead), Entity)
                    Dim Cands As New List(Of Point3d)
                    Dim Crv As Curve = TryCast(Ent, Curve)
                    If Crv IsNot Nothing Then Try : Dim S As Point3d = Crv.StartPoint : Catch Ex As System.Exception : Crv = Nothing : End Try ' a Civil curve without a path (COGO point): no snap
                    If Crv IsNot Nothing Then
                        Dim Last As Integer = CInt(Math.Ceiling(Crv.EndParam - 0.000000001))
                        Dim Segs As Boolean = TypeOf Crv Is Polyline OrElse TypeOf Crv Is Polyline2d OrElse TypeOf Crv Is Polyline3d
                        If Modes.Contains("END") Then
                            Cands.Add(Crv.StartPoint) : Cands.Add(Crv.EndPoint)
                            If Segs Then
                                For I As Integer = 1 To Last - 1
                                    Cands.Add(Crv.GetPointAtParameter(I))
                                Next
                            End If
                        End If
                        If Modes.Contains("MID") Then
                            If Segs Then
                                For I As Integer = 0 To Last - 1
                                    Cands.Add(Crv.GetPointAtParameter(Math.Min(I + 0.5, Crv.EndParam)))
                                Next
                            ElseIf Not Crv.Closed Then
                                Cands.Add(Crv.GetPointAtDist(Crv.GetDistanceAtParameter(Crv.EndParam) / 2))
                            End If
                        End If
                        If Modes.Contains("CEN") Then
                            If TypeOf Crv Is Arc Then Cands.Add(CType(Crv, Arc).Center)
                            If TypeOf Crv Is Circle Then Cands.Add(CType(Crv, Circle).Center)
                        End If
                        If Modes.Contains("NEA") Then Cands.Add(Crv.GetClosestPointTo(Input, False))
                    ElseIf TypeOf Ent Is DBPoint AndAlso Modes.Contains("NOD") Then
                        Cands.Add(CType(Ent, DBPoint).Position)
                    End If
                    For Each Q As Point3d In Cands
                        Dim D As Double = New Point2d(Q.X, Q.Y).GetDistanceTo(New Point2d(Input.X, Input.Y))
                        If D < BestDis Then BestDis = D : Best = Q
                    Next
                Next
                Tr.Commit()
            End Using
            Return Best
        End Function

        ''' <summary>Stand-in's own: raises PointMonitor for a cursor position (the stand-in moves no cursor by itself).</summary>
        Public Sub MoveCursor(ByVal RawPoint As Point3d)
            RaiseEvent PointMonitor(Me, New PointMonitorEventArgs(New InputPointContext(RawPoint, PickedAt(RawPoint))))
        End Sub

        ' ---- reading the command line ----

        ''' <summary>Stand-in's own: one line for a prompt; Nothing for Cancel. 'NAME runs a command transparently, then prompts again.</summary>
        Friend Shared Function ReadLine(ByVal Prompt As String) As String
            Do
                Dim Line As String = HostIO.Ask(Prompt)
                If Line Is Nothing OrElse String.Equals(Line.Trim(), "*Cancel*", StringComparison.OrdinalIgnoreCase) Then
                    CancelSeen = True
                    HostIO.Write("*Cancel*" & vbLf)
                    Return Nothing
                End If
                Dim T As String = Line.Trim()
                If T.StartsWith("'") AndAlso T.Length > 1 Then
                    If CommandRunner.RunTransparent(T.Substring(1)) Then Continue Do
                End If
                Return Line
            Loop
        End Function

        Friend Shared Function FormatNumber(ByVal D As Double) As String
            Dim Prec As Integer = 4
            Try
                Prec = CInt(Application.GetSystemVariable("LUPREC"))
            Catch Ex As System.Exception
            End Try
            Return D.ToString("F" & Prec, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function TryNumber(ByVal Text As String, ByRef Value As Double) As Boolean
            Return Double.TryParse(Text.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, Value)
        End Function

        Private Shared Function LastPoint() As Point3d
            Try
                Return CType(Application.GetSystemVariable("LASTPOINT"), Point3d)
            Catch Ex As System.Exception
                Return Point3d.Origin
            End Try
        End Function

        ''' <summary>Stand-in's own: a typed point x,y[,z] or @dx,dy[,dz] (relative to the base, else the last point).</summary>
        Friend Shared Function TryPoint(ByVal Text As String, ByVal HasBase As Boolean, ByVal Base As Point3d, ByRef Value As Point3d) As Boolean
            Dim T As String = Text.Trim()
            Dim Rel As Boolean = T.StartsWith("@")
            If Rel Then T = T.Substring(1)
            Dim Parts As String() = T.Split(","c)
            If Parts.Length < 2 OrElse Parts.Length > 3 Then Return False
            Dim X, Y, Z As Double
            If Not TryNumber(Parts(0), X) OrElse Not TryNumber(Parts(1), Y) Then Return False
            If Parts.Length = 3 AndAlso Not TryNumber(Parts(2), Z) Then Return False
            If Rel Then
                Dim B As Point3d = If(HasBase, Base, LastPoint())
                Value = New Point3d(B.X + X, B.Y + Y, B.Z + Z)
            Else
                Value = New Point3d(X, Y, Z)
            End If
            Return True
        End Function

        Private Shared Sub Remember(ByVal P As Point3d)
            Application.SysVars("LASTPOINT") = P
        End Sub

        ' ---- prompts ----

        Public Function GetKeywords(ByVal Message As String, ParamArray GlobalKeywords As String()) As PromptResult
            Dim Opt As New PromptKeywordOptions(Message)
            For Each K As String In GlobalKeywords
                Opt.Keywords.Add(K)
            Next
            Return GetKeywords(Opt)
        End Function

        Public Function GetKeywords(ByVal Options As PromptKeywordOptions) As PromptResult
            Do
                Dim Line As String = ReadLine(Options.Display())
                If Line Is Nothing Then Return New PromptResult(PromptStatus.Cancel, "")
                Dim T As String = Line.Trim()
                If T = "" Then
                    If Options.Keywords.Default <> "" Then Return New PromptResult(PromptStatus.OK, GlobalOf(Options.Keywords, Options.Keywords.Default))
                    If Options.AllowNone Then Return New PromptResult(PromptStatus.None, "")
                    HostIO.Write("Invalid option keyword." & vbLf)
                    Continue Do
                End If
                Dim K As Keyword = Options.Keywords.Match(T)
                If K IsNot Nothing Then Return New PromptResult(PromptStatus.OK, K.GlobalName)
                If Options.AllowArbitraryInput Then Return New PromptResult(PromptStatus.OK, T)
                HostIO.Write("Invalid option keyword." & vbLf)
            Loop
        End Function

        Private Shared Function GlobalOf(ByVal Kws As KeywordCollection, ByVal Name As String) As String
            Dim K As Keyword = Kws.Match(Name)
            Return If(K Is Nothing, Name, K.GlobalName)
        End Function

        Public Function GetDouble(ByVal Message As String) As PromptDoubleResult
            Return GetDouble(New PromptDoubleOptions(Message))
        End Function

        Public Function GetDouble(ByVal Options As PromptDoubleOptions) As PromptDoubleResult
            Return ReadReal(Options, Function(T As String, ByRef D As Double) TryNumber(T, D))
        End Function

        Public Function GetDistance(ByVal Message As String) As PromptDoubleResult
            Return GetDistance(New PromptDistanceOptions(Message))
        End Function

        ''' <summary>A number, or a point: the distance from the base point (else from a second point asked for).</summary>
        Public Function GetDistance(ByVal Options As PromptDistanceOptions) As PromptDoubleResult
            Return ReadReal(Options, Function(T As String, ByRef D As Double)
                                         If TryNumber(T, D) Then Return True
                                         Dim P1 As Point3d
                                         If Not TryPoint(T, Options.UseBasePoint, Options.BasePoint, P1) Then Return False
                                         Dim P0 As Point3d = Options.BasePoint
                                         If Not Options.UseBasePoint Then
                                             Dim Second As PromptPointResult = GetPoint(New PromptPointOptions("Specify second point:") With {.BasePoint = P1, .UseBasePoint = True})
                                             If Second.Status <> PromptStatus.OK Then Return False
                                             P0 = P1 : P1 = Second.Value
                                         End If
                                         D = If(Options.Only2d, Math.Sqrt((P1.X - P0.X) ^ 2 + (P1.Y - P0.Y) ^ 2), P0.DistanceTo(P1))
                                         Return True
                                     End Function)
        End Function

        Public Function GetAngle(ByVal Message As String) As PromptDoubleResult
            Return GetAngle(New PromptAngleOptions(Message))
        End Function

        ''' <summary>An angle typed in degrees, or a point: the direction from the base point; the result is in radians.</summary>
        Public Function GetAngle(ByVal Options As PromptAngleOptions) As PromptDoubleResult
            Return ReadReal(Options, Function(T As String, ByRef D As Double)
                                         ' A typed number is always read as degrees here, whatever
                                         ' AUNITS holds; AutoCAD reads a typed angle in the
                                         ' drawing's current angle units.
                                         If TryNumber(T, D) Then D = D * Math.PI / 180.0 : Return True
                                         Dim P1 As Point3d
                                         If Not TryPoint(T, Options.UseBasePoint, Options.BasePoint, P1) Then Return False
                                         Dim P0 As Point3d = Options.BasePoint
                                         If Not Options.UseBasePoint Then
                                             Dim Second As PromptPointResult = GetPoint(New PromptPointOptions("Specify second point:") With {.BasePoint = P1, .UseBasePoint = True})
                                             If Second.Status <> PromptStatus.OK Then Return False
                                             P0 = P1 : P1 = Second.Value
                                         End If
                                         D = Math.Atan2(P1.Y - P0.Y, P1.X - P0.X)
                                         If D < 0 Then D += 2 * Math.PI
                                         Return True
                                     End Function)
        End Function

        Private Delegate Function RealParser(ByVal Text As String, ByRef Value As Double) As Boolean

        Private Function ReadReal(ByVal Options As PromptDoubleOptions, ByVal Parse As RealParser) As PromptDoubleResult
            Do
                Dim Line As String = ReadLine(Options.Display())
                If Line Is Nothing Then Return New PromptDoubleResult(PromptStatus.Cancel, "", 0)
                Dim T As String = Line.Trim()
                If T = "" Then
                    If Options.UseDefaultValue Then Return New PromptDoubleResult(PromptStatus.OK, "", Options.DefaultValue)
                    If Options.AllowNone Then Return New PromptDoubleResult(PromptStatus.None, "", 0)
                    HostIO.Write("Requires numeric value." & vbLf)
                    Continue Do
                End If
                Dim D As Double
                If Parse(T, D) Then
                    If Not Options.AllowZero AndAlso D = 0 Then
                        HostIO.Write(If(Options.AllowNegative, "Requires a nonzero value.", "Value must be positive and nonzero.") & vbLf)
                    ElseIf Not Options.AllowNegative AndAlso D < 0 Then
                        HostIO.Write(If(Options.AllowZero, "Value must be positive.", "Value must be positive and nonzero.") & vbLf)
                    Else
                        Return New PromptDoubleResult(PromptStatus.OK, "", D)
                    End If
                    Continue Do
                End If
                Dim K As Keyword = Options.Keywords.Match(T)
                If K IsNot Nothing Then Return New PromptDoubleResult(PromptStatus.Keyword, K.GlobalName, 0)
                If Options.AllowArbitraryInput Then Return New PromptDoubleResult(PromptStatus.Keyword, T, 0)
                HostIO.Write(If(Options.Keywords.Count > 0, "Requires numeric value or option keyword.", "Requires numeric value.") & vbLf)
            Loop
        End Function

        Public Function GetInteger(ByVal Message As String) As PromptIntegerResult
            Return GetInteger(New PromptIntegerOptions(Message))
        End Function

        Public Function GetInteger(ByVal Options As PromptIntegerOptions) As PromptIntegerResult
            Do
                Dim Line As String = ReadLine(Options.Display())
                If Line Is Nothing Then Return New PromptIntegerResult(PromptStatus.Cancel, "", 0)
                Dim T As String = Line.Trim()
                If T = "" Then
                    If Options.UseDefaultValue Then Return New PromptIntegerResult(PromptStatus.OK, "", Options.DefaultValue)
                    If Options.AllowNone Then Return New PromptIntegerResult(PromptStatus.None, "", 0)
                    HostIO.Write("Requires an integer value." & vbLf)
                    Continue Do
                End If
                Dim I As Integer
                If Integer.TryParse(T, NumberStyles.Integer, CultureInfo.InvariantCulture, I) Then
                    If Not Options.AllowZero AndAlso I = 0 Then
                        HostIO.Write(If(Options.AllowNegative, "Requires a nonzero value.", "Value must be positive and nonzero.") & vbLf)
                    ElseIf Not Options.AllowNegative AndAlso I < 0 Then
                        HostIO.Write(If(Options.AllowZero, "Value must be positive.", "Value must be positive and nonzero.") & vbLf)
                    ElseIf I < Options.LowerLimit OrElse I > Options.UpperLimit Then
                        HostIO.Write("Requires an integer between " & Options.LowerLimit & " and " & Options.UpperLimit & "." & vbLf)
                    Else
                        Return New PromptIntegerResult(PromptStatus.OK, "", I)
                    End If
                    Continue Do
                End If
                Dim K As Keyword = Options.Keywords.Match(T)
                If K IsNot Nothing Then Return New PromptIntegerResult(PromptStatus.Keyword, K.GlobalName, 0)
                If Options.AllowArbitraryInput Then Return New PromptIntegerResult(PromptStatus.Keyword, T, 0)
                HostIO.Write(If(Options.Keywords.Count > 0, "Requires an integer value or option keyword.", "Requires an integer value.") & vbLf)
            Loop
        End Function

        Public Function GetString(ByVal Message As String) As PromptResult
            Return GetString(New PromptStringOptions(Message))
        End Function

        ''' <summary>The line as typed; without AllowSpaces it ends at the first space, as the host's space bar does.</summary>
        Public Function GetString(ByVal Options As PromptStringOptions) As PromptResult
            Dim Line As String = ReadLine(Options.Display())
            If Line Is Nothing Then Return New PromptResult(PromptStatus.Cancel, "")
            If Not Options.AllowSpaces Then
                Line = Line.TrimStart()
                Dim Sp As Integer = Line.IndexOf(" "c)
                If Sp >= 0 Then Line = Line.Substring(0, Sp)
            End If
            If Line = "" AndAlso Options.UseDefaultValue Then Return New PromptResult(PromptStatus.OK, Options.DefaultValue)
            Dim K As Keyword = Options.Keywords.Match(Line.Trim())
            If K IsNot Nothing Then Return New PromptResult(PromptStatus.Keyword, K.GlobalName)
            Return New PromptResult(PromptStatus.OK, Line)
        End Function

        Public Function GetPoint(ByVal Message As String) As PromptPointResult
            Return GetPoint(New PromptPointOptions(Message))
        End Function

        Public Function GetPoint(ByVal Options As PromptPointOptions) As PromptPointResult
            Return ReadPoint(Options.Display(), Options.Keywords, Options.AllowNone, Options.AllowArbitraryInput, Options.UseBasePoint, Options.BasePoint)
        End Function

        Public Function GetCorner(ByVal Message As String, ByVal BasePoint As Point3d) As PromptPointResult
            Return GetCorner(New PromptCornerOptions(Message, BasePoint))
        End Function

        Public Function GetCorner(ByVal Options As PromptCornerOptions) As PromptPointResult
            Return ReadPoint(Options.Display(), Options.Keywords, Options.AllowNone, Options.AllowArbitraryInput, True, Options.BasePoint)
        End Function

        Private Function ReadPoint(ByVal Prompt As String, ByVal Kws As KeywordCollection, ByVal AllowNone As Boolean, ByVal Arbitrary As Boolean, ByVal HasBase As Boolean, ByVal Base As Point3d) As PromptPointResult
            Do
                Dim Line As String = ReadLine(Prompt)
                If Line Is Nothing Then Return New PromptPointResult(PromptStatus.Cancel, "", Point3d.Origin)
                Dim T As String = Line.Trim()
                If T = "" Then
                    If Kws.Default <> "" Then Return New PromptPointResult(PromptStatus.Keyword, GlobalOf(Kws, Kws.Default), Point3d.Origin)
                    Return New PromptPointResult(PromptStatus.None, "", Point3d.Origin)
                End If
                Dim P As Point3d
                If TryPoint(T, HasBase, Base, P) Then
                    Remember(P)
                    Return New PromptPointResult(PromptStatus.OK, "", P)
                End If
                Dim K As Keyword = Kws.Match(T)
                If K IsNot Nothing Then Return New PromptPointResult(PromptStatus.Keyword, K.GlobalName, Point3d.Origin)
                If Arbitrary Then Return New PromptPointResult(PromptStatus.Keyword, T, Point3d.Origin)
                HostIO.Write(If(Kws.Count > 0, "Point or option keyword required.", "Invalid point.") & vbLf)
            Loop
        End Function

        ' ---- entities ----

        ''' <summary>Stand-in's own: the live entity of the active drawing with this hex handle, else Nothing.</summary>
        Friend Function EntityByHandle(ByVal Hex As String) As Entity
            Dim H As Long
            If Not Long.TryParse(Hex.Trim(), NumberStyles.HexNumber, CultureInfo.InvariantCulture, H) Then Return Nothing
            Dim Id As ObjectId
            If Not Document.Database.TryGetObjectId(New Handle(H), Id) Then Return Nothing
            If Id.IsErased Then Return Nothing
            Return TryCast(Id.GetObject(OpenMode.ForRead), Entity)
        End Function

        Public Function GetEntity(ByVal Message As String) As PromptEntityResult
            Return GetEntity(New PromptEntityOptions(Message))
        End Function

        Public Function GetEntity(ByVal Options As PromptEntityOptions) As PromptEntityResult
            Do
                Dim Line As String = ReadLine(Options.Display())
                If Line Is Nothing Then Return New PromptEntityResult(PromptStatus.Cancel, "", ObjectId.Null, Point3d.Origin)
                Dim T As String = Line.Trim()
                If T = "" Then
                    If Options.Keywords.Default <> "" Then Return New PromptEntityResult(PromptStatus.Keyword, GlobalOf(Options.Keywords, Options.Keywords.Default), ObjectId.Null, Point3d.Origin)
                    If Options.AllowNone Then Return New PromptEntityResult(PromptStatus.None, "", ObjectId.Null, Point3d.Origin)
                    Continue Do
                End If
                Dim Picked As Point3d
                Dim Ent As Entity = PickEntity(T, Picked)
                If Ent IsNot Nothing Then
                    If Options.IsAllowed(Ent.GetType()) Then Return New PromptEntityResult(PromptStatus.OK, "", Ent.ObjectId, Picked)
                    HostIO.Write(If(Options.RejectMessage <> "", Options.RejectMessage.TrimStart(vbCr(0), vbLf(0)), "Object not allowed.") & vbLf)
                    Continue Do
                End If
                Dim K As Keyword = Options.Keywords.Match(T)
                If K IsNot Nothing Then Return New PromptEntityResult(PromptStatus.Keyword, K.GlobalName, ObjectId.Null, Point3d.Origin)
                HostIO.Write("*Invalid selection*" & vbLf)
            Loop
        End Function

        Public Function GetNestedEntity(ByVal Message As String) As PromptNestedEntityResult
            Return GetNestedEntity(New PromptNestedEntityOptions(Message))
        End Function

        ''' <summary>An entity by handle, also one inside a block definition; the stand-in picks no block references, so no containers.</summary>
        Public Function GetNestedEntity(ByVal Options As PromptNestedEntityOptions) As PromptNestedEntityResult
            Do
                Dim Line As String = ReadLine(Options.Display())
                If Line Is Nothing Then Return New PromptNestedEntityResult(PromptStatus.Cancel, "", ObjectId.Null, Point3d.Origin, {})
                Dim T As String = Line.Trim()
                If T = "" Then
                    If Options.AllowNone Then Return New PromptNestedEntityResult(PromptStatus.None, "", ObjectId.Null, Point3d.Origin, {})
                    Continue Do
                End If
                Dim Picked As Point3d
                Dim Ent As Entity = PickEntity(T, Picked)
                If Ent IsNot Nothing Then Return New PromptNestedEntityResult(PromptStatus.OK, "", Ent.ObjectId, Picked, {})
                Dim K As Keyword = Options.Keywords.Match(T)
                If K IsNot Nothing Then Return New PromptNestedEntityResult(PromptStatus.Keyword, K.GlobalName, ObjectId.Null, Point3d.Origin, {})
                HostIO.Write("*Invalid selection*" & vbLf)
            Loop
        End Function

        ''' <summary>"HANDLE [x,y[,z]]": the entity and the picked point (the one typed, else a point the entity gives).</summary>
        Private Function PickEntity(ByVal Text As String, ByRef Picked As Point3d) As Entity
            Dim Parts As String() = Text.Split({" "c, vbTab(0)}, 2, StringSplitOptions.RemoveEmptyEntries)
            If Parts.Length = 0 Then Return Nothing
            Dim Ent As Entity = EntityByHandle(Parts(0))
            If Ent Is Nothing Then Return Nothing
            If Parts.Length = 2 Then
                If Not TryPoint(Parts(1), False, Point3d.Origin, Picked) Then Return Nothing
            Else
                Picked = PointOf(Ent)
            End If
            Remember(Picked)
            Return Ent
        End Function

        ''' <summary>Stand-in's own: a point the entity itself gives (start, position, location, centre, or its extents' low corner).</summary>
        Friend Shared Function PointOf(ByVal Ent As Entity) As Point3d
            For Each Name As String In {"StartPoint", "Position", "Location", "Center"}
                Dim Prop As PropertyInfo = Ent.GetType().GetProperty(Name, GetType(Point3d))
                If Prop IsNot Nothing Then
                    Try
                        Return CType(Prop.GetValue(Ent, Nothing), Point3d)
                    Catch Ex As System.Exception
                    End Try
                End If
            Next
            Dim Box As Point3d() = ExtentsOf(Ent)
            Return If(Box Is Nothing, Point3d.Origin, Box(0))
        End Function

        ''' <summary>Stand-in's own: {min, max} of the entity's GeometricExtents, or Nothing where it has none.</summary>
        Friend Shared Function ExtentsOf(ByVal Ent As Entity) As Point3d()
            Dim Prop As PropertyInfo = Ent.GetType().GetProperty("GeometricExtents")
            If Prop Is Nothing Then Return Nothing
            Try
                Dim Ext As Object = Prop.GetValue(Ent, Nothing)
                Dim T As Type = Ext.GetType()
                Return {CType(T.GetProperty("MinPoint").GetValue(Ext, Nothing), Point3d), CType(T.GetProperty("MaxPoint").GetValue(Ext, Nothing), Point3d)}
            Catch Ex As System.Exception
                Return Nothing
            End Try
        End Function

        ' ---- selections ----

        ''' <summary>Stand-in's own: the live entities of every layout of the active drawing that pass the filter.</summary>
        Friend Function Candidates(ByVal Filter As SelectionFilter) As List(Of Entity)
            Dim Lst As New List(Of Entity)
            Dim Db As Database = Document.Database
            Dim Bt As BlockTable = CType(Db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            For Each BtrId As ObjectId In Bt
                Dim Btr As BlockTableRecord = CType(BtrId.GetObject(OpenMode.ForRead), BlockTableRecord)
                If Not Btr.IsLayout Then Continue For
                For Each Id As ObjectId In Btr
                    Dim Ent As Entity = TryCast(Id.GetObject(OpenMode.ForRead), Entity)
                    If Ent IsNot Nothing AndAlso (Filter Is Nothing OrElse Filter.Passes(Ent)) Then Lst.Add(Ent)
                Next
            Next
            Return Lst
        End Function

        Private Shared Function Result(ByVal Ents As IEnumerable(Of SelectedObject)) As PromptSelectionResult
            Dim Ss As New SelectionSet(Ents)
            Return New PromptSelectionResult(If(Ss.Count = 0, PromptStatus.Error, PromptStatus.OK), If(Ss.Count = 0, Nothing, Ss))
        End Function

        Public Function GetSelection() As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions(), Nothing)
        End Function
        Public Function GetSelection(ByVal Filter As SelectionFilter) As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions(), Filter)
        End Function
        Public Function GetSelection(ByVal Options As PromptSelectionOptions) As PromptSelectionResult
            Return GetSelection(Options, Nothing)
        End Function

        ''' <summary>
        ''' The pick-first set where there is one and the running command asks for it (CommandFlags.UsePickSet), as in the host;
        ''' else one line: handles separated by spaces, or ALL. Objects the filter
        ''' rejects are left out, as the host does. An empty selection gives status Error, as in the host.
        ''' </summary>
        Public Function GetSelection(ByVal Options As PromptSelectionOptions, ByVal Filter As SelectionFilter) As PromptSelectionResult
            If ImpliedIds.Length > 0 AndAlso CommandRunner.UsesPickSet() Then
                Dim Pre As List(Of SelectedObject) = ImpliedIds.Where(Function(I) Not I.IsErased).Select(Function(I) CType(I.GetObject(OpenMode.ForRead), Entity)) _
                    .Where(Function(E) E IsNot Nothing AndAlso (Filter Is Nothing OrElse Filter.Passes(E))).Select(Function(E) New SelectedObject(E.ObjectId, SelectionMethod.NonGraphical)).ToList()
                ImpliedIds = {}
                If Pre.Count > 0 Then Return Result(Pre)
            End If
            Do
                Dim Line As String = ReadLine(If(Options.MessageForAdding, "Select objects:").TrimEnd() & " ")
                If Line Is Nothing Then Return New PromptSelectionResult(PromptStatus.Cancel, Nothing)
                Dim T As String = Line.Trim()
                If T = "" Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
                Dim Sel As New List(Of SelectedObject)
                If String.Equals(T, "ALL", StringComparison.OrdinalIgnoreCase) Then
                    Dim All As List(Of Entity) = Candidates(Nothing)
                    Dim Kept As List(Of Entity) = All.Where(Function(E) Filter Is Nothing OrElse Filter.Passes(E)).ToList()
                    HostIO.Write(All.Count & " found" & If(All.Count > Kept.Count, ", " & (All.Count - Kept.Count) & " were filtered out.", "") & vbLf)
                    Sel.AddRange(Kept.Select(Function(E) New SelectedObject(E.ObjectId, SelectionMethod.NonGraphical)))
                Else
                    Dim Bad As Boolean = False
                    Dim Found As Integer = 0
                    For Each Word As String In T.Split({" "c, ","c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries)
                        Dim Ent As Entity = EntityByHandle(Word)
                        If Ent Is Nothing Then Bad = True : Continue For
                        Found += 1
                        If Sel.Any(Function(S) S.ObjectId = Ent.ObjectId) Then Continue For
                        If Filter Is Nothing OrElse Filter.Passes(Ent) Then Sel.Add(New SelectedObject(Ent.ObjectId, SelectionMethod.PickPoint))
                        If Options.SingleOnly Then Exit For
                    Next
                    If Bad Then
                        HostIO.Write("*Invalid selection*" & vbLf)
                        Continue Do
                    End If
                    HostIO.Write(Found & " found" & If(Found > Sel.Count, ", " & (Found - Sel.Count) & " were filtered out.", "") & vbLf)
                End If
                Return Result(Sel)
            Loop
        End Function

        Public Function SelectAll() As PromptSelectionResult
            Return SelectAll(Nothing)
        End Function

        Public Function SelectAll(ByVal Filter As SelectionFilter) As PromptSelectionResult
            Return Result(Candidates(Filter).Select(Function(E) New SelectedObject(E.ObjectId, SelectionMethod.NonGraphical)))
        End Function

        ''' <summary>Entities whose extents lie inside the window (an entity without extents passes on the filter alone).</summary>
        Public Function SelectWindow(ByVal Pt1 As Point3d, ByVal Pt2 As Point3d, ByVal Filter As SelectionFilter) As PromptSelectionResult
            ' The test uses whole extents in plan, over the entities of every layout that
            ' Candidates walks, with no view involved; AutoCAD's window selections take only
            ' objects of the current space that are visible on screen.
            Return ByExtents(Filter, SelectionMethod.Window, Function(B) Inside(B(0), Pt1, Pt2) AndAlso Inside(B(1), Pt1, Pt2))
        End Function
        Public Function SelectWindow(ByVal Pt1 As Point3d, ByVal Pt2 As Point3d) As PromptSelectionResult
            Return SelectWindow(Pt1, Pt2, Nothing)
        End Function

        ''' <summary>Entities whose extents meet the window (an entity without extents passes on the filter alone).</summary>
        Public Function SelectCrossingWindow(ByVal Pt1 As Point3d, ByVal Pt2 As Point3d, ByVal Filter As SelectionFilter) As PromptSelectionResult
            Return ByExtents(Filter, SelectionMethod.Crossing, Function(B) Math.Max(B(0).X, Math.Min(Pt1.X, Pt2.X)) <= Math.Min(B(1).X, Math.Max(Pt1.X, Pt2.X)) AndAlso
                                                                    Math.Max(B(0).Y, Math.Min(Pt1.Y, Pt2.Y)) <= Math.Min(B(1).Y, Math.Max(Pt1.Y, Pt2.Y)))
        End Function
        Public Function SelectCrossingWindow(ByVal Pt1 As Point3d, ByVal Pt2 As Point3d) As PromptSelectionResult
            Return SelectCrossingWindow(Pt1, Pt2, Nothing)
        End Function

        ''' <summary>Entities whose extents' corners all lie inside the polygon.</summary>
        Public Function SelectWindowPolygon(ByVal Polygon As Point3dCollection, ByVal Filter As SelectionFilter) As PromptSelectionResult
            Dim Poly As Point3d() = ToArray(Polygon)
            Return ByExtents(Filter, SelectionMethod.Window, Function(B) Corners(B).All(Function(C) InPolygon(C, Poly)))
        End Function
        Public Function SelectWindowPolygon(ByVal Polygon As Point3dCollection) As PromptSelectionResult
            Return SelectWindowPolygon(Polygon, Nothing)
        End Function

        ''' <summary>Entities whose extents meet the polygon: a corner inside it, a vertex inside the extents, or an edge crossing them.</summary>
        Public Function SelectCrossingPolygon(ByVal Polygon As Point3dCollection, ByVal Filter As SelectionFilter) As PromptSelectionResult
            Dim Poly As Point3d() = ToArray(Polygon)
            Return ByExtents(Filter, SelectionMethod.Crossing, Function(B) Corners(B).Any(Function(C) InPolygon(C, Poly)) OrElse
                                                                    Poly.Any(Function(P) Inside(P, B(0), B(1))) OrElse CrossesBox(Poly, True, B))
        End Function
        Public Function SelectCrossingPolygon(ByVal Polygon As Point3dCollection) As PromptSelectionResult
            Return SelectCrossingPolygon(Polygon, Nothing)
        End Function

        ''' <summary>Entities whose extents the fence line crosses.</summary>
        ''' <summary>The objects the fence crosses: curves where a fence leg meets them (with those points), other objects by their extents.</summary>
        Public Function SelectFence(ByVal Fence As Point3dCollection, ByVal Filter As SelectionFilter) As PromptSelectionResult
            Dim Pts As Point3d() = ToArray(Fence)
            Dim Sel As New List(Of SelectedObject)
            For Each Ent As Entity In Candidates(Filter)
                Dim Hits As Point3d() = If(TypeOf Ent Is Curve, FenceCrossings(CType(Ent, Curve), Pts), Nothing)
                If Hits IsNot Nothing Then
                    If Hits.Length > 0 Then Sel.Add(New FenceSelectedObject(Ent.ObjectId, Hits))
                    Continue For
                End If
                Dim Box As Point3d() = ExtentsOf(Ent)
                If Box Is Nothing OrElse Pts.Any(Function(P) Inside(P, Box(0), Box(1))) OrElse CrossesBox(Pts, False, Box) Then Sel.Add(New FenceSelectedObject(Ent.ObjectId, New Point3d() {}))
            Next
            Return Result(Sel)
        End Function

        ''' <summary>Where the fence's legs cross the curve as seen in plan, whatever their heights (Nothing where the curve's maths does not cover it).</summary>
        Private Shared Function FenceCrossings(ByVal Crv As Curve, ByVal Pts As Point3d()) As Point3d()
            Dim Hits As New List(Of Point3d)
            For I As Integer = 0 To Pts.Length - 2
                Dim Leg As New Line(Pts(I), Pts(I + 1))
                Dim Col As New Point3dCollection()
                Try
                    Crv.IntersectWith(Leg, Intersect.OnBothOperands, New Plane(Point3d.Origin, Vector3d.ZAxis), Col, IntPtr.Zero, IntPtr.Zero)
                Catch Ex As Runtime.Exception
                    Return Nothing
                End Try
                For Each P As Point3d In Col
                    If Not Hits.Any(Function(H) H.IsEqualTo(P)) Then Hits.Add(P)
                Next
            Next
            Return Hits.ToArray()
        End Function
        Public Function SelectFence(ByVal Fence As Point3dCollection) As PromptSelectionResult
            Return SelectFence(Fence, Nothing)
        End Function

        Private Function ByExtents(ByVal Filter As SelectionFilter, ByVal Method As SelectionMethod, ByVal Test As Func(Of Point3d(), Boolean)) As PromptSelectionResult
            Dim Sel As New List(Of SelectedObject)
            For Each Ent As Entity In Candidates(Filter)
                Dim Box As Point3d() = ExtentsOf(Ent)
                ' An entity whose extents cannot be read is selected whatever the window or
                ' polygon; AutoCAD leaves out any object lying outside the window.
                If Box Is Nothing OrElse Test(Box) Then Sel.Add(New SelectedObject(Ent.ObjectId, Method))
            Next
            Return Result(Sel)
        End Function

        Private Shared Function ToArray(ByVal Pts As Point3dCollection) As Point3d()
            Dim Lst As New List(Of Point3d)
            For Each P As Point3d In Pts
                Lst.Add(P)
            Next
            Return Lst.ToArray()
        End Function

        Private Shared Function Inside(ByVal P As Point3d, ByVal A As Point3d, ByVal B As Point3d) As Boolean
            Return P.X >= Math.Min(A.X, B.X) AndAlso P.X <= Math.Max(A.X, B.X) AndAlso P.Y >= Math.Min(A.Y, B.Y) AndAlso P.Y <= Math.Max(A.Y, B.Y)
        End Function

        Private Shared Function Corners(ByVal B As Point3d()) As Point3d()
            Return {B(0), New Point3d(B(1).X, B(0).Y, 0), B(1), New Point3d(B(0).X, B(1).Y, 0)}
        End Function

        Private Shared Function InPolygon(ByVal P As Point3d, ByVal Poly As Point3d()) As Boolean
            Dim Hit As Boolean = False
            Dim J As Integer = Poly.Length - 1
            For I As Integer = 0 To Poly.Length - 1
                If (Poly(I).Y > P.Y) <> (Poly(J).Y > P.Y) AndAlso P.X < (Poly(J).X - Poly(I).X) * (P.Y - Poly(I).Y) / (Poly(J).Y - Poly(I).Y) + Poly(I).X Then Hit = Not Hit
                J = I
            Next
            Return Hit
        End Function

        Private Shared Function CrossesBox(ByVal Pts As Point3d(), ByVal Closed As Boolean, ByVal B As Point3d()) As Boolean
            Dim C As Point3d() = Corners(B)
            Dim Last As Integer = If(Closed, Pts.Length - 1, Pts.Length - 2)
            For I As Integer = 0 To Last
                Dim P As Point3d = Pts(I), Q As Point3d = Pts((I + 1) Mod Pts.Length)
                For K As Integer = 0 To 3
                    If SegmentsMeet(P, Q, C(K), C((K + 1) Mod 4)) Then Return True
                Next
            Next
            Return False
        End Function

        Private Shared Function SegmentsMeet(ByVal A As Point3d, ByVal B As Point3d, ByVal C As Point3d, ByVal D As Point3d) As Boolean
            Dim Side = Function(P As Point3d, Q As Point3d, R As Point3d) Math.Sign((Q.X - P.X) * (R.Y - P.Y) - (Q.Y - P.Y) * (R.X - P.X))
            Return Side(A, B, C) * Side(A, B, D) <= 0 AndAlso Side(C, D, A) * Side(C, D, B) <= 0
        End Function

        ''' <summary>The pick-first set: what SetImpliedSelection last set, else Error.</summary>
        Public Function SelectImplied() As PromptSelectionResult
            Return Result(ImpliedIds.Where(Function(I) Not I.IsErased).Select(Function(I) New SelectedObject(I, SelectionMethod.NonGraphical)))
        End Function

        Public Sub SetImpliedSelection(ByVal SelectedObjects As ObjectId())
            ImpliedIds = If(SelectedObjects, New ObjectId() {})
            Document.RaiseImpliedSelectionChanged()
        End Sub

        Public Sub SetImpliedSelection(ByVal SelectionSet As SelectionSet)
            SetImpliedSelection(If(SelectionSet Is Nothing, New ObjectId() {}, SelectionSet.GetObjectIds()))
        End Sub

        ' ---- dragging ----

        ''' <summary>Drags a selection: one point is read, the callback is told it, and the point is the result.</summary>
        Public Function Drag(ByVal Selection As SelectionSet, ByVal Message As String, ByVal Callback As DragCallback) As PromptPointResult
            Dim Res As PromptPointResult = GetPoint(New PromptPointOptions(Message))
            If Res.Status = PromptStatus.OK AndAlso Callback IsNot Nothing Then
                ' The callback runs once, after the point is typed, and starts from the identity
                ' transform; the transform it sets and the status it returns are not used. AutoCAD
                ' instead calls it on each cursor move while dragging and shows the dragged
                ' objects with that transform.
                Dim Xf As Matrix3d = Matrix3d.Identity
                Callback(Res.Value, Xf)
            End If
            Return Res
        End Function

        ''' <summary>Runs a jig: its Sampler acquires the typed input, then the jig updates (EntityJig) or draws (DrawJig) once.</summary>
        Public Function Drag(ByVal Jig As Jig) As PromptResult
            Dim Prompts As New JigPrompts(Me)
            ' Sampler is called once, and only the last prompt result it left counts; AutoCAD
            ' calls Sampler over and over as the cursor moves, updating or redrawing the jig each
            ' time, until input is accepted.
            Dim Status As SamplerStatus = Jig.Sampler(Prompts)
            Dim Last As PromptResult = If(Prompts.LastResult, New PromptResult(PromptStatus.Cancel, ""))
            If Status = SamplerStatus.Cancel AndAlso Last.Status = PromptStatus.OK Then Return New PromptResult(PromptStatus.Cancel, "")
            If Last.Status = PromptStatus.OK Then Jig.AfterSample()
            Return Last
        End Function

    End Class

    Public Delegate Function DragCallback(ByVal Current As Point3d, ByRef Transform As Matrix3d) As SamplerStatus

End Namespace
