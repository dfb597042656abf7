' Editor commands that work on the data tables attached to drawing objects. Break and Explode turn
' an object into new pieces and carry its tables over to each piece. Convert moves a whole table
' from one storage format to another. Copy, Delete, Elevate, FindValue and Highlight read or
' change table fields on objects the user picks. Every command prompts on the active editor
' (ActEdt) before it does any work, then reads or changes the active database (ActDbs) inside one
' transaction. The EntityData helpers named here (TableList, GetDataDict, SetDataDict, CopyData
' and others) carry the data between objects and tables.
Imports Autodesk.Aec.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp

Public Module EntDataCmds

    ''' <summary>
    ''' Splits the picked curve at two picked points, copies each of its data tables to every piece,
    ''' then erases the original.
    ''' </summary>
    Public Sub Break()
        SetCommandHelp(ActEdt, "")
        Dim PSO As New PromptEntityOptions(vbLf & "DS> Select Object to Break:")
        PSO.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim PSR As PromptEntityResult = ActEdt.GetEntity(PSO)
        If PSR.Status <> PromptStatus.OK Then Exit Sub
        Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            ' The object is opened for write because it is erased once its pieces have been added.
            Dim ENT As Autodesk.AutoCAD.DatabaseServices.Entity = PSR.ObjectId.GetObject(OpenMode.ForWrite)
            Dim CRV As Curve = TryCast(ENT, Curve)
            If CRV Is Nothing Then
                EchoString(ActEdt, "DS> Selected object is not linear !!!", True)
            Else
                Dim PPO As New PromptPointOptions(vbCrLf & "DS> First Break Point:")
                Dim PPR As PromptPointResult = ActEdt.GetPoint(PPO)
                If PPR.Status = PromptStatus.OK Then
                    Dim PPQ As New PromptPointOptions(vbCrLf & "DS> Second Break Point:")
                    Dim PPS As PromptPointResult = ActEdt.GetPoint(PPQ)
                    If PPS.Status = PromptStatus.OK Then
                        ' Any exception here is reported, and the transaction is abandoned without
                        ' committing the work done before it.
                        Try
                            ' The table names are read before the split because the original
                            ' object is erased afterwards.
                            Dim TBLS As List(Of String) = EntityData.TableList(PSR.ObjectId)
                            ' Passing False means the picks are projected onto the curve itself
                            ' and not onto its extension. For example, picks at (3,1) and (7,-1)
                            ' on a line from (0,0) to (10,0) give split points (3,0) and (7,0).
                            Dim P1 As Point3d = CRV.GetClosestPointTo(PPR.Value, False)
                            Dim P2 As Point3d = CRV.GetClosestPointTo(PPS.Value, False)
                            Dim PTC As New Point3dCollection
                            PTC.Add(P1)
                            ' When both picks project to the same point, only one split point is
                            ' passed, so the curve is cut in one place. Two different points cut a
                            ' line into three pieces, and the piece between the points is kept.
                            If Not P1.Equals(P2) Then
                                PTC.Add(P2)
                            End If
                            Dim OBJS As DBObjectCollection = CRV.GetSplitCurves(PTC)
                            If OBJS.Count > 0 Then
                                For Each O As DBObject In OBJS
                                    ' Each piece has no ObjectId until it is appended, so the data
                                    ' copy has to come after AppendEntity.
                                    MS.AppendEntity(O)
                                    TR.AddNewlyCreatedDBObject(O, True)
                                    For Each TBL As String In TBLS
                                        ' Values are read again from the original for each piece
                                        ' and table, because the original stays readable until it
                                        ' is erased.
                                        Dim D As Dictionary(Of String, String) = EntityData.GetDataDict(PSR.ObjectId, TBL)
                                        EntityData.SetDataDict(O.ObjectId, TBL, D)
                                    Next
                                Next
                            End If
                            CRV.Erase()
                            CRV.Dispose()
                        Catch ex As Exception
                            EchoString(ActEdt, "DS> Error: " & ex.Message, True)
                            Exit Sub
                        End Try
                    End If
                End If
            End If
            ' The commit runs on every path but an error, including when the object is not a curve.
            TR.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Lets the user pick one drawing table, choose a target format different from its own, and
    ''' rewrite its data in that format under the same name, removing the source if asked. Names
    ''' carry a three-character prefix such as "OD¦", and the name proper follows it.
    ''' </summary>
    Public Sub Convert()
        SetCommandHelp(ActEdt, "")
        Dim DMX As New List(Of String)
        Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Passing ObjectId.Null asks for the drawing-wide list of table names, each with its
            ' format prefix.
            DMX = EntityData.TableList(ObjectId.Null)
            Dim PDX As List(Of String) = PointUdpGetList()
            If PDX.Count > 0 Then
                For Each K As String In PDX
                    ' Civil 3D point classifications are not returned by TableList, so they are
                    ' added here under the "PU¦" prefix to share the same pick list.
                    DMX.Add("PU¦" & K)
                Next
            End If
            If DMX.Count > 0 Then
                DMX.Sort()
                Dim PIR As PromptIntegerResult = ListSelect(ActEdt, DMX, "Enter Choice")
                If PIR.Status = PromptStatus.OK Then
                    ' ListSelect returns a 1-based choice, so 1 selects the first name of the
                    ' sorted list.
                    Dim StrSrc As String = DMX(PIR.Value - 1)
                    Dim PKO As New PromptKeywordOptions(vbCrLf & "DS> Convert Table to Format:")
                    ' Each source format is offered only the two formats it is not already in. For
                    ' example, an "XD¦" table can go to Objdata or Propset.
                    If StrSrc.StartsWith("OD¦") Then
                        PKO.Keywords.Add("Extdata")
                        PKO.Keywords.Add("Propset")
                    ElseIf StrSrc.StartsWith("PS¦") Then
                        PKO.Keywords.Add("Extdata")
                        PKO.Keywords.Add("Objdata")
                    ElseIf StrSrc.StartsWith("PU¦") Then
                        PKO.Keywords.Add("Objdata")
                        PKO.Keywords.Add("Propset")
                    ElseIf StrSrc.StartsWith("XD¦") Then
                        PKO.Keywords.Add("Objdata")
                        PKO.Keywords.Add("Propset")
                    End If
                    Dim PKR As PromptResult = ActEdt.GetKeywords(PKO)
                    If PKR.Status = PromptStatus.OK Then
                        EchoString(ActEdt, vbCrLf, True)
                        Dim StrTrg As String = ""
                        Select Case PKR.StringResult
                            ' Substring(3) strips the three-character prefix. For example,
                            ' "PU¦Survey" converted to Objdata gives the target "OD¦Survey".
                            Case "Extdata" : StrTrg = "XD¦" & StrSrc.Substring(3)
                            Case "Objdata" : StrTrg = "OD¦" & StrSrc.Substring(3)
                            Case "Propset" : StrTrg = "PS¦" & StrSrc.Substring(3)
                        End Select
                        ' Conversion goes ahead only when no table of the target format already
                        ' has that name, so existing data is never merged or overwritten.
                        If Not DMX.Contains(StrTrg) Then
                            Dim PKI As New PromptKeywordOptions(vbCrLf & "DS> Delete Existing Table & Data: ")
                            PKI.Keywords.Add("Yes")
                            PKI.Keywords.Add("No")
                            PKI.AllowNone = True
                            PKI.Keywords.Default = "Yes"
                            Dim PKS As PromptResult = ActEdt.GetKeywords(PKI)
                            If PKS.Status = PromptStatus.OK Then
                                ' Point classification data does not come through EntityData, so
                                ' it is read into a DataSet by PointUdpGetData, and the table is
                                ' looked up there by the classification name.
                                If StrSrc.StartsWith("PU¦") Then
                                    Dim PPZ As DataSet = PointUdpGetData()
                                    Dim STR As String = StrSrc.Substring(3)
                                    Dim TBL As DataTable = PPZ.Tables.Item(STR)
                                    ' The source is removed only after the target table has been
                                    ' written, so a failed write leaves the source in place.
                                    If EntityData.SetDataTable(StrTrg, TBL) Then
                                        If PKS.StringResult = "Yes" Then
                                            ' PointUdpRemove returns False when the classification
                                            ' is missing or removing it throws.
                                            If PointUdpRemove(StrSrc.Substring(3)) = False Then
                                                EchoString(ActEdt, "DS> Unable to Remove PointUDP [" & StrSrc & "], In Use (Labels?)", True)
                                            End If
                                        End If
                                    Else
                                        EchoString(ActEdt, "DS> Error: Unable to Set Target Data, Conversion Failed !!!", True)
                                    End If
                                Else
                                    Dim OIX As List(Of ObjectId) = EntityData.GetObjectIds(StrSrc)
                                    ' The table is built from exactly the objects that carry the
                                    ' source table. Those same ids are used below to strip the
                                    ' source from each object.
                                    Dim TBL As DataTable = EntityData.GetDataTable(StrSrc, OIX, False)
                                    ' A table name that GenStrings.IsValid rejects is treated as
                                    ' failure to read the source.
                                    If GenStrings.IsValid(TBL.TableName) Then
                                        If EntityData.SetDataTable(StrTrg, TBL) Then
                                            If PKS.StringResult = "Yes" Then
                                                For Each OID As ObjectId In OIX
                                                    EntityData.TableRemove(StrSrc, OID)
                                                Next
                                                ' Once every object has lost its copy, the call with
                                                ' ObjectId.Null removes the table itself from the
                                                ' drawing.
                                                EntityData.TableRemove(StrSrc, ObjectId.Null)
                                            End If
                                        Else
                                            EchoString(ActEdt, "DS> Error: Unable to Set Target Data, Conversion Failed !!!", True)
                                        End If
                                    Else
                                        EchoString(ActEdt, "DS> Error: Unable to Get Source Data, Conversion Failed !!!", True)
                                    End If
                                End If
                            End If
                        Else
                            EchoString(ActEdt, "DS> Target Table [" & StrTrg.Substring(3) & "] Already Exists !!!", True)
                        End If
                    End If
                End If
            Else
                EchoString(ActEdt, "DS> No Data Tables Found in Drawing !!!", True)
            End If
            TR.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Removes every UDP from the named point classification, then the classification itself. It
    ''' returns True only if all of that finished without an exception. A name not in the collection
    ''' returns False without any change.
    ''' </summary>
    Private Function PointUdpRemove(ByVal ClsNam As String) As Object
        Dim WkFlg As Boolean = False
        Dim UDS As UDPClassificationCollection = UDPClassificationCollection.GetPointUDPClassifications(ActDbs)
        If UDS.Contains(ClsNam) Then
            ' Any exception leaves WkFlg False, so the caller can report the classification as
            ' still in use.
            Try
                For Each UDX As UDPClassification In UDS
                    If UDX.Name = ClsNam Then
                        For Each UDP As UDP In UDX.UDPs
                            UDX.RemoveUDP(UDP)
                        Next
                    End If
                Next
                UDS.Remove(ClsNam)
                WkFlg = True
            Catch ex As Exception
            End Try
        End If
        Return WkFlg
    End Function

    ''' <summary>
    ''' Collects the name of each point classification in the drawing, in collection order. The list
    ''' is empty when there are none.
    ''' </summary>
    Private Function PointUdpGetList() As List(Of String)
        Dim WkLst As New List(Of String)
        Dim Point_UDP_Classifications As UDPClassificationCollection = UDPClassificationCollection.GetPointUDPClassifications(ActDbs)
        If Point_UDP_Classifications.Count > 0 Then
            For Each Point_UDP_Classification As UDPClassification In Point_UDP_Classifications
                WkLst.Add(Point_UDP_Classification.Name)
            Next
        End If
        Return WkLst
    End Function

    ''' <summary>
    ''' Builds one DataTable per point classification that has at least one UDP, with a row for
    ''' every cogo point in the document. The DataSet is named after the drawing with ".dwg"
    ''' removed.
    ''' </summary>
    Private Function PointUdpGetData() As DataSet
        Dim DSet1 As New DataSet(DwgName(ActEdt).Replace(".dwg", ""))
        'All point UDP classifications and their associated UDPs are stored in the PointUDPClassificationCollection
        Dim Point_UDP_Classifications As UDPClassificationCollection = UDPClassificationCollection.GetPointUDPClassifications(ActDbs)
        If Point_UDP_Classifications.Count > 0 Then
            For Each Point_UDP_Classification As UDPClassification In Point_UDP_Classifications
                If Point_UDP_Classification.UDPs.Count > 0 Then
                    ' The table name equals the classification name, so Convert can find it
                    ' through Tables.Item.
                    Dim DTab As New DataTable(Point_UDP_Classification.Name)
                    ' The Handle column gives each row a key back to its point.
                    DTab.Columns.Add("Handle", GetType(System.String))
                    For Each udp As Autodesk.Civil.DatabaseServices.UDP In Point_UDP_Classification.UDPs
                        ' Only UDPs in use get a column. The value loop below makes the same
                        ' check, so every value it writes has a matching column.
                        If udp.IsInUsed Then
                            If TypeOf udp Is UDPBoolean Then
                                DTab.Columns.Add(udp.Name, GetType(System.Boolean))
                            ElseIf TypeOf udp Is UDPDouble Then
                                DTab.Columns.Add(udp.Name, GetType(System.Double))
                            ElseIf TypeOf udp Is UDPInteger Then
                                DTab.Columns.Add(udp.Name, GetType(System.Int32))
                            ElseIf TypeOf udp Is UDPString Then
                                DTab.Columns.Add(udp.Name, GetType(System.String))
                            ElseIf TypeOf udp Is UDPEnumeration Then
                                ' Enumeration values are held as text, the same as string UDPs.
                                DTab.Columns.Add(udp.Name, GetType(System.String))
                            End If
                        End If
                    Next
                    'Read the UDP value for all Cogo Points that use the UDP classification and its UDPs
                    For Each Point_ID As ObjectId In ApplicationServices.CivilApplication.ActiveDocument.CogoPoints
                        Dim oCogoPoint As CogoPoint = Point_ID.GetObject(OpenMode.ForRead)
                        Dim CoPtRow As DataRow = DTab.Rows.Add()
                        ' The handle is written as uppercase hexadecimal, for example a handle
                        ' value of 4779 becomes "12AB".
                        CoPtRow.Item("Handle") = Point_ID.Handle.Value.ToString("X")
                        For Each Point_UDP As Autodesk.Civil.DatabaseServices.UDP In Point_UDP_Classification.UDPs
                            If Point_UDP.IsInUsed Then
                                If TypeOf Point_UDP Is UDPBoolean Then
                                    Dim Point_UDP_Bln As UDPBoolean = Point_UDP
                                    CoPtRow.Item(Point_UDP.Name) = oCogoPoint.GetUDPValue(Point_UDP_Bln)
                                ElseIf TypeOf Point_UDP Is UDPDouble Then
                                    Dim Point_UDP_Dbl As UDPDouble = Point_UDP
                                    CoPtRow.Item(Point_UDP.Name) = oCogoPoint.GetUDPValue(Point_UDP_Dbl)
                                ElseIf TypeOf Point_UDP Is UDPInteger Then
                                    Dim Point_UDP_Int As UDPInteger = Point_UDP
                                    CoPtRow.Item(Point_UDP.Name) = oCogoPoint.GetUDPValue(Point_UDP_Int)
                                ElseIf TypeOf Point_UDP Is UDPString Then
                                    Dim Point_UDP_Str As Autodesk.Civil.DatabaseServices.UDPString = Point_UDP
                                    CoPtRow.Item(Point_UDP.Name) = oCogoPoint.GetUDPValue(Point_UDP_Str)
                                ElseIf TypeOf Point_UDP Is UDPEnumeration Then
                                    Dim Point_UDP_Enm As UDPEnumeration = Point_UDP
                                    CoPtRow.Item(Point_UDP.Name) = oCogoPoint.GetUDPValue(Point_UDP_Enm)
                                End If
                            End If
                        Next 'Point_UDP
                    Next 'Point_ID
                    ' The table joins the DataSet only once it is filled. A classification without
                    ' UDPs adds no table at all.
                    DSet1.Tables.Add(DTab)
                End If
            Next 'Point_UDP_Classification
        End If
        Return DSet1
    End Function

    ''' <summary>
    ''' Copies the data tables of one picked source object onto each object of a later selection
    ''' set.
    ''' </summary>
    Public Sub Copy()
        SetCommandHelp(ActEdt, "")
        Dim PSO As New PromptEntityOptions(vbLf & "DS> Select Source Object:")
        Dim PSR As PromptEntityResult = ActEdt.GetEntity(PSO)
        If PSR.Status <> PromptStatus.OK Then Exit Sub
        ActEdt.WriteMessage(vbLf & "DS> Select Target Objects ...")
        Dim FIX As New List(Of TypedValue)
        ' A start filter of "*" lets objects of any type be selected.
        FIX.Add(New TypedValue(DxfCode.Start, "*"))
        Dim SSF As New SelectionFilter(FIX.ToArray())
        Dim PSS As PromptSelectionResult = ActEdt.GetSelection(SSF)
        If PSS.Status <> PromptStatus.OK Then Exit Sub
        Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each OID As ObjectId In PSS.Value.GetObjectIds
                ' All copies run inside one transaction, so they are committed together.
                EntityData.CopyData(PSR.ObjectId, OID)
            Next
            TR.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' For each selected object, either removes its data tables or keeps the tables and blanks
    ''' every value, as the user chooses.
    ''' </summary>
    Public Sub Delete()
        SetCommandHelp(ActEdt, "")
        Dim CmdStr As String = "EntDatDel"
        ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
        Dim FIX As New List(Of TypedValue)
        FIX.Add(New TypedValue(DxfCode.Start, "*"))
        Dim SSF As New SelectionFilter(FIX.ToArray())
        Dim PSS As PromptSelectionResult = ActEdt.GetSelection(SSF)
        If PSS.Status <> PromptStatus.OK Then Exit Sub
        Dim PKO As New PromptKeywordOptions(vbCrLf & "DS> Remove Field Names:")
        PKO.Keywords.Add("Yes")
        PKO.Keywords.Add("No")
        ' The previous answer is kept in the registry and offered as the default, falling back to
        ' "No" the first time.
        PKO.Keywords.Default = GenRegistry.RegGetValue("C3DTools", CmdStr, "RemFld", "No")
        Dim PKR As PromptResult = ActEdt.GetKeywords(PKO)
        If PKR.Status <> PromptStatus.OK Then Exit Sub
        Dim ObjCnt As Integer = 0
        ' The answer is saved only after a valid reply, so a cancel leaves the stored default
        ' unchanged.
        GenRegistry.RegPutValue("C3DTools", CmdStr, "RemFld", PKR.StringResult)
        Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each OID As ObjectId In PSS.Value.GetObjectIds
                Dim TBLS As List(Of String) = EntityData.TableList(OID)
                For Each TBL As String In TBLS
                    Dim EDAT As Dictionary(Of String, String) = EntityData.GetDataDict(OID, TBL)
                    If PKR.StringResult = "Yes" Then
                        EntityData.TableRemove(TBL, OID)
                    ElseIf PKR.StringResult = "No" Then
                        ' Keeping the keys with empty values keeps the table and its field names
                        ' on the object while clearing its data.
                        Dim NEW_DCT As New Dictionary(Of String, String)
                        For Each KEY As KeyValuePair(Of String, String) In EDAT
                            NEW_DCT.Add(KEY.Key, "")
                        Next
                        EntityData.SetDataDict(OID, TBL, NEW_DCT)
                    End If
                    ' The count goes up once per table processed, so an object with two tables
                    ' adds two to the reported total.
                    ObjCnt = ObjCnt + 1
                Next
            Next
            TR.Commit()
        End Using
        EchoString(ActEdt, "DS> Object data modified on " & ObjCnt.ToString & " objects.", True)
    End Sub

    ''' <summary>
    ''' Sets the elevation of each selected object from a numeric field the user picks. Fields come
    ''' only from the first table in the drawing's table list.
    ''' </summary>
    Public Sub Elevate()
        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
        Dim FIX As New List(Of TypedValue)
        FIX.Add(New TypedValue(DxfCode.Start, "*"))
        Dim SSF As New SelectionFilter(FIX.ToArray())
        Dim PSS As PromptSelectionResult = ActEdt.GetSelection(SSF)
        If PSS.Status <> PromptStatus.OK Then Exit Sub
        Dim Tot As Integer = 0
        Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim TBLS As List(Of String) = EntityData.TableList(ObjectId.Null)
            ' Leaving here ends the Using block without a commit; nothing has been changed by
            ' then.
            If TBLS.Count = 0 Then
                EchoString(ActEdt, "DS> No Data Tables Found in Drawing !!!", True)
                Exit Sub
            End If
            ' Item(0) fixes the table for both the field list and the value lookup below, so
            ' fields of other tables are never offered.
            Dim FLDS As List(Of DataColumn) = EntityData.FieldList(TBLS.Item(0))
            Dim WORK As List(Of String) = GenDataTable.Names(FLDS)
            WORK.Sort()
            Dim PIR As PromptIntegerResult = ListSelect(ActEdt, WORK, "Enter Choice")
            If PIR.Status <> PromptStatus.OK Then Exit Sub
            Dim STR As String = WORK(PIR.Value - 1)
            For Each OID As ObjectId In PSS.Value.GetObjectIds
                Dim ENT As Autodesk.AutoCAD.DatabaseServices.Entity = OID.GetObject(OpenMode.ForWrite)
                Dim EDT As Dictionary(Of String, String) = EntityData.GetDataDict(OID, TBLS.Item(0))

                ' Objects without the chosen field, or without the table, are skipped and not
                ' counted.
                If EDT.ContainsKey(STR) Then
                    Dim TMP As String = EDT.Item(STR)
                    Dim ELV As Double = GenStrings.ToDouble(TMP)
                    SupExtEntity.SetElevation(ENT, ELV)
                    Tot = Tot + 1
                End If
            Next
            TR.Commit()
            If Tot > 0 Then
                EchoString(ActEdt, "DS> Total of (" & Tot & ") Objects Elevated.", True)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Explodes each selected object, appends the resulting pieces to model space with the
    ''' original's data copied onto them, and erases the original.
    ''' </summary>
    Public Sub Explode()
        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf & "DS> Select Objects to Explode ...")
        Dim FIX As New List(Of TypedValue)
        FIX.Add(New TypedValue(DxfCode.Start, "*"))
        Dim SSF As New SelectionFilter(FIX.ToArray())
        Dim PSS As PromptSelectionResult = ActEdt.GetSelection(SSF)
        If PSS.Status <> PromptStatus.OK Then Exit Sub
        Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each OID As ObjectId In PSS.Value.GetObjectIds
                Dim ENT As Autodesk.AutoCAD.DatabaseServices.Entity = OID.GetObject(OpenMode.ForWrite)
                ' Table names are read before exploding, while the original still holds its data.
                Dim TBLS As List(Of String) = EntityData.TableList(OID)
                ' An object that fails to explode throws into an empty handler, so it is skipped
                ' silently and the rest of the selection still runs.
                Try
                    Dim OBJS As New DBObjectCollection
                    ENT.Explode(OBJS)
                    If OBJS.Count > 0 Then
                        For Each O As DBObject In OBJS
                            ' A piece has to be appended and registered with the transaction
                            ' before it has an ObjectId to copy data onto.
                            MS.AppendEntity(O)
                            TR.AddNewlyCreatedDBObject(O, True)
                            For Each TBL As String In TBLS
                                Dim D As Dictionary(Of String, String) = EntityData.GetDataDict(OID, TBL)
                                EntityData.CopyData(OID, O.ObjectId)
                            Next
                        Next
                        ' The original is erased only when the explode produced pieces, so an
                        ' object that yields nothing keeps its data.
                        ENT.Erase()
                    End If
                Catch ex As Exception
                End Try
            Next
            TR.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Selects every object that has a field whose name matches a pattern and whose value contains
    ''' a given text.
    ''' </summary>
    Public Sub FindValue()
        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf & "DS> Select Objects to Evaluate ...")
        Dim FIX As New List(Of TypedValue)
        FIX.Add(New TypedValue(DxfCode.Start, "*"))
        Dim SSF As New SelectionFilter(FIX.ToArray())
        Dim PSS As PromptSelectionResult = ActEdt.GetSelection(SSF)
        If PSS.Status <> PromptStatus.OK Then Exit Sub
        Dim PSO As New PromptStringOptions(vbCrLf & "DS> Field Name: ")
        ' The field name is matched with the VB Like operator, so the default "*" matches every
        ' field, and ? and # wildcards also work.
        PSO.DefaultValue = "*"
        Dim PSR As PromptResult = ActEdt.GetString(PSO)
        If PSR.Status <> PromptStatus.OK Then Exit Sub
        Dim PQO As New PromptStringOptions(vbCrLf & "DS> Field Value: ")
        ' AllowSpaces lets the searched value contain spaces instead of the space key ending the
        ' input.
        PQO.AllowSpaces = True
        Dim PQR As PromptResult = ActEdt.GetString(PQO)
        If PQR.Status <> PromptStatus.OK Then Exit Sub
        Dim ObjLst As New List(Of ObjectId)
        Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each OID As ObjectId In PSS.Value.GetObjectIds
                Dim TBLS As List(Of String) = EntityData.TableList(OID)
                For Each TBL As String In TBLS
                    Dim EDT As Dictionary(Of String, String) = EntityData.GetDataDict(OID, TBL)
                    If EDT.Count > 0 Then
                        For Each KPV As KeyValuePair(Of String, String) In EDT
                            Dim KEY As String = KPV.Key
                            Dim FLD As String = KPV.Value
                            If KEY Like PSR.StringResult Then
                                ' Both sides are uppercased, so "abc" finds "ABC". An empty search
                                ' text matches every value, because every string contains the
                                ' empty string.
                                If FLD.ToUpper.Contains(PQR.StringResult.ToUpper) Then
                                    ' An object is added only once, however many of its fields
                                    ' match, so the reported total counts distinct objects.
                                    If Not ObjLst.Contains(OID) Then ObjLst.Add(OID)
                                End If
                            End If
                        Next
                    End If
                Next
            Next
            TR.Commit()
        End Using
        If ObjLst.Count > 0 Then
            ' The matches become the current selection once the transaction has closed.
            SetSelection(ActEdt, ObjLst)
            EchoString(ActEdt, "DS> Total of (" & ObjLst.Count & ") Figures Selected", True)
        Else
            EchoString(ActEdt, "DS> No Qualifying Figures Found !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Highlights each selected object according to whether it carries data and unhighlights the
    ''' others, then reports how many qualified.
    ''' </summary>
    Public Sub Highlight()
        SetCommandHelp(ActEdt, "")
        Dim PKO As New PromptKeywordOptions(vbCrLf & "DS> Highlight Objects with Entity Data:")
        PKO.Keywords.Add("Absent")
        PKO.Keywords.Add("Present")
        PKO.Keywords.Default = "Present"
        Dim PKR As PromptResult = ActEdt.GetKeywords(PKO)
        If PKR.Status = PromptStatus.OK Then
            SetCommandHelp(ActEdt, "")
            ActEdt.WriteMessage(vbLf & "DS> Select Objects to Evaluate ...")
            Dim FIX As New List(Of TypedValue)
            FIX.Add(New TypedValue(DxfCode.Start, "*"))
            Dim SSF As New SelectionFilter(FIX.ToArray())
            Dim PSS As PromptSelectionResult = ActEdt.GetSelection(SSF)
            If PSS.Status <> PromptStatus.OK Then Exit Sub
            Dim QualCount As Integer = 0
            Using TR As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each ID As ObjectId In PSS.Value.GetObjectIds
                    ' The flag starts True for Absent and False for Present, so an object with no
                    ' tables, or only empty ones, qualifies for Absent and not for Present.
                    Dim QualFlag As Boolean = (PKR.StringResult = "Absent")
                    Dim TBLS As List(Of String) = EntityData.TableList(ID)
                    For Each TBL As String In TBLS
                        Dim EDT As Dictionary(Of String, String) = EntityData.GetDataDict(ID, TBL)
                        ' Only a table with at least one field can change the flag. For Present
                        ' such a table sets it True, and for Absent it sets it False.
                        If EDT.Count > 0 Then
                            Select Case PKR.StringResult
                                Case "Absent"
                                    QualFlag = IIf(EDT.Count = 0, True, False)
                                Case "Present"
                                    QualFlag = IIf(EDT.Count > 0, True, False)
                            End Select
                        End If
                    Next
                    ' Highlight and Unhighlight change only how the object is shown on screen, not
                    ' the object's stored data.
                    Dim ENT As Autodesk.AutoCAD.DatabaseServices.Entity = ID.GetObject(OpenMode.ForWrite)
                    If QualFlag Then
                        ENT.Highlight()
                    Else
                        ENT.Unhighlight()
                    End If
                    ' IIf returns an Object, so the count adds 1 for a qualifying object and 0
                    ' otherwise through late-bound addition.
                    QualCount = QualCount + IIf(QualFlag, 1, 0)
                Next
                TR.Commit()
            End Using
            EchoString(ActEdt, "DS> " & QualCount.ToString & " Qualifying Objects Found.", True)
        End If
    End Sub

End Module
