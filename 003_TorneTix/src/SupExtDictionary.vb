' Extension methods for dictionaries: listing keys, fetching an entry by position, renaming keys,
' copying sorted dictionaries into plain dictionaries or value lists, and saving string
' dictionaries to comma-separated or header-plus-line-pair text files and loading them back. The
' readers add only keys not already present, so entries already in the dictionary, and earlier
' lines in the file, win over later ones. The writers replace the whole file, but only when the
' dictionary has entries.
Imports System.IO
Imports System.Text
Imports System.Collections.Generic
Imports System.Runtime.CompilerServices

Imports Autodesk.AutoCAD.DatabaseServices

Imports DotNetSupp

Imports ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId

Imports ObjectIdCollection = Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection


Public Module SupExtDictionary

#Region "Dictionary Lists"

    ''' <summary>
    ''' Keys are copied into a new array in the dictionary's enumeration order, so the dictionary
    ''' can be changed while the copy is walked.
    ''' </summary>
    <Extension> Public Function KeyArray(PrcDic As IDictionary) As String()
        Return New List(Of String)(PrcDic.Keys).ToArray
    End Function

    ''' <summary>
    ''' Returns a separate list of the keys. ClearValues relies on this so it can assign values
    ''' while iterating.
    ''' </summary>
    <Extension> Public Function KeyList(PrcDic As IDictionary) As List(Of String)
        Return New List(Of String)(PrcDic.Keys)
    End Function

#End Region

#Region "Dictionary Record"

    ''' <summary>
    ''' Calls MoveNext IndVal + 1 times, so Current is the entry at zero-based position IndVal. For
    ''' example, IndVal 2 moves three times to reach the third entry. Position follows the
    ''' dictionary's own enumeration order.
    ''' </summary>
    <Extension> Public Function Record(PrcDic As IDictionary, IndVal As Integer) As Object
        Dim PrcEnu = PrcDic.GetEnumerator
        For i = 0 To IndVal : PrcEnu.MoveNext() : Next
        Return PrcEnu.Current
    End Function

#End Region

#Region "Sorted Values to a List"

    ''' <summary>
    ''' Returns True only when OldKey exists and NewKey does not; in every other case the dictionary
    ''' is left unchanged. Renaming a key to itself returns False because NewKey is already present.
    ''' </summary>
    <Extension> Public Function Rename(PrcDic As IDictionary, _
                                       OldKey As String, NewKey As String) As Boolean
        Rename = False
        If PrcDic.Contains(OldKey) Then
            If Not PrcDic.Contains(NewKey) Then
                ' The value is copied under the new key before the old key is removed, so it is
                ' still readable at this point.
                PrcDic.Add(NewKey, PrcDic.Item(OldKey))
                PrcDic.Remove(OldKey)
                Rename = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Values come out in ascending key order, so keys 3, 1, 2 yield the values of 1, 2 and 3 in
    ''' that order.
    ''' </summary>
    <Extension> Public Function ToList(PrcDic As SortedDictionary(Of Integer, ObjectId)) As List(Of ObjectId)
        ToList = New List(Of ObjectId)
        For Each ObjVal In PrcDic : ToList.Add(ObjVal.Value) : Next
    End Function

    <Extension> Public Function ToDictionary(PrcDic As SortedDictionary(Of String, ObjectId)) As Dictionary(Of String, ObjectId)
        ToDictionary = New Dictionary(Of String, ObjectId)
        For Each ObjVal In PrcDic : ToDictionary.Add(ObjVal.Key, ObjVal.Value) : Next
    End Function

    <Extension> Public Function ToList(PrcDic As Dictionary(Of String, ObjectId)) As List(Of ObjectId)
        ToList = New List(Of ObjectId)
        For Each ObjVal In PrcDic : ToList.Add(ObjVal.Value) : Next
    End Function

#End Region

#Region "Original Dic(IO): Files"

    ''' <summary>
    ''' Iterates over the KeyList copy, because assigning through the indexer while enumerating the
    ''' dictionary itself would invalidate the enumerator.
    ''' </summary>
    <Extension> Public Sub ClearValues(PrcDic As Dictionary(Of String, String))
        For Each ElmStr In PrcDic.KeyList : PrcDic(ElmStr) = "" : Next
    End Sub

    <Extension> Public Function ToDictionary(PrcDic As SortedDictionary(Of String, String)) As Dictionary(Of String, String)
        ToDictionary = New Dictionary(Of String, String)
        For Each ObjVal In PrcDic : ToDictionary.Add(ObjVal.Key, ObjVal.Value) : Next
    End Function

    ''' <summary>
    ''' Each line is split on commas: the first field is the key, the second is the value, and any
    ''' further fields are ignored. Lines without a comma are skipped. With ConUpp, both keys and
    ''' values are upper-cased. A missing file leaves the dictionary unchanged.
    ''' </summary>
    <Extension> Public Sub ReadCsvFile(PrcDic As Dictionary(Of String, String), _
                                       FilNam As String, Optional ConUpp As Boolean = False)
        If File.Exists(FilNam) Then
            Using Reader As New StreamReader(FilNam, Encoding.Default)
                While (Reader.Peek >= 0)
                    Const FilDel = ","
                    Dim ElmStr As New List(Of String)
                    If ConUpp Then
                        ElmStr.AddRange(Reader.ReadLine.ToUpper.Split(FilDel))
                    Else : ElmStr.AddRange(Reader.ReadLine.Split(FilDel))
                    End If : If ElmStr.Count > 1 AndAlso Not PrcDic.ContainsKey(ElmStr(0)) Then PrcDic.Add(ElmStr(0), ElmStr(1))
                End While : Reader.Close()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Reads nothing unless the first line equals ReqHdr, ignoring case. After that, lines are
    ''' taken in pairs as key then value. If the file ends after a key line, ReadLine returns
    ''' Nothing and that key's value is Nothing.
    ''' </summary>
    <Extension> Public Sub ReadIniFile(PrcDic As Dictionary(Of String, String), _
                                       FilNam As String, ReqHdr As String)
        If File.Exists(FilNam) Then
            Using Reader As New StreamReader(FilNam, Encoding.Default)
                If Not Reader.EndOfStream AndAlso Reader.ReadLine.ToUpper.Equals(ReqHdr.ToUpper) Then
                    Do Until Reader.EndOfStream : Dim StrKey = Reader.ReadLine, StrVal = Reader.ReadLine
                        If Not PrcDic.ContainsKey(StrKey) Then PrcDic.Add(StrKey, StrVal)
                    Loop
                End If : Reader.Close()
            End Using
        End If
    End Sub

#End Region

#Region "Original Dic(IO): GetSet"

    ''' <summary>
    ''' Values become keys and keys become values. A duplicate value makes SwpDic.Add throw before
    ''' PrcDic is cleared, so PrcDic is then left as it was. The same dictionary instance is
    ''' refilled, so other references to it see the swapped contents.
    ''' </summary>
    <Extension> Public Sub SwapColumns(ByRef PrcDic As Dictionary(Of String, String))
        Dim SwpDic As New Dictionary(Of String, String)
        For Each ElmVal In PrcDic : SwpDic.Add(ElmVal.Value, ElmVal.Key) : Next
        PrcDic.Clear() : For Each ElmRec In SwpDic : PrcDic.Add(ElmRec.Key, ElmRec.Value) : Next
        SwpDic.Clear()
    End Sub

    ''' <summary>
    ''' Returns DefRet, an empty string by default, when FndKey is absent.
    ''' </summary>
    <Extension> Public Function TryGetValue(PrcDic As Dictionary(Of String, String), _
                                            FndKey As String, Optional DefRet As String = "") As String
        TryGetValue = DefRet
        If PrcDic.ContainsKey(FndKey) Then TryGetValue = PrcDic(FndKey)
    End Function

    ''' <summary>
    ''' Adds the key if it is absent, otherwise overwrites its value. KeyNam and SetVal are Object
    ''' and are converted to String on use.
    ''' </summary>
    <Extension> Public Sub TrySetValue(PrcDic As Dictionary(Of String, String), _
                                       KeyNam As Object, SetVal As Object)
        If Not PrcDic.ContainsKey(KeyNam) Then
            PrcDic.Add(KeyNam, SetVal)
        Else : PrcDic(KeyNam) = SetVal
        End If
    End Sub

    ''' <summary>
    ''' An empty dictionary leaves any existing file untouched. Otherwise the file is rewritten with
    ''' one "key,value" line per entry, the format ReadCsvFile reads.
    ''' </summary>
    <Extension> Public Sub WriteCsvFile(PrcDic As Dictionary(Of String, String), _
                                        FilNam As String)
        If PrcDic.Count > 0 Then
            File.Delete(FilNam)
            Using Driver As New StreamWriter(FilNam, False, Encoding.Default)
                For Each HomVal In PrcDic
                    Driver.WriteLine(String.Format("{0},{1}", HomVal.Key, HomVal.Value))
                Next : Driver.Close()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The header is written only when GenStrings.IsValid accepts it. The key and value of each
    ''' entry then go on alternating lines, matching the pairs that ReadIniFile expects after its
    ''' header.
    ''' </summary>
    <Extension> Public Sub WriteIniFile(PrcDic As Dictionary(Of String, String), _
                                        FilNam As String, ReqHdr As String)
        If PrcDic.Count > 0 Then
            File.Delete(FilNam)
            Using Driver As New StreamWriter(FilNam, False, Encoding.Default)
                If GenStrings.IsValid(ReqHdr) Then Driver.WriteLine(ReqHdr)
                For Each HomVal In PrcDic : Driver.WriteLine(HomVal.Key)
                    Driver.WriteLine(HomVal.Value)
                Next : Driver.Close()
            End Using
        End If
    End Sub

#End Region

#Region "New Dic(IO): GetSet"

    ''' <summary>
    ''' Returns DefRet, Nothing by default, when FndKey is absent.
    ''' </summary>
    <Extension> Public Function TryGetValue(PrcDic As Dictionary(Of String, Object), _
                                            FndKey As String, Optional DefRet As Object = Nothing) As Object
        ' The stored value is returned as it is, without conversion.
        Dim RetStr As Object = DefRet
        If PrcDic.ContainsKey(FndKey) Then RetStr = PrcDic(FndKey)
        Return RetStr
    End Function

    ''' <summary>
    ''' Adds the key if it is absent, otherwise replaces the stored object.
    ''' </summary>
    <Extension> Public Sub TrySetValue(PrcDic As Dictionary(Of String, Object), _
                                       KeyNam As Object, SetVal As Object)
        If Not PrcDic.ContainsKey(KeyNam) Then
            PrcDic.Add(KeyNam, SetVal)
        Else : PrcDic(KeyNam) = SetVal
        End If
    End Sub

#End Region

End Module
