Imports TorneTix.SupExtApplication
Imports TorneTix.SupExtDatabase
Imports TorneTix.SupExtEditor
Imports TorneTix.DotNetSupp.GenStrings
Imports TorneTix.DotNetSupp.GenForms
Imports TorneTix.DotNetSupp.GenSystem

Imports TorneTix.Alignments.AlignInfo
Imports TorneTix.Alignments

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.Civil.DatabaseServices

''' <summary>
''' A form for editing a Civil 3D alignment's name, description and reference point station. On load
''' it asks the user to pick an alignment, fills AliInf through Alignments.GetInfo and shows the
''' values; if the pick fails the form closes unseen. Accept rejects a name already used by another
''' alignment, ignoring case, then writes the fields inside a transaction and closes. AliInf is the
''' state the load and accept handlers share.
''' </summary>
Public Class AliProperties
    ' *** Class Objects ***
    Private AliInf As AlignInfo = New AlignInfo()
    ''' <summary>
    ''' Key passed to ShowHelp to choose the help topic for this command.
    ''' </summary>
    Private ObjKey As String = "AliSetPrp"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If GenStrings.IsValid(AliNam.Text) = True Then
            Dim TmpOid As ObjectId = AliInf.HorOid

            Using PreTrs = ActDbs.TransactionManager.StartTransaction

                Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                ' *** Check Name ***
                Dim TmpMsg As String = ""

                ' Each list item keeps only the text after its " | " separator, adding 3 to skip
                ' it, so "X | Main" becomes "Main" for the name comparison.
                Dim TmpAliNam As List(Of String) = Alignments.GetList().Select(Function(Itm) Itm.Substring(Itm.IndexOf(" | ") + 3)).ToList

                ' For an alignment not marked valid, any case-insensitive match with an existing
                ' name is a clash.
                If AliInf.ValAli = False And DotNetSupp.GenStrings.Contains(TmpAliNam, AliNam.Text, True) = True Then
                    TmpMsg = "Name Already Exists"
                ElseIf AliInf.ValAli = True Then
                    ' For a valid alignment, its own current name in any casing is allowed, so
                    ' saving without renaming is not flagged as a duplicate.
                    If AliInf.AliNam.ToUpper <> AliNam.Text.ToUpper And DotNetSupp.GenStrings.Contains(TmpAliNam, AliNam.Text, True) = True Then TmpMsg = "Name Already Exists"
                End If

                If TmpMsg = "" Then
                    ' Properties are written only when the object's DXF name is an alignment;
                    ' otherwise the transaction still commits and the form closes with nothing
                    ' changed.
                    If AliInf.HorOid.ObjectClass.DxfName = "AECC_ALIGNMENT" Then
                        Dim Tmp As Alignment = AliInf.HorOid.GetObject(OpenMode.ForWrite)

                        ' *** Modify Alignment Properties ***
                        Tmp.Name = AliNam.Text
                        Tmp.Description = AliDes.Text
                        ' The typed start station is converted to a number and becomes the
                        ' reference point station.
                        Tmp.ReferencePointStation = ToDouble(AliBeg.Text)
                    End If

                    ' *** Commit & Exit Transaction ***
                    PreTrs.Commit()

                    Me.Close()
                Else
                    ' On a clash the transaction is disposed uncommitted and the form stays open
                    ' for another name.
                    MsgBox(TmpMsg, MsgBoxStyle.Exclamation, "C3DTools")
                End If
            End Using
        Else
            MsgBox("Name Cannot Be Blank", MsgBoxStyle.Exclamation, "C3DTools")
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' *** Check For Dark Theme ***
        If DarkTheme(ActEdt) = True Then SetDark(Me, AppSupport.AppUseBlu)

        ' *** Set Form Title BarText ***
        If System.Diagnostics.Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text

        ' *** Get User Alignment Selection ***
        Dim PEO As PromptEntityOptions = New PromptEntityOptions(Chr(10) + "DS> Select Alignment: ")
        PEO.SetRejectMessage(Chr(10) + "DS> Selection Error, No Alignment Selected !")
        ' Passing True also accepts classes derived from Alignment.
        PEO.AddAllowedClass(GetType(Alignment), True)

        Dim PER As PromptEntityResult = ActEdt.GetEntity(PEO)

        If PER.Status = PromptStatus.OK Then
            Using PreTrs = ActDbs.TransactionManager.StartTransaction
                AliInf = Alignments.GetInfo(PER.ObjectId)

                ' ***Display Alignment Parameters ***
                AliNam.Text = AliInf.AliNam
                AliDes.Text = AliInf.AliDes
                AliBeg.Text = AliInf.BegSta.ToString
            End Using

            ' Accept is enabled here, after a successful pick has filled AliInf.
            Accept.Enabled = True
            AliNam.Focus()
        Else
            ' Opacity is set to zero and messages are pumped so the form is never seen before
            ' closing on a cancelled pick.
            Me.Opacity = 0
            DoEvents()
            Me.Close()
        End If
    End Sub

End Class
