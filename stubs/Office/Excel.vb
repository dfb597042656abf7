' Stand-in for Excel's automation object "Excel.Application" (called members only): a workbook of cells written as a
' CSV file to the folder in the setting TORNETIX_OFFICE (else the temp folder) whenever the screen would update.
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Office

    Public Module OfficeFiles
        ' The folder the stand-in's workbooks and documents go to.
        Public Function Folder() As String
            Dim Fol As String = Environment.GetEnvironmentVariable("TORNETIX_OFFICE")
            If String.IsNullOrEmpty(Fol) Then Fol = IO.Path.Combine(IO.Path.GetTempPath, "TorneTix-Office")
            IO.Directory.CreateDirectory(Fol)
            Return Fol
        End Function
    End Module

    <ProgId("Excel.Application")>
    Public Class ExcelApplication
        ''' <summary>
        ''' Visible, Calculation, Interactive and DisplayAlerts are only stored here and change
        ''' nothing, whereas Excel acts on each of them.
        ''' </summary>
        Public Property Visible As Boolean
        Public Property Calculation As Integer = -4105
        Public Property Interactive As Boolean = True
        Public Property DisplayAlerts As Boolean = True
        Public ReadOnly Property Workbooks As New ExcelWorkbooks(Me)
        Private _ScreenUpdating As Boolean = True
        Friend ActiveRow As Integer = 1, ActiveCol As Integer = 1
        Friend SelFirst As New Drawing.Point(1, 1), SelLast As New Drawing.Point(1, 1) ' X = column, Y = row

        Public ReadOnly Property Application As ExcelApplication
            Get
                Return Me
            End Get
        End Property

        Public Property ScreenUpdating As Boolean
            Get
                Return _ScreenUpdating
            End Get
            Set(value As Boolean)
                _ScreenUpdating = value
                If value Then Changed()
            End Set
        End Property

        Public ReadOnly Property ActiveSheet As ExcelWorksheet
            Get
                Return Workbooks.Active.Sheet
            End Get
        End Property

        Public Function Cells(Row As Integer, Column As Integer) As ExcelRange
            Return New ExcelRange(Me, Row, Column, Row, Column)
        End Function

        Public ReadOnly Property ActiveCell As ExcelRange
            Get
                Return New ExcelRange(Me, ActiveRow, ActiveCol, ActiveRow, ActiveCol)
            End Get
        End Property

        Public ReadOnly Property Selection As ExcelRange
            Get
                Return New ExcelRange(Me, SelFirst.Y, SelFirst.X, SelLast.Y, SelLast.X)
            End Get
        End Property

        ' The workbook is written when the screen would show the change.
        Friend Sub Changed()
            If _ScreenUpdating AndAlso Workbooks.Active IsNot Nothing Then Workbooks.Active.Save()
        End Sub
    End Class

    Public Class ExcelWorkbooks
        Private ReadOnly _App As ExcelApplication
        Private ReadOnly _Books As New List(Of ExcelWorkbook)
        Friend Active As ExcelWorkbook
        Friend Sub New(App As ExcelApplication)
            _App = App
        End Sub
        Public Function Add() As ExcelWorkbook
            Active = New ExcelWorkbook(_App, "Book" & (_Books.Count + 1))
            _Books.Add(Active)
            Return Active
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return _Books.Count
            End Get
        End Property
    End Class

    Public Class ExcelWorkbook
        Public ReadOnly Property Name As String
        Public ReadOnly Property FullName As String
        Public ReadOnly Property Sheet As ExcelWorksheet
        Friend Sub New(App As ExcelApplication, BookName As String)
            Name = BookName
            FullName = IO.Path.Combine(Folder(), BookName & ".csv")
            Sheet = New ExcelWorksheet(App)
        End Sub
        ' Writes the used cells as CSV (rows 1..max, columns 1..max).
        Friend Sub Save()
            Dim MaxRow As Integer = 0, MaxCol As Integer = 0
            For Each Key As Drawing.Point In Sheet.Values.Keys
                MaxRow = Math.Max(MaxRow, Key.Y) : MaxCol = Math.Max(MaxCol, Key.X)
            Next
            Dim Out As New StringBuilder
            For Row As Integer = 1 To MaxRow
                Dim Fields As New List(Of String)
                For Col As Integer = 1 To MaxCol
                    Dim Val As Object = Nothing
                    Sheet.Values.TryGetValue(New Drawing.Point(Col, Row), Val)
                    Dim S As String = If(Val Is Nothing, "", Convert.ToString(Val, Globalization.CultureInfo.InvariantCulture))
                    If S.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then S = """" & S.Replace("""", """""") & """"
                    Fields.Add(S)
                Next
                Out.AppendLine(String.Join(",", Fields))
            Next
            IO.File.WriteAllText(FullName, Out.ToString, Encoding.UTF8)
        End Sub
    End Class

    Public Class ExcelWorksheet
        Private ReadOnly _App As ExcelApplication
        Friend ReadOnly Values As New Dictionary(Of Drawing.Point, Object)
        Friend ReadOnly Formats As New Dictionary(Of Drawing.Point, ExcelFont)
        Public ReadOnly Property Shapes As New ExcelShapes
        Friend Sub New(App As ExcelApplication)
            _App = App
        End Sub
        Public ReadOnly Property Columns As ExcelColumns
            Get
                Return New ExcelColumns
            End Get
        End Property
        ' Pastes the clipboard's text (tab-separated rows) at the active cell; the pasted block becomes the selection.
        Public Sub Paste()
            ' Only the clipboard's text is read and every pasted cell keeps its string, where
            ' Excel also pastes other clipboard formats and turns numeric text into numbers.
            Dim Txt As String = Windows.Forms.Clipboard.GetText()
            If String.IsNullOrEmpty(Txt) Then Return
            Dim Lines() As String = Txt.Replace(vbCrLf, vbLf).TrimEnd(ControlChars.Lf).Split(ControlChars.Lf)
            Dim MaxCol As Integer = 0
            For R As Integer = 0 To Lines.Length - 1
                Dim Cols() As String = Lines(R).Split(ControlChars.Tab)
                For C As Integer = 0 To Cols.Length - 1
                    Values(New Drawing.Point(_App.ActiveCol + C, _App.ActiveRow + R)) = Cols(C)
                Next
                MaxCol = Math.Max(MaxCol, Cols.Length)
            Next
            _App.SelFirst = New Drawing.Point(_App.ActiveCol, _App.ActiveRow)
            _App.SelLast = New Drawing.Point(_App.ActiveCol + Math.Max(MaxCol, 1) - 1, _App.ActiveRow + Lines.Length - 1)
            _App.Changed()
        End Sub
    End Class

    Public Class ExcelColumns
        ' Column widths are not kept in a CSV file.
        Public Sub AutoFit()
        End Sub
    End Class

    Public Class ExcelShapes
        Public ReadOnly Property Pictures As New List(Of String)
        ''' <summary>
        ''' Only the file name is recorded and Nothing is returned, unlike Excel, which places the
        ''' picture on the sheet and returns the new Shape.
        ''' </summary>
        Public Function AddPicture(FileName As String, LinkToFile As Boolean, SaveWithDocument As Boolean, Left As Single, Top As Single, Width As Single, Height As Single) As Object
            Pictures.Add(FileName)
            Return Nothing
        End Function
    End Class

    Public Class ExcelFont
        Public Property Name As String = "Calibri"
        Public Property Size As Double = 11
        Public Property Bold As Boolean
        Public Property Color As Integer
    End Class

    ' A block of cells; a one-cell range reads and writes its value.
    Public Class ExcelRange
        Implements IEnumerable
        Private ReadOnly _App As ExcelApplication
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Private ReadOnly _LastRow As Integer, _LastCol As Integer
        ''' <summary>
        ''' WrapText, HorizontalAlignment, NumberFormat and ColumnWidth live only on this range
        ''' object, so a new range for the same cell reads the defaults again and the saved CSV
        ''' never shows them, unlike Excel, where they belong to the cells.
        ''' </summary>
        Public Property WrapText As Boolean
        Public Property HorizontalAlignment As Integer
        Public Property NumberFormat As String = "General"
        Public Property ColumnWidth As Double = 8.43
        Friend Sub New(App As ExcelApplication, Row1 As Integer, Col1 As Integer, Row2 As Integer, Col2 As Integer)
            _App = App : Row = Row1 : Column = Col1 : _LastRow = Row2 : _LastCol = Col2
        End Sub
        Private ReadOnly Property Key As Drawing.Point
            Get
                Return New Drawing.Point(Column, Row)
            End Get
        End Property
        Public Sub Activate()
            _App.ActiveRow = Row : _App.ActiveCol = Column
            _App.SelFirst = Key : _App.SelLast = Key
        End Sub
        ''' <summary>
        ''' Reads and writes only the range's first cell, unlike Excel, where Value on a multi-cell
        ''' range gets or sets a two-dimensional array covering all its cells.
        ''' </summary>
        Public Property Value As Object
            Get
                Dim Val As Object = Nothing
                _App.ActiveSheet.Values.TryGetValue(Key, Val)
                Return Val
            End Get
            Set(value As Object)
                _App.ActiveSheet.Values(Key) = value
                _App.Changed()
            End Set
        End Property
        Public ReadOnly Property Font As ExcelFont
            Get
                Dim Fnt As ExcelFont = Nothing
                If Not _App.ActiveSheet.Formats.TryGetValue(Key, Fnt) Then
                    Fnt = New ExcelFont
                    _App.ActiveSheet.Formats(Key) = Fnt
                End If
                Return Fnt
            End Get
        End Property
        ' Cell position in points at the standard size (64 x 20 px at 96 dpi).
        Public ReadOnly Property Left As Double
            Get
                Return (Column - 1) * 48.0
            End Get
        End Property
        Public ReadOnly Property Top As Double
            Get
                Return (Row - 1) * 15.0
            End Get
        End Property
        Public ReadOnly Property Width As Double
            Get
                Return (_LastCol - Column + 1) * 48.0
            End Get
        End Property
        Public ReadOnly Property Columns As ExcelColumns
            Get
                Return New ExcelColumns
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim Cells As New List(Of ExcelRange)
            For R As Integer = Row To _LastRow
                For C As Integer = Column To _LastCol
                    Cells.Add(New ExcelRange(_App, R, C, R, C))
                Next
            Next
            Return Cells.GetEnumerator
        End Function
    End Class

End Namespace
