Imports System.Windows.Forms
Imports DotNetSupp

''' <summary>
''' Palette: lidar editor. Load a lidar file, see its point count, extents and the points of
''' each class; the checked classes can be given another class number (Reclassify) or removed
''' (Delete). Each edit rewrites the file through LidarWriter and loads it again.
''' </summary>
Public Class SurLidarEdit

    ''' <summary>
    ''' Holds the class numbers in the same order as the ClsLst items, so position N of the checked
    ''' list maps to ClsVal(N); LoadFile always clears and refills both together.
    ''' </summary>
    Private ClsVal As New List(Of Integer)

    ''' <summary>Reads the file named in LidFil and lists its classes with their point counts.</summary>
    Public Function LoadFile() As Boolean
        ' Everything is cleared first, so a failed load leaves an empty list rather than stale
        ' classes; CheckedClasses then returns nothing and EditFile returns -1.
        ClsLst.Items.Clear()
        ClsVal.Clear()
        LidInf.Text = ""
        If Not IO.File.Exists(LidFil.Text) Then
            LidInf.Text = "File Not Found!"
            Return False
        End If
        Using LasDat As New LidarReader
            If Not LasDat.Open(LidFil.Text) Then
                LidInf.Text = LasDat.ErrorMessage
                Return False
            End If
            ' The sorted keys list the classes in ascending order: points of classes 6, 2 and 1
            ' show as 1, 2, 6.
            Dim ClsCnt As New SortedDictionary(Of Integer, Integer)
            Dim PntTot As UInteger = LasDat.PointCount
            ' With a count of 0 the loop does not run, so the list stays empty while the text
            ' still reports 0 Points.
            For PntNdx As UInteger = 1 To PntTot
                ' GetPoint moves the reader to the next point, and Classification is read from
                ' that point.
                LasDat.GetPoint()
                If ClsCnt.ContainsKey(LasDat.Classification) Then
                    ClsCnt(LasDat.Classification) += 1
                Else
                    ClsCnt.Add(LasDat.Classification, 1)
                End If
            Next
            Dim LasExt As Autodesk.AutoCAD.DatabaseServices.Extents3d = LasDat.Extents
            ' Each axis shows min and max with two decimals, for example "E 1234.50 > 1290.00".
            LidInf.Text = PntTot & " Points" & vbCrLf &
                          "E " & LasExt.MinPoint.X.ToString("0.00") & " > " & LasExt.MaxPoint.X.ToString("0.00") & vbCrLf &
                          "N " & LasExt.MinPoint.Y.ToString("0.00") & " > " & LasExt.MaxPoint.Y.ToString("0.00") & vbCrLf &
                          "Z " & LasExt.MinPoint.Z.ToString("0.00") & " > " & LasExt.MaxPoint.Z.ToString("0.00")
            For Each KV As KeyValuePair(Of Integer, Integer) In ClsCnt
                ClsVal.Add(KV.Key)
                ' The "000" format pads the class: class 2 with 150 points reads "Class 002
                ' (150)".
                ClsLst.Items.Add("Class " & KV.Key.ToString("000") & " (" & KV.Value & ")")
            Next
        End Using
        Return True
    End Function

    ''' <summary>The class numbers checked in the list.</summary>
    Public Function CheckedClasses() As List(Of Integer)
        Dim ChkLst As New List(Of Integer)
        ' CheckedIndices are list positions, turned into class numbers through ClsVal.
        For Each ChkNdx As Integer In ClsLst.CheckedIndices
            ChkLst.Add(ClsVal(ChkNdx))
        Next
        Return ChkLst
    End Function

    ''' <summary>
    ''' Rewrites the file: points of the checked classes are dropped (NewCls &lt; 0) or given
    ''' NewCls. Returns the number of points changed or dropped, -1 on failure.
    ''' </summary>
    Public Function EditFile(ByVal NewCls As Integer) As Integer
        Dim ChkLst As List(Of Integer) = CheckedClasses()
        ' Nothing checked or a missing file returns -1 before any writer work starts.
        If ChkLst.Count = 0 OrElse Not IO.File.Exists(LidFil.Text) Then Return -1
        Dim EdtCnt As Integer = 0
        Using LasOut As New LidarWriter
            LasOut.CommandEcho = False
            ' Intensity and colour are switched on so that both can be copied from the reader for
            ' every kept point.
            LasOut.HasIntensity = True
            LasOut.HasColor = True
            Using LasDat As New LidarReader
                If Not LasDat.Open(LidFil.Text) Then Return -1
                Dim PntTot As UInteger = LasDat.PointCount
                For PntNdx As UInteger = 1 To PntTot
                    LasDat.GetPoint()
                    Dim CurCls As Integer = LasDat.Classification
                    ' Every matched point is counted, whether it is later dropped or given the new
                    ' class.
                    If ChkLst.Contains(CurCls) Then
                        EdtCnt += 1
                        ' A negative NewCls skips the write, so the point is left out of the new
                        ' file.
                        If NewCls < 0 Then Continue For
                        CurCls = NewCls
                    End If
                    LasOut.SetPoint(LasDat.Easting, LasDat.Northing, LasDat.Elevation)
                    LasOut.SetClass(CurCls)
                    LasOut.SetIntensity(LasDat.Intensity)
                    LasOut.SetColor(LasDat.Color)
                    LasOut.AddPoint()
                Next
                ' The reader is closed before SaveAs, which writes to the same path it read from.
                LasDat.Close()
            End Using
            If Not LasOut.SaveAs(LidFil.Text) Then
                LidInf.Text = LasOut.ErrorMessage
                Return -1
            End If
        End Using
        ' The echo reports the count with "Deleted" or "Reclassified", chosen by the sign of
        ' NewCls.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Lidar Points " & IIf(NewCls < 0, "Deleted", "Reclassified") & " ... " & EdtCnt, True)
        ' Reloading refreshes the counts from the rewritten file and clears the checks.
        LoadFile()
        Return EdtCnt
    End Function

    Private Sub SurLidarEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppUseBlu)
        ' The last path that loaded is restored from the registry, with "" when none is stored.
        LidFil.Text = GenRegistry.RegGetValue("C3DTools", "SurLidEdt", "LidFil", "")
        If IO.File.Exists(LidFil.Text) Then LoadFile()
    End Sub

    Private Sub LidBrw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LidBrw.Click
        Using DlgFil As New OpenFileDialog
            DlgFil.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
            DlgFil.Title = "Select Lidar File"
            DlgFil.Multiselect = False
            If DlgFil.ShowDialog = DialogResult.OK Then
                LidFil.Text = DlgFil.FileName
                ' PerformClick routes the choice through LidLod_Click, so the path is stored only
                ' when it loads.
                LidLod.PerformClick()
            End If
        End Using
    End Sub

    Private Sub LidLod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LidLod.Click
        ' The path is saved only after a successful load.
        If LoadFile() Then GenRegistry.RegPutValue("C3DTools", "SurLidEdt", "LidFil", LidFil.Text)
    End Sub

    Private Sub ClsRec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClsRec.Click
        EditFile(CInt(ClsNew.Value))
    End Sub

    Private Sub ClsDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClsDel.Click
        ' -1 tells EditFile to drop the checked classes instead of reclassifying them.
        EditFile(-1)
    End Sub

End Class
