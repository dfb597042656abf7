' Provides drawing commands: outlining surface files with labelled boxes, importing DGN files
' through Map, exporting and importing ASCII points, rotating model space, scaling between unit
' systems or by separate axis factors, reading a table into a grid, three-point coordinate
' transformation and importing Trimble FXL feature definitions. Each command prompts through the
' active editor and stops when a prompt or dialog is not answered with OK. Most commands do their
' drawing work in one transaction on the active database, committed at the end. Prompt defaults
' are kept in the registry under C3DTools, in a section named after the command, so the next run
' offers the last answers.
#Region "Imports"

Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Aed = Autodesk.AutoCAD.EditorInput
Imports Axd = Autodesk.AutoCAD.DatabaseServices
Imports Axg = Autodesk.AutoCAD.Geometry

Imports Cds = Autodesk.Civil.DatabaseServices

Imports Map = Autodesk.Gis.Map

Imports System.IO
Imports System.Windows.Forms
#End Region

''' <summary>
''' The commands are public parameterless subs with no module-level fields, so whatever one run
''' leaves for the next goes through the registry.
''' </summary>
Public Module GenCmdUtils

#Region "Class Methods"

    ''' <summary>
    ''' The extension decides which reader opens each picked file. That reader supplies extents, a
    ''' point count and a projection code, and from them a closed polyline box and a centred MText
    ''' label are appended to model space. Files whose extents fail the validity check get no box
    ''' and no progress step. All boxes share one transaction, committed after the last file.
    ''' </summary>
    Public Sub FileExtents()
        ' Description
        ' 
        ' This function will add a rectangle with annotation around
        ' all selected file(s).
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim MyFileDialog As New OpenFileDialog

        ' The dialog filter is the sorted union of the cloud, grid and TIN import extensions, so
        ' one dialog accepts any supported surface type.
        Dim MyExtensions As New List(Of String)
        MyExtensions.AddRange(CloudSupport.CldImportFilters.ToArray)
        MyExtensions.AddRange(GridSupport.GrdImportFilters.ToArray)
        MyExtensions.AddRange(TinSupport.TinImportFilters.ToArray)
        MyExtensions.Sort()
        MyFileDialog.Filter = DotNetSupp.GenSystem.ExtFilters(MyExtensions)

        MyFileDialog.Title = "Select Surface Files"
        MyFileDialog.Multiselect = True
        ' The drawing's projection code is read once before the loop; when it is not a valid
        ' string, nothing is reprojected and boxes are drawn in file coordinates.
        Dim TargetCode As String = Project.DwgCodeGet
        If MyFileDialog.ShowDialog = DialogResult.OK Then
            ' Progress is sized from the upper bound of the file array, which is one less than the
            ' number of files picked.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:",
                                             MyFileDialog.FileNames.GetUpperBound(0))
            Using MyTrans As Axd.Transaction = SupExtDatabase.ActDbs.
                                                    TransactionManager.StartTransaction()
                Dim MyBtr As Axd.BlockTableRecord = SupExtDatabase.ModelSpace(
                                                                 SupExtDatabase.ActDbs,
                                                                 Axd.OpenMode.ForWrite)

                Dim MySrfFileItem As String
                For Each MySrfFileItem In MyFileDialog.FileNames

                    ' Count, code and extents are reset for every file, so a file with an
                    ' unmatched extension or a grid that fails IsValid keeps the default extents,
                    ' and the validity check below then decides whether it is drawn.
                    Dim MyPntCount As UInt32 = 0
                    Dim MyPrjCode As String = ""
                    Dim MyExtents As New Axd.Extents3d

                    ' Extensions are tested against the cloud, grid and TIN lists in that order
                    ' and the first match wins, so an extension listed twice is read by the
                    ' earlier reader.
                    If DotNetSupp.GenSystem.
                      ExtContains(CloudSupport.CldImportFilters,
                                  System.IO.Path.GetExtension(MySrfFileItem)) Then
                        ' The cloud reader is the only one held in a Using block; its HeaderCount
                        ' becomes the point figure in the label.
                        Using MyCldFile As New CloudFile
                            MyCldFile.Import(MySrfFileItem, True)
                            MyExtents = MyCldFile.Extents
                            MyPntCount = MyCldFile.HeaderCount
                            MyPrjCode = MyCldFile.ProjectCode
                        End Using
                    ElseIf DotNetSupp.GenSystem.
                      ExtContains(GridSupport.GrdImportFilters,
                                  System.IO.Path.GetExtension(MySrfFileItem)) Then
                        Dim MyGrdFile As New GridFile
                        MyGrdFile.Import(MySrfFileItem, True)
                        ' Grid values are taken only when IsValid succeeds; the point count is
                        ' rows times columns, so 200 rows by 150 columns label 30000 points.
                        If MyGrdFile.IsValid Then
                            MyExtents = MyGrdFile.Extents
                            MyPntCount = MyGrdFile.RowCount * MyGrdFile.ColumnCount
                            MyPrjCode = MyGrdFile.ProjectCode
                        End If
                        MyGrdFile = Nothing
                    ElseIf DotNetSupp.GenSystem.
                      ExtContains(TinSupport.TinImportFilters,
                                  System.IO.Path.GetExtension(MySrfFileItem)) Then
                        Dim MyTinFile As New TinFile
                        MyTinFile.Import(MySrfFileItem, True)
                        MyExtents = MyTinFile.Extents
                        MyPntCount = MyTinFile.PointCount
                        MyPrjCode = MyTinFile.ProjectCode
                        MyTinFile = Nothing
                    End If

                    ' Only files with valid extents produce a box, a label and a progress step.
                    If SupExtExtents3d.IsValid(MyExtents) Then
                        Dim MyPoints As List(Of Axg.Point3d) =
                             SupExtExtents3d.Points2D(MyExtents)

                        ' Reprojection runs only when the drawing has a target code. A file
                        ' without its own code gets one from Project.FindProjection using its
                        ' path, and if that is also empty the corners stay in file coordinates.
                        If DotNetSupp.GenStrings.IsValid(TargetCode) Then
                            If DotNetSupp.GenStrings.IsInvalid(MyPrjCode) Then
                                MyPrjCode = Project.FindProjection(MySrfFileItem)
                            End If
                            If DotNetSupp.GenStrings.IsValid(MyPrjCode) Then
                                MyPoints =
                                   Project.TransformPoints(MyPrjCode,
                                                           TargetCode, MyPoints)
                            End If
                        End If

                        ' The label text is built from the untransformed extents, so the sizes
                        ' shown are in the file's own coordinates even when the box itself was
                        ' reprojected.
                        Dim MyName As String =
                            System.IO.Path.GetFileNameWithoutExtension(MySrfFileItem)

                        Dim MyWidthTxt As String =
                                Format(MyExtents.MaxPoint.X -
                                       myExtents.MinPoint.X, "0.00")

                        Dim MyHeightTxt As String =
                                Format(MyExtents.MaxPoint.Y -
                                       myExtents.MinPoint.Y, "0.00")

                        Dim MyDepthTxt As String =
                                Format(MyExtents.MaxPoint.Z -
                                       myExtents.MinPoint.Z, "0.00")

                        ' Label lines are joined with CrLf and turned into MText breaks later;
                        ' extents of 120.456 by 80 by 5.25 give a second line of (120.46w
                        ' 80.00h5.25d).
                        MyName = MyName & vbCrLf & "(" & MyWidthTxt & "w " & MyHeightTxt & "h"
                        ' Depth is tested after formatting to two decimals, so a depth of 0.004
                        ' becomes 0.00 and is left out of the size line.
                        If System.Math.Abs(DotNetSupp.GenStrings.
                           ToDouble(MyDepthTxt)) > 0 Then
                            MyName = MyName & MyDepthTxt & "d"
                        End If
                        MyName = MyName & ")"

                        ' The elevation range line tests the raw depth, not the formatted one, so
                        ' any positive depth adds a line such as 10.00 to 15.25.
                        If (MyExtents.MaxPoint.Z - MyExtents.MinPoint.Z) > 0 Then
                            MyName = MyName & vbCrLf &
                                     Format(MyExtents.MinPoint.Z, "0.00") & " to " &
                                     Format(MyExtents.MaxPoint.Z, "0.00")
                        End If

                        If MyPntCount > 0 Then
                            MyName = MyName & vbCrLf & "(" &
                                     Format(MyPntCount, "0") & ") Points"
                        End If

                        If DotNetSupp.GenStrings.IsValid(MyPrjCode) Then
                            MyName = MyName & vbCrLf & MyPrjCode
                        End If

                        ' Vertices come from the first four entries of the corner list; bulge and
                        ' both widths are zero, giving straight thin edges.
                        Dim MyPolyLine As New Axd.Polyline(4)
                        MyPolyLine.SetDatabaseDefaults()
                        For MyCounter As Integer = 0 To 3
                            MyPolyLine.AddVertexAt(MyCounter,
                                                   SupExtPoint3d.To2D(MyPoints(MyCounter)),
                                                   0, 0, 0)
                        Next
                        ' The box sits at the top elevation and its negative thickness extrudes it
                        ' down to the bottom: Z from 10 to 15 gives elevation 15 and thickness -5,
                        ' while flat data gives thickness 0.
                        MyPolyLine.Elevation = myExtents.MaxPoint.Z
                        MyPolyLine.Thickness = 0 - (myExtents.MaxPoint.Z -
                                                   myExtents.MinPoint.Z)
                        MyPolyLine.Closed = True
                        MyBtr.AppendEntity(MyPolyLine)
                        MyTrans.AddNewlyCreatedDBObject(MyPolyLine, True)

                        Dim MyAnnotation As New Axd.MText
                        MyAnnotation.SetDatabaseDefaults()
                        MyAnnotation.Attachment =
                            Axd.AttachmentPoint.MiddleCenter
                        ' The label centre comes from the polyline's geometric extents, so it
                        ' follows the drawn and possibly reprojected box rather than the raw file
                        ' extents.
                        MyAnnotation.Location =
                            SupExtExtents3d.Center(MyPolyLine.GeometricExtents)
                        ' \P is the MText paragraph break; each CrLf in the assembled label
                        ' becomes one.
                        MyAnnotation.Contents = MyName.Replace(vbCrLf, "\P")

                        ' The factor makes the label 75 percent as wide as the box. A box 100 wide
                        ' and text with an ActualWidth of 20 give 3.75, so the text then spans 75
                        ' units. ActualWidth is measured at the database default text height,
                        ' before any scaling.
                        Dim MyAnnotScale As Double =
                            ((MyPolyLine.GeometricExtents.MaxPoint.X -
                              MyPolyLine.GeometricExtents.MinPoint.X) /
                             MyAnnotation.ActualWidth * 0.75)
                        ' Scaling about the label's own location keeps it centred in the box while
                        ' it grows or shrinks.
                        MyAnnotation.TransformBy(
                            Axg.Matrix3d.Scaling(MyAnnotScale,
                                                 MyAnnotation.Location))

                        MyBtr.AppendEntity(MyAnnotation)
                        MyTrans.AddNewlyCreatedDBObject(MyAnnotation, True)

                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    End If
                Next

                ' One commit after the loop means an exception on any file ends the Using without
                ' a commit, so none of the boxes are kept.
                MyTrans.Commit()
            End Using
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        End If
    End Sub

    ''' <summary>
    ''' Every picked file is passed to the Map importer under the format name DGN_V7_V8, with Import
    ''' called straight after Init. No options are set between the two calls.
    ''' </summary>
    Public Sub ImportFiles()
        ' Description
        '
        ' This function will import generic files based on file extension.

        Dim MyFileDialog As New OpenFileDialog

        MyFileDialog.Filter = "Microstation Design Files (*.dgn)|*.dgn"
        MyFileDialog.Title = "Select Files"
        MyFileDialog.Multiselect = True
        If MyFileDialog.ShowDialog = DialogResult.OK Then
            ' Pending window messages are processed once after the dialog closes, before the
            ' imports start.
            DotNetSupp.GenSystem.DoEvents
            Dim myApp As Map.MapApplication =
                Map.HostMapApplicationServices.Application

            For Each MyFileItem As String In MyFileDialog.FileNames
                ' The importer is fetched from the Map application again for each file and
                ' re-initialised with that file's path.
                Dim myImporter As Map.ImportExport.Importer =
                    myApp.Importer

                myImporter.Init("DGN_V7_V8", MyFileItem)

                myImporter.Import()

            Next
        End If
    End Sub

#Region "Client Specific"

    ''' <summary>
    ''' For each selected entity, every point that SupExtTransform.GetPoints yields is written as
    ''' one text line, using the column order and separator of the file type chosen in the dialog.
    ''' The file is overwritten rather than appended to. The transaction is only used to open
    ''' entities for reading.
    ''' </summary>
    Public Sub PointExport()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim MySelectionResults As Aed.PromptSelectionResult =
            SupExtEditor.ActEdt.GetSelection()
        If MySelectionResults.Status = Aed.PromptStatus.OK Then

            Dim MyFileDialog As New System.Windows.Forms.SaveFileDialog
            ' All four filter entries share the same extensions, so only the chosen entry's index
            ' decides the layout; PointImport uses the same list with the same index meanings.
            MyFileDialog.Filter =
                "Ascii X,Y,Z File|*.asc;*.csv;*.txt|" &
                "Ascii X Y Z File|*.asc;*.csv;*.txt|" &
                "Ascii Y,X,Z File|*.asc;*.csv;*.txt|" &
                "Ascii Y X Z File|*.asc;*.csv;*.txt"
            MyFileDialog.Title = "Select Data File"
            If MyFileDialog.ShowDialog() = DialogResult.OK Then

                Using ActTrans As Axd.Transaction = SupExtDatabase.ActDbs.
                                 TransactionManager.StartTransaction
                    ' Encoding.Default matches the encoding PointImport reads with, so an exported
                    ' file reads back the same way.
                    Using SW As StreamWriter = New StreamWriter(MyFileDialog.FileName, False,
                                                            System.Text.Encoding.Default)
                        For Each MyId As Axd.ObjectId In MySelectionResults.Value.GetObjectIds()

                            Dim MyEntity As Axd.Entity =
                                DirectCast(MyId.GetObject(Axd.OpenMode.ForRead),
                                                          Axd.Entity)

                            Dim MyPoints As List(Of Axg.Point3d) =
                                SupExtTransform.GetPoints(MyEntity.ObjectId)

                            For Each MyPoint As Axg.Point3d In MyPoints
                                ' FilterIndex is 1-based: 1 writes X,Y,Z, 2 writes X Y Z, 3 writes
                                ' Y,X,Z and 4 writes Y X Z. A point at X 500.5, Y 200, Z 12 in
                                ' layout 3 gives 200,500.5,12. Numbers are formatted with the
                                ' current culture.
                                Select Case MyFileDialog.FilterIndex
                                    Case 1
                                        SW.WriteLine(
                                            String.Format("{0},{1},{2}",
                                                          MyPoint.X, MyPoint.Y, MyPoint.Z))
                                    Case 2
                                        SW.WriteLine(
                                            String.Format("{0} {1} {2}",
                                                          MyPoint.X, MyPoint.Y, MyPoint.Z))
                                    Case 3
                                        SW.WriteLine(
                                            String.Format("{0},{1},{2}",
                                                          MyPoint.Y, MyPoint.X, MyPoint.Z))
                                    Case 4
                                        SW.WriteLine(
                                            String.Format("{0} {1} {2}",
                                                          MyPoint.Y, MyPoint.X, MyPoint.Z))
                                End Select
                            Next
                        Next
                        SW.Close()
                    End Using
                    ' Committing only ends the read-only transaction; no drawing object was
                    ' changed.
                    ActTrans.Commit()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' The chosen text file is read line by line and split according to the layout implied by the
    ''' dialog's file type. Each line that yields exactly three fields adds a DBPoint to model
    ''' space. All points go into one transaction, committed after the whole file has been read.
    ''' </summary>
    Public Sub PointImport()
        ' Description
        '
        ' This command import points from simple X,Y,Z text file to points.
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim OpenFileDialog As New System.Windows.Forms.OpenFileDialog()
        OpenFileDialog.Filter = "Ascii X,Y,Z File|*.asc;*.csv;*.txt|" &
                                "Ascii X Y Z File|*.asc;*.csv;*.txt|" &
                                "Ascii Y,X,Z File|*.asc;*.csv;*.txt|" &
                                "Ascii Y X Z File|*.asc;*.csv;*.txt"
        OpenFileDialog.Title = "Select Data File"
        If OpenFileDialog.ShowDialog() = DialogResult.OK Then

            ' The progress bar gets 100 steps and advances by the percentage of the file read, not
            ' by the number of lines.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Reading: ", 100L)

            Using ActTrans As Axd.Transaction =
                      SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                Dim MyBtr As Axd.BlockTableRecord =
                        SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs,
                                                  Axd.OpenMode.ForWrite)

                Using SR As StreamReader = New StreamReader(OpenFileDialog.FileName,
                                                            System.Text.Encoding.Default)
                    Dim LastPercent As Integer = 0
                    Dim X As Double
                    Dim Y As Double
                    Dim Z As Double
                    ' Peek returns -1 at the end of the stream, which ends the loop.
                    Do While SR.Peek() >= 0
                        Dim L As String = SR.ReadLine()
                        Dim V As New List(Of String)
                        Select Case OpenFileDialog.FilterIndex
                            Case 1, 3
                                V.AddRange(L.Split(","c))
                            Case 2, 4
                                ' Space layouts turn tabs into spaces and pass the line through
                                ' StripDouble before splitting on single spaces, so tab-separated
                                ' and space-separated files take the same path.
                                L = L.Replace(ChrW(9), " ")
                                L = DotNetSupp.GenStrings.StripDouble(L)
                                V.AddRange(L.Split(" "c))
                        End Select
                        ' Lines with any other field count add no point; a blank line or a
                        ' trailing separator such as 1,2,3, (four fields) is skipped.
                        If V.Count = 3 Then
                            Select Case OpenFileDialog.FilterIndex
                                Case 1, 2
                                    Y = DotNetSupp.GenStrings.ToDouble(V(1))
                                    X = DotNetSupp.GenStrings.ToDouble(V(0))
                                Case 3, 4
                                    Y = DotNetSupp.GenStrings.ToDouble(V(0))
                                    X = DotNetSupp.GenStrings.ToDouble(V(1))
                            End Select
                            Z = DotNetSupp.GenStrings.ToDouble(V(2))
                            Dim AxP As New Axg.Point3d(X, Y, Z)
                            Using MyPoint As New Axd.DBPoint(AxP)
                                MyPoint.SetDatabaseDefaults()
                                MyBtr.AppendEntity(MyPoint)
                                ActTrans.AddNewlyCreatedDBObject(MyPoint, True)
                            End Using
                        End If

                        ' Percentage of the stream consumed so far. The bar moves only when this
                        ' value rises, by one step per rise however many percent were passed.
                        Dim PtPercent As Integer =
                            DotNetSupp.GenStream.Percentage(SR)

                        If PtPercent > LastPercent Then
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                            LastPercent = PtPercent
                        End If
                    Loop
                    SR.Close()
                End Using
                ActTrans.Commit()
            End Using

            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        End If
    End Sub


    ''' <summary>
    ''' Every model space entity is rotated about a vertical axis through a base point by the angle
    ''' from a source direction to a target direction. Entities on locked layers stay in place and
    ''' are reported once at the end.
    ''' </summary>
    Public Sub RotateDwg()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim MySourceDirection As Double =
            ComSupport.GetDirection(SupExtEditor.ActEdt(),
                                  "Source Direction", "SrcDir")
        ' GetDirection returns NaN when its prompt is not completed, and that ends the command.
        If Not Double.IsNaN(MySourceDirection) Then
            Dim MyTargetDirection As Double =
                  ComSupport.GetDirection(SupExtEditor.ActEdt(),
                                  "Target Direction", "TarDir")
            If Not Double.IsNaN(MyTargetDirection) Then
                Dim BasePoint As Axg.Point3d = Axg.Point3d.Origin
                Dim PtsOpt As New Aed.PromptPointOptions(vbCrLf & "DS> Base Point [0,0]:")
                ' With AllowNone, Enter keeps the origin. Only Cancel aborts; any other status
                ' that is not OK also goes ahead with the origin.
                PtsOpt.AllowNone = True
                Dim MyPointResults As Aed.PromptPointResult =
                    SupExtEditor.ActEdt.GetPoint(PtsOpt)
                If MyPointResults.Status <> Aed.PromptStatus.Cancel Then
                    If MyPointResults.Status = Aed.PromptStatus.OK Then
                        BasePoint = MyPointResults.Value
                    End If

                    Dim LayerLocked As Boolean = False

                    ' The rotation is target minus source, positive counterclockwise about +Z: a
                    ' source of 0.5 rad and a target of 1.2 rad rotate everything by 0.7 rad about
                    ' the base point.
                    Dim RotationValue As Double =
                          DotNetSupp.GenDouble.Subtract(MyTargetDirection, MySourceDirection)

                    ' The angle is echoed in radians and decimal degrees to six decimals, and in
                    ' degrees-minutes-seconds form.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                            String.Format("DS> Rotating RAD:[{0}],  " & _
                                                          "DD:[{1}],  DMS:[{2}]",
                                                          RotationValue.ToString("N6"),
                                                          DotNetSupp.GenDouble.
                                                          ToDegrees(RotationValue).ToString("N6"),
                                                          DotNetSupp.
                                                          GenFormat.FmtDmsAng(
                                                          DotNetSupp.GenDouble.
                                                          ToDegrees(RotationValue), 2).
                                                                      ToString()), True)

                    Using MyTrans As Axd.Transaction =
                        SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                        ' Model space is opened for read and enumerated directly; each entity is
                        ' upgraded to write only when its layer is unlocked.
                        Dim MyBlockTable As Axd.BlockTableRecord =
                            SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs,
                                                      Axd.OpenMode.ForRead)

                        For Each MyId As Axd.ObjectId In MyBlockTable
                            Dim MyEnt As Axd.Entity =
                               DirectCast(MyId.GetObject(Axd.OpenMode.ForRead),
                                          Axd.Entity)
                            If MyId.IsValid Then
                                ' Any exception while reading the layer or transforming the entity
                                ' is swallowed and the loop moves on to the next entity, so one
                                ' failing object does not stop the rest.
                                Try
                                    Dim MyLayer As Axd.LayerTableRecord =
                                        DirectCast(MyEnt.LayerId.
                                                   GetObject(Axd.OpenMode.ForRead),
                                                   Axd.LayerTableRecord)
                                    If Not MyLayer.IsLocked Then
                                        MyEnt.UpgradeOpen()
                                        MyEnt.TransformBy(
                                            Axg.Matrix3d.Rotation(
                                                   RotationValue,
                                                   New Axg.Vector3d(0, 0, 1),
                                                   BasePoint))
                                    Else
                                        LayerLocked = True
                                    End If
                                Catch ex As System.Exception
                                End Try
                            End If
                        Next
                        MyTrans.Commit()
                    End Using

                    ' The warning comes after the commit, so objects already rotated stay rotated
                    ' even when some were skipped.
                    If LayerLocked Then
                        MsgBox(
                         "One or More Layers Locked ... Objects Skipped !!!",
                             MsgBoxStyle.Exclamation, "MapWorks")
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Known unit IDs are listed, a current and a target unit are asked for, and the selected
    ''' entities are scaled uniformly about a base point by the factor UnitScale gives for that
    ''' pair. A factor of exactly 1 aborts before any selection is requested.
    ''' </summary>
    Public Sub ScaleUnits()
        SupExtEditor.ShowTextScreen(SupExtEditor.ActEdt())

        ' Each ID is padded to three characters by RightChars so the unit names line up in the
        ' text window.
        For Each UnitID As Integer In SupExtUnits.UnitList
            SupExtEditor.EchoString(SupExtEditor.ActEdt(),
                                    DotNetSupp.GenStrings.RightChars(UnitID.ToString(), 3, " ") &
                                    ". " & SupExtUnits.UnitName(UnitID), True)
        Next

        Dim CurrentUnits As Integer = Project.SystemDetails("").UniVal

        Dim ScaleOptionsInteger As New Aed.PromptIntegerOptions(
                                            "DS> Current Units:")
        ScaleOptionsInteger.DefaultValue = CurrentUnits
        Dim ScaleResultInteger As Aed.PromptIntegerResult =
                SupExtEditor.ActEdt.GetInteger(ScaleOptionsInteger)

        If ScaleResultInteger.Status = Aed.PromptStatus.OK Then

            Dim ScaleOptionsNewInteger As New Aed.PromptIntegerOptions(
                                            "DS> Target Units:")
            ' Both prompts default to the drawing's units, so accepting both defaults gives a
            ' factor of 1 and the command stops.
            ScaleOptionsNewInteger.DefaultValue = CurrentUnits
            Dim ScaleResultNewInteger As Aed.PromptIntegerResult =
                SupExtEditor.ActEdt.GetInteger(ScaleOptionsNewInteger)

            If ScaleResultNewInteger.Status = Aed.PromptStatus.OK Then
                Dim ScaleDouble As Double =
                       SupExtUnits.UnitScale(ScaleResultInteger.Value,
                                             ScaleResultNewInteger.Value)
                ' Equals(1) is an exact comparison, so a factor that only rounds to 1 still
                ' triggers scaling.
                If Not ScaleDouble.Equals(1) Then

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(),
                        "DS> Resulting Scale Factor: " & ScaleDouble.ToString(), True)

                    Dim SelectedEntities As Aed.PromptSelectionResult =
                        SupExtEditor.ActEdt().GetSelection()

                    If SelectedEntities.Status = Aed.PromptStatus.OK Then

                        Dim BasePoints As New Aed.PromptPointOptions(
                                            vbCrLf & "DS> Base Point <0.0,0.0,0.0>:")
                        BasePoints.AllowNone = True
                        Dim BasePoint As Aed.PromptPointResult =
                                    SupExtEditor.ActEdt().GetPoint(BasePoints)
                        ' Enter at the base point prompt (status None) is accepted like a picked
                        ' point, and BasePoint.Value is used as the scaling centre.
                        If (BasePoint.Status = Aed.PromptStatus.OK) Or
                            (BasePoint.Status = Aed.PromptStatus.None) Then
                            Using MyTAnsaction As Axd.Transaction =
                                SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                ' GetObject is called with openErased False and
                                ' forceOpenOnLockedLayer True, so entities on locked layers are
                                ' scaled as well, unlike in RotateDwg.
                                For Each SelItemID As Axd.ObjectId In SelectedEntities.Value.GetObjectIds()
                                    Dim SelEntity As Axd.Entity =
                                        DirectCast(
                                            MyTAnsaction.GetObject(SelItemID, Axd.OpenMode.ForWrite, False, True),
                                            Axd.Entity)
                                    SelEntity.TransformBy(
                                        Axg.Matrix3d.Scaling(ScaleDouble, BasePoint.Value))
                                Next
                                MyTAnsaction.Commit()
                            End Using
                        End If
                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(),
                          "DS> Resulting Scale Factor is 1.0, Aborting", True)
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Selected entities are scaled by separate X, Y and Z factors about a base point by rewriting
    ''' their point lists, since Matrix3d.Scaling takes a single factor. The factors are saved to
    ''' the registry only when a scaling is actually carried out.
    ''' </summary>
    Public Sub ScaleXYZ()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' MyCommand names the registry section for the three defaults; the writes below spell out
        ' the same literal, so reads and writes use the same keys.
        Dim MyCommand As String =
            "GenSclXyz"

        Dim SelectedEntities As Aed.PromptSelectionResult =
            SupExtEditor.ActEdt.GetSelection()

        If SelectedEntities.Status = Aed.PromptStatus.OK Then

            Dim BasePoints As New Aed.PromptPointOptions(
                                vbCrLf & "DS> Base Point <0.0,0.0,0.0>:")
            BasePoints.AllowNone = True
            Dim BasePoint As Aed.PromptPointResult =
                        SupExtEditor.ActEdt.GetPoint(BasePoints)
            If (BasePoint.Status = Aed.PromptStatus.OK) Or
             (BasePoint.Status = Aed.PromptStatus.None) Then

                Dim GetScaleLongitude As New Aed.PromptDoubleOptions(
                                    vbCrLf & "DS> " & "X-Scale Factor:")
                ' Each factor prompt defaults to the last applied value, or 1.0 the first time; a
                ' status other than OK on any prompt ends the command.
                GetScaleLongitude.DefaultValue =
                    CDbl(
                            DotNetSupp.GenRegistry.RegGetValue(
                                            "C3DTools", MyCommand, "HorDef", 1.0))
                Dim ScaleLongitude As Aed.PromptDoubleResult =
                    SupExtEditor.ActEdt.GetDouble(GetScaleLongitude)

                If ScaleLongitude.Status = Aed.PromptStatus.OK Then

                    Dim GetScaleLatitude As New Aed.PromptDoubleOptions(
                                                vbCrLf & "DS> " & "Y-Scale Factor:")
                    GetScaleLatitude.DefaultValue =
                    CDbl(
                    DotNetSupp.GenRegistry.RegGetValue("C3DTools", MyCommand, "VerDef", 1.0))
                    Dim ScaleLatitude As Aed.PromptDoubleResult =
                        SupExtEditor.ActEdt.GetDouble(GetScaleLatitude)

                    If ScaleLatitude.Status = Aed.PromptStatus.OK Then

                        Dim GetScaleElevation As New Aed.PromptDoubleOptions(
                                vbCrLf & "DS> " & "Z-Scale Factor:")
                        GetScaleElevation.DefaultValue =
                        CDbl(
                       DotNetSupp.GenRegistry.RegGetValue(
                                                    "C3DTools", MyCommand, "ElvDef", 1.0))
                        Dim ScaleElevation As Aed.PromptDoubleResult =
                            SupExtEditor.ActEdt.GetDouble(GetScaleElevation)

                        If ScaleElevation.Status = Aed.PromptStatus.OK Then

                            ' Two cases end without changes: all three factors exactly 1, or all
                            ' three equal (such as 2, 2, 2), which is left to the uniform SCALE
                            ' command named in the message.
                            If ScaleLongitude.Value = 1 And
                                  ScaleLatitude.Value = 1 And ScaleElevation.Value = 1 Then
                                SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                       "DS> All scale factors at 1.0, nothing to do!", True)
                            ElseIf ScaleLongitude.Value = ScaleLatitude.Value And
                               ScaleLongitude.Value = ScaleElevation.Value Then
                                SupExtEditor.EchoString(SupExtEditor.ActEdt,
                             "DS> All scale factors are equal, use SCALE command!", True)
                            Else
                                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "GenSclXyz",
                                                                   "HorDef",
                                                                   ScaleLongitude.Value)
                                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "GenSclXyz",
                                                                  "VerDef",
                                                                   ScaleLatitude.Value)
                                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "GenSclXyz",
                                                                   "ElvDef",
                                                                   ScaleElevation.Value)

                                ' The mean of the X and Y factors is passed to SetPoints as its
                                ' third argument; factors 2 and 4 give 3.
                                Dim Elevation As Double =
                                    DotNetSupp.GenDouble.
                                      DivideBy(DotNetSupp.GenDouble.
                                        Add(ScaleLongitude.Value,
                                            ScaleLatitude.Value), 2)
                                Dim ScaleValue As New Axg.Scale3d(
                                                ScaleLongitude.Value,
                                                ScaleLatitude.Value,
                                                ScaleElevation.Value)

                                Using MyTAnsaction As Axd.Transaction =
                                        SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    ' Entities are opened for write, including those on locked
                                    ' layers. Each point is scaled about the base point with
                                    ' ScaleBy and the new list is written back through SetPoints.
                                    For Each SelItemID As Axd.ObjectId In SelectedEntities.Value.GetObjectIds()
                                        Dim SelEntity As Axd.Entity =
                                       DirectCast(
                                      MyTAnsaction.GetObject(SelItemID, Axd.OpenMode.ForWrite, False, True), Axd.Entity)
                                        Dim MyPoints As List(Of Axg.Point3d) =
                                            SupExtTransform.GetPoints(SelEntity.ObjectId)
                                        ' Entity types for which GetPoints returns no points are
                                        ' left untouched, and their type name is echoed.
                                        If MyPoints.Count > 0 Then
                                            Dim MyNewPoints As New List(Of Axg.Point3d)
                                            For Each MyPoint As Axg.Point3d In MyPoints
                                                MyNewPoints.Add(SupExtPoint3d.ScaleBy(MyPoint,
                                                                                  BasePoint.Value,
                                                                                  ScaleValue))
                                            Next
                                            SupExtTransform.SetPoints(SelEntity.ObjectId,
                                                                      MyNewPoints, Elevation)
                                        Else
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                              "DS> Request Support for (" & SelEntity.GetType.Name() &
                                                ")", True)
                                        End If
                                    Next
                                    MyTAnsaction.Commit()
                                End Using

                            End If

                        End If

                    End If

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' One picked table is read into an off-screen DataGridView, which is passed to
    ''' SupExtDataGrid.PromptOutput when it has content. Native tables are read directly. Other
    ''' objects are exploded and rebuilt from their text and hatch pieces.
    ''' </summary>
    Public Sub TableOutput()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim TableSelection As New Aed.PromptEntityOptions(
                                vbLf & "DS> Select Table: ")
        TableSelection.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim TableSelect As Aed.PromptEntityResult =
                SupExtEditor.ActEdt().GetEntity(TableSelection)

        If TableSelect.Status = Aed.PromptStatus.OK Then

            Using MyForm As New System.Windows.Forms.DataGridView

                ' The grid is never shown as a control; it only holds the cells, and in the
                ' exploded path the table title is carried in Tag.
                MyForm.AllowUserToAddRows = False
                MyForm.RowHeadersVisible = False

                Dim MyID As Axd.ObjectId =
                        TableSelect.ObjectId
                Dim MyDB As Axd.Database =
                        Acad.DocumentManager.MdiActiveDocument.Database

                Using MyTrans As Axd.Transaction =
                    MyDB.TransactionManager.StartTransaction()

                    ' The object is held as Object so that Explode can be called late-bound on the
                    ' non-native type handled below.
                    Dim MyEnt As Object =
                        MyID.GetObject(Axd.OpenMode.ForWrite)

                    If TypeOf MyEnt Is Axd.Table Then
                        Dim MyTable As Axd.Table =
                            DirectCast(MyEnt, Axd.Table)
                        SupExtDataGrid.FillFromTable(MyForm, MyTable)

                    ElseIf DotNetSupp.GenStrings.SplitLast(MyEnt.
                        GetType.ToString, "").ToUpper.Contains("TABLE") Then

                        ' This branch takes any object whose type name, after SplitLast and
                        ' upper-casing, contains TABLE. The exploded collection is then read from
                        ' its first item.
                        Dim MyCollection As New Axd.DBObjectCollection
                        MyEnt.Explode(MyCollection)

                        If MyCollection.Count > 0 Then
                            Dim MyTxtCounter As Integer = 0
                            Dim ObjMText As New List(Of Axd.MText)
                            Dim ObjTextSize As New List(Of Double)
                            Dim ObjX As New List(Of Double)
                            Dim ObjCellDefs As New List(Of Tuple(Of Axg.Point3d, String))
                            ' The first exploded item is cast to a block reference, which is
                            ' exploded again to reach its hatches and MText.
                            Using MyBlock As Axd.BlockReference =
                                DirectCast(MyCollection(0), Axd.BlockReference)
                                Dim MyBlkCollection As New Axd.DBObjectCollection
                                MyBlock.Explode(MyBlkCollection)
                                For Each MyObject As Object In MyBlkCollection
                                    ' Hatches whose height and width match after rounding to one
                                    ' decimal are treated as coloured cell fills; their centre and
                                    ' three-digit colour index, such as [001] for index 1, become
                                    ' a cell text. Other hatches are ignored.
                                    If TypeOf MyObject Is Axd.Hatch Then
                                        Dim MyHatch As Axd.Hatch =
                                            DirectCast(MyObject, Axd.Hatch)
                                        Dim MyHeight As Double =
                                                SupExtExtents3d.Height(MyHatch.GeometricExtents)
                                        Dim MyWidth As Double =
                                            SupExtExtents3d.Width(MyHatch.GeometricExtents)
                                        If (DotNetSupp.GenDouble.RoundTo(MyHeight, 1)).
                                          Equals(DotNetSupp.GenDouble.RoundTo(MyWidth, 1)) Then
                                            Dim MyPoint As Axg.Point3d =
                                            SupExtExtents3d.Center(MyHatch.GeometricExtents)
                                            Dim MyCellDef As String =
                                                "[" & MyHatch.ColorIndex.ToString("000") & "]"
                                            ObjCellDefs.Add(Tuple.Create(Of Axg.Point3d,
                                                String)(MyPoint, MyCellDef))
                                        End If
                                    ElseIf TypeOf MyObject Is Axd.MText Then
                                        Dim MyText As Axd.MText =
                                            DirectCast(MyObject, Axd.MText)
                                        MyText.Attachment = Axd.AttachmentPoint.MiddleCenter
                                        ' The first MText found becomes the title in Tag. Every
                                        ' later MText is a cell: its height is collected for an
                                        ' average, and its Y rounded to one decimal is recorded
                                        ' through CheckAdd as a row position.
                                        If MyTxtCounter = 0 Then
                                            MyForm.Tag = MyText.Text
                                        ElseIf MyTxtCounter > 0 Then
                                            ObjMText.Add(MyText)
                                            ObjTextSize.Add(MyText.TextHeight)
                                            DotNetSupp.GenDouble.CheckAdd(
                                                ObjX,
                                                DotNetSupp.GenDouble.RoundTo(
                                                    MyText.Location.Y, 1))
                                        End If
                                        MyTxtCounter += 1
                                    End If
                                Next

                                ' Each fill marker becomes a new MText at the average cell text
                                ' height. It is placed at the marker's own X and at the recorded
                                ' row Y that GenDouble.Closest picks for its centre, so it lands
                                ' in the same row as the real texts.
                                If ObjCellDefs.Count > 0 Then
                                    Dim MyTxtSize As Double =
                                        DotNetSupp.GenDouble.Average(ObjTextSize)
                                    Dim MyCellLoc As Double
                                    For Each CellDefinition As Tuple(Of Axg.Point3d, String) In ObjCellDefs
                                        MyCellLoc =
                                            DotNetSupp.GenDouble.
                                            Closest(ObjX, CellDefinition.Item1.Y, False)
                                        Dim CellMText As New Axd.MText With {
                                            .TextHeight = MyTxtSize
                                            }
                                        CellMText.Attachment = Axd.AttachmentPoint.MiddleCenter
                                        CellMText.Location = New Axg.Point3d(CellDefinition.Item1.X,
                                                                             MyCellLoc, 0)
                                        CellMText.Contents = CellDefinition.Item2
                                        ObjMText.Add(CellMText)
                                    Next
                                End If

                                ' Real and generated cell texts go to FillFromMtext together,
                                ' which fills the grid from them.
                                SupExtDataGrid.FillFromMtext(MyForm, ObjMText, True)

                                ' Exploded pieces and generated texts are not database-resident,
                                ' so they are disposed here; the second loop skips pieces already
                                ' disposed through ObjMText.
                                For Each MyObject As Axd.MText In ObjMText
                                    MyObject.Dispose()
                                Next
                                For Each MyObject As Axd.DBObject In MyBlkCollection
                                    If Not MyObject.IsDisposed Then MyObject.Dispose()
                                Next
                            End Using

                        End If
                    End If

                    MyTrans.Commit()
                End Using


                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Found (" &
                MyForm.ColumnCount & ") Columns, (" &
                myForm.RowCount & ") Rows.", True)

                ' Output is offered only when columns plus rows exceed 2; a one-column, one-row
                ' result is echoed but not passed on.
                If (myForm.ColumnCount + myForm.RowCount) > 2 Then
                    SupExtDataGrid.PromptOutput(MyForm)
                End If

            End Using
        End If
    End Sub

    ''' <summary>
    ''' Three point pairs, taken from lines, from picks or from the registry, define a
    ''' transformation computed by CoordTransform.Interpolate. Every point of each selected entity
    ''' is passed through it and written back. Afterwards a parameter report and an optional
    ''' per-point report are shown, and the six points are stored for Recall.
    ''' </summary>
    Public Sub Transform()
        ' Description
        '
        ' This function will perform a coordinate geometry transformation
        ' on selected objects in the current drawing based on picked points.
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' A class to perform the transformation and store the data.
        Dim CrdTrans As CoordTransform = New CoordTransform()
        ' MyCommand is the registry section holding the method, the definition option, the Recall
        ' flag and the six stored points.
        Dim MyCommand As String =
            "ObjCrdTrn"
        Dim PrevTransform As New List(Of Axg.Point3d)
        Dim NewTransform As New List(Of Axg.Point3d)

        ' Check for previous settings
        Dim CanRecall As Boolean =
            CBool(
            DotNetSupp.GenRegistry.RegGetValue("C3DTools", MyCommand, "CanRec", False))
        ' CalOpt holds 1 for Affine, 2 for Helmert or 3 for Sixparm, and defaults to 2.
        Dim CalculationOption As Integer =
            CInt(
            DotNetSupp.GenRegistry.RegGetValue("C3DTools", MyCommand, "CalOpt", 2))

        ' Options for the type of transformation to be made.
        Dim KeywordOptions As New Aed.PromptKeywordOptions(
                                      vbCrLf & "DS> Transform Method")
        KeywordOptions.Keywords.Add("Affine")
        KeywordOptions.Keywords.Add("Helmert")
        KeywordOptions.Keywords.Add("Sixparm")
        ' Choose is 1-based, so the stored option picks the matching keyword as the default.
        KeywordOptions.Keywords.Default = CStr(Choose(CalculationOption, "Affine",
                                                 "Helmert", "Sixparm"))

        ' Get the applicable transformation.
        Dim KeywordResults As Aed.PromptResult =
        SupExtEditor.ActEdt.GetKeywords(KeywordOptions)
        If KeywordResults.Status = Aed.PromptStatus.OK Then

            Select Case KeywordResults.StringResult
                Case "Affine" : CalculationOption = 1
                Case "Helmert" : CalculationOption = 2
                Case "Sixparm" : CalculationOption = 3
            End Select
            ' The chosen method is saved before any further input, so it is remembered even when a
            ' later prompt is cancelled.
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", MyCommand, "CalOpt", CalculationOption)

            ' Options for the Definition Method
            Dim DefOptOptions As New Aed.PromptKeywordOptions(
                vbCrLf & "DS> Definition Option")
            DefOptOptions.Keywords.Add("Lines")
            DefOptOptions.Keywords.Add("Points")
            ' Recall is offered only after an earlier completed run has set CanRec.
            If CanRecall Then
                DefOptOptions.Keywords.Add("Recall")
            End If
            DefOptOptions.Keywords.Default =
                CStr(DotNetSupp.GenRegistry.RegGetValue(
                                         "C3DTools", MyCommand, "DefOpt", "Lines"))

            ' Get the Definition Option
            Dim DefOptResults As Aed.PromptResult =
                SupExtEditor.ActEdt.GetKeywords(DefOptOptions)
            If DefOptResults.Status = Aed.PromptStatus.OK Then

                ' The definition option is saved as soon as it is chosen, in the same way as the
                ' method.
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", MyCommand,
                                                   "DefOpt", DefOptResults.StringResult)

                ' NoFail stays False when a selection or pick is not completed or the line count
                ' is not three, which leads to the Points Not Set message.
                Dim NoFail As Boolean = False
                Select Case DefOptResults.StringResult
                    Case "Lines"

                        ' Get the Lines from the User
                        SupExtEditor.ActEdt.WriteMessage(
                          vbLf & "DS> " & "Select (3) Lines in Desired Order ...")
                        Dim FilterList As New List(Of Axd.TypedValue)
                        ' Group code 0 filters by entity type, so only LINE entities can be
                        ' selected.
                        FilterList.Add(New Axd.TypedValue(0, "LINE"))
                        Dim LineFilter As New Aed.SelectionFilter(FilterList.ToArray)
                        Dim SelectedLines As Aed.PromptSelectionResult =
                            SupExtEditor.ActEdt.GetSelection(LineFilter)
                        If SelectedLines.Status = Aed.PromptStatus.OK Then
                            ' Exactly three lines are required. Each line's start point is taken
                            ' as the old-system point and its end point as the new-system point,
                            ' assigned in the order GetObjectIds returns them.
                            If SelectedLines.Value.GetObjectIds().Length = 3 Then
                                Using MyTrans As Axd.Transaction =
                                    SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                                    Dim MyCount As Integer = 1
                                    For Each LineId As Axd.ObjectId In SelectedLines.Value.GetObjectIds()

                                        Dim MyLine As Axd.Line =
                                            DirectCast(LineId.GetObject(Axd.OpenMode.ForWrite),
                                                       Axd.Line)
                                        Select Case MyCount
                                            Case 1
                                                CrdTrans.FirstPointSystemA = MyLine.StartPoint
                                                CrdTrans.FirstPointSystemB = MyLine.EndPoint
                                            Case 2
                                                CrdTrans.SecondPointSystemA = MyLine.StartPoint
                                                CrdTrans.SecondPointSystemB = MyLine.EndPoint
                                            Case 3
                                                CrdTrans.ThirdPointSystemA = MyLine.StartPoint
                                                CrdTrans.ThirdPointSystemB = MyLine.EndPoint
                                        End Select
                                        MyCount += 1
                                    Next
                                    MyTrans.Commit()
                                    NoFail = True
                                End Using
                            End If
                        End If

                    ' All three old-system points are asked for first and then the three
                    ' new-system points, but they are stored as pairs: first old with first new,
                    ' and so on. Cancelling any of the six leaves NoFail False.
                    Case "Points"

                        ' Get the six points
                        Dim PntF1 As Aed.PromptPointResult =
                        SupExtEditor.ActEdt.GetPoint(vbCrLf & "DS> First Point Old System:")
                        If PntF1.Status = Aed.PromptStatus.OK Then
                            Dim PntF2 As Aed.PromptPointResult =
                                SupExtEditor.ActEdt.GetPoint(vbCrLf &
                                               "DS> Second Point Old System:")
                            If PntF2.Status = Aed.PromptStatus.OK Then
                                Dim PntF3 As Aed.PromptPointResult =
                                    SupExtEditor.ActEdt.GetPoint(vbCrLf &
                                                   "DS> Third Point Old System:")
                                If PntF3.Status = Aed.PromptStatus.OK Then
                                    Dim PntT1 As Aed.PromptPointResult =
                                        SupExtEditor.ActEdt.GetPoint(vbCrLf &
                                                       "DS> First Point New System:")
                                    If PntT1.Status = Aed.PromptStatus.OK Then
                                        Dim PntT2 As Aed.PromptPointResult =
                                            SupExtEditor.ActEdt.GetPoint(vbCrLf &
                                                           "DS> Second Point New System:")
                                        If PntT2.Status = Aed.PromptStatus.OK Then
                                            Dim PntT3 As Aed.PromptPointResult =
                                                SupExtEditor.ActEdt.GetPoint(vbCrLf &
                                                               "DS> Third Point New System:")
                                            If PntT3.Status = Aed.PromptStatus.OK Then
                                                ' Transform these into the transformation object
                                                CrdTrans.FirstPointSystemA = PntF1.Value
                                                CrdTrans.FirstPointSystemB = PntT1.Value
                                                CrdTrans.SecondPointSystemA = PntF2.Value
                                                CrdTrans.SecondPointSystemB = PntT2.Value
                                                CrdTrans.ThirdPointSystemA = PntF3.Value
                                                CrdTrans.ThirdPointSystemB = PntT3.Value
                                                NoFail = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Case "Recall"

                        ' Retrieve and use the values from last time.
                        With CrdTrans
                            ' The stored strings are parsed back with SetByString. When a key is
                            ' missing, its default makes that pair identical: old equals new at
                            ' 0,0,0, 0,1,0 and 1,0,0.
                            SupExtPoint3d.SetByString(.FirstPointSystemA,
                                CStr(DotNetSupp.GenRegistry.
                                           RegGetValue("C3DTools", MyCommand, "FPSA", "0,0,0")))
                            SupExtPoint3d.SetByString(.FirstPointSystemB,
                                CStr(DotNetSupp.GenRegistry.
                                           RegGetValue("C3DTools", MyCommand, "FPSB", "0,0,0")))
                            SupExtPoint3d.SetByString(.SecondPointSystemA,
                                CStr(DotNetSupp.GenRegistry.
                                           RegGetValue("C3DTools", MyCommand, "SPSA", "0,1,0")))
                            SupExtPoint3d.SetByString(.SecondPointSystemB,
                                CStr(DotNetSupp.GenRegistry.
                                           RegGetValue("C3DTools", MyCommand, "SPSB", "0,1,0")))
                            SupExtPoint3d.SetByString(.ThirdPointSystemA,
                                CStr(DotNetSupp.GenRegistry.
                                           RegGetValue("C3DTools", MyCommand, "TPSA", "1,0,0")))
                            SupExtPoint3d.SetByString(.ThirdPointSystemB,
                                CStr(DotNetSupp.GenRegistry.
                                           RegGetValue("C3DTools", MyCommand, "TPSB", "1,0,0")))
                        End With


                        NoFail = True
                End Select

                ' Setup the transformation and process it
                If NoFail = True Then
                    ' Interpolate takes the method number 1 to 3 and fills the scale, rotation and
                    ' translation properties read below.
                    CrdTrans.Interpolate(CalculationOption)
                    ' The scale properties are read as offsets from 1, since the report adds 1 to
                    ' them. Their mean plus 1 gives MyScale, so ScaleX 0.002 and ScaleY 0.004 give
                    ' 1.003. MyScale is passed to SetPoints as its third argument.
                    Dim MyScale As Double =
                        DotNetSupp.GenDouble.Add(
                            DotNetSupp.GenDouble.MultiplyBy(
                                DotNetSupp.GenDouble.Add(CrdTrans.ScaleX,
                                                         CrdTrans.ScaleY), 0.5), 1)

                    SupExtEditor.ActEdt.WriteMessage(
                        "DS> " & "Select Objects ...")
                    Dim Selected As Aed.PromptSelectionResult =
                        SupExtEditor.ActEdt.GetSelection()
                    If Selected.Status = Aed.PromptStatus.OK Then

                        Using ResTrans As Axd.Transaction =
                            SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                            For Each MyEntityID As Axd.ObjectId In Selected.Value.GetObjectIds()

                                Dim MyEntity As Axd.Entity =
                                    DirectCast(MyEntityID.GetObject(Axd.OpenMode.ForWrite),
                                               Axd.Entity)

                                Dim MyPoints As List(Of Axg.Point3d) =
                                    SupExtTransform.GetPoints(MyEntity.ObjectId)

                                ' Array copies taken before and after Transform pair each old
                                ' point with its new one in the same order, for the point report.
                                PrevTransform.AddRange(MyPoints.ToArray)

                                CrdTrans.Transform(MyPoints)

                                NewTransform.AddRange(MyPoints.ToArray)

                                SupExtTransform.SetPoints(MyEntity.ObjectId,
                                                          MyPoints, MyScale)
                            Next
                            ResTrans.Commit()
                        End Using

                        ' Print the results
                        Using MyDialog As New DataGridView
                            MyDialog.AllowUserToAddRows = False
                            MyDialog.RowHeadersVisible = False
                            ' The rows list the six points, each axis scale shown as 1 plus its
                            ' stored value, the average XY scale, the rotations converted to
                            ' degrees and the translations as stored.
                            MyDialog.Columns.Add("COL000", "Field")
                            MyDialog.Columns.Add("COL001", "Value")
                            MyDialog.Tag = "Tranformation Report"
                            MyDialog.Rows.Add("", "")
                            MyDialog.Rows.Add("Point1 Old System",
                                              SupExtPoint3d.ToStringXYZ(CrdTrans.FirstPointSystemA, ""))
                            MyDialog.Rows.Add("Point2 Old System",
                                              SupExtPoint3d.ToStringXYZ(CrdTrans.SecondPointSystemA, ""))
                            MyDialog.Rows.Add("Point3 Old System",
                                              SupExtPoint3d.ToStringXYZ(CrdTrans.ThirdPointSystemA, ""))
                            MyDialog.Rows.Add("Point1 New System",
                                              SupExtPoint3d.ToStringXYZ(CrdTrans.FirstPointSystemB, ""))
                            MyDialog.Rows.Add("Point2 New System",
                                              SupExtPoint3d.ToStringXYZ(CrdTrans.SecondPointSystemB, ""))
                            MyDialog.Rows.Add("Point3 New System",
                                              SupExtPoint3d.ToStringXYZ(CrdTrans.ThirdPointSystemB, ""))
                            MyDialog.Rows.Add("Scale X Axis",
                                              DotNetSupp.GenDouble.Add(CrdTrans.ScaleX, 1).ToString())
                            MyDialog.Rows.Add("Scale Y Axis",
                                              DotNetSupp.GenDouble.Add(CrdTrans.ScaleY, 1).ToString())
                            MyDialog.Rows.Add("Scale Z Axis",
                                              DotNetSupp.GenDouble.Add(CrdTrans.ScaleZ, 1).ToString())
                            MyDialog.Rows.Add("Average XY Scale",
                                              MyScale.ToString())
                            MyDialog.Rows.Add("Rotate X Axis",
                                              DotNetSupp.GenDouble.ToDegrees(CrdTrans.RotationX).ToString())
                            MyDialog.Rows.Add("Rotate Y Axis",
                                              DotNetSupp.GenDouble.ToDegrees(CrdTrans.RotationY).ToString())
                            MyDialog.Rows.Add("Rotate Z Axis",
                                              DotNetSupp.GenDouble.ToDegrees(CrdTrans.RotationZ).ToString())
                            MyDialog.Rows.Add("Transform X Axis",
                                              CrdTrans.TranslationX.ToString())
                            MyDialog.Rows.Add("Transform Y Axis",
                                              CrdTrans.TranslationY.ToString())
                            MyDialog.Rows.Add("Transform Z Axis",
                                              CrdTrans.TranslationZ.ToString())

                            SupExtDataGrid.PromptOutput(MyDialog)
                        End Using

                        ' Ask if they want the point report
                        Dim ReportTrans As New Aed.PromptKeywordOptions(
                                      vbCrLf & "DS> Generate Point Transform Report")
                        ReportTrans.Keywords.Add("Yes")
                        ReportTrans.Keywords.Add("No")
                        ' The point report is produced only on an explicit Yes; Enter takes the
                        ' default No.
                        ReportTrans.Keywords.Default = "No"
                        Dim ReportReslts As Aed.PromptResult =
                            SupExtEditor.ActEdt.GetKeywords(ReportTrans)
                        If ReportReslts.Status = Aed.PromptStatus.OK AndAlso
                           ReportReslts.StringResult = "Yes" Then
                            Using MyDialog As New DataGridView
                                MyDialog.AllowUserToAddRows = False
                                MyDialog.RowHeadersVisible = False
                                MyDialog.Columns.Add("COL000", "OldNorth")
                                MyDialog.Columns.Add("COL001", "OldEast")
                                MyDialog.Columns.Add("COL002", "NewNorth")
                                MyDialog.Columns.Add("COL003", "NewEast")
                                MyDialog.Columns.Add("COL004", "Azimuth")
                                MyDialog.Columns.Add("COL005", "Distance")
                                MyDialog.Tag = "Point Transform Report"
                                ' The columns follow survey order, with north as Y and east as X;
                                ' MyTransPoint holds the point before transformation and
                                ' MyCleanPoint the point after.
                                Dim MyCleanPoint, MyTransPoint As Axg.Point3d
                                For MyCounter As Integer =
                                    0 To PrevTransform.Count - 1
                                    MyTransPoint = PrevTransform(MyCounter)
                                    MyCleanPoint = NewTransform(MyCounter)
                                    Dim MyRowId As Integer = MyDialog.Rows.Add()
                                    MyDialog.Item(0, MyRowId).Value =
                                        MyTransPoint.Y.ToString("0.000")
                                    MyDialog.Item(1, MyRowId).Value =
                                        MyTransPoint.X.ToString("0.000")
                                    MyDialog.Item(2, MyRowId).Value =
                                        MyCleanPoint.Y.ToString("0.000")
                                    MyDialog.Item(3, MyRowId).Value =
                                        MyCleanPoint.X.ToString("0.000")
                                    ' Azimuth and distance run from the old position to the new
                                    ' one, showing how far and in which direction each point
                                    ' moved; the azimuth is formatted as DMS.
                                    MyDialog.Item(4, MyRowId).Value =
                                        DotNetSupp.GenFormat.FmtDmsAng(
                                            SupExtMath.Azimuth(MyTransPoint, MyCleanPoint), 0)
                                    MyDialog.Item(5, MyRowId).Value =
                                        SupExtMath.Distance(
                                            MyTransPoint, MyCleanPoint, False).
                                        ToString("0.000")
                                Next
                                SupExtDataGrid.PromptOutput(MyDialog)
                            End Using

                        End If

                        ' Store point values so they can be recalled
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", MyCommand, "CanRec", True)
                        ' The points are saved as XYZ strings that the Recall branch parses with
                        ' SetByString; they are rewritten even when this run itself used Recall.
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", MyCommand, "FPSA", SupExtPoint3d.ToStringXYZ(CrdTrans.FirstPointSystemA, ""))
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", MyCommand, "FPSB", SupExtPoint3d.ToStringXYZ(CrdTrans.FirstPointSystemB, ""))
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", MyCommand, "SPSA", SupExtPoint3d.ToStringXYZ(CrdTrans.SecondPointSystemA, ""))
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", MyCommand, "SPSB", SupExtPoint3d.ToStringXYZ(CrdTrans.SecondPointSystemB, ""))
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", MyCommand, "TPSA", SupExtPoint3d.ToStringXYZ(CrdTrans.ThirdPointSystemA, ""))
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", MyCommand, "TPSB", SupExtPoint3d.ToStringXYZ(CrdTrans.ThirdPointSystemB, ""))
                    End If
                Else
                    ' Reached when line selection, point picking or the line count did not
                    ' complete, so nothing was transformed.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Points Not Set !!!", True)
                End If
            End If
        End If

        CrdTrans = Nothing
    End Sub

#End Region

#End Region

End Module

Partial Public Module GenCmdUtils

    ''' <summary>
    ''' The FXL XML is processed in three passes within one transaction. LayerDefinition elements
    ''' become layers, SymbolDefinition elements become blocks built from arc, circle and line
    ''' components, and PointFeatureDefinition elements become Civil 3D point description keys in a
    ''' key set named after the file. Counts of the processed definitions are echoed at the end.
    ''' </summary>
    Public Sub TrimbleFXL()
        ' Description
        '
        ' Function reads a Trimble FXL XML Drawing Code Template file
        ' and creates the necessary drawing standards. Handling any
        ' layers, symbols, and point codes.
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim MyCommand As String =
              "TrmFxlImp"

        Using MyDialog As New OpenFileDialog
            MyDialog.Filter =
                "Trimble Feature Definition File (*.fxl)|*.fxl"
            MyDialog.Title = "Select Definition File"

            If MyDialog.ShowDialog() = DialogResult.OK Then

                Dim MyDocument As New Xml.XmlDocument
                ' Setting XmlResolver to Nothing stops the load from fetching external DTDs or
                ' entities.
                MyDocument.XmlResolver = Nothing
                MyDocument.Load(MyDialog.FileName)
                ' Normalize merges adjacent text nodes, so each FirstChild.Value read below holds
                ' a whole value.
                MyDocument.Normalize()
                Dim MyElement As Xml.XmlElement = MyDocument.DocumentElement
                Dim BlockCount As Integer = 0
                Dim LayerCount As Integer = 0
                Dim CodeCount As Integer = 0

                Using MyTrans As Axd.Transaction =
                          SupExtDatabase.ActDbs.
                          TransactionManager.StartTransaction()

                    ' layers
                    Dim MyLayTable As Axd.LayerTable =
                        DirectCast(SupExtDatabase.ActDbs.
                        LayerTableId.GetObject(Axd.OpenMode.ForWrite),
                        Axd.LayerTable)

                    Dim MyLayTbls As Xml.XmlNodeList =
                        MyElement.GetElementsByTagName(
                              "LayerDefinition")

                    ' For each layer definition, Name, Color and LineStyleName are read from the
                    ' first child text of those elements. A missing element keeps its default, and
                    ' Solid keeps Continuous.
                    For Each MyNod As Xml.XmlNode In MyLayTbls
                        ' create each layer
                        Dim MyName As String =
                            ""
                        Dim MyColor As String =
                            ""
                        Dim MyLine As String =
                            "Continuous"
                        For Each MyCnd As Xml.XmlNode In MyNod.ChildNodes
                            Select Case MyCnd.Name
                                Case "Name"
                                    MyName =
                                        MyCnd.FirstChild.Value
                                Case "Color"
                                    MyColor =
                                        MyCnd.FirstChild.Value
                                Case "LineStyleName"
                                    If MyCnd.FirstChild.Value <>
                                          "Solid" Then
                                        MyLine =
                                        MyCnd.FirstChild.Value
                                    End If
                            End Select
                        Next

                        ' Existing layers are left untouched, including their colour; only newly
                        ' added layers receive the colour.
                        If MyLayTable.
                        Has(MyName) = False Then
                            Dim MyLayerID As Axd.ObjectId =
                                SupExtDatabase.
                                LayerAdd(SupExtDatabase.ActDbs,
                                         MyName, -1)
                            Dim MyLayer As Axd.LayerTableRecord =
                                DirectCast(MyLayerID.GetObject(Axd.OpenMode.ForWrite),
                                                               Axd.LayerTableRecord)
                            ' The colour is hex text prefixed with # for ColorTranslator.FromHtml,
                            ' so FF0000 becomes pure red before conversion to an AutoCAD colour.
                            If DotNetSupp.GenStrings.IsValid(MyColor) Then
                                Dim UserColor As System.Drawing.Color =
                        System.Drawing.ColorTranslator.FromHtml("#" & MyColor)
                                MyLayer.Color = SupExtColor.System2Color(UserColor)
                            End If
                        End If

                        ' LayerCount counts every definition read, whether its layer was created
                        ' now or already existed.
                        LayerCount +=
                            1
                    Next
                    ' end layers

                    ' symbols
                    Dim MySymTbls As Xml.XmlNodeList =
                        MyElement.GetElementsByTagName(
                              "SymbolDefinition")

                    For Each MyNod As Xml.XmlNode In MySymTbls
                        ' create each symbol
                        Dim MyName As String =
                            MyNod.Attributes("Name").Value
                        ' The block for each symbol is obtained from BlockAdd under the Name
                        ' attribute, and the components are appended to it.
                        Dim MyBtrID As Axd.ObjectId =
                            SupExtDatabase.
                            BlockAdd(SupExtDatabase.ActDbs,
                                     MyName)
                        Dim MyBtr As Axd.BlockTableRecord =
                            DirectCast(MyBtrID.GetObject(Axd.OpenMode.ForWrite),
                                                         Axd.BlockTableRecord)

                        For Each MyCnd As Xml.XmlNode In MyNod.ChildNodes
                            If MyCnd.Name =
                                "Component" Then
                                For Each MyComp As Xml.XmlNode In MyCnd.ChildNodes
                                    Select Case MyComp.Name
                                        Case "Arc"
                                            Dim Cen As Axg.Point3d = Nothing
                                            Dim Rad As Double = 0
                                            Dim StartAngle As Double = 0
                                            Dim DeltaAngle As Double = 0
                                            Dim EndAngle As Double = 0
                                            For Each MyItem As Xml.XmlNode In MyComp.ChildNodes
                                                If MyItem.Name = "Location" Then
                                                    Cen = New Axg.Point3d(
                                                Double.Parse(MyItem.Attributes("X").Value, System.Globalization.CultureInfo.InvariantCulture),
                                                Double.Parse(MyItem.Attributes("Y").Value, System.Globalization.CultureInfo.InvariantCulture), 0)
                                                ElseIf MyItem.Name = "Radius" Then
                                                    Rad = Double.Parse(MyItem.FirstChild.Value, System.Globalization.CultureInfo.InvariantCulture)
                                                ElseIf MyItem.Name = "StartAngle" Then
                                                    StartAngle = DotNetSupp.GenStrings.ToDouble(MyItem.FirstChild.Value)
                                                ElseIf MyItem.Name = "DeltaAngle" Then
                                                    DeltaAngle = DotNetSupp.GenStrings.ToDouble(MyItem.FirstChild.Value)
                                                ElseIf MyItem.Name = "EndAngle" Then
                                                    EndAngle = DotNetSupp.GenStrings.ToDouble(MyItem.FirstChild.Value)
                                                End If
                                            Next
                                            ' A delta of 360 within 0.0001 is drawn as a full
                                            ' circle instead of an arc.
                                            If DotNetSupp.GenDouble.FuzzEqual(DeltaAngle, 360, 0.0001) Then
                                                Dim MyArcID As Axd.ObjectId =
                                                    SupExtBlockRec.AddCircle(MyBtr, Cen, Rad)
                                                Dim MyArc As Axd.Circle =
                                                DirectCast(MyArcID.GetObject(Axd.OpenMode.ForWrite),
                                                           Axd.Circle)
                                            Else
                                                ' When only a delta is given, the end is start plus
                                                ' delta, and for a negative delta the two are then
                                                ' swapped: start 30 with delta -90 gives start -60
                                                ' and end 30.
                                                If EndAngle.Equals(0) And Not DeltaAngle.Equals(0) Then
                                                    EndAngle = StartAngle + DeltaAngle
                                                    If DeltaAngle < 0 Then
                                                        DotNetSupp.GenSystem.SwapWith(Of Double)(EndAngle, StartAngle)
                                                    End If
                                                End If
                                                ' When an end angle is given it is used as it stands
                                                ' and the delta is ignored.
                                                Dim MyArc As Axd.Arc =
                                                    SupExtBlockRec.AddArc(MyBtr, Cen, Rad,
                                                    DotNetSupp.GenDouble.ToRadians(StartAngle),
                                                    DotNetSupp.GenDouble.ToRadians(EndAngle))
                                            End If
                                        Case "Line"
                                            ' Line components take their first child as the start
                                            ' point and their last child as the end point, each
                                            ' read from its X and Y attributes with Z set to 0.
                                            Dim MyComp0 As Xml.XmlNode =
                                            MyComp.FirstChild
                                            Dim MyComp1 As Xml.XmlNode =
                                            MyComp.LastChild
                                            Dim MyPnt0 As New Axg.Point3d(
                                                Double.Parse(MyComp0.Attributes("X").Value, System.Globalization.CultureInfo.InvariantCulture),
                                                Double.Parse(MyComp0.Attributes("Y").Value, System.Globalization.CultureInfo.InvariantCulture), 0)
                                            Dim MyPnt1 As New Axg.Point3d(
                                                Double.Parse(MyComp1.Attributes("X").Value, System.Globalization.CultureInfo.InvariantCulture),
                                                Double.Parse(MyComp1.Attributes("Y").Value, System.Globalization.CultureInfo.InvariantCulture), 0)
                                            Dim MyLineID As Axd.ObjectId =
                                                SupExtBlockRec.AddLine(MyBtr,
                                                                       MyPnt0, MyPnt1)
                                            Dim MyLine As Axd.Line =
                                            DirectCast(MyLineID.GetObject(Axd.OpenMode.ForWrite),
                                                       Axd.Line)
                                    End Select
                                Next
                            End If
                        Next

                        ' BlockCount counts symbol definitions, not their components.
                        BlockCount +=
                            1
                    Next
                    ' end symbols

                    ' point codes
                    Dim PntFeatures As Xml.XmlNodeList =
                        MyElement.GetElementsByTagName(
                                "PointFeatureDefinition")

                    ' Point codes are processed only when the file has at least one
                    ' PointFeatureDefinition, so no empty key set is created.
                    If PntFeatures.Count > 0 Then
                        ' The key set is named after the FXL file without its extension; an
                        ' existing set of that name is reused and extended.
                        Dim MyKeySetName As String =
                            System.IO.Path.
                                GetFileNameWithoutExtension(MyDialog.FileName)

                        Dim MyKeySetCol As Cds.PointDescriptionKeySetCollection =
                            Cds.PointDescriptionKeySetCollection.
                                GetPointDescriptionKeySets(SupExtDatabase.ActDbs)
                        If Not MyKeySetCol.
                            Contains(MyKeySetName) Then
                            MyKeySetCol.
                                Add(MyKeySetName)
                        End If

                        Dim MyKeySetID As Axd.ObjectId =
                            MyKeySetCol(MyKeySetName)

                        Dim MyKeySet As Cds.PointDescriptionKeySet =
                            DirectCast(MyKeySetID.
                                            GetObject(Axd.OpenMode.ForWrite),
                                       Cds.PointDescriptionKeySet)

                        For Each MyNod As Xml.XmlNode In PntFeatures

                            Dim MyCode As String =
                                MyNod.Attributes("Code").Value
                            Dim MyLayer As String =
                                MyNod.Attributes("Layer").Value

                            Dim MyDscKey As Cds.PointDescriptionKey =
                                Nothing

                            ' Each Code attribute becomes a description key, reused when it
                            ' already exists; its layer is set to whatever LayerAdd returns for
                            ' the Layer attribute.
                            If Not MyKeySet.
                            Contains(MyCode) Then
                                MyKeySet.
                                Add(MyCode)
                            End If

                            Dim MyDscKeyID As Axd.ObjectId =
                            MyKeySet(MyCode)

                            MyDscKey =
                                DirectCast(MyDscKeyID.
                                               GetObject(Axd.OpenMode.ForWrite),
                                           Cds.PointDescriptionKey)

                            MyDscKey.
                                LayerID =
                                    SupExtDatabase.
                                        LayerAdd(SupExtDatabase.ActDbs,
                                                 MyLayer, -1)

                            CodeCount +=
                                1
                        Next
                    End If

                    ' end point codes
                    ' commit all changes
                    MyTrans.
                    Commit()
                End Using

                ' The counts report definitions read from the file, so existing layers and reused
                ' keys are included in them.
                SupExtEditor.
                        EchoString(SupExtEditor.ActEdt,
                                   String.
                                   Format("DS> Imported {0} Layers, {1} Blocks, {2} Keys",
                                          LayerCount, BlockCount, CodeCount), True)
            End If
        End Using
    End Sub
End Module
