#Region "Imports"
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Aed = Autodesk.AutoCAD.EditorInput
Imports Axd = Autodesk.AutoCAD.DatabaseServices
Imports Axg = Autodesk.AutoCAD.Geometry
Imports Civ = Autodesk.Civil
#End Region

Partial Public Module GenCmdUtils

    ''' <summary>
    ''' Module-level so the current view name survives between runs in the session. It is empty
    ''' until Restore picks a view frame, and Previous and Next do nothing while it is empty.
    ''' </summary>
    Private CurVueNam As String = ""

    ''' <summary>
    ''' Each pass through the loop shows the keyword menu and runs one action on the drawing's
    ''' views. CurVueNam, the saved default option and the SetUcs flag carry state from one pass,
    ''' and one run, to the next.
    ''' </summary>
    Public Sub ViewFrameViews()
        ' Description
        '
        ' Provides a menu driven interface that will create and manage
        ' views of view frames.
        '
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Only eXit or Cancel set this, and that ends the loop.
        Dim ExitNow As Boolean
        ' Registry key under which the default option (PriOpt) and the SetUcs flag are stored.
        Dim MyCommand As String =
              "GenFrmVue"
        ' Read once when the command starts. The Ucs option changes it and saves it again.
        Dim SetUcs As Boolean =
            CBool(
            DotNetSupp.GenRegistry.RegGetValue("C3DTools", MyCommand, "SetUcs", False))


        ExitNow =
            False
        ' Loops until eXit or Cancel; after each action the menu shows again with the current view
        ' and UCS setting.
        While ExitNow =
              False
            ' Until Restore has picked a frame in this session, the Current part of the message is
            ' empty.
            SupExtEditor.EchoString(SupExtEditor.ActEdt,
                   String.Format("DS> Current:{0}, Ucs:{1}",
                                 CurVueNam, SetUcs.ToString), True)
            Dim KeyOptions As New Aed.PromptKeywordOptions(
                                   vbCrLf & "DS> Options: ")
            KeyOptions.Keywords.Add("Previous")
            KeyOptions.Keywords.Add("Next")
            KeyOptions.Keywords.Add("Restore")
            KeyOptions.Keywords.Add("Set")
            KeyOptions.Keywords.Add("Ucs")
            KeyOptions.Keywords.Add("World")
            KeyOptions.Keywords.Add("eXit")
            ' Enter on an empty line is allowed. Any status other than OK or Cancel leaves ExitNow
            ' False, so the menu simply shows again.
            KeyOptions.AllowNone =
                    True
            ' The last chosen option becomes the default next time.
            KeyOptions.Keywords.Default =
            CStr(DotNetSupp.GenRegistry.RegGetValue(
            "C3DTools", MyCommand, "PriOpt", "Set"))

            ' ... and ask it.
            Dim KeyResult As Aed.PromptResult =
                SupExtEditor.ActEdt.GetKeywords(KeyOptions)

            ' Only an OK result runs an action. Cancel ends the loop in the ElseIf below.
            If KeyResult.Status =
                    Aed.PromptStatus.OK Then
                ' The choice is saved before it runs, eXit included, so the next run of the
                ' command offers eXit as the default.
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", MyCommand,
                                                   "PriOpt", KeyResult.StringResult)

                Select Case KeyResult.StringResult
                    Case "Previous"
                        If DotNetSupp.GenStrings.IsValid(CurVueNam) Then
                            ' This line is echoed before the lookup, so it appears even when the
                            ' current name is missing from the list and nothing moves.
                            SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                                    "DS> Moving From [" & CurVueNam & "].", True)
                            Using OurTrans As Axd.Transaction =
                                      SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                                ' View names are fetched again on every step, so views added by
                                ' Set since the last step are included.
                                Dim ViewsFound As List(Of String) = SupExtDatabase.ViewList(SupExtDatabase.ActDbs)
                                ' Previous and Next sort the view list the same way, so stepping
                                ' one way and then the other returns to the same view.
                                DotNetSupp.GenStrings.SortNumericAlpha(ViewsFound)
                                ' If the current name is no longer among the views, nothing moves
                                ' and no message appears.
                                If ViewsFound.Contains(CurVueNam) Then
                                    Dim MyIndex As Integer =
                                        ViewsFound.IndexOf(CurVueNam)
                                    ' Wraps around: before the first view comes the last, and
                                    ' after the last comes the first (see 1498).
                                    If MyIndex = 0 Then
                                        ' With sorted views [A, B, C] and current A, Previous
                                        ' moves to C. With current C, it moves to B.
                                        CurVueNam =
                                            ViewsFound(ViewsFound.Count - 1)
                                    Else
                                        CurVueNam = ViewsFound(MyIndex - 1)
                                    End If

                                    Dim MyVueTable As Axd.ViewTable =
                                        DirectCast(SupExtDatabase.ActDbs.ViewTableId.
                                        GetObject(Axd.OpenMode.ForRead),
                                                      Axd.ViewTable)
                                    ' Only when the table holds the name is the view made current
                                    ' and "Restored" echoed.
                                    If MyVueTable.Has(CurVueNam) Then
                                        Dim MyVueTableRec As Axd.ViewTableRecord =
                                            DirectCast(MyVueTable(CurVueNam).
                                                           GetObject(Axd.OpenMode.ForWrite),
                                                       Axd.ViewTableRecord)
                                        SupExtEditor.ActEdt.SetCurrentView(MyVueTableRec)
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                                                "DS> View [" & CurVueNam & "] Restored.", True)
                                    End If
                                End If
                                ' The transaction is committed even when no view moved.
                                OurTrans.Commit()
                            End Using

                            If SetUcs Then
                                ' CMDECHO is turned off around UCS View and always set back to 1
                                ' afterwards, whatever it was before. The trailing empty string
                                ' ends the command input.
                                Acad.SetSystemVariable("CMDECHO", 0)
                                Using ResBuff As New Axd.ResultBuffer
                                    ' Type 5005 passes each item as a string. "_UCS" followed by
                                    ' "_V" aligns the UCS with the view just restored. The
                                    ' underscore prefix selects the English command and option
                                    ' names.
                                    ResBuff.Add(
                                       New Axd.TypedValue(5005, "_UCS"))
                                    ResBuff.Add(
                                       New Axd.TypedValue(5005, "_V"))
                                    ResBuff.Add(
                                       New Axd.TypedValue(5005, ""))
                                    SupExtEditor.RunCommand(ResBuff)
                                End Using
                                Acad.SetSystemVariable("CMDECHO", 1)
                            End If
                        End If
                    ' Next walks the same sorted list as Previous, but forward.
                    Case "Next"
                        If DotNetSupp.GenStrings.IsValid(CurVueNam) Then
                            SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                                    "DS> Moving From [" & CurVueNam & "].", True)
                            Using OurTrans As Axd.Transaction =
                                      SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                                Dim ViewsFound As List(Of String) = SupExtDatabase.ViewList(SupExtDatabase.ActDbs)
                                DotNetSupp.GenStrings.SortNumericAlpha(ViewsFound)
                                If ViewsFound.Contains(CurVueNam) Then
                                    Dim MyIndex As Integer =
                                        ViewsFound.IndexOf(CurVueNam)
                                    ' With [A, B, C] and current C, Next wraps to A. With current
                                    ' A, it moves to B.
                                    If MyIndex = ViewsFound.Count - 1 Then
                                        CurVueNam =
                                            ViewsFound(0)
                                    Else
                                        CurVueNam = ViewsFound(MyIndex + 1)
                                    End If
                                    Dim MyVueTable As Axd.ViewTable =
                                        DirectCast(SupExtDatabase.ActDbs.ViewTableId.
                                        GetObject(Axd.OpenMode.ForRead),
                                                      Axd.ViewTable)
                                    If MyVueTable.Has(CurVueNam) Then
                                        Dim MyVueTableRec As Axd.ViewTableRecord =
                                            DirectCast(MyVueTable(CurVueNam).
                                                           GetObject(Axd.OpenMode.ForWrite),
                                                       Axd.ViewTableRecord)
                                        SupExtEditor.ActEdt.SetCurrentView(MyVueTableRec)
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                                                "DS> View [" & CurVueNam & "] Restored.", True)
                                    End If
                                End If
                                OurTrans.Commit()
                            End Using

                            ' As in Previous, the UCS is aligned only after the view transaction
                            ' has been committed.
                            If SetUcs Then
                                Acad.SetSystemVariable("CMDECHO", 0)
                                Using ResBuff As New Axd.ResultBuffer
                                    ResBuff.Add(
                                       New Axd.TypedValue(5005, "_UCS"))
                                    ResBuff.Add(
                                       New Axd.TypedValue(5005, "_V"))
                                    ResBuff.Add(
                                       New Axd.TypedValue(5005, ""))
                                    SupExtEditor.RunCommand(ResBuff)
                                End Using
                                Acad.SetSystemVariable("CMDECHO", 1)
                            End If
                        End If
                    ' Restore is the only option that sets CurVueNam from a picked frame, so
                    ' Previous and Next depend on it having run at least once.
                    Case "Restore"
                        Dim EntitySelection As New Aed.PromptEntityOptions(
                                                 vbLf & "DS> Select ViewFrame: ")
                        ' This message is shown when the pick is not a view frame, and the prompt
                        ' then asks again.
                        EntitySelection.SetRejectMessage(vbLf & "DS> Selection Error !")
                        ' True restricts picks to the ViewFrame class exactly.
                        EntitySelection.AddAllowedClass(GetType(Civ.DatabaseServices.ViewFrame), True)
                        Dim EntitySelect As Aed.PromptEntityResult =
                            SupExtEditor.ActEdt().GetEntity(EntitySelection)
                        ' A cancelled pick returns to the menu with CurVueNam unchanged.
                        If EntitySelect.Status =
                               Aed.PromptStatus.OK Then

                            Using MyTrans As Axd.Transaction =
                                      SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                                Dim MyMatch As Civ.DatabaseServices.ViewFrame =
                                  DirectCast(EntitySelect.ObjectId.
                                             GetObject(Axd.OpenMode.ForWrite),
                                             Civ.DatabaseServices.ViewFrame)
                                ' The view is found by the view frame's name, so it exists only
                                ' after Set has run on that frame.
                                CurVueNam = MyMatch.Name
                                Dim MyVueTable As Axd.ViewTable =
                         DirectCast(SupExtDatabase.ActDbs.ViewTableId.
            GetObject(Axd.OpenMode.ForRead), Axd.ViewTable)
                                ' CurVueNam already holds the frame name at this point, so it
                                ' stays set even when no view exists. Later Previous or Next steps
                                ' then do not find it in the list and do nothing.
                                If MyVueTable.Has(CurVueNam) Then
                                    Dim MyVueTableRec As Axd.ViewTableRecord =
                                        DirectCast(MyVueTable(CurVueNam).
                                        GetObject(Axd.OpenMode.ForWrite),
                                                   Axd.ViewTableRecord)
                                    SupExtEditor.ActEdt.SetCurrentView(MyVueTableRec)
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt,
                    "DS> View [" & CurVueNam & "] Restored.", True)
                                Else
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt,
                    "DS> View [" & CurVueNam & "] Not Found !!!", True)
                                End If
                                MyTrans.Commit()
                            End Using
                            ' The UCS command runs whether or not the view was found.
                            If SetUcs Then
                                Acad.SetSystemVariable("CMDECHO", 0)
                                Using ResBuff As New Axd.ResultBuffer
                                    ResBuff.Add(
                                       New Axd.TypedValue(5005, "_UCS"))
                                    ResBuff.Add(
                       New Axd.TypedValue(5005, "_V"))
                                    ResBuff.Add(
                                       New Axd.TypedValue(5005, ""))
                                    SupExtEditor.RunCommand(ResBuff)
                                End Using
                                Acad.SetSystemVariable("CMDECHO", 1)
                            End If
                        End If
                    ' Set makes or refreshes one view per selected frame. All of them share one
                    ' transaction and are committed together.
                    Case "Set"
                        Dim TypeFilter As New List(Of Axd.TypedValue)
                        SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                            "DS> Select ViewFrame Objects", True)
                        ' DXF group 0 filters on the entity type name, so only view frames can be
                        ' selected.
                        TypeFilter.Add(
                           New Axd.TypedValue(0, "AECC_VIEWFRAME"))
                        Dim FilterOpts As New Aed.SelectionFilter(TypeFilter.ToArray)
                        Dim SelectedRows As Aed.PromptSelectionResult =
                SupExtEditor.ActEdt.GetSelection(FilterOpts)
                        If SelectedRows.Status =
                           Aed.PromptStatus.OK Then
                            ' Created and updated views are counted together, as the final message
                            ' states.
                            Dim MyCounter As Integer =
                                0
                            Using MyTrans As Axd.Transaction =
                                  SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                                Dim ViewTable As Axd.ViewTable =
                         DirectCast(SupExtDatabase.ActDbs.ViewTableId.
            GetObject(Axd.OpenMode.ForRead), Axd.ViewTable)
                                For Each MyId As Axd.ObjectId In SelectedRows.Value.GetObjectIds()
                                    Dim MyMatch As Civ.DatabaseServices.ViewFrame =
                                    DirectCast(MyId.GetObject(
                                    Axd.OpenMode.ForWrite), Civ.DatabaseServices.ViewFrame)
                                    Dim MyPoints As List(Of Axg.Point3d) = CivCommon.RectPoints(MyMatch)
                                    Dim VueName As String = MyMatch.Name
                                    Dim MyViewID As Axd.ObjectId = Axd.ObjectId.Null
                                    Dim ViewTableRec As Axd.ViewTableRecord = Nothing
                                    ' A view named after the frame is updated in place if present,
                                    ' otherwise created, so rerunning Set refreshes views after
                                    ' frames move.
                                    If ViewTable.Has(VueName) Then
                                        ViewTableRec = DirectCast(ViewTable(VueName).
                            GetObject(Axd.OpenMode.ForWrite), Axd.ViewTableRecord)
                                    Else
                                        ' The name is set before the record is added, because the
                                        ' view table finds records by name.
                                        ' AddNewlyCreatedDBObject then lets the transaction own
                                        ' the new record, so it is kept on commit.
                                        ViewTableRec = New Axd.ViewTableRecord
                                        ViewTableRec.Name = VueName
                                        ViewTable.UpgradeOpen()
                                        ViewTable.Add(ViewTableRec)
                                        MyTrans.AddNewlyCreatedDBObject(ViewTableRec, True)
                                    End If
                                    ' The view is fitted to the frame rectangle returned by
                                    ' RectPoints.
                                    SupExtViews.SetByRectangle(ViewTableRec, MyPoints)
                                    ' The status line shows the frame being processed. It is
                                    ' cleared once the transaction is committed.
                                    SupExtEditor.SetStatus(SupExtEditor.ActEdt,
                                                           "DS> View [" & vueName & "] Set")
                                    MyCounter += 1
                                Next

                                MyTrans.Commit()
                            End Using
                            SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" &
                       MyCounter & ") Views Created/Updated.", True)
                        End If

                    ' The flag only affects Previous, Next and Restore, which align the UCS to the
                    ' view after moving.
                    Case "Ucs"
                        ' The toggle is saved, so the UCS setting carries over to later runs.
                        SetUcs =
                            Not SetUcs
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", MyCommand,
                                                           "SetUcs", SetUcs)
                    ' World does not use CurVueNam. It works on whatever view is current.
                    Case "World"
                        Using MyTrans As Axd.Transaction =
                                  SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                            ' GetCurrentView returns a record describing the view, and the changes
                            ' to it take effect only when it is passed back through
                            ' SetCurrentView.
                            Dim MyView As Axd.ViewTableRecord =
                                SupExtEditor.ActEdt().GetCurrentView
                            ' Twist 0 removes any view rotation before the UCS is reset.
                            MyView.ViewTwist =
                                0
                            MyView.SetUcsToWorld()
                            SupExtEditor.ActEdt().SetCurrentView(MyView)
                            Dim MyDir As Axg.Vector3d =
                                    MyView.ViewDirection
                            ' GetPerpendicularVector returns a vector at right angles to the view
                            ' direction, and this vector becomes the X axis of the new UCS.
                            Dim PrpVec As Axg.Vector3d =
                                MyDir.GetPerpendicularVector()
                            ' The negated view direction crossed with X gives Y. Z = -D, X = P and
                            ' Y = Z × X therefore form a right-handed set.
                            Dim HorVec As Axg.Vector3d =
                                MyDir.Negate.CrossProduct(PrpVec)
                            ' After the UCS is set to world, a new UCS is built from the current
                            ' view: origin at the view target, Z along the negated view direction,
                            ' X from GetPerpendicularVector and Y from the cross product.
                            Dim ExaMat3d As Axg.Matrix3d = _
                                Axg.Matrix3d.AlignCoordinateSystem(
                                  Axg.Point3d.Origin, Axg.Vector3d.XAxis,
                                    Axg.Vector3d.YAxis, Axg.Vector3d.ZAxis,
                                    MyView.Target, PrpVec, HorVec, MyDir.Negate)
                            ' Assigning the matrix makes it the editor's active UCS.
                            SupExtEditor.ActEdt().CurrentUserCoordinateSystem = ExaMat3d
                            MyTrans.Commit()
                        End Using
                        ' The snap angle is reset so the cursor lines up with world X again.
                        Acad.SetSystemVariable("SNAPANG", 0.0)
                        ' After the reset, the display zooms to the drawing extents.
                        SupExtEditor.ZoomExtents(SupExtEditor.ActEdt)
                    Case "eXit"
                        ExitNow =
                            True
                End Select
            ElseIf KeyResult.Status =
                   Aed.PromptStatus.Cancel Then
                ' Escape at the menu ends the command, the same as eXit, but without saving eXit
                ' as the default.
                ExitNow =
                True
            End If

        End While
    End Sub

End Module
