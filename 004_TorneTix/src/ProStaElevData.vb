' A form that turns a picked 3D figure into a Civil 3D alignment, with one or two layout profiles
' and a profile view placed at a picked point. Loading fills the style and layer lists and
' restores the last settings stored under ObjKey, which closing writes back. The two picker
' buttons fill the design and existing-ground grids and set SelOid. Accept then uses SelOid for
' the horizontal geometry and both grids for the vertical geometry, all inside one transaction.
' Toolbar buttons load, save or export the design grid only.
Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Imports DotNetSupp
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings

Public Class ProStaElevData
  ''' <summary>
  ''' True only while the load handler is filling controls; it is cleared as the handler's last
  ''' step.
  ''' </summary>
  Private IsInit As Boolean = True
  ''' <summary>
  ''' Figure whose vertices define the alignment path; set by either picker, and Accept does nothing
  ''' until it holds a valid id.
  ''' </summary>
  Private SelOid As ObjectId = ObjectId.Null
  ''' <summary>
  ''' Settings key used for every stored value read or written by this form, and the help topic
  ''' passed to ShowHelp.
  ''' </summary>
  Private ObjKey As String = "ProStaElv"

#Region "Form Events"
  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    If DarkTheme(ActEdt) = True Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
    If Debugger.IsAttached = False Then Text = "C3DTools " & Text

    AliLay.Text = RegGetValue("C3DTools", ObjKey, "AliLay", "C-MISC-ALIN")
    ExiLay.Text = RegGetValue("C3DTools", ObjKey, "ExiLay", "C-MISC-PROF")
    ProLay.Text = RegGetValue("C3DTools", ObjKey, "ProLay", "C-MISC-PROF")
    VueLay.Text = RegGetValue("C3DTools", ObjKey, "VueLay", "C-MISC-PROF-GRID")

    ' One date-time key is shared by all four names, so objects made together carry the same
    ' suffix.
    Dim DatKey As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
    AliNam.Text = "ALI" & DatKey
    ExiNam.Text = "EXI" & DatKey
    ProNam.Text = "PRO" & DatKey
    VueNam.Text = "VUE" & DatKey

    ' Only reads style names here; the commit ends the transaction without changing the drawing.
    Using CurTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
      Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument

      ' The existing-ground frame stays disabled when the drawing has no surfaces, so ExiPik's
      ' surface name comes from this list.
      ExiLst.Items.AddRange(SupExtDictionary.KeyArray(Surfaces.GetNameDict()))
      If ExiLst.Items.Count > 0 Then
        ExiFrm.Enabled = True
        ExiLst.SelectedIndex = 0
      End If

      For Each Ali As ObjectId In CivDoc.Styles.AlignmentStyles
        Dim SubCls As AlignmentStyle = Ali.GetObject(OpenMode.ForRead)
        AliSty.Items.Add(SubCls.Name)
      Next

      For Each Ali As ObjectId In CivDoc.Styles.LabelSetStyles.AlignmentLabelSetStyles
        Dim SubCls As AlignmentLabelSetStyle = Ali.GetObject(OpenMode.ForRead)
        AliSet.Items.Add(SubCls.Name)
      Next

      ' Profile styles and label sets fill both the design and the existing lists, since both
      ' profiles draw from the same collections.
      For Each Pro As ObjectId In CivDoc.Styles.ProfileStyles
        Dim SubCls As ProfileStyle = Pro.GetObject(OpenMode.ForRead)
        ProSty.Items.Add(SubCls.Name)
        ExiSty.Items.Add(SubCls.Name)
      Next

      For Each Pro As ObjectId In CivDoc.Styles.LabelSetStyles.ProfileLabelSetStyles
        Dim SubCls As ProfileLabelSetStyle = Pro.GetObject(OpenMode.ForRead)
        ProSet.Items.Add(SubCls.Name)
        ExiSet.Items.Add(SubCls.Name)
      Next

      For Each Vue As ObjectId In CivDoc.Styles.ProfileViewStyles
        Dim SubCls As ProfileViewStyle = Vue.GetObject(OpenMode.ForRead)
        VueSty.Items.Add(SubCls.Name)
      Next

      For Each Vue As ObjectId In CivDoc.Styles.ProfileViewBandSetStyles
        Dim SubCls As ProfileViewBandSetStyle = Vue.GetObject(OpenMode.ForRead)
        VueSet.Items.Add(SubCls.Name)
      Next

      ' All four layer boxes get the same list; their text was already set from stored values, so
      ' a stored layer not in the drawing still shows.
      Dim LayLst As List(Of String) = SupExtDatabase.LayerList(ActDbs, False)
      AliLay.Items.AddRange(LayLst.ToArray)
      ProLay.Items.AddRange(LayLst.ToArray)
      ExiLay.Items.AddRange(LayLst.ToArray)
      VueLay.Items.AddRange(LayLst.ToArray)

      CurTrans.Commit()
    End Using

    Dim StrKey As String = String.Empty
    ' Each style box defaults to its first entry, then a stored name replaces it only if the
    ' drawing still has a style by that name.
    AliSty.SelectedIndex = 0
    AliSet.SelectedIndex = 0
    ProSty.SelectedIndex = 0
    ProSet.SelectedIndex = 0
    ExiSty.SelectedIndex = 0
    ExiSet.SelectedIndex = 0
    VueSty.SelectedIndex = 0
    VueSet.SelectedIndex = 0

    StrKey = RegGetValue("C3DTools", ObjKey, "AliSty", String.Empty)
    If IsValid(StrKey) And AliSty.Items.Contains(StrKey) = True Then AliSty.Text = StrKey

    StrKey = RegGetValue("C3DTools", ObjKey, "AliSet", String.Empty)
    If IsValid(StrKey) And AliSet.Items.Contains(StrKey) = True Then AliSet.Text = StrKey

    StrKey = RegGetValue("C3DTools", ObjKey, "ProSty", String.Empty)
    If IsValid(StrKey) And ProSty.Items.Contains(StrKey) = True Then ProSty.Text = StrKey

    StrKey = RegGetValue("C3DTools", ObjKey, "ProSet", String.Empty)
    If IsValid(StrKey) And ProSet.Items.Contains(StrKey) = True Then ProSet.Text = StrKey

    StrKey = RegGetValue("C3DTools", ObjKey, "ExiSty", String.Empty)
    If IsValid(StrKey) And ExiSty.Items.Contains(StrKey) = True Then ExiSty.Text = StrKey

    StrKey = RegGetValue("C3DTools", ObjKey, "ExiSet", String.Empty)
    If IsValid(StrKey) And ExiSet.Items.Contains(StrKey) = True Then ExiSet.Text = StrKey

    StrKey = RegGetValue("C3DTools", ObjKey, "VueSty", String.Empty)
    If IsValid(StrKey) And VueSty.Items.Contains(StrKey) = True Then VueSty.Text = StrKey

    StrKey = RegGetValue("C3DTools", ObjKey, "VueSet", String.Empty)
    If IsValid(StrKey) And VueSet.Items.Contains(StrKey) = True Then VueSet.Text = StrKey

    IsInit = False
  End Sub

  ''' <summary>
  ''' Runs on both Accept and Cancel, so the current text of every layer and style box is stored
  ''' either way.
  ''' </summary>
  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    '=== Save Parameters (Alignment)

    RegPutValue("C3DTools", ObjKey, "AliLay", AliLay.Text)

    RegPutValue("C3DTools", ObjKey, "AliSty", AliSty.Text)
    RegPutValue("C3DTools", ObjKey, "AliSet", AliSet.Text)

    RegPutValue("C3DTools", ObjKey, "ExiLay", ExiLay.Text)
    RegPutValue("C3DTools", ObjKey, "ExiSty", ExiSty.Text)
    RegPutValue("C3DTools", ObjKey, "ExiSet", ExiSet.Text)

    '=== Save Parameters (Profile)
    RegPutValue("C3DTools", ObjKey, "ProLay", ProLay.Text)

    RegPutValue("C3DTools", ObjKey, "ProSty", ProSty.Text)
    RegPutValue("C3DTools", ObjKey, "ProSet", ProSet.Text)

    '=== Save Parameters (View)
    RegPutValue("C3DTools", ObjKey, "VueLay", VueLay.Text)

    RegPutValue("C3DTools", ObjKey, "VueSty", VueSty.Text)
    RegPutValue("C3DTools", ObjKey, "VueSet", VueSet.Text)
  End Sub
#End Region

#Region "Button Events"
  Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
    If SelOid.IsValid = True Then
      ' At least one grid must report more than two rows; with a valid SelOid but too few rows,
      ' only the warning below appears.
      If ProGrd.RowCount > 2 Or ExiGrd.RowCount > 2 Then
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim OptPnt As New PromptPointOptions(vbCrLf & "DS> Profile Insertion:")
        Dim ResPnt As PromptPointResult = ActEdt.GetPoint(OptPnt)
        If ResPnt.Status = PromptStatus.OK Then
          Using CurTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument

            ' The layer is added before the alignment, which is then created by name on that layer
            ' with the chosen style and label set.
            Dim AliOid As ObjectId = LayerAdd(ActDbs, AliLay.Text, -1) : AliOid = Alignment.Create(CivDoc, AliNam.Text, String.Empty, AliLay.Text, AliSty.Text, AliSet.Text)
            Dim AliObj As Autodesk.Civil.DatabaseServices.Alignment = AliOid.GetObject(OpenMode.ForWrite)

            '=== Horizontal Component

            Dim Sect As Curve = SelOid.GetObject(OpenMode.ForRead)
            ' Vertex list and arc midpoint list are read by the same index, so arc segment Idx
            ' uses ArcPts(Idx) as its third point.
            Dim CurPts As List(Of Vertex3d) = GenFigures.GetData(Sect)
            Dim ArcPts As List(Of Point3d) = SupExtCurve.MidPoints(Sect)
            ' Repeating the first vertex at the end adds the closing segment for a closed figure.
            If SupExtEntity.IsClosed(Sect) = True Then CurPts.Add(CurPts.Item(0))

            For Idx As Integer = 0 To CurPts.Count - 2
              Dim CurVtx As Vertex3d = CurPts.Item(Idx + 0)
              Dim NxtVtx As Vertex3d = CurPts.Item(Idx + 1)
              ' A zero bulge marks a straight segment; any other bulge yields an arc built through
              ' start, midpoint and end, whose radius and direction feed the fixed curve.
              If CurVtx.Bulge = 0 Then
                AliObj.Entities.AddFixedLine(CurVtx.Point, NxtVtx.Point)
              Else
                Using CurArc As New CircularArc3d(CurVtx.Point, ArcPts(Idx), NxtVtx.Point)
                  AliObj.Entities.AddFixedCurve(CurArc.StartPoint, CurArc.EndPoint, CurArc.Radius, ExtCircularArc.Clockwise(CurArc))
                End Using
              End If
            Next

            '=== Profile Component (Design)
            If ProGrd.RowCount > 2 Then
              Dim OncOid As ObjectId = LayerAdd(ActDbs, ProLay.Text, -1) : OncOid = Profile.CreateByLayout(ProNam.Text, CivDoc, AliNam.Text, ProLay.Text, ProSty.Text, ProSet.Text)
              Dim OncObj As Profile = OncOid.GetObject(OpenMode.ForWrite)
              Dim OncNts As Point2d
              Dim NxtNts As Point2d

              ' Each pass joins row Idx to row Idx+1 with a tangent; with RowCount 4 the passes
              ' are 0 and 1, giving tangents from rows 0 to 1 and 1 to 2.
              For Idx As Integer = 0 To ProGrd.RowCount - 3
                Dim PntSta As Double = ProGrd.Item(0, Idx + 0).Value
                Dim PntElv As Double = ProGrd.Item(1, Idx + 0).Value
                OncNts = New Point2d(PntSta, PntElv)

                PntSta = ProGrd.Item(0, Idx + 1).Value
                PntElv = ProGrd.Item(1, Idx + 1).Value
                NxtNts = New Point2d(PntSta, PntElv)

                OncObj.Entities.AddFixedTangent(OncNts, NxtNts)
              Next
            End If

            '=== Profile Component (Existing)
            If ExiGrd.RowCount > 2 Then
              ' Built the same way as the design profile, but from the existing-ground name, layer
              ' and styles, on the same alignment name.
              Dim OncOid As ObjectId = LayerAdd(ActDbs, ExiLay.Text, -1) : OncOid = Profile.CreateByLayout(ExiNam.Text, CivDoc, AliNam.Text, ExiLay.Text, ExiSty.Text, ExiSet.Text)
              Dim OncObj As Profile = OncOid.GetObject(OpenMode.ForWrite)
              Dim OncNts As Point2d
              Dim NxtNts As Point2d

              ' Here the pairs run up to row RowCount-1; with RowCount 4 the passes are 0, 1 and
              ' 2.
              For Idx As Integer = 0 To ExiGrd.RowCount - 2
                Dim PntSta As Double = ExiGrd.Item(0, Idx + 0).Value
                Dim PntElv As Double = ExiGrd.Item(1, Idx + 0).Value
                OncNts = New Point2d(PntSta, PntElv)

                PntSta = ExiGrd.Item(0, Idx + 1).Value
                PntElv = ExiGrd.Item(1, Idx + 1).Value
                NxtNts = New Point2d(PntSta, PntElv)

                OncObj.Entities.AddFixedTangent(OncNts, NxtNts)
              Next
            End If

            '=== Profile View
            Dim VueSyl As ObjectId = CivDoc.Styles.ProfileViewStyles.Item(VueSty.Text)
            Dim VueSbs As ObjectId = CivDoc.Styles.ProfileViewBandSetStyles.Item(VueSet.Text)
            Dim VuesObj As ProfileViewBandSetStyle = VueSbs.GetObject(OpenMode.ForRead)
            ' The view is placed at the picked point, with its style and band set looked up by the
            ' names chosen in the form.
            Dim VueSid As ObjectId = ProfileView.Create(AliOid, ResPnt.Value, VueNam.Text, VueSbs, VueSyl, Nothing)
            Dim VueObj As ProfileView = VueSid.GetObject(OpenMode.ForWrite)
            ' The layer is assigned after creation, using the id LayerAdd returns.
            VueObj.LayerId = LayerAdd(ActDbs, VueLay.Text, -1)
            VueObj.Description = "Profile view of alignment '" & AliObj.Name & "'"
            CurTrans.Commit()
          End Using
          ' The form closes only after a committed build; cancelling the point prompt instead
          ' brings the form back.
          Me.Close()
        Else
          SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
        End If
      Else
        MsgBox("Insufficent Data", MsgBoxStyle.Exclamation, Me.Text)
      End If
    End If
  End Sub

  Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub
#End Region

#Region "Tool Bar Events 1"
  Private Sub TbrLod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrLod.Click
    Using LodDlg As New OpenFileDialog()
      LodDlg.Filter = "Carlson Profile Files (*.pro)|*.pro"
      LodDlg.Title = "Select Data File"
      If LodDlg.ShowDialog = DialogResult.OK Then
        ' Encoding.Default reads with the system's default code page, matching the writer in
        ' TbrSav.
        Using SReader As New System.IO.StreamReader(LodDlg.FileName, System.Text.Encoding.Default)
          Do While SReader.Peek >= 0
            Dim FilLin As String = SReader.ReadLine()

            Dim ColLst As List(Of String) = New List(Of String)(FilLin.Split(","c))

            ' A line is kept only if it has at least four comma fields, station and elevation are
            ' numeric, and station is not negative. The fields are station, elevation, length and
            ' description, and any extra fields are ignored. Rows are appended to the existing
            ' ones, not replaced. For example, "120.5,98.25,0,PI" adds station 120.5 and elevation
            ' 98.25.
            If ColLst.Count > 3 AndAlso IsNumeric(ColLst(0).Trim) AndAlso ToDouble(ColLst(0).Trim) >= 0 AndAlso IsNumeric(ColLst(1).Trim) Then
              Dim RowIdx As Integer = ProGrd.Rows.Add()
              ProGrd.Item(0, RowIdx).Value = ToDouble(ColLst(0).Trim)
              ProGrd.Item(1, RowIdx).Value = ToDouble(ColLst(1).Trim)
              ProGrd.Item(2, RowIdx).Value = ToDouble(ColLst(2).Trim)
              ProGrd.Item(3, RowIdx).Value = ColLst(3).Trim
            End If
          Loop
          SReader.Close()
        End Using
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Writes rows in the same station, elevation, length, description order TbrLod reads, so a saved
  ''' file loads back.
  ''' </summary>
  Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click
    Using SavDlg As New SaveFileDialog()
      SavDlg.Filter = "Carlson Profile Files (*.pro)|*.pro"
      SavDlg.Title = "Specify Data File"
      If SavDlg.ShowDialog = DialogResult.OK Then
        ' False overwrites any existing file instead of appending.
        Using SWriter As New System.IO.StreamWriter(SavDlg.FileName, False, System.Text.Encoding.Default)
          ' Stops at RowCount-2, so the grid's last row is never written.
          For Idx As Integer = 0 To ProGrd.RowCount - 2
            SWriter.WriteLine("{0},{1},{2},{3}", ProGrd.Item(0, Idx).Value, ProGrd.Item(1, Idx).Value, ProGrd.Item(2, Idx).Value, ProGrd.Item(3, Idx).Value)
          Next
          SWriter.Close()
        End Using
      End If
    End Using
  End Sub

  Private Sub TbrExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExp.Click
    SendToFile(ProGrd)
  End Sub
#End Region

#Region "Tool Bar Events 2"
  Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
    SendToClipboard(ProGrd)
  End Sub

  Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
    SendToBrowser(ProGrd)
  End Sub

  ''' <summary>
  ''' The grid's Tag is set before the table export, so the grid carries this label into that call.
  ''' </summary>
  Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
    ProGrd.Tag = "Station/Elevation Data"
    SendToTable(ProGrd)
  End Sub

  Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
    SendToExcel(ProGrd, False)
  End Sub

  Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
    SendToWord(ProGrd, False)
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt, ObjKey)
  End Sub
#End Region

#Region "Selection Picker"
  ''' <summary>
  ''' Hides the form while the user picks in the drawing; FormShow at the end runs whatever the
  ''' outcome.
  ''' </summary>
  Private Sub DesPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DesPik.Click
    SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
    Dim OptFig As New PromptEntityOptions(vbLf & "DS> Select 3D Linear Figure")
    OptFig.SetRejectMessage(vbLf & "Selected is not a supported linear figure !")
    ' Only 3D polylines and feature lines are accepted, since their vertices carry the elevations
    ' the grid needs.
    OptFig.AddAllowedClass(GetType(Polyline3d), True)
    OptFig.AddAllowedClass(GetType(FeatureLine), True)

    Dim ResFig As PromptEntityResult = ActEdt.GetEntity(OptFig)
    If ResFig.Status = PromptStatus.OK Then
      SelOid = ResFig.ObjectId

      '=== Stations & Elevations

      Dim Pts2d As New List(Of Point2d)
      Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
        Dim CurNce As Curve = ResFig.ObjectId.GetObject(OpenMode.ForRead)
        ' Samples the curve at each whole parameter from 0 to EndParam; with EndParam 3 that is
        ' parameters 0, 1, 2 and 3, giving four rows.
        For Idx As Double = 0 To CurNce.EndParam
          ' Station is the distance along the curve to that parameter and elevation is that
          ' point's Z.
          Dim OncDis As Double = CurNce.GetDistanceAtParameter(Idx)
          Dim PntElv As Double = CurNce.GetPointAtParameter(Idx).Z
          Pts2d.Add(New Point2d(OncDis, PntElv))
        Next
        CurTrn.Commit()
      End Using

      ' Existing rows are replaced only when sampling yields points; a cancelled pick leaves the
      ' grid and SelOid as they were.
      If Pts2d.Count > 0 Then
        ProGrd.Rows.Clear()
        For Each pt As Point2d In Pts2d
          ' New rows get a zero length and a blank description so they match the four columns
          ' TbrLod and TbrSav use.
          ProGrd.Rows.Add(pt.X, pt.Y, 0.0, "")
        Next
        ProGrd.CurrentCell = Nothing
      End If
    End If
    SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
  End Sub

  ''' <summary>
  ''' Builds existing-ground rows by draping the picked figure onto the surface chosen in ExiLst.
  ''' </summary>
  Private Sub ExiPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExiPik.Click
    SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
    Dim OptFig As New PromptEntityOptions(vbLf & "DS> Select Linear Figure")
    OptFig.SetRejectMessage(vbLf & "Selected is not a supported linear figure !")
    OptFig.AddAllowedClass(GetType(Line), True)
    OptFig.AddAllowedClass(GetType(Polyline), True)
    OptFig.AddAllowedClass(GetType(Polyline2d), True)
    OptFig.AddAllowedClass(GetType(Polyline3d), True)
    OptFig.AddAllowedClass(GetType(Spline), True)
    OptFig.AddAllowedClass(GetType(FeatureLine), True)

    Dim ResFig As PromptEntityResult = ActEdt.GetEntity(OptFig)

    If ResFig.Status = PromptStatus.OK Then
      Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
        Dim EntPnt As Curve = ResFig.ObjectId.GetObject(OpenMode.ForRead)
        ' The figure is turned into a point list first, and each point is then sampled against the
        ' named surface.
        Dim ExtPnt As List(Of Point3d) = SupExtCurve.DeCurved(EntPnt)
        Dim SurPnt As List(Of Point3d) = Surfaces.Samples(ExiLst.Text, ExtPnt)

        If SurPnt.Count > 0 Then
          ExiGrd.Rows.Clear()
          Dim StaVtc As Double = 0

          ' The first sample is station 0; each later station adds the distance from the previous
          ' sample, so distances 5 and 6 give stations 0, 5 and 11.
          ExiGrd.Rows.Add(0.0, SurPnt(0).Z)
          For Idx As Integer = 1 To SurPnt.Count - 1
            StaVtc += SupExtMath.Distance(SurPnt(Idx - 1), SurPnt(Idx - 0), False)
            ExiGrd.Rows.Add(StaVtc, SurPnt(Idx).Z)
          Next

          ExiGrd.CurrentCell = Nothing
        End If

        CurTrn.Commit()
      End Using

      ' SelOid is filled only when no figure is set yet, so a figure picked earlier keeps priority
      ' as the alignment path.
      If SelOid.IsNull = True Then SelOid = ResFig.ObjectId
    End If
    SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
  End Sub
#End Region

End Class
