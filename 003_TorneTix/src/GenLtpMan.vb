' Adds linetypes to the active drawing, either one for each checked entry of a built-in symbol
' catalog or a single linetype that repeats typed text. The load handler fills the text style list
' from the drawing and fills LtpDic, whose values are six fields joined by ¦. The list selection
' and the text box both drive a preview label built from those same fields. Accept opens the
' linetype and text style tables in one transaction, creates any text style a symbol needs before
' the linetype that points to it, and then commits. The two mode checkboxes enable their own
' control groups, but only once loading has finished.
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenStrings

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports SupExtApplication
Imports SupExtDatabase
Imports SupExtEditor

Public Class GenLtpMan
    ''' <summary>
    ''' Stays True until MainForm_Load has filled both lists. While it is True, LtypeDoGray changes
    ''' nothing, so CheckedChanged events raised while the form is being built do not enable or
    ''' disable controls early. Load sets it to False and then calls LtypeDoGray once itself so the
    ''' controls match the checkbox states.
    ''' </summary>
    Dim IsInit As Boolean = True
    '********************************************************************************
    '   Class Declarations
    '--------------------------------------------------------------------------------
    '   Object variables
    '********************************************************************************
    Private ObjKey As String = "GenLtpMan"
    ''' <summary>
    ''' Catalog keyed by linetype name. Each value holds six fields joined by ¦: the glyph (an
    ''' &amp;H or U+ code, or literal text), the font family, a preview point size, R or B for a
    ''' regular or bold preview, the gap length and the vertical symbol offset. The preview reads
    ''' fields 0 to 3, while Accept reads fields 0, 1, 4 and 5.
    ''' </summary>
    Private LtpDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' Windows folder read from the WINDIR environment variable; Accept appends \Fonts\ and a file
    ''' name to build the font path stored in new text styles. Because &amp; treats Nothing as an
    ''' empty string, an unset variable would give a path beginning with \Fonts\.
    ''' </summary>
    Dim WinDir As String = Environment.GetEnvironmentVariable("WINDIR")
    '********************************************************************************
    '   Accept button
    '--------------------------------------------------------------------------------
    '   Local declarations
    '--------------------------------------------------------------------------------
    '   Function code
    '********************************************************************************
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Works in one transaction and in one of two modes, collecting at most one error text in
        ' ErrMsg. ErrMsg stays String.Empty unless a branch reports a problem. After the commit, a
        ' message that passes IsValid is shown and the dialog stays open so the user can change
        ' the input; otherwise the dialog closes.
        Dim ErrMsg As String = String.Empty
        '   Get current database
        Using Lock As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Both tables are opened for write at the start because a symbol linetype may need a
            ' new text style as well as a new linetype record. Text mode only adds to the linetype
            ' table, but it still reads styles through Txt.
            Dim Ltt As LinetypeTable = Lock.GetObject(ActDbs.LinetypeTableId, OpenMode.ForWrite)
            Dim Txt As TextStyleTable = Lock.GetObject(ActDbs.TextStyleTableId, OpenMode.ForWrite)
            ' UseSym selects catalog mode. When it is unchecked, the Else branch builds one
            ' linetype from the typed text instead, whatever the state of UseTxt.
            If UseSym.Checked Then
                ' An empty selection is reported as an error instead of committing nothing and
                ' closing the dialog silently.
                If SymLst.CheckedItems.Count > 0 Then
                    ' The count passed here equals the number of checked items, and ProgressBump
                    ' runs once per item below, including items skipped because they already
                    ' exist, so the number of bumps matches this count.
                    ProgressInit(ActEdt, "Creating: ", SymLst.CheckedItems.Count)
                    ' CheckedItems holds list entries, which are the LtpDic keys added at load.
                    ' Each CurKey is therefore both the catalog key and the name of the new
                    ' linetype.
                    For Each CurKey As String In SymLst.CheckedItems
                        ' A linetype already in the drawing is left unchanged and is not reported;
                        ' only missing names are created.
                        If Not Ltt.Has(CurKey) Then
                            ' The dictionary indexer throws on an absent key, but every list entry
                            ' was added from LtpDic, so each checked key is found.
                            Dim Tmp As String = LtpDic(CurKey)
                            ' Splitting on ¦ yields the six catalog fields, which are indexed 0 to
                            ' 5 below.
                            Dim TmpLst As New List(Of String)(Tmp.Split("¦"))
                            ' The text style name is the font family uppercased with its spaces
                            ' removed. For example, Wingdings 3 becomes WINGDINGS3, the form that
                            ' the Select Case below matches.
                            Dim TStKey As String = TmpLst(1).ToUpper.Replace(" ", "")
                            Dim TStKey0 As String = TmpLst(1)
                            ' Val reads the leading number of each field. For the most common
                            ' entry, -0.10 and -0.05, LStOff is -0.10 and LTiOff is -0.05.
                            Dim LStOff As Double = Val(TmpLst(4))
                            Dim LTiOff As Double = Val(TmpLst(5))
                            Dim TSymId As String = ""
                            ' The glyph field takes three forms: a string starting with &H is
                            ' converted with CInt and ChrW to one character, a U+ string has its
                            ' hex digits converted, and any other text is used as it stands.
                            If TmpLst(0).StartsWith("&H") Then
                                TSymId = ChrW(CInt(TmpLst(0)))
                            ElseIf TmpLst(0).StartsWith("U+") Then
                                ' Substring(2, 4) takes exactly four characters after U+, so
                                ' U+221E becomes &H221E before CInt. A code with more digits would
                                ' be cut to its first four.
                                TSymId = ChrW(CInt("&H" & TmpLst(0).Substring(2, 4)))
                            Else
                                TSymId = TmpLst(0)
                            End If
                            ' Running total of the absolute dash lengths, written to PatternLength
                            ' once all three slots are set.
                            Dim PtnLen As Double = 0.0
                            Dim NewLtt As LinetypeTableRecord
                            ' A missing text style is created first because SetShapeStyleAt below
                            ' looks the style up in Txt by this same name. A style that already
                            ' exists under that name is reused, whatever font file it points to.
                            If Not Txt.Has(TStKey) Then
                                Dim LtSFnt As String = ""
                                ' Maps each style name to a font file name. Every family used in
                                ' the catalog (Wingdings, Wingdings 2, Wingdings 3, Webdings,
                                ' Symbol, Romans) falls into one of these six cases. A name
                                ' matching none of them leaves LtSFnt empty, so the path would end
                                ' at the Fonts folder.
                                Select Case TStKey
                                    Case "ROMANS" : LtSFnt = "ROMANS__.TTF"
                                    Case "SYMBOL" : LtSFnt = "SYMBOL.TTF"
                                    Case "WEBDINGS" : LtSFnt = "WEBDINGS.TTF"
                                    Case "WINGDINGS" : LtSFnt = "WINGDING.TTF"
                                    Case "WINGDINGS2" : LtSFnt = "WINGDNG2.TTF"
                                    Case "WINGDINGS3" : LtSFnt = "WINGDNG3.TTF"
                                End Select
                                ' The file name is lowercased before joining. For example,
                                ' WINGDINGS3 gives WinDir\Fonts\wingdng3.ttf and ROMANS gives
                                ' WinDir\Fonts\romans__.ttf.
                                Dim FntFil As String = WinDir & "\Fonts\" & LtSFnt.ToLower
                                ' A missing file only raises a warning. Execution continues, and
                                ' the style is still created pointing at the path that was not
                                ' found.
                                If Not System.IO.File.Exists(FntFil) Then MsgBox("Font File [" & FntFil & "] Missing", MsgBoxStyle.Exclamation, Text)
                                ' The new record is added to the table, then given its font file,
                                ' then registered with the transaction. This is what lets the
                                ' later lookup Txt(TStKey) find it inside this same transaction.
                                Dim SymSty As TextStyleTableRecord = New TextStyleTableRecord()
                                SymSty.Name = TStKey
                                Txt.Add(SymSty)
                                SymSty.FileName = FntFil
                                Lock.AddNewlyCreatedDBObject(SymSty, True)
                            End If
                            ' Each catalog linetype has three slots: a 0.5 drawn dash, a gap that
                            ' carries the symbol, and a second gap of the same length.
                            NewLtt = New LinetypeTableRecord()
                            NewLtt.Name = CurKey
                            ' For the key Bomb this gives the description BombLinetype ---- Bomb
                            ' ----.
                            NewLtt.AsciiDescription = CurKey & "Linetype ---- " & CurKey & " ----"
                            ' NumDashes must be set before the per-slot setters below, which
                            ' address slots 0 to 2.
                            NewLtt.NumDashes = 3
                            ' Positive lengths draw line and negative ones leave a gap. This first
                            ' slot is the only drawn segment in the pattern.
                            NewLtt.SetDashLengthAt(0, 0.5)
                            PtnLen += 0.5
                            ' Every catalog entry has a negative field 4, so this slot is a gap;
                            ' Math.Abs keeps the pattern length total positive.
                            NewLtt.SetDashLengthAt(1, LStOff)
                            PtnLen += Math.Abs(LStOff)
                            ' Shape number 0, together with the text and style set on this slot
                            ' below, makes the slot carry a text string rather than a shape from a
                            ' shape file.
                            NewLtt.SetShapeNumberAt(1, 0)
                            ' The symbol is shifted along by half the gap and vertically by
                            ' LTiOff. With -0.10 and -0.05 the offset is (-0.05, -0.05); with
                            ' -0.13 and -0.07 it is (-0.065, -0.07).
                            NewLtt.SetShapeOffsetAt(1, New Vector2d(LStOff * 0.5, LTiOff))
                            ' The scale is the same for every catalog symbol; only the offsets
                            ' vary from entry to entry.
                            NewLtt.SetShapeScaleAt(1, 0.1)
                            ' Not UCS-oriented and with zero rotation, so the symbol turns with
                            ' the direction of the line instead of staying fixed to the coordinate
                            ' system.
                            NewLtt.SetShapeIsUcsOrientedAt(1, False)
                            NewLtt.SetShapeRotationAt(1, 0.0)
                            ' Indexing the table by name returns the ObjectId of the style that
                            ' was created or found above.
                            NewLtt.SetShapeStyleAt(1, Txt(TStKey))
                            ' TSymId is the single character or literal text worked out from field
                            ' 0.
                            NewLtt.SetTextAt(1, TSymId)
                            ' The second gap equals the first, so the symbol sits between the 0.5
                            ' dash of one repeat and the dash of the next.
                            NewLtt.SetDashLengthAt(2, LStOff)
                            PtnLen += Math.Abs(LStOff)
                            ' Pattern length is 0.5 + 2 × |LStOff|: a gap of -0.10 gives 0.7,
                            ' -0.13 gives 0.76, -0.06 gives 0.62 and -0.15 gives 0.8.
                            NewLtt.PatternLength = PtnLen
                            ' Added to the table before being registered with the transaction, in
                            ' the same order used for the text style.
                            Ltt.Add(NewLtt)
                            Lock.AddNewlyCreatedDBObject(NewLtt, True)
                        End If
                        ' Runs for skipped and created linetypes alike, keeping the count given to
                        ' ProgressInit.
                        ProgressBump(ActEdt)
                    Next
                    ProgressStop(ActEdt)
                Else
                    ' No records were touched, yet the transaction is still committed below before
                    ' the message is shown.
                    ErrMsg = "No Linetypes Checked"
                End If
            Else
                ' Text mode validates and names the linetype from the trimmed text, but uses the
                ' untrimmed text for the comment, the drawn string and both length calculations.
                If GenStrings.IsValid(TxtStr.Text.Trim) Then
                    ' An existing linetype with the substituted name becomes an error instead of
                    ' being replaced or overwritten.
                    If Not Ltt.Has(TxtStr.Text.Trim.Replace("/", "FS").Replace("\", "BS")) Then
                        Dim NewLtt As LinetypeTableRecord
                        NewLtt = New LinetypeTableRecord()
                        ' Slashes are not accepted in symbol table names, so they are spelled out.
                        ' The existence check above uses the trimmed text with this same
                        ' substitution.
                        NewLtt.Name = TxtStr.Text.Trim.Replace("/", "FS").Replace("\", "BS")
                        NewLtt.Comments = TxtStr.Text
                        ' Two slots: a 3.0 drawn dash that carries the text, followed by a gap
                        ' sized to the text length.
                        NewLtt.NumDashes = 2
                        NewLtt.SetDashLengthAt(0, 3.0)
                        ' The gap grows by 0.185 per character. WATER (5 characters) gives -0.925,
                        ' and leading or trailing spaces in the box add to the length.
                        NewLtt.SetDashLengthAt(1, -0.185 * TxtStr.Text.Length)
                        ' The text is attached to slot 0, the drawn dash, whereas the catalog path
                        ' places its symbol on a gap slot.
                        NewLtt.SetTextAt(0, TxtStr.Text)
                        ' Scale 0.125 and the offset set below are the same for every text
                        ' linetype.
                        NewLtt.SetShapeScaleAt(0, 0.125)
                        ' The style chosen in TxtSty is looked up by name. A name not in the table
                        ' makes the indexer throw before the linetype is added, and nothing here
                        ' catches it.
                        Dim TxtNew As TextStyleTableRecord = Txt(TxtSty.Text).GetObject(OpenMode.ForRead)
                        ' The record was opened only to pass its ObjectId back to the linetype.
                        NewLtt.SetShapeStyleAt(0, TxtNew.ObjectId)
                        ' Shifts the text 0.1 along the dash and 0.03125 downward.
                        NewLtt.SetShapeOffsetAt(0, New Vector2d(0.1, -0.03125))
                        ' Equals the sum of absolute dash lengths. For WATER this is 3.0 + 0.925 =
                        ' 3.925.
                        NewLtt.PatternLength = 3.0 + 0.185 * TxtStr.Text.Length
                        Ltt.Add(NewLtt)
                        Lock.AddNewlyCreatedDBObject(NewLtt, True)
                    Else
                        ' Like the other error texts, this keeps the dialog open after the commit.
                        ErrMsg = "Text Linetype Exists"
                    End If
                Else
                    ErrMsg = "No Text Specified"
                End If
            End If
            ' Commit runs on every path, including the error paths where nothing was added.
            Lock.Commit()
        End Using
        '   Show errors if found
        If GenStrings.IsValid(ErrMsg) Then
            MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Text)
        Else
            Me.Close()
        End If
    End Sub
    '********************************************************************************
    '   Cancel button
    '--------------------------------------------------------------------------------
    '   Local declarations
    '--------------------------------------------------------------------------------
    '   Function code
    '********************************************************************************
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ' Closes without touching the drawing, because nothing is opened until Accept runs.
        Close()
    End Sub
    ''' <summary>
    ''' Fires when the highlighted entry in the symbol list changes. SymLst.Text is that entry, and
    ''' the list holds only LtpDic keys added at load, so the lookup finds it.
    ''' </summary>
    Private Sub LtpLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SymLst.SelectedIndexChanged
        Dim Tmp As String = LtpDic(SymLst.Text)
        Dim TmpLst As New List(Of String)(Tmp.Split("¦"))
        ' Field 3 chooses bold or regular and field 2 the point size. Field 1 is used directly as
        ' the Windows font family, spaces included, unlike the style name Accept builds from it.
        If TmpLst(3) = "B" Then
            PreLbl.Font = New Font(TmpLst(1), CInt(TmpLst(2)), FontStyle.Bold)
        Else
            PreLbl.Font = New Font(TmpLst(1), CInt(TmpLst(2)), FontStyle.Regular)
        End If
        ' Uses the same three-way glyph conversion as Accept, so the preview shows the same
        ' character the linetype will carry.
        If TmpLst(0).StartsWith("&H") Then
            PreLbl.Text = ChrW(CInt(TmpLst(0)))
        ElseIf TmpLst(0).StartsWith("U+") Then
            PreLbl.Text = ChrW(CInt("&H" & TmpLst(0).Substring(2, 4)))
        Else
            PreLbl.Text = TmpLst(0)
        End If
    End Sub
    '********************************************************************************
    '   Main Dialog Box Initialization
    '--------------------------------------------------------------------------------
    '   Function code
    '********************************************************************************
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        ' Outside a debugger the title gets a C3DTools prefix; under a debugger it keeps the
        ' designer caption.
        If Not Debugger.IsAttached Then Text = "C3DTools " & Text
        '   Fill Text Style name list
        Using Lock As Transaction = ActDbs.TransactionManager.StartTransaction
            ' The table is read through its ObjectId inside the transaction just started. Nothing
            ' is written, so the Using block ends the transaction without a Commit.
            Dim Txt As TextStyleTable = ActDbs.TextStyleTableId.GetObject(OpenMode.ForRead)
            For Each STId As ObjectId In Txt
                Dim SymSty As TextStyleTableRecord = Lock.GetObject(STId, OpenMode.ForRead)
                ' Only styles that are not erased, not shape-file styles and not dependent are
                ' listed, and every name is uppercased.
                If Not SymSty.IsErased Then
                    If Not SymSty.IsShapeFile Then
                        If Not SymSty.IsDependent Then
                            TxtSty.Items.Add(SymSty.Name.ToUpper)
                        End If
                    End If
                End If
            Next
        End Using
        ' Default style for text mode. Accept looks this name up in the style table when the text
        ' linetype is built.
        TxtSty.Text = "Standard"
        ' Each Add throws if the key already exists, so keys must stay unique; the key also
        ' becomes the linetype name in the drawing. A Wingdings entry with -0.10 and -0.05 gets
        ' the WINGDINGS style and a 0.7 pattern length.
        LtpDic.Add("Airplane", "&H0x51" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Airplane
        ' Wingdings 3 entries create or reuse the WINGDINGS3 style, whose font path ends in
        ' wingdng3.ttf.
        LtpDic.Add("ArrowBoldL", "&H0xC5" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Bold Left
        LtpDic.Add("ArrowBoldR", "&H0xC6" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Bold Right
        LtpDic.Add("ArrowBoldU", "&H0xC7" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Bold Up
        LtpDic.Add("ArrowBoldD", "&H0xC8" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Bold Down
        LtpDic.Add("ArrowClockF", "&H0x50" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05")
        LtpDic.Add("ArrowClockR", "&H0x51" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05")
        ' Size 16 only enlarges the preview label; the linetype symbol scale stays at 0.1.
        LtpDic.Add("ArrowDotL", "&H0x33" & "¦" & "Wingdings 3" & "¦" & "16" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Dot Left
        LtpDic.Add("ArrowDotR", "&H0x34" & "¦" & "Wingdings 3" & "¦" & "16" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Dot Right
        LtpDic.Add("ArrowDotU", "&H0x35" & "¦" & "Wingdings 3" & "¦" & "16" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Dot Up
        LtpDic.Add("ArrowDotD", "&H0x36" & "¦" & "Wingdings 3" & "¦" & "16" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Dot Down
        ' Webdings entries map to the WEBDINGS style and webdings.ttf.
        LtpDic.Add("ArrowDoubleL", "&H0x37" & "¦" & "Webdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Double Left
        LtpDic.Add("ArrowDoubleR", "&H0x38" & "¦" & "Webdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Double Right
        LtpDic.Add("ArrowFlaredL", "&H0xB9" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Flared Left
        LtpDic.Add("ArrowFlaredR", "&H0xBA" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Flared Right
        LtpDic.Add("ArrowFlaredU", "&H0xBB" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Flared Up
        LtpDic.Add("ArrowFlaredD", "&H0xBC" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Flared Down
        LtpDic.Add("ArrowHeavyL1", "&H0xB1" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Heavy Left 1
        LtpDic.Add("ArrowHeavyL2", "&H0xB2" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Heavy Left 2
        LtpDic.Add("ArrowHeavyR1", "&H0xB3" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Heavy Right 1
        LtpDic.Add("ArrowHeavyR2", "&H0xB4" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Heavy Right 2
        LtpDic.Add("ArrowHollowL", "&H0x76" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Hollow Left
        LtpDic.Add("ArrowHollowR", "&H0x77" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Hollow Right
        LtpDic.Add("ArrowHollowU", "&H0x72" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Hollow Up
        LtpDic.Add("ArrowHollowD", "&H0x73" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Hollow Down
        LtpDic.Add("ArrowOutlineL", "&H0xEF" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Outline Left
        LtpDic.Add("ArrowOutlineR", "&H0xF0" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Outline Right
        LtpDic.Add("ArrowOutlineU", "&H0xF1" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Outline Up
        LtpDic.Add("ArrowOutlineD", "&H0xF2" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Outline Down
        LtpDic.Add("ArrowOutlineLR", "&H0xF3" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Outline Left-Right
        LtpDic.Add("ArrowOutlineUD", "&H0xF4" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Outline Up-Down
        LtpDic.Add("ArrowOutlineUL", "&H0xF5" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Outline Up-Left
        LtpDic.Add("ArrowOutlineUR", "&H0xF6" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Outline Up-Right
        LtpDic.Add("ArrowOutlineDL", "&H0xF7" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Outline Down-Left
        LtpDic.Add("ArrowOutlineDR", "&H0xF8" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Outline Down-Right
        LtpDic.Add("ArrowRibbonDL", "&H0xC3" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Ribbon Down-Left
        LtpDic.Add("ArrowRibbonDR", "&H0xC4" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Ribbon Down-Right
        LtpDic.Add("ArrowRibbonUL", "&H0xC5" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Ribbon Up-Left
        LtpDic.Add("ArrowRibbonUR", "&H0xC6" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Ribbon Up-Right
        LtpDic.Add("ArrowRibbonLU", "&H0xC7" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Ribbon Left-Up
        LtpDic.Add("ArrowRibbonRU", "&H0xC8" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Ribbon Right-Up
        LtpDic.Add("ArrowRibbonLD", "&H0xC9" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Ribbon Left-Down
        LtpDic.Add("ArrowRibbonRD", "&H0xCA" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Ribbon Right-Down
        LtpDic.Add("ArrowRoundL", "&H0xDB" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Round Left
        LtpDic.Add("ArrowRoundR", "&H0xDC" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Round Right
        LtpDic.Add("ArrowRoundU", "&H0xDD" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Round Up
        LtpDic.Add("ArrowRoundD", "&H0xDE" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Round Down
        LtpDic.Add("ArrowShadowL", "&H0x5A" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Shadow Left
        LtpDic.Add("ArrowShadowR", "&H0x5B" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Shadow Right
        LtpDic.Add("ArrowSharpL", "&H0xD7" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Sharp Left
        LtpDic.Add("ArrowSharpR", "&H0xD8" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Sharp Right
        LtpDic.Add("ArrowSharpU", "&H0xD9" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Sharp Up
        LtpDic.Add("ArrowSharpD", "&H0xDA" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Sharp Down
        LtpDic.Add("ArrowSolidL1", "&H0x7C" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Solid Left 1
        LtpDic.Add("ArrowSolidL2", "&H0x83" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Solid Left 2
        LtpDic.Add("ArrowSolidL3", "&H0x74" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Solid Left 3
        LtpDic.Add("ArrowSolidR1", "&H0x7D" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Solid Right 1
        LtpDic.Add("ArrowSolidR2", "&H0x84" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Solid Right 2
        LtpDic.Add("ArrowSolidR3", "&H0x75" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Solid Right 3
        LtpDic.Add("ArrowSolidU1", "&H0x7E" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Solid Up 1
        LtpDic.Add("ArrowSolidU2", "&H0x81" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Solid Up 2
        LtpDic.Add("ArrowSolidU3", "&H0x70" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Solid Up 3
        LtpDic.Add("ArrowSolidD1", "&H0x80" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Solid Down 1
        LtpDic.Add("ArrowSolidD2", "&H0x82" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Solid Down 2
        LtpDic.Add("ArrowSolidD3", "&H0x71" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Solid Down 3
        LtpDic.Add("ArrowStopL", "&H0x29" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Stop Left
        LtpDic.Add("ArrowStopR", "&H0x2A" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Stop Right
        LtpDic.Add("ArrowStopU", "&H0x2B" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Stop Up
        LtpDic.Add("ArrowStopD", "&H0x2C" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Stop Down
        LtpDic.Add("ArrowStubbyL", "&H0xB5" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Stubby Left
        LtpDic.Add("ArrowStubbyR", "&H0xB6" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Stubby Right
        LtpDic.Add("ArrowStubbyU", "&H0xB7" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Stubby Up
        LtpDic.Add("ArrowStubbyD", "&H0xB8" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Stubby Down
        LtpDic.Add("ArrowThinL", "&H0xDF" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thin Left
        LtpDic.Add("ArrowThinR", "&H0xE0" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thin Right
        LtpDic.Add("ArrowThinU", "&H0xE1" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thin Up
        LtpDic.Add("ArrowThinD", "&H0xE2" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thin Down
        LtpDic.Add("ArrowThinUL", "&H0xE3" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thin Up-Left
        LtpDic.Add("ArrowThinUR", "&H0xE4" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thin Up-Right
        LtpDic.Add("ArrowThinDL", "&H0xE5" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thin Down-Left
        LtpDic.Add("ArrowThinDR", "&H0xE6" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thin Down-Right
        LtpDic.Add("ArrowThickL", "&H0xE7" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thick Left
        LtpDic.Add("ArrowThickR", "&H0xE8" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thick Right
        LtpDic.Add("ArrowThickU", "&H0xE9" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thick Up
        LtpDic.Add("ArrowThickD", "&H0xEA" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thick Down
        LtpDic.Add("ArrowThickUL", "&H0xEB" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thick Up-Left
        LtpDic.Add("ArrowThickUR", "&H0xEC" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thick Up-Right
        LtpDic.Add("ArrowThickDL", "&H0xED" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thick Down-Left
        LtpDic.Add("ArrowThickDR", "&H0xEE" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Thick Down-Right
        LtpDic.Add("ArrowTwinL", "&H0x48" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Twin Left
        LtpDic.Add("ArrowTwinR", "&H0x49" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Twin Right
        LtpDic.Add("ArrowTwinU", "&H0x4A" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Twin Up
        LtpDic.Add("ArrowTwinD", "&H0x4B" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Twin Down
        LtpDic.Add("ArrowTwinLR", "&H0x44" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Twin Left-Right
        LtpDic.Add("ArrowTwinUD", "&H0x45" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - Twin Up-Down
        LtpDic.Add("ArrowU1", "&H0x4C" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - U 1
        LtpDic.Add("ArrowU2", "&H0x4D" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - U 2
        LtpDic.Add("ArrowU3", "&H0x4E" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - U 3
        LtpDic.Add("ArrowU4", "&H0x4F" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Arrow - U 4
        ' Wingdings 2 entries mostly use a -0.13 gap and a -0.07 vertical offset, giving a pattern
        ' of 0.5 + 0.26 = 0.76, the style WINGDINGS2 and the file wingdng2.ttf.
        LtpDic.Add("Asterick5A", "&H0xD4" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 5-Pointed 1
        LtpDic.Add("Asterick5B", "&H0xD5" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 5-Pointed 2
        LtpDic.Add("Asterick5C", "&H0xD6" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 5-Pointed 3
        LtpDic.Add("Asterick5D", "&H0xD7" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 5-Pointed 4
        LtpDic.Add("Asterick5E", "&H0xD8" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 5-Pointed 5
        LtpDic.Add("Asterick5F", "&H0xD9" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 5-Pointed 6
        LtpDic.Add("Asterick6A", "&H0xDA" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 6-Pointed 1
        LtpDic.Add("Asterick6B", "&H0xDB" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 6-Pointed 2
        LtpDic.Add("Asterick6C", "&H0xDC" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 6-Pointed 3
        LtpDic.Add("Asterick6D", "&H0xDD" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 6-Pointed 4
        LtpDic.Add("Asterick6E", "&H0xDE" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 6-Pointed 5
        LtpDic.Add("Asterick6F", "&H0xDF" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 6-Pointed 6
        LtpDic.Add("Asterick8A", "&H0xE0" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 8-Pointed 1
        LtpDic.Add("Asterick8B", "&H0xE1" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 8-Pointed 2
        LtpDic.Add("Asterick8C", "&H0xE2" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 8-Pointed 3
        LtpDic.Add("Asterick8D", "&H0xE3" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 8-Pointed 4
        LtpDic.Add("Asterick8E", "&H0xE4" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - 8-Pointed 5
        LtpDic.Add("AsterickTri", "&H0xF9" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Asterick - Triangle
        ' Preview size 20 and offsets -0.12 and -0.03 give a 0.74 pattern with the symbol shifted
        ' by (-0.06, -0.03).
        LtpDic.Add("BicyclePath", "&H0x62" & "¦" & "Webdings" & "¦" & "20" & "¦" & "R" & "¦" & "-0.12" & "¦" & "-0.03") 'Bicycle Path
        LtpDic.Add("Bomb", "&H0x4D" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Bomb
        ' Romans entries use U+ codes, so Accept converts the four hex digits after the prefix.
        ' They preview bold at size 12 and map to the ROMANS style with romans__.ttf.
        LtpDic.Add("BoundaryLine", "U+E100" & "¦" & "Romans" & "¦" & "12" & "¦" & "B" & "¦" & "-0.10" & "¦" & "-0.05") 'Boundary Line
        LtpDic.Add("BoxCross1", "&H0x78" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Box with Cross 1
        ' A gap of -0.12 here instead of -0.10 gives a 0.74 pattern and an x offset of -0.06.
        LtpDic.Add("BoxCross2", "&H0xD5" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.12" & "¦" & "-0.05") 'Box with Cross 2
        LtpDic.Add("BoxCross3", "&H0xD6" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.12" & "¦" & "-0.05") 'Box with Cross 3
        LtpDic.Add("BoxCheck0", "&H0xFD" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Box with Check 0
        LtpDic.Add("BoxCheck1", "&H0xFE" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Box with Check 1
        ' Symbol font entries map to the SYMBOL style and symbol.ttf.
        LtpDic.Add("Bullet", "&H0xB7" & "¦" & "Symbol" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Bullet
        LtpDic.Add("Centerline", "U+2104" & "¦" & "Romans" & "¦" & "12" & "¦" & "B" & "¦" & "-0.10" & "¦" & "-0.05") 'Centerline
        LtpDic.Add("Checkmark", "&H0xFC" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Checkmark
        LtpDic.Add("CircleThin", "&H0xA1" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Circle with Thin Line
        LtpDic.Add("CircleMed", "&H0xA2" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Circle with Medium Line
        LtpDic.Add("CircleThick", "&H0xA3" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Circle with Thick Line
        LtpDic.Add("CircleBullet1", "&H0xA4" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Circle Bullet 1 (Misc Objects)
        LtpDic.Add("CircleBullet2", "&H0xA5" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Circle Bullet 2 (Misc Objects)
        LtpDic.Add("CircleCross1", "&H0x55" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Circle with Cross 1
        LtpDic.Add("CircleCross2", "&H0x56" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Circle with Cross 2
        LtpDic.Add("CircleDot", "&H0x9D" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Circle with Dot
        LtpDic.Add("CirclePlus1", "&H0xC5" & "¦" & "Symbol" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Circle with Plus 1
        LtpDic.Add("CirclePlus2", "&H0xB1" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Circle with Plus 2
        LtpDic.Add("CircleSlash1", "&H0x57" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Circle with Slash 1 (No Symbol)
        LtpDic.Add("CircleSlash2", "&H0x58" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Circle with Slash 2 (No Sign)
        LtpDic.Add("CircleSquare1", "&H0x80" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Circle with Square 1
        LtpDic.Add("CircleStar", "&H0xB5" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Circle with Star
        LtpDic.Add("Clock1", "&H0xB7" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Clock 1
        LtpDic.Add("Clock2", "&H0xB8" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Clock 2
        LtpDic.Add("Clock3", "&H0xB9" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Clock 3
        LtpDic.Add("Clock4", "&H0xBA" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Clock 4
        LtpDic.Add("Clock5", "&H0xBB" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Clock 5
        LtpDic.Add("Clock6", "&H0xBC" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Clock 6
        LtpDic.Add("Clock7", "&H0xBD" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Clock 7
        LtpDic.Add("Clock8", "&H0xBE" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Clock 8
        LtpDic.Add("Clock9", "&H0xBF" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Clock 9
        LtpDic.Add("Clock10", "&H0xC0" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Clock 10
        LtpDic.Add("Clock11", "&H0xC1" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Clock 11
        LtpDic.Add("Clock12", "&H0xC2" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Clock 12
        LtpDic.Add("Copyright", "&H0xD3" & "¦" & "Symbol" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Copyright
        LtpDic.Add("Cross0", "&H0xCD" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Cross 0
        LtpDic.Add("Cross1", "&H0xCE" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Cross 1
        LtpDic.Add("Cross2", "&H0xCF" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Cross 2
        LtpDic.Add("Cross3", "&H0xD0" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Cross 3
        LtpDic.Add("Cross4", "&H0xD1" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Cross 4
        LtpDic.Add("Cross5", "&H0xD2" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Cross 5
        LtpDic.Add("Cross6", "&H0xD3" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Cross 6
        LtpDic.Add("CrossDots", "&H0xF8" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.12" & "¦" & "-0.07") 'Cross with Dots
        ' Diamond gaps step from -0.08 to -0.13, so pattern lengths run 0.66, 0.68, 0.70 and 0.72,
        ' then stay at 0.76.
        LtpDic.Add("Diamond0", "&H0xAB" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.08" & "¦" & "-0.07") 'Diamond 0
        LtpDic.Add("Diamond1", "&H0xAC" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.09" & "¦" & "-0.07") 'Diamond 1
        LtpDic.Add("Diamond2", "&H0xAD" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Diamond 2
        LtpDic.Add("Diamond3", "&H0xAE" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.11" & "¦" & "-0.07") 'Diamond 3
        LtpDic.Add("Diamond4", "&H0xAF" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Diamond 4
        LtpDic.Add("Diamond5", "&H0xB0" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Diamond 5
        LtpDic.Add("Diamond6", "&H0xB1" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Diamond 6
        LtpDic.Add("Diamond7", "&H0xB2" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Diamond 7
        LtpDic.Add("Diamond8", "&H0xB3" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Diamond 8
        LtpDic.Add("FaceFlat", "&H0x4B" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Face with Flat Mouth
        LtpDic.Add("FaceHappy", "&H0x4A" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Face with Happy Mouth
        LtpDic.Add("FaceSad", "&H0x4C" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Face with Sad Mouth
        LtpDic.Add("FeeLine", "U+E101" & "¦" & "Romans" & "¦" & "12" & "¦" & "B" & "¦" & "-0.10" & "¦" & "-0.05") 'Fee Line
        LtpDic.Add("FingerDown", "&H0x48" & "¦" & "Wingdings" & "¦" & "16" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Finger Down
        LtpDic.Add("FingerLeft", "&H0x45" & "¦" & "Wingdings" & "¦" & "16" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Finger Left
        LtpDic.Add("FingerRight", "&H0x46" & "¦" & "Wingdings" & "¦" & "16" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Finger Right
        LtpDic.Add("FingerUp", "&H0x47" & "¦" & "Wingdings" & "¦" & "16" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Finger Up
        ' Left and right half circles use a -0.10 gap (0.70 pattern), while up and down use -0.13
        ' (0.76).
        LtpDic.Add("HalfCircleL", "&H0xBA" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Half Circle Left
        LtpDic.Add("HalfCircleR", "&H0xBB" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Half Circle Right
        LtpDic.Add("HalfCircleU", "&H0xBC" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Half Circle Up
        LtpDic.Add("HalfCircleD", "&H0xBD" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Half Circle Down
        LtpDic.Add("Hexagon1", "&H0xC2" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Hexagon 1
        LtpDic.Add("Hexagon2", "&H0xC3" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Hexagon 2
        ' Previewed at 14, while the other Romans entries preview at 12.
        LtpDic.Add("Infinity", "U+221E" & "¦" & "Romans" & "¦" & "14" & "¦" & "B" & "¦" & "-0.10" & "¦" & "-0.05") 'Infinity 
        LtpDic.Add("MineralLine", "U+E102" & "¦" & "Romans" & "¦" & "12" & "¦" & "B" & "¦" & "-0.10" & "¦" & "-0.05") 'Mineral Line
        LtpDic.Add("Number0B", "&H0x74" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 0 (Black)
        LtpDic.Add("Number0W", "&H0x69" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 0 (White)
        LtpDic.Add("Number1B", "&H0x75" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 1 (Black)
        LtpDic.Add("Number1W", "&H0x6A" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 1 (White)
        LtpDic.Add("Number2B", "&H0x76" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 2 (Black)
        LtpDic.Add("Number2W", "&H0x6B" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 2 (White)
        LtpDic.Add("Number3B", "&H0x77" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 3 (Black)
        LtpDic.Add("Number3W", "&H0x6C" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 3 (White)
        LtpDic.Add("Number4B", "&H0x78" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 4 (Black)
        LtpDic.Add("Number4W", "&H0x6D" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 4 (White)
        LtpDic.Add("Number5B", "&H0x79" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 5 (Black)
        LtpDic.Add("Number5W", "&H0x6E" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 5 (White)
        LtpDic.Add("Number6B", "&H0x7A" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 6 (Black)
        LtpDic.Add("Number6W", "&H0x6F" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 6 (White)
        LtpDic.Add("Number7B", "&H0x7B" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 7 (Black)
        LtpDic.Add("Number7W", "&H0x70" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 7 (White)
        LtpDic.Add("Number8B", "&H0x7C" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 8 (Black)
        LtpDic.Add("Number8W", "&H0x71" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 8 (White)
        LtpDic.Add("Number9B", "&H0x7D" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 9 (Black)
        LtpDic.Add("Number9W", "&H0x72" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Number 9 (White)
        LtpDic.Add("Octagon1", "&H0xC4" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Octagon 1
        LtpDic.Add("Octagon2", "&H0xC5" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Octagon 2
        LtpDic.Add("PropertyLine", "U+214A" & "¦" & "Romans" & "¦" & "12" & "¦" & "B" & "¦" & "-0.10" & "¦" & "-0.05") 'Property Line 
        LtpDic.Add("Pentagon1", "&H0xC0" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Pentagon 1
        LtpDic.Add("Pentagon2", "&H0xC1" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Pentagon 2
        LtpDic.Add("Plus0", "&H0xC6" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Plus Sign 0
        LtpDic.Add("Plus1", "&H0xC7" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Plus Sign 1
        LtpDic.Add("Plus2", "&H0xC8" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Plus Sign 2
        LtpDic.Add("Plus3", "&H0xC9" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Plus Sign 3
        LtpDic.Add("Plus4", "&H0xCA" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Plus Sign 4
        LtpDic.Add("Plus5", "&H0xCB" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Plus Sign 5
        LtpDic.Add("Plus6", "&H0xCC" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.13" & "¦" & "-0.07") 'Plus Sign 6
        LtpDic.Add("Registered", "&H0xD2" & "¦" & "Symbol" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Registered Trademark Symbol
        ' Rhombus gaps range from -0.06 to -0.10. The smallest, -0.06, gives a 0.62 pattern and an
        ' x offset of -0.03.
        LtpDic.Add("Rhombus0", "&H0xB4" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.06" & "¦" & "-0.07") 'Rhombus 0
        LtpDic.Add("Rhombus1", "&H0xB5" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.06" & "¦" & "-0.07") 'Rhombus 1
        LtpDic.Add("Rhombus2", "&H0xB6" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.06" & "¦" & "-0.07") 'Rhombus 2
        LtpDic.Add("Rhombus3", "&H0xB7" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.08" & "¦" & "-0.07") 'Rhombus 3
        LtpDic.Add("Rhombus4", "&H0xB8" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Rhombus 4
        LtpDic.Add("Rhombus5", "&H0xB9" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Rhombus 5
        ' At -0.15 this is the largest gap in the catalog, giving a 0.8 pattern and an x offset of
        ' -0.075.
        LtpDic.Add("RectRound", "&H0x35" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.15" & "¦" & "-0.07") 'Rounded-Corner rectangle 1 (MT - Multiline)
        LtpDic.Add("ShipWheel", "&H0x5D" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Ship Wheel
        LtpDic.Add("SkullBones", "&H0x4E" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Skull and Crossbones
        LtpDic.Add("Square01", "&H0xA0" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Square 1
        LtpDic.Add("Square02", "&H0xA1" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Square 2
        LtpDic.Add("Square03", "&H0xA2" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Square 3
        LtpDic.Add("Square04", "&H0xA3" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Square 4
        LtpDic.Add("Square05", "&H0xA4" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Square 5
        LtpDic.Add("Square06", "&H0xA5" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Square 6
        LtpDic.Add("Square07", "&H0xA6" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Square 7
        LtpDic.Add("Square08", "&H0xA7" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Square 8
        LtpDic.Add("Square09", "&H0xA8" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Square 9
        LtpDic.Add("Square10", "&H0xA9" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Square 10
        LtpDic.Add("Square11", "&H0xAA" & "¦" & "Wingdings 2" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.07") 'Square 11
        ' The only Wingdings entry that previews in bold.
        LtpDic.Add("SquarePlus", "&H0xB0" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "B" & "¦" & "-0.10" & "¦" & "-0.05") 'Square with Plus Sign
        LtpDic.Add("Star03Pt", "&H0xA9" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Star - 3-Pointed
        LtpDic.Add("Star04Pt", "&H0xAA" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Star - 4-Pointed
        LtpDic.Add("Star05Pt", "&H0xAB" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Star - 5-Pointed
        LtpDic.Add("Star06Pt", "&H0xAC" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Star - 6-Pointed
        LtpDic.Add("Star08Pt", "&H0xAD" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Star - 8-Pointed
        LtpDic.Add("Star12Pt", "&H0xAE" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Star - 12-Pointed
        ' Another Webdings entry, using the WEBDINGS style with the common -0.10 and -0.05
        ' geometry.
        LtpDic.Add("Telephone", "&H0xC5" & "¦" & "Webdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Telephone
        LtpDic.Add("ThumbDown", "&H0x44" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Thumb Down
        LtpDic.Add("ThumbUp", "&H0x43" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Thumb Up
        LtpDic.Add("WeatherRain", "&H0x53" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Weather - Cloud with Rain
        LtpDic.Add("WeatherSnow", "&H0x54" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Weather - Cloud with Snow
        LtpDic.Add("WeatherSun", "&H0x52" & "¦" & "Wingdings" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Weather - Cloud with Sun
        ' The wedge entries use Wingdings 3 and the common -0.10 and -0.05 geometry, like most
        ' arrows.
        LtpDic.Add("WedgeLL", "&H0x78" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Wedge Lower Left
        LtpDic.Add("WedgeLR", "&H0x79" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Wedge Lower Right
        LtpDic.Add("WedgeUL", "&H0x7A" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Wedge Upper Left
        LtpDic.Add("WedgeUR", "&H0x7B" & "¦" & "Wingdings 3" & "¦" & "14" & "¦" & "R" & "¦" & "-0.10" & "¦" & "-0.05") 'Wedge Upper Right
        ' Each key becomes one list entry, added in the order the dictionary enumerates its pairs.
        For Each KV As KeyValuePair(Of String, String) In LtpDic
            SymLst.Items.Add(KV.Key)
        Next
        ' The frame caption shows the catalog size, one per Add above.
        LtpFrm.Text = "Linetypes (" & LtpDic.Count.ToString() & ")"
        ' IsInit is cleared before the call so that LtypeDoGray applies the current checkbox
        ' states now that the lists are ready.
        IsInit = False
        LtypeDoGray()

    End Sub
    '********************************************************************************
    '   Help button
    '--------------------------------------------------------------------------------
    '   Local declarations
    '--------------------------------------------------------------------------------
    '   Function code
    '********************************************************************************
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' ObjKey identifies this dialog to the help lookup.
        ShowHelp(ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Checks every entry, so Accept in catalog mode would try to create the whole catalog,
    ''' skipping names already in the drawing.
    ''' </summary>
    Private Sub SymAll_Click(sender As Object, e As EventArgs) Handles SymAll.Click
        For cnt As Integer = 0 To SymLst.Items.Count - 1
            SymLst.SetItemChecked(cnt, True)
        Next
    End Sub
    ''' <summary>
    ''' Clears every check, so Accept in catalog mode then reports No Linetypes Checked.
    ''' </summary>
    Private Sub SymNon_Click(sender As Object, e As EventArgs) Handles SymNon.Click
        For cnt As Integer = 0 To SymLst.Items.Count - 1
            SymLst.SetItemChecked(cnt, False)
        Next
    End Sub

    ''' <summary>
    ''' Preview for text mode, which uses the selected style name as a Windows font family at a
    ''' fixed size of 14. Text that fails IsValid after trimming leaves the previous preview in
    ''' place.
    ''' </summary>
    Private Sub TxtStr_TextChanged(sender As Object, e As EventArgs) Handles TxtStr.TextChanged
        If GenStrings.IsValid(TxtStr.Text.Trim) Then
            PreLbl.Font = New Font(TxtSty.Text, 14, FontStyle.Regular)
            PreLbl.Text = TxtStr.Text
        End If
    End Sub

    ''' <summary>
    ''' Both mode checkboxes route to LtypeDoGray, so a change to either one refreshes both control
    ''' groups.
    ''' </summary>
    Private Sub UseSym_CheckedChanged(sender As Object, e As EventArgs) Handles UseSym.CheckedChanged
        LtypeDoGray()
    End Sub

    Private Sub UseTxt_CheckedChanged(sender As Object, e As EventArgs) Handles UseTxt.CheckedChanged
        LtypeDoGray()
    End Sub

    ''' <summary>
    ''' Sets the symbol controls from UseSym and the text controls from UseTxt independently, so
    ''' each group follows its own checkbox; it does nothing while IsInit is True.
    ''' </summary>
    Private Sub LtypeDoGray()
        If Not IsInit Then
            SymBar.Enabled = UseSym.Checked
            SymLst.Enabled = UseSym.Checked
            TxtStl.Enabled = UseTxt.Checked
            TxtSty.Enabled = UseTxt.Checked
            TxtTxl.Enabled = UseTxt.Checked
            TxtStr.Enabled = UseTxt.Checked
        End If
    End Sub
End Class
