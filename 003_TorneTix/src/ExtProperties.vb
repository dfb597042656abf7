' Turns drawing objects into a DataSet for table editing and writes edited tables back to those
' objects. PropertyDetails reads one object and returns values under keys of the form
' name|type|access. GetDataSet builds one DataTable per object class from those keys, using the
' type letter for the column type and the access flag as the column caption, and GetProperties
' flattens the same data to text. PutDataSet takes a DataSet back, finds each row's object by its
' Handle column, and writes columns not captioned RO into same-named entity properties through
' reflection and late binding, then selects the changed objects. Reads and writes go through
' ObjectId.GetObject, so callers need an open transaction on the drawing.
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Module ExtProperties

    ''' <summary>
    ''' Rows follow the order of OidLst within each class table. The DataSet is named from DwgName,
    ''' upper-cased with .DWG removed, so site.dwg becomes SITE. An empty list returns a DataSet
    ''' with that name and no tables.
    ''' </summary>
    Public Function GetDataSet(OidLst As List(Of ObjectId)) As DataSet
        Dim DatSet As New DataSet(DwgName(ActEdt).ToUpper.Replace(".DWG", ""))

        For Each ValOid As ObjectId In OidLst

            ' The runtime class name, e.g. AcDbLine, becomes the table name, and PutDataSet
            ' compares it with each row's object class, so a renamed table has none of its rows
            ' written.
            Dim Key As String = ValOid.ObjectClass.Name
            Dim Dict As Dictionary(Of String, Object) = PropertyDetails(ValOid)

            ' One table per class. The first object of a class makes its columns; later objects of
            ' that class fill the columns by name and add any column they have that is still missing.
            If Not DatSet.Tables.Contains(Key) Then DatSet.Tables.Add(Key)

            Dim Table As DataTable = DatSet.Tables(Key)
            ' The row is added before any new columns exist; a column created for a later object
            ' starts as DBNull in rows added earlier, e.g. a block with an extra attribute tag
            ' leaves that cell empty in the other block rows.
            Dim Row As DataRow = Table.Rows.Add

            For Each KVP As KeyValuePair(Of String, Object) In Dict
                ' Each key splits on the pipe into name, type letter and access flag:
                ' Center.X|D|RW gives a Double column named Center.X with caption RW.
                Dim Lst As New List(Of String)(KVP.Key.Split("|"c))
                If Not Table.Columns.Contains(Lst(0)) Then
                    Dim DcolName As New DataColumn With {.ColumnName = Lst(0)}
                    Select Case Lst(1)
                        Case "B" : DcolName.DataType = GetType(Boolean)
                        Case "D" : DcolName.DataType = GetType(Double)
                        Case "I" : DcolName.DataType = GetType(Integer)
                        Case "S" : DcolName.DataType = GetType(String)
                    End Select
                    ' The caption holds RO or RW, and PutDataSet reads it to skip read-only
                    ' columns, so it must not be replaced with display text.
                    DcolName.Caption = Lst(2)
                    Table.Columns.Add(DcolName)
                End If
                ' Set by column name rather than position, because later objects of the same class
                ' may bring a different set of keys.
                Row.Item(Lst(0)) = KVP.Value
            Next
        Next
        Return DatSet

    End Function

    ''' <summary>
    ''' Gives the same details as PropertyDetails as name-to-text pairs for one object, using
    ''' SplitFirst on the pipe to cut each key down to its name part. Values become text through
    ''' ToString in the current culture, so a Boolean shows as True or False. Angle entries keep
    ''' their .A name and their degree values.
    ''' </summary>
    Public Function GetProperties(OidVal As ObjectId) As Dictionary(Of String, String)

        Dim PropDict As New Dictionary(Of String, String)

        For Each KVP As KeyValuePair(Of String, Object) In PropertyDetails(OidVal)
            Dim Key As String = SplitFirst(KVP.Key, "|")
            Dim Val As String = KVP.Value.ToString
            PropDict.Add(Key, Val)
        Next
        Return PropDict

    End Function

    ''' <summary>
    ''' Only tables with a Handle column are read. Each row's handle must resolve to a valid object
    ''' whose class name equals the table name, so rows placed in another class's table are ignored.
    ''' Returns True once every table has been walked; an exception from a write or a conversion
    ''' leaves the method before that point.
    ''' </summary>
    Public Function PutDataSet(DatSet As DataSet) As Boolean
        ' ChgCount counts values actually written; ChgTotal counts objects whose rows were
        ' matched, changed or not. The final message reports both.
        Dim ChgCount As Integer = 0 : Dim ChgTotal As Integer = 0
        ' Gathers objects that received at least one write, for the selection made at the end.
        Dim OidLst As New List(Of ObjectId)
        Dim PutDone As Boolean = False
        For Each Table As DataTable In DatSet.Tables
            If Table.Columns.Contains("Handle") Then
                For Each Row As DataRow In Table.Rows
                    Dim Handle As String = Row("Handle")
                    Dim HandOid As ObjectId = ObjMix2Oid(Handle)
                    If HandOid.IsValid Then
                        If HandOid.ObjectClass.Name.Equals(Table.TableName) Then
                            ' Opened for write on every matched row, even one with no differing
                            ' cell, because the comparison happens column by column after opening.
                            Dim TypEnt As Entity = HandOid.GetObject(OpenMode.ForWrite)
                            ' Lookup is by exact property name on the runtime type, so a column
                            ' name must match a public property in case, e.g. Center and not
                            ' CENTER. Attribute tag columns from block references are upper-cased
                            ' and so normally match nothing.
                            Dim TypPropInfo As PropertyInfo() = TypEnt.GetType().GetProperties()
                            Dim PifDict As New Dictionary(Of String, PropertyInfo)
                            For Each ItmPropInfo As PropertyInfo In TypPropInfo
                                PifDict.Add(ItmPropInfo.Name, ItmPropInfo)
                            Next
                            ' Starts at 1, so the first column is never written back;
                            ' PropertyDetails adds Handle as its first key.
                            For Icol As Integer = 1 To Table.Columns.Count - 1
                                Dim ColName As String = Table.Columns(Icol).ColumnName
                                ' Columns captioned RO are skipped. Any other caption allows the
                                ' write, including the column name that a DataColumn shows when no
                                ' caption was set.
                                Dim SetIt As Boolean = IIf(Table.Columns(Icol).Caption = "RO", False, True)
                                If SetIt Then
                                    Dim PropName As String = ColName : Dim SubName As String = ""
                                    ' A name with a dot splits at its last dot: Center.Y gives
                                    ' property Center and part Y, Rotation.A gives Rotation and
                                    ' the degree marker A, and a plain name such as Radius keeps
                                    ' an empty part.
                                    If ColName.Contains(".") Then
                                        PropName = ColName.Substring(0, ColName.LastIndexOf(".")) : SubName = ColName.Substring(ColName.LastIndexOf(".") + 1)
                                    End If
                                    If PifDict.ContainsKey(PropName) Then
                                        Dim PropInfo As PropertyInfo = PifDict(PropName)
                                        ' CanWrite drops properties without a setter even when the
                                        ' column says RW.
                                        If PropInfo.CanWrite Then
                                            ' Only Double, Point2d, Point3d and String properties
                                            ' have a branch; columns for Boolean, Integer, enum or
                                            ' other property types fall through and are not
                                            ' written back.
                                            Select Case PropInfo.PropertyType.Name
                                                Case "Double"
                                                    ' The current value is read through late binding and
                                                    ' converted on assignment from Object; the cell must
                                                    ' hold a value that converts to Double.
                                                    Dim OldVal As Double = CallByName(TypEnt, PropName, CallType.Get)
                                                    Dim NewVal As Double = Row(Icol)
                                                    ' Columns with part A hold degrees and are turned
                                                    ' back into radians: 90 becomes 90 × π / 180 ≈
                                                    ' 1.5708. Angles without .A, such as RasterImage
                                                    ' Rotation or Hatch PatternAngle, are used as they
                                                    ' are.
                                                    NewVal = IIf(SubName = "A", NewVal * Math.PI / 180.0, NewVal)
                                                    ' Values within 0.00001 of the current one count as
                                                    ' unchanged, so small differences from the degree
                                                    ' round trip or from display rounding cause no
                                                    ' write.
                                                    If Not GenDouble.FuzzEqual(NewVal, OldVal, 0.00001) Then
                                                        ' A block reference rotation is applied as a
                                                        ' rotation transform about its insertion point
                                                        ' around the Z axis rather than by setting Rotation.
                                                        ' Going from 30° to 45° turns the reference by the
                                                        ' 15° difference, in radians.
                                                        If HandOid.ObjectClass.Name = "AcDbBlockReference" AndAlso PropName = "Rotation" Then
                                                            Dim BrefEnt As BlockReference = TypEnt
                                                            Dim RotVal As Double = NewVal - BrefEnt.Rotation
                                                            BrefEnt.TransformBy(Matrix3d.Rotation(RotVal, New Vector3d(0, 0, 1), BrefEnt.Position))
                                                        Else
                                                            CallByName(TypEnt, PropName, CallType.Set, NewVal)
                                                        End If
                                                        ' Called on every changed value, so an object
                                                        ' changed in several columns adds several to
                                                        ' ChgCount.
                                                        SupExtObjectId.CheckAdd(OidLst, HandOid)
                                                        ChgCount += 1
                                                    End If
                                                ' Point2d properties take one coordinate per column;
                                                ' the part letter picks the index, X for 0 and Y for
                                                ' 1, and the other coordinate keeps its current
                                                ' value.
                                                Case "Point2d"
                                                    Dim OldVal As Point2d = CallByName(TypEnt, PropName, CallType.Get)
                                                    Dim ValLst As New List(Of Double) From {OldVal.X, OldVal.Y}
                                                    ' Asc(SubName) - Asc("X") maps X, Y and Z to 0, 1
                                                    ' and 2; any other part letter gives an index
                                                    ' outside the list.
                                                    ValLst(Asc(SubName) - Asc("X")) = Row(Icol)
                                                    Dim NewVal As Point2d = New Point2d(ValLst(0), ValLst(1))
                                                    ' Both points are rounded to 5 decimals before
                                                    ' comparing, so a cell that differs only beyond that
                                                    ' is not written.
                                                    If Not SupExtPoint2d.Rounded(NewVal, 5).Equals(SupExtPoint2d.Rounded(OldVal, 5)) Then
                                                        CallByName(TypEnt, PropName, CallType.Set, NewVal)
                                                        SupExtObjectId.CheckAdd(OidLst, HandOid)
                                                        ChgCount += 1
                                                    End If
                                                ' Point3d columns come one per coordinate, e.g.
                                                ' Center.X, Center.Y and Center.Z. Each column reads
                                                ' the point again after the previous column's write,
                                                ' so editing X and Z in one row changes both.
                                                Case "Point3d"
                                                    Dim OldVal As Point3d = CallByName(TypEnt, PropName, CallType.Get)
                                                    Dim ValLst As New List(Of Double) From {OldVal.X, OldVal.Y, OldVal.Z}
                                                    ' With part Z the index is 2, so only the Z
                                                    ' coordinate is replaced.
                                                    ValLst(Asc(SubName) - Asc("X")) = Row(Icol)
                                                    Dim NewVal As Point3d = New Point3d(ValLst(0), ValLst(1), ValLst(2))
                                                    If Not SupExtPoint3d.Rounded(NewVal, 5).Equals(SupExtPoint3d.Rounded(OldVal, 5)) Then
                                                        CallByName(TypEnt, PropName, CallType.Set, NewVal)
                                                        SupExtObjectId.CheckAdd(OidLst, HandOid)
                                                        ChgCount += 1
                                                    End If
                                                Case "String"
                                                    Dim OldVal As String = CallByName(TypEnt, PropName, CallType.Get)
                                                    Dim NewVal As String = Row(Icol)
                                                    ' The compare is case-sensitive, so an edit that
                                                    ' only changes letter case is written.
                                                    If Not NewVal.Equals(OldVal) Then
                                                        CallByName(TypEnt, PropName, CallType.Set, NewVal)
                                                        SupExtObjectId.CheckAdd(OidLst, HandOid)
                                                        ChgCount += 1
                                                    End If
                                            End Select
                                        End If
                                    End If
                                End If
                            Next
                            ' Runs for each matched object after all its columns, whether or not
                            ' anything was written.
                            SupExtEntity.Update(TypEnt)
                            ChgTotal += 1
                        End If
                    End If
                Next
            End If
        Next
        PutDone = True
        ' Three matched rows with two edited cells report Total of (3) Valid Handles (2) Changes
        ' Processed.
        EchoString(ActEdt, "DS: Total of (" & ChgTotal & ") Valid Handles (" & ChgCount & ") Changes Processed.", True)
        ' The selection changes only when something was written, so an unedited DataSet leaves the
        ' current selection as it is.
        If OidLst.Count > 0 Then
            SetSelection(ActEdt, OidLst)
        End If
        Return PutDone

    End Function

    Private Function PropertyDetails(OidVal As ObjectId) As Dictionary(Of String, Object)
        Dim ObjDxfNam As String = OidVal.ObjectClass.Name
        Dim PropDict As New Dictionary(Of String, Object)
        ' PutDataSet resolves this handle text back to the object, so it stays read-only.
        PropDict.Add("Handle|S|RO", HandleString(OidVal))
        Select Case ObjDxfNam
            Case "AcDbArc"
                Using Arc As Arc = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Area|D|RO", Arc.Area)
                    PropDict.Add("Center.X|D|RW", Arc.Center.X)
                    PropDict.Add("Center.Y|D|RW", Arc.Center.Y)
                    PropDict.Add("Center.Z|D|RW", Arc.Center.Z)
                    ' Angle keys end in .A and carry degrees; PutDataSet converts .A columns back
                    ' to radians before writing.
                    PropDict.Add("EndAngle.A|D|RW", GenConvert.Rad2Deg(Arc.EndAngle))
                    PropDict.Add("Radius|D|RW", Arc.Radius)
                    PropDict.Add("StartAngle.A|D|RW", GenConvert.Rad2Deg(Arc.StartAngle))
                    PropDict.Add("Thickness|D|RW", Arc.Thickness)
                End Using
            Case "AcDbBlockReference"
                Using BlkRef As BlockReference = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Name|S|RW", BlkRef.Name)
                    PropDict.Add("Position.X|D|RW", BlkRef.Position.X)
                    PropDict.Add("Position.Y|D|RW", BlkRef.Position.Y)
                    PropDict.Add("Position.Z|D|RW", BlkRef.Position.Z)
                    ' Shown in degrees; an edited value is applied in PutDataSet as a rotation of
                    ' the whole reference.
                    PropDict.Add("Rotation.A|D|RW", GenConvert.Rad2Deg(BlkRef.Rotation))
                    ' Each attribute becomes a String column named by its upper-cased tag, so tags
                    ' that differ only in case share one column.
                    Dim Atcoll As AttributeCollection = BlkRef.AttributeCollection
                    For Each TypOid As ObjectId In Atcoll
                        Dim Attr As AttributeReference = TypOid.GetObject(OpenMode.ForRead)
                        Dim Key As String = Attr.Tag.ToUpper & "|S|RW"
                        ' A repeated tag is appended after a space: two attributes tagged NOTE
                        ' holding A and B give NOTE = A B.
                        If PropDict.ContainsKey(Key) Then
                            PropDict(Key) += " " & Attr.TextString
                        Else
                            PropDict.Add(Key, Attr.TextString)
                        End If
                    Next
                End Using
            Case "AcDbCircle"
                Using Circle As Circle = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Area|D|RO", Circle.Area)
                    PropDict.Add("Center.X|D|RW", Circle.Center.X)
                    PropDict.Add("Center.Y|D|RW", Circle.Center.Y)
                    PropDict.Add("Center.Z|D|RW", Circle.Center.Z)
                    PropDict.Add("Radius|D|RW", Circle.Radius)
                    PropDict.Add("Circumference|D|RO", Circle.Circumference)
                    PropDict.Add("Diameter|D|RO", Circle.Diameter)
                    PropDict.Add("Thickness|D|RW", Circle.Thickness)
                End Using
            Case "AcDbFace"
                Using Face As Face = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("IsPlanar|B|RO", Face.IsPlanar)
                End Using
            Case "AcDbHatch"
                Using Hatch As Hatch = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Area|D|RO", Hatch.Area)
                    ' Annotative is stored as text in a String column.
                    PropDict.Add("Annotative|S|RO", Hatch.Annotative.ToString)
                    PropDict.Add("Elevation|D|RW", Hatch.Elevation)
                    PropDict.Add("IsPlanar|B|RO", Hatch.IsPlanar)
                    ' Origin is a Point2d, so it has only X and Y columns, and PutDataSet handles
                    ' them in its Point2d branch.
                    PropDict.Add("Origin.X|D|RW", Hatch.Origin.X)
                    PropDict.Add("Origin.Y|D|RW", Hatch.Origin.Y)
                    PropDict.Add("PatternAngle|D|RW", Hatch.PatternAngle)
                    PropDict.Add("PatternScale|D|RW", Hatch.PatternScale)
                    PropDict.Add("PatternName|S|RO", Hatch.PatternName)
                    PropDict.Add("PatternType|S|RO", Hatch.PatternType.ToString)
                End Using
            Case "AcDbLeader"
                Using Leader As Leader = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("StartPoint.X|D|RW", Leader.StartPoint.X)
                    PropDict.Add("StartPoint.Y|D|RW", Leader.StartPoint.Y)
                    PropDict.Add("StartPoint.Z|D|RW", Leader.StartPoint.Z)
                End Using
            Case "AcDbLine"
                Using Line As Line = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Angle.A|D|RO", GenConvert.Rad2Deg(Line.Angle))
                    PropDict.Add("Length|D|RO", Line.Length)
                    PropDict.Add("StartPoint.X|D|RW", Line.StartPoint.X)
                    PropDict.Add("StartPoint.Y|D|RW", Line.StartPoint.Y)
                    PropDict.Add("StartPoint.Z|D|RW", Line.StartPoint.Z)
                    PropDict.Add("EndPoint.X|D|RW", Line.EndPoint.X)
                    PropDict.Add("EndPoint.Y|D|RW", Line.EndPoint.Y)
                    PropDict.Add("EndPoint.Z|D|RW", Line.EndPoint.Z)
                    PropDict.Add("Thickness|D|RW", Line.Thickness)
                End Using
            Case "AcDbMline"
                Using Mline As Mline = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Closed|B|RW", Mline.IsClosed)
                    PropDict.Add("NumberOfVertices|I|RO", Mline.NumberOfVertices)
                    PropDict.Add("Scale|D|RW", Mline.Scale)
                End Using
            Case "AcDbMLeader"
                Using MLeader As MLeader = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("ArrowSize|D|RW", MLeader.ArrowSize)
                    PropDict.Add("BlockScale|D|RW", MLeader.BlockScale)
                    PropDict.Add("TextHeight|D|RW", MLeader.TextHeight)
                    PropDict.Add("TextLocation.X|D|RW", MLeader.TextLocation.X)
                    PropDict.Add("TextLocation.Y|D|RW", MLeader.TextLocation.Y)
                    PropDict.Add("TextLocation.Z|D|RW", MLeader.TextLocation.Z)
                End Using
            Case "AcDbMText"
                Using MText As MText = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("ActualHeight|D|RO", MText.ActualHeight)
                    PropDict.Add("ActualWidth|D|RO", MText.ActualWidth)
                    ' Attachment is an enum, held here in an Integer column.
                    PropDict.Add("Attachment|I|RW", MText.Attachment)
                    PropDict.Add("Contents|S|RW", MText.Contents)
                    PropDict.Add("Height|D|RW", MText.Height)
                    PropDict.Add("Location.X|D|RW", MText.Location.X)
                    PropDict.Add("Location.Y|D|RW", MText.Location.Y)
                    PropDict.Add("Location.Z|D|RW", MText.Location.Z)
                    PropDict.Add("Rotation.A|D|RW", GenConvert.Rad2Deg(MText.Rotation))
                    ' Text holds the plain form of the contents and is read-only; edits go through
                    ' the Contents column.
                    PropDict.Add("Text|S|RO", MText.Text)
                    PropDict.Add("Width|D|RW", MText.Width)
                End Using
            Case "AcDbPoint"
                Using DBPoint As DBPoint = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Position.X|D|RW", DBPoint.Position.X)
                    PropDict.Add("Position.Y|D|RW", DBPoint.Position.Y)
                    PropDict.Add("Position.Z|D|RW", DBPoint.Position.Z)
                    PropDict.Add("Thickness|D|RW", DBPoint.Thickness)
                End Using
            Case "AcDbPolyline"
                Using Polyline As Polyline = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Area|D|RO", Polyline.Area)
                    PropDict.Add("Closed|B|RW", Polyline.Closed)
                    PropDict.Add("ConstantWidth|D|RW", Polyline.ConstantWidth)
                    PropDict.Add("Elevation|D|RW", Polyline.Elevation)
                    PropDict.Add("Length|D|RW", Polyline.Length)
                    PropDict.Add("NumberOfVertices|I|RO", Polyline.NumberOfVertices)
                    PropDict.Add("Plinegen|B|RW", Polyline.Plinegen)
                    PropDict.Add("Thickness|D|RW", Polyline.Thickness)
                End Using
            Case "AcDb2dPolyline"
                Using Polyline2 As Polyline2d = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Area|D|RO", Polyline2.Area)
                    PropDict.Add("Closed|B|RW", Polyline2.Closed)
                    PropDict.Add("ConstantWidth|D|RW", Polyline2.ConstantWidth)
                    PropDict.Add("Elevation|D|RW", Polyline2.Elevation)
                    PropDict.Add("Length|D|RO", Polyline2.Length)
                    PropDict.Add("Thickness|D|RW", Polyline2.Thickness)
                End Using
            Case "AcDb3dPolyline"
                Using Polyline3 As Polyline3d = OidVal.GetObject(OpenMode.ForRead)
                    ' Area is computed only for a closed 3D polyline, from its points through
                    ' SupExtPoint3d.Area; an open one reports 0.0.
                    PropDict.Add("Area|D|RO", IIf(Polyline3.Closed, SupExtPoint3d.Area(SupExtEntity.Points(Polyline3, -1.0)), 0.0))
                    PropDict.Add("Length|D|RO", Polyline3.Length)
                End Using
            Case "AcDbPolygonMesh"
            Case "AcDbRasterImage"
                Using RasterImage As RasterImage = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Position.X|D|RW", RasterImage.Position.X)
                    PropDict.Add("Position.Y|D|RW", RasterImage.Position.Y)
                    PropDict.Add("Position.Z|D|RW", RasterImage.Position.Z)
                    PropDict.Add("Brightness|D|RW", RasterImage.Brightness)
                    PropDict.Add("Contrast|D|RW", RasterImage.Contrast)
                    PropDict.Add("Fade|D|RW", RasterImage.Fade)
                    PropDict.Add("Height|D|RW", RasterImage.Height)
                    PropDict.Add("ImageHeight|D|RW", RasterImage.ImageHeight)
                    PropDict.Add("ImageTransparency|B|RW", RasterImage.ImageTransparency)
                    PropDict.Add("ImageWidth|D|RW", RasterImage.ImageWidth)
                    PropDict.Add("IsClipped|B|RW", RasterImage.IsClipped)
                    PropDict.Add("Name|S|RW", RasterImage.Name)
                    PropDict.Add("Path|S|RW", RasterImage.Path)
                    PropDict.Add("Rotation|D|RW", RasterImage.Rotation)
                    PropDict.Add("Scale|D|RW", RasterImage.Scale)
                    PropDict.Add("ShowImage|B|RW", RasterImage.ShowImage)
                    PropDict.Add("Width|D|RW", RasterImage.Width)
                End Using
            Case "AcDbSpline"
                Using Spline As Spline = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Area|D|RO", Spline.Area)
                    PropDict.Add("Closed|B|RO", Spline.Closed)
                    PropDict.Add("Degree|D|RO", Spline.Degree)
                    PropDict.Add("IsPlanar|B|RO", Spline.IsPlanar)
                    PropDict.Add("IsRational|B|RO", Spline.IsRational)
                    PropDict.Add("NumControlPoints|I|RO", Spline.NumControlPoints)
                End Using
            Case "AcDbTable"
                Using Table As Table = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Position.X|D|RW", Table.Position.X)
                    PropDict.Add("Position.Y|D|RW", Table.Position.Y)
                    PropDict.Add("Position.Z|D|RW", Table.Position.Z)
                    PropDict.Add("Height|D|RW", Table.Height)
                    PropDict.Add("Rotation.A|D|RW", GenConvert.Rad2Deg(Table.Rotation))
                    PropDict.Add("BreakEnabled|B|RW", Table.BreakEnabled)
                End Using
            Case "AcDbText"
                Using Text As DBText = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("AlignmentPoint.X|D|RW", Text.AlignmentPoint.X)
                    PropDict.Add("AlignmentPoint.Y|D|RW", Text.AlignmentPoint.Y)
                    PropDict.Add("AlignmentPoint.Z|D|RW", Text.AlignmentPoint.Z)
                    PropDict.Add("Position.X|D|RW", Text.Position.X)
                    PropDict.Add("Position.Y|D|RW", Text.Position.Y)
                    PropDict.Add("Position.Z|D|RW", Text.Position.Z)
                    PropDict.Add("Height|D|RW", Text.Height)
                    PropDict.Add("Rotation.A|D|RW", GenConvert.Rad2Deg(Text.Rotation))
                    PropDict.Add("Text|S|RO", Text.TextString)
                End Using
            Case "AeccDbAlignment"
                Using Align As Autodesk.Civil.DatabaseServices.Alignment = OidVal.GetObject(OpenMode.ForRead)
                    ' Area2D comes from SupExtCurve.Area2D rather than from a property of the
                    ' alignment.
                    PropDict.Add("Area2D|D|RO", SupExtCurve.Area2D(Align))
                    PropDict.Add("Closed|B|RO", Align.Closed)
                    PropDict.Add("Description|S|RW", Align.Description)
                    PropDict.Add("EndingStation|D|RO", Align.EndingStation)
                    PropDict.Add("Length|D|RO", Align.Length)
                    PropDict.Add("Name|S|RW", Align.Name)
                    PropDict.Add("StartingStation|D|RO", Align.StartingStation)
                    PropDict.Add("SiteNamea|S|RO", Align.SiteName)
                End Using
            Case "AeccDbCatchmentArea"
                Using [Catch] As Autodesk.Civil.DatabaseServices.Catchment = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Name|S|RW", [Catch].Name)
                    PropDict.Add("Description|S|RW", [Catch].Description)
                    PropDict.Add("Area|D|RO", [Catch].Area2d)
                    PropDict.Add("ImperviousArea|D|RO", [Catch].ImperviousArea)
                    PropDict.Add("ManningsCoefficient|D|RO", [Catch].ManningsCoefficient)
                    PropDict.Add("Perimeter2D|D|RO", [Catch].Perimeter2d)
                    PropDict.Add("RunoffCoefficient|D|RO", [Catch].RunoffCoefficient)
                    PropDict.Add("TimeOfConcentration|D|RO", [Catch].TimeOfConcentration)
                    ' Discharge point and reference surface name are added only when a reference
                    ' surface id is valid, so catchments without one leave those cells empty in
                    ' the shared table.
                    If [Catch].ReferenceSurfaceId.IsValid Then
                        PropDict.Add("DischargePoint.X|D|RO", [Catch].DischargePoint.X)
                        PropDict.Add("DischargePoint.Y|D|RO", [Catch].DischargePoint.Y)
                        PropDict.Add("DischargePoint.Z|D|RO", [Catch].DischargePoint.Z)
                        PropDict.Add("ReferenceSurfaceName|S|RO", [Catch].ReferenceSurfaceName)
                    End If
                End Using
            Case "AeccDbCogoPoint"
                Using Cogo As Autodesk.Civil.DatabaseServices.CogoPoint = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("PointName|S|RW", Cogo.PointName)
                    PropDict.Add("PointNumber|I|RW", Cogo.PointNumber)
                    PropDict.Add("Northing|D|RW", Cogo.Northing)
                    PropDict.Add("Easting|D|RW", Cogo.Easting)
                    PropDict.Add("Elevation|D|RW", Cogo.Elevation)
                    PropDict.Add("RawDescription|S|RW", Cogo.RawDescription)
                    PropDict.Add("FullDescription|S|RO", Cogo.FullDescription)
                    ' Convergence, grid, latitude, longitude and scale values are added only when
                    ' the CGEOCS system variable passes GenStrings.IsValid; Latitude and Longitude
                    ' are degree columns.
                    If GenStrings.IsValid(Application.GetSystemVariable("CGEOCS").ToString) Then
                        PropDict.Add("Convergence.A|D|RO", GenConvert.Rad2Deg(Cogo.Convergence))
                        PropDict.Add("GridNorthing|D|RW", Cogo.GridNorthing)
                        PropDict.Add("GridEasting|D|RW", Cogo.GridEasting)
                        PropDict.Add("Latitude.A|D|RW", GenConvert.Rad2Deg(Cogo.Latitude))
                        PropDict.Add("Longitude.A|D|RW", GenConvert.Rad2Deg(Cogo.Longitude))
                        PropDict.Add("Scale|D|RO", Cogo.Scale)
                    End If
                End Using
            Case "AeccDbFace"
                Using Face As Autodesk.Civil.DatabaseServices.Parcel = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Name|S|RW", Face.Name)
                    PropDict.Add("Number|I|RW", Face.Number)
                    PropDict.Add("Description|S|RW", Face.Description)
                    PropDict.Add("Area|D|RO", Face.Area)
                    ' Address and TaxId are read through CivCommon helpers rather than directly
                    ' from the parcel.
                    PropDict.Add("Address|S|RW", CivCommon.Address(Face))
                    PropDict.Add("TaxId|I|RW", CivCommon.TaxId(Face))
                End Using
            Case "AeccDbFeatureLine"
                Using FtrLine As Autodesk.Civil.DatabaseServices.FeatureLine = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Name|S|RW", FtrLine.Name)
                    PropDict.Add("Description|S|RW", FtrLine.Description)
                    PropDict.Add("Area|D|RO", FtrLine.Area)
                    PropDict.Add("ElevationPointsCount|I|RO", FtrLine.ElevationPointsCount)
                    PropDict.Add("Length2D|D|RO", FtrLine.Length2D)
                    PropDict.Add("Length3D|D|RO", FtrLine.Length3D)
                    PropDict.Add("MaxElevation|D|RO", FtrLine.MaxElevation)
                    PropDict.Add("MaxGrade|D|RO", FtrLine.MaxGrade)
                    PropDict.Add("MinElevation|D|RO", FtrLine.MinElevation)
                    PropDict.Add("MinGrade|D|RO", FtrLine.MinGrade)
                    PropDict.Add("PIPointsCount|I|RO", FtrLine.PIPointsCount)
                    PropDict.Add("SiteName|S|RW", CivFeature.SiteName(FtrLine))
                    PropDict.Add("StyleName|S|RW", FtrLine.StyleName)
                End Using
            Case "AeccDbFitting"
                Using Fitting As Autodesk.Civil.DatabaseServices.PressureFitting = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Name|S|RW", Fitting.Name)
                    PropDict.Add("Description|S|RW", Fitting.Description)
                    PropDict.Add("NetworkName|S|RO", Fitting.NetworkName)
                    PropDict.Add("PartDescription|S|RO", Fitting.PartDescription)
                    PropDict.Add("PartFamilyName|S|RO", Fitting.PartFamilyName)
                    PropDict.Add("PartType|I|RO", Fitting.PartType)
                    PropDict.Add("StyleName|S|RO", Fitting.StyleName)
                End Using
            Case "AeccDbPipe"
                Using Pipe As Autodesk.Civil.DatabaseServices.Pipe = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Name|S|RW", Pipe.Name)
                    PropDict.Add("Description|S|RW", Pipe.Description)
                    PropDict.Add("NetworkName|S|RO", Pipe.NetworkName)
                    ' Structure names are looked up only for ends with a valid structure id; a
                    ' pipe missing one has no value in that column.
                    If Pipe.StartStructureId.IsValid Then
                        Dim Struc1 As Autodesk.Civil.DatabaseServices.Structure = Pipe.StartStructureId.GetObject(OpenMode.ForRead)
                        PropDict.Add("StartStructure|S|RO", Struc1.Name)
                    End If
                    If Pipe.EndStructureId.IsValid Then
                        Dim Struc2 As Autodesk.Civil.DatabaseServices.Structure = Pipe.EndStructureId.GetObject(OpenMode.ForRead)
                        PropDict.Add("EndStructure|S|RO", Struc2.Name)
                    End If
                    PropDict.Add("StartPoint.X|D|RW", Pipe.StartPoint.X)
                    PropDict.Add("StartPoint.Y|D|RW", Pipe.StartPoint.Y)
                    PropDict.Add("StartPoint.Z|D|RW", Pipe.StartPoint.Z)
                    PropDict.Add("EndPoint.X|D|RW", Pipe.EndPoint.X)
                    PropDict.Add("EndPoint.Y|D|RW", Pipe.EndPoint.Y)
                    PropDict.Add("EndPoint.Z|D|RW", Pipe.EndPoint.Z)
                    PropDict.Add("Bearing|D|RO", Pipe.Bearing)
                    PropDict.Add("CoverOfStartPoint|D|RO", Pipe.CoverOfStartPoint)
                    PropDict.Add("CoverOfEndPoint|D|RO", Pipe.CoverOfEndpoint)
                    PropDict.Add("FlowDirection|I|RO", Pipe.FlowDirection)
                    PropDict.Add("FlowRate|D|RW", Pipe.FlowRate)
                    PropDict.Add("InnerDiameterOrWidth|D|RO", Pipe.InnerDiameterOrWidth)
                    PropDict.Add("OuterDiameterOrWidth|D|RO", Pipe.OuterDiameterOrWidth)
                    PropDict.Add("InnerHeight|D|RO", Pipe.InnerHeight)
                    PropDict.Add("OuterHeight|D|RO", Pipe.OuterHeight)
                    PropDict.Add("Length2DCenterToCenter|D|RO", Pipe.Length2DCenterToCenter)
                    PropDict.Add("Length2DToInsideEdge|D|RO", Pipe.Length2DToInsideEdge)
                    PropDict.Add("Length3DCenterToCenter|D|RO", Pipe.Length3DCenterToCenter)
                    PropDict.Add("Length3DToInsideEdge|D|RO", Pipe.Length3DToInsideEdge)
                    PropDict.Add("Material|S|RO", Pipe.Material)
                    PropDict.Add("MaximumCover|D|RO", Pipe.MaximumCover)
                    PropDict.Add("MinimumCover|D|RO", Pipe.MinimumCover)
                    PropDict.Add("Radius|D|RO", Pipe.Radius)
                    PropDict.Add("RefSurfaceName|S|RO", Pipe.RefSurfaceName)
                    PropDict.Add("Slope|D|RO", Pipe.Slope)
                    '    Messsage: start station and offset not defined for drain 
                    Try
                        PropDict.Add("StartStation|D|RO", Pipe.StartStation)
                        PropDict.Add("StartOffset|D|RO", Pipe.StartOffset)
                    Catch ex As InvalidOperationException
                        PropDict.Add("StartStation|D|RO", -9999.99)
                        PropDict.Add("StartOffset|D|RO", -9999.99)
                    End Try
                    ' The end station and offset get the same -9999.99 handling as the start.
                    Try
                        PropDict.Add("EndStation|D|RO", Pipe.EndStation)
                        PropDict.Add("EndOffset|D|RO", Pipe.EndOffset)
                    Catch ex As InvalidOperationException
                        PropDict.Add("EndStation|D|RO", -9999.99)
                        PropDict.Add("EndOffset|D|RO", -9999.99)
                    End Try
                    PropDict.Add("WallThickness|D|RO", Pipe.WallThickness)
                End Using
            Case "AeccDbPressurePipe"
                Using Pipe As Autodesk.Civil.DatabaseServices.PressurePipe = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Name|S|RW", Pipe.Name)
                    PropDict.Add("Description|S|RW", Pipe.Description)
                    PropDict.Add("NetworkName|S|RO", Pipe.NetworkName)
                    PropDict.Add("InnerDiameter|D|RO", Pipe.InnerDiameter)
                    PropDict.Add("OuterDiameter|D|RO", Pipe.OuterDiameter)
                    PropDict.Add("StartElevation|D|RO", Pipe.StartElevation)
                    PropDict.Add("EndElevation|D|RO", Pipe.EndElevation)
                    PropDict.Add("Length2DCenterToCenter|D|RO", Pipe.Length2DCenterToCenter)
                    PropDict.Add("Length3DCenterToCenter|D|RO", Pipe.Length3DCenterToCenter)
                    PropDict.Add("PartDescription|S|RO", Pipe.PartDescription)
                    PropDict.Add("PartFamilyName|S|RO", Pipe.PartFamilyName)
                    PropDict.Add("PartType|I|RO", Pipe.PartType)
                    PropDict.Add("Slope|D|RO", Pipe.Slope)
                    PropDict.Add("StyleName|S|RO", Pipe.StyleName)
                    PropDict.Add("WallThickness|D|RO", Pipe.WallThickness)
                End Using
            Case "AeccDbSampleLine"
                Using Line As Autodesk.Civil.DatabaseServices.SampleLine = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Name|S|RW", Line.Name)
                    PropDict.Add("Number|I|RW", Line.Number)
                    PropDict.Add("Description|S|RW", Line.Description)
                    PropDict.Add("Station|S|RO", Line.Station)
                    PropDict.Add("Vertices|I|RO", Line.Vertices.Count)
                End Using
            Case "AeccDbStructure"
                Using Struc As Autodesk.Civil.DatabaseServices.Structure = OidVal.GetObject(OpenMode.ForRead)
                    PropDict.Add("Name|S|RW", Struc.Name)
                    PropDict.Add("Description|S|RW", Struc.Description)
                    PropDict.Add("NetworkName|S|RO", Struc.NetworkName)
                    PropDict.Add("StartPoint.X|D|RW", Struc.StartPoint.X)
                    PropDict.Add("StartPoint.Y|D|RW", Struc.StartPoint.Y)
                    PropDict.Add("StartPoint.Z|D|RW", Struc.StartPoint.Z)
                    PropDict.Add("EndPoint.X|D|RW", Struc.EndPoint.X)
                    PropDict.Add("EndPoint.Y|D|RW", Struc.EndPoint.Y)
                    PropDict.Add("EndPoint.Z|D|RW", Struc.EndPoint.Z)
                    ' ConnectedPipes lists the pipe names joined by commas and is left out when no
                    ' pipe is connected.
                    If Struc.GetConnectedPipeNames.Length > 0 Then
                        PropDict.Add("ConnectedPipes|S|RO", Join(Struc.GetConnectedPipeNames, ","))
                    End If
                    PropDict.Add("DiameterOrWidth|D|RO", Struc.DiameterOrWidth)
                    PropDict.Add("FrameDiameter|D|RO", Struc.FrameDiameter)
                    PropDict.Add("FrameHeight|D|RO", Struc.FrameHeight)
                    PropDict.Add("Height|D|RO", Struc.Height)
                    PropDict.Add("InnerDiameterOrWidth|D|RO", Struc.InnerDiameterOrWidth)
                    PropDict.Add("Material|S|RO", Struc.Material)
                    PropDict.Add("RimElevation|D|RW", Struc.RimElevation)
                    PropDict.Add("RimToSumpHeight|D|RW", Struc.RimToSumpHeight)
                    ' Here the failure arrives as a CivilException; both keys then take -9999.99,
                    ' as they do for pipes.
                    Try
                        PropDict.Add("Station|D|RO", Struc.Station)
                        PropDict.Add("Offset|D|RO", Struc.Offset)
                    Catch ex As Autodesk.Civil.CivilException
                        PropDict.Add("Station|D|RO", -9999.99)
                        PropDict.Add("Offset|D|RO", -9999.99)
                    End Try
                    PropDict.Add("SumpDepth|D|RW", Struc.SumpDepth)
                    PropDict.Add("SumpElevation|D|RW", Struc.SumpElevation)
                    PropDict.Add("WallThickness|D|RO", Struc.WallThickness)
                End Using
        End Select
        ' Layer is read from the base Entity after the class case, so every object gets it as its
        ' last key, and it can be written back through the Layer property.
        Using Ent As Entity = OidVal.GetObject(OpenMode.ForRead)
            PropDict.Add("Layer|S|RW", Ent.Layer)
        End Using
        Return PropDict

    End Function

    ''' <summary>
    ''' Maps runtime class names, the same strings PropertyDetails switches on and GetDataSet uses
    ''' as table names, to DXF entity names. The mapping is many-to-one: three polyline classes give
    ''' POLYLINE and six dimension classes give DIMENSION, so it cannot be reversed into a
    ''' dictionary keyed by DXF name. Each call builds a new dictionary.
    ''' </summary>
    Public Function DxfNameDict() As Dictionary(Of String, String)

        Dim Dict As New Dictionary(Of String, String)

        Dict.Add("AcDbArc", "ARC")
        Dict.Add("AcDbBlockReference", "INSERT")
        Dict.Add("AcDbCircle", "CIRCLE")
        Dict.Add("AcDbFace", "3DFACE")
        ' AcDbFcf, AcDbRegion and AcDbTrace have no case in PropertyDetails, so objects of those
        ' classes yield only Handle and Layer.
        Dict.Add("AcDbFcf", "TOLERANCE")
        Dict.Add("AcDbHatch", "HATCH")
        Dict.Add("AcDbLeader", "LEADER")
        Dict.Add("AcDbLine", "LINE")
        Dict.Add("AcDbMLeader", "MULTILEADER")
        Dict.Add("AcDbMline", "MLINE")
        Dict.Add("AcDbMText", "MTEXT")
        Dict.Add("AcDbPoint", "POINT")
        Dict.Add("AcDbPolyline", "LWPOLYLINE")
        Dict.Add("AcDb2dPolyline", "POLYLINE")
        Dict.Add("AcDb3dPolyline", "POLYLINE")
        Dict.Add("AcDbPolygonMesh", "POLYLINE")
        Dict.Add("AcDbRasterImage", "IMAGE")
        Dict.Add("AcDbRegion", "REGION")
        Dict.Add("AcDbSpline", "SPLINE")
        Dict.Add("AcDbTrace", "TRACE")
        Dict.Add("AcDbTable", "ACAD_TABLE")
        Dict.Add("AcDbText", "TEXT")

        Dict.Add("AeccDbAlignment", "AECC_ALIGNMENT")
        Dict.Add("AeccDbCatchmentArea", "AECC_CATCHMENT")
        Dict.Add("AeccDbCogoPoint", "AECC_COGO_POINT")
        ' AeccDbFace is the class name that PropertyDetails reads as a Parcel.
        Dict.Add("AeccDbFace", "AECC_PARCEL")
        Dict.Add("AeccDbFeatureLine", "AECC_FEATURE_LINE")
        Dict.Add("AeccDbFitting", "AECC_FITTING")
        Dict.Add("AeccDbPipe", "AECC_PIPE")
        Dict.Add("AeccDbPressurePipe", "AECC_PRESSUREPIPE")
        Dict.Add("AeccDbSampleLine", "AECC_SAMPLE_LINE")
        Dict.Add("AeccDbStructure", "AECC_STRUCTURE")

        'Not yet in class map
        Dict.Add("AcDb2LineAngularDimension", "DIMENSION")
        Dict.Add("AcDb3PointAngularDimension", "DIMENSION")
        Dict.Add("AcDbAlignedDimension", "DIMENSION")
        Dict.Add("AcDbOrdinateDimension", "DIMENSION")
        Dict.Add("AcDbRadialDimension", "DIMENSION")
        Dict.Add("AcDbRotatedDimension", "DIMENSION")

        Return Dict

    End Function

End Module
