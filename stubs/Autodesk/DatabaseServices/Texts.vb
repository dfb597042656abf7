' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): texts (TEXT, MTEXT, ATTDEF, ATTRIB) and fields.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum

    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum

    Public Enum AttachmentPoint
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
        BaseLeft = 10
        BaseCenter = 11
        BaseRight = 12
        BaseAlign = 13
        BottomAlign = 14
        MiddleAlign = 15
        TopAlign = 16
        BaseFit = 17
        BottomFit = 18
        MiddleFit = 19
        TopFit = 20
        BaseMid = 21
        BottomMid = 22
        MiddleMid = 23
        TopMid = 24
    End Enum

    Public Enum FlowDirection
        LeftToRight = 1
        RightToLeft = 2
        TopToBottom = 3
        BottomToTop = 4
        ByStyle = 5
    End Enum

    ''' <summary>Stand-in's own: the measures the stand-in gives a line of text (no fonts are drawn).</summary>
    Friend NotInheritable Class TextMeasure
        ''' <summary>A character's advance as a share of the text height.</summary>
        Friend Const CharWidth As Double = 0.8
        ''' <summary>The line spacing of multiline text as a share of the text height.</summary>
        Friend Const LineSpacing As Double = 5.0 / 3.0
        Friend Shared Function TextStyleId(ByVal Db As Database, ByVal Name As String) As ObjectId
            If Db Is Nothing Then Return ObjectId.Null
            Dim Ts As TextStyleTable = CType(Db.TextStyleTableId.Target, TextStyleTable)
            If Name <> "" AndAlso Ts.Has(Name) Then Return Ts(Name)
            Return Db.Textstyle
        End Function
        Friend Shared Function StyleName(ByVal Id As ObjectId) As String
            Return If(Id.IsNull, "", CType(Id.Target, SymbolTableRecord).Name)
        End Function
        ''' <summary>The four corners of a box of size W x H with its lower left at Origin, turned by Rotation about Normal.</summary>
        Friend Shared Function Box(ByVal Origin As Point3d, ByVal W As Double, ByVal H As Double, ByVal Rotation As Double, ByVal Normal As Vector3d) As List(Of Point3d)
            Dim Dx As Vector3d = Ocs.Direction(Rotation, Normal)
            Dim Dy As Vector3d = Normal.GetNormal().CrossProduct(Dx)
            Return New List(Of Point3d) From {Origin, Origin + Dx * W, Origin + Dx * W + Dy * H, Origin + Dy * H}
        End Function
    End Class

    ''' <summary>A single line of text.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("TEXT")>
    <Autodesk.AutoCAD.Runtime.ClassName("AcDbText")>
    Public Class DBText
        Inherits Entity

        Friend PositionPt As Point3d
        Friend AlignPt As Point3d
        Public Property TextString As String = ""
        Public Property Height As Double
        Public Property Rotation As Double
        Public Property WidthFactor As Double = 1
        Public Property Oblique As Double
        Public Property Thickness As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property HorizontalMode As TextHorizontalMode = TextHorizontalMode.TextLeft
        Public Property VerticalMode As TextVerticalMode = TextVerticalMode.TextBase
        Public Property IsMirroredInX As Boolean
        Public Property IsMirroredInY As Boolean
        Public Property Annotative As AnnotativeStates = AnnotativeStates.NotApplicable
        Public Property TextStyleName As String = ""

        Public Sub New()
        End Sub

        ''' <summary>Left-base text keeps its position; any other justification places the text from its alignment point.</summary>
        Friend ReadOnly Property IsDefaultAlignment As Boolean
            Get
                Return HorizontalMode = TextHorizontalMode.TextLeft AndAlso VerticalMode = TextVerticalMode.TextBase
            End Get
        End Property
        Friend ReadOnly Property TextWidth As Double
            Get
                If HorizontalMode = TextHorizontalMode.TextAlign OrElse HorizontalMode = TextHorizontalMode.TextFit Then Return PositionPt.DistanceTo(AlignPt)
                Return If(TextString, "").Length * Height * TextMeasure.CharWidth * WidthFactor
            End Get
        End Property

        <NoFile>
        Public Property Position As Point3d
            Get
                ' Unlike AutoCAD, where the Position of a justified text stays as stored until
                ' AdjustAlignment runs, this getter works it out from the alignment point on every
                ' read. So it already follows a new AlignmentPoint before any adjustment.
                If IsDefaultAlignment OrElse HorizontalMode = TextHorizontalMode.TextAlign OrElse HorizontalMode = TextHorizontalMode.TextFit Then Return PositionPt
                Dim Dx As Double, Dy As Double
                Select Case HorizontalMode
                    Case TextHorizontalMode.TextCenter, TextHorizontalMode.TextMid : Dx = -TextWidth / 2
                    Case TextHorizontalMode.TextRight : Dx = -TextWidth
                End Select
                Select Case VerticalMode
                    Case TextVerticalMode.TextVerticalMid : Dy = -Height / 2
                    Case TextVerticalMode.TextTop : Dy = -Height
                    Case TextVerticalMode.TextBottom : Dy = 0
                End Select
                If HorizontalMode = TextHorizontalMode.TextMid AndAlso VerticalMode = TextVerticalMode.TextBase Then Dy = -Height / 2
                Dim Ux As Vector3d = Ocs.Direction(Rotation, Normal)
                Dim Uy As Vector3d = Normal.GetNormal().CrossProduct(Ux)
                Return AlignPt + Ux * Dx + Uy * Dy
            End Get
            Set(ByVal Value As Point3d)
                If Not IsDefaultAlignment AndAlso HorizontalMode <> TextHorizontalMode.TextAlign AndAlso HorizontalMode <> TextHorizontalMode.TextFit Then
                    AlignPt = AlignPt + Position.GetVectorTo(Value)
                End If
                PositionPt = Value
            End Set
        End Property

        <NoFile>
        Public Property AlignmentPoint As Point3d
            Get
                Return If(IsDefaultAlignment, PositionPt, AlignPt)
            End Get
            Set(ByVal Value As Point3d)
                AlignPt = Value
            End Set
        End Property

        <NoFile>
        Public Property Justify As AttachmentPoint
            Get
                Select Case HorizontalMode
                    Case TextHorizontalMode.TextAlign : Return AttachmentPoint.BaseAlign
                    Case TextHorizontalMode.TextFit : Return AttachmentPoint.BaseFit
                    Case TextHorizontalMode.TextMid : Return AttachmentPoint.BaseMid
                End Select
                Dim Row As Integer = 0
                Select Case VerticalMode
                    Case TextVerticalMode.TextTop : Return CType(1 + HorizontalMode, AttachmentPoint)
                    Case TextVerticalMode.TextVerticalMid : Return CType(4 + HorizontalMode, AttachmentPoint)
                    Case TextVerticalMode.TextBottom : Return CType(7 + HorizontalMode, AttachmentPoint)
                End Select
                Return CType(10 + HorizontalMode, AttachmentPoint)
            End Get
            Set(ByVal Value As AttachmentPoint)
                Dim P As Point3d = Position
                Select Case Value
                    Case AttachmentPoint.BaseAlign, AttachmentPoint.BottomAlign, AttachmentPoint.MiddleAlign, AttachmentPoint.TopAlign
                        HorizontalMode = TextHorizontalMode.TextAlign : VerticalMode = TextVerticalMode.TextBase
                    Case AttachmentPoint.BaseFit, AttachmentPoint.BottomFit, AttachmentPoint.MiddleFit, AttachmentPoint.TopFit
                        HorizontalMode = TextHorizontalMode.TextFit : VerticalMode = TextVerticalMode.TextBase
                    Case AttachmentPoint.BaseMid, AttachmentPoint.BottomMid, AttachmentPoint.MiddleMid, AttachmentPoint.TopMid
                        HorizontalMode = TextHorizontalMode.TextMid : VerticalMode = TextVerticalMode.TextBase
                    Case Else
                        Dim K As Integer = CInt(Value) - 1
                        HorizontalMode = CType(K Mod 3, TextHorizontalMode)
                        VerticalMode = {TextVerticalMode.TextTop, TextVerticalMode.TextVerticalMid, TextVerticalMode.TextBottom, TextVerticalMode.TextBase}(K \ 3)
                End Select
            End Set
        End Property

        <NoFile>
        Public Property TextStyleId As ObjectId
            Get
                Return TextMeasure.TextStyleId(Db, TextStyleName)
            End Get
            Set(ByVal Value As ObjectId)
                TextStyleName = TextMeasure.StyleName(Value)
            End Set
        End Property

        ''' <summary>Places the text from its alignment point (the host does this when the text is closed).</summary>
        Public Sub AdjustAlignment(ByVal Db As Database)
            If Not IsDefaultAlignment AndAlso HorizontalMode <> TextHorizontalMode.TextAlign AndAlso HorizontalMode <> TextHorizontalMode.TextFit Then PositionPt = Position
        End Sub

        Friend Overrides Sub OnAppended()
            MyBase.OnAppended()
            If TextStyleName = "" Then TextStyleName = TextMeasure.StyleName(Db.Textstyle)
            If Height = 0 Then Height = Db.Textsize
            AdjustAlignment(Db)
        End Sub

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return TextMeasure.Box(Position, TextWidth, Height, Rotation, Normal)
        End Function

        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Dim Sc As Double
            Dim NewRot As Double = Ocs.TransformedAngle(Rotation, Transform, Sc)
            PositionPt = PositionPt.TransformBy(Transform)
            AlignPt = AlignPt.TransformBy(Transform)
            Normal = Normal.TransformBy(Transform).GetNormal()
            Rotation = NewRot
            Height *= Sc
        End Sub

        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            Throw New Runtime.Exception(ErrorStatus.NotApplicable, "Explode of " & Me.GetType().Name)
        End Sub

        Public Sub IntersectWith(ByVal Other As Entity, ByVal Mode As Intersect, ByVal Points As Point3dCollection, ByVal ThisGraphicSystemMarker As IntPtr, ByVal OtherGraphicSystemMarker As IntPtr)
            TextBoxIntersect(Me, Other, Mode, Points)
        End Sub
        Public Sub IntersectWith(ByVal Other As Entity, ByVal Mode As Intersect, ByVal Points As Point3dCollection, ByVal ThisGraphicSystemMarker As Long, ByVal OtherGraphicSystemMarker As Long)
            TextBoxIntersect(Me, Other, Mode, Points)
        End Sub

        ''' <summary>Stand-in's own: a text meets a curve where the curve crosses the text's box.</summary>
        Friend Shared Sub TextBoxIntersect(ByVal Txt As Entity, ByVal Other As Entity, ByVal Mode As Intersect, ByVal Points As Point3dCollection)
            Dim Pts As List(Of Point3d) = Txt.ExtentPoints().ToList()
            Dim Box As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(Pts.ToArray()), True)
            Dim Crv As Curve = TryCast(Other, Curve)
            If Crv Is Nothing AndAlso Other IsNot Nothing AndAlso Other.ExtentPoints() IsNot Nothing Then Crv = New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(Other.ExtentPoints().ToArray()), True)
            If Crv Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotApplicable, "IntersectWith " & Other.GetType().Name)
            Curve.IntersectCurves(Box, Crv, If(Mode = Intersect.ExtendArgument OrElse Mode = Intersect.ExtendBoth, Intersect.ExtendArgument, Intersect.OnBothOperands), Points)
        End Sub
    End Class

    Public Enum AnnotativeStates
        NotApplicable = 0
        [False] = 1
        [True] = 2
    End Enum

    ''' <summary>A block's attribute definition (ATTDEF).</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("ATTDEF")>
    Public Class AttributeDefinition
        Inherits DBText
        Public Property Tag As String = ""
        Public Property Prompt As String = ""
        Public Property Constant As Boolean
        Public Property Invisible As Boolean
        Public Property Verifiable As Boolean
        Public Property Preset As Boolean
        Public Property LockPositionInBlock As Boolean
        Public Property IsMTextAttributeDefinition As Boolean
        Public Property MTextAttributeDefinition As MText
        Public Sub New()
        End Sub
        Public Sub New(ByVal Position As Point3d, ByVal Text As String, ByVal Tag As String, ByVal Prompt As String, ByVal Style As ObjectId)
            Me.Position = Position : TextString = Text : Me.Tag = Tag : Me.Prompt = Prompt : TextStyleId = Style
        End Sub
    End Class

    ''' <summary>An attribute of a block reference (ATTRIB).</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("ATTRIB")>
    Public Class AttributeReference
        Inherits DBText
        Public Property Tag As String = ""
        Public Property Invisible As Boolean
        Public Property IsMTextAttribute As Boolean
        Public Property LockPositionInBlock As Boolean
        Friend MTextAttr As MText
        Public Sub New()
        End Sub
        Public Sub New(ByVal Position As Point3d, ByVal Text As String, ByVal Tag As String, ByVal Style As ObjectId)
            Me.Position = Position : TextString = Text : Me.Tag = Tag : TextStyleId = Style
        End Sub
        Public Property MTextAttribute As MText
            Get
                If MTextAttr Is Nothing Then Return Nothing
                Return CType(MTextAttr.Clone(), MText)
            End Get
            Set(ByVal Value As MText)
                MTextAttr = If(Value Is Nothing, Nothing, CType(Value.Clone(), MText))
                If MTextAttr IsNot Nothing Then IsMTextAttribute = True : TextString = MTextAttr.Text
            End Set
        End Property
        Public Sub UpdateMTextAttribute()
            If MTextAttr IsNot Nothing Then TextString = MTextAttr.Text
        End Sub
        ''' <summary>Takes the definition's properties, its text as the value, and its place through the block reference's transform.</summary>
        Public Sub SetAttributeFromBlock(ByVal Def As AttributeDefinition, ByVal BlockTransform As Matrix3d)
            Tag = Def.Tag : TextString = Def.TextString : Invisible = Def.Invisible
            Height = Def.Height : Rotation = Def.Rotation : WidthFactor = Def.WidthFactor : Oblique = Def.Oblique
            HorizontalMode = Def.HorizontalMode : VerticalMode = Def.VerticalMode : Normal = Def.Normal
            TextStyleName = Def.TextStyleName : Layer = Def.Layer : Color = Def.Color : Linetype = Def.Linetype
            LockPositionInBlock = Def.LockPositionInBlock
            PositionPt = Def.PositionPt : AlignPt = Def.AlignPt
            IsMTextAttribute = Def.IsMTextAttributeDefinition
            If Def.MTextAttributeDefinition IsNot Nothing Then MTextAttr = CType(Def.MTextAttributeDefinition.Clone(), MText)
            TransformBy(BlockTransform)
            If MTextAttr IsNot Nothing Then MTextAttr.TransformBy(BlockTransform)
        End Sub
        Public Sub SetAttributeFromBlock(ByVal BlockTransform As Matrix3d)
            TransformBy(BlockTransform)
        End Sub
    End Class

    ''' <summary>Multiline text (MTEXT): the contents keep their format codes; Text is them without.</summary>
    Public Class MText
        Inherits Entity

        Public Property Contents As String = ""
        Public Property Location As Point3d
        Public Property TextHeight As Double
        Public Property Width As Double
        Public Property Height As Double
        Public Property Rotation As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Attachment As AttachmentPoint = AttachmentPoint.TopLeft
        Public Property FlowDirection As FlowDirection = FlowDirection.LeftToRight
        Public Property LineSpacingFactor As Double = 1
        Public Property BackgroundFill As Boolean
        Public Property BackgroundScaleFactor As Double = 1.5
        Public Property UseBackgroundColor As Boolean
        Public Property BackgroundFillColor As Colors.Color
        Public Property Annotative As AnnotativeStates = AnnotativeStates.NotApplicable
        Public Property TextStyleName As String = ""
        Friend FieldObj As Field

        Public Sub New()
        End Sub

        <NoFile>
        Public Property TextStyleId As ObjectId
            Get
                Return TextMeasure.TextStyleId(Db, TextStyleName)
            End Get
            Set(ByVal Value As ObjectId)
                TextStyleName = TextMeasure.StyleName(Value)
            End Set
        End Property

        <NoFile>
        Public Property Direction As Vector3d
            Get
                Return Ocs.Direction(Rotation, Normal)
            End Get
            Set(ByVal Value As Vector3d)
                Rotation = Ocs.AngleOf(Value, Normal)
            End Set
        End Property

        ''' <summary>The contents without format codes (paragraph breaks as new lines).</summary>
        Public ReadOnly Property Text As String
            Get
                Return StripFormat(Contents)
            End Get
        End Property

        ''' <summary>The plain text of MText contents: codes \P, \~, \\, \{, \}, braces, and \X...; codes dropped.</summary>
        Friend Shared Function StripFormat(ByVal Src As String) As String
            If Src Is Nothing Then Return ""
            Dim Sb As New Text.StringBuilder()
            Dim I As Integer = 0
            While I < Src.Length
                Dim C As Char = Src(I)
                If C = "{"c OrElse C = "}"c Then
                    I += 1
                ElseIf C = "\"c AndAlso I + 1 < Src.Length Then
                    Dim K As Char = Src(I + 1)
                    Select Case K
                        Case "P"c, "n"c : Sb.Append(vbCrLf) : I += 2
                        Case "~"c : Sb.Append(" "c) : I += 2
                        Case "\"c, "{"c, "}"c : Sb.Append(K) : I += 2
                        Case "L"c, "l"c, "O"c, "o"c, "K"c, "k"c : I += 2
                        Case "S"c
                            ' Stacked text a^b, a/b or a#b: both parts, split by a slash.
                            Dim E As Integer = Src.IndexOf(";"c, I)
                            If E < 0 Then E = Src.Length
                            Dim Parts As String = Src.Substring(I + 2, E - I - 2)
                            Sb.Append(Parts.Replace("^", "/").Replace("#", "/"))
                            I = E + 1
                        Case Else
                            ' A code with a value up to the semicolon (\A1; \H2.5x; \fArial|b0; \C1; ...).
                            Dim E As Integer = Src.IndexOf(";"c, I)
                            I = If(E < 0, Src.Length, E + 1)
                    End Select
                Else
                    Sb.Append(C) : I += 1
                End If
            End While
            Return Sb.ToString()
        End Function

        Friend ReadOnly Property Lines As String()
            Get
                Return Text.Split({vbCrLf, vbLf}, StringSplitOptions.None)
            End Get
        End Property
        Friend ReadOnly Property EffHeight As Double
            Get
                If TextHeight > 0 Then Return TextHeight
                Return If(Db Is Nothing, 2.5, Db.Textsize)
            End Get
        End Property

        ''' <summary>Estimated from the characters (the stand-in draws no fonts); lines wrap at Width where it is set.</summary>
        Public ReadOnly Property ActualWidth As Double
            Get
                Dim Cw As Double = EffHeight * TextMeasure.CharWidth
                Dim W As Double = Lines.Max(Function(L) L.Length) * Cw
                If Width > 0 Then W = Math.Min(W, Width)
                Return W
            End Get
        End Property
        Public ReadOnly Property ActualHeight As Double
            Get
                Dim N As Integer = 0
                Dim Cw As Double = EffHeight * TextMeasure.CharWidth
                For Each L As String In Lines
                    N += If(Width > 0 AndAlso L.Length * Cw > Width, CInt(Math.Ceiling(L.Length * Cw / Width)), 1)
                Next
                Return EffHeight + (N - 1) * EffHeight * TextMeasure.LineSpacing * LineSpacingFactor
            End Get
        End Property

        Public ReadOnly Property HasFields As Boolean
            Get
                Return FieldObj IsNot Nothing
            End Get
        End Property
        Public Sub SetField(ByVal Fld As Field)
            FieldObj = Fld
            Contents = Fld.Evaluated()
            KeepField(Fld)
        End Sub
        ''' <summary>
        ''' Only the plain characters survive here, with line feeds turned into \P. AutoCAD carries
        ''' the RTF's fonts, sizes and colours over into MText format codes, but this stub drops
        ''' them.
        ''' </summary>
        Public Sub SetContentsRtf(ByVal Rtf As String)
            ' The plain text of the RTF: control words and groups dropped.
            Using Box As New System.Windows.Forms.RichTextBox()
                Box.Rtf = Rtf
                Contents = Box.Text.Replace(vbLf, "\P")
            End Using
        End Sub
        Public ReadOnly Property MTextAttribute As Boolean
            Get
                Return TypeOf Owner Is AttributeReference
            End Get
        End Property
        Public ReadOnly Property Annotation As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>The lower left corner of the text's box.</summary>
        Friend Function BoxOrigin() As Point3d
            Dim W As Double = If(Width > 0, Width, ActualWidth), H As Double = ActualHeight
            Dim K As Integer = (CInt(Attachment) - 1) Mod 9
            Dim Col As Integer = K Mod 3, Row As Integer = K \ 3
            Dim Dx As Double = -W * Col / 2.0
            Dim Dy As Double = -H + H * Row / 2.0
            Dim Ux As Vector3d = Direction
            Dim Uy As Vector3d = Normal.GetNormal().CrossProduct(Ux)
            Return Location + Ux * Dx + Uy * Dy
        End Function

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return TextMeasure.Box(BoxOrigin(), ActualWidth, ActualHeight, Rotation, Normal)
        End Function

        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Dim Sc As Double
            Dim NewRot As Double = Ocs.TransformedAngle(Rotation, Transform, Sc)
            Location = Location.TransformBy(Transform)
            Normal = Normal.TransformBy(Transform).GetNormal()
            Rotation = NewRot
            TextHeight *= Sc : Width *= Sc : Height *= Sc
        End Sub

        ''' <summary>One DBText a line, placed down from the top of the box.</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            For Each F As MTextFragment In Fragments()
                Dim T As New DBText() With {.TextString = F.Text, .Height = F.CapsHeight, .Rotation = Rotation, .Normal = Normal, .TextStyleName = TextStyleName}
                T.Position = F.Location
                T.SetPropertiesFrom(Me)
                EntitySet.Add(T)
            Next
        End Sub

        Friend Function Fragments() As List(Of MTextFragment)
            Dim Lst As New List(Of MTextFragment)
            Dim Ux As Vector3d = Direction
            Dim Uy As Vector3d = Normal.GetNormal().CrossProduct(Ux)
            Dim Top As Point3d = BoxOrigin() + Uy * ActualHeight
            Dim LineStep As Double = EffHeight * TextMeasure.LineSpacing * LineSpacingFactor
            Dim Ls As String() = Lines
            For I As Integer = 0 To Ls.Length - 1
                Dim Base As Point3d = Top - Uy * (EffHeight + I * LineStep)
                Dim W As Double = Ls(I).Length * EffHeight * TextMeasure.CharWidth
                Lst.Add(New MTextFragment With {.Text = Ls(I), .Location = Base, .CapsHeight = EffHeight, .Direction = Ux, .Extents = New Point2d(W, EffHeight)})
            Next
            Return Lst
        End Function

        Public Sub ExplodeFragments(ByVal Callback As MTextFragmentCallback, ByVal UserData As Object)
            For Each F As MTextFragment In Fragments()
                If Callback(F, UserData) <> MTextFragmentCallbackStatus.Continue Then Exit For
            Next
        End Sub
        Public Sub ExplodeFragments(ByVal Callback As MTextFragmentCallback)
            ExplodeFragments(Callback, Nothing)
        End Sub

        Public Sub IntersectWith(ByVal Other As Entity, ByVal Mode As Intersect, ByVal Points As Point3dCollection, ByVal ThisGraphicSystemMarker As IntPtr, ByVal OtherGraphicSystemMarker As IntPtr)
            DBText.TextBoxIntersect(Me, Other, Mode, Points)
        End Sub
        Public Sub IntersectWith(ByVal Other As Entity, ByVal Mode As Intersect, ByVal Points As Point3dCollection, ByVal ThisGraphicSystemMarker As Long, ByVal OtherGraphicSystemMarker As Long)
            DBText.TextBoxIntersect(Me, Other, Mode, Points)
        End Sub
    End Class

    Public Enum MTextFragmentCallbackStatus
        Terminate = 0
        [Continue] = 1
    End Enum

    Public Delegate Function MTextFragmentCallback(ByVal Fragment As MTextFragment, ByVal UserData As Object) As MTextFragmentCallbackStatus

    Public Class MTextFragment
        Public Property Text As String = ""
        Public Property Location As Point3d
        Public Property Direction As Vector3d
        Public Property CapsHeight As Double
        ''' <summary>The fragment's width and height.</summary>
        Public Property Extents As Point2d
    End Class

    Public Enum FieldCodeFlags
        None = 0
        FieldCode = 1
        EvaluatedText = 2
    End Enum

    Public Enum FieldEvaluationOptionFlags
        Automatic = 63
    End Enum

    ''' <summary>A field: its code and the text it evaluates to (the stand-in evaluates the codes whose value it holds).</summary>
    Public Class Field
        Inherits DBObject
        Public Property FieldCode As String = ""
        Friend ValueText As String = ""
        Friend Children As New StateList(Of Field)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Code As String)
            FieldCode = Code
        End Sub
        ''' <summary>
        ''' TextField is ignored, and nothing in this file fills Children, so GetChildren gives an
        ''' empty array here. AutoCAD keeps the fields embedded in a text field's code as its
        ''' children.
        ''' </summary>
        Public Sub New(ByVal Code As String, ByVal TextField As Boolean)
            FieldCode = Code
        End Sub
        Public Function GetFieldCode() As String
            Return FieldCode
        End Function
        Public Function GetFieldCode(ByVal Flags As FieldCodeFlags) As String
            Return If(Flags = FieldCodeFlags.EvaluatedText, Evaluated(), FieldCode)
        End Function
        Public Function GetChildren() As Field()
            Return Children.ToArray()
        End Function
        ''' <summary>Text without %&lt;...&gt;% codes stays as it is; a code is replaced by the value the stand-in knows for it, else by "####" as the host shows an unresolved field.</summary>
        Public Sub Evaluate()
            ValueText = Evaluated()
            If Host IsNot Nothing AndAlso Host.FieldObj Is Me Then Host.Contents = ValueText
        End Sub
        ''' <summary>
        ''' Options and Db are ignored and the plain Evaluate runs. In AutoCAD they choose which
        ''' evaluation triggers apply and which database the field is evaluated against.
        ''' </summary>
        Public Sub Evaluate(ByVal Options As Integer, ByVal Db As Database)
            Evaluate()
        End Sub
        ''' <summary>
        ''' Only \AcVar Filename and Date codes get a value, and Date is the current culture's short
        ''' date, whatever format the code asks for. Every other %&lt;...&gt;% code becomes "####",
        ''' including the other variables and the object properties and formulas AutoCAD would
        ''' evaluate.
        ''' </summary>
        Friend Function Evaluated() As String
            Dim Res As String = System.Text.RegularExpressions.Regex.Replace(FieldCode, "%<\\AcVar\s+(\w+)[^>]*>%", Function(M) FieldVar(M.Groups(1).Value))
            Return System.Text.RegularExpressions.Regex.Replace(Res, "%<[^>]*>%", "####")
        End Function
        Private Function FieldVar(ByVal Name As String) As String
            Dim Db As Database = If(Me.Db, HostApplicationServices.WorkingDatabase)
            Select Case Name.ToLowerInvariant()
                Case "filename" : Return IO.Path.GetFileName(If(Db?.Filename, ""))
                Case "date" : Return Date.Now.ToShortDateString()
            End Select
            Return "####"
        End Function
        Public Overrides Function ToString() As String
            Return If(ValueText = "", Evaluated(), ValueText)
        End Function
    End Class

    ''' <summary>A geometric tolerance frame: its text.</summary>
    Public Class FeatureControlFrame
        Inherits Entity
        Public Property Text As String = ""
        Public Property Location As Point3d
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Direction As Vector3d = Vector3d.XAxis
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Location = Location.TransformBy(Transform) : Normal = Normal.TransformBy(Transform).GetNormal() : Direction = Direction.TransformBy(Transform).GetNormal()
        End Sub
        ''' <summary>
        ''' The extents collapse to the frame's location point, unlike AutoCAD, where a tolerance
        ''' frame's extents cover its drawn boxes and symbols.
        ''' </summary>
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Location}
        End Function
    End Class

End Namespace
