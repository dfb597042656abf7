' Helpers for building and resizing AutoCAD Table entities. Initialize lays out a new table from a
' list of TableColumn definitions, adding title and header rows only where the current table style
' does not suppress them. HeaderRow and FirstRow turn those same suppress flags into row indices,
' which Initialize and SetDataRowCount rely on. SetDataRowCount grows or shrinks the data area,
' then restores style formatting to the title and header and copies the first data row's format
' downward. AutoSizeColumns sizes columns by measured text and SetWidth scales them by proportion,
' while SetBlock and SetBlockAttr place a block and its attribute values in a cell. Objects are
' read through ObjectId.GetObject, so callers must run these routines inside an open transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows

Imports System.Runtime.InteropServices

Imports DotNetSupp

Public Module SupExtTable

    ''' <summary>
    ''' Column definition consumed by Initialize. ColWid is not a drawing width but a multiplier of
    ''' the style's data-row text height (times 1.25), and ColAli values outside 1 to 3 leave the
    ''' column's default alignment.
    ''' </summary>
    Public Structure TableColumn
        ''' <summary>
        ''' Becomes the column's Name and is also written as the cell value in the row HeaderRow
        ''' points to, when that index is not -1.
        ''' </summary>
        Public ColNam As String
        Public ColAli As Int32 '1 left, 2 center, 3 right
        Public ColWid As Int32
    End Structure

    '+-------------------------------------------------------------------------+
    '|                                                                         |
    '| Name:    AutoSizeColumns                                                |
    '|                                                                         |
    '| Purpose: Auto size table columns to smallest fit                        |
    '|                                                                         |
    '| Args:    TblObj    table object                                         |
    '|          SclFac    column expansion factor                              |
    '|                                                                         |
    '| Returns: nothing                                                        |
    '|                                                                         |
    '| Notes:                                                                  |
    '|                                                                         |
    '+-------------------------------------------------------------------------+
    Public Sub AutoSizeColumns(ByVal TblObj As Autodesk.AutoCAD.DatabaseServices.Table, Optional ByVal SclFac As Double = 1.05)

        ' Fallback margins derived from the editor's text size. They are used only when the table
        ' has no valid style; otherwise the style's cell margins replace them.
        Dim HztMrg As Double = TextSize(ActEdt()) * 1.5
        Dim VrtMrg As Double = TextSize(ActEdt()) * 1.2

        If TblObj.TableStyle.IsValid Then
            Dim TblStyObj As Autodesk.AutoCAD.DatabaseServices.TableStyle = TblObj.TableStyle.GetObject(OpenMode.ForRead)
            HztMrg = TblStyObj.HorizontalCellMargin
            VrtMrg = TblStyObj.VerticalCellMargin
        End If

        ' Regeneration is suppressed while every row and column is resized, so the table is
        ' rebuilt once when it is released at the end rather than after each width or height
        ' change.
        TblObj.SuppressRegenerateTable(True)

        ' Holds the text height of the last measured cell and carries it across cells and columns;
        ' a cell whose own height is 0.1 or less borrows it.
        Dim TxtHgt As Double = 0.0
        ' One slot per row, filled with the tallest measured text found in that row across all
        ' columns.
        Dim RowHgt As New List(Of Double)
        For RowInd As Int32 = 0 To TblObj.Rows.Count - 1
            RowHgt.Add(0.0)
        Next

        Dim ColWid As New List(Of Double)
        For ColInd As Int32 = 0 To TblObj.Columns.Count - 1

            '+ get max column cell width
            Dim MaxWid As Double = 0.0

            For RowInd As Int32 = 0 To TblObj.Rows.Count - 1

                ' Cells rejected by GenStrings.IsValid are not measured. A column with no accepted
                ' cells keeps a content width of 0 and ends up only twice the horizontal margin
                ' wide.
                If Not GenStrings.IsValid(TblObj.Cells(RowInd, ColInd).TextString) Then Continue For

                ' A temporary MText that is never added to the database serves as a measuring
                ' tool: once the cell's text height and contents are set, its ActualWidth and
                ' ActualHeight give the rendered text extent. Using disposes it after each cell.
                Using MTxtObj As New Autodesk.AutoCAD.DatabaseServices.MText

                    ' The cell is cast to CellRange to read its text height, and values of 0.1 or
                    ' less are treated as unset.
                    Dim CellHgt As Double = CType(TblObj.Cells(RowInd, ColInd), Autodesk.AutoCAD.DatabaseServices.CellRange).TextHeight.Value
                    MTxtObj.TextHeight = IIf(CellHgt > 0.1, CellHgt, TxtHgt)

                    SetContents(MTxtObj, TblObj.Cells(RowInd, ColInd).TextString)

                    RowHgt.Item(RowInd) = Math.Max(MTxtObj.ActualHeight, RowHgt.Item(RowInd))

                    MaxWid = Math.Max(MaxWid, MTxtObj.ActualWidth)
                    TxtHgt = MTxtObj.TextHeight

                End Using

            Next

            ColWid.Add(MaxWid)

        Next

        For ColInd As Int32 = 0 To TblObj.Columns.Count - 1
            ' Example: a widest text of 3.0, SclFac 1.05 and a horizontal margin of 0.06 give 3.15
            ' + 0.12 = 3.27. The margin is doubled to cover both sides of the cell.
            TblObj.Columns.Item(ColInd).Width = (ColWid.Item(ColInd) * SclFac) + (HztMrg * 2.0)
        Next

        For RowInd As Int32 = 0 To TblObj.Rows.Count - 1
            ' For example, text height 0.2, SclFac 1.05 and margin 0.06 give 0.21 + 0.12 = 0.33.
            TblObj.Rows.Item(RowInd).Height = (RowHgt.Item(RowInd) * SclFac) + (VrtMrg * 2.0)
        Next

        ' Regeneration is re-enabled before the block is recomputed and the layout generated, so
        ' the new sizes appear in the drawing.
        TblObj.SuppressRegenerateTable(False)

        TblObj.RecomputeTableBlock(True)
        TblObj.GenerateLayout()

    End Sub

    '+-------------------------------------------------------------------------+
    '|                                                                         |
    '| Name:    FirstRow                                                       |
    '|                                                                         |
    '| Purpose: Return first row index for data entry                          |
    '|                                                                         |
    '| Args:    TblObj    table object                                         |
    '|                                                                         |
    '| Returns: index     table row index                                      |
    '|                                                                         |
    '| Notes:   Row index count is 0,1,2,..., which is header at top and       |
    '|          data below                                                     |
    '|                                                                         |
    '+-------------------------------------------------------------------------+
    <System.Runtime.CompilerServices.Extension()>
    Public Function FirstRow(ByVal TblObj As Autodesk.AutoCAD.DatabaseServices.Table) As Int32

        ' Counting starts at 0, and each visible title or header row pushes the first data row
        ' down by one. Without a valid style the function returns 0, treating every row as data.
        FirstRow = 0

        If TblObj.TableStyle.IsValid Then
            Dim TblStyId As ObjectId = TblObj.TableStyle
            Dim TblStyObj As Autodesk.AutoCAD.DatabaseServices.TableStyle = CType(TblStyId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.TableStyle)
            If Not TblStyObj.IsTitleSuppressed Then FirstRow = FirstRow + 1
            If Not TblStyObj.IsHeaderSuppressed Then FirstRow = FirstRow + 1
        End If

        ' The count is the first data row, HeaderRow plus one: title and header shown gives 2,
        ' only one of them gives 1, and neither gives 0.

    End Function

    '+-------------------------------------------------------------------------+
    '|                                                                         |
    '| Name:    HeaderRow                                                      |
    '|                                                                         |
    '| Purpose: Return header row index for data entry                         |
    '|                                                                         |
    '| Args:    TblObj    table object                                         |
    '|                                                                         |
    '| Returns: index     table row index                                      |
    '|                                                                         |
    '| Notes:   Row index count is 0,1,2,..., which is header at top and       |
    '|          data below                                                     |
    '|                                                                         |
    '+-------------------------------------------------------------------------+
    Public Function HeaderRow(ByVal TblObj As Autodesk.AutoCAD.DatabaseServices.Table) As Int32

        ' Starts at -1 so the result is the index of the last non-data row: 1 when title and
        ' header both show, 0 when only one shows, and -1 when both are suppressed or the style is
        ' invalid. When only the title shows, the result points at the title row.
        HeaderRow = -1

        If TblObj.TableStyle.IsValid Then
            Dim TblStyId As ObjectId = TblObj.TableStyle
            Dim TblStyObj As Autodesk.AutoCAD.DatabaseServices.TableStyle = CType(TblStyId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.TableStyle)
            If Not TblStyObj.IsTitleSuppressed Then HeaderRow = HeaderRow + 1
            If Not TblStyObj.IsHeaderSuppressed Then HeaderRow = HeaderRow + 1
        End If

    End Function

    '+-------------------------------------------------------------------------+
    '|                                                                         |
    '| Name:    Initialize                                                     |
    '|                                                                         |
    '| Purpose: Create table with column headers and fully formatted columns   |
    '|          of proper width                                                |
    '|                                                                         |
    '| Args:    TblObj    table object                                         |
    '|          TitStr    title string                                         |
    '|          ColLst    list of column definitions                           |
    '|                      ColNam  column heading                             |
    '|                      ColWid  column width                               |
    '|                      ColAli  column alignment                           |
    '|                        1 - top left                                     |
    '|                        2 - top center                                   |
    '|                        3 - top right                                    |
    '|                                                                         |
    '| Returns: nothing                                                        |
    '|                                                                         |
    '| Notes:                                                                  |
    '|                                                                         |
    '+-------------------------------------------------------------------------+
    Public Sub Initialize(ByVal TblObj As Autodesk.AutoCAD.DatabaseServices.Table,
                          ByVal TitStr As String,
                          ByVal ColLst As List(Of SupExtTable.TableColumn))

        Dim ColInd As Int32 = 0
        ' Database defaults and the current table style must be applied first, because HeaderRow
        ' and the suppress flags read below depend on the style the table now carries.
        TblObj.SetDatabaseDefaults(ActDbs())

        '+ set table style
        TblObj.TableStyle = ActDbs.Tablestyle

        '+ set header row index
        Dim HedInd As Int32 = HeaderRow(TblObj)

        Dim TblStyObj As Autodesk.AutoCAD.DatabaseServices.TableStyle = CType(TblObj.TableStyle.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.TableStyle)

        '+ add in title
        If Not TblStyObj.IsTitleSuppressed Then
            ' The title row is appended at the current end, using the style's title text height as
            ' the row height. Its alignment loop covers only the columns that exist before the
            ' data columns are inserted.
            TblObj.InsertRows(TblObj.Rows.Count, TblStyObj.TextHeight(RowType.TitleRow), 1)
            TblObj.Cells(0, 0).TextString = TitStr
            For TitColInd As Int32 = 0 To TblObj.Columns.Count - 1
                CType(TblObj.Cells(0, TitColInd), Autodesk.AutoCAD.DatabaseServices.CellRange).Alignment = CellAlignment.MiddleCenter
            Next
        End If

        '+ add in header
        If Not TblStyObj.IsHeaderSuppressed Then
            ' The header row is appended after the title, so it lands at the index HeaderRow
            ' returned.
            TblObj.InsertRows(TblObj.Rows.Count, TblStyObj.TextHeight(RowType.HeaderRow), 1)
        End If

        Dim DatHgt As Double = TblStyObj.TextHeight(RowType.DataRow)

        '+ add in data columns
        Dim ColCnt As Int32 = ColLst.Count - 1
        ' Inserts ColLst.Count - 1 columns at position 0. The loop below then addresses columns 0
        ' upward in ColLst order.
        TblObj.InsertColumns(0, 1.0, ColCnt)

        '+ set cell widths and alignment
        For Each ColPrp As TableColumn In ColLst
            ' Width scales with the style's data text height. For example, ColWid 10 with a data
            ' text height of 0.2 gives 10 × 0.2 × 1.25 = 2.5.
            TblObj.Columns.Item(ColInd).Width = ColPrp.ColWid * DatHgt * 1.25
            Select Case ColPrp.ColAli
                Case 1 'left
                    CType(TblObj.Columns.Item(ColInd), Autodesk.AutoCAD.DatabaseServices.CellRange).Alignment = CellAlignment.TopLeft
                Case 2 'center
                    CType(TblObj.Columns.Item(ColInd), Autodesk.AutoCAD.DatabaseServices.CellRange).Alignment = CellAlignment.TopCenter
                Case 3 'right
                    CType(TblObj.Columns.Item(ColInd), Autodesk.AutoCAD.DatabaseServices.CellRange).Alignment = CellAlignment.TopRight
            End Select
            TblObj.Columns.Item(ColInd).Name = ColPrp.ColNam
            ' HedInd is -1 only when both title and header are suppressed. Otherwise column names
            ' go into that row, which is row 0, the title row, when only the header is suppressed.
            If HedInd > -1 Then
                TblObj.Cells(HedInd, ColInd).Value = ColPrp.ColNam
                CType(TblObj.Cells(HedInd, ColInd), Autodesk.AutoCAD.DatabaseServices.CellRange).Alignment = CellAlignment.MiddleCenter
            End If
            ColInd = ColInd + 1
        Next

        ' The title row is merged across columns 0 to ColCnt (the last ColLst index), and the
        ' title is written again afterwards. This keeps the title text in the merged cell even
        ' when the column loop above wrote column names into row 0.
        If Not TblStyObj.IsTitleSuppressed Then
            Dim TitCelRng As Autodesk.AutoCAD.DatabaseServices.CellRange = Autodesk.AutoCAD.DatabaseServices.CellRange.Create(TblObj, 0, 0, 0, ColCnt)
            TblObj.MergeCells(TitCelRng)
            TblObj.Cells(0, 0).TextString = TitStr
            CType(TblObj.Cells(0, 0), Autodesk.AutoCAD.DatabaseServices.CellRange).Alignment = CellAlignment.MiddleCenter
        End If

        '+ regenerate table and redraw
        TblObj.RecomputeTableBlock(True)
        TblObj.GenerateLayout()

    End Sub

    '+-------------------------------------------------------------------------+
    '|                                                                         |
    '| Name:    SetBlock                                                       |
    '|                                                                         |
    '| Purpose: Set table cell to specified block reference                    |
    '|                                                                         |
    '| Args:    TblObj    table object                                         |
    '|          RowInd    table row index (base 0)                             |
    '|          ColInd    table column index (base 0)                          |
    '|          BlkNam    block name                                           |
    '|          BlkScl    block scale factor. if scale factor > 0 then apply   |
    '|                    scale factor to block reference. otherwise apply     |
    '|                    autoscale to block reference                         |
    '|                                                                         |
    '| Returns: nothing                                                        |
    '|                                                                         |
    '| Notes:                                                                  |
    '|                                                                         |
    '+-------------------------------------------------------------------------+
    Public Sub SetBlock(ByVal TblObj As Autodesk.AutoCAD.DatabaseServices.Table,
                        ByVal RowInd As Int32,
                        ByVal ColInd As Int32,
                        ByVal BlkNam As String,
                        Optional ByVal BlkScl As Double = 0.0)

        ' BlockRecByName looks the record up in the active database. The Using block disposes the
        ' record object when the routine leaves, including on the early exit.
        Using BlkRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = BlockRecByName(ActDbs, BlkNam, OpenMode.ForRead)

            ' An unknown block name leaves the cell unchanged.
            If BlkRec Is Nothing Then Exit Sub

            ' Assigning the record id makes the cell show a block. Its first content item,
            ' Contents(0), is then the block whose scale is set below.
            TblObj.Cells(RowInd, ColInd).BlockTableRecordId = BlkRec.ObjectId

            ' A positive BlkScl fixes the block's scale. Zero, which is the default, or any
            ' negative value turns on autoscale so the block fits the cell.
            If BlkScl > 0.0 Then
                TblObj.Cells(RowInd, ColInd).Contents(0).IsAutoScale = False
                TblObj.Cells(RowInd, ColInd).Contents(0).Scale = BlkScl
            Else
                TblObj.Cells(RowInd, ColInd).Contents(0).IsAutoScale = True
            End If

            CType(TblObj.Cells(RowInd, ColInd), Autodesk.AutoCAD.DatabaseServices.CellRange).Alignment = CellAlignment.MiddleCenter

        End Using

    End Sub

    '+-------------------------------------------------------------------------+
    '|                                                                         |
    '| Name:    SetBlockAttr                                                   |
    '|                                                                         |
    '| Purpose: Set block attribute text                                       |
    '|                                                                         |
    '| Args:    TblObj    table object                                         |
    '|          RowInd    table row index (base 0)                             |
    '|          ColInd    table column index (base 0)                          |
    '|          AttTag    attribute tag string                                 |
    '|          AttVal    attribute value string                               |
    '|                                                                         |
    '| Returns: nothing                                                        |
    '|                                                                         |
    '| Notes: table cell value must be block reference                         |
    '|                                                                         |
    '+-------------------------------------------------------------------------+
    Public Sub SetBlockAttr(ByVal TblObj As Autodesk.AutoCAD.DatabaseServices.Table,
                            ByVal RowInd As Int32,
                            ByVal ColInd As Int32,
                            ByVal AttTag As String,
                            ByVal AttVal As String)

        ' Reads the block definition behind the cell. A cell without a block id has no record to
        ' read here.
        Dim BlkDef As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TblObj.Cells(RowInd, ColInd).BlockTableRecordId.GetObject(OpenMode.ForRead)

        If BlkDef.HasAttributeDefinitions Then
            ' Walks every entity in the definition and compares tags case-insensitively, so tag
            ' "Qty" matches "QTY". Every matching attribute definition receives AttVal, not only
            ' the first.
            For Each ObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId In BlkDef
                Dim BlkEnt As Autodesk.AutoCAD.DatabaseServices.Entity = ObjId.GetObject(OpenMode.ForRead)
                If TypeOf BlkEnt Is Autodesk.AutoCAD.DatabaseServices.AttributeDefinition Then
                    Dim AttDef As Autodesk.AutoCAD.DatabaseServices.AttributeDefinition = BlkEnt
                    If AttDef.Tag.ToUpper = AttTag.ToUpper Then
                        TblObj.Cells(RowInd, ColInd).SetBlockAttributeValue(AttDef.ObjectId, AttVal)
                    End If
                End If
            Next
        End If

    End Sub

    '+-------------------------------------------------------------------------+
    '|                                                                         |
    '| Name:    SetDataRowCount                                                |
    '|                                                                         |
    '| Purpose: Set table row count while preserving appearance of existing    |
    '|          data range                                                     |
    '|                                                                         |
    '| Args:    TblObj    table object                                         |
    '|          NewCnt    number of new data range rows                        |
    '|          RowHgt    height of inserted rows                              |
    '|                                                                         |
    '| Returns: nothing                                                        |
    '|                                                                         |
    '| Notes: this seems to cause data cell format structure of table to revert|
    '|        to original data formatting. there seems to be a method to       |
    '|        specify defualt table data cell formatting but not sure how      |
    '|                                                                         |
    '+-------------------------------------------------------------------------+
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetDataRowCount(ByVal TblObj As Autodesk.AutoCAD.DatabaseServices.Table,
                               ByVal NewCnt As Int32,
                               Optional ByVal RowHgt As Double = 1.0)

        ' LstRow is the total row count the table should end with: the non-data rows plus NewCnt
        ' data rows.
        Dim FstRow As Int32 = FirstRow(TblObj)
        Dim LstRow As Int32 = FstRow + NewCnt
        ' Example: title and header shown give FstRow 2, and NewCnt 5 gives LstRow 7. A 4-row
        ' table gives DifCnt -3, so three rows of height RowHgt are appended. A 10-row table gives
        ' DifCnt 3, so three rows are deleted starting at the first data row, which removes the
        ' top data rows and keeps the bottom ones.
        Dim DifCnt As Int32 = TblObj.Rows.Count - LstRow

        If DifCnt < 0 Then
            TblObj.InsertRows(TblObj.Rows.Count, RowHgt, Math.Abs(DifCnt))
        ElseIf DifCnt > 0 Then
            TblObj.DeleteRows(FstRow, Math.Abs(DifCnt))
        End If

        Dim TblStyObj As Autodesk.AutoCAD.DatabaseServices.TableStyle = CType(TblObj.TableStyle.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.TableStyle)

        ' After rows are inserted or deleted, title cells get their text height and background
        ' color back from the style.
        If Not TblStyObj.IsTitleSuppressed Then
            Dim TitRowInd As Int32 = 0
            For ColInd As Int32 = 0 To TblObj.Columns.Count - 1
                TblObj.Cells(TitRowInd, ColInd).TextHeight = TblStyObj.TextHeight(RowType.TitleRow)
                TblObj.Cells(TitRowInd, ColInd).BackgroundColor = TblStyObj.BackgroundColor(RowType.TitleRow)
            Next
        End If

        If Not TblStyObj.IsHeaderSuppressed Then
            ' The header is at index 1 when a title is shown and 0 otherwise. The bounds check
            ' skips the restyle when the table has no row at that index.
            Dim HedInd As Int32 = HeaderRow(TblObj)
            If HedInd < TblObj.Rows.Count Then
                For ColInd As Int32 = 0 To TblObj.Columns.Count - 1
                    TblObj.Cells(HedInd, ColInd).TextHeight = TblStyObj.TextHeight(RowType.HeaderRow)
                    TblObj.Cells(HedInd, ColInd).BackgroundColor = TblStyObj.BackgroundColor(RowType.HeaderRow)
                Next
            End If
        End If

        ' The first data row serves as the format template for every data row below it.
        Dim CelRng As Autodesk.AutoCAD.DatabaseServices.CellRange = Autodesk.AutoCAD.DatabaseServices.CellRange.Create(TblObj, FstRow, 0, FstRow, TblObj.Columns.Count - 1)

        For RowInd As Int32 = FstRow + 1 To TblObj.Rows.Count - 1
            Dim NewCelRng As Autodesk.AutoCAD.DatabaseServices.CellRange = Autodesk.AutoCAD.DatabaseServices.CellRange.Create(TblObj, RowInd, 0, RowInd, TblObj.Columns.Count - 1)
            ' SkipValue copies format without overwriting cell contents, and the height copy keeps
            ' every data row as tall as the template row.
            TblObj.CopyFrom(TblObj, TableCopyOptions.SkipValue, CelRng, NewCelRng)
            TblObj.Rows.Item(RowInd).Height = TblObj.Rows.Item(FstRow).Height
        Next

        ' Recompute and layout are done once, after all rows are resized and formatted.
        TblObj.RecomputeTableBlock(True)
        TblObj.GenerateLayout()

    End Sub

    '+-------------------------------------------------------------------------+
    '|                                                                         |
    '| Name:    SetWidth                                                       |
    '|                                                                         |
    '| Purpose: Set table width to new value and adjust column widths          |
    '|          proportionally                                                 |
    '|                                                                         |
    '| Args:    TblObj    table object                                         |
    '|          NewWid    table width                                          |
    '|                                                                         |
    '| Returns: nothing                                                        |
    '|                                                                         |
    '| Notes:                                                                  |
    '|                                                                         |
    '+-------------------------------------------------------------------------+
    Public Sub SetWidth(ByVal TblObj As Autodesk.AutoCAD.DatabaseServices.Table,
                        ByVal NewWid As Double)

        ' Only shrinking is handled. A NewWid equal to or larger than the current width leaves the
        ' table as it is.
        If TblObj.Width > NewWid Then

            Dim FacLst As New List(Of Double)

            '+ retrieve width factors
            For ColInd As Int32 = 0 To TblObj.Columns.Count - 1
                ' Each factor is the column's share of the current total width, captured before
                ' the table width changes.
                FacLst.Add(TblObj.Columns(ColInd).Width / TblObj.Width)
            Next

            '+ resize table width
            TblObj.Width = NewWid

            '+ resize column widths
            For ColInd As Int32 = 0 To TblObj.Columns.Count - 1
                ' Example: columns 2 and 6 wide in an 8-wide table give factors 0.25 and 0.75.
                ' With NewWid 4 they become 1 and 3, which restores the original proportions after
                ' the table width change.
                TblObj.Columns.Item(ColInd).Width = (TblObj.Width * FacLst.Item(ColInd))
            Next

        End If

    End Sub

End Module
