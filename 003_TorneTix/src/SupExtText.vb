' Helpers for AutoCAD text entities: they compute rotated boundary rectangles for MText and
' DBText, read and re-evaluate text fields, set MText contents, convert DBText to MText, explode
' MText into DBText or vector-font polylines, and lay text out as a table or as spatial clusters.
' DBText boundaries go through a temporary MText from ToMtext, so Boundary(DBText) and
' MultipleClusters both rest on the MText boundary walk. ToPolylines shares the module field
' CurMtxRot with its fragment callback, so that field is set before each ExplodeFragments run.
' Methods that call GetObject on an ObjectId, or that use SupExtEditor's active transaction or
' editor, need the caller to have these open.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports DotNetSupp

Public Module SupExtText

    ''' <summary>
    ''' Rotation of the MText being exploded by ToPolylines; FragCallBack reads it here because the
    ''' fragment callback only receives the fragment and the list object.
    ''' </summary>
    Private CurMtxRot As Double

    '  Gets the boundary of an AutoCAD MText object

    'MtxObj - AutoCAD MText object
    'List of points with the MText object boundary
    Public Function Boundary(ByVal MtxObj As MText) As List(Of Point3d)
        Dim BndPnt As New List(Of Point3d)
        Dim MtxAng As Double
        Dim MtxAzm As Double
        Dim RefPnt As Point3d
        ' The text direction's angle in the XY plane becomes an azimuth; every move below adds 0,
        ' 90, 180 or 270 to it, so all offsets follow the text's rotation.
        MtxAng = MtxObj.Direction.AngleOnPlane(New Plane())
        MtxAzm = GenMath.Math2Azimuth(MtxAng)
        RefPnt = MtxObj.Location
        ' Each case walks RefPnt from the attachment point to the corner that BottomLeft already
        ' sits on. +90 runs from the top edge to the bottom edge (TopLeft moves that way by the
        ' full height) and +180 runs back along the baseline (TopRight moves that way by the full
        ' width). For example, MiddleCenter with ActualHeight 2 and ActualWidth 10 moves 1 toward
        ' the bottom and 5 back.
        Select Case MtxObj.Attachment
            Case AttachmentPoint.TopLeft
                RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 90.0, MtxObj.ActualHeight, Double.MinValue)
            Case AttachmentPoint.TopCenter
                RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 90.0, MtxObj.ActualHeight, Double.MinValue)
                RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 180.0, MtxObj.ActualWidth / 2.0, Double.MinValue)
            Case AttachmentPoint.TopRight
                RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 90.0, MtxObj.ActualHeight, Double.MinValue)
                RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 180.0, MtxObj.ActualWidth, Double.MinValue)
            Case AttachmentPoint.MiddleLeft
                RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 90.0, MtxObj.ActualHeight / 2.0, Double.MinValue)
            Case AttachmentPoint.MiddleCenter
                RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 90.0, MtxObj.ActualHeight / 2.0, Double.MinValue)
                RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 180.0, MtxObj.ActualWidth / 2.0, Double.MinValue)
            Case AttachmentPoint.MiddleRight
                RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 90.0, MtxObj.ActualHeight / 2.0, Double.MinValue)
                RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 180.0, MtxObj.ActualWidth, Double.MinValue)
            ' Already at the reference corner, so no move; an attachment with no case here also
            ' leaves RefPnt at Location.
            Case AttachmentPoint.BottomLeft
            Case AttachmentPoint.BottomCenter
                RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 180.0, MtxObj.ActualWidth / 2.0, Double.MinValue)
            Case AttachmentPoint.BottomRight
                RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 180.0, MtxObj.ActualWidth, Double.MinValue)
        End Select
        ' From that corner the rectangle is traced across the height (+270, opposite to +90),
        ' along the text direction by the width, then back across the height, giving four corners
        ' in order without repeating the first.
        BndPnt.Add(RefPnt)
        RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 270.0, MtxObj.ActualHeight, Double.MinValue)
        BndPnt.Add(RefPnt)
        RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm, MtxObj.ActualWidth, Double.MinValue)
        BndPnt.Add(RefPnt)
        RefPnt = SupExtMath.PntPolar(RefPnt, MtxAzm + 90.0, MtxObj.ActualHeight, Double.MinValue)
        BndPnt.Add(RefPnt)
        Return BndPnt
    End Function

    '  Gets a list of field codes from MText fields

    'MtxObj - AutoCAD MText object
    Public Function FieldStrings(ByVal MtxObj As MText) As List(Of String)
        Dim LstStr As New List(Of String)
        ' Without fields the list comes back empty; with fields, the codes come from the TEXT
        ' field stored under ACAD_FIELD in the extension dictionary.
        If MtxObj.HasFields Then
            Dim ExpDctObj As DBDictionary
            Dim FldDctObj As DBDictionary
            Dim TxtFldObj As Field
            ' GetObject on these ids works through the caller's top transaction, so one must be
            ' open.
            ExpDctObj = MtxObj.ExtensionDictionary.GetObject(OpenMode.ForRead)
            FldDctObj = ExpDctObj.GetAt("ACAD_FIELD").GetObject(OpenMode.ForRead)
            TxtFldObj = FldDctObj.GetAt("TEXT").GetObject(OpenMode.ForRead)
            For Each ChdFldObj As Field In TxtFldObj.GetChildren
                LstStr.Add(ChdFldObj.GetFieldCode)
                ' Each child is disposed right after its code is read; only the strings leave this
                ' method.
                ChdFldObj.Dispose()
            Next
        End If
        Return LstStr
    End Function

    '  Makes an AutoCAD Entity field get updated

    'UpdEnt - AutoCAD entity
    Public Sub FieldUpdate(ByVal UpdEnt As Entity)
        ' The entity is hidden while its fields are re-evaluated and shown again at the end, so it
        ' has to be open for write.
        UpdEnt.Visible = False
        ' Unlike FieldStrings there is no HasFields check: the entity must already carry an
        ' ACAD_FIELD dictionary with a TEXT entry.
        Using ExpDctObj As DBDictionary = UpdEnt.ExtensionDictionary.GetObject(OpenMode.ForRead)
            Dim FldDctOid As ObjectId = ExpDctObj.GetAt("ACAD_FIELD")
            Using FldDctObj As DBDictionary = FldDctOid.GetObject(OpenMode.ForRead)
                Using TxtFldObj As Field = FldDctObj.GetAt("TEXT").GetObject(OpenMode.ForWrite)
                    ' Every child field is evaluated and disposed before the TEXT field itself is
                    ' evaluated; the TEXT field is opened for write for this.
                    For Each FldItm As Field In TxtFldObj.GetChildren
                        FldItm.Evaluate()
                        FldItm.Dispose()
                    Next
                    TxtFldObj.Evaluate()
                End Using
            End Using
        End Using
        UpdEnt.Visible = True
    End Sub

    '  Gets the font prefix

    'FntNam - font name
    'FntBld - bold
    'FntIta - italic
    'Font prefix
    Public Function FontPrefix(ByVal FntNam As String, ByVal FntBld As Boolean, ByVal FntIta As Boolean) As String
        ' Builds an MText inline font code; IIf yields 1 or 0 for each flag, so FontPrefix("X",
        ' True, False) gives "\fX|b1|i0;".
        Return "\f" & FntNam & "|b" & IIf(FntBld, 1, 0) & "|i" & IIf(FntIta, 1, 0) & ";"
    End Function

    '  Sets an MText object contents according to a given string

    'MtxObj - AutoCAD MText object
    'ConStr - contents string
    Public Sub SetContents(ByVal MtxObj As MText, ByVal ConStr As String)
        ' Contents stay unchanged when GenStrings.IsValid rejects ConStr.
        If GenStrings.IsValid(ConStr) Then
            Dim IsRtf As Boolean = False
            ' RTF is detected by "\RTF" within the first five characters, ignoring case:
            ' "{\rtf1..." gives "{\RTF" and goes through SetContentsRtf. A string of five
            ' characters or fewer is always set as plain contents.
            If ConStr.Length > 5 Then
                If ConStr.Substring(0, 5).ToUpper.Contains("\RTF") Then IsRtf = True
            End If
            If IsRtf Then
                MtxObj.SetContentsRtf(ConStr)
            Else
                MtxObj.Contents = ConStr
            End If
        End If
    End Sub

    '  Sets an AutoCAD MText object content as field

    'MtxObj - AutoCAD MText object
    'FldStr - field string
    Public Sub SetTextAsField(ByVal MtxObj As MText, ByVal FldStr As String)
        ' The field is built from the given code and evaluated before it is attached to the MText.
        Dim NewFld As New Field(FldStr, True)
        NewFld.Evaluate()
        MtxObj.SetField(NewFld)
        ' The new field is handed to the transaction from SupExtEditor.ActTrn after SetField, so
        ' that transaction must be running.
        SupExtEditor.ActTrn().AddNewlyCreatedDBObject(NewFld, True)
    End Sub

    '* Converts an MText object into a list of DBText objects

    'MtxObj - AutoCAD MText object
    'List of AutoCAD DBText objects
    Public Function ToText(ByVal MtxObj As MText) As List(Of DBText)
        Dim TxtObjLst As New List(Of DBText)
        Dim MtxOkeObjCol As New DBObjectCollection
        ' Explode fills the collection with new objects that are in no database; those kept are
        ' owned by the caller, who must add them to a database or dispose them.
        MtxObj.Explode(MtxOkeObjCol)
        If MtxOkeObjCol.Count > 0 Then
            For Each MtxOkeObjItm As DBObject In MtxOkeObjCol
                If TypeOf MtxOkeObjItm Is DBText Then
                    TxtObjLst.Add(MtxOkeObjItm)
                Else
                    ' Anything that is not DBText is disposed here because it is not returned.
                    MtxOkeObjItm.Dispose()
                End If
            Next
        End If
        Return TxtObjLst
    End Function

    '  Converts an MText object into a list of polylines

    'MtxObj - AutoCAD MText object
    'List of polylines
    Public Function ToPolylines(ByVal MtxObj As MText) As List(Of Polyline)
        Dim PlnLst As New List(Of Polyline)
        ' Stored in the module field before exploding because FragCallBack has no other way to
        ' reach the MText's rotation; a nested or concurrent call would overwrite it.
        CurMtxRot = MtxObj.Rotation
        ' ExplodeFragments calls FragCallBack for each fragment, passing PlnLst as the untyped
        ' state object that the callback fills.
        MtxObj.ExplodeFragments(AddressOf FragCallBack, PlnLst)
        Return PlnLst
    End Function

    '  The callback for converting MText fragments into polylines

    'MtxFrg - AutoCAD MText fragment
    'PlnLst - list of polylines
    'With status
    Private Function FragCallBack(ByVal MtxFrg As MTextFragment, ByVal PlnLst As Object) As MTextFragmentCallbackStatus
        Dim TxtAng As Double
        Dim TxtOut As String
        Dim TxtLen As Double
        Dim TxtPln As List(Of Polyline)
        TxtAng = MtxFrg.Direction.AngleOnPlane(New Plane())
        TxtOut = MtxFrg.Text
        ' A fragment wrapped as a field, such as "%<ABC>%", keeps only its inner text "ABC".
        If TxtOut.StartsWith("%<") AndAlso TxtOut.EndsWith(">%") Then
            TxtOut = TxtOut.Substring(2, TxtOut.Length - 4)
        End If
        ' Only the uppercase %%D form is replaced here; ToMtext replaces the lowercase form.
        TxtOut = TxtOut.Replace("%%D", "°")  'Angular Degree
        ' The length passed on is the diagonal of the fragment's extents: extents (3, 4) give 5.
        TxtLen = New Vector2d(MtxFrg.Extents.X, MtxFrg.Extents.Y).Length
        ' Glyph outlines are drawn at the fragment location and cap height, rotated by CurMtxRot,
        ' the whole MText's rotation.
        TxtPln = SupExtVectFont.FontPaths(TxtOut, MtxFrg.Location, MtxFrg.CapsHeight, TxtLen, CurMtxRot, 7)
        ' PlnLst arrives as Object, so AddRange is resolved late; it must be the List(Of Polyline)
        ' passed in by ToPolylines.
        PlnLst.AddRange(TxtPln.ToArray)
        ' Continue asks for the next fragment, so the whole MText is converted.
        Return MTextFragmentCallbackStatus.Continue
    End Function

    '  Gets the DBText entity alignment

    'TxtObj - AutoCAD text object
    'Alignment code
    '   1 2 3
    '   4 5 6
    '   7 8 9
    Public Function Alignment(ByVal TxtObj As DBText) As Integer
        ' Rows follow the vertical mode and columns the horizontal mode. Any vertical mode other
        ' than top or middle, such as baseline, falls into the bottom row, so TextBase with
        ' TextLeft gives 7.
        Select Case TxtObj.VerticalMode
            Case TextVerticalMode.TextTop
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        Return 1
                    Case TextHorizontalMode.TextCenter
                        Return 2
                    Case TextHorizontalMode.TextRight
                        Return 3
                End Select
            Case TextVerticalMode.TextVerticalMid
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        Return 4
                    Case TextHorizontalMode.TextCenter
                        Return 5
                    Case TextHorizontalMode.TextRight
                        Return 6
                End Select
            Case Else
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        Return 7
                    ' TextMid counts as center only in the bottom row.
                    Case TextHorizontalMode.TextCenter, TextHorizontalMode.TextMid
                        Return 8
                    Case TextHorizontalMode.TextRight
                        Return 9
                End Select
        End Select
        ' 0 is returned when the horizontal mode has no column in its row, such as aligned or fit
        ' text, or TextMid with a top or middle vertical mode.
        Return 0
    End Function

    '  Gets the boundary of an AutoCAD DBText object

    'TxtObj - AutoCAD DBText object
    'List of points with the Dbtext object boundary
    Public Function Boundary(ByVal TxtObj As DBText) As List(Of Point3d)
        Dim BndPnt As New List(Of Point3d)
        Dim MtxObj As MText
        ' The DBText is measured through a temporary MText outside the database, which is disposed
        ' once its corners are taken.
        MtxObj = ToMtext(TxtObj)
        BndPnt = Boundary(MtxObj)
        MtxObj.Dispose()
        Return BndPnt
    End Function

    '  Converts an DBText into an MText

    'TxtObj - AutoCAD DBText object
    'Corresponding MText object
    Public Function ToMtext(ByVal TxtObj As DBText) As MText
        ' The result is a new MText outside any database, owned by the caller.
        Dim MtxObj As New MText
        Dim TxtRot As Double
        Dim MtxRot As Double
        Dim MtxOfy As Double
        MtxObj.Color = TxtObj.Color
        MtxObj.Contents = TxtObj.TextString.Replace("%%d", "°")
        MtxObj.Layer = TxtObj.Layer
        ' Position is the default location. It stays for BottomLeft and for horizontal modes
        ' without a case, while the other cases move it to the alignment point.
        MtxObj.Location = TxtObj.Position
        TxtRot = TxtObj.Rotation
        ' The rotation in radians becomes a unit direction vector in the XY plane: a rotation of
        ' π/2 gives about (0, 1, 0).
        MtxObj.Direction = New Vector3d(Math.Cos(TxtRot), Math.Sin(TxtRot), 0.0)
        MtxObj.TextHeight = TxtObj.Height
        MtxObj.TextStyleId = TxtObj.TextStyleId
        ' A width of 0 sets no wrapping width, so lines break only where the contents break them.
        MtxObj.Width = 0.0
        MtxOfy = 0.0
        Select Case TxtObj.VerticalMode
            Case TextVerticalMode.TextTop
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        MtxObj.Attachment = AttachmentPoint.TopLeft
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextCenter
                        MtxObj.Attachment = AttachmentPoint.TopCenter
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight
                        MtxObj.Attachment = AttachmentPoint.TopRight
                        MtxObj.Location = TxtObj.AlignmentPoint
                End Select
                ' In the top row the alignment point is applied after the inner Select as well,
                ' whatever the horizontal mode.
                MtxObj.Location = TxtObj.AlignmentPoint
            Case TextVerticalMode.TextVerticalMid
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        MtxObj.Attachment = AttachmentPoint.MiddleLeft
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextCenter
                        MtxObj.Attachment = AttachmentPoint.MiddleCenter
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight
                        MtxObj.Attachment = AttachmentPoint.MiddleRight
                        MtxObj.Location = TxtObj.AlignmentPoint
                End Select
                ' Middle alignments get a correction of an eighth of ActualHeight, measured after
                ' the contents and height are set: ActualHeight 2.0 gives MtxOfy -0.25.
                MtxOfy = -MtxObj.ActualHeight * 0.125
            Case Else
                Select Case TxtObj.HorizontalMode
                    Case TextHorizontalMode.TextLeft
                        MtxObj.Attachment = AttachmentPoint.BottomLeft
                    Case TextHorizontalMode.TextCenter
                        MtxObj.Attachment = AttachmentPoint.BottomCenter
                        MtxObj.Location = TxtObj.AlignmentPoint
                    Case TextHorizontalMode.TextRight
                        MtxObj.Attachment = AttachmentPoint.BottomRight
                        MtxObj.Location = TxtObj.AlignmentPoint
                End Select
        End Select
        ' Only the middle row can give a nonzero offset. It is applied along MtxAzm + 270, the
        ' across-the-height direction used by Boundary, with the negative distance from above.
        If Not MtxOfy = 0.0 Then
            Dim TmpPnt As Point3d
            Dim MtxAzm As Double
            TmpPnt = MtxObj.Location
            MtxAzm = GenMath.Math2Azimuth(MtxObj.Direction.AngleOnPlane(New Plane()))
            TmpPnt = SupExtMath.PntPolar(TmpPnt, MtxAzm + 270.0, MtxOfy, Double.MinValue)
            MtxObj.Location = TmpPnt
        End If
        Return MtxObj
    End Function

    '  Makes an array out of block/text objects

    '* LinMth - linear definition method

    'OidLst - object id list
    'LinMth - linear definition method
    'AddRet - add new line carriage
    '* Resulting table
    Public Function Array2Table(ByVal OidLst As List(Of ObjectId), Optional ByVal LinMth As Boolean = False, Optional ByVal AddRet As Boolean = True) As DataGridView
        ' With the linear method, Nothing is returned when fewer than two vertical or fewer than
        ' two horizontal grid lines are found.
        Dim ArrTab As DataGridView = Nothing
        If LinMth Then
            Dim XMts As List(Of Double)
            Dim YMts As List(Of Double)
            XMts = New List(Of Double)
            YMts = New List(Of Double)
            ' Grid lines come from segments of the given entities. A segment whose ends share X
            ' within 0.01 counts as vertical and gives a column edge; one whose ends share Y gives
            ' a row edge. Values are rounded to 6 places and each is kept once.
            For Each Oid As ObjectId In OidLst
                Dim Ent As Entity
                Dim SegLst As List(Of Segment)
                Ent = Oid.GetObject(OpenMode.ForRead)
                SegLst = SupExtEntity.Segments(Ent)
                For Each Seg As Segment In SegLst
                    If GenDouble.FuzzEqual(Seg.BegPnt.X, Seg.EndPnt.X, 0.01) Then
                        If Not XMts.Contains(GenDouble.RoundTo(Seg.BegPnt.X, 6)) Then
                            XMts.Add(GenDouble.RoundTo(Seg.BegPnt.X, 6))
                        End If
                    ElseIf GenDouble.FuzzEqual(Seg.BegPnt.Y, Seg.EndPnt.Y, 0.01) Then
                        If Not YMts.Contains(GenDouble.RoundTo(Seg.BegPnt.Y, 6)) Then
                            YMts.Add(GenDouble.RoundTo(Seg.BegPnt.Y, 6))
                        End If
                    End If
                Next
            Next
            ' X ascending and Y descending make column 0 the leftmost and row 0 the topmost. N
            ' edges give N - 1 columns or rows: X {0, 10, 20} and Y {5, 0} give two columns and
            ' one row.
            If XMts.Count > 1 AndAlso YMts.Count > 1 Then
                XMts.Sort()
                YMts.Sort()
                YMts.Reverse()
                ArrTab = New DataGridView
                ArrTab.AllowUserToAddRows = False
                ArrTab.ColumnHeadersVisible = False
                For ColIdx As Integer = 0 To XMts.Count - 2
                    ArrTab.Columns.Add("_" & ColIdx.ToString, "")
                Next
                ArrTab.Rows.Add(YMts.Count - 1)
                ' Ids already placed in a cell are skipped later, so an entity that crosses
                ' several cells lands only in the first one visited, row by row, left to right.
                Dim OkeOidLst1 As New List(Of ObjectId)
                For RowIdx As Integer = 0 To YMts.Count - 2
                    For ColIdx As Integer = 0 To XMts.Count - 2
                        Dim FltLst As New List(Of TypedValue)
                        Dim SelFlt As SelectionFilter
                        Dim BegPnt As Point3d
                        Dim EndPnt As Point3d
                        FltLst.Add(New TypedValue(DxfCode.Start, "INSERT,TEXT,MTEXT"))
                        SelFlt = New SelectionFilter(FltLst.ToArray)
                        ' BegPnt is the cell's top-left corner and EndPnt its bottom-right; in the
                        ' example above the first cell spans (0, 5) to (10, 0).
                        BegPnt = New Point3d(XMts(ColIdx + 0), YMts(RowIdx + 0), 0.0)
                        EndPnt = New Point3d(XMts(ColIdx + 1), YMts(RowIdx + 1), 0.0)
                        Dim ResSel As PromptSelectionResult
                        ' Blocks, text and MText inside or touching the cell are found with a
                        ' crossing window in the active editor, not taken from OidLst.
                        ResSel = SupExtEditor.ActEdt().SelectCrossingWindow(BegPnt, EndPnt, SelFlt)
                        If ResSel.Status = PromptStatus.OK Then
                            Dim AngLst As List(Of Double)
                            Dim BlkAtt As SortedDictionary(Of Double, String)
                            AngLst = New List(Of Double)
                            BlkAtt = New SortedDictionary(Of Double, String)
                            For Each Oid As ObjectId In ResSel.Value.GetObjectIds
                                If Not OkeOidLst1.Contains(Oid) Then
                                    Dim SelEnt As Entity
                                    Dim InsPnt As Point3d
                                    SelEnt = Oid.GetObject(OpenMode.ForRead)
                                    ' Text and MText are ordered by the lower-left corner of their
                                    ' extents, while block attributes use each attribute's own
                                    ' position.
                                    InsPnt = SelEnt.GeometricExtents.MinPoint
                                    If TypeOf SelEnt Is BlockReference Then
                                        Dim BlkRef As BlockReference
                                        BlkRef = SelEnt
                                        For Each Oid2 As ObjectId In BlkRef.AttributeCollection
                                            Dim AttRef As AttributeReference
                                            AttRef = Oid2.GetObject(OpenMode.ForRead)
                                            ' Pieces in a cell are joined in order of distance
                                            ' from the cell's top-left corner. An attribute at
                                            ' exactly the same distance is joined to that entry.
                                            Dim AttDst As Double = SupExtMath.Distance(BegPnt, AttRef.Position, False)
                                            If BlkAtt.ContainsKey(AttDst) Then
                                                BlkAtt(AttDst) &= IIf(AddRet, vbNewLine, " ") & AttRef.TextString
                                            Else
                                                BlkAtt.Add(AttDst, AttRef.TextString)
                                            End If
                                            ' Rotations are collected in degrees, and their
                                            ' average is stored in the cell's Tag.
                                            AngLst.Add(GenDouble.ToDegrees(AttRef.Rotation))
                                        Next
                                    ElseIf TypeOf SelEnt Is MText Then
                                        Dim MtxObj As MText
                                        MtxObj = SelEnt
                                        BlkAtt.Add(SupExtMath.Distance(BegPnt, InsPnt, False), MtxObj.Text)
                                        AngLst.Add(GenDouble.ToDegrees(MtxObj.Rotation))
                                    ElseIf TypeOf SelEnt Is DBText Then
                                        Dim TxtObj As DBText
                                        TxtObj = SelEnt
                                        BlkAtt.Add(SupExtMath.Distance(BegPnt, InsPnt, False), TxtObj.TextString)
                                        AngLst.Add(GenDouble.ToDegrees(TxtObj.Rotation))
                                    End If
                                    OkeOidLst1.Add(Oid)
                                End If
                            Next
                            If BlkAtt.Count > 0 Then
                                Dim BlkStr As String = ""
                                Dim BrkStr As String = IIf(AddRet, vbNewLine, " ")
                                ' Pieces are joined in ascending distance order, with a line break
                                ' when AddRet is True and a space otherwise; the first piece gets
                                ' no separator.
                                For Each KvPairItm As KeyValuePair(Of Double, String) In BlkAtt
                                    BlkStr &= IIf(GenStrings.IsValid(BlkStr), BrkStr, "") & KvPairItm.Value
                                Next
                                ArrTab(ColIdx, RowIdx).Value = BlkStr
                                ArrTab(ColIdx, RowIdx).Tag = GenDouble.Average(AngLst)
                            End If
                        End If
                    Next
                Next
            End If
        Else
            ' The other method ignores grid lines and lays out text-bearing entities by their
            ' extents, sorting them through string keys.
            Dim SrtDctTxt As SortedDictionary(Of String, String)
            SrtDctTxt = New SortedDictionary(Of String, String)
            For Each Oid As ObjectId In OidLst
                Dim Ent As Entity
                Ent = Oid.GetObject(OpenMode.ForRead)
                If SupExtEntity.HasText(Ent) Then
                    Dim NxtTxt As String
                    Dim NxtYix As String
                    Dim NxtXix As String
                    Dim SrtPut As String
                    ' Keys are fixed-width so string order follows numeric order. Y is subtracted
                    ' from 999999999 so higher text sorts first, and X is added so text further
                    ' left sorts first. MinPoint (20, 100) gives "0999999899.0-1000000019.0". This
                    ' holds while both results stay non-negative with ten integer digits.
                    NxtYix = GenDouble.Subtract(999999999.0, Ent.GeometricExtents.MinPoint.Y).ToString("0000000000.0")
                    NxtXix = GenDouble.Add(999999999.0, Ent.GeometricExtents.MinPoint.X).ToString("0000000000.0")
                    SrtPut = NxtYix & "-" & NxtXix
                    NxtTxt = SupExtEntity.GetText(Ent, False)
                    SrtDctTxt.Add(SrtPut, NxtTxt)
                End If
            Next
            ArrTab = New DataGridView
            ArrTab.AllowUserToAddRows = False
            ArrTab.ColumnHeadersVisible = False
            Dim CurYix As Integer
            Dim CurXix As Integer
            Dim CurPix As String
            CurYix = -1
            CurXix = -1
            CurPix = ""
            ' An entry whose Y part matches the previous one (same bottom edge to 0.1) continues
            ' the current row one column to the right, adding a column when the row outgrows the
            ' table. Any other Y starts a new row at column 0.
            For Each KvPairItm As KeyValuePair(Of String, String) In SrtDctTxt
                Dim SrtLst As List(Of String)
                SrtLst = New List(Of String)(KvPairItm.Key.Split("-"c))
                If SrtLst(0) = CurPix Then
                    CurXix += 1
                    If CurXix > ArrTab.Columns.Count - 1 Then
                        ArrTab.Columns.Add("_" & CurXix.ToString, "")
                    End If
                Else
                    CurYix += 1
                    CurXix = 0
                    If ArrTab.Columns.Count = 0 Then
                        ArrTab.Columns.Add("_" & CurXix.ToString, "")
                    End If
                    ArrTab.Rows.Add(1)
                End If
                ' Cells are filled left to right only, so a row shorter than the widest row leaves
                ' its trailing cells empty.
                ArrTab(CurXix, CurYix).Value = KvPairItm.Value
                CurPix = SrtLst(0)
            Next
        End If
        Return ArrTab
    End Function

    '  Gets the multiple clusters

    'OidLst - object id list
    'OfsScl - offset multiplier
    'Multiple cluster collection
    Public Function MultipleClusters(ByVal OidLst As List(Of ObjectId), Optional ByVal OfsScl As Double = 0.6) As List(Of List(Of ObjectId))
        ' An empty OidLst gives an empty result.
        Dim CurMclLst As New List(Of List(Of ObjectId))
        If OidLst.Count > 0 Then
            Dim QuaDic As Dictionary(Of ObjectId, Quadrangle)
            Dim CurMcxLst As List(Of Double)
            Dim CurTolHrd As Double
            QuaDic = New Dictionary(Of ObjectId, Quadrangle)
            CurMcxLst = New List(Of Double)
            ' Each entity gets a Quadrangle from its Boundary corners and adds its text height to
            ' the list; only MText and DBText supply corners and heights.
            For Each CurOidItm As ObjectId In OidLst
                Dim CurEntObj As Entity
                Dim CurBndLst As List(Of Point3d)
                CurEntObj = CurOidItm.GetObject(OpenMode.ForRead)
                CurBndLst = New List(Of Point3d)
                If TypeOf CurEntObj Is MText Then
                    Dim CurMtxObj As MText
                    CurMtxObj = CurEntObj
                    CurMcxLst.Add(CurMtxObj.TextHeight)
                    CurBndLst = Boundary(CurMtxObj)
                ElseIf TypeOf CurEntObj Is DBText Then
                    Dim CurTxtObj As DBText
                    CurTxtObj = CurEntObj
                    CurMcxLst.Add(CurTxtObj.Height)
                    CurBndLst = Boundary(CurTxtObj)
                End If
                QuaDic.Add(CurOidItm, New Quadrangle(CurBndLst))
            Next
            ' The growth distance is the average text height times OfsScl: heights 2.5 and 3.5
            ' with the default 0.6 give 1.8.
            CurTolHrd = GenDouble.Average(CurMcxLst) * OfsScl
            Dim CurKnsOvr As Boolean = False
            Dim CurOidLst As New List(Of ObjectId)(OidLst.ToArray)
            ' Each outer pass builds one cluster seeded from the first remaining id and then
            ' removes that cluster from CurOidLst, until no ids remain.
            While Not CurKnsOvr
                ' CurSnaOidLst gathers the cluster, CurLstOidLst is the frontier still to expand,
                ' and CurSetOidLst holds the ids already expanded.
                Dim CurSnaOidLst As New List(Of ObjectId)(SupExtObjectId.ToList(CurOidLst(0)))
                Dim CurLstOidLst As New List(Of ObjectId)(SupExtObjectId.ToList(CurOidLst(0)))
                Dim CurSetOidLst As New List(Of ObjectId)
                Dim CurSetKsnOvr As Boolean = False
                While Not CurSetKsnOvr
                    Dim CurInsOidLst As New List(Of ObjectId)
                    For Each CurLstOidItm As ObjectId In CurLstOidLst
                        Dim CurFltValLst As New List(Of TypedValue)
                        Dim CurQuaObj As Quadrangle
                        Dim CurPntLst1 As List(Of Point3d)
                        Dim CurBegPnt As Point3d
                        Dim CurEndPnt As Point3d
                        Dim CurBegPnt2 As Point3d
                        Dim CurEndPnt2 As Point3d
                        Dim CurOrgQuaObj As Quadrangle
                        Dim CurInsOidItm As Quadrangle
                        CurQuaObj = QuaDic(CurLstOidItm)
                        CurPntLst1 = CurQuaObj.Points
                        ' The boundary is grown by pushing points 0 and 1 apart along the line
                        ' that joins them by CurTolHrd each, and points 2 and 3 likewise, so text
                        ' lying within that distance past those points meets the grown shape.
                        CurBegPnt = SupExtMath.PntPolar(CurPntLst1(0), SupExtMath.Azimuth(CurPntLst1(1), CurPntLst1(0)), CurTolHrd, Double.MinValue)
                        CurEndPnt = SupExtMath.PntPolar(CurPntLst1(1), SupExtMath.Azimuth(CurPntLst1(0), CurPntLst1(1)), CurTolHrd, Double.MinValue)
                        CurBegPnt2 = SupExtMath.PntPolar(CurPntLst1(2), SupExtMath.Azimuth(CurPntLst1(3), CurPntLst1(2)), CurTolHrd, Double.MinValue)
                        CurEndPnt2 = SupExtMath.PntPolar(CurPntLst1(3), SupExtMath.Azimuth(CurPntLst1(2), CurPntLst1(3)), CurTolHrd, Double.MinValue)
                        CurOrgQuaObj = New Quadrangle(CurBegPnt, CurEndPnt, CurBegPnt2, CurEndPnt2)
                        ' Any remaining id other than the one being expanded whose quadrangle
                        ' intersects the grown one is a neighbour; ids in earlier clusters are
                        ' already gone from CurOidLst.
                        For Each CurTstOidItm As ObjectId In CurOidLst
                            If CurTstOidItm.Equals(CurLstOidItm) = False Then
                                CurInsOidItm = QuaDic(CurTstOidItm)
                                If CurOrgQuaObj.Intersects(CurInsOidItm) Then
                                    CurInsOidLst.Add(CurTstOidItm)
                                End If
                            End If
                        Next
                        CurSetOidLst.Add(CurLstOidItm)
                    Next
                    ' Neighbours not yet expanded join the cluster and the frontier. Expanded ids
                    ' then leave the frontier, and the cluster is complete once the frontier is
                    ' empty.
                    For Each CurInsOidItm As ObjectId In CurInsOidLst
                        If Not CurSetOidLst.Contains(CurInsOidItm) Then
                            SupExtObjectId.CheckAdd(CurSnaOidLst, CurInsOidItm)
                            SupExtObjectId.CheckAdd(CurLstOidLst, CurInsOidItm)
                        End If
                    Next
                    For Each CurSetOidItm As ObjectId In CurSetOidLst
                        CurLstOidLst.Remove(CurSetOidItm)
                    Next
                    CurSetKsnOvr = CurLstOidLst.Count = 0
                End While
                ' Cluster members are keyed by centroid Y, and the reversal below puts them top to
                ' bottom.
                Dim CurSrtYixDct As SortedDictionary(Of Double, ObjectId)
                Dim CurCurOidLst As List(Of ObjectId)
                CurSrtYixDct = New SortedDictionary(Of Double, ObjectId)
                For Each CurSnaOidItm As ObjectId In CurSnaOidLst
                    Dim CurMsqObj As Quadrangle
                    Dim CurMclCpnPnt As Point3d
                    CurMsqObj = QuaDic(CurSnaOidItm)
                    CurMclCpnPnt = CurMsqObj.Centroid
                    CurSrtYixDct.Add(CurMclCpnPnt.Y, CurSnaOidItm)
                Next
                CurCurOidLst = New List(Of ObjectId)
                For Each CurSrtOidItm As KeyValuePair(Of Double, ObjectId) In CurSrtYixDct
                    CurCurOidLst.Add(CurSrtOidItm.Value)
                Next
                CurCurOidLst.Reverse()
                CurMclLst.Add(CurCurOidLst)
                ' Members leave CurOidLst only after their cluster is complete, so the next pass
                ' seeds from an id not yet clustered.
                For Each CurMclOidItm As ObjectId In CurSnaOidLst
                    CurOidLst.Remove(CurMclOidItm)
                Next
                CurKnsOvr = CurOidLst.Count = 0
                Dim JixCtr As Integer = 0
            End While
        End If
        Return CurMclLst
    End Function

End Module
