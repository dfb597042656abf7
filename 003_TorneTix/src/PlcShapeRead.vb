' A Windows Forms dialog that reads polyline records from an ESRI shape file and draws each part
' of each record as a lightweight polyline in the model space of the active drawing. Picking a
' file fills the elevation and layer lists with the .dbf field names wrapped in angle brackets.
' Accept then optionally reprojects each part from the chosen coordinate system to the drawing's
' code and takes the elevation from the chosen field. It sends each polyline to a major or minor
' layer depending on whether its elevation is a multiple of the contour interval. The layer toggle
' and interval survive between sessions through the registry.
Imports System.Windows.Forms
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Public Class PlcShapeRead

#Region "Declarations"
    ''' <summary>
    ''' Set by ShpSel_Click to the shape path with a .dbf extension, and used only to check that the
    ''' attribute file exists and to list its fields.
    ''' </summary>
    Private DbfFil As String = ""
    ''' <summary>
    ''' Filled at load from the drawing; when empty, coordinate selection is disabled and Accept
    ''' never reprojects.
    ''' </summary>
    Private DwgCod As String = ""
    ''' <summary>
    ''' Serves as both the registry subkey for saved settings and the help topic key.
    ''' </summary>
    Private ObjKey As String = "PlcShpRed"

#End Region

#Region "Events"
    Private Sub Accept_Click(sender As Object, e As EventArgs) _
        Handles Accept.Click

        Dim ErrMsg As String = ""
        Dim ConDbl As Double
        Dim ResDbl As Double
        Dim MajStr As String
        Dim MinStr As String
        Dim FldCnt As Integer
        Dim FldDic As Dictionary(Of String, String)
        Dim EnlNam As String
        Dim ElvNam As String
        Dim AcgTrn As Transaction
        Dim AcgBlk As BlockTableRecord
        Dim EnlIdx As Integer
        Dim PntLst As List(Of List(Of Point3d))
        Dim ComLst As List(Of Point3d)
        Dim PlcLrg As Autodesk.AutoCAD.DatabaseServices.Polyline


        Using ShpRed As New ShapeFile
            ShpRed.Open(ShpFil.Text)

            ' Only polyline shape files are drawn; any other type sets ErrMsg, so the form stays
            ' open and shows the message instead of closing.
            If ShpRed.FileType = ShapeSupport.ShapeType.Polyline Then
                FldCnt = CInt(ShpRed.Count)
                FldDic = New Dictionary(Of String, String)
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing", FldCnt)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Drawing PolyContours ... ", False)
                ' Turns the displayed "<field>" entry back into the bare .dbf field name used to
                ' index each record's data.
                ElvNam = ElvLst.Text.Replace("<", "").Replace(">", "")

                AcgTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                Try
                    AcgBlk = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                    ' The progress bar is bumped once per record, including records with no
                    ' points, so it reaches FldCnt exactly.
                    For EnlIdx = 0 To FldCnt - 1
                        PntLst = ShpRed.ReadPoints(EnlIdx)
                        If PntLst.Count > 0 Then
                            ' The attribute row is read once per record and shared by every part
                            ' of that record.
                            FldDic = ShpRed.ReadData(EnlIdx)

                            For Each ComLst In PntLst
                                If GenStrings.IsValid(CrdSys.Text) AndAlso GenStrings.IsValid(DwgCod) Then
                                    ' Systems are compared case-insensitively, and the transform
                                    ' rewrites ComLst in place before the polyline is built from
                                    ' it.
                                    If CrdSys.Text.ToUpper <> DwgCod.ToUpper Then
                                        Using Prjx As New ProjectX(CrdSys.Text, DwgCod)
                                            Prjx.TransformList(ComLst)
                                        End Using
                                    End If
                                End If

                                PlcLrg = SupExtBlockRec.AddLwPolyline(AcgBlk, ComLst, Nothing)
                                PlcLrg.SetDatabaseDefaults()

                                If ElvLst.SelectedIndex > -1 Then
                                    ' String values are stripped of spaces and letters before
                                    ' conversion, so a field holding a number with a unit suffix
                                    ' can still yield an elevation.
                                    Select Case True
                                        Case TypeOf FldDic(ElvNam) Is String
                                            EnlNam = FldDic(ElvNam)
                                            EnlNam = GenStrings.StripAlpha(GenStrings.StripSpaces(EnlNam))
                                            PlcLrg.Elevation = GenStrings.ToDouble(EnlNam)
                                        Case Else
                                            PlcLrg.Elevation = CDbl(FldDic(ElvNam))
                                    End Select
                                End If

                                If LayTog.Checked Then
                                    ' Rounding to three decimals absorbs floating noise before the
                                    ' modulo. With an interval of 100, an elevation of 300.0004
                                    ' rounds to 300, and 300 Mod 100 = 0 gives the major layer. An
                                    ' elevation of 250 gives 50 and the minor layer.
                                    ConDbl = Math.Round(PlcLrg.Elevation, 3)
                                    ResDbl = ConDbl Mod ConInt.Value
                                    If ResDbl = 0 Then
                                        MajStr = MajLst.Text
                                        ' A bracketed entry means "use this record's value of that
                                        ' field as the layer name", so layers can vary per
                                        ' feature. A plain entry is an existing layer name used as
                                        ' is.
                                        If MajStr.StartsWith("<") And MajStr.EndsWith(">") Then
                                            MajStr = FldDic(MajStr.Replace("<", "").Replace(">", ""))
                                        End If
                                        PlcLrg.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, MajStr, -1)
                                    Else
                                        MinStr = MinLst.Text
                                        If MinStr.StartsWith("<") And MinStr.EndsWith(">") Then
                                            MinStr = FldDic(MinStr.Replace("<", "").Replace(">", ""))
                                        End If
                                        PlcLrg.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, MinStr, -1)
                                    End If
                                End If

                                ' Color index 256 is ByLayer, so each polyline takes the color of
                                ' the layer it was assigned.
                                PlcLrg.ColorIndex = 256

                            Next

                        End If
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next

                    ' A single commit after all records means an exception anywhere leaves the
                    ' transaction uncommitted. The Finally block then disposes it, which discards
                    ' every polyline drawn so far.
                    AcgTrn.Commit()
                Finally
                    If (AcgTrn IsNot Nothing) Then DirectCast(AcgTrn, IDisposable).Dispose()
                End Try

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Drawing PolyContours ... Done.", True)
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            Else
                ErrMsg = "Shape File Does Not Contain Polylines !!!"
            End If

        End Using

        ' The dialog closes only after a successful run; on error it stays open so the user can
        ' pick another file.
        If GenStrings.IsValid(ErrMsg) Then
            MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Text)
        Else
            Me.Close()
        End If

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) _
        Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub CrdSel_Click(sender As Object, e As EventArgs) _
        Handles CrdSel.Click

        ' The current text is passed as the starting choice, and it is replaced only when a valid
        ' name comes back, so cancelling keeps the previous system.
        Dim SysNam As String = Project.SelectSystem(CrdSys.Text)
        If GenStrings.IsValid(SysNam) Then CrdSys.Text = SysNam

    End Sub

    Private Sub LayTog_CheckedChanged(sender As Object, e As EventArgs) _
        Handles LayTog.CheckedChanged

        ' The layer and interval controls are meaningful only when layer assignment is on, so they
        ' follow the toggle.
        MajLab.Enabled = LayTog.Checked
        MajLst.Enabled = LayTog.Checked
        MinLab.Enabled = LayTog.Checked
        MinLst.Enabled = LayTog.Checked
        ConLab.Enabled = LayTog.Checked
        ConInt.Enabled = LayTog.Checked

    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) _
        Handles Me.FormClosing

        ' These two settings are what MainForm_Load restores. The file and field choices are not
        ' saved.
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "LayTog", LayTog.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "ConInt", ConInt.Value)

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) _
        Handles MyBase.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then Call GenForms.SetDark(Me, AppUseBlu)
        If Debugger.IsAttached = False Then
            Me.Text = "C3DTools " & Me.Text
        End If

        LayTog.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "LayTog", True))
        ' An interval of 100 is used when nothing has been stored yet.
        ConInt.Value = CDec(GenRegistry.RegGetValue("C3DTools", ObjKey, "ConInt", 100.0))

        ' *** Make sure there are enough layers for users to select from

        Using ActTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim LayLst As List(Of String)
            ' The drawing's existing layers are offered in both lists. ShpSel_Click later appends
            ' the bracketed field entries after them.
            LayLst = SupExtDatabase.LayerList(SupExtDatabase.ActDbs, False)
            If LayLst.Count > 0 Then
                MajLst.Items.AddRange(LayLst.ToArray)
                MinLst.Items.AddRange(LayLst.ToArray)
            End If
            DwgCod = Project.DwgCodeGet()
            ' Coordinate selection is pointless without a drawing code to transform into.
            CrdSel.Enabled = GenStrings.IsValid(DwgCod)
        End Using

        ' Setting Checked raises CheckedChanged only when the value changes, so the handler is
        ' called directly to sync the enabled state in every case.
        Call LayTog_CheckedChanged(Nothing, Nothing)

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) _
        Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

    Private Sub ShpSel_Click(sender As Object, e As EventArgs) _
        Handles ShpSel.Click

        Dim FilNam As String
        Dim FldLst As List(Of GenDataTable.DataField)

        Using NewDlg As New OpenFileDialog
            With NewDlg
                .Filter = "ESRI Files (*.shp)|*.shp"
                .Title = "Select Shape File"
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    FilNam = Path.GetFileNameWithoutExtension(.FileName)
                    ShpFil.Text = .FileName
                    DbfFil = Path.ChangeExtension(ShpFil.Text, ".dbf")
                    ElvLst.Items.Clear()
                    ' The loop walks backwards so that removing an item does not shift the indices
                    ' still to be visited. It drops only the bracketed field entries left from a
                    ' previous file and keeps the real layer names.
                    For ItmIdx As Integer = MajLst.Items.Count - 1 To 0 Step -1
                        If CStr(MajLst.Items(ItmIdx)).StartsWith("<") Then MajLst.Items.RemoveAt(ItmIdx)
                    Next
                    For ItmIdx As Integer = MinLst.Items.Count - 1 To 0 Step -1
                        If CStr(MinLst.Items(ItmIdx)).StartsWith("<") Then MinLst.Items.RemoveAt(ItmIdx)
                    Next
                    If File.Exists(DbfFil) Then
                        FldLst = GenDataTable.DbfFields(DbfFil)
                        For Each ThrFld As GenDataTable.DataField In FldLst
                            ElvLst.Items.Add("<" & ThrFld.FldNam & ">")
                            MajLst.Items.Add("<" & ThrFld.FldNam & ">")
                            MinLst.Items.Add("<" & ThrFld.FldNam & ">")
                        Next
                        ' With a single field there is no real choice, so it is preselected to
                        ' give Accept an elevation source.
                        If ElvLst.Items.Count = 1 Then ElvLst.SelectedIndex = 0
                        CrdSys.Text = Project.FindProjection(ShpFil.Text)
                        ' Accept is enabled only once a matching .dbf exists, since Accept reads
                        ' attributes for every record.
                        Accept.Enabled = True
                    Else
                        MsgBox("Corresponding Data File Missing !!!", MsgBoxStyle.Exclamation, Me.Text)
                        Accept.Enabled = False
                    End If
                End If
            End With
        End Using

    End Sub
#End Region

End Class
