Imports DotNetSupp

''' <summary>
''' Assigns the drawing's coordinate system (built like PrjAltSysSet: name, picker, details).
''' </summary>
Public Class PrjDwgSysSet

    ''' <summary>
    ''' Key passed to ShowHelp to pick this form's help topic.
    ''' </summary>
    Private ObjKey As String = "PrjDwgSys"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' Only a system that resolves is assigned

        If Project.SystemDetails(SysNam.Text).ValRes Then
            ' The name is stored only after SystemDetails has resolved it, and the form closes
            ' only on success.
            Project.DwgCodeSet(SysNam.Text)
            Me.Close()
        Else
            ' The form stays open so the name can be corrected.
            MsgBox("Coordinate system not found: " & SysNam.Text, MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' Current assignment (if any)

        SysNam.Text = Project.DwgCodeGet
        ' Fills the detail fields for the current assignment; an empty name leaves them blank.
        SysNam_Validated(Nothing, Nothing)

    End Sub

    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click

        Dim CrdSys As String = Project.SelectSystem(SysNam.Text)
        If GenStrings.IsValid(CrdSys) Then
            SysNam.Text = CrdSys
            ' Validated fires only when the box loses focus, so a picked name is checked here at
            ' once.
            SysNam_Validated(Nothing, Nothing)
        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    ''' <summary>
    ''' The detail fields are cleared first, so a name that does not resolve shows nothing stale.
    ''' </summary>
    Private Sub SysNam_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SysNam.Validated

        SysAli.Text = "" : SysUni.Text = "" : SysDes.Text = ""

        ' A numeric entry is taken as an EPSG code

        If IsNumeric(SysNam.Text) Then SysNam.Text = Project.FindAliasFromEpsg(CInt(SysNam.Text))
        ' Checked after the EPSG lookup, so an empty alias returned for a numeric entry skips the
        ' details; for example, "2229" becomes the alias that FindAliasFromEpsg returns for 2229.
        If SysNam.Text.Length > 0 Then
            Dim Prj As Project.PrjDatRec = Project.SystemDetails(SysNam.Text)
            If Prj.ValRes Then
                ' The alias field is filled from EpsCod.
                SysAli.Text = Prj.EpsCod
                SysDes.Text = Prj.DesStr
                ' The unit value is shown by its name.
                SysUni.Text = SupExtUnits.UnitName(Prj.UniVal)
            End If
        End If

    End Sub

End Class
