Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Database Utility 
''' </summary>
Public Module SupExtGroup

    ''' <summary>
    ''' Add ObjectIds in the form of Handles, to a Group Entity
    ''' </summary>
    ''' <param name="GrpObj">Group</param>
    ''' <param name="HndCol">List(Of Long) Handle Collection</param>
    Public Sub AddHandles(ByVal GrpObj As Group, ByVal HndCol As List(Of Long))
        ' Handles are resolved in SupExtDatabase.ActDbs, so they must belong to that database. The
        ' lookup does not create new ids.
        Dim GrpOidCol As New ObjectIdCollection
        For Each tHndValue As Long In HndCol
            Dim ActOid As ObjectId = SupExtDatabase.ActDbs.GetObjectId(False, New Handle(tHndValue), 0)
            GrpOidCol.Add(ActOid)
        Next
        GrpObj.Append(GrpOidCol)
    End Sub

    ''' <summary>
    ''' Add ObjectIds a Group Entity
    ''' </summary>
    ''' <param name="GrpObj">Group</param>
    ''' <param name="OidLst">List(Of ObjectId) Collection</param>
    Public Sub AddObjectIds(ByVal GrpObj As Group, ByVal OidLst As List(Of ObjectId))

        ' Ids already in the group are removed from the caller's own list, which changes it in
        ' place. They are collected first so the list is not altered while it is being enumerated.
        ' If nothing is left, Append is not called.
        Dim FndOidLst As New List(Of ObjectId)
        Dim ActOidLst As New List(Of ObjectId)(GrpObj.GetAllEntityIds)
        '----------------------------------------------------------------------------------
        For Each ActOid As ObjectId In OidLst
            If ActOidLst.Contains(ActOid) Then FndOidLst.Add(ActOid)
        Next
        '----------------------------------------------------------------------------------
        For Each ActOid As ObjectId In FndOidLst
            OidLst.Remove(ActOid)
        Next
        '----------------------------------------------------------------------------------
        If OidLst.Count > 0 Then GrpObj.Append(SupExtObjectId.ToCollection(OidLst))
    End Sub

    ''' <summary>
    ''' Add ObjectIds a Group Entity
    ''' </summary>
    ''' <param name="GrpObj">Group</param>
    ''' <param name="OidCol">ObjectIdCollection Collection</param>
    Public Sub AddObjectIds(ByVal GrpObj As Group, ByVal OidCol As ObjectIdCollection)
        Call AddObjectIds(GrpObj, SupExtObjectId.ToList(OidCol))
    End Sub

    ''' <summary>
    ''' Add ObjectIds a Group Entity
    ''' </summary>
    ''' <param name="GrpObj">Group</param>
    ''' <param name="OidArr">ObjectId Array</param>
    Public Sub AddObjectIds(ByVal GrpObj As Group, ByVal OidArr As ObjectId())
        ' New List copies the array, so the caller's array is never changed by the trimming.
        Call AddObjectIds(GrpObj, New List(Of ObjectId)(OidArr))
    End Sub

    ''' <summary>
    ''' Get the ObjectIds of a Group
    ''' </summary>
    ''' <param name="GrpObj">Group</param>
    ''' <returns>List of ObjectIds</returns>
    <Runtime.CompilerServices.Extension>
    Public Function ObjectIds(ByVal GrpObj As Group) As List(Of ObjectId)
        Dim OidLst As New List(Of ObjectId)
        ' This is a fresh list, so editing it does not change the group's membership.
        OidLst.AddRange(GrpObj.GetAllEntityIds)
        Return OidLst
    End Function

    ''' <summary>
    ''' Select the ObjectIds of a Group
    ''' </summary>
    ''' <param name="GrpObj">Group</param>
    Public Sub SelectObjects(ByVal GrpObj As Group)
        Try
            Dim OidArr As ObjectId() = GrpObj.GetAllEntityIds
            ' A group with no entities leaves the current selection as it is. Errors while
            ' selecting are caught here and not passed on.
            If OidArr.Length > 0 Then SupExtEditor.SetSelection(SupExtEditor.ActEdt, New List(Of ObjectId)(OidArr))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Check whether the named Group is in the Database
    ''' </summary>
    ''' <param name="GrpDic">Active DBDictionary</param>
    ''' <param name="GrpNam">Group Name</param>
    ''' <returns>Condition</returns>
    <Runtime.CompilerServices.Extension>
    Public Function Includes(ByVal GrpDic As DBDictionary, ByVal GrpNam As String) As Boolean
        ' Names are compared case-insensitively. Every dictionary entry is opened as a Group, so
        ' this needs an active transaction.
        Includes = False
        For Each ActDicEntVal As DictionaryEntry In GrpDic
            Dim TmpGrp As Group = ActDicEntVal.Value.GetObject(OpenMode.ForRead)
            If TmpGrp.Name.ToUpper.Equals(GrpNam.ToUpper) Then Return True
        Next
    End Function

    ''' <summary>
    '''  Create a Named Group in the Database Dictionary
    ''' </summary>
    ''' <param name="GrpNam">Group Name</param>
    ''' <param name="GrpDes">Group Description </param>
    ''' <returns>Retained Group</returns>
    Public Function GroupAdd(ByVal GrpNam As String, Optional ByVal GrpDes As String = "") As Group
        Dim Output As Group = Nothing
        ' The group is registered with SupExtEditor.ActTrn. It exists only if that transaction
        ' commits.
        Dim GrpDic As DBDictionary = SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
        '----------------------------------------------------------------------
        Output = New Group(GrpDes, True)
        ' The second constructor argument makes the group selectable. The name is the dictionary
        ' key, and the description is kept separately.
        GrpDic.SetAt(GrpNam, Output)
        SupExtEditor.ActTrn.AddNewlyCreatedDBObject(Output, True)
        '----------------------------------------------------------------------
        Return Output
    End Function

    ''' <summary>
    '''  Create an Anonymous Group in the Database Dictionary
    ''' </summary>
    ''' <param name="GrpDes">Group Description </param>
    ''' <returns>Retained Group</returns>
    Public Function GroupAddAnon(Optional ByVal GrpDes As String = "") As Group
        Dim Output As Group = Nothing
        Dim GrpDic As DBDictionary = SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
        '----------------------------------------------------------------------
        Output = New Group(GrpDes, True)
        ' The key "*" makes the dictionary generate a unique anonymous name, so repeated calls
        ' never collide.
        GrpDic.SetAt("*", Output)
        SupExtEditor.ActTrn.AddNewlyCreatedDBObject(Output, True)
        '----------------------------------------------------------------------
        Return Output
    End Function

    ''' <summary>
    ''' Retrieve a Group given the Name
    ''' </summary>
    ''' <param name="GrpNam">Group Name </param>
    ''' <returns>Retained Group</returns>
    Public Function GroupByName(ByVal GrpNam As String) As Group
        ' This returns the first group whose name matches in any letter case, or Nothing when none
        ' does.
        Dim Output As Group = Nothing
        Dim GrpDic As DBDictionary = SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForRead)
        For Each ActDicEntVal As DictionaryEntry In GrpDic
            Dim TmpGrp As Group = ActDicEntVal.Value.GetObject(OpenMode.ForRead)
            If TmpGrp.Name.ToUpper.Equals(GrpNam.ToUpper) Then
                Output = TmpGrp
                Exit For
            End If
        Next
        Return Output
    End Function

    ''' <summary>
    ''' Obtain the Group Names into the Database
    ''' </summary>
    ''' <returns>List of Group Names</returns>
    Public Function GroupList() As List(Of String)
        ' Anonymous groups are listed too, under their generated names.
        Dim Output As New List(Of String)
        Dim GrpDic As DBDictionary = SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForRead)
        '----------------------------------------------------------------------
        For Each ActDicEntVal As DictionaryEntry In GrpDic
            Dim TmpGrp As Group = ActDicEntVal.Value.GetObject(OpenMode.ForRead)
            Output.Add(TmpGrp.Name)
        Next
        Return Output
    End Function

    ''' <summary>
    ''' Obtain the List of all Group Names including the Entity
    ''' </summary>
    ''' <param name="FndOid">ObjectId of the entity</param>
    ''' <returns>List of Group Names</returns>
    Public Function GroupOwners(ByRef FndOid As ObjectId) As List(Of String)
        Dim Output As New List(Of String)

        ' A group is attached as a persistent reactor on each member, so membership is found
        ' without reading every group's contents.
        Dim ActEnt As Entity = FndOid.GetObject(OpenMode.ForRead)
        Dim GrpDic As DBDictionary = SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForRead)
        '----------------------------------------------------------------------
        For Each ActDicEntKey As DictionaryEntry In GrpDic
            If ActEnt.HasPersistentReactor(ActDicEntKey.Value) Then
                Using TmpGrp As Group = ActDicEntKey.Value.GetObject(OpenMode.ForRead)
                    Output.Add(TmpGrp.Name)
                End Using
            End If
        Next
        '----------------------------------------------------------------------
        Return Output
    End Function

    ''' <summary>
    ''' Obtain the List of all Group ObjectIds including the Entity
    ''' </summary>
    ''' <param name="FndOid">ObjectId of the entity</param>
    ''' <returns>List of Group ObjectIds</returns>
    Public Function GroupOwnerIds(ByRef FndOid As ObjectId) As List(Of ObjectId)
        Dim Output As New List(Of ObjectId)

        Dim ActEnt As Entity = FndOid.GetObject(OpenMode.ForRead)
        Dim GrpDic As DBDictionary = SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForRead)
        '----------------------------------------------------------------------
        For Each ActDicEntKey As DictionaryEntry In GrpDic
            If ActEnt.HasPersistentReactor(ActDicEntKey.Value) Then
                Using TmpGrp As Group = ActDicEntKey.Value.GetObject(OpenMode.ForRead)
                    Output.Add(TmpGrp.ObjectId)
                End Using
            End If
        Next
        '----------------------------------------------------------------------
        Return Output
    End Function

    ''' <summary>
    ''' Delete a Group with all its Entities. From AutoCAD SCR List menu
    ''' </summary>
    ''' <param name="GrpNam">Group Name </param>
    Public Sub GroupPurge(ByVal GrpNam As String)
        ' Only the group object is erased. Its member entities are left in the drawing. The first
        ' case-insensitive match is erased, and no match does nothing.
        Dim GrpDic As DBDictionary = SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForRead)
        For Each ActDicEntVal As DictionaryEntry In GrpDic
            Dim TmpGrp As Group = ActDicEntVal.Value.GetObject(OpenMode.ForRead)
            If TmpGrp.Name.ToUpper.Equals(GrpNam.ToUpper) Then
                TmpGrp.UpgradeOpen()
                TmpGrp.Erase()
                Exit For
            End If
        Next
    End Sub

End Module
