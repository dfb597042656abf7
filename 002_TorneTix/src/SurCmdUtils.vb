' Provides three Civil 3D surface commands, each working inside a single transaction on the active
' database. AverageOffset casts a line from a vertex of every triangle of a primary TIN surface
' along that triangle's normal to a secondary surface, draws each hit and reports the average,
' minimum and maximum distances. DrawBoundary merges all triangles of a surface into outline
' polylines in model space through a Clipper union on scaled integer coordinates. ContourLabels
' lets the user choose to list, export, import or build contour label groups, with export and
' import sharing one line-based .clc text format.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports DotNetSupp
Imports ClipperLib

Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Partial Public Module SurCmdUtils
#Region "LOCALS"
  Private VisDic As New Dictionary(Of String, Dictionary(Of ObjectId, ObjectId))
#End Region
#Region "METHODS"
  ''' <summary>
  ''' Needs two successful surface selections; if either fails, nothing is measured but the
  ''' transaction is still committed.
  ''' </summary>
  Public Sub AverageOffset()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    Using M_Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Primary Surface ...")
      Dim M_VP As Surfaces.SurfaceInfo = Surfaces.EditorSelect
      If M_VP.ValRes = True Then

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Secondary Surface ...")
        Dim M_VS As Surfaces.SurfaceInfo = Surfaces.EditorSelect
        If M_VS.ValRes = True Then

          ' Both surfaces are resolved by the name stored in the selection result and opened for
          ' read inside the transaction.
          Dim P_OIDP As ObjectId = Surfaces.GetObjectId(M_VP.SurNam)
          Dim P_TINP As TinSurface = P_OIDP.GetObject(OpenMode.ForRead)

          Dim P_OIDS As ObjectId = Surfaces.GetObjectId(M_VS.SurNam)
          Dim P_TINS As TinSurface = P_OIDS.GetObject(OpenMode.ForRead)

          If Not P_TINP Is Nothing AndAlso Not P_TINS Is Nothing Then

            ' The start time is kept only to echo how long triangle extraction took.
            Dim P_DTM As Date = Now
            Dim P_AXO As New List(Of Double)

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Triangles ... ", False)
            GenSystem.DoEvents()

            Dim P_TRIP As List(Of Triangle) = CivCommon.GetTrianglesBasic(P_TINP)
            Dim P_TRIS As List(Of Triangle) = CivCommon.GetTrianglesBasic(P_TINS)

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Triangles ... " & (Now.Subtract(P_DTM).TotalSeconds).ToString("0.0000 Seconds"))
            GenSystem.DoEvents()

            For Each P_TRI As Triangle In P_TRIP

              ' The ray starts at the triangle's PointC and its second point lies one Normal
              ' vector further on, so P_INT is where the secondary surface meets that line.
              Dim P_CEP As Point3d = P_TRI.PointC
              Dim P_CEF As Point3d = P_CEP.Add(P_TRI.Normal)
              Dim P_INT As Point3d = CivCommon.Intersection(P_TINS, P_CEP, P_CEF)

              ' FindTriangleAt returns -1 when no secondary triangle is found at the start point;
              ' such primary triangles are skipped and add nothing to the statistics.
              Dim P_FID As Integer = TriangleList.FindTriangleAt(P_TRIS, P_CEP)
              If P_FID > -1 Then
                Dim P_TST As Triangle = P_TRIS.Item(P_FID)
                ' The segment from the start point to the surface hit is intersected with the
                ' located secondary triangle, and only a valid result is drawn in colour 1 and
                ' measured.
                Dim P_INP As Point3d = P_TST.Intersect(P_CEP, P_INT)
                If SupExtPoint3d.IsValid(P_INP) = True Then

                  SupExtEditor.DrawLine(SupExtEditor.ActEdt, P_CEP, P_INP, 1)
                  P_AXO.Add(SupExtMath.Distance(P_CEP, P_INP, True))

                End If
              End If
            Next

            ' Statistics are echoed only when at least one distance was collected, so an empty
            ' result prints nothing.
            If P_AXO.Count > 0 Then
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "Average: " & GenDouble.Average(P_AXO).ToString("0.000"))
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "Minimum: " & GenDouble.Minimum(P_AXO).ToString("0.000"))
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "Maximum: " & GenDouble.Maximum(P_AXO).ToString("0.000"))
            End If

            P_TINP = Nothing
            P_TINS = Nothing

          End If
        End If
      End If

      M_Trans.Commit()

    End Using

  End Sub
  ''' <summary>
  ''' Needs one surface selection; if it fails, the Using block ends without Commit and the
  ''' transaction is aborted.
  ''' </summary>
  Public Sub DrawBoundary()

#Region "DEFINITIONS"
    Dim P_TIN As TinSurface
    Dim P_PIX As Double
    Dim P_POL As List(Of IntPoint)
    Dim P_TRL As List(Of Triangle)
    Dim P_CPR As Clipper
    Dim P_OPL As List(Of List(Of IntPoint))
#End Region

    Using M_Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

      Dim M_MOS As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Surface ...")
      Dim L_VAR As Surfaces.SurfaceInfo = Surfaces.EditorSelect
      If L_VAR.ValRes Then

        P_TIN = L_VAR.ObjOid.GetObject(OpenMode.ForRead)
        ' Clipper only handles integer coordinates, so X and Y are multiplied by 10000 and rounded
        ' by CLng, keeping four decimals; X = 1234.56789 becomes 12345679 and returns as 1234.5679
        ' at the division below. Z is dropped.
        P_PIX = 10000&

        P_TRL = CivCommon.GetTrianglesBasic(P_TIN)
        ' Every triangle is added as a closed subject path with no clip paths, so Execute merges
        ' the triangles with each other.
        P_CPR = New Clipper(0)
        For Each P_TRI As Triangle In P_TRL
          P_POL = New List(Of IntPoint)
          P_POL.Add(New IntPoint(CLng(P_TRI.PointA.X * P_PIX), CLng(P_TRI.PointA.Y * P_PIX)))
          P_POL.Add(New IntPoint(CLng(P_TRI.PointB.X * P_PIX), CLng(P_TRI.PointB.Y * P_PIX)))
          P_POL.Add(New IntPoint(CLng(P_TRI.PointC.X * P_PIX), CLng(P_TRI.PointC.Y * P_PIX)))
          P_CPR.AddPath(P_POL, PolyType.ptSubject, True)
        Next

        P_OPL = New List(Of System.Collections.Generic.List(Of IntPoint))
        ' The union can return several paths, for example separate pieces of the surface or inner
        ' openings, and each one becomes its own closed polyline.
        If P_CPR.Execute(ClipType.ctUnion, P_OPL, PolyFillType.pftEvenOdd) Then
          If P_OPL.Count > 0 Then
            For Each P_WIN As List(Of IntPoint) In P_OPL

              Dim P_TOP As New List(Of Point3d)

              Dim M_PLY As New Polyline
              For M_CI As Integer = 0 To P_WIN.Count - 1
                Dim M_LOC As IntPoint = P_WIN.Item(M_CI)
                ' Vertices get no bulge or width, so the polyline lies at zero elevation with
                ' straight segments.
                M_PLY.AddVertexAt(M_CI, New Point2d(M_LOC.X / P_PIX, M_LOC.Y / P_PIX), 0, 0, 0)
              Next

              M_PLY.Closed = True
              ' A polyline that fails the area test was never added to the database, so it is
              ' disposed here.
              If M_PLY.Area >= 0 Then
                M_PLY.SetDatabaseDefaults()
                M_MOS.AppendEntity(M_PLY)
                M_Trans.AddNewlyCreatedDBObject(M_PLY, True)
              Else
                M_PLY.Dispose()
              End If
            Next
          End If
        End If

        P_CPR = Nothing

        M_Trans.Commit()

      End If
    End Using

  End Sub
  ''' <summary>
  ''' The chosen keyword is stored in the registry under this section so the next run offers it as
  ''' the default, falling back to Export.
  ''' </summary>
  Public Sub ContourLabels()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    Dim M_SHT As String = "SurConLab"
    Using M_Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      Dim M_SUF As Surfaces.SurfaceInfo = Surfaces.EditorSelect
      If M_SUF.ValRes = True Then
        ' The selected surface's id is used by Import and Objects as the parent of newly created
        ' label groups.
        Dim P_OID As ObjectId = Surfaces.GetObjectId(M_SUF.SurNam)
        Dim P_PKO As New PromptKeywordOptions(vbCrLf & "DS> Option:")
        With P_PKO
          .Keywords.Add("Details")
          .Keywords.Add("Export")
          .Keywords.Add("Import")
          .Keywords.Add("Objects")
          .Keywords.Default = GenRegistry.RegGetValue("C3DTools", M_SHT, "PrIOpt", "Export")
        End With
        Dim P_RES As PromptResult = SupExtEditor.ActEdt.GetKeywords(P_PKO)
        If P_RES.Status = PromptStatus.OK Then
          GenRegistry.RegPutValue("C3DTools", M_SHT, "PrIOpt", P_RES.StringResult)
          Select Case P_RES.StringResult
#Region "DETAILS"
            Case "Details"

              Dim P_F2S As New List(Of TypedValue)
              SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Contour Labels ...")
              ' The DXF start-name filter limits the selection to surface contour label group
              ' entities.
              P_F2S.Add(New TypedValue(DxfCode.Start, "AECC_SURFACE_CONTOUR_LABEL_GROUP"))
              Dim P_FLT As New SelectionFilter(P_F2S.ToArray)
              Dim P_SSR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(P_FLT)
              If P_SSR.Status = PromptStatus.OK Then
                Dim P_SP3 As New List(Of ObjectId)(P_SSR.Value.GetObjectIds)
                ' Each label group gives ten field rows, one row per label line point and a dashed
                ' separator; the grid Tag carries the title text.
                Using P_DGV As New DataGridView
                  With P_DGV
                    .AllowUserToAddRows = False
                    .RowHeadersVisible = False
                    .Columns.Add("COL001", "Field")
                    .Columns.Add("COL002", "Value")
                    .Tag = M_SUF.SurNam & " Contour Labels"
                  End With
                  For Each P_OI3 As ObjectId In P_SP3
                    Dim P_SCG As SurfaceContourLabelGroup = P_OI3.GetObject(OpenMode.ForRead)
                    Dim P_LOC As Point2dCollection = P_SCG.LabelLinePoints
                    P_DGV.Rows.Add(New Object() {"ObjectId:", SupExtObjectId.AsString(P_OI3)})
                    P_DGV.Rows.Add(New Object() {"DisplayLine:", P_SCG.IsLabelLineVisible})
                    P_DGV.Rows.Add(New Object() {"Mask:", P_SCG.Mask})
                    P_DGV.Rows.Add(New Object() {"MajorLabels:", P_SCG.IsMajorContourLabelVisible})
                    ' Style ids are opened and cast to LabelStyle only to show their names.
                    P_DGV.Rows.Add(New Object() {"MajorStyle:", CType(P_SCG.MajorContourLabelStyleId.GetObject(OpenMode.ForRead), Styles.LabelStyle).Name})
                    P_DGV.Rows.Add(New Object() {"MinorLabels:", P_SCG.IsMinorContourLabelVisible})
                    P_DGV.Rows.Add(New Object() {"MinorStyle:", CType(P_SCG.MinorContourLabelStyleId.GetObject(OpenMode.ForRead), Styles.LabelStyle).Name})
                    P_DGV.Rows.Add(New Object() {"UserLabels:", P_SCG.IsUserContourLabelVisible})
                    P_DGV.Rows.Add(New Object() {"UserStyle:", CType(P_SCG.UserContourLabelStyleId.GetObject(OpenMode.ForRead), Styles.LabelStyle).Name})
                    P_DGV.Rows.Add(New Object() {"Coords:", P_LOC.Count})
                    For Each P_L3C As Point2d In P_LOC
                      P_DGV.Rows.Add(New Object() {"", P_L3C.X.ToString("0.00") & "," & P_L3C.Y.ToString("0.00")})
                    Next
                    P_DGV.Rows.Add(New Object() {"-------------", "---------------------------------------"})
                  Next
                  SupExtDataGrid.PromptOutput(P_DGV)
                End Using
              End If
#End Region
#Region "EXPORT"
            Case "Export"

              Dim P_F2S As New List(Of TypedValue)
              SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Contour Labels ...")
              P_F2S.Add(New TypedValue(DxfCode.Start, "AECC_SURFACE_CONTOUR_LABEL_GROUP"))
              Dim P_FLT As New SelectionFilter(P_F2S.ToArray)
              Dim P_SSR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(P_FLT)
              If P_SSR.Status = PromptStatus.OK Then
                Dim P_SP3 As New List(Of ObjectId)(P_SSR.Value.GetObjectIds)
                Using P_SFD As New SaveFileDialog
                  With P_SFD
                    .Filter = "Contour Label Control Files (*.clc)|*.clc"
                    .Title = "Designate Output File"
                  End With
                  If P_SFD.ShowDialog() = DialogResult.OK Then
                    ' The file holds a header line, a version line, the group count, and then per
                    ' group its point count followed by one X,Y line per point. A group with two
                    ' points writes "2", "10.5,20.25", "11,21". InvariantCulture keeps the decimal
                    ' point as a period, so the comma only separates X and Y.
                    Using P_SWR As New StreamWriter(P_SFD.FileName, False, Encoding.Default)
                      P_SWR.WriteLine("Contour Label Definition")
                      P_SWR.WriteLine("1.0")
                      P_SWR.WriteLine(P_SP3.Count)
                      For Each P_OI3 As ObjectId In P_SP3
                        Dim P_SCG As SurfaceContourLabelGroup = P_OI3.GetObject(OpenMode.ForRead)
                        Dim P_LOC As Point2dCollection = P_SCG.LabelLinePoints
                        P_SWR.WriteLine(P_LOC.Count)
                        For Each P_L3C As Point2d In P_LOC
                          P_SWR.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1}", P_L3C.X, P_L3C.Y))
                        Next
                      Next
                      P_SWR.Close()
                    End Using
                  End If
                End Using
              End If
#End Region
#Region "IMPORT"
            Case "Import"

              Using P_OFD As New OpenFileDialog
                With P_OFD
                  .Filter = "Contour Label Control Files (*.clc)|*.clc"
                End With
                If P_OFD.ShowDialog() = DialogResult.OK Then

                  Dim P_RCP As Integer = 0
                  Dim P_NUM As Integer = 0

                  Using P_SRD As New StreamReader(P_OFD.FileName, Encoding.Default)
                    ' Files whose first line is not the header are ignored, leaving both counters
                    ' at zero.
                    If P_SRD.ReadLine = "Contour Label Definition" Then
                      ' The version line is read and not checked.
                      P_SRD.ReadLine()
                      Dim P_RCD As Integer = GenStrings.ToInteger(P_SRD.ReadLine)
                      ' Reading follows the export layout exactly: a count line, then that many
                      ' X,Y lines per group.
                      For M_CR2 As Integer = 1 To P_RCD
                        Dim P_CRC = GenStrings.ToInteger(P_SRD.ReadLine)
                        Dim P_L3C As New List(Of Point2d)(P_CRC)
                        For M_CC2 As Integer = 1 To P_CRC
                          Dim P_SS2 As String = P_SRD.ReadLine
                          Dim P_SP2 As New List(Of String)(P_SS2.Split(","c))
                          P_L3C.Add(New Point2d(GenStrings.ToDouble(P_SP2.Item(0)), GenStrings.ToDouble(P_SP2.Item(1))))
                        Next
                        ' A group with fewer than two points is skipped but still counted in
                        ' P_NUM, so the report shows it as not created.
                        If P_L3C.Count >= 2 Then
                          Try
                            Call SurfaceContourLabelGroup.Create(P_OID, SupExtPoint2d.ToCollection(P_L3C))
                            P_RCP += 1
                          Catch eX3 As Autodesk.AutoCAD.Runtime.Exception
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Error Occurred: " & eX3.Message)
                          End Try
                        End If
                        P_NUM += 1
                      Next
                    End If
                    P_SRD.Close()
                  End Using

                  SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> (" & P_RCP & ") of (" & P_NUM & ") Records Created.")

                End If
              End Using
#End Region
#Region "OBJECTS"
            Case "Objects"

              ' This selection has no filter; any entity from which SupExtEntity.Points returns at
              ' least two points becomes a label line.
              Dim P_SSR As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
              If P_SSR.Status = PromptStatus.OK Then
                Dim P_SP2 As New ObjectIdCollection(P_SSR.Value.GetObjectIds)

                Dim P_RCP As Integer = 0
                Dim P_NUM As Integer = 0

                For Each P_SOI As ObjectId In P_SP2
                  Dim P_L3C As List(Of Point3d) = SupExtEntity.Points(P_SOI.GetObject(OpenMode.ForRead), -1.0)
                  If P_L3C.Count >= 2 Then
                    Try
                      ' Z values are dropped, because label line points are 2D.
                      Call SurfaceContourLabelGroup.Create(P_OID, SupExtPoint2d.ToCollection(SupExtPoint3d.To2D(P_L3C)))
                      P_RCP += 1
                    Catch eX3 As Autodesk.AutoCAD.Runtime.Exception
                      SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Error Occurred: " & eX3.Message)
                    End Try
                  End If
                  P_NUM += 1
                Next

                SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> (" & P_RCP & ") of (" & P_NUM & ") Records Created.")

              End If
#End Region
          End Select
        End If
      End If
      ' A single commit covers every option, including the label groups created by Import and
      ' Objects.
      M_Trans.Commit()
    End Using
  End Sub
#End Region
End Module
