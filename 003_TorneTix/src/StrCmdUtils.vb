' Renames the Civil 3D structures the user selects so that each gets a shared prefix followed by a
' rising number. At least two structures must be selected. The user then chooses the rename
' method, the prefix and the start number, in that order, and cancelling any prompt ends the
' command. The method and the prefix are stored in the registry and offered as defaults the next
' time. All reads and writes of the structures happen inside one transaction.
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
        ' With zero or one structure selected, the command only shows the message below.
        If mPipsStr.Count > 1 Then
            ActEdt.WriteMessage(vbLf & "DS> Total of [" & mPipsStr.Count.ToString & "] structures selected.")
            Dim stRenMthd As New PromptKeywordOptions(vbCrLf & "DS> Rename Method: ")
            stRenMthd.Keywords.Add("Picked")
            stRenMthd.Keywords.Add("Station")
            ' The value stored by the previous run is the default, and Station is used when
            ' nothing has been stored yet.
            stRenMthd.Keywords.Default = CStr(RegGetValue("C3DTools", "PipStrRen", "UseMth", "Station"))
            Dim strRenResMthd As PromptResult = ActEdt.GetKeywords(stRenMthd)
            If strRenResMthd.Status = PromptStatus.OK Then
                ' The transaction is committed even if the prefix or number prompt is cancelled,
                ' but no structure has been opened for write by then, so nothing changes.
                Using mTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                    ' The chosen method is the default of the next run.
                    RegPutValue("C3DTools", "PipStrRen", "UseMth", strRenResMthd.StringResult)
                    Dim stRenPrf As New PromptStringOptions(vbCrLf & "DS> Prefix: ")
                    stRenPrf.AllowSpaces = True
                    ' Spaces are allowed in the prefix, and an empty prefix gives bare numbers
                    ' such as 1, 2, 3.
                    stRenPrf.DefaultValue = CStr(RegGetValue("C3DTools", "PipStrRen", "NamPrf", ""))
                    stRenPrf.UseDefaultValue = True
                    Dim strRenResPrf As PromptResult = ActEdt.GetString(stRenPrf)
                    If strRenResPrf.Status = PromptStatus.OK Then
                        RegPutValue("C3DTools", "PipStrRen", "NamPrf", strRenResPrf.StringResult)
                        Dim stRenNum As New PromptIntegerOptions(vbCrLf & "DS> Beginning Number: ")
                        ' Only negatives are rejected, so 0 is accepted as the first number.
                        stRenNum.AllowNegative = False
                        stRenNum.DefaultValue = 1
                        stRenNum.UseDefaultValue = True
                        Dim strRenResNum As PromptIntegerResult = ActEdt.GetInteger(stRenNum)
                        If strRenResNum.Status = PromptStatus.OK Then
                            ' Station orders the structures by their station on their reference
                            ' alignment; Picked keeps the order of the selection.
                            If strRenResMthd.StringResult = "Station" Then
                                ' LINQ OrderBy is stable, so structures at equal stations keep
                                ' their selection order.
                                mPipsStr = mPipsStr.OrderBy(Function(mStrOid) CType(mStrOid.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Structure).Station).ToList
                            End If
                            ' Names are the prefix and a number rising by one: MH- from 1 gives
                            ' MH-1, MH-2, ...
                            Dim mStrNum As Integer = strRenResNum.Value
                            For Each mStrOid As ObjectId In mPipsStr
                                ' Opening for write relies on the transaction started above being
                                ' active.
                                Dim mStrObj As Autodesk.Civil.DatabaseServices.Structure = mStrOid.GetObject(OpenMode.ForWrite)
                                mStrObj.Name = strRenResPrf.StringResult & mStrNum.ToString
                                mStrNum += 1
                            Next
                            ' The count reported is the size of the selection, because every
                            ' selected structure is renamed.
                            EchoString(ActEdt(), "DS> Total of [" & mPipsStr.Count.ToString & "] structures renamed.", True)
                        End If
                    End If
                    mTrans.Commit()
                End Using
            End If
        Else
            EchoString(ActEdt(), "DS> Insufficient number of structures selected !!!", True)
        End If
    End Sub

End Module
