Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' This module has function that extend the ObjectId class.
''' </summary>
''' <remarks></remarks>
Public Module SupExtObjectId

    ''' <summary>
    ''' Define a structure that contains a pair of Objects Id's
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure ObjectIdPair
        Dim Item1 As ObjectId
        Dim Item2 As ObjectId
        Public Sub New(ByVal ValOne As ObjectId, ByVal ValTwo As ObjectId)
            Item1 = ValOne
            Item2 = ValTwo
        End Sub
    End Structure

    ''' <summary>
    ''' Convert an ObjectId to String.
    ''' With round brackets removed.
    ''' </summary>
    ''' <param name="PrcOid">Extends ObjectId.</param>
    ''' <remarks>Changes (1234) to 1234.</remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function AsString(ByVal PrcOid As ObjectId) As String
        ' ObjectId.ToString wraps the number in round brackets, so both are stripped. For example
        ' "(1234)" gives "1234".
        Return PrcOid.ToString.Replace("(", "").Replace(")", "")
    End Function

    ''' <summary>
    ''' Generates a string that represents the Specified object.  
    ''' The Value is based on the Database::HANDSEED variable, the Next available handle number for a drawing.
    ''' </summary>
    ''' <param name="PrcOid">The ObjectId.</param>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function HandleString(ByVal PrcOid As ObjectId) As String
        ' Upper case hex with no leading zeros, so a handle value of 255 gives "FF". ObjHnd2Dec
        ' reads this form back.
        HandleString = PrcOid.Handle.Value.ToString("X")
    End Function

    ''' <summary>
    ''' Converts a ObjectID to a Integer format.
    ''' </summary>
    ''' <param name="PrcOid">The ObjectId.</param>
    ''' <returns>Integer.</returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToInteger(ByVal PrcOid As ObjectId) As Integer
        Return System.Convert.ToInt32(PrcOid)
    End Function

    ''' <summary>
    ''' Creates an array containing a single ObjectId.
    ''' </summary>
    ''' <param name="PrcOid">The ObjectId.</param>
    ''' <returns>ObjectId Array.</returns>
    ''' <remarks>Simply adds {} to the ObjectId.</remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToArray(ByVal PrcOid As ObjectId) As ObjectId()
        Dim RetArr() As ObjectId = {PrcOid}
        Return RetArr
    End Function

    ''' <summary>
    ''' Creates a collection containing a single ObjectId.
    ''' </summary>
    ''' <param name="PrcOid">The ObjectId.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToCollection(ByVal PrcOid As ObjectId) As ObjectIdCollection
        Dim RetCol As New ObjectIdCollection
        RetCol.Add(PrcOid)
        Return RetCol
    End Function

    ''' <summary>
    ''' Creates a list containing a single ObjectId.
    ''' </summary>
    ''' <param name="PrcOid">The ObjectId.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToList(ByVal PrcOid As ObjectId) As List(Of ObjectId)
        Dim RetLst As New List(Of ObjectId)
        RetLst.Add(PrcOid)
        Return RetLst
    End Function

    ''' <summary>
    ''' Return the handle attribute that is suitable for SELECTIONSET.
    ''' </summary>
    ''' <param name="HndStr">The Handle to convert.</param>
    ''' <returns>Long</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ObjHnd2Dec(ByVal HndStr As String) As Long
        ' Parses hex text without a prefix, so "FF" gives 255. Text that is not hex throws a
        ' FormatException.
        ObjHnd2Dec = CType(Int32.Parse(HndStr, NumberStyles.HexNumber), Long)
    End Function

    ''' <summary>
    ''' Convert a Long back to a Handle String.
    ''' </summary>
    ''' <param name="HndDec">A handle as a Long.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function ObjHnd2Str(ByVal HndDec As Long) As String
        ' Inverse of ObjHnd2Dec: 255 gives "FF".
        Return HndDec.ToString("X")
    End Function


    ''' <summary>
    ''' Place this Object if not already in the List.
    ''' </summary>
    ''' <param name="ChkLst">The List to check against.</param>
    ''' <param name="AddOid">The object to add.</param>
    ''' <remarks>Extends a List Of Objectid.</remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Sub CheckAdd(ByVal ChkLst As List(Of ObjectId), ByVal AddOid As ObjectId)
        ' Contains scans every entry, so each call costs time in proportion to the list length.
        If Not ChkLst.Contains(AddOid) Then
            ChkLst.Add(AddOid)
        End If
    End Sub

    ''' <summary>
    ''' Remove any duplicate entries.
    ''' </summary>
    ''' <param name="ChkLst">The List to purge.</param>
    ''' <remarks>Extends List (ObjectId).</remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Sub PurgeDups(ByRef ChkLst As List(Of ObjectId))

        ' Lists of zero or one entry cannot hold duplicates and are left untouched.
        If ChkLst.Count > 1 Then
            Dim LstTmp As New List(Of ObjectId)(ChkLst)
            ' Sorting brings equal ids next to each other, so one pass that compares each id with
            ' the last kept one drops the repeats.
            LstTmp.Sort()
            Dim LstMod As New List(Of ObjectId)(New ObjectId() {LstTmp(0)})
            Dim OidOld As ObjectId = LstMod(0)
            For Each ObjOid As ObjectId In LstTmp
                If Not ObjOid.Equals(OidOld) Then
                    LstMod.Add(ObjOid)
                    OidOld = ObjOid
                End If
            Next
            ' The caller's variable is replaced only when something was removed. It then points to
            ' a new sorted list and the old list object is left unchanged. Without duplicates the
            ' original order is kept.
            If LstMod.Count < LstTmp.Count Then
                ChkLst = LstMod
            End If
        End If
    End Sub

    ''' <summary>
    ''' Convert Object Id List to a Polyline.
    ''' </summary>
    ''' <param name="ChkLst">The List of ObjectId to convert to a Polyline.</param>
    ''' <returns>Polyline.</returns>
    ''' <remarks>This does not discriminate against the drawing units.</remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToPolyline(ByVal ChkLst As List(Of ObjectId)) As Polyline

        'Step 1 Get the Elements to Any arcs to segments
        Dim LstSeg As New List(Of Segment)
        ' GetObject needs an active transaction. Entities other than Arc and Line are ignored.
        For Each ObjOid As ObjectId In ChkLst
            Dim ChkEnt As Entity = CType(ObjOid.GetObject(OpenMode.ForRead), Entity)
            If TypeOf ChkEnt Is Arc Then
                Dim ChkCur As Arc = CType(ChkEnt, Arc)
                LstSeg.Add(New Segment(ChkCur.StartPoint, ChkCur.EndPoint, SupExtArc.Bulge(ChkCur)))
            ElseIf TypeOf ChkEnt Is Line Then
                Dim ChkLin As Line = CType(ChkEnt, Line)
                LstSeg.Add(New Segment(ChkLin.StartPoint, ChkLin.EndPoint, 0))
            End If
        Next

        'Step 2 ReOrder the list of elements start with the first element
        Dim LstCrv As New List(Of Segment)
        ' At least one Arc or Line is required, because the first one seeds the chain and fixes
        ' its direction.
        LstCrv.Add(LstSeg(0))
        LstSeg.RemoveAt(0)
        Dim Boo As Boolean = False
        ' Each pass attaches at most one segment: the first in list order that touches either end
        ' of the chain. A segment is reversed when its start meets the chain start or its end
        ' meets the chain end, so every segment in the chain runs the same way. The loop stops
        ' when all segments are used or none touches, and any unconnected segments are left out of
        ' the result.
        Do Until Boo
            Dim IdxRmv As Integer = -1                       'This index will mark the curve to remove
            Dim CurBeg As Segment = LstCrv(0)                'Initialize the current start curve as the first curve
            Dim CurEnd As Segment = LstCrv(LstCrv.Count - 1) '
            For Idx As Integer = 0 To LstSeg.Count - 1       'Loop thru the curve list
                Dim ChkSeg As Segment = LstSeg(Idx)
                'Does the Current Curve meet the first Curve
                If SupExtPoint3d.FuzzEquals(ChkSeg.EndPnt, CurBeg.BegPnt, True) Then
                    LstCrv.Insert(0, ChkSeg)
                    IdxRmv = Idx
                    Exit For
                ElseIf SupExtPoint3d.FuzzEquals(ChkSeg.BegPnt, CurEnd.EndPnt, True) Then
                    LstCrv.Add(ChkSeg)
                    IdxRmv = Idx
                    Exit For
                ElseIf SupExtPoint3d.FuzzEquals(ChkSeg.BegPnt, CurBeg.BegPnt, True) Then
                    LstCrv.Insert(0, ChkSeg.Reversed)
                    IdxRmv = Idx
                    Exit For
                ElseIf SupExtPoint3d.FuzzEquals(ChkSeg.EndPnt, CurEnd.EndPnt, True) Then
                    LstCrv.Add(ChkSeg.Reversed)
                    IdxRmv = Idx
                    Exit For
                End If
            Next
            If IdxRmv > -1 Then
                LstSeg.RemoveAt(IdxRmv)
                If LstSeg.Count = 0 Then Boo = True
            Else
                Boo = True
            End If
        Loop

        'Step 3 Generate the Polyline
        If LstCrv.Count > 1 Then
            Dim PlyTrc As New Polyline(LstCrv.Count)
            PlyTrc.SetDatabaseDefaults()
            For Idx As Integer = 0 To LstCrv.Count - 1
                Dim IdxSeg As Segment = LstCrv(Idx)
                ' Each vertex carries the bulge of the segment that leaves it. The final end point
                ' is added once with a zero bulge, so n segments give n + 1 vertices.
                PlyTrc.AddVertexAt(Idx, SupExtPoint3d.To2D(IdxSeg.BegPnt), IdxSeg.BulFac, 0, 0)
                If Idx = LstCrv.Count - 1 Then PlyTrc.AddVertexAt(Idx + 1, SupExtPoint3d.To2D(IdxSeg.EndPnt), 0, 0, 0)
            Next
            ' When the last end returns to the first start, the duplicate closing vertex is
            ' dropped and Closed draws that segment instead. The bulge on the new last vertex then
            ' applies to the closing segment.
            If LstCrv(LstCrv.Count - 1).EndPnt.Equals(LstCrv(0).BegPnt) Then
                PlyTrc.RemoveVertexAt(PlyTrc.NumberOfVertices - 1)
                PlyTrc.Closed = True
            End If
            Return PlyTrc
        Else
            ' A single segment gives Nothing instead of a one-segment polyline.
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Convert List to ObjectId Collection, even an empty list.
    ''' </summary>
    ''' <param name="ChkLst">The List.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToCollection(ByVal ChkLst As List(Of ObjectId)) As ObjectIdCollection
        ' An empty list yields an empty collection rather than Nothing.
        If ChkLst.Count > 0 Then
            Return New ObjectIdCollection(ChkLst.ToArray)
        Else
            Return New ObjectIdCollection
        End If
    End Function

    ''' <summary>
    ''' Convert ObjectId Collection to a List of ObjectId.
    ''' </summary>
    ''' <param name="ChkCol">The collection.</param>
    ''' <returns>A List of ObjectId.</returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToList(ByVal ChkCol As ObjectIdCollection) As List(Of ObjectId)
        Dim RetLst As New List(Of ObjectId)
        For Each ObjOid As ObjectId In ChkCol
            RetLst.Add(ObjOid)
        Next
        Return RetLst
    End Function

    ''' <summary>
    ''' Convert ObjectId Collection to a Array of ObjectId.
    ''' </summary>
    ''' <param name="ChkCol">The collection.</param>
    ''' <returns>An Array of ObjectId.</returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToArray(ByVal ChkCol As ObjectIdCollection) As ObjectId()
        Return ToList(ChkCol).ToArray
    End Function

    ''' <summary>
    ''' QGIS handle was occording to IS_10646_2003_Annex_C.
    ''' It differs from OSGEO4W which returned the ObjectId.
    ''' </summary>
    ''' <param name="HndVal">Id From QGIS.</param>
    ''' <returns>Decimal like ObjectId.</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ObjHnd2ID(ByVal HndVal As Long) As Long
        Dim ActDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' The False argument looks up an existing id only, in the active document's database. The
        ' return is the numeric text of the ObjectId with its brackets stripped, as in AsString.
        Dim HndOid As ObjectId = ActDbs.GetObjectId(False, New Handle(HndVal), 0)
        Return CLng(HndOid.ToString.Replace("(", "").Replace(")", ""))
    End Function

    ''' <summary>
    ''' Convert to an ObjectId.
    ''' </summary>
    ''' <param name="ChkObj">Tries to deal with Strings, Int32 and Handle.</param>
    ''' <returns>Valid ObjectId.</returns>
    ''' <remarks>Protects against Parsing errors.</remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ObjMix2Oid(ByVal ChkObj As Object) As ObjectId

        'This gets past the unthinkable ERROR 1544 Handle was not in the correct format
        Dim RtnOid As ObjectId = ObjectId.Null
        ' Any other type, and strings rejected by IsValid, return ObjectId.Null.
        If TypeOf ChkObj Is Handle Then
            Dim HndVal As Handle = CType(ChkObj, Handle)
            RtnOid = SupExtDatabase.ActDbs.GetObjectId(False, HndVal, 0)

            'If isNumber then its probably an ObjectId read as an integer
        ElseIf TypeOf ChkObj Is Integer Then
            ' An Integer is taken as the raw ObjectId value, the number AsString produces, not as
            ' a handle.
            RtnOid = New ObjectId(New IntPtr(CInt(ChkObj)))

            'Last option is to convert from a String, but first we will check for just a number
        ElseIf TypeOf ChkObj Is String Then
            If DotNetSupp.GenStrings.IsValid(ChkObj.ToString) Then
                ' Strings are read as hex handles, with the parse width following the platform bit
                ' depth. Single quotes are removed first, so 'FF' and FF read the same. At any
                ' other bit depth nothing is looked up.
                If SupExtEditor.BitDepth(SupExtEditor.ActEdt) = 32 Then
                    Dim TmpVal As Integer = 0
                    Dim ValStr As String = ChkObj.ToString.Replace("'", "")
                    TmpVal = Int32.Parse(ValStr, NumberStyles.HexNumber)
                    SupExtDatabase.ActDbs.TryGetObjectId(New Handle(TmpVal), RtnOid)
                ElseIf SupExtEditor.BitDepth(SupExtEditor.ActEdt) = 64 Then
                    Dim TmpVal As Long = 0
                    Dim ValStr As String = ChkObj.ToString.Replace("'", "")
                    TmpVal = Int64.Parse(ValStr, NumberStyles.HexNumber)
                    SupExtDatabase.ActDbs.TryGetObjectId(New Handle(TmpVal), RtnOid)
                End If
            End If
        End If

        Return RtnOid

    End Function

End Module
