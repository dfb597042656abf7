' Collects survey points from point files and Civil 3D drawings and writes them out as a CSV
' table, a KML placemark file, an HTML point report or an HTML status report of used and free
' point numbers. Accept_Click drives the run: it builds a path list from either a recursive folder
' search by checked extensions or an explicit file list, reads points from each source, stamps
' each point with its source path, name and coordinate code, and then branches on the chosen
' output. Load and FormClosing restore and save the tab, output choices and checked extensions in
' the registry under ObjKey. TargetCheckChange keeps the output file extension and the coordinate
' system controls in step with the chosen output.
#Region "Imports"

Imports DNA = DotNetSupp

Imports ACA = Autodesk.AutoCAD.ApplicationServices
Imports ACG = Autodesk.AutoCAD.Geometry
Imports ACO = Autodesk.AutoCAD.Colors
Imports ACDB = Autodesk.AutoCAD.DatabaseServices
Imports ACW = Autodesk.AutoCAD.Windows

Imports CDA = Autodesk.Civil.ApplicationServices
Imports CDB = Autodesk.Civil.DatabaseServices

Imports System.Text
Imports System.IO

#End Region

Public Class PntFileHarvest

#Region "Private"

    ''' <summary>
    ''' Registry subkey for the saved form state, also passed as the help topic key by ShoHlp_Click.
    ''' </summary>
    Private ObjKey As String = "PntFilHar"
    ''' <summary>
    ''' All validation failures are put in sErr and shown once near the end, so a failure on one
    ''' branch skips the reading and writing steps. A missing output path is checked first and
    ''' reported on its own. After a successful write the form closes itself.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If DNA.GenStrings.IsValid(TarFil.Text) = True Then
            ' oFils keeps base file names (no extension) in the order the files are met; the KML
            ' writer emits one Folder per entry. oAll keeps the full source paths, and the status
            ' report reuses it to make one row per file.
            Dim sErr As String, oFils As List(Of String)
            sErr = ""
            oFils = New List(Of String)
            Dim oAll As New List(Of String)
            'check what tab is selected
            If SrcTab.SelectedIndex = 0 Then
                'make sure extensions are selected
                If ExtLst.CheckedItems.Count > 0 Then
                    ' The folder search needs both a top folder and at least one checked
                    ' extension; otherwise the matching message is stored and nothing is read.
                    If DNA.GenStrings.IsValid(TopFol.Text) Then
                        For Each sTem As String In ExtLst.CheckedItems
                            ' Item text ends in a pattern such as "(*.dwg)"; starting 6 characters
                            ' from the end and taking 5 gives "*.dwg", the search pattern. This
                            ' assumes a three-letter extension inside the closing parenthesis, the
                            ' same assumption the registry code makes.
                            Dim sExt As String = sTem.Substring(sTem.Length - 6, 5)
                            ' AllDirectories makes the search recurse through every subfolder of
                            ' the top folder.
                            Dim oFil As String() = IO.Directory.GetFiles(TopFol.Text, sExt, SearchOption.AllDirectories)
                            oAll.AddRange(oFil)
                        Next
                    Else
                        sErr = "No Top Folder Specified"
                    End If
                Else
                    sErr = "No File Extensions Checked"
                End If
            ElseIf SrcTab.SelectedIndex = 1 Then
                ' On the second tab the user's chosen files are used exactly as listed, with no
                ' extension filtering.
                If FilLst.Items.Count > 0 Then
                    For Each Fil As String In FilLst.Items
                        oAll.Add(Fil)
                    Next
                Else
                    sErr = "No Point Files Selected"
                End If
            End If
            If DNA.GenStrings.IsValid(sErr) = False Then
                ' A valid selection that matched no files is reported as "No Qualifying Files
                ' Found" rather than as an empty point list.
                If oAll.Count > 0 Then
                    Dim oPnts As New List(Of SurveyPoint)
                    For Each sFilPat As String In oAll
                        Dim oSrv As New List(Of SurveyPoint)
                        Dim sDirPat As String, sFilNam As String, sFilCod As String
                        sDirPat = Path.GetDirectoryName(sFilPat)
                        sFilNam = Path.GetFileName(sFilPat)
                        sFilCod = ""
                        ' The base name is recorded before the drawing checks below. A drawing
                        ' skipped by those checks still adds a name here, so the KML can contain
                        ' an empty Folder for it.
                        DNA.GenStrings.CheckAdd(oFils, IO.Path.GetFileNameWithoutExtension(sFilNam))
                        ' Drawings are detected by extension, compared in upper case so ".dwg" and
                        ' ".DWG" both take the drawing route; every other file goes to the point
                        ' file reader.
                        If IO.Path.GetExtension(sFilPat).ToUpper = ".DWG" Then
                            Dim sErrMsg As String = ""
                            ' The checks run in order and the first that applies gives the skip
                            ' reason: missing file, a .dwl lock file beside the drawing, the
                            ' read-only attribute, then a drawing version newer than the running
                            ' editor. A skipped drawing is echoed to the command line and
                            ' contributes no points.
                            If IO.File.Exists(sFilPat) = False Then
                                sErrMsg = "Skipped, Drawing File Missing!"
                            ElseIf IO.File.Exists(IO.Path.ChangeExtension(sFilPat, ".dwl")) Then
                                sErrMsg = "Skipped, Drawing Lock Found!"
                            ElseIf (IO.File.GetAttributes(sFilPat) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                                sErrMsg = "Skipped, Drawing is Read Only!"
                            ElseIf SupExtEditor.DwgVersInt(sFilPat) > SupExtEditor.VersionNum(SupExtEditor.ActEdt) Then
                                sErrMsg = "Skipped, Drawing Version Higher!"
                            End If
                            If sErrMsg.Length = 0 Then
                                ' The current working database is kept so it can be restored once
                                ' the side database is closed.
                                Dim dbCur As ACDB.Database = ACA.Core.Application.DocumentManager.MdiActiveDocument.Database
                                ' Database(False, True) creates an empty database with no default
                                ' drawing and no document, so the drawing is read in the
                                ' background without opening a window.
                                Dim dbSrc As New ACDB.Database(False, True)
                                Using dbSrc
                                    ' The drawing is read while others may still read it; no code
                                    ' page conversion is allowed and no password is given.
                                    dbSrc.ReadDwgFile(sFilPat, FileShare.Read, False, Nothing)
                                    Using oT1 As ACDB.Transaction = dbSrc.TransactionManager.StartTransaction()
                                        ' The side database is made the working database while its
                                        ' entities are read; it is switched back after both Using
                                        ' blocks have disposed the transaction and the database.
                                        ACDB.HostApplicationServices.WorkingDatabase = dbSrc
                                        Dim oBkt As ACDB.BlockTable = oT1.GetObject(dbSrc.BlockTableId, ACDB.OpenMode.ForRead)
                                        Dim oBlkRec As ACDB.BlockTableRecord = oBkt(ACDB.BlockTableRecord.ModelSpace).GetObject(ACDB.OpenMode.ForRead)
                                        ' CGEOCS is read while dbSrc is the working database, and
                                        ' the result becomes the file's coordinate system code.
                                        ' When it is empty, the points fall back to the system
                                        ' typed in TarSys.
                                        sFilCod = ACA.Core.Application.GetSystemVariable("CGEOCS")
                                        ' Only model space is scanned, and only CogoPoint entities
                                        ' are converted; every other entity type is ignored.
                                        For Each oBtrId As ACDB.ObjectId In oBlkRec
                                            ' Erased objects are not opened, and objects on locked
                                            ' layers are still opened for reading.
                                            Dim oEnt As Object = oBtrId.GetObject(ACDB.OpenMode.ForRead, False, True)
                                            If TypeOf (oEnt) Is CDB.CogoPoint Then
                                                Dim oPnt As CDB.CogoPoint
                                                oPnt = oEnt
                                                oSrv.Add(TorneTix.Points.Cogo2Survey(oPnt))
                                            End If
                                        Next
                                    End Using
                                End Using
                                ACDB.HostApplicationServices.WorkingDatabase = dbCur
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> " & sErrMsg, True)
                            End If
                        Else
                            ' Non-drawing files are parsed by PointSupport.PntFileRead, which
                            ' returns the points as SurveyPoint objects.
                            oSrv = PointSupport.PntFileRead(sFilPat)
                        End If
                        If oSrv.Count > 0 Then
                            For Each oPnt As SurveyPoint In oSrv
                                ' Extended is created when absent, so every harvested point has a
                                ' dictionary from here on. Later steps rely on this when they
                                ' index FILEPATH, FILENAME and FILECODE without checking.
                                If oPnt.Extended Is Nothing Then oPnt.Extended = New Dictionary(Of String, String)
                                ' The values are stored wrapped in double quotes; the status
                                ' report strips them with UnQuote before it compares paths.
                                ' Dictionary.Add throws if a reader already set one of these keys.
                                oPnt.Extended.Add("FILEPATH", DNA.GenStrings.InQuotes(sDirPat, """"))
                                oPnt.Extended.Add("FILENAME", DNA.GenStrings.InQuotes(sFilNam, """"))
                                oPnt.Extended.Add("FILECODE", DNA.GenStrings.InQuotes(sFilCod, """"))
                                ' Layer is set to the base file name, which ties each point to its
                                ' KML Folder by a case-insensitive match.
                                oPnt.Layer = System.IO.Path.GetFileNameWithoutExtension(sFilNam)
                                ' Tag holds the source coordinate system for the KML transform:
                                ' the drawing's CGEOCS when present, otherwise TarSys. For a plain
                                ' point file sFilCod is empty, so TarSys is always used.
                                oPnt.Tag = IIf(DNA.GenStrings.IsValid(sFilCod), sFilCod, TarSys.Text)
                                oPnts.Add(oPnt)
                            Next
                        End If
                    Next
                    ' When no file yielded points, a message is shown and the form stays open so
                    ' the user can change the selection.
                    If oPnts.Count > 0 Then
                        If TarCsv.Checked = True Then
                            ' FieldList gives the column order; the header row and every data row
                            ' follow it, so columns stay aligned.
                            Dim sFlds As List(Of String) = TorneTix.PointList.FieldList(oPnts, False)
                            ' The file is overwritten, not appended, and is written in the system
                            ' default ANSI code page.
                            Using oSw As StreamWriter = New StreamWriter(TarFil.Text, False, System.Text.Encoding.Default)
                                oSw.WriteLine(Join(sFlds.ToArray, ","))
                                For Each sPnt As SurveyPoint In oPnts
                                    Dim sLin As String = ""
                                    For Each sFld As String In sFlds
                                        Dim sVal As String = ""
                                        Select Case sFld
                                            Case "Point"
                                                sVal = sPnt.Point
                                            Case "Northing"
                                                sVal = sPnt.Northing.ToString
                                            Case "Easting"
                                                sVal = sPnt.Easting.ToString
                                            Case "Elevation"
                                                sVal = sPnt.Elevation.ToString
                                            ' Both the Description and RawDescription columns are
                                            ' filled from RawDescription.
                                            Case "Description", "RawDescription"
                                                ' Double quotes become single quotes so a value
                                                ' holding a comma can be quoted. This also applies to
                                                ' the quoted FILEPATH, FILENAME and FILECODE values.
                                                sVal = sPnt.RawDescription.Replace("""", "'")
                                            Case Else
                                                ' Any other column is looked up in Extended; a point
                                                ' without that key leaves the cell empty, and the
                                                ' column count is unchanged.
                                                If sPnt.Extended.ContainsKey(sFld) Then
                                                    sVal = sPnt.Extended(sFld).Replace("""", "'")
                                                End If
                                        End Select
                                        ' The separator is added only before the second and later
                                        ' cells. A cell is wrapped in double quotes only if it
                                        ' contains a comma: FILEPATH stored as "C:\Jobs" becomes
                                        ' 'C:\Jobs' unquoted, while "C:\A,B" becomes "'C:\A,B'".
                                        sLin &= IIf(sLin.Length > 0, ",", "") & If(sVal.Contains(","), """" & sVal & """", sVal)
                                    Next
                                    oSw.WriteLine(sLin)
                                Next
                                oSw.Close()
                            End Using
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> " & "Total of (" & oPnts.Count.ToString & ") points written to file.", True)
                        ElseIf TarKml.Checked = True Then
                            ' The KML is built in memory with a starting capacity of 100000
                            ' characters and written in one call at the end, so a failure while
                            ' building leaves any earlier output file untouched.
                            Dim sXml As New StringBuilder(100000)
                            ' The destination system passed to TransformPoint is the code LL84.
                            Dim sTo84 As String = IIf(False, "4326", "LL84")
                            sXml.AppendLine("<?xml version='1.0' encoding='UTF-8'?>")
                            ' Two pin styles (normal and highlight) are defined and joined by the
                            ' StyleMap m_ylw-pushpin, which every placemark references by its
                            ' styleUrl.
                            sXml.AppendLine("<kml xmlns='http://earth.google.com/kml/2.2'>")
                            sXml.AppendLine(StrDup(1, vbTab) & "<Document>")
                            ' A bare & is not allowed in XML text, so it is replaced with "-" in
                            ' document and folder names.
                            sXml.AppendLine(StrDup(2, vbTab) & "<name>" & System.IO.Path.GetFileNameWithoutExtension(TarFil.Text).Replace("&", "-") & "</name>")
                            sXml.AppendLine(StrDup(2, vbTab) & "<Style id='s_ylw-pushpin'>")
                            sXml.AppendLine(StrDup(3, vbTab) & "<IconStyle>")
                            sXml.AppendLine(StrDup(4, vbTab) & "<scale>1.2</scale>")
                            sXml.AppendLine(StrDup(4, vbTab) & "<Icon>")
                            sXml.AppendLine(StrDup(5, vbTab) & "<href>http://maps.google.com/mapfiles/kml/shapes/placemark_circle.png</href>")
                            sXml.AppendLine(StrDup(4, vbTab) & "</Icon>")
                            sXml.AppendLine(StrDup(3, vbTab) & "</IconStyle>")
                            sXml.AppendLine(StrDup(2, vbTab) & "</Style>")
                            sXml.AppendLine(StrDup(2, vbTab) & "<StyleMap id='m_ylw-pushpin'>")
                            sXml.AppendLine(StrDup(3, vbTab) & "<Pair>")
                            sXml.AppendLine(StrDup(4, vbTab) & "<key>normal</key>")
                            sXml.AppendLine(StrDup(4, vbTab) & "<styleUrl>#s_ylw-pushpin</styleUrl>")
                            sXml.AppendLine(StrDup(3, vbTab) & "</Pair>")
                            sXml.AppendLine(StrDup(3, vbTab) & "<Pair>")
                            sXml.AppendLine(StrDup(4, vbTab) & "<key>highlight</key>")
                            sXml.AppendLine(StrDup(4, vbTab) & "<styleUrl>#s_ylw-pushpin_hl</styleUrl>")
                            sXml.AppendLine(StrDup(3, vbTab) & "</Pair>")
                            sXml.AppendLine(StrDup(2, vbTab) & "</StyleMap>")
                            sXml.AppendLine(StrDup(2, vbTab) & "<Style id='s_ylw-pushpin_hl'>")
                            sXml.AppendLine(StrDup(3, vbTab) & "<IconStyle>")
                            sXml.AppendLine(StrDup(4, vbTab) & "<scale>1.2</scale>")
                            sXml.AppendLine(StrDup(4, vbTab) & "<Icon>")
                            sXml.AppendLine(StrDup(5, vbTab) & "<href>http://maps.google.com/mapfiles/kml/shapes/placemark_circle_highlight.png</href>")
                            sXml.AppendLine(StrDup(4, vbTab) & "</Icon>")
                            sXml.AppendLine(StrDup(3, vbTab) & "</IconStyle>")
                            sXml.AppendLine(StrDup(2, vbTab) & "</Style>")
                            ' Each recorded file name becomes a Folder. All points are scanned for
                            ' each name and matched on Layer ignoring case, so the cost grows with
                            ' files times points.
                            For Each sLay As String In oFils
                                sXml.AppendLine(StrDup(2, vbTab) & "<Folder>")
                                sXml.AppendLine(StrDup(3, vbTab) & "<name>" & sLay.Replace("&", "-") & "</name>")
                                For Each oPnt As SurveyPoint In oPnts
                                    If oPnt.Layer.ToUpper = sLay.ToUpper Then
                                        ' Points with no coordinate system code in Tag cannot be
                                        ' transformed and are left out of the KML without any
                                        ' notice.
                                        If DNA.GenStrings.IsValid(oPnt.Tag) Then
                                            ' The point is transformed from its Tag system to
                                            ' LL84; the labels below read Y as latitude and X as
                                            ' longitude.
                                            Dim oWgs As Autodesk.AutoCAD.Geometry.Point3d = Project.TransformPoint(oPnt.Tag, sTo84, oPnt.Location)
                                            sXml.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                                            sXml.AppendLine(StrDup(4, vbTab) & "<name>" & oPnt.Point & "</name>")
                                            ' The description is wrapped in CDATA so the HTML
                                            ' table needs no XML escaping; an & is still replaced
                                            ' with "+" in the point name and description.
                                            sXml.Append(StrDup(4, vbTab) & "<description><![CDATA[<table>")
                                            sXml.Append("<tr><td align='right'>Point:</td><td><b>" & oPnt.Point.Replace("&", "+") & "</b></td></tr>")
                                            sXml.Append("<tr><td align='right'>Northing:</td><td><b>" & oPnt.Northing.ToString & "</b></td></tr>")
                                            sXml.Append("<tr><td align='right'>Easting:</td><td><b>" & oPnt.Easting.ToString & "</b></td></tr>")
                                            sXml.Append("<tr><td align='right'>Elevation:</td><td><b>" & oPnt.Elevation.ToString & "</b></td></tr>")
                                            sXml.Append("<tr><td align='right'>Description:</td><td><b>" & oPnt.RawDescription.Replace("&", "+") & "</b></td></tr>")
                                            ' The hemisphere comes from the sign: Y above zero
                                            ' gives N, and zero or negative gives S. Longitude
                                            ' works the same way with E and W.
                                            sXml.Append("<tr><td align='right'>Latitude:</td><td><b>" & DNA.GenFormat.FmtDmsAng(oWgs.Y, 2) & IIf(oWgs.Y > 0, " N", " S") & "</b></td></tr>")
                                            sXml.Append("<tr><td align='right'>Longitude:</td><td><b>" & DNA.GenFormat.FmtDmsAng(oWgs.X, 2) & IIf(oWgs.X > 0, " E", " W") & "</b></td></tr>")
                                            ' After a rule row, every Extended entry is listed,
                                            ' including the quoted FILEPATH, FILENAME and FILECODE
                                            ' added during harvesting.
                                            If oPnt.Extended Is Nothing = False Then
                                                sXml.Append("<tr><td><hr></td><td><hr></td></tr>")
                                                Dim dExt As Dictionary(Of String, String) = oPnt.Extended
                                                For Each kvp As KeyValuePair(Of String, String) In dExt
                                                    Dim sSec As String = "Common", sFld As String = kvp.Key, sVal As String = kvp.Value, oLin As String
                                                    oLin = "<tr><td nowrap align='right'>" & sFld & "</td><td><b>" & sVal & "</b></td></tr>"
                                                    sXml.Append(oLin)
                                                Next
                                            End If
                                            sXml.Append("</table>]]></description>" & vbCrLf)
                                            sXml.AppendLine(StrDup(4, vbTab) & "<styleUrl>")
                                            sXml.AppendLine(StrDup(5, vbTab) & "#m_ylw-pushpin")
                                            sXml.AppendLine(StrDup(4, vbTab) & "</styleUrl>")
                                            sXml.AppendLine(StrDup(4, vbTab) & "<Point>")
                                            sXml.AppendLine(StrDup(5, vbTab) & "<coordinates>")
                                            ' ToStringXY writes the transformed X and Y into the
                                            ' coordinates element; no elevation is written.
                                            sXml.AppendLine(StrDup(6, vbTab) & SupExtPoint3d.ToStringXY(oWgs, ""))
                                            sXml.AppendLine(StrDup(5, vbTab) & "</coordinates>")
                                            sXml.AppendLine(StrDup(4, vbTab) & "</Point>")
                                            sXml.AppendLine(StrDup(3, vbTab) & "</Placemark>")
                                        End If
                                    End If
                                Next
                                sXml.AppendLine(StrDup(2, vbTab) & "</Folder>")
                            Next
                            sXml.AppendLine(StrDup(1, vbTab) & "</Document>")
                            sXml.AppendLine("</kml>")
                            ' UTF-8 is written without a byte order mark, matching the encoding
                            ' named in the XML declaration.
                            Using oSw As StreamWriter = New StreamWriter(TarFil.Text, False, New System.Text.UTF8Encoding(False))
                                oSw.Write(sXml.ToString)
                                oSw.Close()
                            End Using
                        ElseIf TarRep.Checked = True Then
                            ' A WebBrowser control is created only to render the report and save
                            ' it to TarFil; it is disposed once the file is written.
                            Using oWeb As New WebBrowser
                                Dim sTitle As String
                                Dim oSrcInf As Dictionary(Of String, String)
                                Dim oPntTbl As DataTable
                                Dim oExpInf As Dictionary(Of String, String)
                                sTitle = "Point Harvest Report"
                                oSrcInf = New Dictionary(Of String, String)
                                oSrcInf.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))
                                oPntTbl = New DataTable
                                oPntTbl.TableName = "Points"
                                oPntTbl.Columns.Add("Point", GetType(String))
                                oPntTbl.Columns.Add("Northing", GetType(Double))
                                oPntTbl.Columns.Add("Easting", GetType(Double))
                                oPntTbl.Columns.Add("Elevation", GetType(Double))
                                oPntTbl.Columns.Add("Description", GetType(String))
                                ' The Extended column holds all extra fields as one text block
                                ' with one key=value pair per line.
                                oPntTbl.Columns.Add("Extended", GetType(String))
                                For Each oPnt As SurveyPoint In oPnts
                                    Dim oRow As DataRow = oPntTbl.Rows.Add
                                    oRow(0) = oPnt.Point
                                    oRow(1) = oPnt.Northing
                                    oRow(2) = oPnt.Easting
                                    oRow(3) = oPnt.Elevation
                                    oRow(4) = oPnt.RawDescription
                                    If oPnt.Extended Is Nothing = False Then
                                        Dim sTmp As String = ""
                                        For Each kvp As KeyValuePair(Of String, String) In oPnt.Extended
                                            Dim sKey As String, sVal As String
                                            sKey = kvp.Key
                                            sVal = kvp.Value
                                            ' The newline is added only between pairs. For
                                            ' example, FILEPATH "C:\Jobs" and FILENAME "a.pnt"
                                            ' give two lines, FILEPATH="C:\Jobs" and
                                            ' FILENAME="a.pnt", and the values keep their quotes.
                                            sTmp &= IIf(DNA.GenStrings.IsValid(sTmp), vbNewLine, "") & sKey & "=" & sVal
                                        Next
                                        oRow(5) = sTmp
                                    End If
                                Next
                                oExpInf = New Dictionary(Of String, String)
                                ' The harvest report passes an empty extra-information dictionary.
                                SupExtWebBrowser.ReportGenerate(oWeb, sTitle, oSrcInf, oPntTbl, oExpInf)
                                SupExtWebBrowser.SaveAsFile(oWeb, TarFil.Text)
                            End Using
                        ElseIf TarSta.Checked = True Then
                            Using oWeb As New WebBrowser
                                Dim sTitle As String
                                Dim oPntTbl As DataTable
                                Dim oSupInf As Dictionary(Of String, String)
                                Dim oExpInf As Dictionary(Of String, String)
                                sTitle = "Point Status Report"
                                oSupInf = New Dictionary(Of String, String)
                                oSupInf.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))
                                oPntTbl = New DataTable
                                oPntTbl.TableName = "Status"
                                oPntTbl.Columns.Add("Drawing", GetType(String))
                                oPntTbl.Columns.Add("Code", GetType(String))
                                oPntTbl.Columns.Add("Used", GetType(String))
                                oPntTbl.Columns.Add("Free", GetType(String))
                                ' Points are matched to each source file by the unquoted FILEPATH
                                ' and FILENAME, ignoring case. The file's code is taken from the
                                ' first matched point with a non-empty FILECODE.
                                For Each sFilTem As String In oAll
                                    Dim sFilCod As String
                                    Dim sDirPat As String, sFilNam As String
                                    Dim oUsd As List(Of String)
                                    sFilCod = ""
                                    sDirPat = Path.GetDirectoryName(sFilTem)
                                    sFilNam = Path.GetFileName(sFilTem)
                                    oUsd = New List(Of String)
                                    For Each oSurPnt As SurveyPoint In oPnts
                                        If oSurPnt.Extended Is Nothing = False Then
                                            Dim sPatFil As String, sNamFil As String, sCodFil As String
                                            sPatFil = DNA.GenStrings.UnQuote(oSurPnt.Extended("FILEPATH"))
                                            sNamFil = DNA.GenStrings.UnQuote(oSurPnt.Extended("FILENAME"))
                                            sCodFil = DNA.GenStrings.UnQuote(oSurPnt.Extended("FILECODE"))
                                            If sPatFil.ToUpper = sDirPat.ToUpper AndAlso sNamFil.ToUpper = sFilNam.ToUpper Then
                                                oUsd.Add(oSurPnt.Point)
                                                If DNA.GenStrings.IsValid(sFilCod) = False And DNA.GenStrings.IsValid(sCodFil) Then
                                                    sFilCod = sCodFil
                                                End If
                                            End If
                                        End If
                                    Next
                                    Dim oStaRow As DataRow = oPntTbl.Rows.Add
                                    oStaRow(0) = sFilTem
                                    oStaRow(1) = sFilCod
                                    Dim sUsd As String, sFre As String
                                    ' These defaults remain for a file that yielded no points,
                                    ' such as a skipped drawing.
                                    sUsd = "(No Points)"
                                    sFre = "(All Points)"
                                    If oUsd.Count > 0 Then
                                        ' The used names are sorted before RangeString builds the
                                        ' Used text from them.
                                        DNA.GenStrings.SortNumericAlpha(oUsd)
                                        ' Each used name is converted to Integer and the largest
                                        ' value is kept as the highest point number.
                                        Dim iMax As Integer = 0
                                        For Each sPntUsd As String In oUsd
                                            iMax = Math.Max(iMax, DNA.GenStrings.ToInteger(sPntUsd))
                                        Next
                                        ' The free list holds every number from 1 to iMax; the
                                        ' Integers become strings when added to the List(Of
                                        ' String). Each used number is then removed, and Remove
                                        ' drops only the first match, so a repeated number causes
                                        ' no error.
                                        Dim oFre As New List(Of String)(iMax)
                                        For iPnt As Integer = 1 To iMax
                                            oFre.Add(iPnt)
                                        Next
                                        For Each sPntUsd As String In oUsd
                                            oFre.Remove(DNA.GenStrings.ToInteger(sPntUsd))
                                        Next
                                        ' For example, used points 1, 2 and 5 give iMax 5 and free
                                        ' {3, 4}; Free becomes RangeString of {3, 4}, then a
                                        ' comma, then "6-2147483647".
                                        sUsd = TorneTix.Points.RangeString(oUsd)
                                        ' If no used name gives a value above zero, iMax stays 0
                                        ' and Free keeps "(All Points)".
                                        If iMax > 0 Then
                                            sFre = If(oFre.Count > 0, TorneTix.Points.RangeString(oFre) & ",", "")
                                            ' Format with an empty style writes iMax + 1 as a
                                            ' plain number, which starts an open range ending at
                                            ' Integer.MaxValue.
                                            sFre = sFre & Format(iMax + 1, "") & "-" & Integer.MaxValue.ToString
                                        End If
                                    End If
                                    oStaRow(2) = sUsd
                                    oStaRow(3) = sFre
                                Next
                                oExpInf = New Dictionary(Of String, String)
                                ' Occurrences of each point name are counted across all harvested
                                ' points using the dictionary's default case-sensitive key match.
                                Dim oDupPnt As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
                                For Each SurPnt As SurveyPoint In oPnts
                                    If oDupPnt.ContainsKey(SurPnt.Point) = False Then
                                        oDupPnt.Add(SurPnt.Point, 1)
                                    Else
                                        oDupPnt.Item(SurPnt.Point) += 1
                                    End If
                                Next
                                For Each kvp As KeyValuePair(Of String, Integer) In oDupPnt
                                    Dim iCnt As Integer = kvp.Value, sPnt As String, sTem As String, iEnt As Integer
                                    ' For each name seen more than once, the names of the files it
                                    ' came from are listed. For example, point "10" in a.pnt and
                                    ' b.dwg gives "Duplicated in a.pnt,b.dwg".
                                    If iCnt > 1 Then
                                        sPnt = kvp.Key
                                        sTem = "Duplicated in "
                                        iEnt = 0
                                        For Each SurPnt As SurveyPoint In oPnts
                                            If SurPnt.Point.ToUpper = sPnt.ToUpper Then
                                                sTem &= DNA.GenStrings.UnQuote(SurPnt.Extended("FILENAME"))
                                                ' A comma follows every matched entry except the one
                                                ' whose position equals the count.
                                                sTem &= IIf(iEnt + 1 = iCnt, "", ",")
                                                iEnt += 1
                                            End If
                                        Next
                                        oExpInf.Add(sPnt, sTem)
                                    End If
                                Next

                                ' The duplicate notes are passed as the status report's extra
                                ' information, keyed by point name.
                                SupExtWebBrowser.ReportGenerate(oWeb, sTitle, oSupInf, oPntTbl, oExpInf)
                                SupExtWebBrowser.SaveAsFile(oWeb, TarFil.Text)
                            End Using
                        End If
                        ' The written file is opened with its associated program only if it exists
                        ' after writing.
                        If TarRun.Checked = True Then
                            If IO.File.Exists(TarFil.Text) Then Process.Start(TarFil.Text)
                        End If
                        Me.Close()
                    Else
                        MsgBox("No Points Collected", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                Else
                    sErr = "No Qualifying Files Found"
                End If
            End If
            If DNA.GenStrings.IsValid(sErr) = True Then MsgBox(sErr, MsgBoxStyle.Exclamation, Me.Text)
        Else
            MsgBox("No Output File", MsgBoxStyle.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Cancel closes the form; FormClosing still saves the current settings.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Checks every extension in the list; ExtNon below clears them all.
    ''' </summary>
    Private Sub ExtAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtAll.Click
        For iLst As Integer = 0 To ExtLst.Items.Count - 1
            Me.ExtLst.SetItemChecked(iLst, True)
        Next
    End Sub
    Private Sub ExtNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtNon.Click
        For iLst As Integer = 0 To ExtLst.Items.Count - 1
            Me.ExtLst.SetItemChecked(iLst, False)
        Next
    End Sub
    ''' <summary>
    ''' The new selection replaces the whole file list rather than adding to it. The filter offers
    ''' drawings plus every point import format, the same list that Load shows.
    ''' </summary>
    Private Sub FilSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSel.Click
        Using d As New OpenFileDialog
            Dim oExt As New List(Of String)
            oExt.Add("CAD Drawings (*.dwg)")
            oExt.AddRange(PointSupport.PntImportFilters().ToArray)
            d.Filter = DNA.GenSystem.ExtFilters(oExt)
            d.Title = "Select Data Files"
            d.Multiselect = True
            If d.ShowDialog = DialogResult.OK Then
                FilLst.Items.Clear()
                For Each Fil As String In d.FileNames
                    FilLst.Items.Add(Fil)
                Next
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Settings are saved on every close, whether by Accept or by Cancel.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        DNA.GenRegistry.RegPutValue("C3DTools", ObjKey, "SrcTab", SrcTab.SelectedIndex)
        DNA.GenRegistry.RegPutValue("C3DTools", ObjKey, "TarCsv", TarCsv.Checked)
        DNA.GenRegistry.RegPutValue("C3DTools", ObjKey, "TarKml", TarKml.Checked)
        DNA.GenRegistry.RegPutValue("C3DTools", ObjKey, "TarRun", TarRun.Checked)
        DNA.GenRegistry.RegPutValue("C3DTools", ObjKey, "TarRep", TarRep.Checked)
        DNA.GenRegistry.RegPutValue("C3DTools", ObjKey, "TarSta", TarSta.Checked)
        For iExt As Integer = 0 To ExtLst.Items.Count - 1
            ' Extension check states are stored under a key made from the three letters before the
            ' closing parenthesis. For example, "CAD Drawings (*.dwg)" gives "ExtDWG", so a saved
            ' state follows the extension even if the list order changes.
            Dim sFil As String = ExtLst.Items.Item(iExt), sExt As String = sFil.Substring(sFil.Length - 4, 3)
            DNA.GenRegistry.RegPutValue("C3DTools", ObjKey, "Ext" & DNA.GenStrings.ToCase(sExt, DNA.GenStrings.CaseMethod.Upper), ExtLst.GetItemChecked(iExt))
        Next
    End Sub
    ''' <summary>
    ''' Setting the output radio buttons here raises TargetCheckChange. TarFil is still empty at
    ''' that point, so only the coordinate system controls change state.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then DNA.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' The "C3DTools" title prefix is added only when no debugger is attached.
        If Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text
        ' Default values apply when nothing is saved: first tab, CSV output, and open the file
        ' after writing.
        SrcTab.SelectedIndex = DNA.GenRegistry.RegGetValue("C3DTools", ObjKey, "SrcTab", 0)
        TarCsv.Checked = DNA.GenRegistry.RegGetValue("C3DTools", ObjKey, "TarCsv", True)
        TarKml.Checked = DNA.GenRegistry.RegGetValue("C3DTools", ObjKey, "TarKml", False)
        TarRun.Checked = DNA.GenRegistry.RegGetValue("C3DTools", ObjKey, "TarRun", True)
        TarRep.Checked = DNA.GenRegistry.RegGetValue("C3DTools", ObjKey, "TarRep", False)
        TarSta.Checked = DNA.GenRegistry.RegGetValue("C3DTools", ObjKey, "TarSta", False)
        Dim oExts As New List(Of String)
        oExts.Add("CAD Drawings (*.dwg)")
        oExts.AddRange(PointSupport.PntImportFilters().ToArray)
        ' The extension list is sorted alphabetically, so drawings are not always first.
        oExts.Sort()
        For Each sFil As String In oExts
            Dim sExt As String = sFil.Substring(sFil.Length - 4, 3), bFil As Boolean
            bFil = DNA.GenRegistry.RegGetValue("C3DTools", ObjKey, "Ext" & DNA.GenStrings.ToCase(sExt, DNA.GenStrings.CaseMethod.Upper), False)
            ExtLst.Items.Add(sFil, bFil)
        Next
        ' The top folder starts as the active drawing's path.
        TopFol.Text = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
        Accept.Focus()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub TarGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarGet.Click
        ' An empty result, such as a cancelled selection, leaves the current coordinate system
        ' unchanged.
        Dim sTmp As String = Project.SelectSystem(TarSys.Text)
        If DNA.GenStrings.IsValid(sTmp) = True Then TarSys.Text = sTmp
    End Sub
    ''' <summary>
    ''' The save filter follows the chosen output; both HTML reports use .htm.
    ''' </summary>
    Private Sub TarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarSel.Click
        Using d As New SaveFileDialog
            If TarCsv.Checked = True Then
                d.Filter = "Comma Separated Values File (*.csv)|*.csv"
            ElseIf TarKml.Checked = True Then
                d.Filter = "Keyhole Markup Language File (*.kml)|*.kml"
            Else
                d.Filter = "Hypertext Markup Language File (*.htm)|*.htm"
            End If
            d.Title = "Designate Output File"
            If d.ShowDialog = DialogResult.OK Then TarFil.Text = d.FileName
        End Using
    End Sub
    ''' <summary>
    ''' Runs only when the CSV or KML choice changes state. The coordinate system controls are
    ''' enabled only for KML, the one output that uses each point's Tag.
    ''' </summary>
    Private Sub TargetCheckChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarCsv.CheckedChanged, TarKml.CheckedChanged
        TarLbl.Enabled = TarKml.Checked
        TarSys.Enabled = TarKml.Checked
        TarGet.Enabled = TarKml.Checked
        If DNA.GenStrings.IsValid(TarFil.Text) Then
            ' An existing output path has its extension changed to match the output:
            ' "C:\out\pts.csv" becomes "C:\out\pts.kml" when KML is chosen, and any other choice
            ' gives .htm.
            Dim sExt As String = If(TarKml.Checked, ".kml", If(TarCsv.Checked, ".csv", ".htm"))
            TarFil.Text = System.IO.Path.ChangeExtension(TarFil.Text, sExt)
        End If
    End Sub
    Private Sub TopSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopSel.Click
        Using d As New FolderBrowserDialog
            d.Description = "Top Folder"
            d.ShowNewFolderButton = False
            ' When a top folder is already set, the browser starts at My Computer with that folder
            ' preselected; the trailing backslash is added to the path.
            If DNA.GenStrings.IsValid(TopFol.Text) = True Then
                d.RootFolder = Environment.SpecialFolder.MyComputer
                d.SelectedPath = TopFol.Text & "\"
            End If
            If d.ShowDialog = DialogResult.OK Then TopFol.Text = d.SelectedPath
        End Using
    End Sub
#End Region

End Class
