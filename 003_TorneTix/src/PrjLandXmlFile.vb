Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Writes a copy of a LandXML file with its CgPoint coordinates ("northing easting [elevation]")
''' moved from one coordinate system to another.
''' </summary>
Public Class PrjLandXmlFile

    Private ObjKey As String = "PrjXmlFil"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' The dialog stays open and nothing runs when the input file is missing or
        ' GenStrings.IsInvalid rejects the output name.
        If Not IO.File.Exists(InpFil.Text) Or GenStrings.IsInvalid(OutFil.Text) Then Exit Sub
        ' TransformFile returns how many CgPoint nodes it rewrote; that count is echoed to the
        ' command line before the dialog closes.
        Dim PntCnt As Integer = TransformFile(InpFil.Text, OutFil.Text, SrcNam.Text, TarNam.Text)
        EchoString(ActEdt, "DS> Points Transformed: " & PntCnt.ToString, True)
        Me.Close()

    End Sub

    ''' <summary>
    ''' Loads the whole document, rewrites each CgPoint in place, stamps the target system on each
    ''' CoordinateSystem element and saves to OutNam. It returns the number of points changed.
    ''' Exceptions from Load or Save are not caught here.
    ''' </summary>
    Public Shared Function TransformFile(InpNam As String, OutNam As String, SrcSys As String, TarSys As String) As Integer
        TransformFile = 0
        Dim XmlDoc As New Xml.XmlDocument
        XmlDoc.Load(InpNam)
        For Each PntNod As Xml.XmlNode In XmlDoc.GetElementsByTagName("CgPoint")
            ' RemoveEmptyEntries keeps runs of spaces from making empty fields, so "5000.1  2000.2
            ' 10.5" gives three values.
            Dim ValLst As New List(Of String)(PntNod.InnerText.Trim.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
            ' A point with fewer than two values is left unchanged and is not counted.
            If ValLst.Count < 2 Then Continue For
            ' LandXML gives northing before easting
            Dim SrcPnt As New Point3d(GenStrings.ToDouble(ValLst(1)), GenStrings.ToDouble(ValLst(0)), IIf(ValLst.Count > 2, GenStrings.ToDouble(ValLst(ValLst.Count - 1)), 0.0))
            ' For "5000 2000 10" the source point is (2000, 5000, 10). With only two values the
            ' elevation is 0.
            Dim TarPnt As Point3d = Project.TransformPoint(SrcSys, TarSys, SrcPnt)
            ' Y goes out first to keep the northing-easting order. "R" with the invariant culture
            ' keeps full precision and always writes a period, whatever the user's locale.
            Dim OutStr As String = TarPnt.Y.ToString("R", Globalization.CultureInfo.InvariantCulture) & " " & TarPnt.X.ToString("R", Globalization.CultureInfo.InvariantCulture)
            ' Elevation is written only when the input had one, so two-value points stay
            ' two-value.
            If ValLst.Count > 2 Then OutStr &= " " & TarPnt.Z.ToString("R", Globalization.CultureInfo.InvariantCulture)
            PntNod.InnerText = OutStr
            TransformFile += 1
        Next
        ' the file names its new system
        For Each CrsNod As Xml.XmlElement In XmlDoc.GetElementsByTagName("CoordinateSystem")
            CrsNod.SetAttribute("name", TarSys)
            ' epsgCode is set only when the alias gives a positive code; otherwise any existing
            ' attribute stays as it was.
            If Project.FindEpsgFromAlias(TarSys) > 0 Then CrsNod.SetAttribute("epsgCode", Project.FindEpsgFromAlias(TarSys).ToString)
        Next
        XmlDoc.Save(OutNam)
    End Function

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' The source defaults to AppAltSys and the target to the drawing's own system code.
        SrcNam.Text = AppAltSys
        TarNam.Text = Project.DwgCodeGet

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click

        ' The current text is passed as the starting choice. A result that GenStrings.IsValid
        ' rejects leaves the text unchanged.
        Dim CrdSys As String = Project.SelectSystem(SrcNam.Text)
        If GenStrings.IsValid(CrdSys) Then SrcNam.Text = CrdSys

    End Sub

    Private Sub TarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarSel.Click

        Dim CrdSys As String = Project.SelectSystem(TarNam.Text)
        If GenStrings.IsValid(CrdSys) Then TarNam.Text = CrdSys

    End Sub

End Class
