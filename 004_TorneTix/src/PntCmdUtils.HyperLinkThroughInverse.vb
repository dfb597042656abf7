' Three survey-point editor commands share this module: HyperLink attaches image files to points,
' Interp creates points along a grade line, and Inverse reports inverse data between picked
' points. HyperLink runs a keyword loop to edit settings loaded from the registry. Enter saves
' them and processes a point selection. Cancel discards them. Interp reads two picks, a start
' elevation and an increment, then adds one point per elevation step in a single call. Inverse
' stores the chosen method in the registry and then branches to arc, pairwise, radial or chained
' reporting. Interp and Inverse each commit their transaction on every exit path, including after
' a cancelled prompt.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Imports DotNetSupp

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Gis.Map
Imports Autodesk.Gis.Map.Utilities
Imports Autodesk.Gis.Map.ObjectData
Imports Autodesk.Gis.Map.Constants
Imports Autodesk.Gis.Map.ImportExport

Partial Public Module PntCmdUtils

#Region "Image Hyper Link Command"

  ''' <summary>
  ''' The five settings live in local strings until Enter is pressed, so edits made in the keyword
  ''' loop are lost if the user cancels. The loop repeats after each keyword and ends only on Enter
  ''' (which runs the linking) or on any other status.
  ''' </summary>
  Public Sub HyperLink()

    SupExtEditor.SetCommandHelp(ActEdt(), "")

    ' One registry section holds all five HyperLink settings, both for the initial read and for
    ' the save on Enter.
    Dim RegKey As String = "PntHypDes"

    '<Retrieve Name of Action Drawing>
    Dim ActFil As String = SupExtEditor.FullName(ActEdt())

    '<Retrieve Current Parent of Action Drawing>
    Dim ActFol As String = Path.GetDirectoryName(SupExtEditor.FullName(ActEdt()))

    '<Retrieve Previous Settings>
    Dim FolNam As String = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegKey, "ImgFol", ActFol)
    ' The folder defaults to the drawing's own folder. The mask default "[^-]+$" captures the
    ' trailing run of characters after the last hyphen, so "Tree-Oak-17" yields "17".
    Dim ExtNam As String = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegKey, "ImgExt", "Jpg")
    Dim MskStr As String = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegKey, "RegStr", "[^-]+$")
    Dim RelPth As String = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegKey, "RelPth", "Yes")
    Dim UseTyp As String = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegKey, "UseTyp", "Desc")

    ' AllowNone makes a bare Enter return PromptStatus.None, which is the branch that starts the
    ' linking rather than a cancel.
    Dim PntOpt As New PromptKeywordOptions(vbCrLf & "DS> Option or <Enter to start>")

    PntOpt.Keywords.Add("Extension")
    PntOpt.Keywords.Add("Folder")
    PntOpt.Keywords.Add("Mask")
    PntOpt.Keywords.Add("Relative")
    PntOpt.Keywords.Add("Type")

    PntOpt.AllowNone = True

    '<Loop for Action>
    Dim ExitLoop As Boolean = False

    While Not ExitLoop

      ' The current settings are echoed on every pass, so the user sees the effect of each edit
      ' before pressing Enter.
      EchoString(ActEdt(), String.Format("DS> Regex: {0}, Relative: {1}, Extension: {2}, Type: {3}",
                                       MskStr, RelPth, ExtNam, UseTyp), True)

      EchoString(ActEdt(), String.Format("DS> Folder: {0}", FolNam), True)

      Dim PntRes As PromptResult = ActEdt().GetKeywords(PntOpt)

      '<Error Checking>
      If PntRes.Status = PromptStatus.OK Then
        Select Case PntRes.StringResult.ToUpper

          Case "EXTENSION"

            Dim ExtOpt As New PromptKeywordOptions(vbCrLf & "DS> File Extension:")

            ExtOpt.Keywords.Add("Bmp")
            ExtOpt.Keywords.Add("Gif")
            ExtOpt.Keywords.Add("Jpg")
            ExtOpt.Keywords.Add("Png")
            ExtOpt.Keywords.Add("Tif")

            ' The offered default is the stored registry value. The in-session ExtNam is used only
            ' when nothing is stored yet, so it can differ from the value shown in the status
            ' line.
            ExtOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegKey, "ImgExt", ExtNam)

            Dim ExtRes As PromptResult = ActEdt().GetKeywords(ExtOpt)

            ' Both OK and Keyword statuses are accepted as a valid choice. Any other status leaves
            ' ExtNam unchanged.
            If ExtRes.Status = PromptStatus.OK Or ExtRes.Status = PromptStatus.Keyword Then ExtNam = ExtRes.StringResult

          Case "FOLDER"

            Using FolBrw As New Windows.Forms.FolderBrowserDialog

              FolBrw.Description = "Select Image Folder"

              FolBrw.ShowNewFolderButton = False

              ' The dialog opens at the current folder. A cancelled dialog keeps FolNam as it was.
              FolBrw.SelectedPath = FolNam

              Dim FolRes As Windows.Forms.DialogResult = FolBrw.ShowDialog()

              If FolRes = Windows.Forms.DialogResult.OK Then FolNam = FolBrw.SelectedPath

            End Using

          Case "MASK"

            Dim StrOpt As New PromptStringOptions(vbCrLf & "DS> Regex String:")

            StrOpt.DefaultValue = MskStr

            Dim StrRes As PromptResult = ActEdt().GetString(StrOpt)

            ' Only an OK result replaces the mask. The pattern is not validated here, so a
            ' malformed regex would only fail later at Regex.Match.
            If StrRes.Status = PromptStatus.OK Then MskStr = StrRes.StringResult

          Case "RELATIVE"

            Dim RelOpt As New PromptKeywordOptions(vbCrLf & "DS> Relative Path:")

            RelOpt.Keywords.Add("Yes")
            RelOpt.Keywords.Add("No")

            ' As with the extension, the default comes from the stored value, and the unsaved
            ' RelPth is used only as the fallback.
            RelOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegKey, "RelPth", RelPth)

            Dim RelRes As PromptResult = ActEdt().GetKeywords(RelOpt)

            If RelRes.Status = PromptStatus.OK Or RelRes.Status = PromptStatus.Keyword Then RelPth = RelRes.StringResult

          Case "TYPE"

            ' Type has no prompt. Each selection flips between matching on the description and
            ' matching on the point name.
            UseTyp = IIf(UseTyp = "Desc", "Name", "Desc")

        End Select

      ElseIf PntRes.Status = PromptStatus.None Then '<No Selection>

        '<Save Settings>
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegKey, "ImgFol", FolNam)
        ' Settings are saved before the selection, so they persist even if no points are picked or
        ' none match.
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegKey, "ImgExt", ExtNam)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegKey, "RegStr", MskStr)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegKey, "RelPth", RelPth)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegKey, "UseTyp", UseTyp)

        '<Loop for Selection>
        Using ActTrx As Transaction = ActDbs.TransactionManager.StartTransaction

          ' < Retrieve Survey Points >
          Dim SrvPts As List(Of SurveyPoint) = Points.SelectPoints("")

          '<Loop for Points>
          If SrvPts.Count > 0 Then

            For Each CurPnt As SurveyPoint In SrvPts

              ' "Desc" uses the full description. Any other value uses the point's name as the
              ' text to match.
              Dim StrVal As String = IIf(UseTyp = "Desc", CurPnt.FullDescription, CurPnt.Point)

              ' When there is no match, Match.ToString gives an empty string, which the IsValid
              ' check below rejects, so that point is skipped silently.
              Dim StrMch As String = Regex.Match(StrVal, MskStr).ToString

              '<Verify Point Name Extracted>
              If GenStrings.IsValid(StrMch) Then

                '<Checking for Image File>
                Dim ImgFil As String = FolNam & "\" & StrMch & "." & ExtNam.ToLower

                ' Only an existing file is linked. A missing file is reported and that point is
                ' left unchanged.
                If File.Exists(ImgFil) Then

                  Dim NewPth As String = ImgFil
                  Dim ObjId As ObjectId = CurPnt.ObjectId
                  Dim SrvPnt As Entity = ObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

                  ' A relative path is computed against the drawing file, not its folder, and it
                  ' becomes both the link name and the lookup key below.
                  If RelPth.ToUpper = "YES" Then NewPth = GenSystem.GetRelativePath(ActFil, NewPth)

                  Using HypCol As HyperLinkCollection = SrvPnt.Hyperlinks

                    Dim FndHyp As HyperLink = Nothing

                    If HypCol.Count > 0 Then

                      ' An existing link with the same name, compared case-insensitively, is
                      ' removed before the new one is added. Re-running the command therefore
                      ' replaces the link instead of duplicating it.
                      For Each HypLnk As HyperLink In HypCol
                        If HypLnk.Name.ToUpper = NewPth.ToUpper Then
                          FndHyp = HypLnk
                          Exit For
                        End If
                      Next

                    End If

                    If Not FndHyp Is Nothing Then HypCol.Remove(FndHyp)

                    Using NewHyp As New HyperLink

                      NewHyp.Name = NewPth
                      ' The description is the file name without extension, which is the matched
                      ' text whenever that text has no dots or separators.
                      NewHyp.Description = Path.GetFileNameWithoutExtension(NewPth)

                      HypCol.Add(NewHyp)

                    End Using

                  End Using

                Else

                  EchoString(ActEdt(), "DS> Image [" & ImgFil & "] Not Found", True)

                End If

              End If

            Next

          End If

          ' The commit covers every hyperlink change made in the loop. A failure before this point
          ' leaves the drawing unchanged.
          ActTrx.Commit()

        End Using

        ExitLoop = True

      Else

        ' Cancel or any other non-OK, non-None status ends the command without saving settings.
        ExitLoop = True

      End If

    End While

  End Sub

#End Region

#Region "Interpolate Command"

  ''' <summary>
  ''' Creates points where the straight grade line between two picked points crosses each elevation
  ''' step from a chosen start elevation.
  ''' </summary>
  Public Sub Interp()

    SupExtEditor.SetCommandHelp(ActEdt(), "")

    '<Loop for Transaction>
    Using ActTrx As Transaction = ActDbs.TransactionManager.StartTransaction

      Dim BegPnt As Points.PickPoint = Points.SelectPoint("DS> Begin Point:", Nothing)

      If BegPnt.ValPik Then

        Dim EndPnt As Points.PickPoint = Points.SelectPoint("DS> Ending Point:", BegPnt.PntLoc)

        If EndPnt.ValPik Then

          Dim BegEle As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Begin Elev:")

          ' The default is the truncated begin elevation plus one, so 101.4 gives 102 and -3.4
          ' gives -2.
          BegEle.DefaultValue = Fix(BegPnt.PntLoc.Z) + 1

          Dim BegRes As PromptDoubleResult = ActEdt().GetDouble(BegEle)

          If BegRes.Status = PromptStatus.OK Then

            Dim IncPnt As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Increment:")

            ' The increment default is shared through the general settings section. It is written
            ' back only after a positive increment is accepted.
            IncPnt.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "ElvInc", 1.0)

            Dim IncRes As PromptDoubleResult = ActEdt().GetDouble(IncPnt)

            If IncRes.Status = PromptStatus.OK Then

              ' Only positive increments proceed, because the For loop counts upward. If the end
              ' point is not higher than the start elevation, the loop runs zero times and no
              ' points are created.
              If IncRes.Value > 0 Then

                Dim ItpPnt As New List(Of SurveyPoint)

                Dim SrvPnt As SurveyPoint
                Dim ItpHgt As Double
                Dim ZDelta As Double
                Dim ItpLoc As Point3d
                Dim ItpDis As Double
                Dim ItpScl As Double
                Dim ItpAzi As Double

                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "ElvInc", IncRes.Value)

                ItpAzi = SupExtMath.Azimuth(BegPnt.PntLoc, EndPnt.PntLoc)
                ItpDis = SupExtMath.Distance(BegPnt.PntLoc, EndPnt.PntLoc, False)
                ZDelta = EndPnt.PntLoc.Z - BegPnt.PntLoc.Z
                ' ItpScl is horizontal distance per unit of elevation. For a begin Z of 100, an
                ' end Z of 110 and a horizontal distance of 50, it equals 5.
                ItpScl = 1 / (ZDelta / ItpDis)

                ' The upper bound is the truncated end elevation. With an end Z of 110.7, a start
                ' of 102 and a step of 2, the elevations are 102, 104, 106, 108 and 110.
                For ItpHgt = BegRes.Value To Fix(EndPnt.PntLoc.Z) Step IncRes.Value

                  ZDelta = ItpHgt - BegPnt.PntLoc.Z

                  ' This reuses ZDelta for the rise from the begin point. For a height of 104 in
                  ' the example above, the rise is 4 and the offset is 20 along the begin-to-end
                  ' azimuth.
                  ItpDis = ItpScl * ZDelta

                  ItpLoc = SupExtMath.PntPolar(BegPnt.PntLoc, ItpAzi, ItpDis, Double.MinValue)

                  SrvPnt = New SurveyPoint

                  SrvPnt.Point = "<Auto>"
                  SrvPnt.Northing = ItpLoc.Y
                  SrvPnt.Easting = ItpLoc.X
                  ' The elevation is set from the loop value, not from the computed location.
                  SrvPnt.Elevation = ItpHgt
                  SrvPnt.RawDescription = ""

                  ItpPnt.Add(SrvPnt)

                Next

                ' Points.Add returns the points it created. A shorter result than the request
                ' triggers one warning, without saying which points failed.
                If Points.Add(ItpPnt, True, "").Count < ItpPnt.Count Then Call EchoString(ActEdt(), "DS> Error Creating One or More Points !!!", True)

              End If

            End If

          End If

        End If

      End If

      ' This commit runs whether or not any prompt was cancelled.
      ActTrx.Commit()

    End Using

  End Sub

#End Region

#Region "Inverse Command"

  ''' <summary>
  ''' The chosen method is saved immediately, so it becomes the default next time even if the later
  ''' picks are cancelled.
  ''' </summary>
  Public Sub Inverse()

    SupExtEditor.SetCommandHelp(ActEdt(), "")

    '<Loop for Transaction>
    Using ActTrx As Transaction = ActDbs.TransactionManager.StartTransaction

      Dim PntVie As Boolean = False

      Dim PntFmt As String = GenFormat.FormatStr(CInt(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LUPREC")), True)
      Dim MulMth As String

      Dim InvOpt As New PromptKeywordOptions(vbCrLf & "DS> Method ")

      InvOpt.Keywords.Add("Arc")
      InvOpt.Keywords.Add("Normal")
      InvOpt.Keywords.Add("Radial")
      InvOpt.Keywords.Add("Sequential")

      InvOpt.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PntMulCmd", "InvMth", "Normal")

      Dim InvRes As PromptResult = ActEdt().GetKeywords(InvOpt)

      ' Any other status skips every branch and falls through to the commit.
      If InvRes.Status = PromptStatus.OK Or InvRes.Status = PromptStatus.Keyword Then

        MulMth = InvRes.StringResult

        '<Save Settings>
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PntMulCmd", "InvMth", MulMth)

        Select Case MulMth.ToUpper

          ' Builds an arc from a hub and two picks. Its middle point lies on the average radius,
          ' along the azimuth from the hub toward the chord midpoint, and every derived arc value
          ' is then echoed.
          Case "ARC"

            Dim BegPnt As Points.PickPoint = Points.SelectPoint("DS> Hub Point:", Nothing)

            If BegPnt.ValPik Then

              EchoString(ActEdt(), "DS> Designate pick points in clockwise order !!!", True)

              Dim OnePnt As Points.PickPoint = Points.SelectPoint("DS> 1st Point:", BegPnt.PntLoc)

              If OnePnt.ValPik Then

                Dim TwoPnt As Points.PickPoint = Points.SelectPoint("DS> 2nd Point:", BegPnt.PntLoc)

                If TwoPnt.ValPik Then

                  Dim OneRad As Double = SupExtMath.Distance(BegPnt.PntLoc, OnePnt.PntLoc, False)
                  Dim TwoRad As Double = SupExtMath.Distance(BegPnt.PntLoc, TwoPnt.PntLoc, False)

                  ' BulFac holds the average of the two hub distances. For example, radii of 50.0
                  ' and 50.2 give 50.1.
                  Dim BulFac As Double = (OneRad + TwoRad) / 2.0

                  Dim AvePnt As Point3d = SupExtPoint3d.HalfWayTo(OnePnt.PntLoc, TwoPnt.PntLoc)

                  Dim NewPnt As Point3d = SupExtMath.PntPolar(BegPnt.PntLoc, SupExtMath.Azimuth(BegPnt.PntLoc, AvePnt), BulFac, Double.MinValue)

                  ' The variance percentage shows how far the two picks are from lying on one
                  ' circle around the hub.
                  EchoString(ActEdt(), "DS> Radius Variance " & DotNetSupp.GenDouble.Variance(OneRad, TwoRad).ToString("0.0000") & "%, " & BulFac.ToString("0.0000") & " Average", True)
                  EchoString(ActEdt(), "DS> " & StrDup(25, "-"), True)

                  ' The constructor takes start, middle and end points, so the clockwise pick
                  ' order sets which end is the start.
                  Using NewArc As New CircularArc3d(OnePnt.PntLoc, NewPnt, TwoPnt.PntLoc)

                    EchoString(ActEdt(), "ArcCot: " & ExtCircularArc.ArcCotangent(NewArc).ToString, True)
                    EchoString(ActEdt(), "ArcLen: " & ExtCircularArc.ArcLength2D(NewArc).ToString, True)
                    EchoString(ActEdt(), "ArcMid: " & SupExtPoint3d.ToStringXYZ(ExtCircularArc.ArcMidPoint(NewArc), ""), True)
                    EchoString(ActEdt(), "BegAzi: " & GenFormat.FmtDmsAng(ExtCircularArc.BeginAzimuth(NewArc), 0), True)
                    EchoString(ActEdt(), "BulFac: " & ExtCircularArc.BulgeFactor(NewArc).ToString, True)
                    EchoString(ActEdt(), "ChdAzi: " & GenFormat.FmtDmsAng(ExtCircularArc.ChordAzimuth(NewArc), 0), True)
                    EchoString(ActEdt(), "ChdBrg: " & GenFormat.FmtBearing(ExtCircularArc.ChordAzimuth(NewArc), 0, 0), True)
                    EchoString(ActEdt(), "ChdLen: " & ExtCircularArc.ChordDistance(NewArc).ToString, True)
                    EchoString(ActEdt(), "ChdMid: " & SupExtPoint3d.ToStringXYZ(ExtCircularArc.ChordMidPoint(NewArc), ""), True)
                    EchoString(ActEdt(), "CrvDir: " & GenFormat.FmtDmsAng(ExtCircularArc.CurveDirection(NewArc), 0), True)
                    EchoString(ActEdt(), "DegCrv: " & ExtCircularArc.DegreeOfCurve(NewArc).ToString, True)
                    EchoString(ActEdt(), "EndAzi: " & GenFormat.FmtDmsAng(ExtCircularArc.EndAzimuth(NewArc), 0), True)
                    EchoString(ActEdt(), "ExtDis: " & ExtCircularArc.ExternalDistance(NewArc).ToString, True)
                    EchoString(ActEdt(), "IntAng: " & ExtCircularArc.InteriorAngle(NewArc).ToString, True)
                    EchoString(ActEdt(), "MidOrd: " & ExtCircularArc.MiddleOrdinate(NewArc).ToString, True)
                    EchoString(ActEdt(), "PntInt: " & SupExtPoint3d.ToStringXYZ(ExtCircularArc.PointOfIntersection(NewArc), ""), True)
                    EchoString(ActEdt(), "RadLen: " & NewArc.Radius.ToString, True)
                    EchoString(ActEdt(), "SecAre: " & ExtCircularArc.SecantArea(NewArc).ToString, True)
                    EchoString(ActEdt(), "SegAre: " & ExtCircularArc.SegmentArea(NewArc).ToString, True)
                    EchoString(ActEdt(), "TanLen: " & ExtCircularArc.TangentLength(NewArc).ToString, True)

                  End Using

                End If

              End If

            End If

          Case "NORMAL"

            ' The pairwise mode repeats until either pick in a pair fails.
            Dim ExitLoop As Boolean = False

            While Not ExitLoop

              '<Loop for Selection>
              Dim FstPnt As Points.PickPoint = Points.SelectPoint("DS> First Point:", Nothing)

              '<Verify 1st Point Picked>
              If FstPnt.ValPik Then

                '<Loop for Selection>
                Dim SndPnt As Points.PickPoint = Points.SelectPoint("DS> Second Point:", FstPnt.PntLoc)

                '<Verify 2nd Point Picked>
                If SndPnt.ValPik Then

                  ' The view zooms to both points, with the 0.1 factor, only when either point
                  ' lies outside the current view extents.
                  Dim EdtExt As Extents3d = SupExtEditor.Extents(ActEdt())

                  If Not SupExtExtents3d.Encloses(EdtExt, FstPnt.PntLoc, True) Or Not SupExtExtents3d.Encloses(EdtExt, SndPnt.PntLoc, True) Then

                    Call SupExtEditor.ZoomWindow(ActEdt(), FstPnt.PntLoc, SndPnt.PntLoc, 0.1F)

                  End If

                  '<Solve Inverse Problem>
                  InversePoint(FstPnt.PntNam, FstPnt.PntLoc)
                  ' The report prints the first point, then the data between the points, then the
                  ' second point.
                  InverseMiddle(FstPnt.PntLoc, SndPnt.PntLoc)
                  InversePoint(SndPnt.PntNam, SndPnt.PntLoc)

                  '<Draw Vector Between Points>
                  ActEdt().DrawVector(FstPnt.PntLoc, SndPnt.PntLoc, 1, True)

                  ' PntVie records that temporary vectors were drawn, so the redraw at the end
                  ' runs only when needed.
                  PntVie = True

                Else

                  ExitLoop = True

                End If

              Else

                ExitLoop = True

              End If

            End While

          Case "RADIAL"

            Dim BegPnt As Points.PickPoint = Points.SelectPoint("DS> Hub Point:", Nothing)

            If BegPnt.ValPik Then

              EchoString(ActEdt(), "DS> Designate Target Points ...", True)

              Dim SrvPts As List(Of SurveyPoint) = Points.SelectPoints("")

              If SrvPts.Count > 0 Then

                EchoString(ActEdt(), StrDup(50, "-"), True)

                For Each SrvPnt As SurveyPoint In SrvPts

                  ' The hub is reported again before each target, so every block of output is
                  ' self-contained, with a dashed line between blocks.
                  InversePoint(BegPnt.PntNam, BegPnt.PntLoc)
                  InverseMiddle(BegPnt.PntLoc, SrvPnt.Location)
                  InversePoint(SrvPnt.Point, SrvPnt.Location)

                  EchoString(ActEdt(), StrDup(50, "-"), True)

                Next

              End If

            End If

          Case "SEQUENTIAL"

            Dim BegPnt As Points.PickPoint = Points.SelectPoint("DS> First Point:", Nothing)

            If BegPnt.ValPik Then

              ' ToaDis accumulates the same Distance measure used elsewhere in this module, over
              ' each leg of the chain.
              Dim ToaDis As Double = 0
              Dim ExitLoop As Boolean = False

              While Not ExitLoop

                Dim EndPnt As Points.PickPoint = Points.SelectPoint("DS> Next Point:", BegPnt.PntLoc)

                If EndPnt.ValPik Then

                  Dim EdtExt As Extents3d = SupExtEditor.Extents(ActEdt())

                  If Not SupExtExtents3d.Encloses(EdtExt, BegPnt.PntLoc, True) Or Not SupExtExtents3d.Encloses(EdtExt, EndPnt.PntLoc, True) Then

                    Call SupExtEditor.ZoomWindow(ActEdt(), BegPnt.PntLoc, EndPnt.PntLoc, 0.1F)

                  End If

                  '<Solve Inverse Problem>
                  InversePoint(BegPnt.PntNam, BegPnt.PntLoc)
                  InverseMiddle(BegPnt.PntLoc, EndPnt.PntLoc)
                  InversePoint(EndPnt.PntNam, EndPnt.PntLoc)

                  ToaDis += SupExtMath.Distance(BegPnt.PntLoc, EndPnt.PntLoc, False)

                  '<Draw Vector Between Points>
                  ActEdt().DrawVector(BegPnt.PntLoc, EndPnt.PntLoc, 1, True)

                  ' Each end point becomes the next leg's start, chaining the legs into a
                  ' traverse.
                  BegPnt = EndPnt

                  PntVie = True

                Else

                  ExitLoop = True

                End If

              End While

              ' The total is printed once, after the first failed pick ends the chain.
              EchoString(ActEdt(), "DS> Total Distance: " & ToaDis.ToString, True)

            End If

        End Select

      End If

      ' The redraw runs only when at least one vector was drawn in the normal or sequential modes.
      If PntVie Then SupExtEditor.Redraw(ActEdt(), Nothing, 1)

      ActTrx.Commit()

    End Using

  End Sub

#End Region

End Module
