Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp

''' <summary>
''' Adds survey (COGO) points at a station and offset of the alignment picked in the list, one
''' point per click of Add; each added point is listed with its station, offset and coordinates.
''' </summary>
Public Class AliPntAdd

    ''' <summary>
    ''' Key for ShowHelp and registry subkey under which the last station and offset are kept.
    ''' </summary>
    Private ObjKey As String = "AliPntAdd"

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' Opened only while the alignment names are read and never committed.
        Using TmTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliNam As List(Of String) = Alignments.GetList()
            If AliNam.Count > 0 Then AliLst.Items.AddRange(AliNam.ToArray)
        End Using
        If AliLst.Items.Count > 0 Then AliLst.SelectedIndex = 0
        ' The last station and offset come back from the registry, with "0.0" the first time.
        ' Elevation, point number and description are not restored.
        StaVal.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "StaVal", "0.0")
        OfsVal.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "OfsVal", "0.0")
        ' One column per value that PntAdd_Click puts in each row.
        PntGrd.Columns.Clear()
        For Each ColNam As String In {"Point", "Station", "Offset", "Northing", "Easting", "Elevation"}
            PntGrd.Columns.Add(ColNam, ColNam)
        Next
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "StaVal", StaVal.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "OfsVal", OfsVal.Text)
    End Sub

    ''' <summary>
    ''' The point goes where the alignment puts the station and offset; a station off the
    ''' alignment, or a value that is not a number, adds nothing and says so.
    ''' </summary>
    Private Sub PntAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PntAdd.Click
        If AliLst.SelectedIndex < 0 Then Exit Sub
        ' All three values are checked before any database work. Point number and description are
        ' optional.
        If Not (IsNumeric(StaVal.Text) AndAlso IsNumeric(OfsVal.Text) AndAlso IsNumeric(ElvVal.Text)) Then
            MsgBox("Station, offset and elevation must be numbers.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Dim StaNum As Double = GenStrings.ToDouble(StaVal.Text)
        Dim OfsNum As Double = GenStrings.ToDouble(OfsVal.Text)
        Dim PntNor As Double, PntEas As Double
        Dim NewOid As List(Of ObjectId) = Nothing
        Dim NewPnt As New SurveyPoint
        Using CurTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliInf As Alignments.AlignInfo = Alignments.GetInfo(AliLst.Text)
            ' The station is first checked against BegSta..EndSta, and only then does
            ' PointLocation compute northing and easting. Either failure gives the same message,
            ' and Exit Sub leaves the transaction uncommitted.
            If Not AliInf.ValAli OrElse Not GenDouble.Between(StaNum, AliInf.BegSta, AliInf.EndSta) OrElse
               Not Alignments.PointLocation(AliInf.HorOid, StaNum, OfsNum, PntNor, PntEas) Then
                MsgBox("Station " & StaVal.Text & " is not on the alignment.", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            NewPnt.Northing = PntNor
            NewPnt.Easting = PntEas
            NewPnt.Elevation = GenStrings.ToDouble(ElvVal.Text)
            ' A non-numeric point number is ignored, leaving the number to Points.Add.
            If IsNumeric(PntNum.Text) Then NewPnt.Point = PntNum.Text
            NewPnt.RawDescription = PntDes.Text
            ' Points.Add returns the ids of the created points. Nothing or an empty list means no
            ' point was made.
            NewOid = Points.Add(New List(Of SurveyPoint) From {NewPnt}, False)
            If NewOid IsNot Nothing AndAlso NewOid.Count > 0 Then
                Dim NewCog As CogoPoint = NewOid(0).GetObject(OpenMode.ForRead)
                ' The grid shows the name or number the created point actually received, as
                ' MapDefault.PntUseNam selects.
                NewPnt.Point = IIf(MapDefault.PntUseNam, NewCog.PointName, NewCog.PointNumber.ToString)
            End If
            CurTrs.Commit()
        End Using
        ' This check runs after the Using, so the transaction has already been committed even when
        ' nothing was added.
        If NewOid Is Nothing OrElse NewOid.Count = 0 Then
            MsgBox("Point not added.", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        ' Station, offset, northing and easting are the values entered and computed here, not read
        ' back from the point.
        PntGrd.Rows.Add(NewPnt.Point, StaNum.ToString(MapDefault.AliStaFmt), OfsNum.ToString("0.000"), PntNor.ToString("0.000"),
                        PntEas.ToString("0.000"), NewPnt.Elevation.ToString("0.000"))
        ' a given number is used once; the next point takes the following one
        If IsNumeric(PntNum.Text) Then PntNum.Text = CStr(CLng(PntNum.Text) + 1)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
