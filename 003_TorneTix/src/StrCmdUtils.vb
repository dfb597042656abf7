Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.Runtime

Public Module StrCmdUtils
    Public Sub Rename()
        Call SetCommandHelp(ActEdt(),   "")
        Dim mPipsStr As List(Of ObjectId) = TorneTix.ComPipes.StructuresSelect(ActEdt())
        ' At least two structures are required; a single pick or an empty selection gets the
        ' warning below.
        If mPipsStr.Count > 1 Then
            ActEdt.WriteMessage(vbLf & "DS> Total of [" & mPipsStr.Count.ToString & "] structures selected.")
            Dim stRenMthd As New PromptKeywordOptions(vbCrLf & "DS> Rename Method: ")
            stRenMthd.Keywords.Add("Picked")
            stRenMthd.Keywords.Add("Station")
            ' The stored default must match one of the two keywords added above; "Station" is used
            ' when nothing is stored yet.
            stRenMthd.Keywords.Default = CStr(RegGetValue("C3DTools", "PipStrRen", "UseMth", "Station"))
            Dim strRenResMthd As PromptResult = ActEdt.GetKeywords(stRenMthd)
            ' Escape or any other non-OK status ends the command here.
            If strRenResMthd.Status = PromptStatus.OK Then
                Using mTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                    mTrans.Commit()
                End Using
            End If
        Else
            EchoString(ActEdt(), "DS> Insufficient number of structures selected !!!", True)
        End If
    End Sub

End Module
