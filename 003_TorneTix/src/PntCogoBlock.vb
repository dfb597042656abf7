Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings

Imports DotNetSupp.SupExtDataGrid
Imports DotNetSupp.SupExtEditor
Imports DotNetSupp.SupExtTransaction
Imports DotNetSupp.SupExtDatabase
Imports DotNetSupp.SupExtBlockRec

Imports System.Diagnostics

Public Class PntCogoBlock
  ''' <summary>
  ''' Stays True until MainForm_Load has filled the lists, so BlkNam_SelectedIndexChanged does
  ''' nothing before then.
  ''' </summary>
  Private IsInit As Boolean = True                                         ' Layer Dropdown Is Initilizing  
  Dim PntLst As List(Of SurveyPoint)                                       ' Process List Of Points 
  ''' <summary>
  ''' Used both as the registry key for the saved insert settings and as the help topic.
  ''' </summary>
  Dim ObjKey As String = "PntCogBlk"                                       ' Object Key Reference
  Sub New()
    InitializeComponent()  
  End Sub

  '' Initialize Form During Load And Set Combobox Values
  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    '' Test For Dark Theme And Set Form Accordingly
    If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)
    '' Assign Product To Form Title
    If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
    '' Assign Insert Parameters From Registry
    InsRot.Value = RegGetValue("C3DTools", ObjKey, "InsRot", 0.0)
    ' Saved values must fall in the spinner ranges (scale 0.1 to 32000, rotation 0 to 360), or
    ' setting Value throws.
    InsScl.Value = RegGetValue("C3DTools", ObjKey, "InsScl", 1.0)
    '' Disable Internal Value Changed Events
    Using ActDbs.TransactionManager.StartTransaction()

      '' Add Coordinate Groups To Combobox
      Dim GrpLstVld As List(Of String) = GroupNames()
      ' OK stays disabled unless the drawing has at least one point group.
      If GrpLstVld.Count > 0 Then
        GrpLst.Items.AddRange(GrpLstVld.ToArray)
        Accept.Enabled = True
      End If

      '' Add Layers To Combobox
      Dim LayVld As List(Of String) = LayerList(ActDbs(), False)
      LayNam.Items.AddRange(LayVld.ToArray)
      '' Set Default Block Layer
      LayNam.Text = Application.GetSystemVariable("CLAYER")

      '' Add Blocks To Combobox
      Dim BlkVld As List(Of String) = BlockList(ActDbs(), False, True)
      BlkNam.Items.AddRange(BlkVld.ToArray)

    End Using
    '' Reenable Internal Value Changed Events
    IsInit = False
  End Sub

  '' Fired When Group Selection Changes - Populate Data Table
  Private Sub GrpLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GrpLst.SelectedIndexChanged
    Using myTransaction = ActDbs.TransactionManager.StartTransaction()
      '' Get Coordinate File List
      PntLst = GetGroup(GrpLst.Text)
      '' Get Coordinate Field List
      Dim FldVld As List(Of String) = PointList.FieldList(PntLst, False)
      '' Populate Field List In DataGridView
      FldGrd.Rows.Clear()
      '' Clear Scale Column
      GeoScl.Items.Clear()
      For Each FldVal As String In FldVld
        FldGrd.Rows.Add(FldVal)
        ' Only pipe-delimited field names are offered as scale fields. The full name is kept
        ' because it is later used as the key into each point's extended fields.
        If FldVal.Contains("|") Then
          GeoScl.Items.Add(FldVal)
        End If
      Next
      '' Clear Selected Cell
      FldGrd.CurrentCell = Nothing
      '' Close Transaction
      myTransaction.Commit()
    End Using
  End Sub

  '' Fired When Block Selection Changes - Automagically Guestimate Attribute Name
  Private Sub BlkNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkNam.SelectedIndexChanged
    ' Skipped during load. IsInit is cleared at the end of MainForm_Load.
    If Not IsInit Then
      Dim VldBlk As BlockTableRecord
      Dim VldCol As List(Of String)
      Using ActDbs.TransactionManager.StartTransaction()
        '' Get Selected Block
        VldBlk = BlockRecByName(ActDbs, BlkNam.Text, OpenMode.ForRead)
        '' Get Block Attribute List
        VldCol = TagList(VldBlk)
        '' Rebuild Attribute Combobox List In DataGridView Based On Selected Block
        Dim ComboBox As New DataGridViewComboBoxColumn
        ComboBox.HeaderText = "Attribute"
        ComboBox.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        ' Must stay "AttNam", because the grid cells are looked up by this column name here and in
        ' Accept_Click.
        ComboBox.Name = "AttNam"
        For Each VldAtt As String In VldCol
          ComboBox.Items.Add(VldAtt)
        Next
        FldGrd.SuspendLayout()
        ' The whole column is replaced so its item list matches the tags of the newly chosen
        ' block.
        FldGrd.Columns.Remove("AttNam")
        FldGrd.Columns.Add(ComboBox)
        '' Loop Through Columns And Attempt To Match To Block Attributes
        Dim AvlCol As New List(Of String)(VldCol)
        For RowPos As Integer = 0 To FldGrd.RowCount - 1

          '' Correct Field Names With Pipe Delimiter
          Dim FldNam As String = FldGrd.Item("FldNam", RowPos).Value.ToString.ToUpper
          ' Pipe-delimited names are reduced with SplitLast, the same way extended keys are
          ' reduced when the blocks are filled.
          If FldNam.Contains("|") Then FldNam = SplitLast(FldNam, "|")

          '' Check If Header Matches Block Name - If So Change DataGridView Attribute Name In Same Row
          If VldCol.Contains(FldNam.ToUpper) Then
            ' Safe to assign because FldNam was just found in the tag list, which is also the
            ' column's item list.
            FldGrd.Item("AttNam", RowPos).Value = FldNam
          Else

            '' Otherwise Try To Match On Start Or Inner Contains String Match - Only Select If Available
            Dim ValSelect As String = ""
            Dim ValHead As String = FldGrd.Item("FldNam", RowPos).Value.ToString.ToUpper
            For Each VldName As String In VldCol
              ' When several tags match, the last matching tag in list order is the one left in
              ' the cell.
              If ValHead.StartsWith(VldName) Or ValHead.Contains(VldName) Then
                If AvlCol.Contains(VldName) Then
                  FldGrd.Item("AttNam", RowPos).Value = VldName
                  ValSelect = VldName
                End If
              End If
            Next
            '' If Item Was Selected, Remove It From The Available Values
            If GenStrings.IsValid(ValSelect) Then
              ' Removing the chosen tag keeps later rows from auto-selecting it.
              AvlCol.Remove(ValSelect)
            End If

          End If

        Next
        FldGrd.ResumeLayout()
      End Using
    End If
  End Sub

  '' Start Process And Populate Points
  Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

    '' Valid Parameters To Start
    Dim StrVal As Integer = 0

    '' Determine If Entire List Is Not Blank
    If StrVal = 0 Then
      ' PntLst is Nothing until a group has been selected.
      If PntLst IsNot Nothing AndAlso PntLst.Count > 0 Then

        '' Create Output Northing/Easting Format
        Dim LenOut As String = "F" & Decimals(ActEdt)

        '' Initialize Progress Bar
        ProgressInit(ActEdt, "Processing:", PntLst.Count)

        '' Initialize Transaction And Pass Each Point As Block
        Using myTransaction = ActDbs.TransactionManager.StartTransaction()
          Dim MdlSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
          Dim totblkRec As BlockTableRecord = BlockRecByName(ActDbs, BlkNam.Text, OpenMode.ForRead)
          If totblkRec Is Nothing Then
            ProgressStop(ActEdt)
            MsgBox("Block Not Found", MsgBoxStyle.Exclamation, Text)
            Exit Sub
          End If
          '' Add SurveyPoint To Database
          For Each PntItm As SurveyPoint In PntLst
            '' Define Point Entity Dictionary
            Dim PntExt As Dictionary(Of String, String) = PntItm.Extended
            '' Define Attribute Dictionary 
            Dim AttExt As New Dictionary(Of String, String)
            Dim blkRef As BlockReference
            '' Populate Attribute Dictionary With Table Entries
            For RowPos As Integer = 0 To FldGrd.RowCount - 1
              '' Test For Nothing
              If FldGrd.Item("AttNam", RowPos).Value IsNot Nothing Then
                '' Get Attribute Name From Data Table
                Dim PntDes As String = FldGrd.Item("AttNam", RowPos).Value.ToString.ToUpper
                ' Tags are compared in upper case. These fixed names always take the point's own
                ' properties, and any other tag is looked up in the extended fields.
                Select Case PntDes
                  Case "POINT"
                    '' Always Use Layout Data Before Custom
                    AttExt(PntDes) = PntItm.Point
                  Case "NORTHING"
                    '' Always Use Layout Data Before Custom
                    AttExt(PntDes) = PntItm.Northing.ToString(LenOut)
                  Case "EASTING"
                    '' Before Custom
                    AttExt(PntDes) = PntItm.Easting.ToString(LenOut)
                  ' ELEV is accepted as a short form of ELEVATION.
                  Case "ELEVATION", "ELEV"  '' Before Custom 
                    AttExt(PntDes) = PntItm.Elevation.ToString(LenOut)
                  Case "DESCRIPTION", "DESC", "FULLDESCRIPTION"
                    '' Always Use Layout Data Before Custom
                    AttExt(PntDes) = PntItm.FullDescription
                  Case "RAWDESCRIPTION"
                    AttExt(PntDes) = PntItm.RawDescription
                  Case Else

                    '' Test All Extended Properties For Custom Field
                    Dim Found As Boolean = False
                    For Each KeyItm As KeyValuePair(Of String, String) In PntExt
                      Dim Keyval As String = KeyItm.Key.ToUpper
                      If Keyval.Contains("|") Then Keyval = SplitLast(Keyval, "|")
                      ' Keys are upper-cased and pipe-stripped first, matching the form used for
                      ' the grid rows.
                      If Keyval = PntDes Then
                        AttExt(PntDes) = KeyItm.Value
                        Found = True
                      End If
                    Next

                End Select
              End If
            Next

            '' Add Block To Database
            blkRef = AddInsert(MdlSpc, totblkRec, PntItm.Location, InsScl.Value, InsRot.Value, AttExt)
            '' Modify Block Parameters
            blkRef.Layer = LayNam.Text
            ' A numeric per-point value replaces the base scale uniformly rather than multiplying
            ' it. For example, base 1.0 and a field value of "2.5" give a scale of 2.5 on all
            ' three axes. A missing or non-numeric value keeps the base scale.
            If GeoScl.SelectedIndex > -1 Then                                                           '' Set Block Scale
              If PntExt.ContainsKey(GeoScl.Text) Then
                Dim GeoVal As String = PntExt(GeoScl.Text)
                If IsNumeric(GeoVal) Then blkRef.ScaleFactors = New Scale3d(ToDouble(GeoVal))
              End If
            End If
            '' Bump Status
            ProgressBump(ActEdt)
          Next
          ' Inserts are kept only if every point succeeds. An exception ends the Using block
          ' without committing, so no blocks are added.
          myTransaction.Commit()
        End Using
        '' Stop Progress Bar
        ProgressStop(ActEdt)
        '' Close Form
        Close()
      Else
        MsgBox("Point Group Empty", MsgBoxStyle.Exclamation, Text)
      End If
    Else

      '' Error Checking
      Dim ErrMsg As String = ""
      Select Case StrVal
        Case 1
          ErrMsg = "Duplicate Column Name Detected"
        Case 2
          ErrMsg = "Column Name(s) Exceed 10 Characters"
      End Select
      MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Text)
    End If

  End Sub

  '' Cancel Process
  Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
    Close()
  End Sub

  '' Display Help File
  Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt, ObjKey)
  End Sub

  '' Form Closing Set Variables To Registry
  Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    ' Variables To Registry
    RegPutValue("C3DTools", ObjKey, "InsRot", InsRot.Value)
    RegPutValue("C3DTools", ObjKey, "InsScl", InsScl.Value)
  End Sub

  '' Create Temporary Group From Database Points
  Private Sub GrpTmp_Click(sender As Object, e As EventArgs) Handles GrpTmp.Click
    ' The form is hidden so the user can pick points in the drawing.
    FormHide(ActEdt, Me, False)
    Using myTransaction = ActDbs.TransactionManager.StartTransaction()
      If GroupMakeTemp() Then
        ' CheckAdd keeps a repeated temporary group from being listed twice.
        GenForms.CheckAdd(GrpLst, "TempPointGroup")
        ' Selecting the group raises SelectedIndexChanged, which reloads the field grid from the
        ' new group.
        GrpLst.Text = "TempPointGroup"
      End If
      myTransaction.Commit()
    End Using
    FormShow(ActEdt, Me, False)
  End Sub

  '' Display Datagrid To AutoCAD Editor
  Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
    SendToTable(FldGrd)
  End Sub

  '' Send Datagrid To Word
  Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
    SupExtDataGrid.SendToWord(FldGrd, True)
  End Sub

  '' Send Datagrid To Excel
  Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
    SupExtDataGrid.SendToExcel(FldGrd, True)
  End Sub

  '' Save Datagrid To File
  Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
    SendToFile(FldGrd)
  End Sub

  '' Send Datagrid To Browser
  Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
    SupExtDataGrid.SendToBrowser(FldGrd)
  End Sub

  '' Copy Datagrid To Clipboard
  Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
    SupExtDataGrid.SendToClipboard(FldGrd)
  End Sub

  '' Write Debugging
  Private Sub FldGrd_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles FldGrd.DataError
    ' Handling DataError replaces the grid's default error dialog with an echo to the command
    ' line.
    EchoString(ActEdt, e.Exception.Message, True)
  End Sub

End Class
