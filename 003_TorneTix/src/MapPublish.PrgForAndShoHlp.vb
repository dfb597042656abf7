' Steps a tabbed wizard forward and opens help for the form. Each Next click reads the current
' tab's name, checks that tab's inputs, and picks the next tab from whichever output option
' (OutLea, OutGmp, OutKml) is checked. From TabHtm or TabKml it moves to TabFin and relabels the
' button "Finish". On TabFin it disables both navigation buttons, runs one generator and closes
' the form. A failed check sets a message that is shown instead of updating the caption.
Imports DotNetSupp
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Xml.XPath

Partial Public Class MapPublish
Inherits System.Windows.Forms.Form

Private Sub PrgFor_Click(sender As Object, e As System.EventArgs) Handles PrgFor.Click

Dim ErrMsg As String = ""

    Select Case TabCon.SelectedTab.Name
    
        Case "TabBeg"

            ' The OutGmp output needs a non-empty key in GmpKey before the first tab can be left.
            If OutGmp.Checked = True Then
                If GmpKey.Text.Length > 0 Then
                    TabCon.SelectedTab = TabGeo
                Else
                    ErrMsg = "Google API Key Blank"
                End If
            Else
                TabCon.SelectedTab = TabGeo
            End If

        Case "TabGeo"

            Dim AllOk As Boolean = True

            ' An empty OidLst blocks moving on only when GeoUsd is checked.
            If GeoUsd.Checked = True And OidLst.Count = 0 Then
                ErrMsg = "No Objects Selected"
                AllOk = False
            End If

            If AllOk = True Then
                If OutLea.Checked = True Then
                    TabCon.SelectedTab = TabLea
                ElseIf OutGmp.Checked = True Then
                    TabCon.SelectedTab = TabHtm
                Else
                    TabCon.SelectedTab = TabKml
                End If
            End If

        Case "TabPar"

            If OutLea.Checked = True Then
                TabCon.SelectedTab = TabLea
            ElseIf OutGmp.Checked = True Then
                TabCon.SelectedTab = TabHtm
            Else
                TabCon.SelectedTab = TabKml
            End If

        Case "TabLea"

            TabCon.SelectedTab = TabHtm

        Case "TabHtm", "TabKml"

            TabCon.SelectedTab = TabFin
            PrgFor.Text = "Finish"

        Case "TabFin"

            PrgBak.Enabled = False
            PrgFor.Enabled = False
            ' Only the first checked output runs, tested in the order OutKml, OutGmp, OutLea.
            If OutKml.Checked = True Then
                GenerateEarth()
            ElseIf OutGmp.Checked = True Then
                GenerateMaps()
            ElseIf OutLea.Checked = True Then
                GenerateLeaf()
            End If
            Me.Close()

    End Select

    ' ErrMsg keeps its empty start value unless a check above failed.
    If GenStrings.IsValid(ErrMsg) = False Then
        PrgBak.Enabled = True
        Me.Text = OrgCap & " - " & TabCon.SelectedTab.Text
    Else
        MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Me.Text)
    End If

End Sub

Private Sub ShoHlp_Click(sender As Object, e As System.EventArgs) Handles ShoHlp.Click

    SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)

End Sub

End Class
