' A form that imports points from an ESRI shapefile into the drawing as survey points. Picking a
' .shp file checks for its .dbf partner and fills the field pickers and the extended-attribute
' grid from the .dbf field definitions. It also proposes a classification and a group name from
' the file name. Accept reads each point record and its attribute dictionary, maps the chosen
' fields onto a SurveyPoint, and posts the whole list in one transaction. The shared
' classification is reset to "Unclassified" whenever the form closes.
Imports System.IO
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports DotNetSupp

Public Class PntShapeRead

    ' Field For File Name ...

    Private DbfFil As String = ""

    ' Object Key Field ...

    Private ObjKey As String = "PntShpRed"

    ' Point shape file read handler ...

    Private Sub Accept_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) Handles Accept.Click
        ' Holds at most one message; any non-empty value at the end keeps the form open instead of
        ' closing it.
        Dim Err As String = ""

        ' Get Classification ...

        If GenStrings.IsValid(ClsNam.Text) Then AppSupport.AppUdpCls = ClsNam.Text

        ' Load Points from shape file ...

        Dim SPnLst As New List(Of SurveyPoint)

        Using fileShape As New ShapeFile

            ' The shapefile is opened inside the Using block, so it is released even if reading
            ' throws part way.
            fileShape.Open(ShpFil.Text)

            ' Only Point and PointZ files are read. Any other geometry type leaves the list empty
            ' and sets the error text.
            If fileShape.FileType = ShapeSupport.ShapeType.Point Or fileShape.FileType = ShapeSupport.ShapeType.PointZ Then

                ' Accumulate Shape Points ...

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Shape Points ... ", False)

                Dim Idx As Integer

                ' Records are indexed from 0 to Count - 1, so a shapefile with no records adds
                ' nothing and falls through to the empty-list message below.
                For Idx = 0 To (CInt(fileShape.Count) - 1)

                    ' Create Survey Point ...

                    Dim SrvPnt As New SurveyPoint
                    ' The location comes from the shape geometry; the field mappings below can
                    ' then override single parts of it.
                    SrvPnt.Location = fileShape.ReadPoint(Idx)

                    ' Add Attributes ...

                    Dim oAtr As Dictionary(Of String, String) = fileShape.ReadData(Idx)

                    ' A picker left on its placeholder keeps the geometry value, or automatic
                    ' numbering for the point number. Otherwise the named attribute is used, and
                    ' CDbl raises an exception if that attribute text is not numeric.
                    If PntFld.Text <> "<Auto>" Then SrvPnt.Point = oAtr(PntFld.Text)
                    If NorFld.Text <> "<ShapeNorth>" Then SrvPnt.Northing = CDbl(oAtr(NorFld.Text))
                    If EasFld.Text <> "<ShapeEast>" Then SrvPnt.Easting = CDbl(oAtr(EasFld.Text))
                    If ElvFld.Text <> "<ShapeElev>" Then SrvPnt.Elevation = CDbl(oAtr(ElvFld.Text))
                    ' The description picker has no placeholder, so RawDescription is set only
                    ' once a field name has been chosen.
                    If GenStrings.IsValid(DesFld.Text) Then SrvPnt.RawDescription = oAtr(DesFld.Text)

                    Dim SrvEtr As New Dictionary(Of String, String)
                    ' Column 0 is the check box and column 1 the field name. Each checked row
                    ' copies that attribute under its own field name.
                    For Piv As Integer = 0 To (ExtGrd.RowCount - 1)
                        If ExtGrd(0, Piv).Value = True Then
                            SrvEtr.Add(ExtGrd(1, Piv).Value, oAtr(ExtGrd(1, Piv).Value))
                        End If
                    Next
                    ' Extended is assigned only when at least one row is ticked; unticking every
                    ' row leaves it unset.
                    If SrvEtr.Count > 0 Then SrvPnt.Extended = SrvEtr

                    ' Add to List ...

                    SPnLst.Add(SrvPnt)

                Next

                ' Done messaging ...

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Shape Points ... Done.", True)

            Else

                Err = "Shape File Does Not Contain Points !!!"

            End If

        End Using

        ' Post Points ...

        If SPnLst.Count > 0 Then

            ' Start posting status ...

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Posting Collected Points ... ", False)

            ' Points.Add runs inside the transaction and is saved only by Commit. If Add throws,
            ' the transaction is disposed without being committed.
            Using tRans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                ' Import File ...

                Points.Add(SPnLst, False, GrpLst.Text)

                ' Done with transaction ...

                tRans.Commit()

            End Using

            ' Done messaging ...

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Posting Collected Points ... Done.", True)

        Else

            Err = "Shape File Does Not Contain Points !!!"

        End If

        ' Report Errors ...

        If GenStrings.IsValid(Err) Then
            ' Exit Sub skips Close, so the user keeps the current selections and can correct them.
            MsgBox(Err, MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
        End If

        ' Done ...

        Me.Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_FormClosing(sender As Object,
                                     e As FormClosingEventArgs) Handles Me.FormClosing

        ' Runs on both Accept and Cancel. The classification set on Accept therefore lasts only
        ' while the points are posted.
        AppSupport.AppUdpCls = "Unclassified"

    End Sub

    Private Sub MainForm_Load(sender As Object,
                              e As EventArgs) Handles MyBase.Load

        ' Apply dark theme ...

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        ' Check Title ...

        If Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text

        ' Update list of point groups in drawing ...

        Using tRans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            ' Extract group names ...

            Dim grpNms As List(Of String) = Points.GroupNames

            ' Add names to the combo box ...

            If grpNms.Count > 0 Then GrpLst.Items.AddRange(grpNms.ToArray)

        End Using

        ' Classification name ...

        ClsNam.Text = AppSupport.AppUdpCls

        ' Re-initialize fields ...

        FieldReset()

    End Sub

    Private Sub ShoHlp_Click(sender As Object,
                             e As EventArgs) Handles ShoHlp.Click

        ' ObjKey selects the help topic for this form.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

    Private Sub ShpSel_Click(sender As Object,
                             e As EventArgs) Handles ShpSel.Click

        ' Launching File Selection Dialog...

        Using poDiolg As New OpenFileDialog

            ' Set file filter ...

            poDiolg.Filter = "ESRI Files (*.shp)|*.shp"
            poDiolg.Title = "Select Shape File"
            If poDiolg.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

            ' Chosing File to Open ...

            Dim lypNam As String = Path.GetFileNameWithoutExtension(poDiolg.FileName)

            ' Set classification name ...

            ClsNam.Text = lypNam

            ' Set file name ...

            ShpFil.Text = poDiolg.FileName
            ' The data file sits next to the shape file under the same base name, e.g. trees.shp
            ' gives trees.dbf.
            DbfFil = Path.ChangeExtension(ShpFil.Text, ".dbf")

            ' Check accompanying shape data file ...

            If File.Exists(DbfFil) = False Then
                MsgBox("Corresponding Data File Missing !!!", MsgBoxStyle.Exclamation, Me.Text)
                ' With no .dbf, Accept stays disabled and the field lists from any earlier file
                ' are left as they were.
                Accept.Enabled = False
                Exit Sub
            End If

            ' Clear current field list ...

            FieldReset()

            ' Read data fields from DBF ...

            Dim dtStd As List(Of GenDataTable.DataField) = GenDataTable.DbfFields(DbfFil)

            ' Add names to field picks and extended list...

            For Each fldDef As GenDataTable.DataField In dtStd

                PntFld.Items.Add(fldDef.FldNam)
                NorFld.Items.Add(fldDef.FldNam)
                EasFld.Items.Add(fldDef.FldNam)
                ElvFld.Items.Add(fldDef.FldNam)
                DesFld.Items.Add(fldDef.FldNam)

                ' Rows start ticked, so by default every .dbf field is carried as extended data.
                ' The columns hold name, type, length and decimals.
                ExtGrd.Rows.Add(True, fldDef.FldNam, fldDef.FldTyp, fldDef.FldLen, fldDef.FldDec)

            Next

            ' Clear cell selection ...

            ExtGrd.CurrentCell = Nothing

            ' Set group name ...

            GrpLst.Text = lypNam.ToUpper

            ' Enable read ...

            Accept.Enabled = True

        End Using

    End Sub

    ''' <summary>
    ''' Clears every picker and puts back the placeholder entries, so each placeholder is the first
    ''' and selected item. It runs on load and before fields from a newly picked .dbf are added.
    ''' </summary>
    Private Sub FieldReset()

        ' Clear current field list ...

        PntFld.Items.Clear()
        NorFld.Items.Clear()
        EasFld.Items.Clear()
        ElvFld.Items.Clear()
        DesFld.Items.Clear()

        ' Re-load auto ...

        PntFld.Items.Add("<Auto>")
        NorFld.Items.Add("<ShapeNorth>")
        EasFld.Items.Add("<ShapeEast>")
        ElvFld.Items.Add("<ShapeElev>")

        ' Referesh selection ...

        PntFld.Text = "<Auto>"
        NorFld.Text = "<ShapeNorth>"
        EasFld.Text = "<ShapeEast>"
        ElvFld.Text = "<ShapeElev>"

        ' Clear extended list ...

        ExtGrd.Rows.Clear()

    End Sub

End Class
