' Stand-in for Word's automation object "Word.Application" (called members only): a document of text and tables
' written as an HTML file to the folder in the setting TORNETIX_OFFICE (else the temp folder) after each change.
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Office

    <ProgId("Word.Application")>
    Public Class WordApplication
        Public Property Visible As Boolean
        Public ReadOnly Property Documents As New WordDocuments(Me)
        Public ReadOnly Property Selection As New WordSelection(Me)

        Public ReadOnly Property Application As WordApplication
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ActiveDocument As WordDocument
            Get
                Return Documents.Active
            End Get
        End Property
    End Class

    Public Class WordDocuments
        Private ReadOnly _App As WordApplication
        Private _Count As Integer
        Friend Active As WordDocument
        Friend Sub New(App As WordApplication)
            _App = App
        End Sub
        Public Function Add() As WordDocument
            _Count += 1
            Active = New WordDocument("Document" & _Count)
            Active.Save()
            Return Active
        End Function
    End Class

    Public Class WordDocument
        Public ReadOnly Property FullName As String
        ' The document's blocks in order: a String is a paragraph of HTML, a WordTable a table.
        Friend ReadOnly Blocks As New List(Of Object)
        Public ReadOnly Property Tables As New WordTables(Me)
        Public ReadOnly Property InlineShapes As New WordInlineShapes(Me)
        Friend Sub New(DocName As String)
            FullName = IO.Path.Combine(Folder(), DocName & ".htm")
        End Sub
        Friend Sub Save()
            Dim Out As New StringBuilder("<html><body>" & vbLf)
            For Each Blk As Object In Blocks
                If TypeOf Blk Is WordTable Then
                    Out.Append(DirectCast(Blk, WordTable).ToHtml)
                Else
                    Out.Append(CStr(Blk) & vbLf)
                End If
            Next
            Out.Append("</body></html>" & vbLf)
            IO.File.WriteAllText(FullName, Out.ToString, Encoding.UTF8)
        End Sub
    End Class

    Public Class WordSelection
        Private ReadOnly _App As WordApplication
        ''' <summary>
        ''' The fonts here and on WordRange are kept but never reach the saved HTML, whereas Word
        ''' formats the text with them.
        ''' </summary>
        Public ReadOnly Property Font As New WordFont
        Friend Sub New(App As WordApplication)
            _App = App
        End Sub
        Public ReadOnly Property Range As WordRange
            Get
                Return New WordRange(_App.ActiveDocument)
            End Get
        End Property
        ' The selection is an insertion point at the end of the document, so collapsing it changes nothing.
        Public Sub Collapse(Optional Direction As Integer = 1)
        End Sub
        ' Pastes the clipboard: its HTML fragment if it has one, else its text as paragraphs.
        Public Sub Paste()
            Dim Doc As WordDocument = _App.ActiveDocument
            If Windows.Forms.Clipboard.ContainsText(Windows.Forms.TextDataFormat.Html) Then
                Dim Htm As String = Windows.Forms.Clipboard.GetText(Windows.Forms.TextDataFormat.Html)
                Dim Beg As Integer = Htm.IndexOf("<!--StartFragment-->"), Fin As Integer = Htm.IndexOf("<!--EndFragment-->")
                If Beg >= 0 AndAlso Fin > Beg Then Htm = Htm.Substring(Beg + 20, Fin - Beg - 20)
                Doc.Blocks.Add(Htm)
            Else
                For Each Lin As String In Windows.Forms.Clipboard.GetText().Replace(vbCrLf, vbLf).Split(ControlChars.Lf)
                    Doc.Blocks.Add("<p>" & WebUtility.HtmlEncode(Lin).Replace(vbTab, "&#9;") & "</p>")
                Next
            End If
            Doc.Save()
        End Sub
    End Class

    Public Class WordFont
        Public Property Name As String = "Calibri"
        Public Property Size As Double = 11
        Public Property Bold As Boolean
        Public Property Color As Integer
    End Class

    ' A place in a document: the selection's end, or a table cell.
    Public Class WordRange
        Private ReadOnly _Doc As WordDocument
        Private ReadOnly _Table As WordTable
        Private ReadOnly _Row As Integer, _Col As Integer
        Public ReadOnly Property Font As New WordFont
        Friend Sub New(Doc As WordDocument, Optional Table As WordTable = Nothing, Optional Row As Integer = 0, Optional Col As Integer = 0)
            _Doc = Doc : _Table = Table : _Row = Row : _Col = Col
        End Sub
        ''' <summary>
        ''' Outside a table, setting Text appends a new paragraph and getting it gives an empty
        ''' string, unlike Word, where Range.Text replaces and returns the range's own text; a cell
        ''' also reads back without Word's end-of-cell marker.
        ''' </summary>
        Public Property Text As String
            Get
                If _Table Is Nothing Then Return ""
                Return _Table.Texts(_Row - 1, _Col - 1)
            End Get
            Set(value As String)
                If _Table Is Nothing Then
                    _Doc.Blocks.Add("<p>" & WebUtility.HtmlEncode(value) & "</p>")
                Else
                    _Table.Texts(_Row - 1, _Col - 1) = value
                End If
                _Doc.Save()
            End Set
        End Property
    End Class

    Public Class WordTables
        Private ReadOnly _Doc As WordDocument
        Friend Sub New(Doc As WordDocument)
            _Doc = Doc
        End Sub
        ''' <summary>
        ''' The Range and both behaviour arguments are ignored and the table always goes at the end,
        ''' whereas Word inserts it at the given range.
        ''' </summary>
        Public Function Add(Range As WordRange, NumRows As Integer, NumColumns As Integer, Optional DefaultTableBehavior As Object = Nothing, Optional AutoFitBehavior As Object = Nothing) As WordTable
            Dim Tbl As New WordTable(_Doc, NumRows, NumColumns)
            _Doc.Blocks.Add(Tbl)
            _Doc.Save()
            Return Tbl
        End Function
    End Class

    Public Class WordBorders
        Public Property InsideLineStyle As Integer
        Public Property OutsideLineStyle As Integer
    End Class

    Public Class WordTable
        Private ReadOnly _Doc As WordDocument
        Friend ReadOnly Texts(,) As String
        Public ReadOnly Property Borders As New WordBorders
        Friend Sub New(Doc As WordDocument, Rows As Integer, Cols As Integer)
            _Doc = Doc
            ReDim Texts(Rows - 1, Cols - 1)
        End Sub
        Public Function Cell(Row As Integer, Column As Integer) As WordCell
            Return New WordCell(New WordRange(_Doc, Me, Row, Column))
        End Function
        Public ReadOnly Property Columns As New ExcelColumns
        Friend Function ToHtml() As String
            Dim Out As New StringBuilder("<table border=""" & If(Borders.OutsideLineStyle <> 0, 1, 0) & """>" & vbLf)
            For R As Integer = 0 To Texts.GetUpperBound(0)
                Out.Append("<tr>")
                For C As Integer = 0 To Texts.GetUpperBound(1)
                    Out.Append("<td>" & WebUtility.HtmlEncode(If(Texts(R, C), "")) & "</td>")
                Next
                Out.Append("</tr>" & vbLf)
            Next
            Return Out.Append("</table>" & vbLf).ToString
        End Function
    End Class

    Public Class WordCell
        Public ReadOnly Property Range As WordRange
        Friend Sub New(Rng As WordRange)
            Range = Rng
        End Sub
    End Class

    Public Class WordInlineShapes
        Private ReadOnly _Doc As WordDocument
        Public ReadOnly Property Pictures As New List(Of String)
        Friend Sub New(Doc As WordDocument)
            _Doc = Doc
        End Sub
        ''' <summary>
        ''' Only the file name is recorded and Nothing is returned, unlike Word, which inserts the
        ''' picture and returns the new InlineShape.
        ''' </summary>
        Public Function AddPicture(FileName As String, LinkToFile As Boolean, SaveWithDocument As Boolean, Range As WordRange) As Object
            Pictures.Add(FileName)
            Return Nothing
        End Function
    End Class

End Namespace
