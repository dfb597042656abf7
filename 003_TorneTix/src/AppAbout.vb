' Shows an About dialog with product, version, file date and a MAC address, themed from the active
' editor's dark setting. Load fills the labels and builds the module checklist from the license
' bit value. ModLic prompts for a code, passes a 24-character code to AppLicense, then resets the
' license value and rebuilds the checklist.
Imports System.IO
Imports System.Windows.Forms
Imports DotNetSupp
Imports GenForms = DotNetSupp.GenForms
Imports GenStrings = DotNetSupp.GenStrings
Imports GenSystem = DotNetSupp.GenSystem

Public NotInheritable Class AppAbout

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub CpyMac_Click(sender As Object, e As EventArgs) Handles CpyMac.Click
        '
        '   Clipboard the primary mac address
        '
        Clipboard.Clear()
        Clipboard.SetText(PriMac.Text)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) Then
            PicBox.Image = ImgLst.Images("logo-db")
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        Else
            PicBox.Image = ImgLst.Images("logo-wb")
        End If

        PrdNam.Text = "C3DTools"
        PrdVer.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        AsmNam.Text = My.Application.Info.AssemblyName & ".dll"
        CpyNot.Text = My.Application.Info.Copyright
        ComNam.Text = My.Application.Info.CompanyName
        ' AsmNam.Text must be set first, since its text names the file whose write time is shown.
        FilDat.Text = File.GetLastWriteTime(My.Application.Info.DirectoryPath & "\" & AsmNam.Text)
        PriMac.Text = GenSystem.GetMacAddress

        ' Lets the form see Escape in KeyDown even when a child control has focus.
        KeyPreview = True

        ModUpdList()

    End Sub

    Private Sub ModLic_Click(sender As Object, e As EventArgs) Handles ModLic.Click

        Dim msgs As String = ""
        Dim code As String = ""

        msgs += "License Code:" & vbNewLine & vbNewLine
        msgs += "Enter the 24 character license code.  Do" & vbNewLine
        msgs += "not include quotation marks if the code" & vbNewLine
        msgs += "was supplied enclosed in them." & vbNewLine

        code = InputBox(msgs, Text).Trim

        If GenStrings.IsValid(code) Then

            ' Only length is checked here; a code that fails IsValid skips everything, including
            ' the reset below.
            If code.Length = 24 Then

                If Not AppLicense.SysLicSetCode(code) Then MsgBox("Error Creating License File", vbExclamation, "C3DTools License")

            Else

                MsgBox("The code entered was not 24 characters", vbExclamation, "C3DTools License")

            End If

            ' Runs after either branch, so a wrong-length code still resets the value and
            ' refreshes the list.
            AppLicense.SysLicValReset()

            ModUpdList()

        End If

    End Sub

    Private Sub ModUpdList()

        ModLst.Items.Clear()

        ' Each module is one bit of this value; for example 5 (1 + 4) checks Base and Points only.
        Dim lic As Integer = AppLicense.SysLicValue

        ModLst.Items.Add("Base", (lic And 1) = 1)
        ModLst.Items.Add("Parcels", (lic And 2) = 2)
        ModLst.Items.Add("Points", (lic And 4) = 4)
        ModLst.Items.Add("Surfaces", (lic And 8) = 8)
        ModLst.Items.Add("Alignments", (lic And 16) = 16)
        ModLst.Items.Add("Sections", (lic And 32) = 32)
        ModLst.Items.Add("GeoTech", (lic And 64) = 64)

        ' Sorting shows the modules alphabetically instead of in bit order.
        ModLst.Sorted = True

    End Sub

End Class
