' Dialog that copies values in either direction between the fields of a chosen object-data table
' and properties of selected drawing objects. On load it fills the table list. Choosing a table
' clears the grid and offers that table's fields and a fixed list of property names as combo
' choices. The table choice stays locked while the grid has rows. Selecting objects stores their
' ids and enables Accept, which runs every grid row on every object inside one transaction.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class EntDataProp

    ''' <summary>
    ''' Ids from the last successful selection. This stays Nothing until SelObj_Click succeeds,
    ''' which is why Accept starts disabled.
    ''' </summary>
    Private OidLst As List(Of ObjectId)
    Private ObjKey As String = "EntDatPrp"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        If WrkGrd.RowCount > 0 Then

            ' Set when any row writes a property, or when a changed dictionary is stored back.
            ' Without it the transaction is disposed uncommitted and every change is discarded.
            Dim SucFlg As Boolean = False

            Dim AcDbs As Database = Application.DocumentManager.MdiActiveDocument.Database

            Using AcTrs As Transaction = AcDbs.TransactionManager.StartTransaction()

                ProgressInit(ActEdt, "Processing:", OidLst.Count)

                For Each AcOid As ObjectId In OidLst

                    ' Opened for write in both directions, since the data-to-property branch
                    ' changes the entity.
                    Dim AcEnt As Entity = AcOid.GetObject(OpenMode.ForWrite)

                    ' The object's data is read once; each row moves one value between a data
                    ' field and a property, in the direction of the Transfer choice.
                    Dim DatDic As Dictionary(Of String, String) = EntityData.GetDataDict(AcOid, TblNam.Text)
                    ' Only a property-to-data row sets this, so the data is written back only when
                    ' some field was filled.
                    Dim DatChg As Boolean = False

                    For Each AcRow As DataGridViewRow In WrkGrd.Rows

                        Dim DatFld As String = AcRow.Cells("DatFld").Value
                        Dim ObjPrp As String = AcRow.Cells("ObjPrp").Value

                        ' A property the object does not have (a line's Radius) throws, and that
                        ' pair is passed over for this object.
                        Try
                            ' The Z properties take the Z of a point: EndPoint, StartPoint or a
                            ' node's Position.
                            Dim PntPrp As String = IIf(ObjPrp = "NodeZ", "Position", ObjPrp.TrimEnd("Z"c))
                            ' Checked means property to data. The value read is stored as text
                            ' under the field name, and the key is added if it is absent.
                            If PrpDat.Checked Then
                                Dim PrpVal As Object
                                Select Case ObjPrp
                                    Case "Color" : PrpVal = AcEnt.ColorIndex
                                    Case "Elevation" : PrpVal = SupExtEntity.GetElevation(AcEnt)
                                    Case "EndPointZ", "NodeZ", "StartPointZ" : PrpVal = CallByName(AcEnt, PntPrp, CallType.Get).Z
                                    Case "Length2D" : PrpVal = SupExtCurve.Length2D(AcEnt)
                                    ' The distance at the end parameter is the full curve length.
                                    ' An entity that is not a Curve fails the cast, and the Catch
                                    ' skips that row.
                                    Case "Length3D" : Dim AcCrv As Curve = AcEnt : PrpVal = AcCrv.GetDistanceAtParameter(AcCrv.EndParam)
                                    Case Else : PrpVal = CallByName(AcEnt, ObjPrp, CallType.Get)
                                End Select
                                DatDic.Item(DatFld) = PrpVal.ToString
                                DatChg = True
                            ElseIf DatDic.ContainsKey(DatFld) Then
                                Dim DatVal As String = DatDic.Item(DatFld)
                                Select Case ObjPrp
                                    Case "Color" : AcEnt.ColorIndex = GenStrings.ToInteger(DatVal)
                                    Case "Elevation" : SupExtEntity.SetElevation(AcEnt, GenStrings.ToDouble(DatVal))
                                    Case "EndPointZ", "NodeZ", "StartPointZ"
                                        ' Only Z is replaced and the point's X and Y are kept. For
                                        ' example, a start point (1,2,0) with field value "5"
                                        ' becomes (1,2,5).
                                        Dim PrpPnt = CallByName(AcEnt, PntPrp, CallType.Get)
                                        CallByName(AcEnt, PntPrp, CallType.Let, New Point3d(PrpPnt.X, PrpPnt.Y, GenStrings.ToDouble(DatVal)))
                                    ' Any other name, such as Layer or Linetype, is set from the
                                    ' raw string.
                                    Case Else : CallByName(AcEnt, ObjPrp, CallType.Let, DatVal)
                                End Select
                                ' This counts as success per row, although the data itself was not
                                ' changed.
                                SucFlg = True
                            End If
                        Catch ex As Exception
                        End Try

                    Next

                    ' The result of SetDataDict matters only when a property-to-data row filled a
                    ' field.
                    If DatChg AndAlso EntityData.SetDataDict(AcOid, TblNam.Text, DatDic) Then SucFlg = True

                    ProgressBump(ActEdt)

                Next

                ProgressStop(ActEdt)

                If SucFlg = True Then AcTrs.Commit()

            End Using

            ' The form closes whether or not the transaction was committed.
            Me.Close()

        Else

            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)

        End If

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub FilLod_Click(sender As Object, e As EventArgs) Handles FilLod.Click

        ' Loads a saved set of field-to-property rows from an .opx file.
        SupExtDataGrid.FileLoad(WrkGrd, "EntData Property Exchange (*.opx)", "")

    End Sub

    Private Sub FilSav_Click(sender As Object, e As EventArgs) Handles FilSav.Click

        SupExtDataGrid.FileSave(WrkGrd, "EntData Property Exchange (*.opx)")

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt()) Then GenForms.SetDark(Me, AppUseBlu)

        Using AcTrs As Transaction = ActDbs.TransactionManager.StartTransaction

            ' Table names are read inside a transaction that is committed right away.
            Dim TblLst As List(Of String) = EntityData.TableList(ObjectId.Null)
            TblNam.Items.AddRange(TblLst.ToArray)

            AcTrs.Commit()

        End Using

        ' Setting index 0 raises TblNam_SelectedIndexChanged, which fills both combo columns for
        ' the first table.
        If TblNam.Items.Count > 0 Then TblNam.SelectedIndex = 0

        Accept.Enabled = False

        ' Lets the form see key presses before its controls do.
        Me.KeyPreview = True

    End Sub

    Private Sub RowAdd_Click(sender As Object, e As EventArgs) Handles RowAdd.Click

        SupExtDataGrid.RowAdd(WrkGrd)

    End Sub

    Private Sub RowDel_Click(sender As Object, e As EventArgs) Handles RowDel.Click

        SupExtDataGrid.RowDelete(WrkGrd)

    End Sub

    Private Sub SelObj_Click(sender As Object, e As EventArgs) Handles SelObj.Click

        FormHide(ActEdt, Me, False)

        ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")

        Dim SelFlt As SelectionFilter
        Dim SelFlg As PromptSelectionResult
        Dim FltTps As New List(Of TypedValue)

        ' A Start code of "*" matches every entity type, so the filter admits any object.
        FltTps.Add(New TypedValue(DxfCode.Start, "*"))
        SelFlt = New SelectionFilter(FltTps.ToArray)

        SelFlg = ActEdt.GetSelection(SelFlt)

        ' On cancel or an empty result, the earlier OidLst and Accept state stay as they were.
        If SelFlg.Status = PromptStatus.OK Then

            OidLst = New List(Of ObjectId)(SelFlg.Value.GetObjectIds)

            Accept.Enabled = True

        End If

        FormShow(ActEdt, Me, False)

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub TblNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TblNam.SelectedIndexChanged
        Dim FldLst As List(Of DataColumn)
        Dim AcCbx As DataGridViewComboBoxColumn

        ' Rows are cleared first because their field names belong to the previous table.
        WrkGrd.Rows.Clear()

        Using AcTrs As Transaction = ActDbs.TransactionManager.StartTransaction

            ' The field names become the choices of the DatFld combo column, sorted
            ' alphabetically.
            FldLst = EntityData.FieldList(TblNam.Text)
            AcCbx = WrkGrd.Columns.Item("DatFld")
                AcCbx.Items.Clear()
                For Each AcDrw As DataColumn In FldLst
                    AcCbx.Items.Add(AcDrw.ColumnName)
                Next
                AcCbx.Sorted = True

            AcTrs.Commit()

        End Using

        ' The property list is fixed. Each name is either a case in Accept_Click or a property
        ' name passed to CallByName.
        AcCbx = WrkGrd.Columns.Item("ObjPrp")
            AcCbx.Items.Clear()
            AcCbx.Items.AddRange(
                New String() {
                    "Color",
                    "Diameter",
                    "Elevation",
                    "EndPointZ",
                    "Layer",
                    "Length2D",
                    "Length3D",
                    "Linetype",
                    "NodeZ",
                    "Radius",
                    "StartPointZ",
                    "Thickness"}
                )

    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click

        SupExtDataGrid.SendToBrowser(WrkGrd)

    End Sub

    Private Sub WrkGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles WrkGrd.CurrentCellDirtyStateChanged

        If WrkGrd.IsCurrentCellDirty Then

            ' Commits a combo choice as soon as it is made, so the value reaches the cell without
            ' leaving it.
            WrkGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)

        End If

    End Sub

    Private Sub WrkGrd_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles WrkGrd.RowsAdded
        ' The table is locked while rows exist, so every row names a field of the current table.
        TblNam.Enabled = IIf(WrkGrd.RowCount = 0, True, False)
    End Sub

    Private Sub WrkGrd_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles WrkGrd.RowsRemoved
        TblNam.Enabled = IIf(WrkGrd.RowCount = 0, True, False)
    End Sub

End Class
