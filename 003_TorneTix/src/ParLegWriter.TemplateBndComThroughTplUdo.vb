' Holds the form's template keyword lists, the settings store for the legal-description templates,
' and the handlers for the rich-text editing buttons. VarDic holds every template string and
' option. VariablesInit sets the defaults, and those defaults also fix the key set and each
' value's type. VariablesGet rebuilds VarDic from the registry, VariablesPut writes it back, and
' VariablesExport and VariablesImport move it through a text file of alternating "*Key*" and value
' lines. Import runs VariablesGet first, so keys missing from the file keep their registry values.
' The toolbar handlers act only on SetRtb and its current selection.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.ComponentModel
Imports DotNetSupp
Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

#Region "Keywords"

    ''' <summary>
    ''' Appends the boundary-template placeholders to KeyWds, each as the bracketed token followed
    ''' by a padded description. Nothing here clears KeyWds, so each call adds to whatever the list
    ''' already holds.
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
    ''' Appends the curve-template placeholders. The F and M variants scale by the foot/metre factor
    ''' shown: an arc length of 100 gives about 328.08 for [ArcLengthF] and 30.48 for [ArcLengthM].
    ''' </summary>
    Private Sub TemplateCrvCom()

        KeyWds.Items.Add("[AliName]      Alignment Name")
        KeyWds.Items.Add("[AliSide]      Alignment Side (Left/Right)")
        KeyWds.Items.Add("[AliStation]   Alignment Formatted Station")
        KeyWds.Items.Add("[AliOffset]    Alignment Offset Distance")
        KeyWds.Items.Add("[ArcLength]    Arc Length")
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
    ''' Appends the closing-line placeholders, which cover closure figures, process date and time,
    ''' and the drawing name and path.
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

#Region "  --  Variables  --  "

    ''' <summary>
    ''' Overwrites the file in UTF-8 and writes two lines per entry: the key wrapped in asterisks,
    ''' then the value's text form, for example "*PrcDis*" followed by "2". VariablesImport reads
    ''' back exactly this pairing.
    ''' </summary>
    Public Sub VariablesExport(ByVal FilNam As String)

        Using writer As New IO.StreamWriter(FilNam, False, System.Text.Encoding.UTF8)
            For Each kvp As KeyValuePair(Of String, Object) In VarDic
                writer.WriteLine("*" & kvp.Key & "*")
                writer.WriteLine(VarDic(kvp.Key))
            Next
            writer.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Rebuilds VarDic from the registry. VariablesInit runs first only to supply the key set and a
    ''' typed default for each key.
    ''' </summary>
    Private Sub VariablesGet()

        VarDic.Clear()
        VariablesInit()
        ' The defaults are copied into LocDic so that VarDic can be cleared and refilled while the
        ' loop walks the copy.
        Dim LocDic As New Dictionary(Of String, Object)
        For Each kvp As KeyValuePair(Of String, Object) In VarDic
            LocDic.Add(kvp.Key, kvp.Value)
        Next
        VarDic.Clear()
        For Each kvp As KeyValuePair(Of String, Object) In LocDic
            ' The type name of the default value picks the conversion in the Select Case below.
            ' The stored text therefore never decides the type.
            Dim OriVal As String = GenStrings.SplitLast(LocDic(kvp.Key).GetType().ToString, "")
            ' The default is passed as the last argument of the registry read, alongside the
            ' C3DTools/LegWrtCfg location and the key.
            Dim SetVal As String = CStr(GenRegistry.RegGetValue("C3DTools", "LegWrtCfg", kvp.Key, LocDic(kvp.Key)))
            ' Any stored template that uses [Azimuth] or [ChordAzi] is rewritten to use [NorAzi]
            ' or [ChordNor], which is the token offered in the curve keyword list.
            SetVal = SetVal.Replace("[Azimuth]", "[NorAzi]")
            SetVal = SetVal.Replace("[ChordAzi]", "[ChordNor]")
            Select Case OriVal
                Case "Boolean" : VarDic.Add(kvp.Key, GenStrings.ToBoolean(SetVal.Trim))
                Case "Double" : VarDic.Add(kvp.Key, GenStrings.ToDouble(SetVal.Trim))
                Case "Int32" : VarDic.Add(kvp.Key, GenStrings.ToInteger(SetVal.Trim))
                Case "String" : VarDic.Add(kvp.Key, SetVal.Replace(vbCrLf, " "))
                Case Else : VarDic.Add(kvp.Key, SetVal)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Loads settings from a file in the export format, on top of the current registry values.
    ''' Results stay in VarDic only; nothing here writes them to the registry.
    ''' </summary>
    Private Sub VariablesImport(ByVal FilNam As String)

        VariablesGet()
        Dim SetStr As String = IO.File.ReadAllText(FilNam, System.Text.Encoding.UTF8)
        ' Only CRLF separates entries, so a file with LF-only line endings becomes one element and
        ' imports nothing.
        Dim ValLst As List(Of String) = SetStr.Replace(vbCrLf, "¦").Split("¦"c).ToList
        ' Keys sit at even indexes and values at the following odd index. The guard skips a
        ' trailing unpaired element: "*Header*", "X", "" gives Count 3, so i=0 is read and i=2 is
        ' skipped.
        For i As Integer = 0 To ValLst.Count Step 2
            If i + 1 < ValLst.Count Then
                ' Trimming and removing every asterisk turns "*Header*" back into Header.
                Dim KeyStr As String = ValLst(i + 0).Trim.Replace("*", "")
                Dim KvpStr As String = ValLst(i + 1)
                KvpStr = KvpStr.Replace("[Azimuth]", "[NorAzi]")
                KvpStr = KvpStr.Replace("[ChordAzi]", "[ChordNor]")
                ' Keys that VarDic does not already hold are ignored, so a file cannot add new
                ' settings.
                If VarDic.ContainsKey(KeyStr) Then
                    ' The type is taken from the value now in VarDic. After VariablesGet, BrgSec
                    ' is already a String, so it goes through the String branch here.
                    Dim OriVal As String = GenStrings.SplitLast(VarDic.Item(KeyStr).GetType().ToString, "")
                    Select Case OriVal
                        Case "Boolean" : VarDic(KeyStr) = GenStrings.ToBoolean(KvpStr.Trim)
                        Case "Double" : VarDic(KeyStr) = GenStrings.ToDouble(KvpStr.Trim)
                        Case "Int32" : VarDic(KeyStr) = GenStrings.ToInteger(KvpStr.Trim)
                        Case "String"
                            ' Removes stray carriage returns and line feeds that would otherwise
                            ' become part of a single-line template.
                            KvpStr = GenStrings.ReplaceAll(KvpStr, vbCr, "")
                            KvpStr = GenStrings.ReplaceAll(KvpStr, vbLf, "")
                            VarDic(KeyStr) = KvpStr
                        Case Else : VarDic(KeyStr) = KvpStr
                    End Select
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Resets VarDic to the built-in defaults. The literal type of each value (String, Integer,
    ''' Double, Boolean or Char) is what VariablesGet and VariablesImport use to convert stored
    ''' text. Writing 0 as 0.0, for instance, would switch that key to Double parsing.
    ''' </summary>
    Private Sub VariablesInit()

        VarDic.Clear()
        ' Template strings mix <b> and <i> markup with bracketed keywords from the lists above.
        VarDic.Add("RefBeg", "<b>COMMENCING</b> at a <i>[PntDesc]</i> having coordinates of <b>N:[PntNorth]</b>, <b>E:[PntEast]</b>;")
        VarDic.Add("RefEnd", "which is the <b>POINT OF BEGINNING</b>.")
        VarDic.Add("BndBeg", "Beginning at a <i>[PntDesc]</i> having coordinates of <b>N:[PntNorth]</b>, <b>E:[PntEast]</b>;")
        VarDic.Add("BndEnd", "containing <b>[AreaSF]</b> square feet or <b>[AreaAC]</b> acres.")
        VarDic.Add("CrvTan", "thence in a [CardMin] direction with a tangent curve turning to the [TurningLR] with a radius of [Radius] feet, having a chord bearing of <b>[ChordBrg]</b> and a chord distance of <b>[ChordDis]</b>, having a central angle of [IntAngle] and an arc length of [ArcLength] to a <i>[PntDesc]</i>;")
        VarDic.Add("CrvCom", "thence in a [CardMin] direction with a compound tangent curve turning to the [TurningLR] with a radius of [Radius] feet, having a chord bearing of <b>[ChordBrg]</b> and a chord distance of <b>[ChordDis]</b>, having a central angle of [IntAngle] and an arc length of [ArcLength] to a <i>[PntDesc]</i>;")
        VarDic.Add("CrvRev", "thence in a [CardMin] direction with a reverse tangent curve turning to the [TurningLR] with a radius of [Radius] feet, having a chord bearing of <b>[ChordBrg]</b> and a chord distance of <b>[ChordDis]</b>, having a central angle of [IntAngle] and an arc length of [ArcLength] to a <i>[PntDesc]</i>;")
        VarDic.Add("CrvNon", "thence in a [CardMin] direction with a [RevNon] non-tangent curve turning to the [TurningLR] with a radius of [Radius] feet, having a chord bearing of <b>[ChordBrg]</b> and a chord distance of <b>[ChordDis]</b>, having a central angle of [IntAngle] and an arc length of [ArcLength] to a <i>[PntDesc]</i>;")
        VarDic.Add("LinSeg", "thence with a bearing of <b>[Bearing]</b> a distance of <b>[Distance]</b> feet to a <i>[PntDesc]</i>;")
        VarDic.Add("Header", "<b>Legal Description</b>")
        VarDic.Add("Footer", "This description was generated on [Date] at [Time], based on geometry in the drawing file [DwgPath][DwgName].")
        VarDic.Add("BrgNor", "N ")
        VarDic.Add("BrgSou", "S ")
        VarDic.Add("BrgEas", " E")
        VarDic.Add("BrgWes", " W")
        VarDic.Add("BrgDeg", "°")
        VarDic.Add("BrgMin", "'")
        ' """"c is a Char literal holding a double quote, which makes this the one entry whose
        ' default type is Char.
        VarDic.Add("BrgSec", """"c)
        VarDic.Add("DesCas", 0)
        VarDic.Add("DesRad", 5.0)
        VarDic.Add("DesSrc", 0)
        VarDic.Add("PrcAng", 0)
        VarDic.Add("PrcDis", 2)
        VarDic.Add("PrcCrd", 2)
        VarDic.Add("PrcAr1", 2)
        VarDic.Add("PrcAr2", 3)
        VarDic.Add("UseCom", False)
        VarDic.Add("HunWds", False)
        VarDic.Add("LinBrk", 0)
        VarDic.Add("WrdBrg", False)
        VarDic.Add("WrdDis", False)
        VarDic.Add("WrdCrd", False)
        VarDic.Add("WrdAr1", False)
        VarDic.Add("WrdAr2", False)
        VarDic.Add("RawOpt", 0)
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
        ' Unlike the other templates, this one uses braces rather than square brackets around its
        ' tokens.
        VarDic.Add("PasStr", "(passing through a {PntDesc} at {Distance})")
        VarDic.Add("PoiChk", False)
        VarDic.Add("TanTol", 2.5)

    End Sub

    ''' <summary>
    ''' Writes every VarDic entry to the registry under C3DTools/LegWrtCfg, with the key name as the
    ''' value name.
    ''' </summary>
    Public Sub VariablesPut()

        For Each kvp As KeyValuePair(Of String, Object) In VarDic
            GenRegistry.RegPutValue("C3DTools", "LegWrtCfg", kvp.Key, VarDic(kvp.Key))
        Next

    End Sub

#End Region

#Region "--- Tools Buttons Click ---"

    ''' <summary>
    ''' Pairs a northing/easting location with a description string.
    ''' </summary>
    Private Structure PntDesRec
        Public LocNor As Double
        Public LocEas As Double
        Public DesStr As String
    End Structure

    ''' <summary>
    ''' Toggles bold on the selection. The new font gets only the one chosen style, so bolding
    ''' bold-italic text leaves it plain and drops the italic. SelectionFont is Nothing when the
    ''' selection mixes fonts, and in that case nothing changes.
    ''' </summary>
    Private Sub TplBld_Click(sender As Object, e As EventArgs) Handles TplBld.Click
        If SetRtb.SelectionFont IsNot Nothing Then
            Dim CurrentFont As System.Drawing.Font = SetRtb.SelectionFont
            Dim NewFontStyle As System.Drawing.FontStyle
            If SetRtb.SelectionFont.Bold Then
                NewFontStyle = System.Drawing.FontStyle.Regular
            Else
                NewFontStyle = System.Drawing.FontStyle.Bold
            End If
            SetRtb.SelectionFont = New System.Drawing.Font(CurrentFont.FontFamily, CurrentFont.Size, NewFontStyle)
        End If
    End Sub

    ''' <summary>
    ''' Copies the selection from SetRtb to the clipboard.
    ''' </summary>
    Private Sub TplCpy_Click(sender As Object, e As EventArgs) Handles TplCpy.Click
        SetRtb.Copy()
    End Sub

    ''' <summary>
    ''' Moves the selection from SetRtb to the clipboard.
    ''' </summary>
    Private Sub TplCut_Click(sender As Object, e As EventArgs) Handles TplCut.Click
        SetRtb.Cut()
    End Sub

    ''' <summary>
    ''' Toggles italic in the same way as the bold button. Only the italic style is kept, so any
    ''' bold or underline on the selection is lost.
    ''' </summary>
    Private Sub TplIta_Click(sender As Object, e As EventArgs) Handles TplIta.Click
        If SetRtb.SelectionFont IsNot Nothing Then
            Dim CurrentFont As System.Drawing.Font = SetRtb.SelectionFont
            Dim NewFontStyle As System.Drawing.FontStyle
            If SetRtb.SelectionFont.Italic Then
                NewFontStyle = System.Drawing.FontStyle.Regular
            Else
                NewFontStyle = System.Drawing.FontStyle.Italic
            End If
            SetRtb.SelectionFont = New System.Drawing.Font(CurrentFont.FontFamily, CurrentFont.Size, NewFontStyle)
        End If
    End Sub

    ''' <summary>
    ''' Pastes the clipboard content into SetRtb at the caret.
    ''' </summary>
    Private Sub TplPst_Click(sender As Object, e As EventArgs) Handles TplPst.Click
        SetRtb.Paste()
    End Sub

    ''' <summary>
    ''' Redoes the last undone edit in SetRtb.
    ''' </summary>
    Private Sub TplRdo_Click(sender As Object, e As EventArgs) Handles TplRdo.Click
        SetRtb.Redo()
    End Sub

    ''' <summary>
    ''' Toggles underline. As with the other style buttons, the new font carries only this single
    ''' style.
    ''' </summary>
    Private Sub TplUnd_Click(sender As Object, e As EventArgs) Handles TplUnd.Click
        If SetRtb.SelectionFont IsNot Nothing Then
            Dim CurrentFont As System.Drawing.Font = SetRtb.SelectionFont
            Dim NewFontStyle As System.Drawing.FontStyle
            If SetRtb.SelectionFont.Underline Then
                NewFontStyle = System.Drawing.FontStyle.Regular
            Else
                NewFontStyle = System.Drawing.FontStyle.Underline
            End If
            SetRtb.SelectionFont = New System.Drawing.Font(CurrentFont.FontFamily, CurrentFont.Size, NewFontStyle)
        End If
    End Sub

    ''' <summary>
    ''' Undoes the last edit in SetRtb.
    ''' </summary>
    Private Sub TplUdo_Click(sender As Object, e As EventArgs) Handles TplUdo.Click
        SetRtb.Undo()
    End Sub

#End Region


End Class
