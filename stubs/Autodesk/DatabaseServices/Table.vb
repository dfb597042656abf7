' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): tables (ACAD_TABLE) with cells, rows, columns and table styles.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum CellAlignment
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
    End Enum

    <Flags>
    Public Enum RowType
        Unknown = 0
        DataRow = 1
        TitleRow = 2
        HeaderRow = 4
    End Enum

    Public Enum ContentType
        None = 0
        MTextContent = 1
        BlockContent = 2
    End Enum

    <Flags>
    Public Enum TableCopyOptions
        None = 0
        SkipValue = 65536
    End Enum

    <Flags>
    Public Enum FormatOption
        None = 0
        ForEditing = 1
        ForExpression = 2
        UseMaximumPrecision = 4
        IgnoreMtextFormat = 8
    End Enum

    ''' <summary>A table style: its text heights and colours by row type, margins and suppressed rows.</summary>
    Public Class TableStyle
        Inherits DBObject
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property IsTitleSuppressed As Boolean
        Public Property IsHeaderSuppressed As Boolean
        Public Property HorizontalCellMargin As Double = 1.5
        Public Property VerticalCellMargin As Double = 1.5
        Friend DataHeight As Double = 4.5
        Friend HeaderHeight As Double = 4.5
        Friend TitleHeight As Double = 6
        Friend Backgrounds As New StateList(Of Colors.Color) From {Nothing, Nothing, Nothing}
        Private Shared Function Slot(ByVal Row As RowType) As Integer
            Return If(Row = RowType.TitleRow, 2, If(Row = RowType.HeaderRow, 1, 0))
        End Function
        Public Function TextHeight(ByVal Row As RowType) As Double
            Return If(Row = RowType.TitleRow, TitleHeight, If(Row = RowType.HeaderRow, HeaderHeight, DataHeight))
        End Function
        Public Sub SetTextHeight(ByVal Height As Double, ByVal Rows As Integer)
            If (Rows And RowType.DataRow) <> 0 Then DataHeight = Height
            If (Rows And RowType.HeaderRow) <> 0 Then HeaderHeight = Height
            If (Rows And RowType.TitleRow) <> 0 Then TitleHeight = Height
        End Sub
        Public Function BackgroundColor(ByVal Row As RowType) As Colors.Color
            Return If(Backgrounds(Slot(Row)), Colors.Color.FromColorIndex(Colors.ColorMethod.None, 257))
        End Function
        Public Sub SetBackgroundColor(ByVal Color As Colors.Color, ByVal Rows As Integer)
            For Each R As RowType In {RowType.DataRow, RowType.HeaderRow, RowType.TitleRow}
                If (Rows And R) <> 0 Then Backgrounds(Slot(R)) = Color
            Next
        End Sub
    End Class

    ''' <summary>Stand-in's own: what one cell holds.</summary>
    Public Class CellData
        Public Text As String = ""
        Public Value As Object
        Public TextHeight As Double
        Public Alignment As CellAlignment = CellAlignment.TopLeft
        Public HasAlignment As Boolean
        Public BackgroundColor As Colors.Color
        Public ContentColor As Colors.Color
        Public BlockId As ObjectId
        Public IsAutoScale As Boolean = True
        Public Scale As Double = 1.0
        Public MergedInto As Integer = -1
        Public AttributeValues As String = ""
    End Class

    ''' <summary>A table: rows by columns of cells, placed down and right from its position (top left corner).</summary>
    <DxfName("ACAD_TABLE")>
    Public Class Table
        Inherits BlockReference

        Friend RowHeights As New StateList(Of Double)
        Friend ColumnWidths As New StateList(Of Double)
        Friend ColumnNames As New StateList(Of String)
        Friend CellList As New StateList(Of CellData)
        Friend StyleRef As TableStyle
        Public Property BreakEnabled As Boolean
        Public Property Direction As Vector3d = Vector3d.XAxis
        Friend Suppressed As Boolean

        ''' <summary>A new table has one row and one column, 1 high and 1 wide, as the host's (the program inserts the rest around it).</summary>
        Public Sub New()
            RowHeights.Add(1) : ColumnWidths.Add(1) : ColumnNames.Add("") : CellList.Add(New CellData())
        End Sub

        Friend ReadOnly Property NumRows As Integer
            Get
                Return RowHeights.Count
            End Get
        End Property
        Friend ReadOnly Property NumColumns As Integer
            Get
                Return ColumnWidths.Count
            End Get
        End Property
        Friend Function Data(ByVal Row As Integer, ByVal Col As Integer) As CellData
            If Row < 0 OrElse Row >= NumRows OrElse Col < 0 OrElse Col >= NumColumns Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex, "cell " & Row & "," & Col)
            Return CellList(Row * NumColumns + Col)
        End Function

        <NoFile>
        Public Property TableStyle As ObjectId
            Get
                If StyleRef Is Nothing AndAlso Db IsNot Nothing Then Return Db.Tablestyle
                Return If(StyleRef Is Nothing, ObjectId.Null, StyleRef.ObjectId)
            End Get
            Set(ByVal Value As ObjectId)
                StyleRef = CType(Value.Target, TableStyle)
            End Set
        End Property
        Friend Function Style() As TableStyle
            If StyleRef IsNot Nothing Then Return StyleRef
            If Db IsNot Nothing AndAlso Not Db.Tablestyle.IsNull Then Return CType(Db.Tablestyle.Target, TableStyle)
            Return New TableStyle()
        End Function

        Public Sub SetSize(ByVal Rows As Integer, ByVal Columns As Integer)
            RowHeights.Clear() : ColumnWidths.Clear() : ColumnNames.Clear() : CellList.Clear()
            For I As Integer = 1 To Rows
                RowHeights.Add(Style().TextHeight(RowType.DataRow) + 2 * Style().VerticalCellMargin)
            Next
            For J As Integer = 1 To Columns
                ColumnWidths.Add(60) : ColumnNames.Add("")
            Next
            For K As Integer = 1 To Rows * Columns
                CellList.Add(New CellData())
            Next
        End Sub

        Public ReadOnly Property Rows As RowsCollection
            Get
                Return New RowsCollection(Me)
            End Get
        End Property
        Public ReadOnly Property Columns As ColumnsCollection
            Get
                Return New ColumnsCollection(Me)
            End Get
        End Property
        Public ReadOnly Property Cells As CellRange
            Get
                Return New CellRange(Me, -1, -1, -1, -1)
            End Get
        End Property

        Public Property Width As Double
            Get
                Return ColumnWidths.Sum()
            End Get
            Set(ByVal Value As Double)
                Dim W As Double = Width
                If W = 0 Then Return
                For J As Integer = 0 To NumColumns - 1
                    ColumnWidths(J) *= Value / W
                Next
            End Set
        End Property
        Public ReadOnly Property Height As Double
            Get
                Return RowHeights.Sum()
            End Get
        End Property

        Public Sub InsertRows(ByVal Row As Integer, ByVal Height As Double, ByVal Count As Integer)
            For K As Integer = 1 To Count
                RowHeights.Insert(Row, Height)
                For J As Integer = 0 To NumColumns - 1
                    CellList.Insert(Row * NumColumns, New CellData())
                Next
            Next
        End Sub
        Public Sub DeleteRows(ByVal Row As Integer, ByVal Count As Integer)
            For K As Integer = 1 To Count
                RowHeights.RemoveAt(Row)
                CellList.RemoveRange(Row * NumColumns, NumColumns)
            Next
        End Sub
        Public Sub InsertColumns(ByVal Col As Integer, ByVal Width As Double, ByVal Count As Integer)
            For K As Integer = 1 To Count
                Dim OldN As Integer = NumColumns
                For R As Integer = NumRows - 1 To 0 Step -1
                    CellList.Insert(R * OldN + Col, New CellData())
                Next
                ColumnWidths.Insert(Col, Width) : ColumnNames.Insert(Col, "")
            Next
        End Sub
        Public Sub DeleteColumns(ByVal Col As Integer, ByVal Count As Integer)
            For K As Integer = 1 To Count
                Dim OldN As Integer = NumColumns
                For R As Integer = NumRows - 1 To 0 Step -1
                    CellList.RemoveAt(R * OldN + Col)
                Next
                ColumnWidths.RemoveAt(Col) : ColumnNames.RemoveAt(Col)
            Next
        End Sub
        ''' <summary>The cells of the range join into its top left cell.</summary>
        Public Sub MergeCells(ByVal Range As CellRange)
            For R As Integer = Range.TopRow To Range.BottomRow
                For C As Integer = Range.LeftColumn To Range.RightColumn
                    If R <> Range.TopRow OrElse C <> Range.LeftColumn Then Data(R, C).MergedInto = Range.TopRow * NumColumns + Range.LeftColumn
                Next
            Next
        End Sub
        ''' <summary>Row heights grow to fit their texts; nothing else to lay out (the stand-in draws nothing).</summary>
        Public Sub GenerateLayout()
            For R As Integer = 0 To NumRows - 1
                Dim Need As Double = 0
                For C As Integer = 0 To NumColumns - 1
                    Dim D As CellData = Data(R, C)
                    Dim H As Double = If(D.TextHeight > 0, D.TextHeight, Style().TextHeight(RowType.DataRow))
                    ' Only CR LF breaks in the format-stripped text count as lines, and nothing
                    ' wraps at the column width. The host's layout does wrap cell text to the
                    ' column width and raises the row to fit, so in this stub a long single-line
                    ' text never makes its row taller.
                    Dim Lines As Integer = Math.Max(1, MText.StripFormat(D.Text).Split({vbCrLf}, StringSplitOptions.None).Length)
                    Need = Math.Max(Need, Lines * H * TextMeasure.LineSpacing - H * (TextMeasure.LineSpacing - 1) + 2 * Style().VerticalCellMargin)
                Next
                If Need > RowHeights(R) Then RowHeights(R) = Need
            Next
        End Sub
        ''' <summary>
        ''' ForceUpdate is ignored and no graphics are rebuilt here. The host's method regenerates
        ''' the table's block, while this stub only reruns the row-height pass of GenerateLayout.
        ''' </summary>
        Public Sub RecomputeTableBlock(ByVal ForceUpdate As Boolean)
            GenerateLayout()
        End Sub
        Public Sub SuppressRegenerateTable(ByVal Suppress As Boolean)
            Suppressed = Suppress
        End Sub
        ''' <summary>Copies the source's cells of SrcRange into this table's DestRange (values left out with SkipValue).</summary>
        Public Sub CopyFrom(ByVal Source As Table, ByVal Options As TableCopyOptions, ByVal SrcRange As CellRange, ByVal DestRange As CellRange)
            If NumRows = 0 Then SetSize(Source.NumRows, Source.NumColumns)
            For R As Integer = 0 To SrcRange.BottomRow - SrcRange.TopRow
                For C As Integer = 0 To SrcRange.RightColumn - SrcRange.LeftColumn
                    Dim S As CellData = Source.Data(SrcRange.TopRow + R, SrcRange.LeftColumn + C)
                    Dim D As CellData = Data(DestRange.TopRow + R, DestRange.LeftColumn + C)
                    D.TextHeight = S.TextHeight : D.Alignment = S.Alignment : D.HasAlignment = S.HasAlignment
                    D.BackgroundColor = S.BackgroundColor : D.ContentColor = S.ContentColor
                    If (Options And TableCopyOptions.SkipValue) = 0 Then D.Text = S.Text : D.Value = S.Value : D.BlockId = S.BlockId
                Next
            Next
            For R As Integer = 0 To Math.Min(Source.NumRows, NumRows) - 1
                RowHeights(R) = Source.RowHeights(R)
            Next
            For C As Integer = 0 To Math.Min(Source.NumColumns, NumColumns) - 1
                ColumnWidths(C) = Source.ColumnWidths(C)
            Next
        End Sub

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim Dx As Vector3d = Direction.GetNormal()
            Dim Dy As Vector3d = Normal.GetNormal().CrossProduct(Dx)
            Return New List(Of Point3d) From {Position, Position + Dx * Width, Position + Dx * Width - Dy * Height, Position - Dy * Height}
        End Function

        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Dim Sc As Double = Direction.TransformBy(Transform).Length
            Position = Position.TransformBy(Transform)
            Direction = Direction.TransformBy(Transform).GetNormal()
            Normal = Normal.TransformBy(Transform).GetNormal()
            For I As Integer = 0 To RowHeights.Count - 1
                RowHeights(I) *= Sc
            Next
            For I As Integer = 0 To ColumnWidths.Count - 1
                ColumnWidths(I) *= Sc
            Next
        End Sub

        ''' <summary>The grid lines and one MText per non-empty cell.</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            Dim Dx As Vector3d = Direction.GetNormal()
            Dim Dy As Vector3d = Normal.GetNormal().CrossProduct(Dx)
            Dim Y As Double = 0
            ' Every row line spans the full width and every column line the full height, straight
            ' through merged cells. The host's explode leaves out the borders inside a merged cell
            ' and also gives the block of a block cell, which this stub never emits.
            For R As Integer = 0 To NumRows
                EntitySet.Add(New Line(Position - Dy * Y, Position - Dy * Y + Dx * Width))
                If R < NumRows Then Y += RowHeights(R)
            Next
            Dim X As Double = 0
            For C As Integer = 0 To NumColumns
                EntitySet.Add(New Line(Position + Dx * X, Position + Dx * X - Dy * Height))
                If C < NumColumns Then X += ColumnWidths(C)
            Next
            Y = 0
            For R As Integer = 0 To NumRows - 1
                X = 0
                For C As Integer = 0 To NumColumns - 1
                    Dim D As CellData = Data(R, C)
                    If D.Text <> "" AndAlso D.MergedInto < 0 Then
                        ' Text is always attached top left inside the margins, whatever the cell's
                        ' Alignment, whereas the host places exploded cell text by the cell's
                        ' alignment. A merged top-left cell also wraps at its own column's width
                        ' only.
                        Dim M As New MText() With {.Contents = D.Text, .TextHeight = If(D.TextHeight > 0, D.TextHeight, Style().TextHeight(RowType.DataRow)), .Attachment = AttachmentPoint.TopLeft, .Width = ColumnWidths(C) - 2 * Style().HorizontalCellMargin, .Normal = Normal}
                        M.Location = Position + Dx * (X + Style().HorizontalCellMargin) - Dy * (Y + Style().VerticalCellMargin)
                        M.Direction = Dx
                        EntitySet.Add(M)
                    End If
                    X += ColumnWidths(C)
                Next
                Y += RowHeights(R)
            Next
            For Each E As Entity In EntitySet
                If E.Layer = "" Then E.SetPropertiesFrom(Me)
            Next
        End Sub
    End Class

    ''' <summary>A rectangle of cells of a table (-1 for the whole table).</summary>
    Public Class CellRange
        Friend ReadOnly Tbl As Table
        Friend ReadOnly R0 As Integer, C0 As Integer, R1 As Integer, C1 As Integer
        Friend Sub New(ByVal Tbl As Table, ByVal R0 As Integer, ByVal C0 As Integer, ByVal R1 As Integer, ByVal C1 As Integer)
            Me.Tbl = Tbl : Me.R0 = R0 : Me.C0 = C0 : Me.R1 = R1 : Me.C1 = C1
        End Sub
        Default Public ReadOnly Property Item(ByVal Row As Integer, ByVal Col As Integer) As Cell
            Get
                Tbl.Data(Row, Col)
                Return New Cell(Tbl, Row, Col)
            End Get
        End Property
        Friend Iterator Function All() As IEnumerable(Of CellData)
            Dim Ra As Integer = If(R0 < 0, 0, R0), Rb As Integer = If(R0 < 0, Tbl.NumRows - 1, R1)
            Dim Ca As Integer = If(C0 < 0, 0, C0), Cb As Integer = If(C0 < 0, Tbl.NumColumns - 1, C1)
            For R As Integer = Ra To Rb
                For C As Integer = Ca To Cb
                    Yield Tbl.Data(R, C)
                Next
            Next
        End Function
        Friend Function First() As CellData
            Return All().First()
        End Function
        Public Property TextString As String
            Get
                Return First().Text
            End Get
            Set(ByVal Value As String)
                For Each D As CellData In All()
                    D.Text = If(Value, "") : D.Value = Value
                Next
            End Set
        End Property
        Public Function GetTextString(ByVal Option1 As FormatOption) As String
            Dim T As String = First().Text
            Return If((Option1 And FormatOption.IgnoreMtextFormat) <> 0, MText.StripFormat(T), T)
        End Function
        Public Property Value As Object
            Get
                Return First().Value
            End Get
            Set(ByVal V As Object)
                For Each D As CellData In All()
                    D.Value = V : D.Text = Convert.ToString(V, Globalization.CultureInfo.CurrentCulture)
                Next
            End Set
        End Property
        Public Property TextHeight As Double?
            Get
                Dim H As Double = First().TextHeight
                Return If(H > 0, H, Tbl.Style().TextHeight(RowType.DataRow))
            End Get
            Set(ByVal V As Double?)
                For Each D As CellData In All()
                    D.TextHeight = V.GetValueOrDefault()
                Next
            End Set
        End Property
        Public Property Alignment As CellAlignment
            Get
                Return First().Alignment
            End Get
            Set(ByVal V As CellAlignment)
                For Each D As CellData In All()
                    D.Alignment = V : D.HasAlignment = True
                Next
            End Set
        End Property
        Public Property BackgroundColor As Colors.Color
            Get
                Return First().BackgroundColor
            End Get
            Set(ByVal V As Colors.Color)
                For Each D As CellData In All()
                    D.BackgroundColor = V
                Next
            End Set
        End Property
        Public Property ContentColor As Colors.Color
            Get
                Return First().ContentColor
            End Get
            Set(ByVal V As Colors.Color)
                For Each D As CellData In All()
                    D.ContentColor = V
                Next
            End Set
        End Property
        Public Property BlockTableRecordId As ObjectId
            Get
                Return First().BlockId
            End Get
            Set(ByVal V As ObjectId)
                For Each D As CellData In All()
                    D.BlockId = V
                Next
            End Set
        End Property
        Public ReadOnly Property Contents As CellContentsCollection
            Get
                Return New CellContentsCollection(Me)
            End Get
        End Property
        ''' <summary>The value of the block attribute AttDefId in the cell's block (kept with the cell).</summary>
        Public Sub SetBlockAttributeValue(ByVal AttDefId As ObjectId, ByVal Value As String)
            Dim D As CellData = First()
            Dim Def As AttributeDefinition = TryCast(AttDefId.Target, AttributeDefinition)
            Dim Key As String = If(Def Is Nothing, AttDefId.Handle.ToString(), Def.Tag)
            Dim Pairs As List(Of String) = D.AttributeValues.Split({ChrW(1)}, StringSplitOptions.RemoveEmptyEntries).Where(Function(P) Not P.StartsWith(Key & ChrW(2))).ToList()
            Pairs.Add(Key & ChrW(2) & Value)
            D.AttributeValues = String.Join(ChrW(1), Pairs)
        End Sub
        Public Function GetBlockAttributeValue(ByVal AttDefId As ObjectId) As String
            Dim Def As AttributeDefinition = TryCast(AttDefId.Target, AttributeDefinition)
            Dim Key As String = If(Def Is Nothing, AttDefId.Handle.ToString(), Def.Tag)
            For Each P As String In First().AttributeValues.Split({ChrW(1)}, StringSplitOptions.RemoveEmptyEntries)
                If P.StartsWith(Key & ChrW(2)) Then Return P.Substring(Key.Length + 1)
            Next
            Return If(Def Is Nothing, "", Def.TextString)
        End Function
    End Class

    ''' <summary>The contents of a cell: one content (its text or block).</summary>
    Public Class CellContentsCollection
        Private ReadOnly Owner As CellRange
        Friend Sub New(ByVal Owner As CellRange)
            Me.Owner = Owner
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                ' Always one content: in the host a cell can hold several contents, and Count
                ' gives how many it has.
                Return 1
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As CellContent
            Get
                If Index <> 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
                Return New CellContent(Owner)
            End Get
        End Property
        ''' <summary>
        ''' Adds nothing: it returns a view of the cell's one content, while the host's Add appends
        ''' a new content to the cell.
        ''' </summary>
        Public Function Add() As CellContent
            Return New CellContent(Owner)
        End Function
    End Class

    Public Class CellContent
        Private ReadOnly Owner As CellRange
        Friend Sub New(ByVal Owner As CellRange)
            Me.Owner = Owner
        End Sub
        Public Property TextString As String
            Get
                Return Owner.TextString
            End Get
            Set(ByVal Value As String)
                Owner.TextString = Value
            End Set
        End Property
        Public Property TextHeight As Double
            Get
                Return Owner.TextHeight.Value
            End Get
            Set(ByVal Value As Double)
                Owner.TextHeight = Value
            End Set
        End Property
        Public Property BlockTableRecordId As ObjectId
            Get
                Return Owner.BlockTableRecordId
            End Get
            Set(ByVal Value As ObjectId)
                Owner.BlockTableRecordId = Value
            End Set
        End Property
        Public Property ContentColor As Colors.Color
            Get
                Return Owner.ContentColor
            End Get
            Set(ByVal Value As Colors.Color)
                Owner.ContentColor = Value
            End Set
        End Property
        ''' <summary>Whether a block content fits the cell (True) or keeps Scale.</summary>
        Public Property IsAutoScale As Boolean
            Get
                Return Owner.First().IsAutoScale
            End Get
            Set(ByVal Value As Boolean)
                For Each D As CellData In Owner.All()
                    D.IsAutoScale = Value
                Next
            End Set
        End Property
        Public Property Scale As Double
            Get
                Return Owner.First().Scale
            End Get
            Set(ByVal Value As Double)
                For Each D As CellData In Owner.All()
                    D.Scale = Value
                Next
            End Set
        End Property
        Public ReadOnly Property ContentTypes As ContentType
            Get
                Return If(Owner.BlockTableRecordId.IsNull, ContentType.MTextContent, ContentType.BlockContent)
            End Get
        End Property
    End Class

    Partial Public Class CellRange
        Public ReadOnly Property TopRow As Integer
            Get
                Return R0
            End Get
        End Property
        Public ReadOnly Property LeftColumn As Integer
            Get
                Return C0
            End Get
        End Property
        Public ReadOnly Property BottomRow As Integer
            Get
                Return R1
            End Get
        End Property
        Public ReadOnly Property RightColumn As Integer
            Get
                Return C1
            End Get
        End Property
        Public Shared Function Create(ByVal Tbl As Table, ByVal TopRow As Integer, ByVal LeftColumn As Integer, ByVal BottomRow As Integer, ByVal RightColumn As Integer) As CellRange
            Return New CellRange(Tbl, TopRow, LeftColumn, BottomRow, RightColumn)
        End Function
    End Class

    ''' <summary>One cell of a table.</summary>
    Public Class Cell
        Inherits CellRange
        Friend Sub New(ByVal Tbl As Table, ByVal R As Integer, ByVal C As Integer)
            MyBase.New(Tbl, R, C, R, C)
        End Sub
    End Class

    Public Class Row
        Inherits CellRange
        Friend Sub New(ByVal Tbl As Table, ByVal R As Integer)
            MyBase.New(Tbl, R, 0, R, Tbl.NumColumns - 1)
        End Sub
        Public Property Height As Double
            Get
                Return Tbl.RowHeights(R0)
            End Get
            Set(ByVal Value As Double)
                Tbl.RowHeights(R0) = Value
            End Set
        End Property
    End Class

    Public Class Column
        Inherits CellRange
        Friend Sub New(ByVal Tbl As Table, ByVal C As Integer)
            MyBase.New(Tbl, 0, C, Tbl.NumRows - 1, C)
        End Sub
        Public Property Width As Double
            Get
                Return Tbl.ColumnWidths(C0)
            End Get
            Set(ByVal Value As Double)
                Tbl.ColumnWidths(C0) = Value
            End Set
        End Property
        Public Property Name As String
            Get
                Return Tbl.ColumnNames(C0)
            End Get
            Set(ByVal Value As String)
                Tbl.ColumnNames(C0) = Value
            End Set
        End Property
    End Class

    Public Class RowsCollection
        Implements IEnumerable(Of Row)
        Private ReadOnly Tbl As Table
        Friend Sub New(ByVal Tbl As Table)
            Me.Tbl = Tbl
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Tbl.NumRows
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Row
            Get
                If Index < 0 OrElse Index >= Tbl.NumRows Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
                Return New Row(Tbl, Index)
            End Get
        End Property
        ''' <summary>Setting the height sets every row's.</summary>
        Public WriteOnly Property Height As Double
            Set(ByVal Value As Double)
                For I As Integer = 0 To Tbl.NumRows - 1
                    Tbl.RowHeights(I) = Value
                Next
            End Set
        End Property
        Public Function GetEnumerator() As IEnumerator(Of Row) Implements IEnumerable(Of Row).GetEnumerator
            Return Enumerable.Range(0, Tbl.NumRows).Select(Function(I) New Row(Tbl, I)).GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ColumnsCollection
        Implements IEnumerable(Of Column)
        Private ReadOnly Tbl As Table
        Friend Sub New(ByVal Tbl As Table)
            Me.Tbl = Tbl
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Tbl.NumColumns
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Column
            Get
                If Index < 0 OrElse Index >= Tbl.NumColumns Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
                Return New Column(Tbl, Index)
            End Get
        End Property
        ''' <summary>Reading gives the first column's width; setting sets every column's.</summary>
        Public Property Width As Double
            Get
                Return If(Tbl.NumColumns = 0, 0, Tbl.ColumnWidths(0))
            End Get
            Set(ByVal Value As Double)
                For I As Integer = 0 To Tbl.NumColumns - 1
                    Tbl.ColumnWidths(I) = Value
                Next
            End Set
        End Property
        Public Function GetEnumerator() As IEnumerator(Of Column) Implements IEnumerable(Of Column).GetEnumerator
            Return Enumerable.Range(0, Tbl.NumColumns).Select(Function(I) New Column(Tbl, I)).GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
