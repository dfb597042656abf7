' Asks the user to select structures and, when more than one is chosen, asks for a rename method
' keyword before opening and committing a transaction on the active database.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput


Public Module StrCmdUtils
    Public Sub Rename()
        SetCommandHelp(ActEdt(), "")
        Dim pipObjs As List(Of ObjectId) = StructuresSelect(ActEdt())
        ' Exactly one selected structure is still too few, so a count of one or zero goes to the
        ' warning below.
        If pipObjs.Count > 1 Then
            ActEdt().WriteMessage("" & vbLf & "DS> Total of [" & pipObjs.Count.ToString & "] structures selected.")
            Dim myPickOpt As PromptKeywordOptions = New PromptKeywordOptions("" & vbNewLine & "DS> Rename Method: ")
            myPickOpt.Keywords.Add("Picked")
            myPickOpt.Keywords.Add("Station")
            ' The registry lookup supplies the default keyword, with "Station" passed as the
            ' fallback argument.
            myPickOpt.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PipStrRen", "UseMth", "Station"))
            Dim myPickRes As PromptResult = ActEdt().GetKeywords(myPickOpt)

            ' Only an OK status goes on to the transaction; a cancelled or failed prompt ends the
            ' command without touching the database.
            Select Case myPickRes.Status
                Case PromptStatus.OK
                    Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                        acTrans.Commit()
                    End Using

            End Select
        Else
            EchoString(ActEdt(), "DS> Insufficient number of structures selected !!!", True)
        End If

    End Sub
End Module
