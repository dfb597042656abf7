' Builds layered borehole columns in the AutoCAD drawing from a dialog listing borehole block
' references that carry the GeoBoreSupport.GeoDatNam extended data. MainForm_Load fills WrkDic
' (list text to ObjectId) and the list box, and SelAll, SelNon and SelDwg only change which
' entries are selected. Accept_Click turns each selected borehole's data rows into stacked
' entities, one per row: a circle with thickness or a frustum solid. Each entity gets its layer
' and color from the strata table, and each borehole's entities go into one group. The option
' controls are restored from the registry on load and saved back on close, both under the same
' ObjKey subkey.
Imports DotNetSupp
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class GeoBoreCylinders

    ''' <summary>
    ''' Used as the registry subkey in both load and close, so saved settings round-trip, and also
    ''' as the help topic key passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "GeoBorCyl"

    ''' <summary>
    ''' Filled once in MainForm_Load and then read-only; Accept_Click finds each ObjectId by the
    ''' list box text, so every list entry must stay an exact key here.
    ''' </summary>
    Private WrkDic As Dictionary(Of String, ObjectId)

    ''' <summary>
    ''' Runs one transaction for all selected boreholes. Each stratum's entity is placed by walking
    ''' an elevation down from the block's Z, one row thickness at a time.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' With no entries selected, nothing is created and a message box appears instead, and the
        ' form stays open.
        If CorLst.SelectedItems.Count > 0 Then

            ' ==============================================================================
            ' CONVERT INPUT VALUES INTO ACADCON DATA TYPE
            ' ==============================================================================
            DrwRad.Tag = GenStrings.ToDouble(DrwRad.Text)

            ' ==============================================================================
            ' GET STRATA TABLE
            ' ==============================================================================
            Dim WrkStrata As DataTable = GeoBoreSupport.StrataTableGet(MapDefault.GeoCstFil)

            ' ==============================================================================
            ' INITIALIZE PROGRESS STATUS
            ' ==============================================================================
            ProgressInit(ActEdt, "Processing: ", CorLst.SelectedItems.Count)

            ' ==============================================================================
            ' SET UP A NEW TRANSACTION TO ADD ENTITIES
            ' ==============================================================================
            Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction

                ' ==============================================================================
                ' OPEN DATABASE FOR READ/WRITE
                ' ==============================================================================
                Dim DocSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                ' ==============================================================================
                ' LOOP THROUGH THE WORK DIC TO EXTRACT CORE HEAD & DATA INFO
                ' ==============================================================================
                For Each Item As Integer In Enumerable.Range(0, CorLst.Items.Count)

                    ' ==============================================================================
                    ' CHECK IF ITEM HAS BEEN SELECTED TO PROCESS
                    ' ==============================================================================
                    If CorLst.GetSelected(Item) Then

                        ' Create a list to hold cylinder ojbects
                        Dim CylLst As New List(Of ObjectId)

                        ' ==============================================================================
                        ' COLLECT HEAD AND DATA INIOF FOR EACH SELECTED CORE HOLE
                        ' ==============================================================================
                        Dim WrkKey As String = CorLst.Items(Item)
                        ' Looks up by the item's text, not its index, so the list's Sorted order
                        ' has no effect; a text missing from WrkDic throws a KeyNotFoundException.
                        Dim WrkCor As ObjectId = WrkDic(WrkKey)

                        ' Reports the current borehole on the command line, padded with ten
                        ' trailing spaces built by StrDup.
                        EchoString(ActEdt, "DS> Processing Borehole [" & WrkKey & "]" & StrDup(10, " "), False)

                        ' ==============================================================================
                        ' GET CORE HOLE HEAD AND DATA INFO
                        ' ==============================================================================
                        Dim WrkRef As BlockReference = WrkCor.GetObject(OpenMode.ForRead)
                        Dim WrkBuf As ResultBuffer = WrkRef.GetXDataForApplication(GeoBoreSupport.GeoDatNam)
                        Dim WrkHead As Dictionary(Of String, String) = GeoBoreSupport.GetBoreHead(WrkDic(WrkKey))
                        ' Rows are used in table order, top to bottom; each must supply the "Code"
                        ' and "Thick" columns read below.
                        Dim WrkData As DataTable = GeoBoreSupport.GetBoreData(WrkDic(WrkKey))
                        ' The block insertion Z is the top of the first stratum; it is lowered
                        ' after each row so the next entity starts where the previous one ended.
                        Dim WrkElev As Double = WrkRef.Position.Z

                        ' ==============================================================================
                        ' LOOP THROUGH DATA TO EXTRACT CODE AND THICKNESS
                        ' ==============================================================================
                        For Item2 As Integer = 0 To WrkData.Rows.Count - 1

                            ' ==============================================================================
                            ' GET CODE & THICK
                            ' ==============================================================================
                            Dim WrkCode As String = WrkData.Rows(Item2).Item("Code")
                            Dim WrkThic As String = WrkData.Rows(Item2).Item("Thick")
                            ' A thickness of 0 leaves WrkElev unchanged, so the next stratum
                            ' starts at the same elevation.
                            Dim WrkThik As Double = GenStrings.ToDouble(WrkThic)

                            ' ==============================================================================
                            ' DEFINE NEW ENTITY
                            ' ==============================================================================
                            Dim NewEnt As Entity = Nothing

                            ' ==============================================================================
                            ' CHECK CYLINDER TYPE TO ADD
                            ' ==============================================================================
                            If DrwCir.Checked Then

                                ' Define new center
                                Dim NewCen As Point3d = New Point3d(WrkRef.Position.X, WrkRef.Position.Y, WrkElev - WrkThik)

                                ' Create a new circle
                                Dim NewCir As Circle = SupExtBlockRec.AddCircle(DocSpc, WrkRef.Position, CDbl(DrwRad.Tag)).GetObject(OpenMode.ForWrite)

                                ' Reset circle center and thickness
                                NewCir.Center = New Point3d(WrkRef.Position.X, WrkRef.Position.Y, WrkElev - WrkThik)
                                ' The base is placed at the stratum bottom (WrkElev − thickness),
                                ' and the thickness equals the stratum depth, e.g. top Z 100 and
                                ' thick 2 gives base Z 98 and thickness 2, then the next row
                                ' starts at 98.
                                NewCir.Thickness = WrkThik

                                ' Pass newent and circle type
                                NewEnt = NewCir

                            ElseIf DrwSol.Checked Then

                                ' Define solid and new center
                                Dim NewSol As New Solid3d
                                ' CreateFrustum builds the solid centered on the origin with its
                                ' height along Z, so it is moved to the stratum mid-depth; e.g.
                                ' top Z 100 and thick 4 gives center Z 98 and a span of 96 to 100.
                                Dim NewCen As Point3d = New Point3d(WrkRef.Position.X, WrkRef.Position.Y, WrkElev - WrkThik * 0.5)

                                ' Create a frustrum solid
                                NewSol.RecordHistory = False
                                ' Arguments are height, base X radius, base Y radius and top X
                                ' radius; all three radii are the dialog radius, so the frustum is
                                ' a straight cylinder.
                                NewSol.CreateFrustum(WrkThik, CDbl(DrwRad.Tag), CDbl(DrwRad.Tag), CDbl(DrwRad.Tag))

                                ' Add solid to document
                                DocSpc.AppendEntity(NewSol)
                                ' The solid has to be in model space and registered with the
                                ' transaction before TransformBy and the layer and color settings
                                ' below, so it is committed with the rest.
                                Tx.AddNewlyCreatedDBObject(NewSol, True)

                                ' Change position
                                NewSol.TransformBy(Matrix3d.Displacement(NewCen - Point3d.Origin))

                                ' Pass newent and circle type
                                NewEnt = NewSol

                            End If

                            ' ==============================================================================
                            ' LOOK FOR STRATA CODE MATCH IN TABLE TO DEFINE LAYER AND COLOR
                            ' ==============================================================================
                            For Item3 As Integer = 0 To WrkStrata.Rows.Count - 1

                                ' ==============================================================================
                                ' GET CODE FROM STRATA TABLE
                                ' ==============================================================================
                                Dim StrCode As String = WrkStrata.Rows(Item3).Item("Code")

                                ' ==============================================================================
                                ' CHECK IF STRATA CODE MATCHES CORE CODE AND WRITE COLOR TO CIRCLE/CYLINDER
                                ' ==============================================================================
                                If StrCode = WrkCode Then

                                    ' ==============================================================================
                                    ' ADD LAYER AND SET CYL/CIR LAYER
                                    ' ==============================================================================
                                    NewEnt.LayerId = SupExtDatabase.LayerAdd(ActDbs, DrwLay.Text, -1)

                                    ' ==============================================================================
                                    ' SET CYL/CIR COLOR
                                    ' ==============================================================================
                                    If Not IsDBNull(WrkStrata.Rows(Item3).Item("Color")) Then
                                        ' Color is set only when the matching strata row has a
                                        ' non-null Color value; otherwise the entity keeps the
                                        ' color it was created with.
                                        NewEnt.ColorIndex = SupExtColor.String2Index(WrkStrata.Rows(Item3).Item("Color"))
                                    End If

                                    ' ==============================================================================
                                    ' UPDATE LAYER WITH LAYER IF VALUE IS DEFINED
                                    ' ==============================================================================
                                    If Not IsDBNull(WrkStrata.Rows(Item3).Item("Layer")) Then
                                        ' A strata-specific layer replaces the DrwLay layer set
                                        ' just above; if Layer is null, the DrwLay layer stays.
                                        ' Only the first matching code is applied because of the
                                        ' Exit For, and with no match the entity keeps its
                                        ' creation layer.
                                        NewEnt.LayerId = SupExtDatabase.LayerAdd(ActDbs, WrkStrata.Rows(Item3).Item("Layer"), -1)
                                    End If

                                    ' Exit the sub loop
                                    Exit For
                                End If
                            Next

                            ' ==============================================================================
                            ' ADD TO CYL LIST
                            ' ==============================================================================
                            CylLst.Add(NewEnt.ObjectId)

                            ' ==============================================================================
                            ' SET UP FOR NEXT ELEVATION
                            ' ==============================================================================
                            WrkElev -= WrkThik

                        Next

                        ' ==============================================================================
                        ' CREATE NAMED GROUP WITH CYLINDER AND DATA OBJECT IDS
                        ' ==============================================================================
                        Dim CorGrp As Group = SupExtGroup.GroupAddAnon(WrkKey)

                        ' The group is named from the list key and holds only this borehole's new
                        ' entities, not the borehole block itself; it is built inside the same
                        ' transaction, so it is committed with them.
                        SupExtGroup.AddObjectIds(CorGrp, CylLst.ToArray)

                        ' ==============================================================================
                        ' BUMP PROGRESS STATUS
                        ' ==============================================================================
                        ProgressBump(ActEdt)

                    End If

                Next

                ' ==============================================================================
                ' COMMIT TRANSACTION
                ' ==============================================================================
                Tx.Commit()

            End Using

            ' ==============================================================================
            ' CLEAR PROGRESS STATUS
            ' ==============================================================================
            EchoString(ActEdt, "DS> Processing Boreholes ... Done." & StrDup(10, " "), True)
            ' Called after the transaction is committed and disposed, so the progress display ends
            ' only once every borehole has been processed.
            ProgressStop(ActEdt)

            ' ==============================================================================
            ' CLOSE FORM
            ' ==============================================================================
            Me.Close()

        Else

            ' ==============================================================================
            ' NOTIFY USER THAT NOTHING IS SELECTED
            ' ==============================================================================
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)

        End If

    End Sub

    ''' <summary>
    ''' Closing still raises MainForm_FormClosing, so the current option values are saved even when
    ''' nothing is drawn.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        ' ==============================================================================
        ' CLOSE FORM
        ' ==============================================================================
        Me.Close()

    End Sub

    ''' <summary>
    ''' Accept and Cancel both end with Me.Close, so this runs on every exit path and stores the
    ''' checkbox states and the raw text of DrwLay and DrwRad.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' ==============================================================================
        ' SAVE PARAMETER IN REGISTRY
        ' ==============================================================================
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwCir", DrwCir.Checked)
        ' DrwCir and DrwSol are saved separately, and Accept_Click checks DrwCir first, so it wins
        ' when both are checked.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwSol", DrwSol.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwLay", DrwLay.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwRad", DrwRad.Text)

    End Sub

    ''' <summary>
    ''' Applies theme and title, restores saved options, lists boreholes found in the drawing and
    ''' ends with every entry selected.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' ==============================================================================
        ' SET DARK MODE FORM
        ' ==============================================================================
        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        ' ==============================================================================
        ' DETERMINE IF SOFTWARE IS IN DEBUG MODE - NOT COMPILED
        ' ==============================================================================
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' ==============================================================================
        ' DEFINE PARAMETER DEFAULT VALUES
        ' ==============================================================================
        DrwCir.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwCir", True)
        ' These defaults (circle mode on, solid mode off, layer "Cylinders", radius "25.0") apply
        ' only when no stored registry value exists.
        DrwSol.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwSol", False)
        DrwLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwLay", "Cylinders")
        ' Kept as text; Accept_Click converts it into DrwRad.Tag before any entity is drawn.
        DrwRad.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwRad", "25.0")

        ' ==============================================================================
        ' SET UP A TRANSACTION TO OPEN XREFS FOR READ
        ' ==============================================================================
        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction

            ' ==============================================================================
            ' GET CORES IN DRAWING
            ' ==============================================================================
            WrkDic = GeoBoreSupport.CoresInDrawing()

            ' ==============================================================================
            ' CHECK IS CORE COUNT
            ' ==============================================================================
            If WrkDic.Count > 0 Then

                ' ==============================================================================
                ' UPDATE FORM LIST
                ' ==============================================================================
                For Each Item As KeyValuePair(Of String, ObjectId) In WrkDic
                    ' Only the key text is shown; the matching ObjectId stays in WrkDic for
                    ' Accept_Click to look up.
                    CorLst.Items.Add(Item.Key)
                Next

                ' ==============================================================================
                ' SET LIST TO BE SORTED
                ' ==============================================================================
                CorLst.Sorted = True

            End If

            ' ==============================================================================
            ' CLOSE TRANSACTION
            ' ==============================================================================
            Tx.Commit()

        End Using

        ' ==============================================================================
        ' SELECT ALL 
        ' ==============================================================================
        Call SelAll_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Also called directly from MainForm_Load with Nothing arguments, so it relies on neither
    ''' sender nor e; on an empty list the loop does nothing.
    ''' </summary>
    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click

        ' ==============================================================================
        ' LOOP THROUGH LIST AND CHECK ALL
        ' ==============================================================================
        For Item As Integer = 0 To CorLst.Items.Count - 1

            ' Selects by index, so it works whether or not the list has been sorted.
            CorLst.SetSelected(Item, True)

        Next

    End Sub

    ''' <summary>
    ''' Clears every selection by index; Accept_Click then finds nothing selected and shows its
    ''' message box.
    ''' </summary>
    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click

        ' ==============================================================================
        ' LOOP THROUGH LIST AND UNCHECK ALL
        ' ==============================================================================
        For Item As Integer = 0 To CorLst.Items.Count - 1

            ' Deselects by index across the whole list, matching SelAll_Click in reverse.
            CorLst.SetSelected(Item, False)

        Next


    End Sub

    ''' <summary>
    ''' Hides the dialog for an on-screen pick, then adds matching boreholes to the current
    ''' selection without clearing what was already selected; the form is shown again whether or not
    ''' the pick succeeds.
    ''' </summary>
    Private Sub SelDwg_Click(sender As Object, e As EventArgs) Handles SelDwg.Click

        ' ==============================================================================
        ' SET FORM AS INVISIBLE
        ' ==============================================================================
        FormHide(ActEdt, Me, False)

        ' ==============================================================================
        ' SET UP VARIABLES
        ' ==============================================================================
        Dim SelTyp As New List(Of TypedValue)

        ' ==============================================================================
        ' PRINT PROCESSING MESSAGE
        ' ==============================================================================
        EchoString(ActEdt, "DS> Select Boreholes Process ...", True)

        ' ==============================================================================
        ' CREATE SELECTION FILTER OBJECT FOR XREFS
        ' ==============================================================================
        SelTyp.Add(New TypedValue(DxfCode.Start, "INSERT"))
        ' Limits the pick to block references (INSERT) that carry extended data registered under
        ' GeoDatNam, the same data Accept_Click's boreholes are identified by.
        SelTyp.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, GeoBoreSupport.GeoDatNam))

        ' ==============================================================================
        ' CREATE SELECTION FILTER OBJECT
        ' ==============================================================================
        Dim SelFil As New SelectionFilter(SelTyp.ToArray)

        ' ==============================================================================
        ' SELECT XREFS
        ' ==============================================================================
        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(SelFil)

        ' ==============================================================================
        ' CHECK SELECTION RESULT STATUS IF ANY OBJECTS SELECTED: 5100 - PROMPTSTATUS.OK
        ' ==============================================================================
        If SelRes.Status = PromptStatus.OK Then

            ' ==============================================================================
            ' CONVERT OBJECT SELECTION SET TO OBJECTID ARRAY
            ' ==============================================================================
            Dim SelLst As New List(Of ObjectId)(SelRes.Value.GetObjectIds)

            ' ==============================================================================
            ' SET UP TRANSACTION
            ' ==============================================================================
            Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction

                ' ==============================================================================
                ' LOOP THROUGH OBJECT ID'S
                ' ==============================================================================
                For Each Item As ObjectId In SelLst

                    ' ==============================================================================
                    ' GET XREF FILENAME AND ADD TO LIST
                    ' ==============================================================================
                    Dim XrfRef As BlockReference = Item.GetObject(OpenMode.ForRead)
                    ' In the array from GetXDataForApplication, entry 0 is the application name,
                    ' so index 1 is the first value stored by that application.
                    Dim XrfBuf As Array = XrfRef.GetXDataForApplication(GeoBoreSupport.GeoDatNam).AsArray
                    ' SplitLast reduces that value on the "¦" separator to the text compared
                    ' against list entries.
                    Dim XrfStr As String = GenStrings.SplitLast(CType(XrfBuf(1), TypedValue).Value.ToString, "¦")

                    ' ==============================================================================
                    ' MATCH IN LIST AND CHECK 
                    ' ==============================================================================
                    For Item2 As Integer = 0 To CorLst.Items.Count - 1

                        ' The comparison uses the uppercased picked text, so only list entries
                        ' stored in uppercase can match; an entry that differs only in case is
                        ' never selected.
                        If CorLst.Items(Item2) = XrfStr.ToUpper Then
                            ' Only selects and never deselects; several picked blocks resolving to
                            ' the same text just select the same entry again.
                            CorLst.SetSelected(Item2, True)
                        End If

                    Next

                Next

                ' ==============================================================================
                ' CLOSE TRANSACTION
                ' ==============================================================================
                Tx.Commit()

            End Using

        End If

        ' ==============================================================================
        ' SET FORM AS VISIBLE
        ' ==============================================================================
        FormShow(ActEdt, Me, False)

    End Sub

    ''' <summary>
    ''' Opens help with ObjKey as the topic key, the same key used for this dialog's registry
    ''' settings.
    ''' </summary>
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ' ==========================================================================
        ' DISPLAY HELP
        ' ==========================================================================
        ShowHelp(ActEdt, ObjKey)

    End Sub

End Class
