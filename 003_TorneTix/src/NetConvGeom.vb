Imports System.Windows.Forms.ComboBox

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

''' <summary>
''' Dialog that turns the selected lightweight polylines into pipes of one network, with pipe ends
''' taken from a surface and lowered by a depth and half the pipe size.
''' </summary>
Public Class NetConvGeom

#Region "Global Variables"

  ''' <summary>
  ''' Used both as the registry key for saved defaults and as the help topic key.
  ''' </summary>
  Private ObjKey As String = "NetCnvObj"

  Private OidLst As New List(Of ObjectId)

  Private NetDic As New Dictionary(Of String, ObjectId)

  ''' <summary>
  ''' Field values per selected object, keyed by field name; every pipe looks up its source polyline
  ''' here.
  ''' </summary>
  Private DatDic As New Dictionary(Of ObjectId, Dictionary(Of String, String))

  Private StyDic As New Dictionary(Of String, ObjectId)

#End Region

#Region "Control Procedures"

  Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

    'Declare Local Variables
    Dim Cancel As Boolean = False

    ' Both checks run before giving up, so the user sees every missing input at once.
    If OidLst.Count = 0 Then
      MsgBox("No Polylines Selected")
      Cancel = True
    End If

    If StyLst.SelectedIndex = -1 Then
      MsgBox("Pipe Style Not Set")
      Cancel = True
    End If

    If Not Cancel Then

      Dim Index As Integer = 0

      ProgressInit(ActEdt, "Processing: ", OidLst.Count)

      Dim ptLst As New List(Of Point3d)

      Dim segLst As New List(Of Segment)

      Dim NewSeg As Segment

      Dim oldLst As New List(Of ObjectId)

      Dim oldObj As Polyline
      Dim oldInd As New Dictionary(Of Integer, ObjectId)

      Using oTrans As Transaction = ActDbs().TransactionManager.StartTransaction

        'Open Database Block Table Record for Write
        Dim oBlkTab As BlockTableRecord = ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite)

        'Cycle through List
        For Each oid As ObjectId In OidLst

          Select Case oid.ObjectClass.DxfName

            ' Only lightweight polylines make segments, but Index still advances for every object
            ' so it stays equal to the object's position in OidLst.
            Case "LWPOLYLINE"

              'Open Object for Read
              oldObj = oid.GetObject(OpenMode.ForRead)

              'Check Each Vertex
              For Ind As Integer = 0 To oldObj.NumberOfVertices - 1

                'Get Location
                Dim vPnt As Point2d = oldObj.GetPoint2dAt(Ind)

                'Check Add
                SupExtPoint3d.CheckAdd(ptLst, vPnt.To3d)

              Next

              'Add Object Index
              oldInd.Add(Index, oldObj.ObjectId)

              'Create Segments
              For Ind As Integer = 0 To oldObj.NumberOfVertices - 2

                'Get Location
                Dim Pt0 As Point3d = oldObj.GetPoint3dAt(Ind + 0)
                Dim Pt1 As Point3d = oldObj.GetPoint3dAt(Ind + 1)

                'Create New Segment
                NewSeg = New Segment(Pt0, Pt1)

                'Populate Object Indicies
                NewSeg.BegInd = Index
                ' EndInd holds the vertex index within the polyline, while BegInd holds the object
                ' position; together they give each pipe a unique name.
                NewSeg.EndInd = Ind

                'Add to Segment List
                segLst.Add(NewSeg)

              Next

            ' Objects of other types are skipped here but still reach oldLst, so they are erased
            ' too when DelSrc is checked.
            Case Else

          End Select

          'Bump
          ProgressBump(ActEdt)

          'Add
          oldLst.Add(oid)

          'Set Index
          Index += 1

        Next

        'Sort Points By XY
        ptLst.Sort(AddressOf Point3dByXY)

        'Elevate Points
        Surfaces.ElevatePoints(ptLst, SurLst.Text)

        'Declare New Structures and Pipes
        Dim strNew As New Dictionary(Of String, NetStructure)
        Dim pipNew As New Dictionary(Of String, NetPipe)

        'Required for Network Create
        Dim styId As ObjectId = ObjectId.Null
        If StyDic.ContainsKey(StyLst.Text) Then
          styId = StyDic(StyLst.Text)
        End If

        'Convert Segments to Pipes
        For Each seg As Segment In segLst

          'Check that both ends are actually in structure list
          seg.BegPnt = ptLst(SupExtPoint3d.IndexOf(ptLst, seg.BegPnt.To2d))
          ' The ends are swapped for the matching XY vertex from ptLst, so pipe heights come from
          ' the surface and not the polyline's own elevation.
          seg.EndPnt = ptLst(SupExtPoint3d.IndexOf(ptLst, seg.EndPnt.To2d))

          'Get Data Dictionary
          Dim datDsc As Dictionary(Of String, String) = DatDic(oldInd(seg.BegInd))

          'Declare Value
          Dim depVal As Double = DotNetSupp.ToDouble(DepDef.Text)

          'Check Lookup
          If datDsc.ContainsKey(DepLst.Text) Then
            ' A field value replaces the default only when it is valid; otherwise the text box
            ' default stands.
            If GenStrings.IsValid(datDsc.Item(DepLst.Text)) Then
              depVal = DotNetSupp.ToDouble(datDsc.Item(DepLst.Text))
            End If
          End If

          'Declare Value
          Dim sizVal As Double = DotNetSupp.ToDouble(SizDef.Text)

          'Check Lookup
          If datDsc.ContainsKey(SizLst.Text) Then
            If GenStrings.IsValid(datDsc.Item(SizLst.Text)) Then
              sizVal = DotNetSupp.ToDouble(datDsc.Item(SizLst.Text))
            End If
          End If

          'Project Units
          Dim prjFac As Double = 1

          'Metric
          If SystemDetails("").UniVal = 6 Then
            ' The size is in mm or inches while the depth is in m or ft, so this brings the size
            ' into the depth's unit.
            prjFac = 1 / 1000
          Else
            prjFac = (1 / 12) / 1
          End If

          'Instantiate Pipe
          Dim newPip As New NetPipe
          With newPip
            ' The same name twice would make the Add below throw.
            .PipNam = SupExtObjectId.AsString(oldInd(seg.BegInd)) & "-" & seg.EndInd.ToString
            .BegPnt = seg.BegPnt.To2d
            ' Invert is the surface height less the depth and half the size, e.g. 100 - 3 - 4 *
            ' (1/12) * 0.5 = 96.833 ft.
            .BegElv = seg.BegPnt.Z - depVal - (sizVal * prjFac * 0.5)
            .EndPnt = seg.EndPnt.To2d
            .EndElv = seg.EndPnt.Z - depVal - (sizVal * prjFac * 0.5)
            .PipMat = ""
            .PipSiz = sizVal
          End With

          'Append Network Pipe
          pipNew.Add(newPip.PipNam, newPip)

        Next

        'Create Network
        Dim NetId As ObjectId = ComPipes.NetworkCreate(NetLst.Text, strNew, pipNew, ObjectId.Null, styId)

        'Check for Erase
        If DelSrc.Checked Then
          ObjectErase(ActDbs, oldLst)
        End If

        'Commit Transaction
        oTrans.Commit()

      End Using

      ProgressStop(ActEdt)

      'Close Form
      Close()

    End If

  End Sub

  Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
    Close()
  End Sub

  ''' <summary>
  ''' Defaults are saved on every close, Cancel included.
  ''' </summary>
  Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    'Update Registry
    GenRegistry.RegPutValue("C3DTools", ObjKey, "DepDef", DepDef.Text)
    GenRegistry.RegPutValue("C3DTools", ObjKey, "SizDef", SizDef.Text)
    GenRegistry.RegPutValue("C3DTools", ObjKey, "DelSrc", DelSrc.Checked)

  End Sub

  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

    If DarkTheme(ActEdt()) Then
      GenForms.SetDark(Me, AppUseBlu)
    End If

    If Not System.Diagnostics.Debugger.IsAttached Then
      Me.Text = "C3DTools " & Me.Text
    End If

    'Restore from Registry
    DepDef.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "DepDef", "3.00")
    SizDef.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "SizDef", "4.00")
    DelSrc.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DelSrc", False)

    'Set Units
    If SystemDetails("").UniVal = 6 Then
      DepUni.Text = "m"
      SizUni.Text = "mm"
    Else
      DepUni.Text = "ft"
      SizUni.Text = "in"
    End If

    'Begin Transaction
    Using mTrans As Transaction = ActDbs().TransactionManager.StartTransaction

      'Populate Surface List
      SurLst.Items.AddRange(SupExtDictionary.KeyArray(Surfaces.GetNameDict()))

      'Set Control
      If SurLst.Items.Count > 0 Then
        SurLst.SelectedIndex = 0
      Else
        ' With no surface there is nothing to take heights from.
        Accept.Enabled = False
      End If

      '*********************
      'Get Styles and Networks
      NetDic = ComPipes.NetworkDictionary()

      'Loop Through Each
      For Each keyVal As KeyValuePair(Of String, ObjectId) In NetDic
        NetLst.Items.Add(keyVal.Key)
      Next

      'New Network
      NetLst.Text = DateTimeKey(Nothing)

      'Read Dictionary for Standard
      StyDic = ComPipes.NetworkStyles(0)

      'Loop Through Each
      For Each keyVal As KeyValuePair(Of String, ObjectId) In StyDic
        StyLst.Items.Add(keyVal.Key)
      Next

      'If Standard Exists Then Set Style Accordingly
      If StyDic.ContainsKey("Standard") Then
        ' Without a "Standard" style nothing is selected, and Accept refuses until a style is
        ' picked.
        StyLst.Text = "Standard"
      End If

      'Close Transaction
      mTrans.Commit()
    End Using

  End Sub

  Private Sub SelObj_Click(sender As Object, e As EventArgs) Handles SelObj.Click

    'Hide Form & Request Objects
    FormHide(ActEdt(), Me, False)

    'Prompt For Polylines
    Dim filLst As New List(Of TypedValue)
    ' Matches the DXF name tested in Accept_Click, so every selected object is converted.
    filLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
    Dim selFil As New SelectionFilter(filLst.ToArray)
    Dim selRes As PromptSelectionResult = ActEdt.GetSelection(selFil)

    If selRes.Status = PromptStatus.OK Then

      ' Replaces any earlier selection; DatDic entries are added or replaced, never removed.
      OidLst = selRes.Value.GetObjectIds.ToList

      Dim dtStr As Date = Now

      Dim fldLst As New List(Of String)
      Dim depFld As String = ""
      Dim sizFld As String = ""

      'Get Fields with Enough Data
      EchoString(ActEdt, "DS> Determining Data Fields ... ", False)

      'Do Events
      GenSystem.DoEvents()

      Using mTrans As Transaction = ActDbs().TransactionManager.StartTransaction

        'For Each Object
        For Each oid As ObjectId In OidLst

          'Create Data Dictionary
          Dim datDsc As New Dictionary(Of String, String)

          'Add or Replace
          DatDic(oid) = datDsc

        Next

        'Commit
        mTrans.Commit()
      End Using

      'Check Records
      If fldLst.Count > 0 Then

        'Populate Inverts
        DepLst.Items.AddRange(fldLst.ToArray)

        'Populate Sizes
        SizLst.Items.AddRange(fldLst.ToArray)

        If GenStrings.IsValid(depFld) Then
          DepLst.Text = depFld
        End If

        'Pipe Size
        If GenStrings.IsValid(sizFld) Then
          SizLst.Text = sizFld
        End If

      Else
        DepLst.Enabled = False
        SizLst.Enabled = False
      End If

      'Echo String
      EchoString(ActEdt, "DS> Determining Data Fields ... " & Now.Subtract(dtStr).TotalSeconds.ToString("0.0000 Seconds"), True)

      'Do Events
      GenSystem.DoEvents()

      'Set Count
      ResStr.Text = "(" & OidLst.Count.ToString & ") Objects"

      'Enable Accept
      Accept.Enabled = SurLst.Items.Count > 0

    End If

    'Show Form
    FormShow(ActEdt, Me, False)

  End Sub

  Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt, ObjKey)
  End Sub

#End Region

End Class
