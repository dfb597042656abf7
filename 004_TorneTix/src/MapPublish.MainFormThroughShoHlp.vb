' Runs a step-by-step publishing wizard over the active drawing, with one tab per step and the
' Back and Next buttons as the only way between tabs. Loading fills the font list and the layer
' list, then restores every option from the registry under "C3DTools" and ObjKey; closing writes
' the same options back. Next checks each step before moving on. On the last tab it runs exactly
' one generator (KML first, then Google Maps, then Leaflet) and closes the form, so the options
' are saved after the output is produced. The output file name follows the chosen format and is
' rebuilt whenever a format option changes.
Imports System.IO
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports DotNetSupp

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes each option under the same value name that MainForm_Load reads, so renaming a key on
    ''' only one side makes that setting fall back to its default. This runs on every close, whether
    ''' from Escape, the window's close box or Finish.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        GenRegistry.RegPutValue("C3DTools", ObjKey, "OutKml", OutKml.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "OutLea", OutLea.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "OutGmp", OutGmp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GmpKey", GmpKey.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GmpOpt", GmpOpt.SelectedIndex)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GeoUsd", GeoUsd.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GeoUsl", GeoUsl.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GeoEdg", GeoEdg.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GeoFno", GeoFno.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GeoFal", GeoFal.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GeoFda", GeoFda.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GeoFpv", GeoFpv.Value)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ColAdj", ColAdj.Value)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "LinWid", LinWid.Value)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "LeaBak", LeaBak.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FntNam", FntNam.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FntSiz", FntSiz.Text)
        ' Colours are stored as ARGB integers taken from the swatch's BackColor, and Load turns
        ' them back with Color.FromArgb.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FtrBak", FtrBak.BackColor.ToArgb)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FtrFor", FtrFor.BackColor.ToArgb)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FtrHgt", FtrHgt.Value)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FtrTxt", FtrTxt.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "HdrBak", HdrBak.BackColor.ToArgb)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "HdrFor", HdrFor.BackColor.ToArgb)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "HdrHgt", HdrHgt.Value)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "HdrTxt", HdrTxt.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "IndBak", IndBak.BackColor.ToArgb)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "IndFor", IndFor.BackColor.ToArgb)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "IndWid", IndWid.Value)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "IndZom", IndZom.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ShoNow", ShoNow.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ZomIni", ZomIni.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "KmlLnk", KmlLnk.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "KmlEmb", KmlEmb.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "KmlWid", KmlWid.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "KmlHgt", KmlHgt.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "KmlAsc", KmlAsc.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "KmlZip", KmlZip.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "KmlPrp", KmlPrp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "KmlNod", KmlNod.Checked)

        ' The last settings value is stored under the name "LstSet", not "KmlSet"; Load reads that
        ' same name and passes the value to LoadFile.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "LstSet", KmlSet)

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape reaches the form even while a child control has focus, because KeyPreview is set
        ' at the end of Load; the close then fires FormClosing, which saves the options.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        ' The "C3DTools " prefix is added only outside the debugger, and it becomes part of OrgCap
        ' below.
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' OrgCap keeps the base caption. Each step's caption is OrgCap plus the tab text, so
        ' OrgCap must be set before any navigation.
        OrgCap = Me.Text
        Me.Text = OrgCap & " - Begin"

        ' The font list is filled before FntNam.Text is restored below, so a saved font name can
        ' match an existing item.
        For Each fmy As FontFamily In FontFamily.Families
            FntNam.Items.Add(fmy.Name)
        Next

        BuildAllLayers()

        ' A one-pixel item height with fixed sizing hides the tab headers, so users can move
        ' between steps only through PrgBak and PrgFor.
        TabCon.ItemSize = New Size(0, 1)
        TabCon.SizeMode = TabSizeMode.Fixed

        ' The third argument is the default used when no value is stored yet. On a first run, for
        ' example, Leaflet output is on and KML and Google Maps output are off.
        OutKml.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "OutKml", False))
        OutLea.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "OutLea", True))
        OutGmp.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "OutGmp", False))
        GmpKey.Text = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "GmpKey", ""))
        ' The stored number is applied as a list index, so it must lie within GmpOpt's item range.
        GmpOpt.SelectedIndex = CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "GmpOpt", 0))
        GeoUsd.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "GeoUsd", False))
        GeoUsl.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "GeoUsl", True))
        GeoEdg.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "GeoEdg", False))
        GeoFno.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "GeoFno", True))
        GeoFal.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "GeoFal", False))
        GeoFda.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "GeoFda", False))
        ' CDec converts the stored value for the numeric controls; a missing GeoFpv value gives
        ' 50.
        GeoFpv.Value = CDec(GenRegistry.RegGetValue("C3DTools", ObjKey, "GeoFpv", 50.0))
        ColAdj.Value = CDec(GenRegistry.RegGetValue("C3DTools", ObjKey, "ColAdj", 1.0))
        LinWid.Value = CDec(GenRegistry.RegGetValue("C3DTools", ObjKey, "LinWid", 1.0))
        LeaBak.Text = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "LeaBak", "<None>"))
        FntNam.Text = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "FntNam", "Arial"))
        FntSiz.Text = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "FntSiz", "12pt"))
        ' The default is the swatch's current colour, so with no stored value the designer colour
        ' stays.
        FtrBak.BackColor = Color.FromArgb(CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "FtrBak", FtrBak.BackColor.ToArgb)))
        FtrFor.BackColor = Color.FromArgb(CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "FtrFor", FtrFor.BackColor.ToArgb)))
        FtrHgt.Value = CDec(GenRegistry.RegGetValue("C3DTools", ObjKey, "FtrHgt", 30))
        FtrTxt.Text = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "FtrTxt", ""))
        HdrBak.BackColor = Color.FromArgb(CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "HdrBak", HdrBak.BackColor.ToArgb)))
        HdrFor.BackColor = Color.FromArgb(CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "HdrFor", HdrFor.BackColor.ToArgb)))
        HdrHgt.Value = CDec(GenRegistry.RegGetValue("C3DTools", ObjKey, "HdrHgt", 50))
        ' The default header is HTML markup with brace placeholders.
        HdrTxt.Text = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "HdrTxt", "<b>{FileName}</b><br>{LongDate}"))
        IndBak.BackColor = Color.FromArgb(CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "IndBak", IndBak.BackColor.ToArgb)))
        IndFor.BackColor = Color.FromArgb(CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "IndFor", IndFor.BackColor.ToArgb)))
        IndWid.Value = CDec(GenRegistry.RegGetValue("C3DTools", ObjKey, "IndWid", 10))
        IndZom.Text = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "IndZom", "18"))
        ShoNow.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "ShoNow", True))
        ZomIni.Text = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "ZomIni", "16"))
        KmlLnk.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "KmlLnk", True))
        KmlEmb.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "KmlEmb", False))
        KmlWid.Text = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "KmlWid", "640"))
        KmlHgt.Text = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "KmlHgt", "480"))
        KmlAsc.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "KmlAsc", True))
        KmlZip.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "KmlZip", False))
        KmlPrp.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "KmlPrp", True))
        KmlNod.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "KmlNod", False))

        ' On a first run the default is an empty string, and that is what LoadFile receives.
        KmlSet = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "LstSet", ""))
        LoadFile(KmlSet)

        Dim AllLay As SortedDictionary(Of String, Boolean)

        ' The transaction is only read from. The Using block disposes it without Commit, which
        ' ends it with nothing written to the drawing.
        Dim DbsTrn As Transaction = ActDbs.TransactionManager.StartTransaction

        Using DbsTrn

            AllLay = LayerVisDictionary(ActDbs, True)

            ' SortedDictionary yields layers in key order, and each list item is selected
            ' according to the dictionary's Boolean for that layer.
            For Each KvpLay As KeyValuePair(Of String, Boolean) In AllLay
                Dim IdxNew As Integer = GeoLay.Items.Add(KvpLay.Key)
                GeoLay.SetSelected(IdxNew, KvpLay.Value)
            Next KvpLay

        End Using

        DwgCod = DwgCodeGet()
        Me.KeyPreview = True

        ' IsInit is cleared only after every control has been restored and the layer list has been
        ' filled.
        Me.IsInit = False

    End Sub

    ''' <summary>
    ''' Also fires while Load restores these check boxes. The Google Maps controls are enabled only
    ''' while OutGmp is checked. The file name takes the drawing's path with a new extension: for
    ''' KML output, .kml when KmlAsc is checked and .kmz otherwise; for any other output, .htm. For
    ''' example, C:\Jobs\Site.dwg with KML output and KmlAsc off gives C:\Jobs\Site.kmz.
    ''' </summary>
    Private Sub OutOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles OutKml.CheckedChanged, OutGmp.CheckedChanged, OutLea.CheckedChanged, _
        KmlAsc.CheckedChanged, KmlZip.CheckedChanged

        GmpLb1.Enabled = OutGmp.Checked
        GmpKey.Enabled = OutGmp.Checked
        GmpBro.Enabled = OutGmp.Checked
        GmpLb2.Enabled = OutGmp.Checked
        GmpOpt.Enabled = OutGmp.Checked

        If OutKml.Checked Then
            FilNam.Text = IO.Path.ChangeExtension(DwgFull(ActEdt), "." & CStr(IIf(KmlAsc.Checked, "kml", "kmz")))
        Else
            FilNam.Text = IO.Path.ChangeExtension(DwgFull(ActEdt), ".htm")
        End If

        ' Under the debugger only the folder and base name are replaced; the extension chosen
        ' above is kept.
        If Debugger.IsAttached Then FilNam.Text = "D:\Temp\Test" & IO.Path.GetExtension(FilNam.Text)

    End Sub

    ''' <summary>
    ''' Back mirrors the routing that Next uses. From TabHtm with neither Leaflet nor Google Maps
    ''' output checked, the tab does not change. PrgBak is disabled only when TabBeg is reached, and
    ''' Next leaves it enabled again after any accepted step.
    ''' </summary>
    Private Sub PrgBak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrgBak.Click

        Select Case TabCon.SelectedTab.Name
            Case "TabGeo"
                TabCon.SelectedTab = TabBeg
                PrgBak.Enabled = False
            Case "TabLea"
                TabCon.SelectedTab = TabGeo
            Case "TabHtm"
                If OutLea.Checked Then
                    TabCon.SelectedTab = TabLea
                ElseIf OutGmp.Checked Then
                    TabCon.SelectedTab = TabGeo
                End If
            Case "TabKml"
                TabCon.SelectedTab = TabGeo
            Case "TabFin"
                If OutLea.Checked OrElse OutGmp.Checked Then
                    TabCon.SelectedTab = TabHtm
                Else
                    TabCon.SelectedTab = TabKml
                End If
                ' Leaving the last tab restores the label that PrgFor changes to "Finish" on the
                ' way in.
                PrgFor.Text = "Next >"
        End Select

        Me.Text = OrgCap & " - " & TabCon.SelectedTab.Text

    End Sub

    ''' <summary>
    ''' ErrStr stays empty unless a step fails its check. Goout records whether the geometry step
    ''' may be left.
    ''' </summary>
    Private Sub PrgFor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrgFor.Click

        Dim ErrStr As String = ""
        Dim Goout As Boolean

        Select Case TabCon.SelectedTab.Name
            Case "TabBeg"
                If OutGmp.Checked Then
                    ' Google Maps output cannot go on without an API key; any non-empty text
                    ' passes this check.
                    If GmpKey.Text.Length > 0 Then TabCon.SelectedTab = TabGeo Else ErrStr = "Google API Key Blank"
                Else
                    TabCon.SelectedTab = TabGeo
                End If

            Case "TabGeo"
                Goout = True
                ' Uses And rather than AndAlso, so both operands are evaluated. If the user chose
                ' GeoUsd but has no objects in OidLst, the tab does not change.
                If GeoUsd.Checked And OidLst.Count = 0 Then
                    ErrStr = "No Objects Selected"
                    Goout = False
                End If
                If Goout Then
                    If OutLea.Checked Then
                        TabCon.SelectedTab = TabLea
                    ElseIf OutGmp.Checked Then
                        TabCon.SelectedTab = TabHtm
                    Else
                        TabCon.SelectedTab = TabKml
                    End If
                End If
            ' Routes as TabGeo does, but without the selection check.
            Case "TabPar"
                If OutLea.Checked Then
                    TabCon.SelectedTab = TabLea
                ElseIf OutGmp.Checked Then
                    TabCon.SelectedTab = TabHtm
                Else
                    TabCon.SelectedTab = TabKml
                End If
            Case "TabLea"
                TabCon.SelectedTab = TabHtm
            ' Both output tabs lead to TabFin, which relabels Next as Finish.
            Case "TabHtm", "TabKml"
                TabCon.SelectedTab = TabFin
                PrgFor.Text = "Finish"
            Case "TabFin"
                ' Both buttons are disabled before generation so that they cannot be pressed again
                ' while output is being written. When more than one output is checked, only the
                ' first match in this order runs.
                PrgBak.Enabled = False
                PrgFor.Enabled = False
                If OutKml.Checked Then
                    GenerateEarth()
                ElseIf OutGmp.Checked Then
                    GenerateMaps()
                ElseIf OutLea.Checked Then
                    GenerateLeaf()
                End If
                Me.Close()
        End Select

        ' The step counts as accepted when GenStrings.IsValid rejects ErrStr; then Back is
        ' re-enabled and the caption shows the current tab. Otherwise the message is shown in a
        ' box titled with the current caption, and the tab stays where it was.
        If Not GenStrings.IsValid(ErrStr) Then
            PrgBak.Enabled = True
            Me.Text = OrgCap & " - " & TabCon.SelectedTab.Text
        Else
            MsgBox(ErrStr, MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' The help shown is chosen by the same ObjKey that names this form's registry settings.
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
