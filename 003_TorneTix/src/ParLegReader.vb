Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Legal Reader: reads the calls (bearings and distances, curves with radius, chord and arc) of
''' a legal description text, shows them with their closure, and draws them as a polyline. It
''' reads the calls in the wording the Legal Writer (ParLegWriter) writes.
''' </summary>
Public Class ParLegReader

    Private ObjKey As String = "ParLegRed"

    ''' <summary>
    ''' One call: the azimuth and distance of its chord, and for a curve its radius and bulge.
    ''' </summary>
    Private Structure LegCalRec
        Public CalAzi As Double
        Public CalDis As Double
        Public CalRad As Double
        Public CalBlg As Double
        Public BrgStr As String
    End Structure

    Private CalLst As New List(Of LegCalRec)
    Private BegPnt As Point3d = Point3d.Origin
    Private HasBeg As Boolean = False

    ' A quadrant bearing such as N 45°30'15" E (the seconds are optional).
    Private BrgPat As String = "([NS])\s*(\d{1,3}(?:\.\d+)?)\s*(?:°|º|d|deg\w*)\s*(?:(\d{1,2})\s*(?:'|′|m|min\w*)\s*)?(?:(\d{1,2}(?:\.\d+)?)\s*(?:""|″|''|s|sec\w*)\s*)?([EW])\b"
    Private NumPat As String = "(\d[\d,]*(?:\.\d+)?)"

#Region "Form Event Methods"

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Text = "C3DTools " & Text
        SplCon.SplitterDistance = CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "SplCon", SplCon.SplitterDistance))
        TbrAcd.Enabled = False
        KeyPreview = True
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SplCon", SplCon.SplitterDistance)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub TbrOpn_Click(sender As Object, e As EventArgs) Handles TbrOpn.Click
        Using OpnDia As New OpenFileDialog
            OpnDia.Filter = "Text (*.txt)|*.txt|Html (*.htm;*.html)|*.htm;*.html|Rich Text (*.rtf)|*.rtf|All Files (*.*)|*.*"
            If OpnDia.ShowDialog(Me) = DialogResult.OK Then
                If IO.Path.GetExtension(OpnDia.FileName).ToLower = ".rtf" Then
                    RtfBox.LoadFile(OpnDia.FileName, RichTextBoxStreamType.RichText)
                Else
                    RtfBox.Text = IO.File.ReadAllText(OpnDia.FileName)
                End If
            End If
        End Using
    End Sub

    Private Sub TbrPst_Click(sender As Object, e As EventArgs) Handles TbrPst.Click
        RtfBox.Paste()
    End Sub

    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click
        RtfBox.Clear()
        CalLst.Clear()
        CalGrd.Rows.Clear()
        CloVal.Text = "."
        TbrAcd.Enabled = False
    End Sub

    Private Sub TbrRed_Click(sender As Object, e As EventArgs) Handles TbrRed.Click
        ReadCalls(RtfBox.Text)
        CalGrd.Rows.Clear()
        For CalIdx As Integer = 0 To CalLst.Count - 1
            Dim CalRec As LegCalRec = CalLst(CalIdx)
            If CalRec.CalBlg = 0 Then
                CalGrd.Rows.Add(CalIdx + 1, "Line", CalRec.BrgStr, CalRec.CalDis.ToString("0.00"), "", "")
            Else
                CalGrd.Rows.Add(CalIdx + 1, "Curve", CalRec.BrgStr, CalRec.CalDis.ToString("0.00"), CalRec.CalRad.ToString("0.00"), IIf(CalRec.CalBlg < 0, "Right", "Left"))
            End If
        Next
        CloVal.Text = ClosureText()
        TbrAcd.Enabled = CalLst.Count > 0
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & CalLst.Count & ") Calls Read", True)
    End Sub

    ''' <summary>
    ''' Draws the calls from the description's point of beginning (its N and E coordinates), or
    ''' from a picked point when the description has none.
    ''' </summary>
    Private Sub TbrAcd_Click(sender As Object, e As EventArgs) Handles TbrAcd.Click
        If CalLst.Count = 0 Then Exit Sub
        Dim StrPnt As Point3d = BegPnt
        If Not HasBeg Then
            SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
            Dim BegOpt As New PromptPointOptions(vbCrLf & "DS> Point of Beginning:")
            Dim BegRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(BegOpt)
            SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
            If Not BegRes.Status = PromptStatus.OK Then Exit Sub
            StrPnt = BegRes.Value
        End If
        Using DrwTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim MdlSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim PlnObj As Polyline = CallsPolyline(StrPnt)
            MdlSpc.AppendEntity(PlnObj)
            DrwTrn.AddNewlyCreatedDBObject(PlnObj, True)
            DrwTrn.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & CalLst.Count & ") Calls Drawn", True)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

#End Region

#Region "Reading"

    ''' <summary>
    ''' Splits the text into calls at each "thence" and reads the bearing and distance of each; a
    ''' call that speaks of a curve reads its chord bearing, chord distance, radius, arc length and
    ''' turn. The point of beginning is the first N and E coordinate pair before the first call.
    ''' </summary>
    Private Sub ReadCalls(ByVal LegTxt As String)
        CalLst.Clear()
        HasBeg = False
        LegTxt = Regex.Replace(LegTxt, "<[^>]*>", " ").Replace("&nbsp;", " ")
        Dim CalPrt() As String = Regex.Split(LegTxt, "\bthence\b", RegexOptions.IgnoreCase)
        Dim BegMat As Match = Regex.Match(CalPrt(0), "\bN\s*[:=]?\s*" & NumPat & "\W+E\s*[:=]?\s*" & NumPat, RegexOptions.IgnoreCase)
        If BegMat.Success Then
            BegPnt = New Point3d(NumValue(BegMat.Groups(2).Value), NumValue(BegMat.Groups(1).Value), 0)
            HasBeg = True
        End If
        For PrtIdx As Integer = 1 To CalPrt.Length - 1
            Dim CalTxt As String = CalPrt(PrtIdx)
            Dim BrgMat As Match = Regex.Match(CalTxt, BrgPat, RegexOptions.IgnoreCase)
            If Not BrgMat.Success Then Continue For
            Dim CalRec As New LegCalRec
            CalRec.BrgStr = BrgMat.Groups(1).Value.ToUpper & " " & BrgMat.Groups(2).Value & "°" & _
                            IIf(BrgMat.Groups(3).Success, BrgMat.Groups(3).Value, "0") & "'" & _
                            IIf(BrgMat.Groups(4).Success, BrgMat.Groups(4).Value, "0") & """ " & BrgMat.Groups(5).Value.ToUpper
            CalRec.CalAzi = GenConvert.Brg2Az(CalRec.BrgStr)
            If Regex.IsMatch(CalTxt, "\bcurve\b", RegexOptions.IgnoreCase) Then
                CalRec.CalRad = ValueAfter(CalTxt, "radius")
                CalRec.CalDis = ValueAfter(CalTxt, "chord (?:distance|length)")
                Dim ArcLen As Double = ValueAfter(CalTxt, "arc length")
                If CalRec.CalRad <= 0 OrElse CalRec.CalDis <= 0 Then Continue For
                Dim CenAng As Double
                If ArcLen > 0 Then
                    CenAng = ArcLen / CalRec.CalRad
                Else
                    CenAng = 2 * Math.Asin(Math.Min(1.0, CalRec.CalDis / (2 * CalRec.CalRad)))
                End If
                CalRec.CalBlg = Math.Tan(CenAng / 4)
                If Regex.IsMatch(CalTxt, "\bto the right\b|\bclockwise\b", RegexOptions.IgnoreCase) Then CalRec.CalBlg = -CalRec.CalBlg
            Else
                CalRec.CalDis = ValueAfter(CalTxt, "distance")
                If CalRec.CalDis <= 0 Then
                    Dim DisMat As Match = Regex.Match(CalTxt.Substring(BrgMat.Index + BrgMat.Length), NumPat)
                    If DisMat.Success Then CalRec.CalDis = NumValue(DisMat.Groups(1).Value)
                End If
                If CalRec.CalDis <= 0 Then Continue For
            End If
            CalLst.Add(CalRec)
        Next
    End Sub

    ''' <summary>
    ''' The first number after a phrase, for example 125.50 in "a radius of 125.50 feet".
    ''' </summary>
    Private Function ValueAfter(ByVal CalTxt As String, ByVal KeyPat As String) As Double
        Dim ValMat As Match = Regex.Match(CalTxt, "\b" & KeyPat & "\b\D{0,20}?" & NumPat, RegexOptions.IgnoreCase)
        If ValMat.Success Then Return NumValue(ValMat.Groups(1).Value)
        Return 0
    End Function

    Private Function NumValue(ByVal NumStr As String) As Double
        Return GenStrings.ToDouble(NumStr.Replace(",", ""))
    End Function

    ''' <summary>
    ''' The calls as a polyline from a start point; the last vertex is dropped and the polyline
    ''' closed when the calls end within 0.01 of the start.
    ''' </summary>
    Private Function CallsPolyline(ByVal StrPnt As Point3d) As Polyline
        Dim PlnObj As New Polyline
        Dim CurPnt As Point3d = StrPnt
        PlnObj.AddVertexAt(0, New Point2d(CurPnt.X, CurPnt.Y), 0, 0, 0)
        For CalIdx As Integer = 0 To CalLst.Count - 1
            PlnObj.SetBulgeAt(CalIdx, CalLst(CalIdx).CalBlg)
            CurPnt = SupExtMath.PntPolar(CurPnt, CalLst(CalIdx).CalAzi, CalLst(CalIdx).CalDis)
            PlnObj.AddVertexAt(CalIdx + 1, New Point2d(CurPnt.X, CurPnt.Y), 0, 0, 0)
        Next
        If PlnObj.NumberOfVertices > 2 AndAlso SupExtMath.Distance(CurPnt, StrPnt) < 0.01 Then
            PlnObj.RemoveVertexAt(PlnObj.NumberOfVertices - 1)
            PlnObj.Closed = True
        End If
        Return PlnObj
    End Function

    ''' <summary>
    ''' Walks the calls' chords and reports the misclosure, total distance and precision ratio.
    ''' </summary>
    Private Function ClosureText() As String
        If CalLst.Count = 0 Then Return "."
        Dim CurPnt As Point3d = Point3d.Origin
        Dim TotDis As Double = 0
        For Each CalRec As LegCalRec In CalLst
            CurPnt = SupExtMath.PntPolar(CurPnt, CalRec.CalAzi, CalRec.CalDis)
            TotDis += CalRec.CalDis
        Next
        Dim CloDis As Double = SupExtMath.Distance(CurPnt, Point3d.Origin)
        Dim CloPrc As String = "1/Infinity"
        If CloDis > 0.0000005 Then
            Dim PrcRat As Double = TotDis / CloDis
            CloPrc = IIf(PrcRat > 1000000.0, "1/1000000+", "1/" & PrcRat.ToString("0"))
        Else
            CloDis = 0
        End If
        Return "Error Dist: " & CloDis.ToString("0.000000") & "   Total Dist: " & TotDis.ToString("0.000") & "   Ratio: " & CloPrc
    End Function

#End Region

End Class
