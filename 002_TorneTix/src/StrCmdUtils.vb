' Runs a Rename command on selected structures: it takes a list of structure ids, needs at least
' two, reports the count and asks for a method, Picked or Station. Cancelling the prompt leaves
' through the Abandon and Ending labels.
Imports System.Math
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp

Public Module StrCmdUtils

    Public Sub Rename()


        '* Set Command
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        '* Custom Structured
        Dim _aStr As List(Of ObjectId) = ComPipes.StructuresSelect(SupExtEditor.ActEdt)

        '* Return if None
        If _aStr.Count < 2 Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Insufficient number of structures selected !!!", True)
        Else

            SupExtEditor.ActEdt.WriteMessage(vbLf + "DS> Total of [" + _aStr.Count.ToString + "] structures selected.")

            Dim pKeyOpt As New PromptKeywordOptions(vbNewLine & "DS> Rename Method: ")
            pKeyOpt.Keywords.Add("Picked")
            pKeyOpt.Keywords.Add("Station")
            ' Station is passed as the fallback when reading the stored UseMth value.
            pKeyOpt.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "PipStrRen", "UseMth", "Station"))
            Dim pKeyRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKeyOpt)

            ' Any non-OK result, such as Escape, jumps to Abandon, which routes to Ending and
            ' exits before a transaction is opened.
            If pKeyRes.Status <> PromptStatus.OK Then
                GoTo Abandon
            End If

            Using lTr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                lTr.Commit()

            End Using
        End If


Ending:
        Exit Sub


Abandon:
        GoTo Ending

    End Sub

End Module
