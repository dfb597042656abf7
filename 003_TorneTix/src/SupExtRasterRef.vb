' Extension methods on RasterImage that convert between model points and the image's pixel grid
' and work on the image file behind it. The coordinate methods all go through
' PixelToModelTransform or its inverse. Both SaveRegion overloads use PixelCoord to turn drawing
' geometry into pixel shapes before cropping or masking a Bitmap loaded from ImageFile. Corners
' supplies the outline for FloatGeometry's selection and the offset for PositionUpperLeft.
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Public Module SupExtRasterRef
#Region "Corners"
    <System.Runtime.CompilerServices.Extension()>
    Public Function Corners(ByVal ImgRef As RasterImage) As List(Of Point3d)

        Dim RsrPnts As New List(Of Point3d)

        Dim VrtLst As Point3dCollection = ImgRef.GetVertices
        RsrPnts = VrtLst.ToList3D

        Return RsrPnts

    End Function

#End Region

#Region "FloatGeometry"
    '<doc>
    '<summary>Float all colliding geometry above the provided object.</summary>
    '<param name="ImgRef">RasterImage to be compared with</param>
    '</doc>
    '<system>Drawing</system>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub FloatGeometry(ByVal ImgRef As RasterImage)

        Dim EntLst As New List(Of ObjectId)

        ' ObjectId.GetObject opens through the top transaction, so the caller must have one
        ' started. The draw order table is opened for write because MoveToTop changes it.
        Dim DrawBlk As BlockTableRecord = ImgRef.BlockId.GetObject(OpenMode.ForRead)
        Dim DrwOrd As DrawOrderTable = DrawBlk.DrawOrderTableId.GetObject(OpenMode.ForWrite)

        Dim SrrPnt As List(Of Point3d) = ImgRef.Corners

        Dim FilLst As New List(Of TypedValue)
        ' A start code of "*" matches every entity type, so the filter passes everything the
        ' polygon crosses.
        FilLst.Add(New TypedValue(DxfCode.Start, "*"))
        Dim SelFil As New SelectionFilter(FilLst.ToArray)

        Dim SelRes As PromptSelectionResult = ActEdt.SelectCrossingPolygon(SrrPnt.ToCollection, SelFil)

        If SelRes.Status = PromptStatus.OK Then
            For Each SrrEnt As ObjectId In SelRes.Value.GetObjectIds
                ' The image always crosses its own outline, so it is left out; otherwise it would
                ' be lifted above the geometry again.
                If Not SrrEnt.Equals(ImgRef.ObjectId) Then EntLst.CheckAdd(SrrEnt)
            Next
        End If

        DrwOrd.MoveToTop(EntLst.ToCollection)

    End Sub
#End Region
#Region "ImageFile"
    <System.Runtime.CompilerServices.Extension()>
    Public Function ImageFile(ByVal ImgRef As RasterImage) As String

        Dim ImgDef As RasterImageDef = ImgRef.ImageDefId.GetObject(OpenMode.ForRead)
        Return ImgDef.ActiveFileName

    End Function
#End Region
#Region "PositionUpperLeft"
    <System.Runtime.CompilerServices.Extension()>
    Public Sub PositionUpperLeft(ByVal ImgRef As RasterImage)

        Dim Corners As List(Of Point3d) = ImgRef.Corners
        ' Moving by the vector from vertex 1 to vertex 0 puts what was at vertex 1 where vertex 0
        ' was. For example, corners (0,0) and (0,10) give a move of (0,-10).
        Dim DisVec As Vector3d = Corners(1).GetVectorTo(Corners(0))
        ImgRef.TransformBy(Matrix3d.Displacement(DisVec))

    End Sub
#End Region
#Region "PixelCoord"
    <System.Runtime.CompilerServices.Extension()>
    Public Function PixelCoord(ByVal ImgRef As RasterImage, ByVal ChkPnt As Point3d) As Drawing.Point

        ' The inverse of PixelToModelTransform takes a model point into pixel space. CInt then
        ' rounds half to even, so an X of 12.5 becomes 12 and 13.5 becomes 14.
        Dim SftPnt As Point3d = ChkPnt.TransformBy(ImgRef.PixelToModelTransform.Inverse)
        Return New Drawing.Point(CInt(SftPnt.X), CInt(SftPnt.Y))

    End Function
#End Region
#Region "SaveRegion"
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SaveRegion(ByVal ImgRef As RasterImage, ByVal BoxExt As Extents3d, ByVal FilNam As String, Optional ByVal CrpImg As Boolean = False)

        Dim StrPnt As Drawing.Point = ImgRef.PixelCoord(BoxExt.MinPoint)
        Dim EndPnt As Drawing.Point = ImgRef.PixelCoord(BoxExt.MaxPoint)
        Using GrcMgr As New Bitmap(ImageFile(ImgRef))
            If CrpImg Then
                ' The crop rectangle takes its top from the max point's pixel Y and its height as
                ' the min point's Y minus that. For example, pixel points (10,80) and (50,20) give
                ' a 40 by 60 box at (10,20).
                Dim ClpReg As New Rectangle(StrPnt.X, EndPnt.Y, EndPnt.X - StrPnt.X, StrPnt.Y - EndPnt.Y)
                Using BmpObj As Bitmap = GrcMgr.Clone(ClpReg, GrcMgr.PixelFormat)
                    BmpObj.Save(FilNam, Drawing.Imaging.ImageFormat.Jpeg)
                End Using
            Else
                ' Source and destination rectangles are the same, so the area is copied at its own
                ' position onto a white canvas sized from ImageWidth and ImageHeight.
                Dim BmpReg As New Rectangle(StrPnt.X, StrPnt.Y, EndPnt.X - StrPnt.X, EndPnt.Y - StrPnt.Y)
                Using NewImg As New Bitmap(CInt(ImgRef.ImageWidth), CInt(ImgRef.ImageHeight))
                    Using NewGrc As Graphics = Graphics.FromImage(NewImg)
                        NewGrc.Clear(Drawing.Color.White)
                        NewGrc.DrawImage(GrcMgr, BmpReg, BmpReg, Drawing.GraphicsUnit.Pixel)
                    End Using
                    NewImg.Save(FilNam, Drawing.Imaging.ImageFormat.Jpeg)
                End Using
            End If
        End Using

    End Sub
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SaveRegion(ByVal ImgRef As RasterImage, ByVal BndPts As List(Of Point3d), ByVal FilNam As String)

        Dim ClpReg As New List(Of Drawing.Point)
        For Each BndPnt As Point3d In BndPts
            ClpReg.Add(ImgRef.PixelCoord(BndPnt))
        Next
        Dim GrcPth As New Drawing2D.GraphicsPath
        GrcPth.AddPolygon(ClpReg.ToArray)

        Using GrcMgr As New Bitmap(ImageFile(ImgRef))
            Using NewImg As New Bitmap(CInt(ImgRef.ImageWidth), CInt(ImgRef.ImageHeight))
                Using NewGrc As Graphics = Graphics.FromImage(NewImg)
                    NewGrc.Clear(Drawing.Color.White)
                    ' Clipping before drawing the whole source at the origin keeps only pixels
                    ' inside the polygon, and the rest stays white. The file is always written as
                    ' JPEG, whatever its extension.
                    NewGrc.SetClip(GrcPth)
                    NewGrc.DrawImage(GrcMgr, 0, 0)
                End Using
                NewImg.Save(FilNam, Drawing.Imaging.ImageFormat.Jpeg)
            End Using
        End Using

    End Sub
#End Region
#Region "WorldCoord"
    <System.Runtime.CompilerServices.Extension()>
    Public Function WorldCoord(ByVal ImgRef As RasterImage, ByVal ChkPnt As Drawing.Point) As Point3d

        Dim CrdPnt As New Point3d(ChkPnt.X, ChkPnt.Y, 0)
        Return CrdPnt.TransformBy(ImgRef.PixelToModelTransform)

    End Function
#End Region
#Region "PixelCoords"
    <System.Runtime.CompilerServices.Extension()>
    Public Function PixelCoords(ByVal ImgRef As RasterImage, ByVal PntLst As List(Of Point3d)) As List(Of Drawing.Point)

        Dim DrwLst As New List(Of Drawing.Point)

        ' The inverse is built once and reused, giving the same points as calling PixelCoord on
        ' each.
        Dim TfmMtx As Matrix3d = ImgRef.PixelToModelTransform.Inverse

        For Each CstPnt As Point3d In PntLst
            Dim TfmPnt As Point3d = CstPnt.TransformBy(TfmMtx)
            DrwLst.Add(New Drawing.Point(CInt(TfmPnt.X), CInt(TfmPnt.Y)))
        Next

        Return DrwLst

    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function WorldCoords(ByVal ImgRef As RasterImage, ByVal PntLst As List(Of Drawing.Point)) As List(Of Point3d)

        Dim ModLst As New List(Of Point3d)
        Dim TfmMtx As Matrix3d = ImgRef.PixelToModelTransform
        For Each DrwPnt As Drawing.Point In PntLst
            Dim CstPnt As New Point3d(DrwPnt.X, DrwPnt.Y, 0)
            ModLst.Add(CstPnt.TransformBy(TfmMtx))
        Next
        Return ModLst

    End Function
#End Region

End Module
