' Collects helpers for the drawing editor in one module: reading the active document and its
' system variables, opening, closing, saving and attaching drawings, reading a drawing file's
' header bytes for its version, thumbnail and summary properties, drawing temporary on-screen
' markers, searching support folders, running commands and Lisp, and converting between coordinate
' systems. Many functions take an Editor argument but act on whichever document is active through
' ActEdt, ActDoc or Application. Module-level fields hold shared state: the transient markers in
' MrkCol, the drag base point in NewLoc, the progress meter in AcdPrg, the help file name in
' HlpFil, and the transaction in UseTrn and NewTrn. Several of these need calls in a fixed order,
' such as TransPush, TransCommit, TransPop or ProgressInit, ProgressBump, ProgressStop. Helpers
' that open objects through ObjectId.GetObject need a transaction that is already open.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Text

Imports TorneTix.DotNetSupp

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Public Module SupExtEditor

#Region " Old PostThreadAPI "

    ''' <summary>
    ''' One label found by VisibleLabels: the position used for it, its text, and the id of the
    ''' object that carries the text, which is an attribute, an MText or the multileader itself.
    ''' </summary>
    Public Structure PntLabType

        Dim PntLoc As Geometry.Point3d
        Dim LabStr As String
        Dim LabOid As ObjectId

    End Structure

    ''' <summary>
    ''' ProductType here always returns AutoCAD, so only the first branch in ImageFormats that tests
    ''' this value can ever match.
    ''' </summary>
    Public Enum ProductEnum

        AutoCAD = 1
        BricsCAD = 2
        IntelliCAD = 3

    End Enum

#End Region

    Private UsrInt As EditorUserInteraction
    ''' <summary>
    ''' Holds the single progress meter shared by ProgressInit, ProgressBump and ProgressStop, so
    ''' only one meter can run at a time; ProgressBump fails when no ProgressInit came before it.
    ''' </summary>
    Private AcdPrg As ProgressMeter

    ''' <summary>
    ''' Native redraw entry point used by Redraw, which passes its name array and mode on unchanged.
    ''' </summary>
    <DllImport("accore.dll", CallingConvention:=CallingConvention.Cdecl)>
    Private Function acedRedraw(ByVal name As Long(), ByVal mode As Integer) As Integer
    End Function

    ' Run through the host's managed Editor.Command (the host's native library is not at hand): RTNORM, or RTERROR when the
    ' host refuses the command.
    Private Function acedCmdS(ByVal BufPtr As IntPtr) As Integer
        ' Rebuilds a ResultBuffer from the pointer with automatic deletion turned off, so the
        ' caller's buffer keeps ownership. It keeps only each TypedValue's Value and passes the
        ' values in order to Editor.Command. A runtime exception from the host becomes the error
        ' code and does not propagate.
        Try
            ActEdt.Command(ResultBuffer.Create(BufPtr, False).AsArray.Select(Function(TypVal) TypVal.Value).ToArray)
            Return ManagedTrans.RtNorm
        Catch CmdExc As Autodesk.AutoCAD.Runtime.Exception
            Return ManagedTrans.RtError
        End Try
    End Function

    <DllImport("accore.dll", CallingConvention:=CallingConvention.Cdecl)>
    Private Function acedInvoke(ByVal args As IntPtr, ByRef result As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Native entry point used by SetCommandHelp to link a command name to a help file and topic.
    ''' </summary>
    <DllImport("accore.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.Cdecl)>
    Private Function acedSetFunHelp(ByVal functionName As String, ByVal helpFile As String, ByVal helpTopic As String, ByVal cmd As Integer) As Integer
    End Function

    ' Computed in managed code (ManagedTrans), as the host's native library is not at hand.
    Private Function acedTrans(ByVal point As Double(), ByVal fromRb As IntPtr, ByVal toRb As IntPtr, ByVal disp As Integer, ByVal result As Double()) As Integer
        ' The result array is filled in place, so callers may pass the same array as input and
        ' output, as TransPaperToModel does.
        Return ManagedTrans.Trans(point, fromRb, toRb, disp, result)
    End Function

#Region " Editor Properties "

    ''' <summary>
    ''' Every helper below that calls ActEdt reads the document that is active at the time of the
    ''' call, not the Editor passed in as an argument.
    ''' </summary>
    Public Function ActEdt() As Editor

        Return Application.DocumentManager.MdiActiveDocument.Editor

    End Function

    Public Function ActDoc() As Document

        Return Application.DocumentManager.MdiActiveDocument

    End Function

    ''' <summary>
    ''' Returns the same value as DwgGuid, the fingerprint GUID string of the active drawing's
    ''' database.
    ''' </summary>
    Public Function ActSig() As String

        Return Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid

    End Function

    ''' <summary>
    ''' Opens the record for write through ObjectId.GetObject, which works inside the top
    ''' transaction, so a transaction must already be open, either the caller's own or one from
    ''' TransPush.
    ''' </summary>
    Public Function ActMod() As BlockTableRecord

        Return SymbolUtilityServices.GetBlockModelSpaceId(ActDbs).GetObject(OpenMode.ForWrite)

    End Function

    ''' <summary>
    ''' The current space is model space or the active paper-space layout, whichever is current;
    ''' this needs an open transaction, as ActMod does.
    ''' </summary>
    Public Function ActSpc() As BlockTableRecord

        Return ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite)

    End Function

    ''' <summary>
    ''' Returns Nothing when no transaction is open. DragCopy calls AddNewlyCreatedDBObject on this
    ''' result, so it needs a transaction started beforehand.
    ''' </summary>
    Public Function ActTrn() As Transaction

        Return Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction

    End Function

    ''' <summary>
    ''' CECOLOR is returned as text, such as a name or number, and SupExtColor.String2Index converts
    ''' that text into the index that is returned.
    ''' </summary>
    Public Function ActiveColor() As Long

        Return SupExtColor.String2Index(CStr(Application.GetSystemVariable("CECOLOR")))

    End Function

    Public Function ActiveLayer() As String

        Return CStr(Application.GetSystemVariable("CLAYER"))

    End Function

    Public Function PapSpc() As BlockTableRecord

        Return SymbolUtilityServices.GetBlockPaperSpaceId(ActDbs).GetObject(OpenMode.ForWrite)

    End Function

#End Region

#Region " Documents "

    ''' <summary>
    ''' Compares each open document's full Name with DwgNam without regard to case, so DwgNam must
    ''' be written the same way as the stored path. The first match becomes active; when nothing
    ''' matches, the function returns False and leaves the active document unchanged.
    ''' </summary>
    Public Function Activate(ByVal CurEdt As Editor, ByVal DwgNam As String) As Boolean

        Dim IsGud As Boolean = False
        Dim AllDwg As DocumentCollection = Application.DocumentManager

        For Each TmpDoc As Document In AllDwg
            If TmpDoc.Name.ToUpper = DwgNam.ToUpper Then
                Application.DocumentManager.MdiActiveDocument = TmpDoc
                IsGud = True
                Exit For
            End If
        Next TmpDoc

        Activate = IsGud

    End Function

    ''' <summary>
    ''' The xref block is named after the file without folder or extension, so "C:\Jobs\Site.dwg" is
    ''' attached as block "Site" and inserted at the origin of the current space.
    ''' </summary>
    Public Function Attach(ByVal CurEdt As Editor, ByVal DwgNam As String) As Boolean

        Dim IsGud As Boolean = False
        Dim FulNam As String = DwgNam
        Dim BlkNam As String = IO.Path.GetFileNameWithoutExtension(DwgNam)

        Dim ActDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using RefTrn As Transaction = ActDwg.TransactionManager.StartTransaction

            Try

                ' Step 2: Attach an external reference to a file.

                Dim ModBlk As BlockTableRecord = RefTrn.GetObject(ActDwg.CurrentSpaceId, OpenMode.ForWrite)

                ' Step 3:  Insert the external reference into the database of Your Project

                ' Add an Insert for the Xref
                Dim NewRef As New Autodesk.AutoCAD.DatabaseServices.BlockReference(New Geometry.Point3d(0, 0, 0), ActDwg.AttachXref(FulNam, BlkNam))

                ' The reference must be appended to its owner before AddNewlyCreatedDBObject
                ' registers it with the transaction.
                ModBlk.AppendEntity(NewRef)
                RefTrn.AddNewlyCreatedDBObject(NewRef, True)

                IsGud = True

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

            ' The commit runs even after a caught exception, so any step that completed before the
            ' failure, such as the xref definition, stays in the drawing while the function still
            ' returns False.
            RefTrn.Commit()

        End Using

        Attach = IsGud

    End Function

    Public Function BlockSpace(ByVal CurEdt As Editor) As String

        Dim BlkNam As String = ""
        ' Returns the name of the block being edited only when the block editor is open; otherwise
        ' it returns an empty string.
        If Internal.Utils.IsInBlockEditor Then BlkNam = Internal.AcAeUtilities.GetBlockName
        BlockSpace = BlkNam

    End Function

    Public Function BackColor(ByVal CurEdt As Editor) As System.Drawing.Color

        Dim RetClr As System.Drawing.Color = System.Drawing.Color.White

        ' The White starting value is always replaced by the model-space background from the
        ' display preferences, converted from an OLE color value.
        RetClr = System.Drawing.ColorTranslator.FromOle(Application.Preferences.Display.GraphicsWinModelBackgrndColor)

        BackColor = RetClr

    End Function

    Public Function BitDepth(ByVal CurEdt As Editor) As Short

        ' Pointer size in bytes times 8, so a 64-bit process gives 64 and a 32-bit process gives
        ' 32.
        BitDepth = CShort(Marshal.SizeOf(GetType(System.IntPtr)) * 8)

    End Function

    Public Function Caption(ByVal CurEdt As Editor) As String

        Caption = Application.MainWindow.Text

    End Function

    Public Function Center(ByVal CurEdt As Editor) As Geometry.Point3d

        Center = DirectCast(Application.GetSystemVariable("VIEWCTR"), Geometry.Point3d)

    End Function

    Public Function ComAppString(ByVal CurEdt As Editor) As String

        ' Builds the COM ProgID from the host's major version: major 24 gives
        ' "AutoCAD.Application.24". Save and SaveAll use this string to find the running
        ' application.
        ComAppString = "AutoCAD.Application." + Application.Version.Major.ToString.Trim

    End Function

    Public Function CurrExtents(ByVal CurEdt As Editor) As Extents3d

        ' The extents start with the first corner as both minimum and maximum, so AddPoint grows
        ' from a real window corner and never from a default box.
        Dim WinPts As List(Of Geometry.Point3d) = CurrWindow(ActEdt)
        Dim CurExt As New Extents3d(WinPts(0), WinPts(0))

        For Each WinPnt As Geometry.Point3d In WinPts
            CurExt.AddPoint(WinPnt)
        Next WinPnt

        CurrExtents = CurExt

    End Function

    Public Function CurrWindow(ByVal CurEdt As Editor) As List(Of Geometry.Point3d)

        Dim ScrPnts As New List(Of Geometry.Point3d)
        Dim p0 As Geometry.Point3d = CType(Application.GetSystemVariable("VIEWCTR"), Geometry.Point3d)
        Dim h As Double = CDbl(Application.GetSystemVariable("VIEWSIZE"))
        Dim s As Geometry.Point2d = CType(Application.GetSystemVariable("SCREENSIZE"), Geometry.Point2d)
        ' Window width comes from VIEWSIZE, the view height in drawing units, scaled by the
        ' screen's aspect ratio. VIEWSIZE 100 on a 1600 by 800 pixel view gives w = 200.
        Dim w As Double = h * (s.X / s.Y)

        ' The corners are added in this order: lower-left, upper-left, upper-right, lower-right,
        ' all at Z 0. With center (50,50), h 100 and w 200, the first corner is (-50,0).
        ScrPnts.Add(New Geometry.Point3d(p0.X - w * 0.5, p0.Y - h * 0.5, 0))
        ScrPnts.Add(New Geometry.Point3d(p0.X - w * 0.5, p0.Y + h * 0.5, 0))
        ScrPnts.Add(New Geometry.Point3d(p0.X + w * 0.5, p0.Y + h * 0.5, 0))
        ScrPnts.Add(New Geometry.Point3d(p0.X + w * 0.5, p0.Y - h * 0.5, 0))

        CurrWindow = ScrPnts

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function DarkTheme(ByVal CurEdt As Editor) As Boolean

        Dim IsDrk As Boolean = False

        ' Versions that GenSystem.ToSingle reports as 20.1 or later read COLORTHEME, where 0 means
        ' dark. Older versions decide from the brightness of the model background.
        If GenSystem.ToSingle(Application.Version) >= 20.1 Then

            IsDrk = IIf(Application.GetSystemVariable("COLORTHEME") = 0, True, False)

        Else

            ' --- Defines the Luminosity of the Main Window
            Dim BckClr As System.Drawing.Color = BackColor(ActEdt)
            Dim SumRGB As Integer = CInt(BckClr.R) + BckClr.G + BckClr.B
            ' The background counts as dark when R+G+B is below 192. For example RGB(33,40,48)
            ' sums to 121 and counts as dark, and RGB(64,64,64) sums to 192 and does not.
            IsDrk = IIf(SumRGB < 192, True, False)

        End If

        DarkTheme = IsDrk

    End Function

    Public Function DocumentCount(ByVal CurEdt As Editor) As Integer

        DocumentCount = Application.DocumentManager.Count

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Decimals(ByVal CurEdt As Editor) As Integer

        Decimals = CInt(Application.GetSystemVariable("LUPREC"))

    End Function

    Public Function Documents(ByVal CurEdt As Editor) As List(Of String)

        Dim DwgFls As New List(Of String)
        Dim AllDwg As DocumentCollection = Application.DocumentManager

        For Each TmpDoc As Document In AllDwg
            DwgFls.Add(TmpDoc.Name)
        Next TmpDoc

        Documents = DwgFls

    End Function

    Public Function DragCopy(ByVal CurEdt As Editor, ByVal SelSet As SelectionSet, ByVal BasPnt As Geometry.Point3d) As List(Of ObjectId)

        Dim NewOids As New List(Of ObjectId)

        ' NewLoc must hold the base point before Drag starts, because DragMoveCallback measures
        ' every preview displacement from it.
        NewLoc = BasPnt

        Dim PPR As PromptPointResult = ActEdt.Drag(SelSet, vbLf + "DS> Copy Location: ", AddressOf DragMoveCallback)

        If PPR.Status = PromptStatus.OK Then

            ' The copies are moved by the vector from the base point to the picked point. Picking
            ' (15,5) with base (10,0) moves each clone by (5,5).
            Dim MovMtx As Geometry.Matrix3d = Geometry.Matrix3d.Displacement(NewLoc.GetVectorTo(PPR.Value))
            For Each TmpOid As ObjectId In SelSet.GetObjectIds
                Dim TmpEnt As Entity = TmpOid.GetObject(OpenMode.ForRead)
                Dim CopEnt As Entity = CType(TmpEnt.Clone, Entity)
                ' Each clone is added to the current space and registered with the top transaction
                ' before it is moved, so a transaction must be open. When the prompt is cancelled,
                ' the result is an empty list.
                ActSpc.AppendEntity(CopEnt)
                ActTrn.AddNewlyCreatedDBObject(CopEnt, True)
                CopEnt.TransformBy(MovMtx)
                NewOids.Add(CopEnt.ObjectId)
            Next TmpOid

        End If

        DragCopy = NewOids

    End Function

    Public Function DragMove(ByVal CurEdt As Editor, ByVal SelSet As SelectionSet, ByVal BasPnt As Geometry.Point3d) As Boolean

        Dim IsGud As Boolean = False

        NewLoc = BasPnt

        Dim PPR As PromptPointResult = ActEdt.Drag(SelSet, vbLf + "DS> New Location: ", AddressOf DragMoveCallback)
        If PPR.Status = PromptStatus.OK Then

            ' The originals are opened for write in the top transaction and each one is moved by
            ' the vector from BasPnt to the picked point. The function returns False only when the
            ' drag prompt is not OK.
            Dim DspVec As Geometry.Vector3d = BasPnt.GetVectorTo(PPR.Value)
            For Each TmpOid As ObjectId In SelSet.GetObjectIds
                Dim TmpEnt As Entity = TmpOid.GetObject(OpenMode.ForWrite)
                TmpEnt.TransformBy(Geometry.Matrix3d.Displacement(DspVec))
            Next TmpOid
            IsGud = True

        End If

        DragMove = IsGud

    End Function

    ''' <summary>
    ''' Base point shared by DragCopy, DragMove and DragMoveCallback. Each drag resets it before
    ''' prompting.
    ''' </summary>
    Private NewLoc As Geometry.Point3d = Geometry.Point3d.Origin

    ''' <summary>
    ''' Called for every cursor sample during Drag. It returns NoChange while the cursor is on the
    ''' base point, so no preview transform is applied; otherwise it sets a displacement from the
    ''' base point to the cursor.
    ''' </summary>
    Private Function DragMoveCallback(ByVal TmpPnt As Geometry.Point3d, ByRef TmpMat As Geometry.Matrix3d) As SamplerStatus

        If NewLoc = TmpPnt Then

            Return SamplerStatus.NoChange

        Else

            TmpMat = Geometry.Matrix3d.Displacement(NewLoc.GetVectorTo(TmpPnt))
            Return SamplerStatus.OK

        End If

    End Function

#End Region

#Region " Graphics Display "

    ''' <summary>
    ''' Every transient marker drawn by the Draw helpers is kept here, so DrawClear can erase and
    ''' dispose them later. Markers stay on screen until DrawClear runs.
    ''' </summary>
    Private MrkCol As New DBObjectCollection

    ''' <summary>
    ''' Registers the entity as a transient in the main drawing mode with an empty viewport list,
    ''' and keeps it in MrkCol. The entity is never added to the database.
    ''' </summary>
    Public Sub DrawAdd(ByVal CurEdt As Editor, ByRef DrwEnt As Entity)

        MrkCol.Add(DrwEnt)
        GraphicsInterface.TransientManager.CurrentTransientManager.AddTransient(DrwEnt, GraphicsInterface.TransientDrawingMode.Main, 0, New Geometry.IntegerCollection)

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub DrawArrow(ByVal CurEdt As Editor, ByVal MrkPnt As Geometry.Point3d, ByVal ForAzi As Double, ByVal NumPix As Integer)

        Dim ArwPnts As New List(Of Geometry.Point3d)
        ' Sizes are given in screen pixels and turned into drawing units by PixelUnits, so the
        ' arrow looks the same size at any zoom. The tip lies one unit out from MrkPnt along the
        ' azimuth.
        Dim unt As Double = PixelUnits(NumPix)

        ArwPnts.Add(PointPolar(MrkPnt, ForAzi, unt * 1.0))
        ArwPnts.Add(PointLeft(ArwPnts(0), MrkPnt, unt * 1.5, unt * 0.5))
        ArwPnts.Add(PointRight(ArwPnts(0), MrkPnt, unt * 1.5, unt * 0.5))

        ' Repeating the first point as the fourth corner makes the four-point Solid fill a
        ' triangle.
        Dim ArwSol As New Solid(ArwPnts(0), ArwPnts(1), ArwPnts(2), ArwPnts(0))
        ArwSol.ColorIndex = 4
        DrawAdd(ActEdt, CType(ArwSol, Entity))

        Dim PrjPln As New Polyline()
        PrjPln.ColorIndex = 7
        For i As Integer = 0 To ArwPnts.Count - 1
            ' A white closed outline is drawn over the filled arrow, using the same three points
            ' flattened to 2D.
            PrjPln.AddVertexAt(i, SupExtPoint3d.To2D(ArwPnts(i)), 0.0, 0.0, 0.0)
        Next i
        PrjPln.Closed = True
        DrawAdd(ActEdt, CType(PrjPln, Entity))

    End Sub

    Public Sub DrawCircle(ByVal CurEdt As Editor, ByVal CenPnt As Geometry.Point3d, ByVal RadDis As Double, Optional ByVal DrwCol As Integer = 7)

        Dim NewCrl As New Circle(CenPnt, New Geometry.Vector3d(0, 0, 1), RadDis)

        NewCrl.ColorIndex = DrwCol
        DrawAdd(ActEdt, CType(NewCrl, Entity))

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub DrawClear(ByVal CurEdt As Editor)

        ' Each marker is erased from the transient manager before it is disposed. The collection
        ' is then disposed and replaced, so DrawCount returns 0 afterwards; when nothing is
        ' stored, nothing happens.
        If MrkCol.Count > 0 Then

            For Each TmpDbo As DBObject In MrkCol
                GraphicsInterface.TransientManager.CurrentTransientManager.EraseTransient(TmpDbo, New Geometry.IntegerCollection)
                TmpDbo.Dispose()
            Next TmpDbo
            MrkCol.Dispose()
            MrkCol = New DBObjectCollection

        End If

    End Sub

    Public Function DrawCount(ByVal CurEdt As Editor) As Integer

        DrawCount = MrkCol.Count

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub DrawDot(ByVal CurEdt As Editor, ByVal MrkPnt As Geometry.Point3d, ByVal NumPix As Integer)

        ' Two vertices 0.5 units apart, each with bulge 1, make two half circles that close into a
        ' circle of radius 0.25u. A width of 0.5u spreads that line from radius 0 to 0.5u, which
        ' gives a filled disc at the marker's elevation.
        Dim unt As Double = PixelUnits(NumPix)
        Dim BlkPln As New Polyline()

        BlkPln.ColorIndex = 4
        BlkPln.AddVertexAt(0, New Geometry.Point2d(MrkPnt.X - (unt * 0.25), MrkPnt.Y), 1.0, unt * 0.5, unt * 0.5)
        BlkPln.AddVertexAt(1, New Geometry.Point2d(MrkPnt.X + (unt * 0.25), MrkPnt.Y), 1.0, unt * 0.5, unt * 0.5)
        BlkPln.Elevation = MrkPnt.Z
        BlkPln.Closed = True
        DrawAdd(ActEdt, CType(BlkPln, Entity))

        ' A white circle with the same radius as the disc outlines it.
        Dim BlkCrl As New Circle(MrkPnt, New Geometry.Vector3d(0, 0, 1), unt * 0.5)
        BlkCrl.ColorIndex = 7
        DrawAdd(ActEdt, CType(BlkCrl, Entity))

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub DrawLine(ByVal CurEdt As Editor, ByVal BegPnt As Geometry.Point3d, ByVal EndPnt As Geometry.Point3d, Optional ByVal DrwCol As Integer = 7)

        Dim NewLin As New Line(BegPnt, EndPnt)

        NewLin.ColorIndex = DrwCol
        DrawAdd(ActEdt, CType(NewLin, Entity))

    End Sub

    Public Sub DrawLines(ByVal CurEdt As Editor, ByVal PntLst As List(Of Geometry.Point3d), Optional ByVal DrwCol As Integer = 7)

        ' Joins each point to the one before it, so n points give n-1 lines and a list of fewer
        ' than two points draws nothing.
        For LinNum As Integer = 0 To PntLst.Count - 1
            If LinNum > 0 Then
                Dim NewLin As New Line(PntLst(LinNum - 1), PntLst(LinNum + 0))
                NewLin.ColorIndex = DrwCol
                DrawAdd(ActEdt, CType(NewLin, Entity))
            End If
        Next LinNum

    End Sub

    Public Sub DrawPlus(ByVal CurEdt As Editor, ByVal MrkPnt As Geometry.Point3d, ByVal NumPix As Integer)

        Dim MrkUnt As Double = PixelUnits(NumPix)
        Dim NewLin As New Line

        ' Each arm is one pixel-based unit long and centered on MrkPnt. Z is fixed at 0 whatever
        ' the marker's elevation.
        NewLin.StartPoint = New Geometry.Point3d(MrkPnt.X - (MrkUnt * 0.5), MrkPnt.Y, 0)
        NewLin.EndPoint = New Geometry.Point3d(MrkPnt.X + (MrkUnt * 0.5), MrkPnt.Y, 0)

        NewLin.ColorIndex = 4
        DrawAdd(ActEdt, CType(NewLin, Entity))

        NewLin = New Line
        NewLin.StartPoint = New Geometry.Point3d(MrkPnt.X, MrkPnt.Y - (MrkUnt * 0.5), 0)
        NewLin.EndPoint = New Geometry.Point3d(MrkPnt.X, MrkPnt.Y + (MrkUnt * 0.5), 0)

        NewLin.ColorIndex = 4
        DrawAdd(ActEdt, CType(NewLin, Entity))

    End Sub

    Public Sub DrawPointer(ByVal CurEdt As Editor, ByVal MrkPnt As Geometry.Point3d, ByVal ForAzi As Double, ByVal NumPix As Integer)

        ' Builds a filled disc like DrawDot but at elevation 0, followed by a direction triangle
        ' whose tip lies two units out along ForAzi.
        Dim unt As Double = PixelUnits(NumPix)
        Dim BlkPln As New Polyline()

        BlkPln.ColorIndex = 4
        BlkPln.AddVertexAt(0, New Geometry.Point2d(MrkPnt.X - (unt * 0.25), MrkPnt.Y), 1.0, unt * 0.5, unt * 0.5)
        BlkPln.AddVertexAt(1, New Geometry.Point2d(MrkPnt.X + (unt * 0.25), MrkPnt.Y), 1.0, unt * 0.5, unt * 0.5)
        BlkPln.Closed = True
        DrawAdd(ActEdt, CType(BlkPln, Entity))

        Dim DirPnts As New List(Of Geometry.Point3d)
        DirPnts.Add(PointPolar(MrkPnt, ForAzi, unt * 2))
        DirPnts.Add(PointLeft(DirPnts(0), MrkPnt, unt * 1.95, unt * 0.5))
        DirPnts.Add(PointRight(DirPnts(0), MrkPnt, unt * 1.95, unt * 0.5))

        Dim DirSol As New Solid(DirPnts(0), DirPnts(1), DirPnts(2), DirPnts(0))
        DirSol.ColorIndex = 4
        DrawAdd(ActEdt, CType(DirSol, Entity))

        ' Azimuth2Math converts the azimuths 270 and 90 degrees beyond ForAzi into the angles that
        ' bound the half-circle outline around the disc.
        Dim HdgDeg As Double = Azimuth2Math(ForAzi + 270)
        Dim TalDeg As Double = Azimuth2Math(ForAzi + 90)

        Dim CrvArc As New Arc(MrkPnt, New Geometry.Vector3d(0, 0, 1), unt * 0.5, HdgDeg, TalDeg)
        CrvArc.ColorIndex = 7
        DrawAdd(ActEdt, CType(CrvArc, Entity))

        ' Outline order: arc start, then the three triangle points, then arc end. This joins the
        ' arc's open ends to the tip of the triangle.
        Dim SltPln As New Polyline(3)
        SltPln.AddVertexAt(0, SupExtPoint3d.To2D(CrvArc.StartPoint), 0.0, 0.0, 0.0)
        SltPln.AddVertexAt(1, SupExtPoint3d.To2D(DirPnts(2)), 0.0, 0.0, 0.0)
        SltPln.AddVertexAt(2, SupExtPoint3d.To2D(DirPnts(0)), 0.0, 0.0, 0.0)
        SltPln.AddVertexAt(3, SupExtPoint3d.To2D(DirPnts(1)), 0.0, 0.0, 0.0)
        SltPln.AddVertexAt(4, SupExtPoint3d.To2D(CrvArc.EndPoint), 0.0, 0.0, 0.0)

        SltPln.ColorIndex = 7
        DrawAdd(ActEdt, CType(SltPln, Entity))

        ' A circle of radius 0.01 units marks the exact center point.
        Dim Crcl1 As New Circle(MrkPnt, New Geometry.Vector3d(0, 0, 1), unt * 0.01)
        Crcl1.ColorIndex = 7
        DrawAdd(ActEdt, CType(Crcl1, Entity))

    End Sub

    Public Sub DrawRectangle(ByVal CurEdt As Editor, ByVal CorOne As Geometry.Point3d, ByVal CorTwo As Geometry.Point3d, Optional ByVal DrwCol As Integer = 7)

        Dim NewPly As New Polyline(4)

        ' Every vertex is inserted at index 0, so the final order is the reverse of the calls:
        ' (CorTwo.X,CorOne.Y), CorTwo, (CorOne.X,CorTwo.Y), CorOne. Any two opposite corners work.
        NewPly.AddVertexAt(0, SupExtPoint3d.To2D(CorOne), 0.0, 0.0, 0.0)
        NewPly.AddVertexAt(0, New Geometry.Point2d(CorOne.X, CorTwo.Y), 0.0, 0.0, 0.0)
        NewPly.AddVertexAt(0, SupExtPoint3d.To2D(CorTwo), 0.0, 0.0, 0.0)
        NewPly.AddVertexAt(0, New Geometry.Point2d(CorTwo.X, CorOne.Y), 0.0, 0.0, 0.0)

        NewPly.ColorIndex = DrwCol
        NewPly.Closed = True
        DrawAdd(ActEdt, CType(NewPly, Entity))

    End Sub

    Public Sub DrawSegments(ByVal CurEdt As Editor, ByVal SegLst As List(Of Segment), Optional ByVal DrwCol As Integer = 7)

        For Each TmpSeg As Segment In SegLst
            Dim NewLin As New Line(TmpSeg.BegPnt, TmpSeg.EndPnt)
            NewLin.ColorIndex = DrwCol
            DrawAdd(ActEdt, CType(NewLin, Entity))
        Next TmpSeg

    End Sub

    Public Sub DrawSquare(ByVal CurEdt As Editor, ByVal MrkPnt As Geometry.Point3d, ByVal NumPix As Integer)

        Dim unt As Double = PixelUnits(NumPix)
        Dim SlpPnts As New List(Of Geometry.Point3d)

        SlpPnts.Add(New Geometry.Point3d(MrkPnt.X - (unt * 0.5), MrkPnt.Y - (unt * 0.5), 0))
        SlpPnts.Add(New Geometry.Point3d(MrkPnt.X - (unt * 0.5), MrkPnt.Y + (unt * 0.5), 0))
        SlpPnts.Add(New Geometry.Point3d(MrkPnt.X + (unt * 0.5), MrkPnt.Y + (unt * 0.5), 0))
        SlpPnts.Add(New Geometry.Point3d(MrkPnt.X + (unt * 0.5), MrkPnt.Y - (unt * 0.5), 0))

        ' A Solid fills its third and fourth points in crossed order, so the corners are passed as
        ' 0,1,3,2 to fill the square without a bow-tie.
        Dim BkgSol As New Solid(SlpPnts(0), SlpPnts(1), SlpPnts(3), SlpPnts(2))
        BkgSol.ColorIndex = 4
        DrawAdd(ActEdt, CType(BkgSol, Entity))

        Dim BkgPln As New Polyline()
        BkgPln.ColorIndex = 7
        For LpgInx As Integer = 0 To SlpPnts.Count - 1
            BkgPln.AddVertexAt(LpgInx, SupExtPoint3d.To2D(SlpPnts(LpgInx)), 0.0, 0.0, 0.0)
        Next LpgInx
        BkgPln.Closed = True
        DrawAdd(ActEdt, CType(BkgPln, Entity))

    End Sub

    Public Sub DrawText(ByVal CurEdt As Editor, ByVal InsPnt As Geometry.Point3d, ByVal TxtStr As String, ByVal TxtSiz As Double, ByVal RotAng As Double, Optional ByVal DrwCol As Integer = 7)

        Dim TxtEnt As New MText

        ' Database defaults are applied first, so the settings after them override the drawing's
        ' text defaults. The text is anchored at its middle center, on InsPnt.
        TxtEnt.SetDatabaseDefaults()
        TxtEnt.Attachment = AttachmentPoint.MiddleCenter
        TxtEnt.ColorIndex = DrwCol
        TxtEnt.TextHeight = TxtSiz
        TxtEnt.Location = InsPnt
        TxtEnt.Rotation = RotAng
        SetContents(TxtEnt, TxtStr)
        ' The background mask takes the drawing's background color and reaches 1.1 times the text
        ' size, so the label stays readable over geometry.
        TxtEnt.BackgroundFill = True
        TxtEnt.BackgroundScaleFactor = 1.1
        TxtEnt.UseBackgroundColor = True
        DrawAdd(ActEdt, CType(TxtEnt, Entity))

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub DrawTriangle(ByVal CurEdt As Editor, ByVal MrkPnt As Geometry.Point3d, ByVal NumPix As Integer)

        Dim unt As Double = PixelUnits(NumPix)
        Dim BkgPnts As New List(Of Geometry.Point3d)

        ' The vertical offsets -0.333, +0.666 and -0.333 average to 0, so the triangle's centroid
        ' falls on MrkPnt.
        BkgPnts.Add(New Geometry.Point3d(MrkPnt.X - (unt * 0.583), MrkPnt.Y - (unt * 0.333), 0))
        BkgPnts.Add(New Geometry.Point3d(MrkPnt.X, MrkPnt.Y + (unt * 0.666), 0))
        BkgPnts.Add(New Geometry.Point3d(MrkPnt.X + (unt * 0.583), MrkPnt.Y - (unt * 0.333), 0))

        Dim BkgSol As New Solid(BkgPnts(0), BkgPnts(1), BkgPnts(2), BkgPnts(0))
        BkgSol.ColorIndex = 4
        DrawAdd(ActEdt, CType(BkgSol, Entity))

        Dim BkgPln As New Polyline()
        BkgPln.ColorIndex = 7
        For LpgInx As Integer = 0 To BkgPnts.Count - 1
            BkgPln.AddVertexAt(LpgInx, SupExtPoint3d.To2D(BkgPnts(LpgInx)), 0.0, 0.0, 0.0)
        Next LpgInx
        BkgPln.Closed = True
        DrawAdd(ActEdt, CType(BkgPln, Entity))

    End Sub

#End Region

#Region " Drawing Files "

    Public Function DwgBitmap(ByVal DwgFil As String, ByVal SclFac As Single) As Bitmap

        Dim RetBmp As Bitmap = Nothing

        Using TmpBmp As Bitmap = DwgThumbImage(DwgFil)
            If TmpBmp IsNot Nothing Then

                ' The thumbnail is disposed when the Using block ends, so a scale of 1 returns a
                ' clone rather than the thumbnail itself. The result is Nothing when the file has
                ' no readable thumbnail.
                If SclFac = 1 Then

                    RetBmp = CType(TmpBmp.Clone, Bitmap)

                Else

                    ' The scaled size is truncated toward the nearest integer by CInt, so a 180 by
                    ' 120 thumbnail at 0.5 becomes 90 by 60, drawn with bilinear interpolation.
                    RetBmp = New Bitmap(CInt(TmpBmp.Width * SclFac), CInt(TmpBmp.Height * SclFac))

                    Using GrfTmp As Graphics = Graphics.FromImage(RetBmp)
                        GrfTmp.InterpolationMode = InterpolationMode.HighQualityBilinear
                        GrfTmp.DrawImage(TmpBmp, New Rectangle(0, 0, RetBmp.Width, RetBmp.Height), 0, 0, TmpBmp.Width, TmpBmp.Height, GraphicsUnit.Pixel)
                    End Using

                End If

            End If
        End Using

        DwgBitmap = RetBmp

    End Function

    Public Function DwgClose(ByVal CurEdt As Editor, ByVal DwgNam As String, ByVal SavFil As Boolean) As Boolean

        Dim IsClo As Boolean = False

        Dim AllDwg As DocumentCollection = Application.DocumentManager

        For Each TmpDoc As Document In AllDwg
            ' Matches the full document name without regard to case and closes only the first
            ' match, saving it under its own name or discarding changes. The result is False when
            ' no open document matches.
            If TmpDoc.Name.ToUpper = DwgNam.ToUpper Then
                If SavFil Then
                    TmpDoc.CloseAndSave(TmpDoc.Name)
                Else
                    TmpDoc.CloseAndDiscard()
                End If
                IsClo = True
                Exit For
            End If
        Next TmpDoc

        DwgClose = IsClo

    End Function

    Public Function DwgInformation(ByVal DwgFil As String) As String

        Dim RetInf As String = ""
        ' The file time is turned into text in the current culture and split at spaces, so index 0
        ' is taken as the date and index 1 as the time; any later part, such as an AM/PM marker,
        ' is dropped.
        Dim FilDte() As String = FileDateTime(DwgFil).ToString.Split(New Char() {" "c}) ' Lint : Possible Use of Anonymous Array Issue

        RetInf += "Drawing: " + vbTab + DwgFil + vbCrLf
        RetInf += "Format: " + vbTab + DwgVersStr(DwgFil) + vbCrLf
        ' The size is shown in kilobytes with thousands separators, so 2,560,000 bytes appears as
        ' "2,500KB".
        RetInf += "File Size: " + vbTab + Format(FileLen(DwgFil) / 1024, "###,###,###") + "KB" + vbCrLf
        RetInf += "File Date: " + vbTab + FilDte(0) + vbCrLf
        RetInf += "File Time: " + vbTab + FilDte(1) + vbCrLf

        DwgInformation = RetInf

    End Function

    Public Function DwgOpen(ByVal CurEdt As Editor, ByVal DwgNam As String, Optional ByVal SetAct As Boolean = False) As Boolean

        Dim IsOpn As Boolean = False

        ' Opens through the COM documents collection as read-write (the False argument). The
        ' function returns True whenever Open does not throw.
        Dim OpnDoc As Object = Application.AcadApplication.Documents.Open(DwgNam, False)
        IsOpn = True

        If SetAct Then

            ' Activate matches the document Name against DwgNam, so the caller must pass the same
            ' path form that the opened document reports.
            Activate(ActEdt, DwgNam)

        End If

        DwgOpen = IsOpn

    End Function

    Public Function DwgPropDirect(ByVal DwgFil As String, ByRef SumInf As DsProps) As Boolean

        Dim AllGud As Boolean = False

        If IO.File.Exists(DwgFil) Then

            ' Versions above 15 store the summary at an address held in the header. Versions above
            ' 16 also store those strings as UTF-16, hence the Unicode reader.
            Dim VerNum As Integer = DwgVersInt(DwgFil)
            Dim isNew As Boolean = IIf(VerNum > 16, True, False)
            ' The reader's encoding decides how many bytes ReadChars takes per character, so each
            ' string length below counts characters, not bytes.
            Dim FilEnc As Encoding = CType(IIf(isNew, System.Text.Encoding.Unicode, System.Text.Encoding.Default), Encoding)

            Using FilStr As New IO.FileStream(DwgFil, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Using FilBin As New IO.BinaryReader(CType(FilStr, IO.Stream), FilEnc)

                    If VerNum > 15 Then

                        ' The 32-bit value at byte 32 is the file position of the summary block;
                        ' zero means the file has none and the function returns False.
                        FilStr.Seek(32, IO.SeekOrigin.Begin)
                        Dim hdrAddress As UInt32 = FilBin.ReadUInt32
                        If hdrAddress > 0 Then

                            FilStr.Seek(hdrAddress, IO.SeekOrigin.Begin)

                            ' --- the strings, number of strings could be changed in the future
                            For i As Integer = 0 To 7
                                ' Reads eight strings, each a 16-bit length followed by that many
                                ' characters with a trailing null removed, into the fields in this
                                ' fixed order.
                                Dim strLen As Int16 = FilBin.ReadInt16
                                Dim subject As String = New String(FilBin.ReadChars(strLen))
                                subject = subject.TrimEnd(vbNullChar) ' remove the trailing \0
                                Select Case i
                                    Case 0 : SumInf.Title = subject
                                    Case 1 : SumInf.Subject = subject
                                    Case 2 : SumInf.Author = subject
                                    Case 3 : SumInf.Keywords = subject
                                    Case 4 : SumInf.Comments = subject
                                    Case 5 : SumInf.LastSavedBy = subject
                                    Case 6 : SumInf.RevisionNumber = subject
                                    Case 7 : SumInf.HyperlinkBase = subject
                                End Select
                            Next

                            ' --- 4 bytes for Days, 4 bytes for milliseconds
                            Dim TmeDay As UInt32 = FilBin.ReadUInt32
                            ' Editing time is stored as whole days plus milliseconds. For example
                            ' 2 days and 5,400,000 ms give 49.5 hours, written as "49 Hours, 30
                            ' Minutes".
                            Dim TmeTik As UInt32 = FilBin.ReadUInt32
                            Dim TotTke As TimeSpan = TimeSpan.FromDays(TmeDay).Add(TimeSpan.FromMilliseconds(TmeTik))
                            SumInf.TotalEditingTime = Fix(TotTke.TotalHours).ToString & " Hours, " & TotTke.Minutes.ToString & " Minutes"

                            ' --- Convert Julian Days to .Net DateTime
                            Dim JulLng As UInt32 = FilBin.ReadUInt32
                            Dim JulTik As UInt32 = FilBin.ReadUInt32
                            ' Subtracts 1721426 from the stored day number, uses the rest as whole
                            ' days of ticks from DateTime's zero point, then adds the milliseconds
                            ' since midnight. The result is shown in local time.
                            Dim TmpDat As DateTime = New DateTime((JulLng - 1721426L) * TimeSpan.TicksPerDay + JulTik * TimeSpan.TicksPerMillisecond)

                            SumInf.Created = TmpDat.ToLocalTime.ToString

                            ' --- 4 bytes for Julian Day, 4 bytes for milliseconds from midnight
                            Dim UpdLng As UInt32 = FilBin.ReadUInt32
                            Dim UpdTik As UInt32 = FilBin.ReadUInt32
                            Dim LasDat As DateTime = New DateTime((UpdLng - 1721426L) * TimeSpan.TicksPerDay + UpdTik * TimeSpan.TicksPerMillisecond)

                            SumInf.Modified = LasDat.ToLocalTime.ToString

                            ' --- the number of property strings Custom strings
                            Dim intCus As Int16 = FilBin.ReadInt16

                            ' The custom count sizes the array. A count of 0 gives ReDim(-1),
                            ' which is an empty array, and the loop below then does not run.
                            ReDim SumInf.Custom(intCus - 1)

                            For cusNdx As Short = 0 To intCus - 1
                                Dim strKey As String = New String(FilBin.ReadChars(FilBin.ReadInt16))
                                Dim strVal As String = New String(FilBin.ReadChars(FilBin.ReadInt16))
                                ' Any '=' inside a key or value becomes '-', so each "key=value"
                                ' entry contains exactly one '=' and can be split on it safely.
                                strKey = strKey.TrimEnd(vbNullChar).Replace("=", "-")
                                strVal = strVal.TrimEnd(vbNullChar).Replace("=", "-")
                                SumInf.Custom(cusNdx) = strKey + "=" + strVal
                            Next cusNdx

                            AllGud = True

                        End If

                    Else

                        ' --- Old method (R2000 and lower)

                        Dim SigStr As String = "DWGPROPS COOKIE"

                        ' Older files are searched for a text marker in their first 512,000
                        ' characters instead of reading a header address.
                        Dim AllDat As String = New String(FilBin.ReadChars(512000))
                        Dim SigNdx As Long = AllDat.IndexOf(SigStr)
                        ' Only an index above 0 counts as found, so a marker at the very start of
                        ' the file is treated the same as a missing one.
                        If SigNdx > 0 Then

                            Dim CusStr As New List(Of String)
                            ' The character index of the marker is used as a byte offset, then 2
                            ' bytes after the marker are skipped to reach the first length field.
                            Dim SkpNum As Long = SigNdx + SigStr.Length + 2
                            FilStr.Seek(SkpNum, IO.SeekOrigin.Begin)

                            ' Reads 17 entries, each made of a 16-bit length, one skipped byte,
                            ' the characters, and two more skipped bytes. The first seven fill
                            ' fixed fields, in an order that differs from the newer layout.
                            For i As Integer = 0 To 16
                                Dim lngStr As Integer = FilBin.ReadInt16()
                                FilBin.ReadBytes(1)
                                Dim TmpStr As String = New String(FilBin.ReadChars(lngStr))
                                FilBin.ReadBytes(2)
                                Select Case i
                                    Case 0 : SumInf.Title = TmpStr
                                    Case 1 : SumInf.Subject = TmpStr
                                    Case 2 : SumInf.Author = TmpStr
                                    Case 3 : SumInf.Comments = TmpStr
                                    Case 4 : SumInf.Keywords = TmpStr
                                    Case 5 : SumInf.LastSavedBy = TmpStr
                                    Case 6 : SumInf.RevisionNumber = TmpStr
                                    ' Entries 7 to 16 are custom properties; a bare "=" marks an
                                    ' empty slot and is left out.
                                    Case Else : If TmpStr <> "=" Then CusStr.Add(TmpStr)
                                End Select
                            Next i
                            SumInf.Custom = CusStr.ToArray

                            ' --- Total Editing Time in days to Hours and Minutes
                            Dim SumDys As Double = FilBin.ReadDouble
                            ' In this layout the editing time is a floating-point number of days,
                            ' so 1.25 becomes "30 Hours, 0 Minutes".
                            Dim SumTke As TimeSpan = TimeSpan.FromDays(SumDys)
                            SumInf.TotalEditingTime = Fix(SumTke.TotalHours).ToString & " Hours, " & SumTke.Minutes.ToString & " Minutes"

                            ' --- Create Date
                            FilBin.ReadBytes(2)

                            Dim SvdDbl As Double = FilBin.ReadDouble
                            ' The dates are stored as floating-point Julian values and converted
                            ' by GenDateTime.JulianToDateTime, without the local-time conversion
                            ' that the newer layout uses.
                            Dim SvdDat As DateTime = DotNetSupp.GenDateTime.JulianToDateTime(SvdDbl)
                            SumInf.Created = SvdDat.ToString

                            ' --- Modified Date
                            FilBin.ReadBytes(2)

                            Dim SvpDbl As Double = FilBin.ReadDouble
                            Dim SvpDat As DateTime = DotNetSupp.GenDateTime.JulianToDateTime(SvpDbl)
                            SumInf.Modified = SvpDat.ToString

                            ' --- Hyperlink Base
                            FilBin.ReadBytes(2)
                            ' The hyperlink base uses the same length, skipped byte and characters
                            ' pattern as the entries above.
                            Dim HypLen As Int16 = FilBin.ReadInt16()
                            FilBin.ReadBytes(1)
                            SumInf.HyperlinkBase = New String(FilBin.ReadChars(HypLen))

                            AllGud = True

                        End If

                    End If

                    ' --- Need to Close
                    FilBin.Close()

                End Using
                FilStr.Close()
            End Using

        End If

        ' True only when the summary block or marker was found and read. A missing file, a zero
        ' header address or an absent marker all give False with SumInf partly or fully unchanged.
        DwgPropDirect = AllGud

    End Function

    Public Function DwgVersStr(ByVal DwgFil As String) As String

        ' Maps the six-character file signature to a release label, and gives "???" for signatures
        ' it does not recognize, including the empty signature of a missing file.
        Dim VerSig As String = DwgVersSig(DwgFil)
        DwgVersStr = DwgKeyVers(VerSig).VerStr

    End Function

    Public Function DwgVersSig(ByVal DwgFil As String) As String

        Dim VerKey As String = ""

        ' --- Defines the Version the File was last saved as
        If IO.File.Exists(DwgFil) Then
            Using FilStr As New IO.FileStream(DwgFil, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Using FilBin As New IO.BinaryReader(CType(FilStr, IO.Stream))
                    ' The first six characters of a drawing file are its format signature, such as
                    ' "AC1027". The result is an empty string when the file does not exist.
                    VerKey = New String(FilBin.ReadChars(6))
                    FilBin.Close()
                End Using
                FilStr.Close()
            End Using
        End If

        DwgVersSig = VerKey

    End Function

    ''' <summary>
    ''' Summary properties read by DwgPropDirect. Custom holds "key=value" strings, and the dates
    ''' and editing time are kept as display text.
    ''' </summary>
    Public Structure DsProps

        Dim Title As String
        Dim Subject As String
        Dim Author As String
        Dim Keywords As String
        Dim Comments As String
        Dim LastSavedBy As String
        Dim RevisionNumber As String
        Dim TotalEditingTime As String
        Dim Created As String
        Dim Modified As String
        Dim HyperlinkBase As String
        Dim Custom() As String

    End Structure

    Private Structure DwgVersData

        Dim VerInt As Integer
        Dim VerStr As String

    End Structure

    ''' <summary>
    ''' Lookup table from file signature to a number and a label. The number feeds the version tests
    ''' in DwgPropDirect and DwgThumbImage, so its ordering matters more than its exact value.
    ''' </summary>
    Private Function DwgKeyVers(ByVal KeyStr As String) As DwgVersData

        Dim VerDat As New DwgVersData

        Select Case KeyStr

            Case "AC1032"

                ' --- AutoCAD 2018
                VerDat.VerInt = 22
                VerDat.VerStr = "2018"

            Case "AC1027"

                ' --- AutoCAD 2013
                VerDat.VerInt = 19
                VerDat.VerStr = "2013"

            Case "AC1024"

                ' --- AutoCAD 2010
                VerDat.VerInt = 18
                VerDat.VerStr = "2010"

            Case "AC1021"

                ' --- AutoCAD 2007
                VerDat.VerInt = 17
                VerDat.VerStr = "2007"

            Case "AC1018"

                ' --- AutoCAD 2004
                VerDat.VerInt = 16
                VerDat.VerStr = "2004"

            Case "AC1015"

                ' --- AutoCAD 2000 / 2000i / 2002
                VerDat.VerInt = 15
                VerDat.VerStr = "2000"

            Case "AC1014"

                ' --- AutoCAD Release 14
                VerDat.VerInt = 14
                VerDat.VerStr = "R14"

            ' This signature is given the same number and label as the one above, so the two are
            ' treated alike everywhere.
            Case "AC1013"

                ' --- AutoCAD Release 13c3
                VerDat.VerInt = 14
                VerDat.VerStr = "R14"

            Case "AC1012"

                ' --- AutoCAD Release 13c1 / 13c2
                VerDat.VerInt = 13
                VerDat.VerStr = "R13"

            Case "AC1011"

                ' --- AutoCAD Release 13c0
                VerDat.VerInt = 13
                VerDat.VerStr = "R13"

            Case "AC1010"

                ' --- taken from the format of AC1009
                VerDat.VerInt = 13
                VerDat.VerStr = "R13"

            Case "AC1009"

                ' --- AutoCAD Release 12c1 / R12/11
                VerDat.VerInt = 12
                VerDat.VerStr = "R12/R11"

            Case "AC1006"

                ' --- taken from the format of AC1004
                VerDat.VerInt = 10
                VerDat.VerStr = "R10"

            Case "AC1004"

                VerDat.VerInt = 9
                VerDat.VerStr = "R9"

            ' Unknown signatures get 0. DwgPropDirect and DwgThumbImage then fall below every
            ' version test, so neither reads a header address for such files.
            Case Else

                ' --- Unknown
                VerDat.VerInt = 0
                VerDat.VerStr = "???"

        End Select

        DwgKeyVers = VerDat

    End Function

    Public Function DwgVersEnum(ByVal DwgFmt As String) As DwgVersion

        ' Upper-cases the text, passes it through StripSpaces and removes "DWG", so "dwg 2010"
        ' becomes "2010" and maps to AC1024.
        Dim VerTyp As String = StripSpaces(DwgFmt.ToUpper).Replace("DWG", "")
        Select Case VerTyp

            Case "2000" : Return DwgVersion.AC1015
            Case "2004" : Return DwgVersion.AC1018
            Case "2007" : Return DwgVersion.AC1021
            Case "2010" : Return DwgVersion.AC1024
            Case "2013" : Return DwgVersion.AC1027
            Case "2018" : Return DwgVersion.AC1032
            ' Any label that is not recognized, including an empty one, falls back to the newest
            ' format in the list.
            Case Else : Return DwgVersion.AC1032

        End Select

    End Function

    Public Function DwgVersInt(ByVal DwgFil As String) As Short

        Dim VerSig As String = DwgVersSig(DwgFil)
        DwgVersInt = CType(DwgKeyVers(VerSig).VerInt, Int16)

    End Function

    Public Function DwgVersList() As List(Of String)

        Dim TmpLst As New List(Of String)

        ' Only the major part of VersionNum is used, so 23.1 selects the 22 to 24 branch. Majors
        ' outside 18 to 24 return an empty list.
        Dim CurVer As Single = Fix(VersionNum(ActEdt))

        Select Case CurVer
            Case 18
                TmpLst.AddRange(New String() {"2000", "2004", "2007", "2010"})
            Case 19, 20, 21
                TmpLst.AddRange(New String() {"2000", "2004", "2007", "2010", "2013"})
            Case 22, 23, 24
                TmpLst.AddRange(New String() {"2000", "2004", "2007", "2010", "2013", "2018"})
        End Select

        DwgVersList = TmpLst

    End Function

    Public Function DwgVersMax() As Integer

        Dim CurVer As Single = Fix(VersionNum(ActEdt))

        ' Returns the newest save-format number the running version supports, using the same
        ' major-version groups as DwgVersList, and 0 outside them.
        Select Case CurVer
            Case 18 : Return 18
            Case 19, 20, 21 : Return 19
            Case 22, 23, 24 : Return 22
        End Select

        Return 0

    End Function

    Public Function DwgThumbImage(ByVal DwgFil As String) As Bitmap

        Dim RetBmp As Bitmap = Nothing

        ' --- Defines the Version the File was last saved as
        Using FilStr As New IO.FileStream(DwgFil, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Using FilBin As New IO.BinaryReader(CType(FilStr, IO.Stream))
                Dim VerKey As String = New String(FilBin.ReadChars(6))
                ' The file must exist, because no existence check is made before opening it. The
                ' header is read only when the signature begins with "AC" and maps to a number
                ' above 13.
                If VerKey.StartsWith("AC") Then
                    If DwgKeyVers(VerKey).VerInt > 13 Then
                        ' The 32-bit value at byte 13 points to the image section. The entry count
                        ' is read 20 bytes past that position.
                        FilBin.BaseStream.Seek(13, IO.SeekOrigin.Begin)
                        Dim SigNum As Integer = FilBin.ReadInt32
                        FilBin.BaseStream.Seek(SigNum + 20, IO.SeekOrigin.Begin)
                        Dim Quanti As Byte = FilBin.ReadByte
                        ' Each entry is a type byte, a start position and a length. The loop jumps
                        ' to the data, reads it, then returns to read the next entry.
                        For intI As Integer = 0 To Quanti - 1
                            Dim TypInt As Byte = FilBin.ReadByte
                            Dim SkpLng As Integer = FilBin.ReadInt32
                            Dim ThmLen As Integer = FilBin.ReadInt32
                            ' The position after the entry header is saved so that the next entry
                            ' header can be reached after jumping to the image data.
                            Dim SavLoc As UInt32 = FilBin.BaseStream.Position
                            FilBin.BaseStream.Seek(SkpLng, IO.SeekOrigin.Begin)
                            Select Case TypInt
                                Case 1
                                    ' --- Not Used
                                Case 2
                                    Dim DipLng As Byte() = New Byte(ThmLen) {}
                                    ' Type 2 holds bare DIB data. A 14-byte file header starting
                                    ' with "BM" is placed in front so that Image.FromStream
                                    ' accepts it; an ArgumentException leaves the result
                                    ' unchanged.
                                    Dim bmpByt As Byte() = New Byte(ThmLen + 14) {}
                                    bmpByt(0) = Asc("B"c) ' --- Add Back the Bitmap Header
                                    bmpByt(1) = Asc("M"c)
                                    bmpByt(10) = 54S ' --- offset to bitmap data = 1078
                                    bmpByt(11) = 4S
                                    DipLng = FilBin.ReadBytes(ThmLen)
                                    DipLng.CopyTo(bmpByt, 14) ' --- Copy for the Dib data
                                    Dim bmpThm As New IO.MemoryStream(bmpByt)
                                    Try
                                        RetBmp = CType(System.Drawing.Image.FromStream(bmpThm), System.Drawing.Bitmap)
                                    Catch Exx As ArgumentException
                                    End Try
                                Case 6
                                    Dim pngByt As Byte() = New Byte(ThmLen) {}
                                    pngByt = FilBin.ReadBytes(ThmLen)
                                    Dim pngThm As New IO.MemoryStream(pngByt)
                                    ' Type 6 is PNG data, which Image.FromStream decodes directly.
                                    RetBmp = CType(System.Drawing.Image.FromStream(pngThm), System.Drawing.Bitmap)
                            End Select
                            ' Returns to the saved position so the next entry header is read from
                            ' the table, not from the image data.
                            FilBin.BaseStream.Seek(SavLoc, IO.SeekOrigin.Begin)
                        Next intI
                    End If
                End If
                FilStr.Close()
            End Using
        End Using

        ' When several image entries decode, the last one read wins. The result is Nothing when
        ' none decode or the signature test fails.
        DwgThumbImage = RetBmp

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function DwgPath(ByVal CurEdt As Editor) As String

        DwgPath = CStr(Application.GetSystemVariable("DWGPREFIX"))

    End Function

    Public Function DwgName(ByVal CurEdt As Editor) As String

        DwgName = CStr(Application.GetSystemVariable("DWGNAME"))

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function DwgFull(ByVal CurEdt As Editor) As String

        ' Joins DWGPREFIX, which ends in a folder separator, with DWGNAME to give the full path;
        ' FullName does the same.
        DwgFull = CStr(Application.GetSystemVariable("DWGPREFIX") & Application.GetSystemVariable("DWGNAME"))

    End Function

    Public Function DwgGuid(ByVal CurEdt As Editor) As String

        DwgGuid = Application.DocumentManager.MdiActiveDocument.Database.FingerprintGuid

    End Function

#End Region

#Region " EditorProperties "

    <System.Runtime.CompilerServices.Extension()>
    Public Sub EchoString(ByVal CurEdt As Editor, ByVal Prompt As String, Optional ByVal EndRet As Boolean = True)

        If Application.DocumentManager.Count > 0 Then
            ' With EndRet the message ends in a line feed. Without it the message ends in a
            ' carriage return, so the next message overwrites the same command-line row. Nothing
            ' is written when no document is open.
            Dim PrtStr As String = IIf(EndRet, vbCr + Prompt + vbLf, vbCr + Prompt + vbCr)
            CurEdt.WriteMessage(PrtStr)
        End If

    End Sub

    Public Function EnginePath(ByVal CurEdt As Editor) As String

        Dim ProRgE As String = ""
        Dim ProRgK As String = ProductKeyFull(CurEdt)
        ' Reads the "AcadLocation" value under the product's root key in the local machine
        ' registry.
        EnginePath = CType(My.Computer.Registry.LocalMachine.OpenSubKey(ProRgK).GetValue("AcadLocation"), String)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Extents(ByVal CurEdt As Editor, ByVal OidLst As List(Of ObjectId)) As Extents3d

        Dim RetExt As New Extents3d
        Dim HasExt As Boolean = False

        For Each TmpOid As ObjectId In OidLst
            Dim TmpEnt As Entity = CType(TmpOid.GetObject(OpenMode.ForRead, False, True), Entity)
            ' The first entity's extents seed the result and each later one widens it. Erased
            ' objects are opened too. An empty list returns a default Extents3d.
            If HasExt Then RetExt.AddExtents(TmpEnt.GeometricExtents) Else RetExt = TmpEnt.GeometricExtents
            HasExt = True
        Next TmpOid

        Extents = RetExt

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function Extents(ByVal CurEdt As Editor) As Extents3d

        ' Gives the box around the four corners of the visible window, as computed by CurrWindow.
        Extents = SupExtPoint3d.Extents(CurrWindow(ActEdt))

    End Function

    Public Function FencePoints(ByVal CurEdt As Editor, ByVal BegPnt As Geometry.Point3d, ByVal EndPnt As Geometry.Point3d, Optional ByVal FltStr As String = "*") As Dictionary(Of Geometry.Point3d, ObjectId)

        Dim PntLst As New Dictionary(Of Geometry.Point3d, ObjectId)
        Dim FltLst As New List(Of TypedValue)
        ' DxfCode.Start filters by entity type name; the default "*" lets every type through the
        ' fence.
        FltLst.Add(New TypedValue(DxfCode.Start, FltStr))
        Dim TmpFlt As New SelectionFilter(FltLst.ToArray)

        Dim FenPnt As New List(Of Geometry.Point3d)
        FenPnt.AddRange(New Geometry.Point3d() {BegPnt, EndPnt})

        Dim SelRes As PromptSelectionResult = ActEdt.SelectFence(SupExtPntCollection.ToCollection(FenPnt), TmpFlt)

        If SelRes.Status = PromptStatus.OK Then

            Dim PtsSet As SelectionSet = SelRes.Value
            For Each SelObj As SelectedObject In PtsSet
                Dim SelEnt As Entity = CType(SelObj.ObjectId.GetObject(OpenMode.ForRead), Entity)
                Dim SelElv As Double = GetElevation(SelEnt)
                Dim TmpFen As FenceSelectedObject = CType(SelObj, FenceSelectedObject)
                Dim PntAra As PickPointDescriptor() = TmpFen.GetIntersectionPoints()
                For Each PntSel As PickPointDescriptor In PntAra
                    Dim TmpPnt As Geometry.Point3d = PntSel.PointOnLine
                    ' Each crossing point keeps its X and Y but takes the Z returned by
                    ' GetElevation for the crossed entity.
                    Dim FinPnt As Geometry.Point3d = New Geometry.Point3d(TmpPnt.X, TmpPnt.Y, SelElv)
                    ' When two entities meet the fence at the same point, the first one found
                    ' keeps that point and later ones are dropped.
                    If PntLst.ContainsKey(FinPnt) = False Then PntLst.Add(FinPnt, SelObj.ObjectId)
                Next PntSel
            Next SelObj

        End If

        ' Points are ordered by distance from BegPnt. Points at exactly the same distance are all
        ' kept.
        Dim SrtDst As New List(Of KeyValuePair(Of Double, Geometry.Point3d))
        For Each SrcPnt As KeyValuePair(Of Geometry.Point3d, ObjectId) In PntLst
            SrtDst.Add(New KeyValuePair(Of Double, Geometry.Point3d)(DistanceTo(BegPnt, SrcPnt.Key, False), SrcPnt.Key))
        Next SrcPnt
        ' Sorts by the value that DistanceTo returns from BegPnt. The sorted points are then
        ' inserted into a new dictionary in ascending distance.
        SrtDst.Sort(Function(KvpOne, KvpTwo) KvpOne.Key.CompareTo(KvpTwo.Key))

        Dim SlnLst As New Dictionary(Of Geometry.Point3d, ObjectId)
        For Each SrtKvp As KeyValuePair(Of Double, Geometry.Point3d) In SrtDst
            ' The point keys are already unique, so two points at equal distance cannot clash when
            ' they are added here.
            SlnLst.Add(SrtKvp.Value, PntLst.Item(SrtKvp.Value))
        Next SrtKvp

        FencePoints = SlnLst

    End Function

    Public Function FindDrawing(ByVal CurEdt As Editor, ByVal BasNam As String, Optional ByVal BegFol As String = "") As String

        Dim FndDwg As String = ""

        ' When BegFol passes IsValid, only that folder and its subfolders are searched, and the
        ' first file GetFiles returns wins. Otherwise the support folders are tried, followed by
        ' the drawing's folder.
        If BegFol.IsValid Then

            If IO.Directory.Exists(BegFol) Then

                Dim DwgAra As String() = IO.Directory.GetFiles(BegFol, BasNam + ".dwg", IO.SearchOption.AllDirectories)
                If DwgAra.Length > 0 Then FndDwg = DwgAra(0)

            End If

        Else

            Dim SptPth As String = ""
            SptPth = SupportPath(ActEdt)
            Dim DwgPth As String = CStr(Application.GetSystemVariable("DWGPREFIX"))
            If DwgPth.EndsWith("\") Then DwgPth = DwgPth.Substring(0, DwgPth.Length - 1)
            ' The drawing folder goes last, so a same-named file in a support folder is found
            ' before one beside the drawing.
            SptPth += ";" + DwgPth

            Dim pthAra As String() = SptPth.Split(";"c) ' Lint : Possible Use of Anonymous Array Issue
            For Each sPth As String In pthAra
                If IO.Directory.Exists(sPth) Then
                    Dim DwgAra As String() = IO.Directory.GetFiles(sPth, BasNam + ".dwg", IO.SearchOption.TopDirectoryOnly)
                    If DwgAra.Length > 0 Then
                        FndDwg = DwgAra(0)
                        Exit For
                    End If
                End If
            Next sPth

        End If

        FindDrawing = FndDwg

    End Function

    Public Function FindInPath(ByVal CurEdt As Editor, ByVal FndFil As String, Optional ByVal IncDwg As Boolean = True) As String

        Dim FulNam As String = ""

        Dim SerPth As New List(Of String)
        If IncDwg Then

            ' When IncDwg is set, the drawing's own folder is searched first, ahead of the support
            ' folders. The first folder that holds the file wins, and an empty string means it was
            ' not found.
            Dim DwgPth As String = DwgPath(ActEdt)
            If DwgPth.EndsWith("\") Then DwgPth = DwgPth.Substring(0, DwgPth.Length - 1)
            SerPth.Add(DwgPth)

        End If

        SerPth.AddRange(SupportPaths(ActEdt).ToArray)
        For Each SrvPth As String In SerPth
            If IO.Directory.Exists(SrvPth) Then
                Dim TmpFil As String = SrvPth + "\" + FndFil
                If IO.File.Exists(TmpFil) Then
                    FulNam = TmpFil
                    Exit For
                End If
            End If
        Next SrvPth

        FindInPath = FulNam

    End Function

    Public Function FindFilesInPath(ByVal CurEdt As Editor, ByVal FilExt As String, Optional ByVal IncDwg As Boolean = True) As List(Of String)

        Dim FndFls As New List(Of String)

        Dim SerPth As New List(Of String)
        If IncDwg Then

            Dim DwgPth As String = DwgPath(ActEdt)
            If DwgPth.EndsWith("\") Then DwgPth = DwgPth.Substring(0, DwgPth.Length - 1)
            SerPth.Add(DwgPth)

        End If

        SerPth.AddRange(SupportPaths(ActEdt).ToArray)
        For Each SrvPth As String In SerPth
            If IO.Directory.Exists(SrvPth) Then
                Dim FlsAry As String() = IO.Directory.GetFiles(SrvPth, "*." + FilExt, IO.SearchOption.TopDirectoryOnly)
                For Each TmpFls As String In FlsAry
                    ' A three-letter extension pattern in Directory.GetFiles also matches longer
                    ' extensions ("*.lsp" finds "a.lspx"), so each name is checked again for an
                    ' exact ending.
                    If TmpFls.ToUpper.EndsWith(FilExt.ToUpper) Then FndFls.Add(TmpFls)
                Next TmpFls
            End If
        Next SrvPth

        FindFilesInPath = FndFls

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub FormHide(ByVal CurEdt As Editor, ByVal FrmObj As System.Windows.Forms.Form, Optional ByVal UseInt As Boolean = False)

        FrmObj.Visible = False
        FrmObj.Enabled = False
        FrmObj.Hide()
        ' Pumps pending window messages so the form's change is painted before the caller goes on.
        GenSystem.DoEvents()

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub FormShow(ByVal CurEdt As Editor, ByVal FrmObj As System.Windows.Forms.Form, Optional ByVal UseInt As Boolean = False)

        FrmObj.Visible = True
        FrmObj.Enabled = True
        FrmObj.Show()
        GenSystem.DoEvents()

    End Sub

    Public Function FullName(ByVal CurEdt As Editor) As String

        FullName = CStr(Application.GetSystemVariable("DWGPREFIX") & Application.GetSystemVariable("DWGNAME"))

    End Function

#End Region

#Region " Layouts "

    Public Function LayoutDelete(ByVal CurEdt As Editor, ByVal LyoNam As String) As Boolean

        Dim IsGud As Boolean = False

        ' The name check is case-sensitive and uses LayoutList, so the name must match a stored
        ' layout name exactly. The result is False when no layout has that name.
        If LayoutList(ActEdt).Contains(LyoNam) = True Then
            Dim LayMan As LayoutManager = LayoutManager.Current
            LayMan.DeleteLayout(LyoNam)
            IsGud = True
        End If

        LayoutDelete = IsGud

    End Function

    Public Function LayoutCopy(ByVal CurEdt As Editor, ByVal SrcLyo As String, ByVal TarLyo As String, Optional ByVal SetAct As Boolean = False) As Boolean

        Dim IsGud As Boolean = False

        Dim LayLst As List(Of String) = LayoutList(ActEdt)

        If LayLst.Contains(SrcLyo) = True Then
            ' Copies only when the source exists and the target name is free; SetAct then makes
            ' the new copy the current layout.
            If LayLst.Contains(TarLyo) = False Then
                Dim LayMan As LayoutManager = LayoutManager.Current
                LayMan.CopyLayout(SrcLyo, TarLyo)
                If SetAct Then LayMan.CurrentLayout = TarLyo
                IsGud = True
            End If
        End If

        LayoutCopy = IsGud

    End Function

    Public Function LayoutList(ByVal CurEdt As Editor) As List(Of String)

        Dim TmpLst As New List(Of String)

        ' Lists the layout names of every block record that is a layout, including model space's
        ' layout. ActDbs must be readable, so a transaction must be open.
        Using Bkt As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
            For Each Bid As ObjectId In Bkt
                Dim Btr As BlockTableRecord = Bid.GetObject(OpenMode.ForRead)
                If Btr.IsLayout Then
                    Dim Lyt As Layout = Btr.LayoutId.GetObject(OpenMode.ForRead)
                    TmpLst.Add(Lyt.LayoutName)
                End If
            Next Bid
        End Using

        LayoutList = TmpLst

    End Function

    Public Function LayoutRename(ByVal CurEdt As Editor, ByVal OldNam As String, ByVal NewNam As String) As Boolean

        Dim IsGud As Boolean = False

        Dim LayLst As List(Of String) = LayoutList(ActEdt)

        If LayLst.Contains(OldNam) = True Then
            If LayLst.Contains(NewNam) = False Then
                Dim LayMan As LayoutManager = LayoutManager.Current
                LayMan.RenameLayout(OldNam, NewNam)
                IsGud = True
            End If
        End If

        LayoutRename = IsGud

    End Function

#End Region

#Region " Osnaps "

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetOsnap(ByVal CurEdt As Editor, ByVal BegPnt As Geometry.Point3d, ByVal SnpStr As String, Optional ByVal ShoErr As Boolean = True) As Geometry.Point3d

        ' A Point3d set to Nothing is the origin, so the origin is returned when no snap mode
        ' applies or the snap fails.
        Dim SnpPnt As Geometry.Point3d = Nothing
        Dim BoSnap As Boolean = False

        If SnpStr.IsValid = False Then

            ' When no snap string is given, the modes are built from the OSMODE bits. OSMODE 35
            ' (1+2+32) gives "_END,_MID,_INT"; bit 1024 adds nothing.
            Dim CurSnp As Integer = CInt(Application.GetSystemVariable("OSMODE"))
            If (CurSnp And 1).Equals(1) Then SnpStr &= IIf(SnpStr.IsValid, ",", "") & "_END"
            If (CurSnp And 2).Equals(2) Then SnpStr &= IIf(SnpStr.IsValid, ",", "") & "_MID"
            If (CurSnp And 4).Equals(4) Then SnpStr &= IIf(SnpStr.IsValid, ",", "") & "_CEN"
            If (CurSnp And 8).Equals(8) Then SnpStr &= IIf(SnpStr.IsValid, ",", "") & "_NOD"
            If (CurSnp And 16).Equals(16) Then SnpStr &= IIf(SnpStr.IsValid, ",", "") & "_QUA"
            If (CurSnp And 32).Equals(32) Then SnpStr &= IIf(SnpStr.IsValid, ",", "") & "_INT"
            If (CurSnp And 64).Equals(64) Then SnpStr &= IIf(SnpStr.IsValid, ",", "") & "_INS"
            If (CurSnp And 128).Equals(128) Then SnpStr &= IIf(SnpStr.IsValid, ",", "") & "_PER"
            If (CurSnp And 256).Equals(256) Then SnpStr &= IIf(SnpStr.IsValid, ",", "") & "_TAN"
            If (CurSnp And 512).Equals(512) Then SnpStr &= IIf(SnpStr.IsValid, ",", "") & "_NEA"
            If (CurSnp And 2048).Equals(2048) Then SnpStr &= IIf(SnpStr.IsValid, ",", "") & "_APP"
            If (CurSnp And 4096).Equals(4096) Then SnpStr &= IIf(SnpStr.IsValid, ",", "") & "_EXT"
            If (CurSnp And 8192).Equals(8192) Then SnpStr &= IIf(SnpStr.IsValid, ",", "") & "_PAR"

        End If

        If SnpStr.IsValid Then

            Try

                ' Errors from the snap are caught and only set BoSnap, so a failed snap still
                ' returns the origin.
                SnpPnt = CurEdt.Snap(SnpStr, BegPnt)

            Catch ExCx As SEHException
                BoSnap = True
            Catch Exx As Autodesk.AutoCAD.Runtime.Exception
                BoSnap = True
            End Try

        End If

        If BoSnap Then
            ' The message is shown only when the snap failed and ShoErr is set.
            If ShoErr = True Then EchoString(ActEdt, "DS> Error Snapping Point at " & BegPnt.ToStringXYZ, True)
        End If

        GetOsnap = SnpPnt

    End Function

    Public Function GetRadius(ByVal CurEdt As Editor, ByVal BasPnt As Geometry.Point3d) As Double

        ' --- Set Internal Preferences
        Dim SnpSav As Integer = CInt(Application.GetSystemVariable("OSMODE"))
        ' Running object snaps are turned off during the jig so the radius follows the cursor
        ' freely; the saved OSMODE is put back afterwards.
        Application.SetSystemVariable("OSMODE", 0)
        Dim RadVal As Double = 0.0

        ' --- Jig It
        Dim TmpCrl As New Circle
        TmpCrl.ColorIndex = 8
        TmpCrl.Center = BasPnt
        TmpCrl.Radius = 1

        Dim StkJig As New CircleJig(TmpCrl)

        Dim DrgRes As PromptResult = ActEdt.Drag(StkJig)
        If DrgRes.Status = PromptStatus.OK Then
            ' The radius is read from the circle the jig changed. A cancelled jig leaves the
            ' result at 0.
            RadVal = TmpCrl.Radius
        End If
        TmpCrl.Dispose()

        ' --- Set Internal Preferences
        Application.SetSystemVariable("MODEMACRO", "")
        ' MODEMACRO is cleared just before this line, which blanks any status text set during the
        ' jig, and only then is OSMODE restored.
        Application.SetSystemVariable("OSMODE", SnpSav)

        GetRadius = RadVal

    End Function

    Public Function GetSnapUnit(ByVal CurEdt As Editor) As Geometry.Point3d

        Dim SnpTwo As Geometry.Point2d = CType(Application.GetSystemVariable("SNAPUNIT"), Geometry.Point2d)
        ' SNAPUNIT holds only X and Y, so Z is 0 here and is dropped by SetSnapUnit.
        GetSnapUnit = New Geometry.Point3d(SnpTwo.X, SnpTwo.Y, 0)

    End Function

    Public Sub SetSnapUnit(ByVal CurEdt As Editor, ByVal UsePnt As Geometry.Point3d)

        Application.SetSystemVariable("SNAPUNIT", SupExtPoint3d.To2D(UsePnt))

    End Sub

#End Region

#Region " Graphics, Sampling "

    Public Sub GrArrow(ByVal MrkPnt As Geometry.Point3d, ByVal inAzimuth As Double, Optional ByVal UseCol As Integer = 1)

        Dim EchPnt As Geometry.Point3d
        Dim BasPnt As Geometry.Point3d
        Dim TipPnt As Geometry.Point3d

        ' The arrow length is one twentieth of the view height, so it keeps its screen size at any
        ' zoom.
        Dim AroLen As Double = CDbl(Application.GetSystemVariable("VIEWSIZE") / 20)

        EchPnt = MrkPnt
        BasPnt = PntPolar(MrkPnt, inAzimuth, AroLen, Double.MinValue)
        ActEdt.DrawVector(EchPnt, BasPnt, UseCol, False)
        ' The two barbs point back from the tip at 20 degrees on each side of the reverse
        ' direction and are half the shaft's length.
        TipPnt = PntPolar(BasPnt, inAzimuth + 180 - 20, AroLen / 2, Double.MinValue)
        ActEdt.DrawVector(TipPnt, BasPnt, UseCol, False)
        TipPnt = PntPolar(BasPnt, inAzimuth + 180 + 20, AroLen / 2, Double.MinValue)
        ActEdt.DrawVector(TipPnt, BasPnt, UseCol, False)

        Application.UpdateScreen()

    End Sub

    Public Sub GrDraw(ByVal BegPnt As Geometry.Point3d, ByVal EndPnt As Geometry.Point3d, ByVal UseCol As Short, Optional ByVal HiLite As Boolean = False)

        Dim tmpBeg As New Geometry.Point3d(BegPnt.X, BegPnt.Y, BegPnt.Z)
        Dim tmpEnd As New Geometry.Point3d(EndPnt.X, EndPnt.Y, EndPnt.Z)

        ActEdt.DrawVector(tmpBeg, tmpEnd, UseCol, HiLite)
        ActEdt.UpdateScreen()

    End Sub

    Public Sub GrMarker(ByVal MrkPnt As Geometry.Point3d, Optional ByVal UseCol As Integer = 1)

        Dim EchPnt As Geometry.Point3d
        Dim BasPnt As Geometry.Point3d
        ' The cross is one hundredth of the view height across. DrawVector graphics are temporary
        ' and vanish on the next redraw.
        Dim MrkUnt As Double = CDbl(Application.GetSystemVariable("VIEWSIZE") / 100.0)

        ' --- first do the vertical line
        EchPnt = PntPolar(MrkPnt, 0, MrkUnt / 2, Double.MinValue)
        BasPnt = PntPolar(MrkPnt, 180, MrkUnt / 2, Double.MinValue)
        ActEdt.DrawVector(EchPnt, BasPnt, UseCol, False)

        ' --- second do the horizontal line
        EchPnt = PntPolar(MrkPnt, 90, MrkUnt / 2, Double.MinValue)
        BasPnt = PntPolar(MrkPnt, 270, MrkUnt / 2, Double.MinValue)
        ActEdt.DrawVector(EchPnt, BasPnt, UseCol, False)

        ActEdt.UpdateScreen()

    End Sub

#End Region

#Region " Images "

    Public Function ImageFormats(ByVal CurEdt As Editor) As List(Of String)

        Dim FlsLst As New List(Of String)

        FlsLst.Add("Windows Bitmap (*.bmp)")
        FlsLst.Add("CompuServe Gif (*.gif)")
        FlsLst.Add("Joint Photographic Experts Group (*.jpg)")
        FlsLst.Add("Portable Network Graphics (*.png)")
        FlsLst.Add("Tagged Image File (*.tif)")

        ' Adds two extra raster formats depending on the product and version; the list is then
        ' sorted by display text.
        If ProductType(ActEdt) = ProductEnum.AutoCAD And VersionNum(ActEdt) >= 19 Then
            FlsLst.Add("Jpeg 2000 Format File (*.jp2)")
            FlsLst.Add("LizardTech MrSID Images (*.sid)")
        ElseIf ProductType(ActEdt) = ProductEnum.BricsCAD And VersionNum(ActEdt) >= 17 Then
            FlsLst.Add("Jpeg 2000 Format File (*.jp2)")
            FlsLst.Add("LizardTech MrSID Images (*.sid)")
        ElseIf ProductType(ActEdt) = ProductEnum.IntelliCAD Then
            FlsLst.Add("Jpeg 2000 Format File (*.jp2)")
            FlsLst.Add("LizardTech MrSID Images (*.sid)")
        End If

        ' Sorting is by the descriptive text, not by extension.
        FlsLst.Sort()

        ImageFormats = FlsLst

    End Function

    Public Function HasImages(ByVal CurEdt As Editor) As Boolean

        Dim CurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' A drawing counts as having images when its image dictionary id is not null.
        HasImages = Not RasterImageDef.GetImageDictionary(CurDwg).IsNull

    End Function

#End Region

#Region " Help "

    ''' <summary>
    ''' Base name of the help file, set by SetHelpFile and read by HelpFile. An empty value selects
    ''' the fixed default name.
    ''' </summary>
    Private HlpFil As String = ""

    Public Sub SetHelpFile(ByVal CurEdt As Editor, ByVal FilNam As String)

        HlpFil = FilNam

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetCommandHelp(ByVal CurEdt As Editor, Optional ByVal TopStr As String = "")

        ' With no topic given, the running command's name from CMDNAMES is used for both the topic
        ' and the "C:" command name.
        If TopStr = "" Then TopStr = CType(Application.GetSystemVariable("CMDNAMES"), String)
        Dim CmdNam As String = "C:" + TopStr

        acedSetFunHelp(CmdNam, HelpFile, TopStr, 0)

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub ShowHelp(ByVal CurEdt As Editor, ByVal Topic As String)

        ' A topic ending in ".htm" loses its extension, so "setup.htm" opens topic "setup".
        If Topic.ToLower.EndsWith(".htm") = True Then Topic = IO.Path.GetFileNameWithoutExtension(Topic)
        Application.InvokeHelp(HelpFile, Topic)

    End Sub

    Private Function HelpFile() As String

        Dim HlpNam As String = ""

        ' A name set through SetHelpFile becomes "<assembly folder>\<name>.chm".
        If HlpFil.IsValid Then

            HlpNam = (My.Application.Info.DirectoryPath + "\" + HlpFil + ".chm")

        Else

            ' When the assembly folder contains ".bundle", "\Windows" is removed from the path and
            ' "\Help" is added; otherwise the .chm is looked for beside the assembly.
            If My.Application.Info.DirectoryPath.Contains(".bundle") = False Then
                HlpNam = (My.Application.Info.DirectoryPath + "\C3DTools.chm")
            Else
                HlpNam = My.Application.Info.DirectoryPath.Replace("\Windows", "") + "\Help\C3DTools.chm"
            End If

        End If

        HelpFile = HlpNam

    End Function

#End Region

#Region " Highlight "

    Public Sub Highlight(ByVal CurEdt As Editor, ByVal PrcLst As List(Of ObjectId))

        For Each PrcOid As ObjectId In PrcLst
            Dim CvrEnt As Entity = PrcOid.GetObject(OpenMode.ForRead)
            ' Highlighting only changes how objects are shown and needs no write access, so they
            ' are opened for read within the current transaction.
            CvrEnt.Highlight()
        Next PrcOid

    End Sub

    Public Sub Unhighlight(ByVal CurEdt As Editor, ByVal PrcLst As List(Of ObjectId))

        For Each PrcOid As ObjectId In PrcLst
            Dim CvrEnt As Entity = PrcOid.GetObject(OpenMode.ForRead)
            CvrEnt.Unhighlight()
        Next PrcOid

    End Sub

#End Region

#Region " Labels "

    Public Function VisibleLabels(ByVal ChkLst As List(Of ObjectId)) As List(Of PntLabType)

        Dim LabLst As New List(Of PntLabType)

        Dim LyrTbl As LayerTable = ActDbs.LayerTableId.GetObject(OpenMode.ForRead)

        ProgressInit(ActEdt, "Scanning Annotations: ", ChkLst.Count)
        For Each TmpOid As ObjectId In ChkLst
            Dim TmpEnt As Entity = CType(TmpOid.GetObject(OpenMode.ForRead, False), Entity)
            Dim LyrRec As LayerTableRecord = CType(TmpEnt.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)
            ' Objects on frozen layers are skipped. Each object still bumps the progress meter, so
            ' the meter always reaches the list count.
            If LyrRec.IsFrozen = False Then
                If TypeOf (TmpEnt) Is BlockReference Then
                    Dim TmpBrf As BlockReference = CType(TmpEnt, BlockReference)
                    If TmpBrf.AttributeCollection.Count > 0 Then
                        For Each AtrOid As ObjectId In TmpBrf.AttributeCollection
                            Dim TmpAtr As AttributeReference = CType(AtrOid.GetObject(OpenMode.ForRead), AttributeReference)
                            If TmpAtr.TextString.IsValid Then
                                Dim PntLab As New PntLabType()
                                PntLab.LabOid = TmpAtr.ObjectId
                                PntLab.PntLoc = TmpAtr.Position
                                PntLab.LabStr = TmpAtr.TextString
                                LabLst.Add(PntLab)
                            End If
                        Next AtrOid
                    End If
                ElseIf TypeOf (TmpEnt) Is Leader Then
                    Dim TmpLdr As Leader = CType(TmpEnt, Leader)
                    ' For a classic leader, the text comes from its annotation MText while the
                    ' position is the leader's start point.
                    Dim MtxOid As ObjectId = TmpLdr.Annotation
                    If MtxOid.IsValid Then
                        Dim TmpMtx As MText = CType(MtxOid.GetObject(OpenMode.ForRead), MText)
                        If TmpMtx.Text.IsValid Then
                            Dim PntLab As New PntLabType()
                            PntLab.LabOid = TmpMtx.ObjectId
                            PntLab.PntLoc = TmpLdr.StartPoint
                            PntLab.LabStr = TmpMtx.Text
                            LabLst.Add(PntLab)
                        End If
                    End If
                ElseIf TypeOf (TmpEnt) Is MLeader Then
                    Dim TmpMld As MLeader = CType(TmpEnt, MLeader)
                    If TmpMld.LeaderLineCount > 0 Then
                        If TmpMld.ContentType = Autodesk.AutoCAD.DatabaseServices.ContentType.MTextContent Then
                            Using TmpMtx As MText = TmpMld.MText
                                If TmpMtx.Text.IsValid Then
                                    Dim PntLab As New PntLabType()
                                    ' For a multileader the id is the multileader itself, not its
                                    ' text, and line breaks in the text become spaces.
                                    PntLab.LabOid = TmpOid
                                    PntLab.LabStr = TmpMtx.Text.Replace(vbCrLf, " ")
                                    Try
                                        PntLab.PntLoc = TmpMld.GetFirstVertex(0)
                                    Catch Exx As Autodesk.AutoCAD.Runtime.Exception
                                        PntLab.PntLoc = TmpMld.GetFirstVertex(1)
                                    Finally
                                        LabLst.Add(PntLab)
                                    End Try
                                End If
                            End Using
                        End If
                    End If
                ElseIf TypeOf (TmpEnt) Is MText Then
                    Dim TmpMtx As MText = CType(TmpEnt, MText)
                    If TmpMtx.Text.IsValid Then
                        Dim PntLab As New PntLabType()
                        PntLab.LabOid = TmpMtx.ObjectId
                        ' Plain MText and single-line text are placed at the center of their
                        ' geometric extents, not at their insertion point.
                        PntLab.PntLoc = TmpMtx.GeometricExtents.Center
                        PntLab.LabStr = TmpMtx.Text
                        LabLst.Add(PntLab)
                    End If
                ElseIf TypeOf (TmpEnt) Is DBText Then
                    Dim TmpTxt As DBText = CType(TmpEnt, DBText)
                    ' Single-line text is trimmed before the test and before it is stored, so text
                    ' made only of spaces is skipped.
                    If TmpTxt.TextString.Trim.IsValid Then
                        Dim PntLab As New PntLabType()
                        PntLab.LabOid = TmpTxt.ObjectId
                        PntLab.PntLoc = TmpTxt.GeometricExtents.Center
                        PntLab.LabStr = TmpTxt.TextString.Trim
                        LabLst.Add(PntLab)
                    End If
                End If
            End If
            ProgressBump(ActEdt)
        Next TmpOid
        ProgressStop(ActEdt)

        VisibleLabels = LabLst

    End Function

    Private Sub JoinCommand(ByVal PriEnt As Entity, ByVal SecEnt As Entity())

        ' DRAWORDERCTL is saved and restored around the join. CMDECHO is set back to 1 rather than
        ' to its earlier value.
        Dim SavDro As Short = CShort(Application.GetSystemVariable("DRAWORDERCTL"))

        ' --- Set Internal Preferences
        Application.SetSystemVariable("CMDECHO", 0)
        Application.SetSystemVariable("DRAWORDERCTL", 0)

        Using Arb As New ResultBuffer

            ' Builds the PEDIT input: Multiple, the objects, Enter to end selection, Join, then
            ' two Enters to accept the fuzz distance and finish.
            Arb.Add(New TypedValue(CInt(LispDataType.Text), "_PEDIT"))
            Arb.Add(New TypedValue(CInt(LispDataType.Text), "_M"))
            Arb.Add(New TypedValue(CInt(LispDataType.ObjectId), PriEnt.ObjectId))

            For Each SecEmp As Entity In SecEnt
                Arb.Add(New TypedValue(CInt(LispDataType.ObjectId), SecEmp.ObjectId))
            Next SecEmp
            ' Each empty string acts as an Enter; removing one changes which prompt the next token
            ' answers.
            Arb.Add(New TypedValue(CInt(LispDataType.Text), ""))
            Arb.Add(New TypedValue(CInt(LispDataType.Text), "_J"))
            Arb.Add(New TypedValue(CInt(LispDataType.Text), ""))
            Arb.Add(New TypedValue(CInt(LispDataType.Text), ""))

            RunCommand(Arb)

        End Using

        ' --- Set Internal Preferences
        Application.SetSystemVariable("DRAWORDERCTL", SavDro)
        ' Runs after the command has finished, because RunCommand goes through Editor.Command,
        ' which completes before returning.
        Application.SetSystemVariable("CMDECHO", 1)

    End Sub

#End Region

#Region " Lisp "

    Public Sub LoadLisp(ByVal FilNam As String)

        If IO.File.Exists(FilNam) Then

            ' --- Load a Lisp Command
            Dim LoadStr As String = "(load " + Chr(34) + FilNam.Replace("\", "/") + Chr(34) + ")" + Chr(13)
            ' Backslashes become forward slashes because Lisp strings treat a backslash as an
            ' escape. The load runs after the current command ends, because SendStringToExecute
            ' queues it.
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute(LoadStr, False, True, False)

        End If

    End Sub

    Public Sub LoadLisp(ByVal LspLst As List(Of String), Optional ByVal IncWrp As Boolean = True)

        ' Always writes to the same temporary file name, so each call overwrites the file written
        ' by the call before it.
        Dim LspPth As String = IO.Path.GetTempPath + "tempfile.lsp"

        Using TmpStrWrt As New IO.StreamWriter(LspPth, False, System.Text.Encoding.Default)

            If IncWrp Then

                TmpStrWrt.WriteLine(";")
                TmpStrWrt.WriteLine("; --- You may delete this temporary file !!!")
                TmpStrWrt.WriteLine(";")
                TmpStrWrt.WriteLine("(setq cmdecho (getvar ""CMDECHO""))")
                TmpStrWrt.WriteLine("(setvar ""CMDECHO"" 0)")
                ' With IncWrp, the code is wrapped in an undo group with command echo saved and
                ' switched off, so the whole script can be undone in one step.
                TmpStrWrt.WriteLine("(command ""_.UNDO"" ""_G"")")

            End If

            For Each TmpStr As String In LspLst
                TmpStrWrt.WriteLine(TmpStr)
            Next TmpStr

            If IncWrp Then

                TmpStrWrt.WriteLine("(command ""_.UNDO"" ""_E"")")
                TmpStrWrt.WriteLine("(setvar ""CMDECHO"" cmdecho)")
                TmpStrWrt.WriteLine("(princ)")

            End If

            TmpStrWrt.Close()
        End Using

        Dim LoadStr As String = "(load " + Chr(34) + LspPth.Replace("\", "/") + Chr(34) + ")" + Chr(13)
        ' Loading is queued, so the caller goes on before the script runs, and the temporary file
        ' must stay until then.
        Application.DocumentManager.MdiActiveDocument.SendStringToExecute(LoadStr, False, True, False)

    End Sub

#End Region

#Region " Lists "

    Public Function ListSelect(ByVal CurEdt As Editor, ByVal ShoLst As List(Of String), Optional ByVal ShoPmt As String = "Enter Choice") As PromptIntegerResult

        EchoString(ActEdt, vbLf, True)
        Dim LstNum As Integer = 0
        For Each TmpStr As String In ShoLst
            ' The entries are numbered from 1 with two digits, such as "01. ", so the number typed
            ' is one more than the list index.
            EchoString(ActEdt, Format(LstNum + 1, "00") + ". " + TmpStr, True)
            LstNum += 1
        Next TmpStr

        Dim PmpRes As New PromptIntegerOptions("DS> " + ShoPmt + ":")
        PmpRes.AllowZero = False
        PmpRes.AllowNegative = False
        PmpRes.DefaultValue = 1
        PmpRes.UseDefaultValue = True

        ' The prompt rejects zero and negative numbers and defaults to 1, but does not check the
        ' upper limit; callers must compare the value with the list count.
        ListSelect = ActEdt.GetInteger(PmpRes)

    End Function

#End Region

#Region " Management "

    Public Function ModelCount(ByVal CurEdt As Editor) As UInt32

        Dim CtrNum As UInt32 = 0

        ' TransPush ensures a transaction is available for opening model space, and TransPop
        ' afterwards disposes it only when TransPush started it.
        TransPush(ActEdt)

        Dim CurMod As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
        For Each TmpOid As ObjectId In CurMod
            CtrNum += 1
        Next TmpOid

        TransPop(ActEdt)

        ModelCount = CtrNum

    End Function

    Public Function Prefix(ByVal CurEdt As Editor) As String

        Dim PrpStr As String = ""

        ' An untitled drawing has no folder, so the user's documents folder is used instead, with
        ' a separator added.
        If Application.GetSystemVariable("DWGTITLED") = 1 Then
            PrpStr = CStr(Application.GetSystemVariable("DWGPREFIX"))
        Else
            PrpStr = CStr(Application.GetSystemVariable("MYDOCUMENTSPREFIX") & "\")
        End If

        Prefix = PrpStr

    End Function

#End Region

#Region " Preferences "

    Public Function ProductKeyFull(ByVal CurEdt As Editor) As String

        Return HostApplicationServices.Current.MachineRegistryProductRootKey

    End Function

    Public Function ProductName(ByVal CurEdt As Editor) As String

        Return "AutoCAD"

    End Function

    Public Function ProductCode(ByVal CurEdt As Editor) As Integer

        ' Reads a three-character prefix and two four-character fields from _PKSER and returns the
        ' prefix plus the absolute difference of the fields. Prefix 123 with fields 1234 and 1000
        ' gives 357.
        Dim PkvRes As String = CStr(Application.GetSystemVariable("_PKSER"))
        Dim PrdPre As Integer = GenStrings.ToInteger(PkvRes.Substring(0, 3))
        Dim ProdEnd As Integer = GenStrings.ToInteger(PkvRes.Substring(5, 4))
        Dim CurMnt As Integer = GenStrings.ToInteger(PkvRes.Substring(9, 4))
        If (ProdEnd > CurMnt) Then Return (ProdEnd - CurMnt) + PrdPre
        Return (CurMnt - ProdEnd) + PrdPre

    End Function

    Public Function ProductType(ByVal CurEdt As Editor) As ProductEnum

        Return ProductEnum.AutoCAD

    End Function

    Public Function PickSize(ByVal CurEdt As Editor) As Double

        ' Converts the APERTURE pixel size into drawing units at the current zoom.
        PickSize = PixelUnits(CInt(Application.GetSystemVariable("APERTURE")))

    End Function

#End Region

#Region " Progress "

    <System.Runtime.CompilerServices.Extension()>
    Public Sub ProgressInit(ByVal CurEdt As Editor, ByVal Prompt As String, ByVal CtrQty As Long)

        ' Any earlier meter is replaced without being stopped, so ProgressStop should close one
        ' meter before another starts.
        AcdPrg = New ProgressMeter
        AcdPrg.Start(Prompt)
        AcdPrg.SetLimit(CtrQty)

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub ProgressBump(ByVal CurEdt As Editor)

        ' Advances the meter one step; it fails when ProgressInit has not run first.
        AcdPrg.MeterProgress()

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub ProgressStop(ByVal CurEdt As Editor)

        ' The meter is stopped, disposed and cleared, so a further ProgressBump without a new
        ' ProgressInit fails.
        AcdPrg.Stop()
        AcdPrg.Dispose()
        AcdPrg = Nothing

    End Sub

    Public Function PumpPntString(ByVal CurEdt As Editor, ByVal PrcPnt As Geometry.Point3d) As Boolean

        Dim PntRun As Boolean = False
        ' CMDNAMES names the running command, and the point text is chosen to suit that command's
        ' prompts.
        Dim PntStr As String = CType(Application.GetSystemVariable("CMDNAMES"), Object).ToString.ToUpper()

        If PrcPnt.IsValid Then

            Dim CmdLin As String = ""

            If PntStr.StartsWith("3DPOLY") Then

                CmdLin = PrcPnt.ToStringXYZ + vbCr

            ElseIf PntStr.StartsWith("AECCDRAWFEATURELINE") Then

                ' This command gets X,Y first and the elevation as a separate answer, hence two
                ' carriage returns.
                CmdLin = PrcPnt.ToStringXY + vbCr + PrcPnt.Z.ToString + vbCr

            ElseIf PntStr.StartsWith("MLINE") Then

                CmdLin = PrcPnt.ToStringXY + vbCr

            ElseIf PntStr.StartsWith("PLINE") Then

                CmdLin = PrcPnt.ToStringXY + vbCr

            End If

            If CmdLin.IsValid Then
                ' Sent with document activation off, the call wrapped, and echo on. When the
                ' running command is none of those listed, nothing is sent and the result is
                ' False.
                SendCommand(ActEdt, CmdLin, False, True, True)
                PntRun = True
            End If

        End If

        PumpPntString = PntRun

    End Function

#End Region

#Region " Purge "

    Public Sub PurgeAll(ByVal CurEdt As Editor)

        Application.AcadApplication.ActiveDocument.PurgeAll()

    End Sub

#End Region

#Region " Regen Screen "

    Public Sub Redraw(ByVal CurEdt As Editor, Optional ByVal Name As Long() = Nothing, Optional ByVal Mode As Integer = 1)

        ' Name defaults to Nothing and Mode to 1, and both are passed straight to the native
        ' redraw.
        acedRedraw(Name, Mode)

    End Sub

    Public Sub Refresh(ByVal CurEdt As Editor)

        ' The document is locked so that flushing graphics and the short transaction also work
        ' when called from outside a command, such as from a modeless window.
        Using ActDoc.LockDocument

            ' --- Document Transaction Function
            ActDoc.TransactionManager.EnableGraphicsFlush(True)

            Using DwgTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                ActDoc.TransactionManager.QueueForGraphicsFlush()
                ActDoc.TransactionManager.FlushGraphics()
                ActDoc.Editor.UpdateScreen()
                DwgTrn.Commit()
            End Using

        End Using

    End Sub

    Public Function RunCommand(ByVal ResBuf As ResultBuffer) As Integer

        ' The native pointer of the buffer is passed to acedCmdS, which rebuilds the values from
        ' it, so the buffer must stay alive until this returns.
        RunCommand = acedCmdS(ResBuf.UnmanagedObject)

    End Function

#End Region

#Region " Save "

    Public Function Save(ByVal CurEdt As Editor, ByVal DwgNam As String) As Boolean

        Dim SavGud As Boolean = True

        Try

            ' Reaches the running application through COM and saves the open document indexed by
            ' file name only, so two open drawings with the same name in different folders cannot
            ' be told apart.
            Dim AcadApp As Object = Marshal.GetActiveObject(ComAppString(ActEdt))
            With AcadApp
                .Documents(IO.Path.GetFileName(DwgNam)).Save()
            End With
            AcadApp = Nothing

        Catch Exx As Autodesk.AutoCAD.Runtime.Exception
            SavGud = False
        Catch Exx As COMException
            SavGud = False
        End Try

        Save = SavGud

    End Function

    Public Function SaveAll(ByVal CurEdt As Editor) As Integer

        Dim noSav As Integer = 0

        Dim AcadApp As Object = Marshal.GetActiveObject(ComAppString(ActEdt))
        ' Only titled drawings with unsaved changes (DBMOD above 0) are saved; the count of saved
        ' drawings is returned.
        For Each acDoc As Object In AcadApp.Documents

            ' --- Only if the drawing has a file name
            If acDoc.GetVariable("DwgTitled") = 1 Then

                ' --- Only if the drawing needs saving
                If acDoc.GetVariable("DBMOD") > 0 Then

                    ' --- Save the drawing
                    acDoc.Save()
                    noSav += 1
                End If

            End If
        Next acDoc
        AcadApp = Nothing

        SaveAll = noSav

    End Function

    Public Function SaveFormat(ByVal CurEdt As Editor) As String

        Dim LstFmt As String = ""

        ' Maps the host major version to its native save format; majors not listed return an empty
        ' string.
        Select Case Application.Version.Major

            Case 17 : LstFmt = "2007"
            Case 18 : LstFmt = "2010"
            Case 19 : LstFmt = "2013"
            Case 20 : LstFmt = "2013"
            Case 21 : LstFmt = "2013"
            Case 22 : LstFmt = "2018"
            Case 23 : LstFmt = "2018"

        End Select

        SaveFormat = LstFmt

    End Function

    Public Function SaveFormats(ByVal CurEdt As Editor) As List(Of String)

        Dim LstFmt As New List(Of String)
        ' The three oldest formats are always offered, and newer ones are added by major version;
        ' majors not listed get only those three.
        LstFmt.AddRange(New String() {"2000", "2004", "2007"})

        Select Case Application.Version.Major

            Case 18 : LstFmt.AddRange(New String() {"2010"})
            Case 19 : LstFmt.AddRange(New String() {"2010", "2013"})
            Case 20 : LstFmt.AddRange(New String() {"2010", "2013"})
            Case 21 : LstFmt.AddRange(New String() {"2010", "2013"})
            Case 22 : LstFmt.AddRange(New String() {"2010", "2013", "2018"})
            Case 23 : LstFmt.AddRange(New String() {"2010", "2013", "2018"})

        End Select

        SaveFormats = LstFmt

    End Function

    Public Sub SendCommand(ByVal CurEdt As Editor, ByVal ComStr As String, ByVal ActApp As Boolean, ByVal WrpDoc As Boolean, ByVal CmdEch As Boolean)

        ' Queues text on the active document, whatever Editor was passed in. ActApp, WrpDoc and
        ' CmdEch are passed as the activate, wrap-up-inactive-doc and echo flags.
        Application.DocumentManager.MdiActiveDocument.SendStringToExecute(ComStr, ActApp, WrpDoc, CmdEch)

    End Sub

#End Region

#Region " Prompt "

    Public Sub ShowPrompt(ByVal CurEdt As Editor)

        Internal.Utils.PostCommandPrompt()

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub ShowTextScreen(ByVal CurEdt As Editor)

        Internal.Utils.ShowHideTextWindow(True)

    End Sub

#End Region

#Region " Selections "

    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetSelection(ByVal CurEdt As Editor, ByVal OidLst As List(Of ObjectId))

        ' Making the objects the implied selection means a command started next uses them as its
        ' pre-selection.
        Dim SelSet As SelectionSet = SelectionSet.FromObjectIds(OidLst.ToArray)
        ActEdt.SetImpliedSelection(SelSet)
        ActEdt.SelectImplied()
        ActEdt.UpdateScreen()
        GenSystem.DoEvents()

    End Sub

#End Region

#Region " Status Bar "

    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetStatus(ByVal CurEdt As Editor, Optional ByVal StrVal As String = "")

        ' MODEMACRO text shows in the status bar; the default empty string clears any custom text.
        Application.SetSystemVariable("MODEMACRO", StrVal)

    End Sub

#End Region

#Region " Support Path "

    Public Function SupportPathAdd(ByVal CurEdt As Editor, ByVal PthStr As String) As Boolean

        Dim IsAdd As Boolean = False

        Dim SptPth As String = SupportPath(ActEdt)
        ' The check is a case-insensitive substring test, so adding "C:\Lib" when "C:\Lib2" is
        ' already listed counts as present. Both branches return True.
        If SptPth.ToUpper.Contains(PthStr.ToUpper) = False Then
            SptPth &= IIf(SptPth.EndsWith(";") = False, ";", "")
            SptPth += PthStr
            Application.Preferences.Files.SupportPath = SptPth ' --- Updates the Preferences
            IsAdd = True
        Else
            IsAdd = True
        End If

        SupportPathAdd = IsAdd

    End Function

    Public Function SupportPath(ByVal CurEdt As Editor) As String

        Dim RetStr As String = Application.Preferences.Files.SupportPath
        ' Every trailing semicolon is removed, so splitting the result does not end in empty
        ' entries.
        While RetStr.EndsWith(";") = True
            RetStr = RetStr.Substring(0, RetStr.Length - 1)
        End While

        SupportPath = RetStr

    End Function

    Public Function SupportPaths(ByVal CurEdt As Editor) As List(Of String)

        ' Empty entries can still come from doubled semicolons inside the path; FindInPath and
        ' FindFilesInPath skip them through Directory.Exists.
        SupportPaths = New List(Of String)(SupportPath(CurEdt).Split(";"c)) ' Lint : Possible Use of Anonymous Array Issue

    End Function

#End Region

#Region " Text Size "

    Public Function TextSize(ByVal CurEdt As Editor) As Double

        TextSize = CDbl(Application.GetSystemVariable("TEXTSIZE"))

    End Function

#End Region

#Region " Titled "

    Public Function Titled(ByVal CurEdt As Editor) As Boolean

        Dim IsTtl As Boolean = False

        If Application.GetSystemVariable("DWGTITLED") = 1 Then IsTtl = True

        Titled = IsTtl

    End Function

#End Region

#Region " Transactions "

    ''' <summary>
    ''' Holds the transaction in use between TransPush and TransPop. It is a single shared field, so
    ''' pushes cannot be nested.
    ''' </summary>
    Private UseTrn As Transaction

    Public Sub TransCommit(ByVal CurEdt As Editor)

        ' Commits only a transaction that TransPush started itself; a caller's transaction is left
        ' for its owner to commit.
        If NewTrn Then UseTrn.Commit()

    End Sub

    ''' <summary>
    ''' True only while UseTrn is a transaction that TransPush started.
    ''' </summary>
    Private NewTrn As Boolean = False

    Public Sub TransPush(ByVal CurEdt As Editor)

        Dim ActDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' An existing top transaction is reused. A new one is started only when none is open, so
        ' the expected order is TransPush, work, TransCommit, TransPop.
        UseTrn = ActDwg.TransactionManager.TopTransaction
        If UseTrn Is Nothing Then
            UseTrn = ActDwg.TransactionManager.StartTransaction
            NewTrn = True
        End If

    End Sub

    Public Sub TransPop(ByVal CurEdt As Editor)

        ' Disposing the transaction TransPush started ends it; without a prior TransCommit its
        ' changes are rolled back. A reused transaction is only released from the field reference.
        If NewTrn Then
            UseTrn.Dispose()
            UseTrn = Nothing
        End If

        NewTrn = False

    End Sub

#End Region

#Region " Translate Points "

    <System.Runtime.CompilerServices.Extension()>
    Public Function TransPaperToModel(ByVal CurEdt As Editor, ByVal PapPnt As Geometry.Point3d) As Geometry.Point3d

        Dim WrkPnt As Geometry.Point3d

        ' Codes 3, 2 and 0 are the paper-space display, display and world systems. The point goes
        ' from paper space to display, then from display to world.
        Dim rbFrom As New ResultBuffer(New TypedValue() {New TypedValue(CInt(LispDataType.Int16), 3)})
        Dim rbParp As New ResultBuffer(New TypedValue() {New TypedValue(CInt(LispDataType.Int16), 2)})
        Dim rbTo As New ResultBuffer(New TypedValue() {New TypedValue(CInt(LispDataType.Int16), 0)})

        Dim WrkPnn() As Double = {PapPnt.X, PapPnt.Y, 0}
        acedTrans(WrkPnn, rbFrom.UnmanagedObject, rbParp.UnmanagedObject, 0, WrkPnn)
        acedTrans(WrkPnn, rbParp.UnmanagedObject, rbTo.UnmanagedObject, 0, WrkPnn)
        ' The Z value is forced to 0, so only the plan position is converted.
        WrkPnt = New Geometry.Point3d(WrkPnn(0), WrkPnn(1), 0)

        TransPaperToModel = WrkPnt

    End Function

    Public Function TransformWCStoUCS(ByVal WCSPnt As Geometry.Point3d) As Geometry.Point3d

        Dim ActEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' The current UCS matrix maps UCS to WCS, so its inverse maps world points into UCS.
        ' ConvertWCS2UCS does the same through the Editor passed in.
        Dim MtxWCS As Geometry.Matrix3d = ActEdt.CurrentUserCoordinateSystem.Inverse()

        TransformWCStoUCS = WCSPnt.TransformBy(MtxWCS)

    End Function

    Public Function TransformUCStoWCS(ByVal UCSPnt As Geometry.Point3d) As Geometry.Point3d

        Dim ActEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' Uses the active document's editor; ConvertUCS2WCS does the same through the Editor
        ' passed in.
        Dim MtxUCS As Geometry.Matrix3d = ActEdt.CurrentUserCoordinateSystem

        TransformUCStoWCS = UCSPnt.TransformBy(MtxUCS)

    End Function

    Public Function ConvertUCS2WCS(ByVal CurEdt As Editor, ByVal CnvPnt As Geometry.Point3d) As Geometry.Point3d

        ConvertUCS2WCS = CnvPnt.TransformBy(CurEdt.CurrentUserCoordinateSystem)

    End Function

    Public Function ConvertWCS2UCS(ByVal CurEdt As Editor, ByVal CnvPnt As Geometry.Point3d) As Geometry.Point3d

        ConvertWCS2UCS = CnvPnt.TransformBy(CurEdt.CurrentUserCoordinateSystem.Inverse)

    End Function

#End Region

#Region " Units "

    <System.Runtime.CompilerServices.Extension()>
    Public Function InsUnits(ByVal CurEdt As Editor) As Integer

        InsUnits = CInt(Application.GetSystemVariable("INSUNITS"))

    End Function

#End Region

#Region " Valid Name "

    Public Function ValidName(ByVal CurEdt As Editor, ByVal ChkNam As String) As Boolean

        Dim IsGud As Boolean = True

        ' A name containing any of these characters returns False; an empty name passes.
        Dim BadChr As New List(Of String)(New String() {"\", "<", ">", "/", "?", Chr(34), ":", ";", "*", "|", ",", "=", "`"})
        For Each TmpStr As String In BadChr
            If ChkNam.Contains(TmpStr) Then
                IsGud = False
                Exit For
            End If
        Next TmpStr

        ValidName = IsGud

    End Function

#End Region

#Region " Version "

    Public Function VersionTrue(ByVal CurEdt As Editor) As System.Version

        Return Application.Version

    End Function

    Public Function VersionNum(ByVal CurEdt As Editor) As Single

        Dim VerNum As Single = 0S
        Dim HstVer As System.Version = Application.Version
        Dim MajPrt As Single = HstVer.Major
        ' Builds major.minor as one decimal, rounded through one-decimal text, so version 23.1
        ' gives 23.1 and a minor of 10 adds a whole 1.0.
        Dim MinPrt As Single = CSng(HstVer.Minor * 0.1)
        VerNum = MajPrt + MinPrt
        VersionNum = GenStrings.ToSingle(VerNum.ToString("0.0"))

    End Function

#End Region

#Region " Windows Rectangle "

    Public Function WindowsRect(ByVal CurEdt As Editor) As System.Drawing.Rectangle

        Dim WinPos As System.Drawing.Rectangle
        ' The device-independent position and size are truncated to whole values by CInt.
        Dim WinTop As Integer = CInt(Application.MainWindow.DeviceIndependentLocation.Y)
        Dim WinLft As Integer = CInt(Application.MainWindow.DeviceIndependentLocation.X)
        Dim WinWth As Integer = CInt(Application.MainWindow.DeviceIndependentSize.Width)
        Dim WinHgt As Integer = CInt(Application.MainWindow.DeviceIndependentSize.Height)
        WinPos = New System.Drawing.Rectangle(WinLft, WinTop, WinWth, WinHgt)

        WindowsRect = WinPos

    End Function

#End Region

#Region " Wipeout Frames "

    Public Sub WipeoutFrames(ByVal CurEdt As Editor, ByVal UseVal As Boolean)

        If UseVal Then
            Application.SetSystemVariable("WIPEOUTFRAME", 1)
        Else
            Application.SetSystemVariable("WIPEOUTFRAME", 0)
        End If

    End Sub

#End Region

#Region " Zoom "

    Public Sub ZoomAll(ByVal CurEdt As Editor)

        ' --- ZoomAll
        Application.AcadApplication.ZoomAll()

    End Sub

    Public Sub ZoomCenter(ByVal CurEdt As Editor, ByVal CenPnt As Geometry.Point3d, Optional ByVal SclFac As Double = Nothing)

        ' A scale of 0, which Nothing becomes for a Double, means the current view height is kept
        ' and only the center moves.
        If SclFac = Nothing Then SclFac = CDbl(Application.GetSystemVariable("VIEWSIZE"))
        Application.AcadApplication.ZoomCenter(New Double() {CenPnt.X, CenPnt.Y, 0}, SclFac)

    End Sub

    Public Sub ZoomExtents(ByVal CurEdt As Editor)

        ' --- Zoom Extents - Zoom Extents doesn't seem to work with SendStringToExecute
        Application.AcadApplication.ZoomExtents()

    End Sub

    Public Sub ZoomPrevious(ByVal CurEdt As Editor)

        ' --- Zoom Previous - Doesn't work with SendStringToExecute
        Application.AcadApplication.ZoomPrevious()

    End Sub

    Public Sub ZoomWindow(ByVal CurEdt As Editor, ByVal CorPt1 As Geometry.Point3d, ByVal CorPt2 As Geometry.Point3d, Optional ByVal PadPer As Single = 0)

        ' The window is widened on each side by PadPer times its size. Corners (0,0) and (100,50)
        ' with 0.1 give (-10,-5) and (110,55). CorPt1 is taken as the lower-left corner.
        Dim WndLf2 As Double = CorPt1.X - (CorPt2.X - CorPt1.X) * PadPer
        Dim WndVt1 As Double = CorPt1.Y - (CorPt2.Y - CorPt1.Y) * PadPer
        Dim WndRt2 As Double = CorPt2.X + (CorPt2.X - CorPt1.X) * PadPer
        Dim WndHz1 As Double = CorPt2.Y + (CorPt2.Y - CorPt1.Y) * PadPer

        Application.AcadApplication.ZoomWindow(New Double() {WndLf2, WndVt1, 0}, New Double() {WndRt2, WndHz1, 0})

    End Sub

    Public Function PixelUnits(ByVal NumPix As Integer) As Double

        Dim Scn2Ary As Geometry.Point2d = CType(Application.GetSystemVariable("SCREENSIZE"), Geometry.Point2d)
        Dim ViwSiz As Double = CDbl(Application.GetSystemVariable("VIEWSIZE"))
        ' Drawing units per pixel equal the view height divided by the screen height in pixels.
        ' VIEWSIZE 500 on a 1000 pixel tall view with NumPix 10 gives 5 units.
        PixelUnits = (ViwSiz / Scn2Ary.Y) * NumPix

    End Function

#End Region

End Module
