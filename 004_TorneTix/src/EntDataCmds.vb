' Editor commands that work on the data tables attached to drawing objects. They split or explode
' objects and carry the data onto the pieces, convert a whole table between the OD¦, PS¦, XD¦ and
' PU¦ forms, and copy, blank or delete data. They also set elevations from a field and select or
' highlight objects by their data. Each command prompts through SupExtEditor.ActEdt, does its work
' inside one transaction on SupExtDatabase.ActDbs, and uses EntityData to list, read, write and
' remove tables, whose names carry a three-character prefix that Substring(3) strips. Three
' private helpers read or remove Civil 3D point UDP classifications, which Convert lists under the
' PU¦ prefix.
Imports System.Text
Imports System.Data
Imports System.Data.OleDb
Imports System.Collections.Generic

Imports Autodesk
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
''' <summary>
''' Each public Sub that opens a transaction commits it at its end. The exceptions are the two paths
''' that leave through Exit Sub, where the Using block disposes the transaction uncommitted.
''' </summary>
Public Module EntDataCmds
    ''' <summary>
    ''' Splits a curve at two picked points and gives every resulting piece the data tables of the
    ''' original. Example: a line from (0,0) to (10,0) picked at (3,1) and (7,-1) gets split points
    ''' (3,0) and (7,0). GetSplitCurves then returns pieces 0–3, 3–7 and 7–10, and all three are
    ''' added to model space.
    ''' </summary>
    Sub Break()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim peo As New PromptEntityOptions(vbLf & "DS> Select Object to Break:")
        peo.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim r1 As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(peo)
        If r1.Status = PromptStatus.OK Then
            Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim bt As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                Dim cur_ent As Entity = r1.ObjectId.GetObject(OpenMode.ForWrite)
                ' Only Curve-derived entities can be split; anything else gets a message and falls
                ' through to the commit with nothing changed.
                Dim cur_crv As Curve = TryCast(cur_ent, Curve)
                If cur_crv IsNot Nothing Then
                    Dim r2 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> First Break Point:"))
                    If r2.Status = PromptStatus.OK Then
                        Dim r3 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Second Break Point:"))
                        If r3.Status = PromptStatus.OK Then
                            Try

                                ' The table list is taken before any change, and each table's
                                ' values are re-read from the original id for every piece. This
                                ' works because the original is erased only after all pieces have
                                ' been filled.
                                Dim aCur_tbr As List(Of String) = EntityData.TableList(r1.ObjectId)
                                ' Passing False means no extension, so a pick beyond an end of the
                                ' curve lands on that endpoint.
                                Dim cur_pt1 As Point3d = cur_crv.GetClosestPointTo(r2.Value, False)
                                Dim cur_pt2 As Point3d = cur_crv.GetClosestPointTo(r3.Value, False)
                                Dim cur_pts As New Point3dCollection
                                cur_pts.Add(cur_pt1)
                                ' When both picks project to the same point only one split point
                                ' is passed, so an open curve is cut once into two pieces.
                                If cur_pt1.Equals(cur_pt2) = False Then cur_pts.Add(cur_pt2)

                                Dim cur_crvs As DBObjectCollection = cur_crv.GetSplitCurves(cur_pts)
                                If cur_crvs.Count > 0 Then
                                    For Each cur_crvx As DBObject In cur_crvs
                                        ' A piece has no ObjectId until it is appended, and
                                        ' SetDataDict below attaches data by that id, so this
                                        ' order must stay.
                                        bt.AppendEntity(cur_crvx)
                                        tr.AddNewlyCreatedDBObject(cur_crvx, True)
                                        For Each sTbl As String In aCur_tbr
                                            Dim cur_dict As Dictionary(Of String, String) = EntityData.GetDataDict(r1.ObjectId, sTbl)
                                            EntityData.SetDataDict(cur_crvx.ObjectId, sTbl, cur_dict)
                                        Next
                                    Next
                                End If
                                ' The source is erased even when GetSplitCurves returned nothing.
                                ' Any exception below this Try is reported, and the transaction
                                ' is abandoned without committing the pieces appended so far.
                                cur_crv.Erase()
                                cur_crv.Dispose()
                            Catch ex As Exception
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: " & ex.Message, True)
                                Exit Sub
                            End Try
                        End If
                    End If

                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected object is not linear !!!", True)
                End If
                ' Also reached after the non-curve message or a cancelled point prompt, in which
                ' case the transaction is committed with no change.
                tr.Commit()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Moves one whole data table into a different storage form. The keyword prompt offers only the
    ''' two forms other than the source's own, and Extdata, Objdata and Propset map to the XD¦, OD¦
    ''' and PS¦ prefixes. Example: choosing OD¦Parcels and then Propset builds PS¦Parcels. No
    ''' keyword maps to PU¦, so point UDP data can only be converted out of that form.
    ''' </summary>
    Sub Convert()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim aTbl As New List(Of String)
        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' With ObjectId.Null the result is used as the drawing-wide set of tables; point UDP
            ' classification names are appended to it with the PU¦ prefix.
            aTbl = EntityData.TableList(ObjectId.Null)
            Dim aLst As List(Of String) = PointUdpGetList()
            If aLst.Count > 0 Then
                For Each sFld As String In aLst
                    aTbl.Add("PU¦" & sFld)
                Next
            End If

            If aTbl.Count > 0 Then
                ' Sorting happens before the list is shown, so the 1-based choice from ListSelect,
                ' minus one, indexes the order the user saw: choice 1 is item 0.
                aTbl.Sort()
                Dim r1 As PromptIntegerResult = SupExtEditor.ListSelect(SupExtEditor.ActEdt, aTbl, "Enter Choice")
                If r1.Status = PromptStatus.OK Then
                    Dim sTbl As String = aTbl.Item(r1.Value - 1)

                    Dim rsp1 As New PromptKeywordOptions(vbCrLf & "DS> Convert Table to Format:")
                    ' The prefix decides the offered targets; a name with none of these four
                    ' prefixes leaves the keyword list empty.
                    If sTbl.StartsWith("OD¦") = True Then
                        rsp1.Keywords.Add("Extdata")
                        rsp1.Keywords.Add("Propset")
                    ElseIf sTbl.StartsWith("PS¦") = True Then
                        rsp1.Keywords.Add("Extdata")
                        rsp1.Keywords.Add("Objdata")
                    ElseIf sTbl.StartsWith("PU¦") = True Then
                        rsp1.Keywords.Add("Objdata")
                        rsp1.Keywords.Add("Propset")
                    ElseIf sTbl.StartsWith("XD¦") = True Then
                        rsp1.Keywords.Add("Objdata")
                        rsp1.Keywords.Add("Propset")
                    End If
                    Dim r2 As PromptResult = SupExtEditor.ActEdt.GetKeywords(rsp1)
                    If r2.Status = PromptStatus.OK Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, vbCrLf, True)

                        Dim sTblNew As String = ""
                        Select Case r2.StringResult
                            Case "Extdata"
                                ' Only the first three characters change, so sTblNew keeps the
                                ' source's name behind its new prefix.
                                sTblNew = "XD¦" & sTbl.Substring(3)
                            Case "Objdata"
                                sTblNew = "OD¦" & sTbl.Substring(3)
                            Case "Propset"
                                sTblNew = "PS¦" & sTbl.Substring(3)
                        End Select

                        ' An existing target name stops the conversion before any data is read.
                        ' The check uses the combined list, so it sees drawing tables and PU¦
                        ' names alike.
                        If aTbl.Contains(sTblNew) = False Then
                            ' This answer only decides whether the source is removed after a
                            ' successful copy; the copy itself happens either way.
                            Dim rsp2 As New PromptKeywordOptions(vbCrLf & "DS> Delete Existing Table & Data: ")
                            rsp2.Keywords.Add("Yes")
                            rsp2.Keywords.Add("No")
                            rsp2.AllowNone = True
                            rsp2.Keywords.Default = "Yes"
                            Dim r3 As PromptResult = SupExtEditor.ActEdt.GetKeywords(rsp2)
                            If r3.Status = PromptStatus.OK Then
                                ' PointUdpGetData names its tables by classification name, so the
                                ' prefix is stripped to look the table up.
                                If sTbl.StartsWith("PU¦") = True Then
                                    Dim cDs As DataSet = PointUdpGetData()
                                    Dim sNam As String = sTbl.Substring(3)
                                    Dim cDt As DataTable = cDs.Tables.Item(sNam)

                                    ' When SetDataTable reports failure, the source is left in
                                    ' place whatever the Yes/No answer was.
                                    If EntityData.SetDataTable(sTblNew, cDt) = True Then
                                        ' only remove if the target table was created !
                                        If r3.StringResult = "Yes" Then
                                            ' PointUdpRemove returns False when the classification
                                            ' is missing or any removal throws; the new table is
                                            ' kept in both cases.
                                            If PointUdpRemove(sTbl.Substring(3)) = False Then
                                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to Remove PointUDP [" & sTbl & "], In Use (Labels?)", True)
                                            End If
                                        End If
                                    Else
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: Unable to Set Target Data, Conversion Failed !!!", True)
                                    End If
                                Else
                                    ' The source rows are gathered from every object carrying the
                                    ' table. A valid TableName on the result is the test for a
                                    ' successful read.
                                    Dim aIds As List(Of ObjectId) = EntityData.GetObjectIds(sTbl)
                                    Dim cDta As DataTable = EntityData.GetDataTable(sTbl, aIds, False)
                                    If DotNetSupp.GenStrings.IsValid(cDta.TableName) = True Then
                                        If EntityData.SetDataTable(sTblNew, cDta) = True Then
                                            If r3.StringResult = "Yes" Then
                                                ' remove unwanted data
                                                For Each idx As ObjectId In aIds
                                                    EntityData.TableRemove(sTbl, idx)
                                                Next
                                                EntityData.TableRemove(sTbl, ObjectId.Null)
                                            End If
                                        Else
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: Unable to Set Target Data, Conversion Failed !!!", True)
                                        End If
                                    Else
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error: Unable to Get Source Data, Conversion Failed !!!", True)
                                    End If
                                End If
                            End If
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Target Table [" & sTblNew.Substring(3) & "] Already Exists !!!", True)
                        End If
                    End If
                End If
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Data Tables Found in Drawing !!!", True)
            End If
            ' Commit runs on every path, including cancelled prompts, since no branch leaves the
            ' Using block early.
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Strips every UDP from the named point classification and then removes the classification. It
    ''' reports True only if the name existed and nothing threw. Any exception is swallowed, so a
    ''' failure partway through can leave the classification with some of its UDPs already removed.
    ''' </summary>
    Private Function PointUdpRemove(ClsNam As String)
        Dim bOK As Boolean = False
        Dim cUdps As UDPClassificationCollection = UDPClassificationCollection.GetPointUDPClassifications(SupExtDatabase.ActDbs)
        If cUdps.Contains(ClsNam) = True Then
            Try
                For Each cCls As UDPClassification In cUdps
                    If cCls.Name = ClsNam Then
                        For Each cUdp As UDP In cCls.UDPs
                            cCls.RemoveUDP(cUdp)
                        Next
                    End If
                Next
                cUdps.Remove(ClsNam)
                bOK = True
            Catch ex As Exception
            End Try
        End If
        Return bOK
    End Function
    ''' <summary>
    ''' Returns the names of the drawing's point UDP classifications in collection order, or an
    ''' empty list when there are none; Convert prefixes each with PU¦.
    ''' </summary>
    Private Function PointUdpGetList() As List(Of String)
        Dim lUdps As New List(Of String)

        Dim cUdps As UDPClassificationCollection = UDPClassificationCollection.GetPointUDPClassifications(SupExtDatabase.ActDbs)
        If cUdps.Count > 0 Then
            For Each C3D_UDPCls As UDPClassification In cUdps
                lUdps.Add(C3D_UDPCls.Name)
            Next
        End If

        Return lUdps
    End Function
    ''' <summary>
    ''' Builds one DataTable per point UDP classification that has at least one UDP. Each table has
    ''' a Handle column plus one typed column per UDP in use, and one row per COGO point in the
    ''' active document. The DataSet is named after the drawing with the text .dwg removed by
    ''' String.Replace, which matches case exactly.
    ''' </summary>
    Private Function PointUdpGetData() As DataSet

        Dim ds As New DataSet(SupExtEditor.DwgName(SupExtEditor.ActEdt).Replace(".dwg", ""))
        Dim cUdps As UDPClassificationCollection = UDPClassificationCollection.GetPointUDPClassifications(SupExtDatabase.ActDbs)

        If cUdps.Count > 0 Then
            For Each C3D_UDPClas As UDPClassification In cUdps
                If C3D_UDPClas.UDPs.Count > 0 Then

                    Dim dt As DataTable = New DataTable(C3D_UDPClas.Name)
                    dt.Columns.Add("Handle", GetType(System.String))
                    For Each C3D_UDP As UDP In C3D_UDPClas.UDPs
                        ' UDPs not in use get no column here and are skipped again when rows are
                        ' filled. Both loops must keep the same IsInUsed test, or a row write
                        ' would name a column that does not exist.
                        If C3D_UDP.IsInUsed Then
                            If TypeOf C3D_UDP Is UDPBoolean Then
                                dt.Columns.Add(C3D_UDP.Name, GetType(System.Boolean))
                            ElseIf TypeOf C3D_UDP Is UDPDouble Then
                                dt.Columns.Add(C3D_UDP.Name, GetType(System.Double))
                            ElseIf TypeOf C3D_UDP Is UDPInteger Then
                                dt.Columns.Add(C3D_UDP.Name, GetType(System.Int32))
                            ElseIf TypeOf C3D_UDP Is UDPString Then
                                dt.Columns.Add(C3D_UDP.Name, GetType(System.String))
                            ElseIf TypeOf C3D_UDP Is UDPEnumeration Then
                                dt.Columns.Add(C3D_UDP.Name, GetType(System.String))
                            End If
                        End If
                    Next

                    ' No COGO point is filtered out; every point in the document gets a row in
                    ' each classification's table.
                    For Each CpId As ObjectId In CivilApplication.ActiveDocument.CogoPoints
                        Dim cCgo As CogoPoint = CpId.GetObject(OpenMode.ForRead)
                        Dim dr As DataRow = dt.Rows.Add
                        ' Handles are written as uppercase hex without leading zeros, so a handle
                        ' value of 255 becomes FF.
                        dr.Item("Handle") = CpId.Handle.Value.ToString("X")
                        For Each C3D_UDP As UDP In C3D_UDPClas.UDPs
                            If C3D_UDP.IsInUsed Then
                                If TypeOf C3D_UDP Is UDPBoolean Then
                                    ' The typed local selects the GetUDPValue overload for that
                                    ' UDP type, so the value lands in the column type chosen
                                    ' above.
                                    Dim C3D_UDPBlnAp As UDPBoolean = C3D_UDP
                                    dr.Item(C3D_UDP.Name) = cCgo.GetUDPValue(C3D_UDPBlnAp)
                                ElseIf TypeOf C3D_UDP Is UDPDouble Then
                                    Dim C3D_UDPDblAp As UDPDouble = C3D_UDP
                                    dr.Item(C3D_UDP.Name) = cCgo.GetUDPValue(C3D_UDPDblAp)
                                ElseIf TypeOf C3D_UDP Is UDPInteger Then
                                    Dim C3D_UDPIntAp As UDPInteger = C3D_UDP
                                    dr.Item(C3D_UDP.Name) = cCgo.GetUDPValue(C3D_UDPIntAp)
                                ElseIf TypeOf C3D_UDP Is UDPString Then
                                    Dim C3D_UDPStrAp As UDPString = C3D_UDP
                                    dr.Item(C3D_UDP.Name) = cCgo.GetUDPValue(C3D_UDPStrAp)
                                ElseIf TypeOf C3D_UDP Is UDPEnumeration Then
                                    Dim C3D_UDPEnmAp As UDPEnumeration = C3D_UDP
                                    dr.Item(C3D_UDP.Name) = cCgo.GetUDPValue(C3D_UDPEnmAp)
                                End If
                            End If
                        Next
                    Next
                    ds.Tables.Add(dt)
                End If
            Next
        End If

        Return ds
    End Function
    ''' <summary>
    ''' Copies data from one picked object to every object in a following selection through
    ''' EntityData.CopyData. The DxfCode.Start filter of * admits entities of any type, and if the
    ''' source is also selected it is passed as its own target.
    ''' </summary>
    Sub Copy()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim r1 As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(New PromptEntityOptions(vbLf & "DS> Select Source Object:"))
        If r1.Status = PromptStatus.OK Then
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Target Objects ...")
            Dim aFlt As New List(Of TypedValue)
            aFlt.Add(New TypedValue(DxfCode.Start, "*"))
            Dim rBs As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(aFlt.ToArray))
            If rBs.Status = PromptStatus.OK Then
                Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    For Each idx As ObjectId In rBs.Value.GetObjectIds
                        EntityData.CopyData(r1.ObjectId, idx)
                    Next
                    tr.Commit()
                End Using
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears data on the selected objects in one of two ways. Yes removes each table from the
    ''' object; No keeps every field name but sets every value to an empty string. The answer is
    ''' saved in the registry under C3DTools, EntDatDel, RemFld and offered as the default next
    ''' time, starting from No.
    ''' </summary>
    Sub Delete()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim sCom As String = "EntDatDel"

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
        Dim aFlt As New List(Of TypedValue)
        aFlt.Add(New TypedValue(DxfCode.Start, "*"))

        Dim rBs As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(aFlt.ToArray))
        If rBs.Status = PromptStatus.OK Then
            Dim rsp As New PromptKeywordOptions(vbCrLf & "DS> Remove Field Names:")
            rsp.Keywords.Add("Yes")
            rsp.Keywords.Add("No")
            rsp.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", sCom, "RemFld", "No")
            Dim r1 As PromptResult = SupExtEditor.ActEdt.GetKeywords(rsp)
            If r1.Status = PromptStatus.OK Then
                Dim iCnt As Integer = 0
                ' The answer is stored before the transaction starts, so it is kept even if the
                ' later changes fail.
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", sCom, "RemFld", r1.StringResult)
                Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                    For Each idx As ObjectId In rBs.Value.GetObjectIds
                        Dim aTbl As List(Of String) = EntityData.TableList(idx)
                        For Each sTbl As String In aTbl
                            Dim cDic As Dictionary(Of String, String) = EntityData.GetDataDict(idx, sTbl)
                            ' GetDataDict runs for both answers, but its keys are only used for
                            ' No, where each field is re-added with an empty value.
                            If r1.StringResult = "Yes" Then
                                EntityData.TableRemove(sTbl, idx)

                            ElseIf r1.StringResult = "No" Then
                                Dim cNew As New Dictionary(Of String, String)
                                For Each kvp As KeyValuePair(Of String, String) In cDic
                                    cNew.Add(kvp.Key, "")
                                Next
                                EntityData.SetDataDict(idx, sTbl, cNew)
                            End If
                            ' iCnt counts object-table pairs, so an object carrying two tables
                            ' adds 2 to the number reported as objects.
                            iCnt += 1
                        Next
                    Next
                    tr.Commit()
                End Using
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Object data modified on " & iCnt.ToString & " objects.", True)
            End If
        End If
    End Sub
    Sub Elevate()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
        Dim aFlt As New List(Of TypedValue)
        aFlt.Add(New TypedValue(DxfCode.Start, "*"))

        Dim rBs As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(aFlt.ToArray))
        If rBs.Status = PromptStatus.OK Then
            Dim iCnt As Integer = 0
            Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim bt As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                ' choose field
                Dim aTbl As List(Of String) = EntityData.TableList(ObjectId.Null)  ' grab the first one
                Dim aFld As List(Of String) = DotNetSupp.GenDataTable.Names(EntityData.FieldList(aTbl.Item(0)))
                aFld.Sort()
                Dim r1 As PromptIntegerResult = SupExtEditor.ListSelect(SupExtEditor.ActEdt, aFld, "Enter Choice")
                ' A cancelled choice leaves through Exit Sub, so the Using block disposes the
                ' transaction uncommitted; nothing has been changed at that point.
                If r1.Status <> PromptStatus.OK Then Exit Sub
                Dim sFld As String = aFld.Item(r1.Value - 1)

                For Each idx As ObjectId In rBs.Value.GetObjectIds
                    Dim cEnt As Entity = idx.GetObject(OpenMode.ForWrite)
                    ' Values are read only from aTbl.Item(0) for every object, so the same field
                    ' in other tables is never used.
                    Dim cDic As Dictionary(Of String, String) = EntityData.GetDataDict(idx, aTbl.Item(0))
                    If cDic.ContainsKey(sFld) = True Then
                        Dim sVal As String = cDic.Item(sFld)
                        Dim dVal As Double = DotNetSupp.GenStrings.ToDouble(sVal)
                        SupExtEntity.SetElevation(cEnt, dVal)
                        iCnt += 1
                    End If
                Next
                tr.Commit()
                ' The total is echoed only when at least one object was elevated.
                If iCnt > 0 Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & iCnt & ") Objects Elevated.", True)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Explodes each selected object, adds the pieces to model space, copies the original's data
    ''' onto each piece with CopyData and erases the original. An exception ends work on that object
    ''' without a message, and the loop moves on to the next object.
    ''' </summary>
    Sub Explode()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Objects to Explode ...")
        Dim aFlt As New List(Of TypedValue)
        aFlt.Add(New TypedValue(DxfCode.Start, "*"))

        Dim rBs As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(aFlt.ToArray))
        If rBs.Status = PromptStatus.OK Then
            Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim bt As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                For Each idx As ObjectId In rBs.Value.GetObjectIds
                    ' Objects are opened for write so they can be erased once exploded.
                    Dim cEnt As Entity = idx.GetObject(OpenMode.ForWrite)
                    Dim aTbl As List(Of String) = EntityData.TableList(idx)
                    Try
                        Dim dbsColl As New DBObjectCollection
                        cEnt.Explode(dbsColl)
                        If dbsColl.Count > 0 Then
                            For Each cDbs As DBObject In dbsColl
                                bt.AppendEntity(cDbs)
                                tr.AddNewlyCreatedDBObject(cDbs, True)

                                ' add data from the original figure
                                For Each sTbl As String In aTbl
                                    Dim cDic As Dictionary(Of String, String) = EntityData.GetDataDict(idx, sTbl)
                                    ' CopyData reads from idx while the original still exists,
                                    ' which is why Erase comes after this loop. The call runs once
                                    ' for each table the original carries.
                                    EntityData.CopyData(idx, cDbs.ObjectId)
                                Next
                            Next
                            ' The original is erased only when Explode produced at least one
                            ' piece, so an object that yields nothing stays as it was.
                            cEnt.Erase()
                        End If
                    Catch ex As Exception
                    End Try
                Next
                tr.Commit()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Selects the objects that have a field whose name matches a Like pattern and whose value
    ''' contains the given text, ignoring case in the value. Example: pattern EL* with value ft
    ''' picks an object whose ELEV field reads 12 FT. The default pattern * takes every field, and
    ''' an empty value text matches every value, since every string contains the empty string.
    ''' </summary>
    Sub FindValue()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Objects to Evaluate ...")
        Dim aFlt As New List(Of TypedValue)
        aFlt.Add(New TypedValue(DxfCode.Start, "*"))

        Dim rBs As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(aFlt.ToArray))
        If rBs.Status = PromptStatus.OK Then
            Dim pso As New PromptStringOptions(vbCrLf & "DS> Field Name: ")
            pso.DefaultValue = "*"
            Dim r2 As PromptResult = SupExtEditor.ActEdt.GetString(pso)
            If r2.Status = PromptStatus.OK Then
                Dim pso1 As New PromptStringOptions(vbCrLf & "DS> Field Value: ")
                pso1.AllowSpaces = True
                Dim r3 As PromptResult = SupExtEditor.ActEdt.GetString(pso1)
                If r3.Status = PromptStatus.OK Then
                    ' loop through all data searching for full or partial key match
                    Dim lIds As New List(Of ObjectId)
                    Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Dim bt As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                        ' for every selected object
                        For Each idx As ObjectId In rBs.Value.GetObjectIds
                            Dim aTbl As List(Of String) = EntityData.TableList(idx)
                            For Each sTbl As String In aTbl

                                ' get the data dictionary
                                Dim dict As Dictionary(Of String, String) = EntityData.GetDataDict(idx, sTbl)
                                If dict.Count > 0 Then
                                    For Each kvp As KeyValuePair(Of String, String) In dict
                                        Dim sKey As String = kvp.Key
                                        Dim sVal As String = kvp.Value
                                        ' Like compares the whole field name with the pattern, so
                                        ' a pattern without wildcards matches one name only, while
                                        ' EL* also matches ELEV.
                                        If sKey Like r2.StringResult Then
                                            If sVal.ToUpper.Contains(r3.StringResult.ToUpper) = True Then
                                                ' An object is added only once, however many of
                                                ' its fields match.
                                                If lIds.Contains(idx) = False Then lIds.Add(idx)
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        Next
                        tr.Commit()
                    End Using
                    ' Matches replace the editor selection through SetSelection. When there are
                    ' none, SetSelection is not called and only a message is shown.
                    If lIds.Count > 0 Then
                        SupExtEditor.SetSelection(SupExtEditor.ActEdt, lIds)
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & lIds.Count & ") Figures Selected", True)
                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Qualifying Figures Found !!!", True)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Highlights or unhighlights each selected object by whether any of its tables returns a
    ''' non-empty field dictionary. Non-qualifying objects are unhighlighted, which clears earlier
    ''' highlights, and the count covers highlighted objects only. Example: an object with one
    ''' three-field table is highlighted under Present and unhighlighted under Absent.
    ''' </summary>
    Sub Highlight()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' choose data
        Dim rs1 As New PromptKeywordOptions(vbCrLf & "DS> Highlight Objects with Entity Data:")
        rs1.Keywords.Add("Absent")
        rs1.Keywords.Add("Present")
        rs1.Keywords.Default = "Present"
        Dim r1 As PromptResult = SupExtEditor.ActEdt.GetKeywords(rs1)
        If r1.Status = PromptStatus.OK Then
            SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Objects to Evaluate ...")
            Dim aFlt As New List(Of TypedValue)
            aFlt.Add(New TypedValue(DxfCode.Start, "*"))

            Dim rBs As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(aFlt.ToArray))
            If rBs.Status = PromptStatus.OK Then
                Dim iCnt As Integer = 0
                Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    ' for every selected object
                    For Each idx As ObjectId In rBs.Value.GetObjectIds
                        ' The start value is the answer for an object with no non-empty table:
                        ' True for Absent and False for Present. Any non-empty table flips it.
                        Dim bVal As Boolean = (r1.StringResult = "Absent")

                        Dim aTbl As List(Of String) = EntityData.TableList(idx)
                        For Each sTbl As String In aTbl
                            Dim cDic As Dictionary(Of String, String) = EntityData.GetDataDict(idx, sTbl)
                            If cDic.Count > 0 Then
                                Select Case r1.StringResult
                                    Case "Absent"
                                        bVal = IIf(cDic.Count = 0, True, False)
                                    Case "Present"
                                        bVal = IIf(cDic.Count > 0, True, False)
                                End Select
                            End If
                        Next

                        Dim cEnt As Entity = idx.GetObject(OpenMode.ForWrite)
                        If bVal = True Then
                            cEnt.Highlight()
                        Else
                            cEnt.Unhighlight()
                        End If
                        iCnt += IIf(bVal = True, 1, 0)
                    Next
                    tr.Commit()
                End Using
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> " & iCnt.ToString & " Qualifying Objects Found.", True)
            End If
        End If
    End Sub
End Module
