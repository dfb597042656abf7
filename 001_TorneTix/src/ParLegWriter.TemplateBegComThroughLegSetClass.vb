' Builds the keyword lists and default settings for a legal-description template editor, and
' carries those settings between defaults, the registry and a text file. The Template* methods
' append bracketed tokens to the KeyWds combo box, one method per template section. All settings
' live in the shared VarDic dictionary of String to Object. VariablesInit seeds it, VariablesGet
' rebuilds it from the registry using each default's runtime type to parse the stored text, and
' VariablesPut writes it back. VariablesExport and VariablesImport use a two-line-per-key text
' format, and import runs VariablesGet first so only known keys are overwritten. LegSetClass
' exposes similar settings as annotated properties for a property grid.
Imports DotNetSupp

Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

#Region " Components Declarations "

    ''' <summary>
    ''' These six labels share their names with the closure tokens [CloNor] through [CloRat] that
    ''' TemplateEndCom adds to KeyWds.
    ''' </summary>
    Public WithEvents CloNor As System.Windows.Forms.Label
    Public WithEvents CloEas As System.Windows.Forms.Label
    Public WithEvents CloAzi As System.Windows.Forms.Label
    Public WithEvents CloDis As System.Windows.Forms.Label
    Public WithEvents CloTot As System.Windows.Forms.Label
    Public WithEvents CloRat As System.Windows.Forms.Label
    ''' <summary>
    ''' The Template* methods fill this combo box. Each item is one string holding a bracketed
    ''' token, padding spaces and a readable description.
    ''' </summary>
    Public WithEvents KeyWds As System.Windows.Forms.ComboBox

#End Region

#Region " Form KeyWords "
    ''' <summary>
    ''' Lists the tokens for the commencing section. RefBeg in VariablesInit uses [PntDesc],
    ''' [PntNorth] and [PntEast] from this list. Items are appended without clearing KeyWds, so
    ''' calling this twice shows each entry twice.
    ''' </summary>
    Private Sub TemplateBegCom()
        KeyWds.Items.Add("[AliName]      Alignment Name")
        KeyWds.Items.Add("[AliSide]      Alignment Side (Left/Right)")
        KeyWds.Items.Add("[AliStation]   Alignment Formatted Station")
        KeyWds.Items.Add("[AliOffset]    Alignment Offset Distance")
        KeyWds.Items.Add("[ParName]      Parcel Name")
        KeyWds.Items.Add("[ParDesc]      Parcel Description")
        KeyWds.Items.Add("[PntNorth]     Point North Coordinate")
        KeyWds.Items.Add("[PntEast]      Point East Coordinate")
        KeyWds.Items.Add("[PntDesc]      Point Description")
    End Sub
    ''' <summary>
    ''' Lists the boundary tokens: area in four units plus the parcel name and description. The
    ''' default BndEnd template uses [AreaSF] and [AreaAC] from here.
    ''' </summary>
    Private Sub TemplateBndCom()
        KeyWds.Items.Add("[AreaSF]       Area in Square Feet")
        KeyWds.Items.Add("[AreaAC]       Area in Acres")
        KeyWds.Items.Add("[AreaSM]       Area in Square Meters")
        KeyWds.Items.Add("[AreaHE]       Area in Hectares")
        KeyWds.Items.Add("[ParName]      Parcel Name")
        KeyWds.Items.Add("[ParDesc]      Parcel Description")
    End Sub
    ''' <summary>
    ''' Lists the 48 curve tokens in alphabetical order. It repeats the alignment, parcel and point
    ''' tokens also offered by TemplateBegCom, so curve templates can use them as well.
    ''' </summary>
    Private Sub TemplateCrvCom()
        KeyWds.Items.Add("[AliName]      Alignment Name")
        KeyWds.Items.Add("[AliSide]      Alignment Side (Left/Right)")
        KeyWds.Items.Add("[AliStation]   Alignment Formatted Station")
        KeyWds.Items.Add("[AliOffset]    Alignment Offset Distance")
        KeyWds.Items.Add("[ArcLength]    Arc Length")
        ' The F and M variants differ only by the 0.3048 factor. By these descriptions, an arc
        ' length of 100 reads about 328.08 in the F form and 30.48 in the M form.
        KeyWds.Items.Add("[ArcLengthF]   ArcLength * (1/0.3048)")
        KeyWds.Items.Add("[ArcLengthM]   ArcLength / (1/0.3048)")
        KeyWds.Items.Add("[ArcLengthW]   Arc Length (Words)")
        KeyWds.Items.Add("[BrgCenBeg]    Bearing Radius Point to Begin")
        KeyWds.Items.Add("[BrgBegCen]    Bearing Begin to Radius Point")
        KeyWds.Items.Add("[BrgCenEnd]    Bearing Radius Point to End")
        KeyWds.Items.Add("[BrgBegInt]    Bearing Begin to Intersection (PC>PI)")
        KeyWds.Items.Add("[BrgIntEnd]    Bearing Intersection to End (PI>PC)")
        KeyWds.Items.Add("[CallNum]      Sequential Call Number")
        KeyWds.Items.Add("[CardMaj]      Cardinal Direction (4)")
        KeyWds.Items.Add("[CardMin]      Cardinal Direction (8) ")
        KeyWds.Items.Add("[CenNorth]     Center Point Northing")
        KeyWds.Items.Add("[CenEast]      Center Point Easting")
        KeyWds.Items.Add("[ChordBrg]     Chord Bearing")
        KeyWds.Items.Add("[ChordDis]     Chord Distance")
        ' Same F/M pattern as ArcLength: a chord of 50 gives about 164.04 for ChordDisF and 15.24
        ' for ChordDisM.
        KeyWds.Items.Add("[ChordDisF]    ChordDis * (1/0.3048)")
        KeyWds.Items.Add("[ChordDisM]    ChordDis / (1/0.3048)")
        KeyWds.Items.Add("[ChordNor]     Chord North Azimuth")
        KeyWds.Items.Add("[ChordSou]     Chord South Azimuth")
        KeyWds.Items.Add("[ConcDir]      Concave Direction")
        KeyWds.Items.Add("[ConcCardMaj]  Concave Cardinal (4)")
        KeyWds.Items.Add("[ConcCardMin]  Concave Cardinal (8)")
        KeyWds.Items.Add("[External]     External Distance")
        KeyWds.Items.Add("[IntAngle]     Interior Angle")
        KeyWds.Items.Add("[IntNorth]     Intersection Point Northing")
        KeyWds.Items.Add("[IntEast]      Intersection Point Easting")
        KeyWds.Items.Add("[MidOrd]       Middle Ordinate")
        KeyWds.Items.Add("[NorBegCen]    North Azimuth Begin to Radius Point")
        KeyWds.Items.Add("[NorCenEnd]    North Azimuth Radius Point to End")
        KeyWds.Items.Add("[ParName]      Parcel Name")
        KeyWds.Items.Add("[ParDesc]      Parcel Description")
        KeyWds.Items.Add("[PntNorth]     Point North Coordinate")
        KeyWds.Items.Add("[PntEast]      Point East Coordinate")
        KeyWds.Items.Add("[PntDesc]      Point Description")
        KeyWds.Items.Add("[Radius]       Arc Radius")
        ' Same F/M pattern again: a radius of 25 gives about 82.02 for RadiusF and 7.62 for
        ' RadiusM.
        KeyWds.Items.Add("[RadiusF]      Radius * (1/0.3048)")
        KeyWds.Items.Add("[RadiusM]      Radius / (1/0.3048)")
        KeyWds.Items.Add("[RadiusW]      Arc Radius (Words)")
        KeyWds.Items.Add("[RevNon]       Reverse / Nothing")
        KeyWds.Items.Add("[SouBegCen]    South Azimuth Begin to Radius Point")
        KeyWds.Items.Add("[SouCenEnd]    South Azimuth Radius Point to End")
        KeyWds.Items.Add("[Tangent]      Tangent Length")
        KeyWds.Items.Add("[TurningLR]    Turning Left/Right")
    End Sub
    ''' <summary>
    ''' Lists the closing-section tokens: closure figures, process date and time, the active
    ''' drawing, and the parcel. The default Footer template draws its [Date], [Time], [DwgPath] and
    ''' [DwgName] from this list.
    ''' </summary>
    Private Sub TemplateEndCom()
        KeyWds.Items.Add("[CloNor]       Closure North Difference")
        KeyWds.Items.Add("[CloEas]       Closure East Difference")
        KeyWds.Items.Add("[CloAzi]       Closing Azimuth")
        KeyWds.Items.Add("[CloDis]       Closure Error Distance")
        KeyWds.Items.Add("[CloTot]       Closure Total Distance")
        KeyWds.Items.Add("[CloRat]       Closure Ratio")
        KeyWds.Items.Add("[Date]         Process Date Short Format")
        KeyWds.Items.Add("[DateLong]     Process Date Long Format")
        KeyWds.Items.Add("[DwgName]      Active Drawing Name")
        KeyWds.Items.Add("[DwgPath]      Active Drawing Path")
        KeyWds.Items.Add("[ParName]      Parcel Name")
        KeyWds.Items.Add("[ParDesc]      Parcel Description")
        KeyWds.Items.Add("[Time]         Process Time Short Format")
        KeyWds.Items.Add("[TimeLong]     Process Time Long Format")
    End Sub
#End Region

#Region " Form Variables "

    ''' <summary>
    ''' Writes every setting as two lines, the key wrapped in asterisks and then its value, which is
    ''' the layout VariablesImport parses. The file is overwritten, not appended, and written as
    ''' UTF-8. Each value goes through WriteLine(Object), so Booleans come out as True or False and
    ''' Doubles in the current culture's number format.
    ''' </summary>
    Public Sub VariablesExport(ByVal FilNam As String)
        Using SW As New IO.StreamWriter(FilNam, False, Text.Encoding.UTF8)
            For Each KVP As KeyValuePair(Of String, Object) In VarDic
                SW.WriteLine("*" & KVP.Key & "*")
                SW.WriteLine(VarDic(KVP.Key))
            Next
            SW.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Rebuilds VarDic so that every key from VariablesInit is present once, holding the registry
    ''' value when there is one and the default otherwise. It is converted back to the default's
    ''' type.
    ''' </summary>
    Private Sub VariablesGet()

        'populate default values if registry keys don't exist (first run)
        VarDic.Clear()
        VariablesInit()

        ' A snapshot is needed because VarDic is cleared and refilled below, and a dictionary
        ' cannot be changed while it is being enumerated.
        Dim TmpDic As New Generic.Dictionary(Of String, Object)
        For Each KVP As KeyValuePair(Of String, Object) In VarDic
            TmpDic.Add(KVP.Key, KVP.Value)
        Next
        VarDic.Clear()
        For Each KVP As KeyValuePair(Of String, Object) In TmpDic
            ' The runtime type of the default picks the parse branch. For example, PrcDis defaults
            ' to 2, an Integer, so its type string is System.Int32 and the Int32 case converts the
            ' stored text back to an integer.
            Dim SysTyp As String = GenStrings.SplitLast(TmpDic(KVP.Key).GetType.ToString, ".")
            ' The default is passed as the fallback value, and CStr turns whatever comes back into
            ' text, so every type goes through the same string conversion below.
            Dim HldVal As String = CStr(GenRegistry.RegGetValue("C3DTools", "LegWrtCfg", KVP.Key, TmpDic.Item(KVP.Key)))
            ' Every value, whatever its type, has [Azimuth] rewritten to [NorAzi] and [ChordAzi]
            ' to [ChordNor]. VariablesImport does the same for file values.
            HldVal = HldVal.Replace("[Azimuth]", "[NorAzi]")
            HldVal = HldVal.Replace("[ChordAzi]", "[ChordNor]")
            Select Case SysTyp
                Case "Boolean"
                    ' Non-string values are trimmed before conversion, so stray whitespace around
                    ' a stored number or flag does not affect the parse.
                    VarDic.Add(KVP.Key, GenStrings.ToBoolean(HldVal.Trim))
                Case "Double"
                    VarDic.Add(KVP.Key, GenStrings.ToDouble(HldVal.Trim))
                Case "Int32"
                    VarDic.Add(KVP.Key, GenStrings.ToInteger(HldVal.Trim))
                Case "String"
                    ' Strings are not trimmed, but CR LF pairs become spaces, so each template is
                    ' kept to a single line. That keeps it to one value line in the
                    ' VariablesExport format.
                    VarDic.Add(KVP.Key, HldVal.Replace(vbCrLf, " "))
                ' Every default in VariablesInit is a Boolean, Double, Int32 or String, so this
                ' branch is reached only if a value of another type is added there.
                Case Else
                    VarDic.Add(KVP.Key, HldVal)
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Loads settings from a file in the VariablesExport format. VariablesGet runs first so that
    ''' VarDic holds every known key with its current type. File entries then overwrite only the
    ''' keys they name, and keys missing from the file keep their registry or default value.
    ''' </summary>
    Private Sub VariablesImport(ByVal FilNam As String)
        VariablesGet()
        Dim Preped As String = IO.File.ReadAllText(FilNam, Text.Encoding.UTF8)
        ' Lines are split only on CR LF pairs, which are first mapped to the ¦ character. A file
        ' whose lines end in LF alone stays a single item and yields no pairs.
        Dim Modify As String = Preped.Replace(vbCrLf, "¦")
        Dim ImpLst As New List(Of String)(Modify.Split("¦"c))
        ' Items are taken as name/value pairs, and the guard skips an unpaired tail. For a two-key
        ' file, "*A*", "a", "*B*", "b" plus the empty item after the final line break give five
        ' items. Cnt 0 and 2 read pairs, and at Cnt 4 the check 5 < 5 fails. The loop bound of
        ' Count is kept from indexing past the end only by this guard.
        For Cnt As Integer = 0 To ImpLst.Count Step 2
            If Cnt + 1 < ImpLst.Count Then
                ' Trimming and removing every asterisk turns a line such as "*PrcDis*" into the
                ' key PrcDis.
                Dim NamStr As String = ImpLst(Cnt + 0).Trim.Replace("*", "")
                Dim ValStr As String = ImpLst(Cnt + 1)
                ValStr = ValStr.Replace("[Azimuth]", "[NorAzi]")
                ValStr = ValStr.Replace("[ChordAzi]", "[ChordNor]")
                ' Names that VariablesInit did not define are ignored, so a file cannot add new
                ' keys. The parse type comes from the value already in VarDic.
                If VarDic.ContainsKey(NamStr) Then
                    Dim SysTyp As String = GenStrings.SplitLast(VarDic(NamStr).GetType.ToString, ".")
                    Select Case SysTyp
                        Case "Boolean"
                            VarDic(NamStr) = GenStrings.ToBoolean(ValStr.Trim)
                        Case "Double"
                            VarDic(NamStr) = GenStrings.ToDouble(ValStr.Trim)
                        Case "Int32"
                            VarDic(NamStr) = GenStrings.ToInteger(ValStr.Trim)
                        Case "String"
                            ' String values are not trimmed, so spaces at the ends of a template
                            ' survive. Only the CR and LF characters are targeted.
                            ValStr = GenStrings.ReplaceAll(ValStr, vbCr, "")
                            ValStr = GenStrings.ReplaceAll(ValStr, vbLf, "")
                            VarDic(NamStr) = ValStr
                        Case Else
                            VarDic(NamStr) = ValStr
                    End Select
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Defines every setting key, its default and its type. Clearing first means each call starts
    ''' empty, so every key is added exactly once per call. VariablesGet and VariablesImport accept
    ''' only keys defined here.
    ''' </summary>
    Private Sub VariablesInit()
        VarDic.Clear()
        ' Templates mix <b> and <i> tags with bracketed tokens. RefBeg and RefEnd frame the
        ' commencing call, and BndBeg and BndEnd open and close the boundary.
        VarDic.Add("RefBeg", "<b>COMMENCING</b> at a <i>[PntDesc]</i> having coordinates of <b>N:[PntNorth]</b>, <b>E:[PntEast]</b>;")
        VarDic.Add("RefEnd", "which is the <b>POINT OF BEGINNING</b>.")

        VarDic.Add("BndBeg", "Beginning at a <i>[PntDesc]</i> having coordinates of <b>N:[PntNorth]</b>, <b>E:[PntEast]</b>;")
        VarDic.Add("BndEnd", "containing <b>[AreaSF]</b> square feet or <b>[AreaAC]</b> acres.")

        ' The four curve templates differ only in the curve wording, and CrvNon alone adds the
        ' [RevNon] token. Every token they use appears in the TemplateCrvCom list.
        VarDic.Add("CrvTan", "thence in a [CardMin] direction with a tangent curve turning to the [TurningLR] with a radius of [Radius] feet, having a chord bearing of <b>[ChordBrg]</b> and a chord distance of <b>[ChordDis]</b>, having a central angle of [IntAngle] and an arc length of [ArcLength] to a <i>[PntDesc]</i>;")
        VarDic.Add("CrvCom", "thence in a [CardMin] direction with a compound tangent curve turning to the [TurningLR] with a radius of [Radius] feet, having a chord bearing of <b>[ChordBrg]</b> and a chord distance of <b>[ChordDis]</b>, having a central angle of [IntAngle] and an arc length of [ArcLength] to a <i>[PntDesc]</i>;")
        VarDic.Add("CrvRev", "thence in a [CardMin] direction with a reverse tangent curve turning to the [TurningLR] with a radius of [Radius] feet, having a chord bearing of <b>[ChordBrg]</b> and a chord distance of <b>[ChordDis]</b>, having a central angle of [IntAngle] and an arc length of [ArcLength] to a <i>[PntDesc]</i>;")
        VarDic.Add("CrvNon", "thence in a [CardMin] direction with a [RevNon] non-tangent curve turning to the [TurningLR] with a radius of [Radius] feet, having a chord bearing of <b>[ChordBrg]</b> and a chord distance of <b>[ChordDis]</b>, having a central angle of [IntAngle] and an arc length of [ArcLength] to a <i>[PntDesc]</i>;")

        ' The [Bearing] and [Distance] tokens used here are not among the items any Template*
        ' method adds to KeyWds.
        VarDic.Add("LinSeg", "thence with a bearing of <b>[Bearing]</b> a distance of <b>[Distance]</b> feet to a <i>[PntDesc]</i>;")

        VarDic.Add("Header", "<b>Legal Description</b>")
        ' [DwgPath] and [DwgName] are placed back to back with no separator between them.
        VarDic.Add("Footer", "This description was generated on [Date] at [Time], based on geometry in the drawing file [DwgPath][DwgName].")

        ' The letters carry their own spaces, a trailing space on N and S and a leading space on E
        ' and W.
        VarDic.Add("BrgNor", "N ")
        VarDic.Add("BrgSou", "S ")
        VarDic.Add("BrgEas", " E")
        VarDic.Add("BrgWes", " W")

        VarDic.Add("BrgDeg", "°")
        VarDic.Add("BrgMin", "'")
        ' Chr(34) is the double quote character. A bare quote cannot sit inside a string literal
        ' without doubling.
        VarDic.Add("BrgSec", Chr(34))

        ' A literal's type fixes how VariablesGet and VariablesImport parse its stored text. 5.0
        ' is a Double and 0 is an Int32, so writing 5 instead of 5.0 would move DesRad to the
        ' Int32 branch, and any stored fraction would then be read as an integer.
        VarDic.Add("DesCas", 0)
        VarDic.Add("DesRad", 5.0)
        VarDic.Add("DesSrc", 0)

        ' Decimal precisions, per the LegSetClass descriptions: angular 0, distance 2, coordinates
        ' 2, primary area 2 and secondary area 3.
        VarDic.Add("PrcAng", 0)
        VarDic.Add("PrcDis", 2)
        VarDic.Add("PrcCrd", 2)
        VarDic.Add("PrcAr1", 2)
        VarDic.Add("PrcAr2", 3)

        ' These four flags and the five Wrd* flags below default to False and are parsed through
        ' the Boolean branch. Text stored as True or False converts back.
        VarDic.Add("UseCom", False)
        VarDic.Add("HunWds", False)

        ' LinBrk is an Int32 count of line breaks after each call, per LegSetClass.LinBrk. It
        ' defaults to 0.
        VarDic.Add("LinBrk", 0)

        VarDic.Add("WrdBrg", False)
        VarDic.Add("WrdDis", False)
        VarDic.Add("WrdCrd", False)
        VarDic.Add("WrdAr1", False)
        VarDic.Add("WrdAr2", False)

        VarDic.Add("RawOpt", 0)

        ' The eight words for the compass directions, in clockwise order starting from north.
        ' CrdOvr defaults to False.
        VarDic.Add("CrdNor", "northerly")
        VarDic.Add("CrdNoe", "northeasterly")
        VarDic.Add("CrdEas", "easterly")
        VarDic.Add("CrdSoe", "southeasterly")
        VarDic.Add("CrdSou", "southerly")
        VarDic.Add("CrdSow", "southwesterly")
        VarDic.Add("CrdWes", "westerly")
        VarDic.Add("CrdNow", "northwesterly")
        VarDic.Add("CrdOvr", False)

        VarDic.Add("EndStr", "the point of beginning.")
        ' Unlike the other templates, PasStr marks its tokens with braces, {PntDesc} and
        ' {Distance}, rather than square brackets.
        VarDic.Add("PasStr", "(passing through a {PntDesc} at {Distance})")

        VarDic.Add("PoiChk", False)
        ' TanTol is a Double; LegSetClass.TanTol describes it as a tolerance angle in seconds, so
        ' the default is 2.5 seconds.
        VarDic.Add("TanTol", 2.5)

    End Sub
    ''' <summary>
    ''' Saves every entry under the same C3DTools and LegWrtCfg names that VariablesGet reads. A
    ''' later VariablesGet therefore parses these values back to the types set in VariablesInit.
    ''' </summary>
    Public Sub VariablesPut()
        For Each KVP As KeyValuePair(Of String, Object) In VarDic
            GenRegistry.RegPutValue("C3DTools", "LegWrtCfg", KVP.Key, VarDic(KVP.Key))
        Next
    End Sub

#End Region

#Region " Toolbar Buttons "
    ''' <summary>
    ''' Toggles bold on the selection. A RichTextBox reports a Nothing SelectionFont when the
    ''' selection mixes fonts, and then nothing changes. The new font gets a single style, so other
    ''' styles are dropped. A bold italic selection becomes Regular, and an italic one becomes Bold
    ''' without italic.
    ''' </summary>
    Private Sub TplBld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SetRtb.SelectionFont IsNot Nothing Then
            Dim OldFnt As Drawing.Font = SetRtb.SelectionFont
            Dim NewFnt As Drawing.FontStyle = CType(If(SetRtb.SelectionFont.Bold, Drawing.FontStyle.Regular, Drawing.FontStyle.Bold), System.Drawing.FontStyle)
            SetRtb.SelectionFont = New Drawing.Font(OldFnt.FontFamily, OldFnt.Size, NewFnt)
        End If
    End Sub
    Private Sub TplCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetRtb.Copy()
    End Sub
    Private Sub TplCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetRtb.Cut()
    End Sub
    ''' <summary>
    ''' Toggles italic the same way as TplBld_Click. An underlined selection becomes Italic only,
    ''' and an italic one becomes Regular.
    ''' </summary>
    Private Sub TplIta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SetRtb.SelectionFont IsNot Nothing Then
            Dim OldFnt As Drawing.Font = SetRtb.SelectionFont
            Dim NewFnt As Drawing.FontStyle = CType(If(SetRtb.SelectionFont.Italic, Drawing.FontStyle.Regular, Drawing.FontStyle.Italic), System.Drawing.FontStyle)
            SetRtb.SelectionFont = New Drawing.Font(OldFnt.FontFamily, OldFnt.Size, NewFnt)
        End If
    End Sub
    Private Sub TplPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetRtb.Paste()
    End Sub
    Private Sub TplRdo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetRtb.Redo()
    End Sub
    ''' <summary>
    ''' This handler toggles underline; undo is TplUdo_Click. Like the bold and italic handlers, it
    ''' replaces the whole style. A bold selection becomes underlined without bold.
    ''' </summary>
    Private Sub TplUnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If SetRtb.SelectionFont IsNot Nothing Then
            Dim OldFnt As Drawing.Font = SetRtb.SelectionFont
            Dim NewFnt As Drawing.FontStyle = CType(If(SetRtb.SelectionFont.Underline, Drawing.FontStyle.Regular, Drawing.FontStyle.Underline), System.Drawing.FontStyle)
            SetRtb.SelectionFont = New Drawing.Font(OldFnt.FontFamily, OldFnt.Size, NewFnt)
        End If
    End Sub
    Private Sub TplUdo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetRtb.Undo()
    End Sub
#End Region

    ''' <summary>
    ''' Groups two Double values, LocNor and LocEas, with a string DesStr.
    ''' </summary>
    Private Structure PntDesRec
        Dim LocNor As Double
        Dim LocEas As Double
        Dim DesStr As String
    End Structure

End Class

#Region " Settings Sub-Class "
''' <summary>
''' Holds settings as properties whose Category, DisplayName and Description attributes group and
''' label them in a property grid. Many names match VarDic keys, but some types differ. CasStr,
''' DesSrc and RawStr are strings with type converters, where the matching VarDic defaults DesCas,
''' DesSrc and RawOpt are Int32, and DesRad is a Single here but a Double there. The fields have no
''' initializers, so a new instance starts with Nothing strings, zero numbers and False flags.
''' </summary>
Friend Class LegSetClass

#Region " Settings Class - General "

    Private _BrgNor As String ' north letter
    <System.ComponentModel.Category("Bearings")>
    <System.ComponentModel.DisplayName("North")>
    <System.ComponentModel.Description("Text string to use for the north indicator.")>
    Public Property BrgNor() As String
        Get
            Return _BrgNor
        End Get
        Set(ByVal Value As String)
            _BrgNor = Value
        End Set
    End Property

    Private _BrgSou As String ' south letter
    <System.ComponentModel.Category("Bearings")>
    <System.ComponentModel.DisplayName("South")>
    <System.ComponentModel.Description("Text string to use for the south indicator.")>
    Public Property BrgSou() As String
        Get
            Return _BrgSou
        End Get
        Set(ByVal Value As String)
            _BrgSou = Value
        End Set
    End Property

    Private _BrgEas As String ' east letter
    <System.ComponentModel.Category("Bearings")>
    <System.ComponentModel.DisplayName("East")>
    <System.ComponentModel.Description("Text string to use for the east indicator.")>
    Public Property BrgEas() As String
        Get
            Return _BrgEas
        End Get
        Set(ByVal Value As String)
            _BrgEas = Value
        End Set
    End Property

    Private _BrgWes As String ' west letter
    <System.ComponentModel.Category("Bearings")>
    <System.ComponentModel.DisplayName("West")>
    <System.ComponentModel.Description("Text string to use for the west indicator.")>
    Public Property BrgWes() As String
        Get
            Return _BrgWes
        End Get
        Set(ByVal Value As String)
            _BrgWes = Value
        End Set
    End Property

#End Region

#Region " Settings Class - Cardinal "

    ''' <summary>
    ''' This property sits in the Bearings category of the grid, not with the direction words under
    ''' Cardinals.
    ''' </summary>
    Private _CrdOvr As Boolean
    <System.ComponentModel.Category("Bearings")>
    <System.ComponentModel.DisplayName("Override")>
    <System.ComponentModel.Description("Override primary quadrants with words.")>
    Public Property CrdOvr() As Boolean
        Get
            Return _CrdOvr
        End Get
        Set(ByVal Value As Boolean)
            _CrdOvr = Value
        End Set
    End Property

#End Region

#Region " Settings Class - Linebreaks "

    ''' <summary>
    ''' The setter accepts any Int32, including negative values, with no range check.
    ''' </summary>
    Private _LinBrk As Int32
    <System.ComponentModel.Category("Breaks")>
    <System.ComponentModel.DisplayName("Line Breaks")>
    <System.ComponentModel.Description("The number of line breaks after each output call.")>
    Public Property LinBrk() As Int32
        Get
            Return _LinBrk
        End Get
        Set(ByVal Value As Int32)
            _LinBrk = Value
        End Set
    End Property

#End Region

#Region " Settings Class - Cardinals "

    ''' <summary>
    ''' Each of the eight direction properties stores its string unchanged. The matching VarDic
    ''' defaults run from northerly to northwesterly.
    ''' </summary>
    Private _CrdNor As String
    <System.ComponentModel.Category("Cardinals")>
    <System.ComponentModel.DisplayName("North")>
    <System.ComponentModel.Description("Text string to use for cardinal north.")>
    Public Property CrdNor() As String
        Get
            Return _CrdNor
        End Get
        Set(ByVal Value As String)
            _CrdNor = Value
        End Set
    End Property

    Private _CrdNoe As String
    <System.ComponentModel.Category("Cardinals")>
    <System.ComponentModel.DisplayName("NorthEast")>
    <System.ComponentModel.Description("Text string to use for cardinal north east.")>
    Public Property CrdNoe() As String
        Get
            Return _CrdNoe
        End Get
        Set(ByVal Value As String)
            _CrdNoe = Value
        End Set
    End Property

    Private _CrdEas As String
    <System.ComponentModel.Category("Cardinals")>
    <System.ComponentModel.DisplayName("East")>
    <System.ComponentModel.Description("Text string to use for cardinal east.")>
    Public Property CrdEas() As String
        Get
            Return _CrdEas
        End Get
        Set(ByVal Value As String)
            _CrdEas = Value
        End Set
    End Property

    Private _CrdSoe As String
    <System.ComponentModel.Category("Cardinals")>
    <System.ComponentModel.DisplayName("SouthEast")>
    <System.ComponentModel.Description("Text string to use for cardinal south east.")>
    Public Property CrdSoe() As String
        Get
            Return _CrdSoe
        End Get
        Set(ByVal Value As String)
            _CrdSoe = Value
        End Set
    End Property

    Private _CrdSou As String
    <System.ComponentModel.Category("Cardinals")>
    <System.ComponentModel.DisplayName("South")>
    <System.ComponentModel.Description("Text string to use for cardinal south.")>
    Public Property CrdSou() As String
        Get
            Return _CrdSou
        End Get
        Set(ByVal Value As String)
            _CrdSou = Value
        End Set
    End Property

    Private _CrdSow As String
    <System.ComponentModel.Category("Cardinals")>
    <System.ComponentModel.DisplayName("SouthWest")>
    <System.ComponentModel.Description("Text string to use for cardinal south west.")>
    Public Property CrdSow() As String
        Get
            Return _CrdSow
        End Get
        Set(ByVal Value As String)
            _CrdSow = Value
        End Set
    End Property

    Private _CrdWes As String
    <System.ComponentModel.Category("Cardinals")>
    <System.ComponentModel.DisplayName("West")>
    <System.ComponentModel.Description("Text string to use for cardinal west.")>
    Public Property CrdWes() As String
        Get
            Return _CrdWes
        End Get
        Set(ByVal Value As String)
            _CrdWes = Value
        End Set
    End Property

    Private _CrdNow As String
    <System.ComponentModel.Category("Cardinals")>
    <System.ComponentModel.DisplayName("NorthWest")>
    <System.ComponentModel.Description("Text string to use for cardinal north west.")>
    Public Property CrdNow() As String
        Get
            Return _CrdNow
        End Get
        Set(ByVal Value As String)
            _CrdNow = Value
        End Set
    End Property

#End Region

#Region " Settings Class - Characters "

    ''' <summary>
    ''' The degree, minute and second marks are stored as free text, so a word can replace a symbol.
    ''' Their VarDic defaults are °, the apostrophe and Chr(34).
    ''' </summary>
    Private _BrgDeg As String
    <System.ComponentModel.Category("Characters")>
    <System.ComponentModel.DisplayName("Degree")>
    <System.ComponentModel.Description("The word or character for degrees.")>
    Public Property BrgDeg() As String
        Get
            Return _BrgDeg
        End Get
        Set(ByVal Value As String)
            _BrgDeg = Value
        End Set
    End Property

    Private _BrgMin As String
    <System.ComponentModel.Category("Characters")>
    <System.ComponentModel.DisplayName("Minutes")>
    <System.ComponentModel.Description("The word or character for minutes.")>
    Public Property BrgMin() As String
        Get
            Return _BrgMin
        End Get
        Set(ByVal Value As String)
            _BrgMin = Value
        End Set
    End Property

    Private _BrgSec As String
    <System.ComponentModel.Category("Characters")>
    <System.ComponentModel.DisplayName("Seconds")>
    <System.ComponentModel.Description("The word or character for seconds.")>
    Public Property BrgSec() As String
        Get
            Return _BrgSec
        End Get
        Set(ByVal Value As String)
            _BrgSec = Value
        End Set
    End Property

#End Region

#Region " Settings Class - Description "

    ''' <summary>
    ''' The grid converts this value through DesCasCls, named in the TypeConverter attribute.
    ''' </summary>
    Private _CasStr As String
    <System.ComponentModel.Category("Description")>
    <System.ComponentModel.DisplayName("Case")>
    <System.ComponentModel.Description("Apply case change to entire description text.")>
    <System.ComponentModel.TypeConverter(GetType(DesCasCls))>
    Public Property CasStr As String
        Get
            Return _CasStr
        End Get
        Set(ByVal Value As String)
            _CasStr = Value
        End Set
    End Property

    ''' <summary>
    ''' DesRad is a Single here, while the VarDic default of 5.0 is a Double.
    ''' </summary>
    Private _DesRad As Single
    <System.ComponentModel.Category("Description")>
    <System.ComponentModel.DisplayName("Find Radius")>
    <System.ComponentModel.Description("The radius to search for descriptions at boundary end points.")>
    Public Property DesRad() As Single
        Get
            Return _DesRad
        End Get
        Set(ByVal Value As Single)
            _DesRad = Value
        End Set
    End Property

    ''' <summary>
    ''' Converted in the grid through DesSrcCls, while the VarDic entry of the same name holds an
    ''' Int32 default of 0.
    ''' </summary>
    Private _DesSrc As String
    <System.ComponentModel.Category("Description")>
    <System.ComponentModel.DisplayName("Source")>
    <System.ComponentModel.Description("Description source field (raw/full).")>
    <System.ComponentModel.TypeConverter(GetType(DesSrcCls))>
    Public Property DesSrc() As String
        Get
            Return _DesSrc
        End Get
        Set(ByVal Value As String)
            _DesSrc = Value
        End Set
    End Property

#End Region

#Region " Settings Class - Other Strings "

    ''' <summary>
    ''' Defaults to "the point of beginning." in VariablesInit.
    ''' </summary>
    Private _EndStr As String
    <System.ComponentModel.Category("Other Strings")>
    <System.ComponentModel.DisplayName("Ending String")>
    <System.ComponentModel.Description("The final string appended to the description.")>
    Public Property EndStr() As String
        Get
            Return _EndStr
        End Get
        Set(ByVal Value As String)
            _EndStr = Value
        End Set
    End Property

    ''' <summary>
    ''' The VarDic default for this template marks its tokens with braces, {PntDesc} and {Distance}.
    ''' </summary>
    Private _PasStr As String
    <System.ComponentModel.Category("Other Strings")>
    <System.ComponentModel.DisplayName("Passthru String")>
    <System.ComponentModel.Description("String template for  [].")>
    Public Property PasStr() As String
        Get
            Return _PasStr
        End Get
        Set(ByVal Value As String)
            _PasStr = Value
        End Set
    End Property

#End Region

#Region " Settings Class - Raw File "

    ''' <summary>
    ''' Converted in the grid through RawOptCls. The VarDic setting of this kind is named RawOpt and
    ''' defaults to the integer 0.
    ''' </summary>
    Private _RawStr As String
    <System.ComponentModel.Category("Raw File")>
    <System.ComponentModel.DisplayName("Output")>
    <System.ComponentModel.Description("Output option as a raw data file.")>
    <System.ComponentModel.TypeConverter(GetType(RawOptCls))>
    Public Property RawStr() As String
        Get
            Return _RawStr
        End Get
        Set(ByVal Value As String)
            _RawStr = Value
        End Set
    End Property

#End Region

#Region " Settings Class - Tangency "

    ''' <summary>
    ''' Defaults to False in VariablesInit. The description ties it to a 180.0 degree angle at the
    ''' intersection point.
    ''' </summary>
    Private _PoiChk As Boolean
    <System.ComponentModel.Category("Tangency")>
    <System.ComponentModel.DisplayName("Point of Intersecton")>
    <System.ComponentModel.Description("Check for 180.0 degree angle to PI to determine tangency.")>
    Public Property PoiChk() As Boolean
        Get
            Return _PoiChk
        End Get
        Set(ByVal Value As Boolean)
            _PoiChk = Value
        End Set
    End Property

    ''' <summary>
    ''' TanTol is in seconds of angle by its description, and defaults to 2.5 in VariablesInit.
    ''' </summary>
    Private _TanTol As Double
    <System.ComponentModel.Category("Tangency")>
    <System.ComponentModel.DisplayName("Tolerance Angle")>
    <System.ComponentModel.Description("The tolerance angle (in seconds) for tangent determination.")>
    Public Property TanTol() As Double
        Get
            Return _TanTol
        End Get
        Set(ByVal Value As Double)
            _TanTol = Value
        End Set
    End Property

#End Region

#Region " Settings Class - Units "

    ''' <summary>
    ''' The precision setters store any Int32 without a range check. VariablesInit supplies 0, 2, 2,
    ''' 2 and 3 for the five precisions.
    ''' </summary>
    Private _PrcAng As Int32
    <System.ComponentModel.Category("Units")>
    <System.ComponentModel.DisplayName("Angular Values")>
    <System.ComponentModel.Description("The decimal precision for angular values.")>
    Public Property PrcAng() As Int32
        Get
            Return _PrcAng
        End Get
        Set(ByVal Value As Int32)
            _PrcAng = Value
        End Set
    End Property

    Private _WrdBrg As Boolean
    <System.ComponentModel.Category("Units")>
    <System.ComponentModel.DisplayName("Angular Words")>
    <System.ComponentModel.Description("Use words for angular values.")>
    Public Property WrdBrg() As Boolean
        Get
            Return _WrdBrg
        End Get
        Set(ByVal Value As Boolean)
            _WrdBrg = Value
        End Set
    End Property

    Private _PrcDis As Int32
    <System.ComponentModel.Category("Units")>
    <System.ComponentModel.DisplayName("Distance Values")>
    <System.ComponentModel.Description("The decimal precision for distance values.")>
    Public Property PrcDis() As Int32
        Get
            Return _PrcDis
        End Get
        Set(ByVal Value As Int32)
            _PrcDis = Value
        End Set
    End Property

    Private _WrdDis As Boolean
    <System.ComponentModel.Category("Units")>
    <System.ComponentModel.DisplayName("Distance Words")>
    <System.ComponentModel.Description("Use words for distance values.")>
    Public Property WrdDis() As Boolean
        Get
            Return _WrdDis
        End Get
        Set(ByVal Value As Boolean)
            _WrdDis = Value
        End Set
    End Property

    Private _PrcCrd As Int32
    <System.ComponentModel.Category("Units")>
    <System.ComponentModel.DisplayName("Coordinate Values")>
    <System.ComponentModel.Description("The decimal precision for coordinate values.")>
    Public Property PrcCrd() As Int32
        Get
            Return _PrcCrd
        End Get
        Set(ByVal Value As Int32)
            _PrcCrd = Value
        End Set
    End Property

    Private _WrdCrd As Boolean
    <System.ComponentModel.Category("Units")>
    <System.ComponentModel.DisplayName("Coordinate Words")>
    <System.ComponentModel.Description("Use words for coordinate values.")>
    Public Property WrdCrd() As Boolean
        Get
            Return _WrdCrd
        End Get
        Set(ByVal Value As Boolean)
            _WrdCrd = Value
        End Set
    End Property

    Private _PrcAr1 As Int32
    <System.ComponentModel.Category("Units")>
    <System.ComponentModel.DisplayName("Primary Areas")>
    <System.ComponentModel.Description("The decimal precision for primary area values.")>
    Public Property PrcAr1() As Int32
        Get
            Return _PrcAr1
        End Get
        Set(ByVal Value As Int32)
            _PrcAr1 = Value
        End Set
    End Property

    Private _WrdAr1 As Boolean
    <System.ComponentModel.Category("Units")>
    <System.ComponentModel.DisplayName("Primary Words")>
    <System.ComponentModel.Description("Use words for primary area values.")>
    Public Property WrdAr1() As Boolean
        Get
            Return _WrdAr1
        End Get
        Set(ByVal Value As Boolean)
            _WrdAr1 = Value
        End Set
    End Property

    Private _PrcAr2 As Int32
    <System.ComponentModel.Category("Units")>
    <System.ComponentModel.DisplayName("Secondary Areas")>
    <System.ComponentModel.Description("The decimal precision for secondary area values.")>
    Public Property PrcAr2() As Int32
        Get
            Return _PrcAr2
        End Get
        Set(ByVal Value As Int32)
            _PrcAr2 = Value
        End Set
    End Property

    Private _WrdAr2 As Boolean
    <System.ComponentModel.Category("Units")>
    <System.ComponentModel.DisplayName("Secondary Words")>
    <System.ComponentModel.Description("Use words for secondary area values.")>
    Public Property WrdAr2() As Boolean
        Get
            Return _WrdAr2
        End Get
        Set(ByVal Value As Boolean)
            _WrdAr2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False. The description applies it to numbers over one thousand.
    ''' </summary>
    Private _UseCom As Boolean
    <System.ComponentModel.Category("Units")>
    <System.ComponentModel.DisplayName("Use Commas")>
    <System.ComponentModel.Description("Use commas for numbers over one thousand.")>
    Public Property UseCom() As Boolean
        Get
            Return _UseCom
        End Get
        Set(ByVal Value As Boolean)
            _UseCom = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False in VariablesInit, like the five Wrd* word flags above.
    ''' </summary>
    Private _HunWds As Boolean
    <System.ComponentModel.Category("Units")>
    <System.ComponentModel.DisplayName("Hundreds Words")>
    <System.ComponentModel.Description("Express decimal values as 'hundreths'.")>
    Public Property HunWds() As Boolean
        Get
            Return _HunWds
        End Get
        Set(ByVal Value As Boolean)
            _HunWds = Value
        End Set
    End Property

#End Region

End Class
#End Region
