' Provides an AutoCAD dialog that lists alignments and gathers section-source entities for the
' chosen one. Load fills the alignment and layer lists and selects the first alignment. That
' selection fires the index-changed handler, which rebuilds the grid from every entity whose xdata
' under the section tag points to that alignment. Each grid row holds the station, direction and
' point ranges, and stores the entity's ObjectId in its first cell. Accept requires at least one
' row before it closes the form.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Math
Imports SD = System.Drawing
Imports SWF = System.Windows.Forms

Imports DotNetSupp
Imports TorneTix.SupExtDatabase
Imports TorneTix.SupExtEditor
Imports TorneTix.SupExtEntity
Imports TorneTix.SupExtCurve

Public Class SecAutoLabel
    Dim MaxLft, MaxRgt As Double
    ''' <summary>
    ''' Holds the current alignment's info and is replaced on every list selection, so later
    ''' handlers see the last chosen alignment.
    ''' </summary>
    Dim AliInf As AlignInfo = New AlignInfo
    ''' <summary>
    ''' The registered application name, used both to test the database and to filter the selection.
    ''' </summary>
    Dim SecTag As String = "DSMW_SECSRC"
    Dim ObjKey As String = "SecAutLbl"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' An empty grid blocks closing through Accept and shows a warning instead.
        If SecGrd.RowCount > 0 Then
            '-----Start a Database Level Transaction
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                '-----Open the ModelSpace
                Dim MS As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                Trans.Commit()
            End Using
            Me.Close()
        Else
            MsgBox("No Section Series Defined", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub AliLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged

        ' Clearing first means that switching alignments never mixes rows from two alignments.
        SecGrd.Rows.Clear()


        '-----Start a Database Level Transaction
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            AliInf = GetInfo(AliLst.Text)
            ' If the chosen name gives no valid horizontal ObjectId, the grid stays empty and
            ' Accept keeps its current state.
            If AliInf.HorOid.IsValid Then
                CenBeg.Text = Format((AliInf.BegSta), AliStaFmt)
                '-----create a filter to traverse database by using our TagType as the Registered Application
                If HasAppId(ActDbs, SecTag) Then  'Does This Database Even have this AppId?
                    Dim AllFtr As New List(Of TypedValue)        'Typedvalue for Finding all objects in database
                    AllFtr.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, SecTag))    'Did we stamp them with our TagType Reg AppID
                    Dim Filter As New SelectionFilter(AllFtr.ToArray)
                    Dim Rslt As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(AllFtr.ToArray))
                    If Not Rslt.Value Is Nothing Then
                        '-----We found some entities that match our filter
                        For Each Oid As ObjectId In Rslt.Value.GetObjectIds
                            Dim Obj As Entity = Oid.GetObject(OpenMode.ForRead)
                            ' Re-checks the xdata names per entity even though the filter already
                            ' selected on the same name.
                            If XdataNames(Obj).Contains(SecTag) Then
                                'Now Check to see if it is in our Align
                                Dim Goo As Boolean = False
                                ' Xdata arrays start with the application name, so index 2 is the
                                ' alignment reference, 3 the direction and 4 the station text.
                                Dim Dat() = Obj.GetXDataForApplication(SecTag).AsArray
                                ' The alignment is matched either by name, case-insensitively, or
                                ' by a hex handle string compared with the alignment's handle
                                ' value; for example "1A3" parses to 419.
                                If Dat(2).TypeCode = DxfCode.ExtendedDataAsciiString Then
                                    If Dat(2).Value.ToString.ToUpper = AliLst.Text.ToUpper Then
                                        Goo = True
                                    End If
                                Else
                                    If Dat(2).TypeCode = DxfCode.ExtendedDataHandle Then
                                        Dim Hndl As String = Dat(2).Value.ToString
                                        Dim Hval As Long = Long.Parse(Hndl, System.Globalization.NumberStyles.HexNumber)
                                        If Hval = AliInf.HorOid.Handle.Value Then
                                            Goo = True
                                        End If
                                    End If
                                End If
                                If Goo Then
                                    Dim IdCrv As Curve = Obj
                                    Dim Ldir As String = Dat(3).Value.ToString
                                    Dim Lstan As String = Dat(4).Value.ToString
                                    Dim Lsta As Double = ToDouble(Lstan.Replace("+", ""))


                                    Dim MinLft, MinRgt, MaxLft, MaxRgt As Double
                                    ' Starting values are the extreme doubles, so any real value
                                    ' replaces them; if no point projects, these sentinels go into
                                    ' the row unchanged.
                                    MinLft = Double.MaxValue
                                    MinRgt = Double.MaxValue
                                    MaxLft = Double.MinValue
                                    MaxRgt = Double.MinValue

                                    For Each Pt In Points(IdCrv)
                                        Dim Sta, Ofs As Double
                                        ' Only points for which StationOffset succeeds count. The
                                        ' Lft pair collects offsets and the Rgt pair collects
                                        ' point Z values.
                                        If StationOffset(AliInf.HorOid, Pt.Y, Pt.X, Sta, Ofs) Then
                                            MinLft = Min(MinLft, Ofs)
                                            MinRgt = Min(MinRgt, Pt.Z)
                                            MaxLft = Max(MaxLft, Ofs)
                                            MaxRgt = Max(MaxRgt, Pt.Z)
                                        End If
                                    Next

                                    SecGrd.Rows.Add(True, Lsta, Ldir, MinLft, MaxLft, MinRgt, MaxRgt)
                                    ' The ObjectId sits in the Tag of the row's first cell so each
                                    ' row can be traced back to its entity.
                                    SecGrd(0, SecGrd.RowCount - 1).Tag = Oid
                                End If
                            End If

                        Next

                    End If
                End If
                ' Enabled whenever the alignment is valid, even if no matching entities were
                ' found.
                Accept.Enabled = True
            End If
            Trans.Commit()
            ' Rows are ordered by station, column 1, ascending after they are all added.
            SecGrd.Sort(SecGrd.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        End Using

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '-----set style of form

        If ActEdt.DarkTheme Then
            SetDark(Me, AppUseBlu)
        End If

        If Not System.Diagnostics.Debugger.IsAttached Then
            ' The title prefix is added only outside a debugger session.
            Me.Text = "C3DTools " & Me.Text
        End If

        '-----Start a Database Level Transaction
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliNam As List(Of String) = GetList()
            If AliNam.Count > 0 Then
                AliLst.Items.AddRange(AliNam.ToArray)
                ' Setting index 0 raises SelectedIndexChanged at once, so the grid fills inside
                ' this transaction.
                AliLst.SelectedIndex = 0
            End If
            Dim Lays As List(Of String) = LayerList(ActDbs, False)
            GrdLay.Items.AddRange(Lays.ToArray)
            TxtLay.Items.AddRange(Lays.ToArray)

            Trans.Commit()

        End Using
    End Sub
    Private Sub SecGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecGrd.CurrentCellDirtyStateChanged
        '-----Make sure Combo Box values get stored immediately
        '-----https://msdn.microsoft.com/en-us/library/aa730881(v=vs.80).aspx
        '-----https://www.codeproject.com/Articles/32666/Why-DataGridView-is-Not-Helping-You
        If SecGrd.IsCurrentCellDirty Then
            ' Committing on dirty means a checkbox or combo change is stored at once, not when the
            ' cell loses focus.
            SecGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' ObjKey selects the help topic for this dialog.
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
