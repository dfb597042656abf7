' Holds shared constants, settings and helper routines for the AutoCAD add-in. Module-level fields
' keep keys and state that other code reads or sets, and some are seeded from the registry when
' the module initializes. SelectItem shows a modal list picker centred on the editor window and
' returns the chosen text. The Db functions unpack a helper executable from a compressed file
' beside the assembly into the temp folder and run it with a command switch. They read its result
' from temp XSD/XML files or from standard output, then delete the helper, so every call repeats
' the unpack, run and delete cycle.
Imports System.Data, System.IO, System.Math, System.Diagnostics
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp
Imports System.Drawing
Imports System.Windows.Forms
Public Module AppSupport


    'Constants
    Public Const AppKey As String = "C3DTools"
    Public Const AppIni As String = "CT"

    Public Const AppPntSel As String = "AECC_COGO_POINT"

    Public Const AidFigOfs As String = "DSCT_FEALNKOFS"
    Public Const AidUpdSig As String = "DSCT_UPDATE"
    Public Const AidBrkTag As String = "DSCT_BREAKTAG"
    Public Const AidBndTag As String = "DSCT_BOUNDTAG"

    ''' <summary>
    ''' Built from AppKey, so this evaluates to "C3DTools Surface Geometry Block"; changing AppKey
    ''' renames it too.
    ''' </summary>
    Public Const AppSurBlk As String = AppKey & " Surface Geometry Block"
    Public Const AidLnkGeo As String = "DSCS_LNKGEOUPD"

    Public Const AppSet As String = "AppGenSet"

    'Settings
    Public AppLstOid As ObjectId

    Public AppCmdEch As Boolean = True

    Public AppUseBlu As Boolean = False
    Public AppHovPnt As Boolean = False

    Public AppHovTri As Boolean = False
    Public AppHovCen As Point3d = New Point3d()

    Public AppHovSur As String = ""
    Public AppLstGps As Point3d = New Point3d()

    Public AppMidOrd As Double = MapDefault.GenMidOrd

    Public Const SitSep As String = ""
    Public AppPntDec As Integer = MapDefault.PntDecTol

    Public AppDynUpd As Boolean = MapDefault.GenDynUpd

    Public AppUdpCls As String = "Unclassified"
    Public AppDelLst As New List(Of String)

    Public AppUpdAct As Boolean = False
    Public AppUpdLst As New List(Of ObjectId)

    Public AppOvrObj As RegenOverrule

    ''' <summary>
    ''' Both folders come from the assembly's directory, with data expected in a Data subfolder
    ''' beneath it.
    ''' </summary>
    Public AppTopFol As String = My.Application.Info.DirectoryPath
    Public AppDatFol As String = My.Application.Info.DirectoryPath & "\Data"

    ''' <summary>
    ''' These registry reads run once, when the module is first initialized, so registry edits made
    ''' later are not picked up by these fields during the session.
    ''' </summary>
    Public AppAltDec As Integer = GenRegistry.RegGetValue(AppKey, "PrjAltCrd", "AltDec", 2)
    Public AppAltSys As String = GenRegistry.RegGetValue(AppKey, "PrjAltCrd", "AltSys", "LL84")
    Public AppAltSph As String = GenRegistry.RegGetValue(AppKey, "PrjAltCrd", "SphTpl", "<Y>\P<X>")
    Public AppAltPln As String = GenRegistry.RegGetValue(AppKey, "PrjAltCrd", "PlnTpl", "N:<Y>\PE:<X>")

    'Select Item
    Public Function SelectItem(ByVal Title As String, ByVal StrLst As List(Of String), ByVal RetMul As Boolean) As String

        ' The function returns this empty string when the dialog is cancelled or nothing is
        ' chosen.
        SelectItem = ""

        ' The form is centred on the editor's window rectangle. For example, an editor Top of 100
        ' and Height of 800 with a 400-high form gives a form Top of 100 + (800 - 400) / 2 = 300.
        Dim EtdRct As Rectangle = WindowsRect(ActEdt())

        Dim LstFrm As New GenSelectCls
        GenForms.SetDark(LstFrm, TorneTix.AppSupport.AppUseBlu)

        With LstFrm
            ' This overload has no descriptions, so the description label and box are hidden.
            .DesLbl.Visible = False
            .DesTxt.Visible = False

            .Top = EtdRct.Top + (EtdRct.Height - .Height) / 2
            .Left = EtdRct.Left + (EtdRct.Width - .Width) / 2

            .Text = Title

            For Each Str As String In StrLst
                .LstBox.Items.Add(Str)
                .DesTxt.Text = ""
            Next

            If RetMul Then
                .LstBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
            Else
                .LstBox.SelectionMode = System.Windows.Forms.SelectionMode.One
            End If

            ' Blocks until the user closes the dialog; DialogResult is read afterwards.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(LstFrm)

            If .DialogResult = DialogResult.OK Then
                ' Single selection returns the list box text. Multi-selection joins the selected
                ' items with "¦", so choosing A then B gives "A¦B", and callers must split on that
                ' character.
                If Not RetMul Then
                    SelectItem = .LstBox.Text
                Else
                    For Each Str As String In .LstBox.SelectedItems
                        SelectItem &= IIf(GenStrings.IsValid(SelectItem), "¦", "") & Str
                    Next
                End If
            End If
        End With

    End Function

    ''' <summary>
    ''' Shows the dictionary keys in the list. The description box stays visible and receives each
    ''' value in turn, so the value from the final entry is what it shows.
    ''' </summary>
    Public Function SelectItem(ByVal Title As String, ByVal StrDic As Dictionary(Of String, String), ByVal RetMul As Boolean) As String

        SelectItem = ""

        Dim EtdRct As Rectangle = WindowsRect(ActEdt())

        Dim LstFrm As New GenSelectCls
        GenForms.SetDark(LstFrm, TorneTix.AppSupport.AppUseBlu)

        With LstFrm
            .Top = EtdRct.Top + (EtdRct.Height - .Height) / 2
            .Left = EtdRct.Left + (EtdRct.Width - .Width) / 2

            .Text = Title

            For Each Str As KeyValuePair(Of String, String) In StrDic
                .LstBox.Items.Add(Str.Key)
                .DesTxt.Text = Str.Value
            Next

            If RetMul Then
                .LstBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
            Else
                .LstBox.SelectionMode = System.Windows.Forms.SelectionMode.One
            End If

            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(LstFrm)

            If .DialogResult = DialogResult.OK Then
                If Not RetMul Then
                    SelectItem = .LstBox.Text
                Else
                    For Each Str As String In .LstBox.SelectedItems
                        SelectItem &= IIf(GenStrings.IsValid(SelectItem), "¦", "") & Str
                    Next
                End If
            End If
        End With

    End Function

    '------------------------------------------------------------------------------------------------------------------------------------------------

    Public Function VersionMax(ByVal CurEdt As Editor) As Single
        ' The assignment of 0 is overridden by the Return below, so the editor argument has no
        ' effect and the fixed value is always returned.
        VersionMax = 0

        Return 24.3

    End Function

    Public Function DbGetDataSet(ByVal FilNam As String) As DataSet

        DbGetDataSet = New DataSet

        ' The helper is unpacked under a fixed name in the temp folder, and it is deleted again at
        ' the end of the function.
        Dim FilDlt As String = Path.GetTempPath & "DsDbsJet.exe"
        Dim FilSpt As String = My.Application.Info.DirectoryPath & "\" & "SupportExec.bin"
        GenCompression.DecompressFile(FilSpt, "DsDbsJet.exe", Path.GetTempPath)
        Dim FilXsd As String = Path.GetTempPath & "tempfile.xsd"
        Dim FilXml As String = Path.GetTempPath & "tempfile.xml"

        ' Any output left by an earlier run is removed first, so the existence check below only
        ' sees files written by this run.
        File.Delete(FilXsd)
        File.Delete(FilXml)
        Using ProLnk As New Process
            With ProLnk
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = "/GetDataSet " & InQuotes(FilNam, """") & " " & InQuotes(FilXsd, """") & " " & InQuotes(FilXml, """")
                .StartInfo.FileName = FilDlt
                .Start()
                ' Waits for the helper to finish writing its files before they are read.
                .WaitForExit()
            End With
        End Using

        ' If the helper wrote no schema file, an empty DataSet is returned. The schema is loaded
        ' before the XML so the data takes its column types from it.
        If File.Exists(FilXsd) Then
            DbGetDataSet.ReadXmlSchema(FilXsd)
            DbGetDataSet.ReadXml(FilXml)

            File.Delete(FilXsd)
            File.Delete(FilXml)
        End If
        ' Deleted on every path that reaches here; the next call unpacks the helper again.
        File.Delete(FilDlt)

    End Function

    ''' <summary>
    ''' Works the same way as DbGetDataSet, except that it passes a table name and loads the result
    ''' into a single DataTable.
    ''' </summary>
    Public Function DbGetDataTable(ByVal FilNam As String, ByVal TblNam As String) As DataTable

        DbGetDataTable = New DataTable

        Dim FilDlt As String = Path.GetTempPath & "DsDbsJet.exe"
        Dim FilSpt As String = My.Application.Info.DirectoryPath & "\" & "SupportExec.bin"
        GenCompression.DecompressFile(FilSpt, "DsDbsJet.exe", Path.GetTempPath)
        Dim FilXsd As String = Path.GetTempPath & "tempfile.xsd"
        Dim FilXml As String = Path.GetTempPath & "tempfile.xml"

        File.Delete(FilXsd)
        File.Delete(FilXml)
        Using ProLnk As New Process
            With ProLnk
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = "/GetDataTable " & InQuotes(FilNam, """") & " " & InQuotes(TblNam, """") & " " & InQuotes(FilXsd, """") & " " & InQuotes(FilXml, """")
                .StartInfo.FileName = FilDlt
                .Start()
                .WaitForExit()
            End With
        End Using

        If File.Exists(FilXsd) Then
            DbGetDataTable.ReadXmlSchema(FilXsd)
            DbGetDataTable.ReadXml(FilXml)

            File.Delete(FilXsd)
            File.Delete(FilXml)
        End If
        File.Delete(FilDlt)

    End Function

    ''' <summary>
    ''' Unlike the data functions, the helper's answer comes back on standard output as one name per
    ''' line, not through temp files.
    ''' </summary>
    Public Function DbGetFieldList(ByVal FilNam As String, ByVal TblNam As String) As List(Of String)

        DbGetFieldList = New List(Of String)

        Dim FilDlt As String = Path.GetTempPath & "DsDbsJet.exe"
        Dim FilSpt As String = My.Application.Info.DirectoryPath & "\" & "SupportExec.bin"
        GenCompression.DecompressFile(FilSpt, "DsDbsJet.exe", Path.GetTempPath)

        Dim StdOut As String
        Using ProLnk As New Process
            With ProLnk
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = "/GetFields " & InQuotes(FilNam, """") & " " & InQuotes(TblNam, """")
                .StartInfo.FileName = FilDlt
                .Start()
                ' The output is read to the end before waiting for exit, so the helper cannot
                ' stall on a full output pipe while this side waits.
                StdOut = .StandardOutput.ReadToEnd
                .WaitForExit()
            End With
        End Using

        If GenStrings.IsValid(StdOut) Then
            ' Drops the last two characters, the line break after the final name. Each split piece
            ' can still carry a line feed, which the Replace strips. For example, "A" CR LF "B" CR
            ' LF becomes the list A, B.
            StdOut = StdOut.Substring(0, StdOut.Length - 2)
            Dim StrArr As String() = StdOut.Split(vbCrLf)
            For Each Str As String In StrArr
                DbGetFieldList.Add(Str.Replace(vbLf, ""))
            Next
        End If

        File.Delete(FilDlt)

    End Function

    ''' <summary>
    ''' Same output handling as DbGetFieldList, but the /GetTables switch needs only the file name.
    ''' </summary>
    Public Function DbGetTableList(ByVal FilNam As String) As List(Of String)

        DbGetTableList = New List(Of String)

        Dim FilDlt As String = Path.GetTempPath & "DsDbsJet.exe"
        Dim FilSpt As String = My.Application.Info.DirectoryPath & "\" & "SupportExec.bin"
        GenCompression.DecompressFile(FilSpt, "DsDbsJet.exe", Path.GetTempPath)

        Dim StdOut As String
        Using ProLnk As New Process
            With ProLnk
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = "/GetTables " & InQuotes(FilNam, """")
                .StartInfo.FileName = FilDlt
                .Start()
                StdOut = .StandardOutput.ReadToEnd
                .WaitForExit()
            End With
        End Using

        If GenStrings.IsValid(StdOut) Then
            StdOut = StdOut.Substring(0, StdOut.Length - 2)
            Dim StrArr As String() = StdOut.Split(vbCrLf)
            For Each Str As String In StrArr
                DbGetTableList.Add(Str.Replace(vbLf, ""))
            Next
        End If

        ' The helper is removed after its output has been parsed; the next call unpacks it again.
        File.Delete(FilDlt)

    End Function

End Module
