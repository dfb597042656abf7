' Stand-in for the host's .NET API (Autodesk.AutoCAD.Colors): colours by index (ACI) or by value, transparency.
Namespace Autodesk.AutoCAD.Colors

    ''' <summary>
    ''' Colours, the ACI palette and transparency held as plain values: FromColorIndex, FromRgb and
    ''' Parse build each Color from a palette that EntityColor works out once and keeps, and
    ''' ToString writes the text that Parse reads back.
    ''' </summary>
    Public Enum ColorMethod
        ByBlock = 193
        ByLayer = 192
        ByColor = 194
        ByAci = 195
        ByPen = 196
        Foreground = 197
        LayerOff = 198
        LayerFrozen = 199
        None = 200
    End Enum

    ''' <summary>A colour given by index (ACI 1-255, 0 ByBlock, 256 ByLayer) or by its red, green and blue.</summary>
    Public NotInheritable Class Color
        ''' <summary>
        ''' The library's Color also carries a colour book and name (ColorName, BookName,
        ''' ColorNameForDisplay) and an EntityColor property, while this one keeps only the method,
        ''' the index and the red, green and blue.
        ''' </summary>
        Public ReadOnly Property ColorMethod As ColorMethod
        Private ReadOnly Index As Short
        Private ReadOnly R As Byte, G As Byte, B As Byte

        ''' <summary>A new colour is ByLayer.</summary>
        Public Sub New()
            Me.New(ColorMethod.ByLayer, 256, 0, 0, 0)
        End Sub
        Private Sub New(ByVal Method As ColorMethod, ByVal Index As Short, ByVal R As Byte, ByVal G As Byte, ByVal B As Byte)
            _ColorMethod = Method : Me.Index = Index : Me.R = R : Me.G = G : Me.B = B
        End Sub

        Public Shared Function FromColorIndex(ByVal Method As ColorMethod, ByVal Index As Short) As Color
            If Method = ColorMethod.None Then Return New Color(ColorMethod.None, 257, 0, 0, 0)
            If Index = 256 OrElse Method = ColorMethod.ByLayer Then Return New Color(ColorMethod.ByLayer, 256, 0, 0, 0)
            If Index = 0 OrElse Method = ColorMethod.ByBlock Then Return New Color(ColorMethod.ByBlock, 0, 0, 0, 0)
            If Index < 0 OrElse Index > 256 Then Throw New ArgumentOutOfRangeException(NameOf(Index))
            Dim Rgb As Integer = EntityColor.LookUpRgb(CByte(Index))
            Return New Color(ColorMethod.ByAci, Index, CByte((Rgb >> 16) And 255), CByte((Rgb >> 8) And 255), CByte(Rgb And 255))
        End Function

        Public Shared Function FromRgb(ByVal Red As Byte, ByVal Green As Byte, ByVal Blue As Byte) As Color
            Return New Color(ColorMethod.ByColor, EntityColor.LookUpAci(Red, Green, Blue), Red, Green, Blue)
        End Function

        Public Shared Function FromColor(ByVal Value As System.Drawing.Color) As Color
            Return FromRgb(Value.R, Value.G, Value.B)
        End Function

        ''' <summary>The index; for a colour by value, the nearest index.</summary>
        Public ReadOnly Property ColorIndex As Short
            Get
                Return Index
            End Get
        End Property
        Public ReadOnly Property Red As Byte
            Get
                Return R
            End Get
        End Property
        Public ReadOnly Property Green As Byte
            Get
                Return G
            End Get
        End Property
        Public ReadOnly Property Blue As Byte
            Get
                Return B
            End Get
        End Property
        Public ReadOnly Property ColorValue As System.Drawing.Color
            Get
                Return System.Drawing.Color.FromArgb(R, G, B)
            End Get
        End Property
        Public ReadOnly Property IsByLayer As Boolean
            Get
                Return _ColorMethod = ColorMethod.ByLayer
            End Get
        End Property
        Public ReadOnly Property IsByBlock As Boolean
            Get
                Return _ColorMethod = ColorMethod.ByBlock
            End Get
        End Property
        Public ReadOnly Property IsByAci As Boolean
            Get
                Return _ColorMethod = ColorMethod.ByAci
            End Get
        End Property
        Public ReadOnly Property IsByColor As Boolean
            Get
                Return _ColorMethod = ColorMethod.ByColor
            End Get
        End Property

        Public Overrides Function Equals(ByVal Obj As Object) As Boolean
            Dim C As Color = TryCast(Obj, Color)
            Return C IsNot Nothing AndAlso C.ColorMethod = ColorMethod AndAlso C.Index = Index AndAlso C.R = R AndAlso C.G = G AndAlso C.B = B
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return (CInt(ColorMethod) << 24) Xor (CInt(R) << 16) Xor (CInt(G) << 8) Xor B Xor Index
        End Function
        Public Shared Operator =(ByVal A As Color, ByVal B As Color) As Boolean
            Return Object.Equals(A, B)
        End Operator
        Public Shared Operator <>(ByVal A As Color, ByVal B As Color) As Boolean
            Return Not Object.Equals(A, B)
        End Operator

        ''' <summary>Written as in the stand-in's drawing files: ByLayer, ByBlock, index or r,g,b.</summary>
        Public Overrides Function ToString() As String
            Select Case ColorMethod
                Case ColorMethod.ByLayer : Return "BYLAYER"
                Case ColorMethod.ByBlock : Return "BYBLOCK"
                Case ColorMethod.ByColor : Return R & "," & G & "," & B
                Case Else : Return Index.ToString(Globalization.CultureInfo.InvariantCulture)
            End Select
        End Function

        ''' <summary>Stand-in's own: reads what ToString writes.</summary>
        Friend Shared Function Parse(ByVal Text As String) As Color
            Dim T As String = Text.Trim()
            If T.Equals("BYLAYER", StringComparison.OrdinalIgnoreCase) Then Return FromColorIndex(ColorMethod.ByLayer, 256)
            If T.Equals("BYBLOCK", StringComparison.OrdinalIgnoreCase) Then Return FromColorIndex(ColorMethod.ByBlock, 0)
            Dim P As String() = T.Split(","c)
            If P.Length = 3 Then Return FromRgb(Byte.Parse(P(0).Trim()), Byte.Parse(P(1).Trim()), Byte.Parse(P(2).Trim()))
            Return FromColorIndex(ColorMethod.ByAci, Short.Parse(T, Globalization.CultureInfo.InvariantCulture))
        End Function
    End Class

    ''' <summary>The AutoCAD Color Index palette.</summary>
    Public Structure EntityColor
        ''' <summary>
        ''' The library's EntityColor is also a colour value in its own right, with constructors and
        ''' properties for its method, index and red, green and blue, while this one gives only the
        ''' two shared lookups over the palette.
        ''' </summary>
        Private Shared Palette As Integer()

        Private Shared Function Table() As Integer()
            If Palette IsNot Nothing Then Return Palette
            Dim P(255) As Integer
            Dim Fixed As Integer() = {&H0, &HFF0000, &HFFFF00, &HFF00, &HFFFF, &HFF, &HFF00FF, &HFFFFFF, &H808080, &HC0C0C0}
            For I As Integer = 0 To 9
                P(I) = Fixed(I)
            Next
            ' 10-249: 24 hues 15 degrees apart, five shades, each full and half saturated.
            Dim Shade As Double() = {255, 204, 153, 127, 76}
            For I As Integer = 10 To 249
                Dim Hue As Double = ((I - 10) \ 10) * 15.0
                Dim Sub10 As Integer = (I - 10) Mod 10
                Dim V As Double = Shade(Sub10 \ 2)
                Dim S As Double = If(Sub10 Mod 2 = 0, 1.0, 0.5)
                P(I) = Hsv(Hue, S, V)
            Next
            Dim Grays As Integer() = {51, 80, 105, 130, 190, 255}
            For I As Integer = 0 To 5
                P(250 + I) = Grays(I) * &H10101
            Next
            Palette = P
            Return P
        End Function

        Private Shared Function Hsv(ByVal Hue As Double, ByVal S As Double, ByVal V As Double) As Integer
            Dim C As Double = V * S, Lo As Double = V - C
            Dim H As Double = Hue / 60.0
            Dim X As Double = C * (1 - Math.Abs(H Mod 2 - 1))
            Dim R As Double, G As Double, B As Double
            Select Case CInt(Math.Floor(H))
                Case 0 : R = C : G = X
                Case 1 : R = X : G = C
                Case 2 : G = C : B = X
                Case 3 : G = X : B = C
                Case 4 : R = X : B = C
                Case Else : R = C : B = X
            End Select
            Return (CInt(Math.Floor(R + Lo)) << 16) Or (CInt(Math.Floor(G + Lo)) << 8) Or CInt(Math.Floor(B + Lo))
        End Function

        ''' <summary>The nearest index (1-255) to a colour.</summary>
        Public Shared Function LookUpAci(ByVal Red As Byte, ByVal Green As Byte, ByVal Blue As Byte) As Byte
            Dim P As Integer() = Table()
            Dim Best As Integer = 7, BestD As Long = Long.MaxValue
            For I As Integer = 1 To 255
                Dim Dr As Long = ((P(I) >> 16) And 255) - Red, Dg As Long = ((P(I) >> 8) And 255) - Green, Db As Long = (P(I) And 255) - Blue
                Dim D As Long = Dr * Dr + Dg * Dg + Db * Db
                If D < BestD Then BestD = D : Best = I
            Next
            Return CByte(Best)
        End Function

        ''' <summary>The colour of an index as &amp;HRRGGBB.</summary>
        Public Shared Function LookUpRgb(ByVal ColorIndex As Byte) As Integer
            Return Table()(ColorIndex)
        End Function
    End Structure

    ''' <summary>A transparency: ByLayer, ByBlock or an alpha (255 opaque).</summary>
    Public Structure Transparency
        Friend ReadOnly Method As Integer
        Public ReadOnly Property Alpha As Byte
        Public Sub New(ByVal Alpha As Byte)
            Method = 2 : _Alpha = Alpha
        End Sub
        Public Sub New(ByVal Method As TransparencyMethod)
            Me.Method = CInt(Method) : _Alpha = 255
        End Sub
        Public ReadOnly Property IsByLayer As Boolean
            Get
                Return Method = 0
            End Get
        End Property
        Public ReadOnly Property IsByBlock As Boolean
            Get
                Return Method = 1
            End Get
        End Property
        Public ReadOnly Property IsByAlpha As Boolean
            Get
                Return Method = 2
            End Get
        End Property
    End Structure

    Public Enum TransparencyMethod
        ByLayer = 0
        ByBlock = 1
        ByAlpha = 2
        ErrorValue = 3
    End Enum

End Namespace
