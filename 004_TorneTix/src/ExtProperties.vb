' Moves entity properties between the drawing and ADO.NET tables in both directions.
' PropertyDetails reads one entity into a dictionary whose keys encode the name, value type and
' access as "Name|T|A". GetDataSet turns those dictionaries into one table per object class, and
' GetProperties flattens one entity to name/text pairs. PutDataSet walks such tables back: it
' matches rows to entities by the Handle column, writes only changed writable values through
' reflection, then reports counts and selects the changed entities. The two directions share a
' contract: the table name, Handle in column 0, ".X/.Y/.Z" suffixes for point parts and ".A" for
' angles shown in degrees.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.CivilException
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings

Imports Entity = Autodesk.AutoCAD.DatabaseServices.Entity
Imports Hatch = Autodesk.AutoCAD.DatabaseServices.Hatch
Imports Polyline = Autodesk.AutoCAD.DatabaseServices.Polyline

Imports System.Reflection
Imports DotNetSupp

Public Module ExtProperties
#Region "Properties General"

    ''' <summary>
    ''' Builds one DataTable per ObjectClass.Name from the entities in OidLst, with one row per
    ''' entity. The columns and column types of a table come from the first entity of that class. An
    ''' empty list yields an empty dataset carrying only the drawing-based name.
    ''' </summary>
    Public Function GetDataSet(ByVal OidLst As List(Of ObjectId)) As DataSet

        ' The drawing name is upper-cased before ".DWG" is removed, so the removal ignores case:
        ' "site.dwg" becomes "SITE".
        Dim DwgNam As String = DwgName(ActEdt).ToUpper.Replace(".DWG", "")
        Dim DatSet As New DataSet(DwgNam)
        Dim DatRow As DataRow
        Dim DatTab As DataTable

        Dim Obj As ObjectId
        Dim ObjNam As String
        Dim DatLst As Dictionary(Of String, Object)

        Dim NamLst As List(Of String)

        ' Duplicate ids in OidLst are not filtered, so the same entity would become two rows.
        For Each Obj In OidLst
            ObjNam = Obj.ObjectClass.Name
            DatLst = PropertyDetails(Obj)
            If Not DatSet.Tables.Contains(ObjNam) Then
                Dim MyTab As DataTable = DatSet.Tables.Add(ObjNam)
                For Each val As KeyValuePair(Of String, Object) In DatLst
                    ' Each key from PropertyDetails splits into name, type code and access tag; a
                    ' key with fewer than two "|" would make NamLst(1) or NamLst(2) fail with an
                    ' index error.
                    NamLst = New List(Of String)(val.Key.Split("|"c))
                    Dim MyCol As New DataColumn
                    MyCol.ColumnName = NamLst(0)
                    Select Case NamLst(1)
                        Case "B" : MyCol.DataType = GetType(System.Boolean)
                        Case "D" : MyCol.DataType = GetType(System.Double)
                        Case "I" : MyCol.DataType = GetType(System.Int32)
                        Case "S" : MyCol.DataType = GetType(System.String)
                    End Select
                    ' The access tag is kept in Caption because PutDataSet reads it back from
                    ' there to skip "RO" columns.
                    MyCol.Caption = NamLst(2) ' Contain RO, RW, ... whatever
                    MyTab.Columns.Add(MyCol)
                Next
            End If
            DatTab = DatSet.Tables.Item(ObjNam)
            ' Rows.Add with no values appends an empty row and returns it, so the row is already
            ' in the table before its cells are filled; assigning into a typed column converts the
            ' value to that column's type.
            DatRow = DatTab.Rows.Add
            ' Values are written by column name, so the key order of later entities need not match
            ' the first one.
            For Each val As KeyValuePair(Of String, Object) In DatLst
                NamLst = New List(Of String)(val.Key.Split("|"c))
                ' A later entity of the same class may carry keys the first one lacked, such as a
                ' pipe with a start structure after one without. Such a column is added untyped,
                ' so it takes the String default, and earlier rows keep DBNull in it.
                If Not DatTab.Columns.Contains(NamLst(0)) Then DatTab.Columns.Add(NamLst(0)).Caption = NamLst(2)
                DatRow(NamLst(0)) = val.Value
            Next
        Next

        Return DatSet

    End Function

    ''' <summary>
    ''' Returns each property of one entity as text, keyed by what GenStrings.SplitFirst yields for
    ''' the encoded "Name|T|A" key. Values are rendered with ToString, so angles stay in degrees and
    ''' point parts stay as separate X/Y/Z entries. Two keys yielding the same name would make
    ''' Dictionary.Add raise ArgumentException.
    ''' </summary>
    Public Function GetProperties(ByVal OidVal As ObjectId) As Dictionary(Of String, String)

        Dim DatDic As New Dictionary(Of String, String)
        Dim PropLst As Dictionary(Of String, Object) = PropertyDetails(OidVal)

        Dim PropNam As String
        Dim PropVal As String
        For Each Prop As KeyValuePair(Of String, Object) In PropLst
            PropNam = GenStrings.SplitFirst(Prop.Key, "|")
            PropVal = Prop.Value.ToString
            DatDic.Add(PropNam, PropVal)
        Next

        Return DatDic

    End Function

    ''' <summary>
    ''' Writes edited values from a dataset back to the drawing and returns True once every table
    ''' has been walked; an exception from a conversion or setter propagates instead. Only tables
    ''' with a "Handle" column are read. An entity is touched only when its handle resolves to a
    ''' valid id whose ObjectClass.Name equals the table name, which is how GetDataSet names its
    ''' tables. GetObject(ForWrite) needs a transaction opened by the caller.
    ''' </summary>
    Public Function PutDataSet(ByVal DatSet As DataSet) As Boolean

        ' Changed counts individual property writes and Count counts matched entities; a row that
        ' edits three values of one entity adds 3 and 1.
        Dim Changed As Integer
        Dim Count As Integer
        Dim Okay As Boolean = False
        ' Collects the ids of entities that received at least one write; at the end these are
        ' handed to SetSelection.
        Dim changes As New List(Of ObjectId)

        For Each DatTab As DataTable In DatSet.Tables
            If DatTab.Columns.Contains("Handle") Then
                For Each DatRow As DataRow In DatTab.Rows
                    Dim Handle As String = CStr(DatRow("Handle"))
                    Dim OidVal As ObjectId = ObjMix2Oid(Handle)
                    If OidVal.IsValid AndAlso OidVal.ObjectClass.Name.Equals(DatTab.TableName) Then
                        ' The entity stays open for write while every column of its row is
                        ' applied, and is then passed to SupExtEntity.Update.
                        Dim ObjEnt As Entity = CType(OidVal.GetObject(ForWrite), Entity)
                        ' A map from name to PropertyInfo for the entity's runtime type lets each
                        ' column name be checked against a real public property before CallByName
                        ' is used on it.
                        Dim PropInf() As PropertyInfo = ObjEnt.GetType.GetProperties
                        Dim PropDic As New Dictionary(Of String, PropertyInfo)
                        For Each Prop As PropertyInfo In PropInf
                            PropDic.Add(Prop.Name, Prop)
                        Next
                        ' Starts at 1 so column 0 is skipped. In tables from GetDataSet that
                        ' column is Handle, because PropertyDetails adds Handle first; in a table
                        ' ordered differently, whatever column comes first would be ignored.
                        For indx As Integer = 1 To DatTab.Columns.Count - 1
                            Dim PropNam As String = DatTab.Columns(indx).ColumnName
                            ' Only a caption of exactly "RO" marks a column read-only. Any other
                            ' caption, including an empty one, lets the column be tried, and the
                            ' property's own CanWrite is still checked below.
                            Dim PropIsRW As Boolean = CType(IIf(DatTab.Columns(indx).Caption = "RO", False, True), Boolean)
                            If PropIsRW Then ' Means it is not Read Only
                                Dim NewProp As String = PropNam
                                Dim Modifier As String = ""
                                ' The suffix after the last dot selects a part of the property:
                                ' "Center.X" gives property Center with modifier "X", and
                                ' "Rotation.A" gives Rotation with modifier "A". Attribute columns
                                ' use upper-cased tag names, so they match only a property with
                                ' that exact upper-case name and are otherwise skipped.
                                If PropNam.Contains(".") Then
                                    NewProp = PropNam.Substring(0, PropNam.LastIndexOf("."))
                                    Modifier = PropNam.Substring(PropNam.LastIndexOf(".") + 1)
                                End If
                                If PropDic.ContainsKey(NewProp) Then
                                    Dim ObjInf As PropertyInfo = PropDic.Item(NewProp)
                                    If ObjInf.CanWrite Then
                                        ' Dispatch uses the CLR type name of the property.
                                        ' Properties of any type other than Double, Point2d,
                                        ' Point3d or String are never written, so a column such as
                                        ' the Boolean Closed only displays.
                                        Select Case ObjInf.PropertyType.Name
                                            Case "Double"
                                                Dim PrevVal As Double
                                                PrevVal = CDbl(CallByName(ObjEnt, NewProp, CallType.Get))
                                                Dim CurrVal As Double
                                                ' The cell must convert with CDbl; a DBNull cell
                                                ' raises an exception here.
                                                CurrVal = CDbl(DatRow(indx))
                                                ' Modifier "A" marks an angle shown in degrees,
                                                ' which is turned back to radians: 90 becomes
                                                ' 1.5707963. Columns without ".A" are written
                                                ' exactly as given.
                                                CurrVal = CDbl(IIf(Modifier = "A", CurrVal * Math.PI / 180.0, CurrVal))
                                                ' Differences within 0.00001 count as no edit, so
                                                ' round-off from the degree/radian round trip does
                                                ' not cause a write.
                                                If GenDouble.FuzzEqual(CurrVal, PrevVal, 0.00001) = False Then
                                                    ' A block reference's rotation is changed by
                                                    ' rotating the whole reference about its insertion
                                                    ' point by the difference, instead of assigning
                                                    ' Rotation. For example, going from 30° to 90° turns
                                                    ' it by π/3 about the Z axis through Position.
                                                    If (OidVal.ObjectClass.Name = "AcDbBlockReference") AndAlso (NewProp = "Rotation") Then
                                                        Dim brf As BlockReference = CType(ObjEnt, BlockReference)
                                                        Dim rot As Double = CurrVal - brf.Rotation
                                                        brf.TransformBy(Matrix3d.Rotation(rot, New Vector3d(0, 0, 1), brf.Position))
                                                    Else
                                                        CallByName(ObjEnt, NewProp, CallType.Set, CurrVal)
                                                    End If
                                                    CheckAdd(changes, OidVal)
                                                    Changed += 1
                                                End If
                                            Case "Point2d"
                                                ' Here we should compare points
                                                Dim ObjVal As Point2d = CType(CallByName(ObjEnt, NewProp, CallType.Get), Point2d)
                                                Dim MyLst As New List(Of Double) From {ObjVal.X, ObjVal.Y}
                                                ' Asc(Modifier) - Asc("X") maps X to 0 and Y to 1,
                                                ' so only the edited component is replaced and the
                                                ' other keeps its current value. An empty modifier
                                                ' or "Z" on a Point2d raises an exception. Each
                                                ' column writes the point separately, so editing
                                                ' both X and Y of one point counts as two changes.
                                                MyLst(Asc(Modifier) - Asc("X")) = CDbl(DatRow(indx))
                                                Dim CurrVal As New Point2d(MyLst(0), MyLst(1))
                                                ' Both points are rounded to 5 decimals before
                                                ' comparing, so smaller differences count as
                                                ' unchanged.
                                                If SupExtPoint2d.Rounded(CurrVal, 5).Equals(SupExtPoint2d.Rounded(ObjVal, 5)) = False Then
                                                    CallByName(ObjEnt, NewProp, CallType.Set, CurrVal)
                                                    CheckAdd(changes, OidVal)
                                                    Changed += 1
                                                End If
                                            Case "Point3d"
                                                ' Here we should compare points
                                                Dim ObjVal As Point3d = CType(CallByName(ObjEnt, NewProp, CallType.Get), Point3d)
                                                Dim MyLst As New List(Of Double) From {ObjVal.X, ObjVal.Y, ObjVal.Z}
                                                ' This uses the same one-component replacement as
                                                ' the Point2d case, with Z at index 2; for example,
                                                ' an edited "Position.Z" replaces only MyLst(2).
                                                MyLst(Asc(Modifier) - Asc("X")) = CDbl(DatRow(indx))
                                                Dim CurrVal As New Point3d(MyLst(0), MyLst(1), MyLst(2))
                                                If SupExtPoint3d.Rounded(CurrVal, 5).Equals(SupExtPoint3d.Rounded(ObjVal, 5)) = False Then
                                                    CallByName(ObjEnt, NewProp, CallType.Set, CurrVal)
                                                    CheckAdd(changes, OidVal)
                                                    Changed += 1
                                                End If
                                            Case "String"
                                                Dim PrevVal As String
                                                PrevVal = CStr(CallByName(ObjEnt, NewProp, CallType.Get))
                                                Dim CurrVal As String
                                                CurrVal = CStr(DatRow(indx))
                                                ' The comparison is case-sensitive, so an edit that
                                                ' only changes letter case is written to the drawing.
                                                If CurrVal.Equals(PrevVal) = False Then
                                                    CallByName(ObjEnt, NewProp, CallType.Set, CurrVal)
                                                    CheckAdd(changes, OidVal)
                                                    Changed += 1
                                                End If
                                        End Select
                                    End If
                                End If
                            End If
                        Next indx
                        ' Update runs for every matched entity, whether or not any of its values
                        ' changed.
                        SupExtEntity.Update(ObjEnt)
                        Count += 1
                    End If
                Next DatRow
            End If
        Next DatTab
        ' Set without any condition, so a pass that finishes always returns True.
        Okay = True

        EchoString(ActEdt, "DS: Total of (" & Count & ") Valid Handles (" & _
                   Changed & ") Changes Processed.", True)

        ' Entities that got at least one write are left selected; when nothing changed,
        ' SetSelection is not called.
        If changes.Count > 0 Then SetSelection(ActEdt, changes)

        Return Okay

    End Function


    Private Function PropertyDetails(ByVal OidVal As ObjectId) As Dictionary(Of String, Object)

        Dim ObjNam As String = OidVal.ObjectClass.Name
        Dim MyDic As New Dictionary(Of String, Object)
        ' Handle goes first so it becomes column 0 of each table from GetDataSet; PutDataSet skips
        ' that column and uses it to find the entity.
        MyDic.Add("Handle|S|RO", HandleString(OidVal))

        ' The match is on the exact runtime class name, so a class not listed falls through to the
        ' common Handle/Layer pair.
        Select Case ObjNam
            Case "AcDbArc"
                Using MyObj As Arc = CType(OidVal.GetObject(ForRead), Arc)
                    MyDic.Add("Area|D|RO", MyObj.Area)
                    MyDic.Add("Center.X|D|RW", MyObj.Center.X)
                    MyDic.Add("Center.Y|D|RW", MyObj.Center.Y)
                    MyDic.Add("Center.Z|D|RW", MyObj.Center.Z)
                    ' Angles are stored in degrees under a ".A" suffix, and PutDataSet converts
                    ' ".A" values back to radians before writing.
                    MyDic.Add("EndAngle.A|D|RW", GenConvert.Rad2Deg(MyObj.EndAngle))
                    MyDic.Add("Radius|D|RW", MyObj.Radius)
                    MyDic.Add("StartAngle.A|D|RW", GenConvert.Rad2Deg(MyObj.StartAngle))
                    MyDic.Add("Thickness|D|RW", MyObj.Thickness)
                End Using
            Case "AcDbBlockReference"
                Using MyObj As BlockReference = CType(OidVal.GetObject(ForRead), BlockReference)
                    MyDic.Add("Name|S|RW", MyObj.Name)
                    MyDic.Add("Position.X|D|RW", MyObj.Position.X)
                    MyDic.Add("Position.Y|D|RW", MyObj.Position.Y)
                    MyDic.Add("Position.Z|D|RW", MyObj.Position.Z)
                    MyDic.Add("Rotation.A|D|RW", GenConvert.Rad2Deg(MyObj.Rotation))
                    ' Each attribute becomes a string entry named by its upper-cased tag. When two
                    ' attributes share a tag, their texts are joined with a space under one key:
                    ' two "NOTE" attributes "A" and "B" give "A B".
                    Dim attColl As AttributeCollection = MyObj.AttributeCollection
                    For Each atRef As ObjectId In attColl
                        Dim attDef As AttributeReference = CType(atRef.GetObject(ForRead), AttributeReference)
                        Dim myTag As String = attDef.Tag.ToUpper + "|S|RW"
                        If MyDic.ContainsKey(myTag) Then
                            MyDic(myTag) += " " + attDef.TextString
                        Else
                            MyDic.Add(myTag, attDef.TextString)
                        End If
                    Next atRef
                End Using
            Case "AcDbCircle"
                Using MyObj As Circle = CType(OidVal.GetObject(ForRead), Circle)
                    MyDic.Add("Area|D|RO", MyObj.Area)
                    MyDic.Add("Center.X|D|RW", MyObj.Center.X)
                    MyDic.Add("Center.Y|D|RW", MyObj.Center.Y)
                    MyDic.Add("Center.Z|D|RW", MyObj.Center.Z)
                    MyDic.Add("Radius|D|RW", MyObj.Radius)
                    MyDic.Add("Circumference|D|RO", MyObj.Circumference)
                    MyDic.Add("Diameter|D|RO", MyObj.Diameter)
                    MyDic.Add("Thickness|D|RW", MyObj.Thickness)
                End Using
            Case "AcDbFace"
                Using MyObj As Face = CType(OidVal.GetObject(ForRead), Face)
                    MyDic.Add("IsPlanar|B|RO", MyObj.IsPlanar)
                End Using
            Case "AcDbHatch"
                Using MyObj As Hatch = CType(OidVal.GetObject(ForRead), Hatch)
                    MyDic.Add("Area|D|RO", MyObj.Area)
                    MyDic.Add("Annotative|S|RO", MyObj.Annotative.ToString())
                    MyDic.Add("Elevation|D|RW", MyObj.Elevation)
                    MyDic.Add("IsPlanar|B|RO", MyObj.IsPlanar)
                    MyDic.Add("Origin.X|D|RW", MyObj.Origin.X)
                    MyDic.Add("Origin.Y|D|RW", MyObj.Origin.Y)
                    ' PatternAngle has no ".A" suffix, so it is shown and written back in radians.
                    MyDic.Add("PatternAngle|D|RW", MyObj.PatternAngle)
                    MyDic.Add("PatternScale|D|RW", MyObj.PatternScale)
                    MyDic.Add("PatternName|S|RO", MyObj.PatternName)
                    MyDic.Add("PatternType|S|RO", MyObj.PatternType.ToString())
                End Using
            Case "AcDbLeader"
                Using MyObj As Leader = CType(OidVal.GetObject(ForRead), Leader)
                    MyDic.Add("StartPoint.X|D|RW", MyObj.StartPoint.X)
                    MyDic.Add("StartPoint.Y|D|RW", MyObj.StartPoint.Y)
                    MyDic.Add("StartPoint.Z|D|RW", MyObj.StartPoint.Z)
                End Using
            Case "AcDbLine"
                Using MyObj As Line = CType(OidVal.GetObject(ForRead), Line)
                    MyDic.Add("Angle.A|D|RO", GenConvert.Rad2Deg(MyObj.Angle))
                    MyDic.Add("Length|D|RO", MyObj.Length)
                    MyDic.Add("StartPoint.X|D|RW", MyObj.StartPoint.X)
                    MyDic.Add("StartPoint.Y|D|RW", MyObj.StartPoint.Y)
                    MyDic.Add("StartPoint.Z|D|RW", MyObj.StartPoint.Z)
                    MyDic.Add("EndPoint.X|D|RW", MyObj.EndPoint.X)
                    MyDic.Add("EndPoint.Y|D|RW", MyObj.EndPoint.Y)
                    MyDic.Add("EndPoint.Z|D|RW", MyObj.EndPoint.Z)
                    MyDic.Add("Thickness|D|RW", MyObj.Thickness)
                End Using
            Case "AcDbMline"
                Using MyObj As Mline = CType(OidVal.GetObject(ForRead), Mline)
                    MyDic.Add("Closed|B|RW", MyObj.IsClosed)
                    MyDic.Add("NumberOfVertices|I|RO", MyObj.NumberOfVertices)
                    MyDic.Add("Scale|D|RW", MyObj.Scale)
                End Using
            Case "AcDbMLeader"
                Using MyObj As MLeader = CType(OidVal.GetObject(ForRead), MLeader)
                    MyDic.Add("ArrowSize|D|RW", MyObj.ArrowSize)
                    MyDic.Add("BlockScale|D|RW", MyObj.BlockScale)
                    MyDic.Add("TextHeight|D|RW", MyObj.TextHeight)
                    MyDic.Add("TextLocation.X|D|RW", MyObj.TextLocation.X)
                    MyDic.Add("TextLocation.Y|D|RW", MyObj.TextLocation.Y)
                    MyDic.Add("TextLocation.Z|D|RW", MyObj.TextLocation.Z)
                End Using
            Case "AcDbMText"
                Using MyObj As MText = CType(OidVal.GetObject(ForRead), MText)
                    MyDic.Add("ActualHeight|D|RO", MyObj.ActualHeight)
                    MyDic.Add("ActualWidth|D|RO", MyObj.ActualWidth)
                    MyDic.Add("Attachment|I|RW", MyObj.Attachment)
                    MyDic.Add("Contents|S|RW", MyObj.Contents)
                    MyDic.Add("Height|D|RW", MyObj.Height)
                    MyDic.Add("Location.X|D|RW", MyObj.Location.X)
                    MyDic.Add("Location.Y|D|RW", MyObj.Location.Y)
                    MyDic.Add("Location.Z|D|RW", MyObj.Location.Z)
                    MyDic.Add("Rotation.A|D|RW", GenConvert.Rad2Deg(MyObj.Rotation))
                    MyDic.Add("Text|S|RO", MyObj.Text)
                    MyDic.Add("Width|D|RW", MyObj.Width)
                End Using
            Case "AcDbPoint"
                Using MyObj As DBPoint = CType(OidVal.GetObject(ForRead), DBPoint)
                    MyDic.Add("Position.X|D|RW", MyObj.Position.X)
                    MyDic.Add("Position.Y|D|RW", MyObj.Position.Y)
                    MyDic.Add("Position.Z|D|RW", MyObj.Position.Z)
                    MyDic.Add("Thickness|D|RW", MyObj.Thickness)
                End Using
            Case "AcDbPolyline"
                Using MyObj As Polyline = CType(OidVal.GetObject(ForRead), Polyline)
                    MyDic.Add("Area|D|RO", MyObj.Area)
                    MyDic.Add("Closed|B|RW", MyObj.Closed)
                    MyDic.Add("ConstantWidth|D|RW", MyObj.ConstantWidth)
                    MyDic.Add("Elevation|D|RW", MyObj.Elevation)
                    MyDic.Add("Length|D|RW", MyObj.Length)
                    MyDic.Add("NumberOfVertices|I|RO", MyObj.NumberOfVertices)
                    MyDic.Add("Plinegen|B|RW", MyObj.Plinegen)
                    MyDic.Add("Thickness|D|RW", MyObj.Thickness)
                End Using
            Case "AcDb2dPolyline"
                Using MyObj As Polyline2d = CType(OidVal.GetObject(ForRead), Polyline2d)
                    MyDic.Add("Area|D|RO", MyObj.Area)
                    MyDic.Add("Closed|B|RW", MyObj.Closed)
                    MyDic.Add("ConstantWidth|D|RW", MyObj.ConstantWidth)
                    MyDic.Add("Elevation|D|RW", MyObj.Elevation)
                    MyDic.Add("Length|D|RO", MyObj.Length)
                    MyDic.Add("Thickness|D|RW", MyObj.Thickness)
                End Using
            Case "AcDb3dPolyline"
                Using MyObj As Polyline3d = CType(OidVal.GetObject(ForRead), Polyline3d)
                    ' A closed 3D polyline gets an area computed from its points by
                    ' SupExtPoint3d.Area; an open one reports 0.
                    MyDic.Add("Area|D|RO", IIf(MyObj.Closed, SupExtPoint3d.Area(SupExtEntity.Points(MyObj, -1)), 0.0))
                    MyDic.Add("Length|D|RO", MyObj.Length)
                End Using
            Case "AcDbPolygonMesh"
            Case "AcDbRasterImage"
                Using MyObj As RasterImage = CType(OidVal.GetObject(ForRead), RasterImage)
                    MyDic.Add("Position.X|D|RW", MyObj.Position.X)
                    MyDic.Add("Position.Y|D|RW", MyObj.Position.Y)
                    MyDic.Add("Position.Z|D|RW", MyObj.Position.Z)
                    MyDic.Add("Brightness|D|RW", MyObj.Brightness)
                    MyDic.Add("Contrast|D|RW", MyObj.Contrast)
                    MyDic.Add("Fade|D|RW", MyObj.Fade)
                    MyDic.Add("Height|D|RW", MyObj.Height)
                    MyDic.Add("ImageHeight|D|RW", MyObj.ImageHeight)
                    MyDic.Add("ImageTransparency|B|RW", MyObj.ImageTransparency)
                    MyDic.Add("ImageWidth|D|RW", MyObj.ImageWidth)
                    MyDic.Add("IsClipped|B|RW", MyObj.IsClipped)
                    MyDic.Add("Name|S|RW", MyObj.Name)
                    MyDic.Add("Path|S|RW", MyObj.Path)
                    ' Rotation here has no ".A" suffix, so unlike the other rotations it stays in
                    ' radians in the table.
                    MyDic.Add("Rotation|D|RW", MyObj.Rotation)
                    MyDic.Add("Scale|D|RW", MyObj.Scale)
                    MyDic.Add("ShowImage|B|RW", MyObj.ShowImage)
                    MyDic.Add("Width|D|RW", MyObj.Width)
                End Using
            Case "AcDbSpline"
                Using MyObj As Spline = CType(OidVal.GetObject(ForRead), Spline)
                    MyDic.Add("Area|D|RO", MyObj.Area)
                    MyDic.Add("Closed|B|RO", MyObj.Closed)
                    MyDic.Add("Degree|D|RO", MyObj.Degree)
                    MyDic.Add("IsPlanar|B|RO", MyObj.IsPlanar)
                    MyDic.Add("IsRational|B|RO", MyObj.IsRational)
                    MyDic.Add("NumControlPoints|I|RO", MyObj.NumControlPoints)
                End Using
            Case "AcDbTable"
                Using MyObj As Table = CType(OidVal.GetObject(ForRead), Table)
                    MyDic.Add("Position.X|D|RW", MyObj.Position.X)
                    MyDic.Add("Position.Y|D|RW", MyObj.Position.Y)
                    MyDic.Add("Position.Z|D|RW", MyObj.Position.Z)
                    MyDic.Add("Height|D|RW", MyObj.Height)
                    MyDic.Add("Rotation.A|D|RW", GenConvert.Rad2Deg(MyObj.Rotation))
                    MyDic.Add("BreakEnabled|B|RW", MyObj.BreakEnabled)
                End Using
            Case "AcDbText"
                Using MyObj As DBText = CType(OidVal.GetObject(ForRead), DBText)
                    MyDic.Add("AlignmentPoint.X|D|RW", MyObj.AlignmentPoint.X)
                    MyDic.Add("AlignmentPoint.Y|D|RW", MyObj.AlignmentPoint.Y)
                    MyDic.Add("AlignmentPoint.Z|D|RW", MyObj.AlignmentPoint.Z)
                    MyDic.Add("Position.X|D|RW", MyObj.Position.X)
                    MyDic.Add("Position.Y|D|RW", MyObj.Position.Y)
                    MyDic.Add("Position.Z|D|RW", MyObj.Position.Z)
                    MyDic.Add("Height|D|RW", MyObj.Height)
                    MyDic.Add("Rotation.A|D|RW", GenConvert.Rad2Deg(MyObj.Rotation))
                    MyDic.Add("Text|S|RO", MyObj.TextString)
                End Using
            Case "AeccDbAlignment"
                Using MyObj As Alignment = CType(OidVal.GetObject(ForRead), Alignment)
                    MyDic.Add("Area2D|D|RO", SupExtCurve.Area2D(MyObj))
                    MyDic.Add("Closed|B|RO", MyObj.Closed)
                    MyDic.Add("Description|S|RW", MyObj.Description)
                    MyDic.Add("EndingStation|D|RO", MyObj.EndingStation)
                    MyDic.Add("Length|D|RO", MyObj.Length)
                    MyDic.Add("Name|S|RW", MyObj.Name)
                    MyDic.Add("StartingStation|D|RO", MyObj.StartingStation)
                    MyDic.Add("SiteNamea|S|RO", MyObj.SiteName)
                End Using
            Case "AeccDbCatchmentArea"
                Using MyObj As Catchment = CType(OidVal.GetObject(ForRead), Catchment)
                    MyDic.Add("Name|S|RW", MyObj.Name)
                    MyDic.Add("Description|S|RW", MyObj.Description)
                    MyDic.Add("Area|D|RO", SupExtCurve.Area2D(MyObj))
                End Using
            Case "AeccDbCogoPoint"
                Using MyObj As CogoPoint = CType(OidVal.GetObject(ForRead), CogoPoint)
                    MyDic.Add("PointName|S|RW", MyObj.PointName)
                    MyDic.Add("PointNumber|I|RW", MyObj.PointNumber)
                    MyDic.Add("Northing|D|RW", MyObj.Northing)
                    MyDic.Add("Easting|D|RW", MyObj.Easting)
                    MyDic.Add("Elevation|D|RW", MyObj.Elevation)
                    MyDic.Add("RawDescription|S|RW", MyObj.RawDescription)
                    MyDic.Add("FullDescription|S|RO", MyObj.FullDescription)
                    ' The geographic entries are added only when the CGEOCS value passes
                    ' GenStrings.IsValid; otherwise the point's table lacks those columns.
                    Dim geocs As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CGEOCS").ToString
                    If GenStrings.IsValid(geocs) Then
                        MyDic.Add("Convergence.A|D|RO", GenConvert.Rad2Deg(MyObj.Convergence))
                        MyDic.Add("GridNorthing|D|RW", MyObj.GridNorthing)
                        MyDic.Add("GridEasting|D|RW", MyObj.GridEasting)
                        MyDic.Add("Latitude.A|D|RW", GenConvert.Rad2Deg(MyObj.Latitude))
                        MyDic.Add("Longitude.A|D|RW", GenConvert.Rad2Deg(MyObj.Longitude))
                        MyDic.Add("Scale|D|RO", MyObj.Scale)
                    End If
                End Using
            ' This class name is read as a Parcel, and DxfNameDict maps the same name to
            ' AECC_PARCEL.
            Case "AeccDbFace"
                Using MyObj As Parcel = CType(OidVal.GetObject(ForRead), Parcel)
                    MyDic.Add("Name|S|RW", MyObj.Name)
                    MyDic.Add("Number|I|RW", MyObj.Number)
                    MyDic.Add("Description|S|RW", MyObj.Description)
                    MyDic.Add("Area|D|RO", MyObj.Area)
                    MyDic.Add("Address|S|RW", CivCommon.Address(MyObj))
                    MyDic.Add("TaxId|I|RW", CivCommon.TaxId(MyObj))
                End Using
            Case "AeccDbFeatureLine"
                Using MyObj As FeatureLine = CType(OidVal.GetObject(ForRead), FeatureLine)
                    MyDic.Add("Name|S|RW", MyObj.Name)
                    MyDic.Add("Description|S|RW", MyObj.Description)
                    MyDic.Add("Area|D|RO", MyObj.Area)
                    MyDic.Add("ElevationPointsCount|I|RO", CivCommon.ElevationPointsCount(MyObj))
                    MyDic.Add("Length2D|D|RO", SupExtCurve.Length2D(MyObj))
                    MyDic.Add("Length3D|D|RO", SupExtCurve.Length3D(MyObj))
                    MyDic.Add("MaxElevation|D|RO", CivCommon.MaxElevation(MyObj))
                    MyDic.Add("MaxGrade|D|RO", CivCommon.MaxGrade(MyObj))
                    MyDic.Add("MinElevation|D|RO", CivCommon.MinElevation(MyObj))
                    MyDic.Add("MinGrade|D|RO", CivCommon.MinGrade(MyObj))
                    MyDic.Add("PIPointsCount|I|RO", CivCommon.PIPointsCount(MyObj))
                    MyDic.Add("SiteName|S|RW", CivFeature.SiteName(MyObj))
                    MyDic.Add("StyleName|S|RW", MyObj.StyleName)
                End Using
            Case "AeccDbFitting"
                Using MyObj As PressureFitting = CType(OidVal.GetObject(ForRead), PressureFitting)
                    MyDic.Add("Name|S|RW", MyObj.Name)
                    MyDic.Add("Description|S|RW", MyObj.Description)
                    MyDic.Add("NetworkName|S|RO", MyObj.NetworkName)
                    MyDic.Add("PartDescription|S|RO", MyObj.PartDescription)
                    MyDic.Add("StyleName|S|RO", MyObj.StyleName)
                End Using
            Case "AeccDbPipe"
                Using MyObj As Pipe = CType(OidVal.GetObject(ForRead), Pipe)
                    MyDic.Add("Name|S|RW", MyObj.Name)
                    MyDic.Add("Description|S|RW", MyObj.Description)
                    MyDic.Add("NetworkName|S|RO", MyObj.NetworkName)
                    ' A structure name is added only for an end that has a valid structure id, so
                    ' pipes in one table can differ in columns; GetDataSet adds the missing ones
                    ' as String columns.
                    If MyObj.StartStructureId.IsValid Then
                        Dim ssinfo As [Structure] = CType(MyObj.StartStructureId.GetObject(ForRead), [Structure])
                        MyDic.Add("StartStructure|S|RO", ssinfo.Name)
                    End If
                    If MyObj.EndStructureId.IsValid Then
                        Dim esinfo As [Structure] = CType(MyObj.EndStructureId.GetObject(ForRead), [Structure])
                        MyDic.Add("EndStructure|S|RO", esinfo.Name)
                    End If
                    MyDic.Add("StartPoint.X|D|RW", MyObj.StartPoint.X)
                    MyDic.Add("StartPoint.Y|D|RW", MyObj.StartPoint.Y)
                    MyDic.Add("StartPoint.Z|D|RW", MyObj.StartPoint.Z)
                    MyDic.Add("EndPoint.X|D|RW", MyObj.EndPoint.X)
                    MyDic.Add("EndPoint.Y|D|RW", MyObj.EndPoint.Y)
                    MyDic.Add("EndPoint.Z|D|RW", MyObj.EndPoint.Z)
                    MyDic.Add("Bearing|D|RO", MyObj.Bearing)
                    MyDic.Add("CoverOfStartPoint|D|RO", MyObj.CoverOfStartPoint)
                    MyDic.Add("CoverOfEndPoint|D|RO", MyObj.CoverOfEndpoint)
                    MyDic.Add("FlowDirection|I|RO", MyObj.FlowDirection)
                    MyDic.Add("FlowRate|D|RW", MyObj.FlowRate)
                    MyDic.Add("InnerDiameterOrWidth|D|RO", MyObj.InnerDiameterOrWidth)
                    MyDic.Add("OuterDiameterOrWidth|D|RO", MyObj.OuterDiameterOrWidth)
                    MyDic.Add("InnerHeight|D|RO", MyObj.InnerHeight)
                    MyDic.Add("OuterHeight|D|RO", MyObj.OuterHeight)
                    MyDic.Add("Length2DCenterToCenter|D|RO", MyObj.Length2DCenterToCenter)
                    MyDic.Add("Length2DToInsideEdge|D|RO", MyObj.Length2DToInsideEdge)
                    MyDic.Add("Length3DCenterToCenter|D|RO", MyObj.Length3DCenterToCenter)
                    MyDic.Add("Length3DToInsideEdge|D|RO", MyObj.Length3DToInsideEdge)
                    MyDic.Add("Material|S|RO", MyObj.Material)
                    MyDic.Add("MaximumCover|D|RO", MyObj.MaximumCover)
                    MyDic.Add("MinimumCover|D|RO", MyObj.MinimumCover)
                    MyDic.Add("Radius|D|RO", MyObj.Radius)
                    MyDic.Add("RefSurfaceName|S|RO", MyObj.RefSurfaceName)
                    MyDic.Add("Slope|D|RO", MyObj.Slope)
                    ' When reading StartStation throws InvalidOperationException, both start
                    ' entries are filled with -9999.99 instead; the end pair below works the same
                    ' way.
                    Try
                        MyDic.Add("StartStation|D|RO", MyObj.StartStation)
                        MyDic.Add("StartOffset|D|RO", MyObj.StartOffset)
                    Catch ex As System.InvalidOperationException
                        MyDic.Add("StartStation|D|RO", -9999.99)
                        MyDic.Add("StartOffset|D|RO", -9999.99)
                    End Try
                    Try
                        MyDic.Add("EndStation|D|RO", MyObj.EndStation)
                        MyDic.Add("EndOffset|D|RO", MyObj.EndOffset)
                    Catch ex As System.InvalidOperationException
                        MyDic.Add("EndStation|D|RO", -9999.99)
                        MyDic.Add("EndOffset|D|RO", -9999.99)
                    End Try
                    MyDic.Add("WallThickness|D|RO", MyObj.WallThickness)
                End Using
            Case "AeccDbPressurePipe"
                Using MyObj As PressurePipe = CType(OidVal.GetObject(ForRead), PressurePipe)
                    MyDic.Add("Name|S|RW", MyObj.Name)
                    MyDic.Add("Description|S|RW", MyObj.Description)
                    MyDic.Add("NetworkName|S|RO", MyObj.NetworkName)
                    MyDic.Add("InnerDiameter|D|RO", MyObj.InnerDiameter)
                    MyDic.Add("OuterDiameter|D|RO", MyObj.OuterDiameter)
                    MyDic.Add("StartElevation|D|RO", MyObj.StartElevation)
                    MyDic.Add("EndElevation|D|RO", MyObj.EndElevation)
                    MyDic.Add("Length2DCenterToCenter|D|RO", MyObj.Length2DCenterToCenter)
                    MyDic.Add("Length3DCenterToCenter|D|RO", MyObj.Length3DCenterToCenter)
                    MyDic.Add("PartDescription|S|RO", MyObj.PartDescription)
                    MyDic.Add("Slope|D|RO", MyObj.Slope)
                    MyDic.Add("StyleName|S|RO", MyObj.StyleName)
                    MyDic.Add("WallThickness|D|RO", MyObj.WallThickness)
                End Using
            Case "AeccDbSampleLine"
                Using MyObj As SampleLine = CType(OidVal.GetObject(ForRead), SampleLine)
                    MyDic.Add("Name|S|RW", MyObj.Name)
                    MyDic.Add("Number|I|RW", MyObj.Number)
                    MyDic.Add("Description|S|RW", MyObj.Description)
                    MyDic.Add("Station|S|RO", MyObj.Station)
                    MyDic.Add("Vertices|I|RO", MyObj.Vertices.Count)
                End Using
            Case "AeccDbStructure"
                Using MyObj As [Structure] = CType(OidVal.GetObject(ForRead), [Structure])
                    MyDic.Add("Name|S|RW", MyObj.Name)
                    MyDic.Add("Description|S|RW", MyObj.Description)
                    MyDic.Add("NetworkName|S|RO", MyObj.NetworkName)
                    MyDic.Add("StartPoint.X|D|RW", MyObj.StartPoint.X)
                    MyDic.Add("StartPoint.Y|D|RW", MyObj.StartPoint.Y)
                    MyDic.Add("StartPoint.Z|D|RW", MyObj.StartPoint.Z)
                    MyDic.Add("EndPoint.X|D|RW", MyObj.EndPoint.X)
                    MyDic.Add("EndPoint.Y|D|RW", MyObj.EndPoint.Y)
                    MyDic.Add("EndPoint.Z|D|RW", MyObj.EndPoint.Z)
                    ' The entry appears only when at least one pipe is connected, holding the
                    ' names joined with commas, such as "P1,P2".
                    If MyObj.GetConnectedPipeNames.Length > 0 Then MyDic.Add("ConnectedPipes|S|RO",
                                                                                Join(MyObj.GetConnectedPipeNames, ","))
                    MyDic.Add("DiameterOrWidth|D|RO", MyObj.DiameterOrWidth)
                    MyDic.Add("FrameDiameter|D|RO", MyObj.FrameDiameter)
                    MyDic.Add("FrameHeight|D|RO", MyObj.FrameHeight)
                    MyDic.Add("Height|D|RO", MyObj.Height)
                    MyDic.Add("InnerDiameterOrWidth|D|RO", MyObj.InnerDiameterOrWidth)
                    MyDic.Add("Material|S|RO", MyObj.Material)
                    MyDic.Add("RimElevation|D|RW", MyObj.RimElevation)
                    MyDic.Add("RimToSumpHeight|D|RW", MyObj.RimToSumpHeight)
                    ' When reading Station throws a CivilException, both Station and Offset are
                    ' filled with -9999.99.
                    Try
                        MyDic.Add("Station|D|RO", MyObj.Station)
                        MyDic.Add("Offset|D|RO", MyObj.Offset)
                    Catch ex As Autodesk.Civil.CivilException
                        MyDic.Add("Station|D|RO", -9999.99)
                        MyDic.Add("Offset|D|RO", -9999.99)
                    End Try
                    MyDic.Add("SumpDepth|D|RW", MyObj.SumpDepth)
                    MyDic.Add("SumpElevation|D|RW", MyObj.SumpElevation)
                    MyDic.Add("WallThickness|D|RO", MyObj.WallThickness)
                End Using
        End Select

        ' Layer is added last for every id, so the id must refer to an Entity; otherwise this cast
        ' raises an exception.
        Using MyObj As Entity = CType(OidVal.GetObject(ForRead), Entity)
            MyDic.Add("Layer|S|RW", MyObj.Layer)
        End Using

        Return MyDic

    End Function

    ''' <summary>
    ''' Returns a new dictionary from ObjectClass.Name to DXF entity name on each call. Several
    ''' classes share a DXF name: three polyline classes give "POLYLINE" and six dimension classes
    ''' give "DIMENSION", so the mapping has no unique inverse. Looking up an unlisted class through
    ''' the indexer raises KeyNotFoundException.
    ''' </summary>
    Public Function DxfNameDict() As Dictionary(Of String, String)

        Dim DatDic As New Dictionary(Of String, String)

        DatDic.Add("AcDbArc", "ARC")
        DatDic.Add("AcDbBlockReference", "INSERT")
        DatDic.Add("AcDbCircle", "CIRCLE")
        DatDic.Add("AcDbFace", "3DFACE")
        DatDic.Add("AcDbFcf", "TOLERANCE")
        DatDic.Add("AcDbHatch", "HATCH")
        DatDic.Add("AcDbLeader", "LEADER")
        DatDic.Add("AcDbLine", "LINE")
        DatDic.Add("AcDbMLeader", "MULTILEADER")
        DatDic.Add("AcDbMline", "MLINE")
        DatDic.Add("AcDbMText", "MTEXT")
        DatDic.Add("AcDbPoint", "POINT")
        DatDic.Add("AcDbPolyline", "LWPOLYLINE")
        DatDic.Add("AcDb2dPolyline", "POLYLINE")
        DatDic.Add("AcDb3dPolyline", "POLYLINE")
        DatDic.Add("AcDbPolygonMesh", "POLYLINE")
        DatDic.Add("AcDbRasterImage", "IMAGE")
        DatDic.Add("AcDbRegion", "REGION")
        DatDic.Add("AcDbSpline", "SPLINE")
        DatDic.Add("AcDbTrace", "TRACE")
        DatDic.Add("AcDbTable", "ACAD_TABLE")
        DatDic.Add("AcDbText", "TEXT")

        DatDic.Add("AeccDbAlignment", "AECC_ALIGNMENT")
        DatDic.Add("AeccDbCatchmentArea", "AECC_CATCHMENT")
        DatDic.Add("AeccDbCogoPoint", "AECC_COGO_POINT")
        DatDic.Add("AeccDbFace", "AECC_PARCEL")
        DatDic.Add("AeccDbFeatureLine", "AECC_FEATURE_LINE")
        DatDic.Add("AeccDbFitting", "AECC_FITTING")
        DatDic.Add("AeccDbPipe", "AECC_PIPE")
        DatDic.Add("AeccDbPressurePipe", "AECC_PRESSUREPIPE")
        DatDic.Add("AeccDbSampleLine", "AECC_SAMPLE_LINE")
        DatDic.Add("AeccDbStructure", "AECC_STRUCTURE")

        DatDic.Add("AcDb2LineAngularDimension", "DIMENSION")
        DatDic.Add("AcDb3PointAngularDimension", "DIMENSION")
        DatDic.Add("AcDbAlignedDimension", "DIMENSION")
        DatDic.Add("AcDbOrdinateDimension", "DIMENSION")
        DatDic.Add("AcDbRadialDimension", "DIMENSION")
        DatDic.Add("AcDbRotatedDimension", "DIMENSION")

        Return DatDic

    End Function

#End Region

End Module
