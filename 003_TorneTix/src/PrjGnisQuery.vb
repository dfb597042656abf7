Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Searches the place-name service (address under PrjWebSrv GnsQue) and marks the chosen place
''' in the drawing.
''' </summary>
Public Class PrjGnisQuery

    ''' <summary>
    ''' Key passed to ShowHelp to pick this form's help topic.
    ''' </summary>
    Private ObjKey As String = "PrjGnsQue"
    ''' <summary>
    ''' Records in the same order as ResLst items, so list index i is record i.
    ''' </summary>
    Private ResDat As New List(Of Dictionary(Of String, String))

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' With nothing selected, Accept does nothing.
        If ResLst.SelectedIndex < 0 Then Exit Sub
        Dim ResRec = ResDat(ResLst.SelectedIndex)
        ' Longitude as X and latitude as Y, as in the other forms; the record's values are parsed
        ' from text.
        Dim DwgPnt As Point3d = Project.FromLatLon(New Point3d(GenStrings.ToDouble(ResRec("lon")), GenStrings.ToDouble(ResRec("lat")), 0.0))
        ' GeoMarker.Add runs inside this lock and transaction, and the commit follows it.
        Using DocLck = ActDoc.LockDocument
            Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                ' The place name becomes the marker text and its class becomes the note.
                GeoMarker.Add(New GeoMarker.MarkerData With {.InsPnt = DwgPnt, .TxtStr = ResRec("name"), .NotStr = ResRec("class")})
                AcTrans.Commit()
            End Using
        End Using
        Me.Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

    End Sub

    Private Sub QryRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles QryRun.Click

        ResLst.Items.Clear()
        ' The query is percent-encoded, so "Pikes Peak" is sent as "Pikes%20Peak"; the GnsQue
        ' setting passed to WebGet with the gnis path gives the address.
        ResDat = PrjCmdUtils.JsonRecords(PrjCmdUtils.WebGet("GnsQue", "gnis?name=" & Uri.EscapeDataString(QryNam.Text)))
        For Each ResRec In ResDat
            ' Each record must have name, class and state keys, since a missing key makes the
            ' dictionary throw.
            ResLst.Items.Add(ResRec("name") & " (" & ResRec("class") & ", " & ResRec("state") & ")")
        Next

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

End Class
