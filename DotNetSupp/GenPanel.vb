Imports System.IO

Namespace DotNetSupp

    ''' <summary>
    ''' A small vector view drawn on a Panel: background vectors (LoadVectors) and overlays (AddOverlay) in world
    ''' coordinates, shown in the window SetWindow sets. Overlay texts: "S|a|r|g|b|width" sets the colour and pen
    ''' width of what follows; "L|x1|y1|x2|y2" a line; "P|x,y|x,y|..." a polyline; "C|x|y|radius" a circle (radius in
    ''' pixels); "A|x|y|size|text" a text; "R|x1|y1|x2|y2|border|fill" a rectangle.
    ''' </summary>
    Public Module GenPanel

        ''' <summary>
        ''' Holds one panel's view window and drawing lists. The window starts at 0..1 on both axes,
        ''' so a panel that never had SetWindow still draws.
        ''' </summary>
        Private Class PanelState
            Public MinX As Double = 0, MinY As Double = 0, MaxX As Double = 1, MaxY As Double = 1
            Public Vectors As New List(Of List(Of PointF))
            Public Overlays As New List(Of String)
        End Class

        ''' <summary>
        ''' Keeps one state per panel. StateOf fills it lazily, Panel_Paint reads it, and a panel's
        ''' entry is removed when the panel is disposed.
        ''' </summary>
        Private ReadOnly States As New Dictionary(Of Panel, PanelState)

        ''' <summary>
        ''' Every public method goes through here, so any of them registers the panel. The
        ''' TryGetValue gate ensures the Paint and Disposed handlers are attached once per panel, on
        ''' its first use.
        ''' </summary>
        Private Function StateOf(ByVal Pnl As Panel) As PanelState
            Dim Sta As PanelState = Nothing
            If Not States.TryGetValue(Pnl, Sta) Then
                Sta = New PanelState
                States.Add(Pnl, Sta)
                AddHandler Pnl.Paint, AddressOf Panel_Paint
                AddHandler Pnl.Disposed, Sub(s, e) States.Remove(Pnl)
            End If
            Return Sta
        End Function

        Public Sub ClearAll(ByVal Pnl As Panel)
            Dim Sta As PanelState = StateOf(Pnl)
            Sta.Vectors.Clear()
            Sta.Overlays.Clear()
        End Sub

        Public Sub ClearOverlays(ByVal Pnl As Panel)
            StateOf(Pnl).Overlays.Clear()
        End Sub

        Public Sub SetWindow(ByVal Pnl As Panel, ByVal MinX As Double, ByVal MinY As Double, ByVal MaxX As Double, ByVal MaxY As Double)
            Dim Sta As PanelState = StateOf(Pnl)
            ' Each pair is stored ordered, so SetWindow(Pnl, 10, 0, 0, 5) keeps MinX 0, MaxX 10,
            ' MinY 0, MaxY 5.
            Sta.MinX = Math.Min(MinX, MaxX) : Sta.MaxX = Math.Max(MinX, MaxX)
            Sta.MinY = Math.Min(MinY, MaxY) : Sta.MaxY = Math.Max(MinY, MaxY)
        End Sub

        Public Sub AddOverlay(ByVal Pnl As Panel, ByVal OvrStr As String)
            If Not String.IsNullOrEmpty(OvrStr) Then StateOf(Pnl).Overlays.Add(OvrStr)
        End Sub

        ''' <summary>Reads polylines from a text file, one a line, as "x,y" pairs separated by spaces or "|" (no file: none).</summary>
        Public Sub LoadVectors(ByVal Pnl As Panel, ByVal FilNam As String)
            Dim Sta As PanelState = StateOf(Pnl)
            ' The panel is registered before the file check, even when there is no file. Lines are
            ' appended to Vectors, so reloading needs ClearAll first.
            If String.IsNullOrEmpty(FilNam) OrElse Not File.Exists(FilNam) Then Return
            For Each Lin As String In File.ReadLines(FilNam)
                Dim Pts As New List(Of PointF)
                For Each Prt As String In Lin.Split({" "c, "|"c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                    Dim XY() As String = Prt.Split(","c)
                    If XY.Length >= 2 Then Pts.Add(New PointF(CSng(GenStrings.ToDouble(XY(0))), CSng(GenStrings.ToDouble(XY(1)))))
                Next
                ' DrawLines needs at least two points, so a line with fewer adds nothing.
                If Pts.Count > 1 Then Sta.Vectors.Add(Pts)
            Next
        End Sub

        Public Sub RedrawAll(ByVal Pnl As Panel)
            ' Registers the panel first, so the Paint handler exists before the repaint is
            ' requested.
            StateOf(Pnl)
            Pnl.Invalidate()
        End Sub

        Private Sub Panel_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            Dim Pnl As Panel = DirectCast(sender, Panel)
            Dim Sta As PanelState = Nothing
            ' A panel whose state was removed draws nothing.
            If Not States.TryGetValue(Pnl, Sta) Then Return
            ' The tiny floor keeps a zero-width or zero-height window from dividing by zero.
            Dim Wid As Double = Math.Max(Sta.MaxX - Sta.MinX, 0.000000001), Hgt As Double = Math.Max(Sta.MaxY - Sta.MinY, 0.000000001)
            ' One scale serves both axes (the smaller fit), so shapes keep their aspect, and the
            ' offsets centre the window. For a 200x100 client and window 0..10 by 0..10: Scl =
            ' min(20, 10) = 10, OfX = 50, OfY = 0, and world (5,5) maps to screen (100,50).
            Dim Scl As Double = Math.Min(Pnl.ClientSize.Width / Wid, Pnl.ClientSize.Height / Hgt)
            Dim OfX As Double = (Pnl.ClientSize.Width - Wid * Scl) / 2, OfY As Double = (Pnl.ClientSize.Height - Hgt * Scl) / 2
            ' Y is flipped so that world Y grows upward on the screen.
            Dim ToScr As Func(Of Double, Double, PointF) = Function(x, y) New PointF(CSng(OfX + (x - Sta.MinX) * Scl), CSng(Pnl.ClientSize.Height - OfY - (y - Sta.MinY) * Scl))
            Dim Num As Func(Of String, Double) = Function(s) GenStrings.ToDouble(s)
            Using VecPen As New Pen(Pnl.ForeColor)
                For Each Pts As List(Of PointF) In Sta.Vectors
                    e.Graphics.DrawLines(VecPen, Pts.Select(Function(p) ToScr(p.X, p.Y)).ToArray)
                Next
            End Using
            ' Colour and width restart at red and 1 on every paint. "S" entries change them only
            ' for the entries after them, in list order.
            Dim CurCol As Color = Color.Red
            Dim CurWid As Single = 1
            For Each Ovr As String In Sta.Overlays
                Dim Prt() As String = Ovr.Split("|"c)
                Try
                    ' The pen and brush are built per entry from the current colour and width, so
                    ' an "S" entry takes effect from the next entry on.
                    Using OvrPen As New Pen(CurCol, CurWid), OvrBru As New SolidBrush(CurCol)
                        Select Case Prt(0).ToUpperInvariant
                            Case "S"
                                CurCol = Color.FromArgb(CInt(Num(Prt(1))), CInt(Num(Prt(2))), CInt(Num(Prt(3))), CInt(Num(Prt(4))))
                                ' The width is at least 1 and is 1 when the sixth field is absent.
                                CurWid = CSng(Math.Max(1, If(Prt.Length > 5, Num(Prt(5)), 1)))
                            Case "L"
                                e.Graphics.DrawLine(OvrPen, ToScr(Num(Prt(1)), Num(Prt(2))), ToScr(Num(Prt(3)), Num(Prt(4))))
                            Case "P"
                                Dim Pts As PointF() = Prt.Skip(1).Select(Function(s) s.Split(","c)).Where(Function(a) a.Length >= 2).Select(Function(a) ToScr(Num(a(0)), Num(a(1)))).ToArray
                                If Pts.Length > 1 Then e.Graphics.DrawLines(OvrPen, Pts)
                            Case "C"
                                Dim Cen As PointF = ToScr(Num(Prt(1)), Num(Prt(2)))
                                ' The radius is used as pixels and is not scaled with the window.
                                Dim Rad As Single = CSng(Num(Prt(3)))
                                e.Graphics.DrawEllipse(OvrPen, Cen.X - Rad, Cen.Y - Rad, Rad * 2, Rad * 2)
                            Case "A"
                                ' The font size is at least 1.
                                Using Fnt As New Font(Pnl.Font.FontFamily, CSng(Math.Max(1, Num(Prt(3)))))
                                    e.Graphics.DrawString(If(Prt.Length > 4, Prt(4), ""), Fnt, OvrBru, ToScr(Num(Prt(1)), Num(Prt(2))))
                                End Using
                            Case "R"
                                Dim P1 As PointF = ToScr(Num(Prt(1)), Num(Prt(2))), P2 As PointF = ToScr(Num(Prt(3)), Num(Prt(4)))
                                Dim Rct As New RectangleF(Math.Min(P1.X, P2.X), Math.Min(P1.Y, P2.Y), Math.Abs(P2.X - P1.X), Math.Abs(P2.Y - P1.Y))
                                ' The fill is the current colour at alpha 64 and is drawn only
                                ' when the seventh field is true. It is drawn before the border,
                                ' so the border stays on top.
                                If Prt.Length > 6 AndAlso GenStrings.ToBoolean(Prt(6)) Then
                                    Using Fil As New SolidBrush(Color.FromArgb(64, CurCol))
                                        e.Graphics.FillRectangle(Fil, Rct)
                                    End Using
                                End If
                                ' The border is drawn when its field is absent or true, so
                                ' "R|x1|y1|x2|y2" draws an outline with no fill.
                                If Prt.Length <= 5 OrElse GenStrings.ToBoolean(Prt(5)) Then e.Graphics.DrawRectangle(OvrPen, Rct.X, Rct.Y, Rct.Width, Rct.Height)
                        End Select
                    End Using
                Catch ex As IndexOutOfRangeException
                    ' An overlay text with too few values draws nothing.
                End Try
            Next
        End Sub

    End Module

End Namespace
