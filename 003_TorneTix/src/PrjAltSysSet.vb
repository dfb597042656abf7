Imports DotNetSupp

Public Class PrjAltSysSet

    Private ObjKey As String = "PrjAltSys"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' Replace any NL characters with \P for XML use

        SphTpl.Text = SphTpl.Text.Replace(vbNewLine, "\P")
        ' Templates are stored with \P in place of line breaks. Both are converted before anything
        ' is written, so the registry and AppSupport receive the same text.
        PlnTpl.Text = PlnTpl.Text.Replace(vbNewLine, "\P")

        ' The options are persisted to the registry - set each value

        GenRegistry.RegPutValue("C3DTools", "PrjAltCrd", "AltSys", SysNam.Text)
        GenRegistry.RegPutValue("C3DTools", "PrjAltCrd", "SphTpl", SphTpl.Text)
        GenRegistry.RegPutValue("C3DTools", "PrjAltCrd", "PlnTpl", PlnTpl.Text)
        GenRegistry.RegPutValue("C3DTools", "PrjAltCrd", "AltDec", DecFld.Value)

        ' Update the options

        AppSupport.AppAltSys = SysNam.Text
        AppSupport.AppAltSph = SphTpl.Text
        AppSupport.AppAltPln = PlnTpl.Text
        AppSupport.AppAltDec = CInt(DecFld.Value)

        Me.Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Initialize the dialog

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' Set fields to current options

        SysNam.Text = GenRegistry.RegGetValue("C3DTools", "PrjAltCrd", "AltSys", AppSupport.AppAltSys)
        SphTpl.Text = GenRegistry.RegGetValue("C3DTools", "PrjAltCrd", "SphTpl", AppSupport.AppAltSph)
        PlnTpl.Text = GenRegistry.RegGetValue("C3DTools", "PrjAltCrd", "PlnTpl", AppSupport.AppAltPln)
        ' The stored value must lie within DecFld's range of 0 to 8, or setting Value throws.
        DecFld.Value = GenRegistry.RegGetValue("C3DTools", "PrjAltCrd", "AltDec", AppSupport.AppAltDec)

        ' If running from a bundle, make system name readonly

        If My.Application.Info.DirectoryPath.Contains(".bundle") Then SysNam.ReadOnly = True

    End Sub

    ''' <summary>
    ''' Shown runs after Load, so this converts the stored \P form loaded there back into line
    ''' breaks for editing.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Change '\P' to newline for editing purposes

        SphTpl.Text = SphTpl.Text.Replace("\P", vbNewLine)
        PlnTpl.Text = PlnTpl.Text.Replace("\P", vbNewLine)

        ' If system name specified as numeric, assume it is an EPSG

        If IsNumeric(SysNam.Text) Then SysNam.Text = Project.FindAliasFromEpsg(CInt(SysNam.Text))

        ' Update the display

        SysNam_Validated(Nothing, Nothing)

    End Sub

    Private Sub ResPrm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResPrm.Click

        ' Reset the form

        SysNam.Text = "LL84"
        SphTpl.Text = "<Y>\P<X>"
        PlnTpl.Text = "N:<Y>\PE:<X>"
        ' Reset values are in the stored \P form. Rerunning Shown converts them, resolves numeric
        ' names and refreshes the display.
        MainForm_Shown(Nothing, Nothing)

    End Sub


    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click

        ' Get the selected system

        Dim CrdSys As String = Project.SelectSystem(SysNam.Text)

        ' If selection made, update the display

        If GenStrings.IsValid(CrdSys) Then
            ' Only a result that passes IsValid replaces the current name.
            SysNam.Text = CrdSys
            SysNam_Validated(Nothing, Nothing)
        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ' Display the help screen

        ShowHelp(ActEdt, ObjKey)

    End Sub

    ''' <summary>
    ''' Clearing first means an empty name, or one SystemDetails rejects, leaves all three fields
    ''' blank.
    ''' </summary>
    Private Sub SysNam_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SysNam.Validated

        ' Initialize the display

        SysAli.Text = ""
        SysUni.Text = ""
        SysDes.Text = ""

        ' Check for valid coordinate system value

        If SysNam.Text.Length > 0 Then
            Dim Prj As Project.PrjDatRec = Project.SystemDetails(SysNam.Text)
            If Prj.ValRes Then
                SysAli.Text = Prj.EpsCod
                SysDes.Text = Prj.DesStr
                ' Only unit codes 2 and 6 get a label; any other code leaves Units blank.
                Select Case Prj.UniVal
                    Case 2
                        SysUni.Text = "FOOT"
                    Case 6
                        SysUni.Text = "METER"
                End Select
            End If
        End If

    End Sub


End Class
