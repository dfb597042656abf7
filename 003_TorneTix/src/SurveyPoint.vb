Option Strict On
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports System.Drawing
Imports System.Text.Encoding
Imports System.Text.RegularExpressions

''' <summary>
''' One survey point: number, location, descriptions and optional extended fields. Point starts as
''' "&lt;Auto&gt;", the marker PointList.Audit treats as unnumbered.
''' </summary>
Public Class SurveyPoint
    Private _Point As String = "<Auto>"
    Private _Northing As Double
    Private _Easting As Double
    Private _Elevation As Double
    Private _RawDescription As String = ""
    Private _FullDescription As String = ""
    Private _ObjectId As ObjectId
    Private _IsValid As Boolean
    Private _Layer As String
    ''' <summary>
    ''' Stays Nothing until a dictionary is assigned, so readers must check for Nothing.
    ''' </summary>
    Private _Extended As Dictionary(Of String, String) = Nothing

    Property Easting As Double
        Get
            Return _Easting
        End Get
        Set(value As Double)
            _Easting = value
        End Set
    End Property

    Property Elevation As Double
        Get
            Return _Elevation
        End Get
        Set(value As Double)
            _Elevation = value
        End Set
    End Property

    Property Extended As Dictionary(Of String, String)
        Get
            Return _Extended
        End Get
        Set(value As Dictionary(Of String, String))
            ' Stores a copy, so later changes to the caller's dictionary are not seen here;
            ' assigning Nothing is ignored and keeps the current dictionary.
            If value IsNot Nothing Then _Extended = New Dictionary(Of String, String)(value)
        End Set
    End Property

    Property FullDescription As String
        Get
            Return _FullDescription
        End Get
        Set(value As String)
            _FullDescription = value
        End Set
    End Property

    Property IsValid As Boolean
        Get
            Return _IsValid
        End Get
        Set(value As Boolean)
            _IsValid = value
        End Set
    End Property

    Property Layer As String
        Get
            Return _Layer
        End Get
        Set(value As String)
            _Layer = value
        End Set
    End Property

    ''' <summary>
    ''' X is easting, Y northing and Z elevation.
    ''' </summary>
    Property Location As Point3d
        Get
            Dim RetPnt As New Point3d(_Easting, _Northing, _Elevation)
            Return RetPnt
        End Get
        Set(value As Point3d)
            _Northing = value.Y
            _Easting = value.X
            _Elevation = value.Z
        End Set
    End Property

    Property Northing As Double
        Get
            Return _Northing
        End Get
        Set(value As Double)
            _Northing = value
        End Set
    End Property

    Property ObjectId As ObjectId
        Get
            Return _ObjectId
        End Get
        Set(value As ObjectId)
            _ObjectId = value
        End Set
    End Property

    Property Point As String
        Get
            Return _Point
        End Get
        Set(value As String)
            _Point = value
        End Set
    End Property

    Property RawDescription As String
        Get
            Return _RawDescription
        End Get
        Set(value As String)
            _RawDescription = value
        End Set
    End Property

    Property Tag As String = ""

    Sub New()
        '** Nothing is passed in
    End Sub
    Sub New(ByVal PntLoc As Point3d)
        '** Assign the location
        _Northing = PntLoc.Y
        _Easting = PntLoc.X
        _Elevation = PntLoc.Z
    End Sub

    '''<summary>
    ''' Returns a string containing a formatted listing of all the components of this point
    '''</summary>
    '''<returns>String containing the survey point formatted as
    '''        Point: ([_Point])
    '''   Northing: ([_Northing])
    '''    Easting: ([_Easting])
    ''' Elevation: ([_Elevation])
    '''Description: ([_RawDescription])</returns>
    Public Overrides Function ToString() As String
        Dim RetStr As String = ""

        '*** Append the name headers and data for each of the variables
        RetStr &= "Point: " & Me.Point & vbNewLine
        RetStr &= "Northing: " & Me.Northing.ToString & vbNewLine
        RetStr &= "Easting: " & Me.Easting.ToString & vbNewLine
        RetStr &= "Elevation: " & Me.Elevation.ToString & vbNewLine
        RetStr &= "Description: " & Me.RawDescription.ToString

        '*** If there is an extended data dictionary then list that too
        If Me.Extended IsNot Nothing Then
            ' A line of 30 dashes separates the extended fields from the standard ones.
            RetStr &= vbNewLine & StrDup(30, "-")
            For Each KvpVal As KeyValuePair(Of String, String) In Me.Extended
                RetStr &= vbNewLine & KvpVal.Key & ": " & KvpVal.Value
            Next
        End If
        Return RetStr

    End Function
End Class


Public Module PointList
    '''<summary>
    ''' Audit a point list for numbering consistency
    '''</summary>
    '''<param name="PntLst">Point List to be audited for consistency</param>
    '''<remarks>Points marked &lt;Auto&gt; and points which repeat a number already used are
    '''marked &lt;Auto&gt; and moved to the end of the list.</remarks>
    Public Sub Audit(ByRef PntLst As List(Of SurveyPoint))
        ' Sorting first decides which of several points with the same number keeps it: the first
        ' in sorted order.
        PntLst.Sort(AddressOf SvyPntComp)

        Dim PntIdx As New List(Of String)
        Dim ErrLst As New List(Of SurveyPoint)
        Dim KpeLst As New List(Of SurveyPoint)
        For Each SrvPnt As SurveyPoint In PntLst
            ' Exact, case-sensitive match on the marker.
            If SrvPnt.Point.Equals("<Auto>") Then
                ErrLst.Add(SrvPnt)
            Else
                If Not PntIdx.Contains(SrvPnt.Point) Then
                    PntIdx.Add(SrvPnt.Point)
                    KpeLst.Add(SrvPnt)
                Else
                    ' The point object is changed in place, so anyone holding it sees the new
                    ' "<Auto>".
                    SrvPnt.Point = "<Auto>"
                    ErrLst.Add(SrvPnt)
                End If
            End If
        Next

        '*** Reassemble the Point List
        PntLst.Clear()
        PntLst.AddRange(KpeLst.ToArray)
        PntLst.AddRange(ErrLst.ToArray)
    End Sub

    '''<summary>
    ''' Generate a list of fields in the point list.
    '''</summary>
    '''<param name="PntLst">Point List to be viewed as a list</param>
    '''<returns>List containing the field names</returns>
    '''<remarks>Names are the variable names of things in the survey point structure.</remarks>
    Public Function FieldList(ByVal PntLst As List(Of SurveyPoint), Optional ByVal ExtOnl As Boolean = False) As List(Of String)
        Dim RetLst As New List(Of String)

        '*** Start off with the normal sequence if needed
        If Not ExtOnl Then RetLst.AddRange({"Point", "Northing", "Easting", "Elevation", _
                                            "RawDescription", "FullDescription"})

        '*** Now add the extended fields
        For Each SrvPnt As SurveyPoint In PntLst
            If SrvPnt.Extended IsNot Nothing Then
                For Each KvpVal As KeyValuePair(Of String, String) In SrvPnt.Extended
                    Dim FldNam As String = KvpVal.Key
                    Call GenStrings.CheckAdd(RetLst, FldNam)
                Next
            End If
        Next

        '*** If the field list is scrambled then we need to sort it properly
        If ExtOnl Then RetLst.Sort()

        '*** Return the list
        Return RetLst
    End Function

    Public Function HasExtended(ByVal PntLst As List(Of SurveyPoint)) As Boolean
        Dim RetVal As Boolean = False

        '*** Return the first match
        For Each SrvPnt As SurveyPoint In PntLst
            ' Only the first point that has a dictionary decides the result; if that dictionary is
            ' empty the result is False whatever later points hold.
            If SrvPnt.Extended IsNot Nothing Then
                If SrvPnt.Extended.Count > 0 Then RetVal = True
                Exit For
            End If
        Next

        '*** Return the value
        Return RetVal
    End Function

    Public Function IndexOf(ByVal PntLst As List(Of SurveyPoint), ByVal FndLoc As Point3d) As Integer
        Dim RetInt As Integer = -1

        '*** Scan down the list for the method
        For PntIdx As Integer = 0 To PntLst.Count - 1
            ' First point within 0.00000001 of the location wins.
            If PntEqual(PntLst(PntIdx).Location, FndLoc, False, 0.00000001) Then
                RetInt = PntIdx
                Exit For
            End If
        Next

        '*** Return the value
        Return RetInt
    End Function
    '''<summary>
    ''' Returns the index into the point list that matches the given object record.
    '''</summary>
    '''<param name="PntLst">Point list to be searched against</param>
    '''<param name="FndOid">Object ID to be searched for</param>
    '''<returns>Index of the matching point, or -1 if none</returns>
    Public Function IndexOf(ByVal PntLst As List(Of SurveyPoint), ByVal FndOid As ObjectId) As Integer
        Dim RetInt As Integer = -1

        '*** Scan down the list for the method
        For PntIdx As Integer = 0 To PntLst.Count - 1
            If PntLst(PntIdx).ObjectId.Equals(FndOid) Then
                RetInt = PntIdx
                Exit For
            End If
        Next

        '*** Return the value
        Return RetInt
    End Function
    '''<summary>
    ''' Returns the index into the point list that matches the given point
    '''</summary>
    '''<param name="PntLst">Point list to be searched against</param>
    '''<param name="FndPnt">Point number to be searched for</param>
    '''<returns>Index of the matching point, or -1 if none</returns>
    Public Function IndexOf(ByVal PntLst As List(Of SurveyPoint), ByVal FndPnt As String) As Integer
        Dim RetInt As Integer = -1

        '*** Scan down the list for the method
        For PntIdx As Integer = 0 To PntLst.Count - 1
            ' Exact, case-sensitive match on the point number.
            If PntLst(PntIdx).Point.Equals(FndPnt) Then
                RetInt = PntIdx
                Exit For
            End If
        Next

        '*** Return the value
        Return RetInt
    End Function
    ''' <summary>
    ''' Returns the origin (0,0,0) when the number is not found, which cannot be told apart from a
    ''' point at the origin.
    ''' </summary>
    Public Function LocationOf(ByVal PntLst As List(Of SurveyPoint), ByVal FndPnt As String) As Point3d
        Dim RetPnt As New Point3d

        '*** Scan down the list for the point
        For PntIdx As Integer = 0 To PntLst.Count - 1
            If PntLst(PntIdx).Point.Equals(FndPnt) Then
                RetPnt = PntLst(PntIdx).Location
                Exit For
            End If
        Next
        Return RetPnt
    End Function

    Public Function LowNumber(ByVal PntLst As List(Of SurveyPoint)) As Integer
        ' Returns 0 when no point number is numeric.
        Dim RetVal As Integer = Int32.MaxValue

        '*** Evaluate this for all the elements in the point list
        For Each SrvPnt As SurveyPoint In PntLst
            If IsNumeric(SrvPnt.Point) Then
                RetVal = Math.Min(RetVal, GenStrings.ToInteger(SrvPnt.Point))
            End If
        Next
        If RetVal < Int32.MaxValue Then Return RetVal Else Return 0
    End Function

    Public Function HighNumber(ByVal PntLst As List(Of SurveyPoint)) As Integer
        ' Returns 0 when no point number is numeric.
        Dim RetVal As Integer = Int32.MinValue

        '*** Evaluate this for all the elements in the point list
        For Each SrvPnt As SurveyPoint In PntLst
            If IsNumeric(SrvPnt.Point) Then
                RetVal = Math.Max(RetVal, GenStrings.ToInteger(SrvPnt.Point))

            End If
        Next
        If RetVal > Int32.MinValue Then Return RetVal Else Return 0
    End Function

    Public Function Locations(ByVal PntLst As List(Of SurveyPoint)) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        For Each SrvPnt As SurveyPoint In PntLst
            Dim PltLoc As Point3d = SrvPnt.Location
            ' Drops repeated locations and keeps first-seen order; the linear Contains makes long
            ' lists slow.
            If Not RetLst.Contains(PltLoc) Then
                RetLst.Add(PltLoc)
            End If
        Next
        Return RetLst
    End Function

    ''' <summary>
    ''' Never returns 0, so equal numbers give 1. Numeric pairs compare as integers, so "9" sorts
    ''' before "10"; any other pair compares as strings.
    ''' </summary>
    Public Function SvyPntComp(ByVal PntOne As SurveyPoint, ByVal PntTwo As SurveyPoint) As Integer
        If IsNumeric(PntOne.Point) AndAlso IsNumeric(PntTwo.Point) Then
            If GenStrings.ToInteger(PntOne.Point) < GenStrings.ToInteger(PntTwo.Point) Then
                Return -1
            Else
                Return 1
            End If
        Else
            If PntOne.Point < PntTwo.Point Then Return -1 Else Return 1
        End If
    End Function

    '''<summary>
    ''' Analyze the point list elements population.  Return a parallel table showing the field name
    ''' and the recommended variable type to store the values as.  Note: this is for elements 
    ''' from the extended notation only.
    '''</summary>
    '''<param name="PntLst">Survey Point List</param>
    '''<returns>Dictionary containing the field name (key) and the value type</returns>
    Public Function Analyze(ByVal PntLst As List(Of SurveyPoint)) As Dictionary(Of String, Type)
        Dim RetTbl As New Dictionary(Of String, Type)

        '*** Enumerate the key fields of the extended dictionaries
        Dim FldLst As List(Of String) = FieldList(PntLst, True)
        For Each FldNam As String In FldLst

            '*** Scan the objects for the type code
            Dim IsStr As Boolean = True
            Dim IsDbl As Boolean = False
            Dim FldCnt As Integer = 0
            For Each SrvPnt As SurveyPoint In PntLst
                If SrvPnt.Extended IsNot Nothing Then
                    Dim ExtTbl As Dictionary(Of String, String) = SrvPnt.Extended
                    For Each KvpVal As KeyValuePair(Of String, String) In ExtTbl
                        Dim ExtNam As String = KvpVal.Key
                        ' Field names compare without case, so "Code" and "CODE" count as one
                        ' field here.
                        If ExtNam.ToUpper = FldNam.ToUpper Then
                            Dim ExtVal As String = KvpVal.Value
                            ' Empty values do not affect the type.
                            If GenStrings.IsValid(ExtVal) Then
                                If IsNumeric(ExtVal) Then
                                    ' A decimal point in any numeric value marks the field as
                                    ' Double.
                                    If ExtVal.Contains(".") Then IsDbl = True
                                Else
                                    IsStr = False
                                    ' Leaves only this point's entries; later points are still
                                    ' scanned.
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            Next

            '*** Assign the type code
            If Not IsStr Or FldCnt = 0 Then
                RetTbl.Add(FldNam, GetType(String))
            Else
                If IsDbl Then
                    RetTbl.Add(FldNam, GetType(Double))
                Else
                    RetTbl.Add(FldNam, GetType(Integer))
                End If
            End If

        Next
        Return RetTbl
    End Function
End Module
