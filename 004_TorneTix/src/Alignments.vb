Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.ApplicationServices.CivilApplication
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenWindowsUI
Imports System.IO
Imports System.Text
Imports System.Globalization

Module Alignments

    ' Material
    '--------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Public structure with Alignment information
    ''' </summary>
    Public Structure AlignInfo

        Public AliNam As String         ' Alignment Name
        Public AliSit As String         ' Site Name
        Public AliDes As String         ' Alignment Description

        Public BegSta As Double         ' Alignment Begin Station
        Public EndSta As Double         ' Alignment End Station
        Public NumPts As Integer        ' Alignment Number of Vertices
        Public BegPnt As Point3d        ' Alignment Begin Point
        Public EndPnt As Point3d        ' Alignment End Point
        Public ExtBox As Extents3d      ' Bounding Box
        Public TotLen As Double         ' Total Length

        Public HorOid As ObjectId       ' Object Id on Horizontal Alignment
        Public VerOid As ObjectId       ' Object Id on Vertical Profile associated with Alignment
        Public XtrOid As ObjectId       ' Object Id on Information Extractor used

        ''' <summary>
        ''' True only when GetInfo filled the structure from a valid id.
        ''' </summary>
        Public ValAli As Boolean        ' Da segnalare che l'allineamento e' valido

    End Structure


    ' Methods
    '--------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Create new Alignment from Polylines coordinate
    ''' </summary>
    Public Function CreateFromPoly(VtxLst As List(Of Vertex3d), AliNam As String, BegSta As Double, _
                                    Optional PviLst As List(Of Point2d) = Nothing) As Alignments.AlignInfo

        ' Holds the last entity before the import, so the walk below visits only entities the
        ' import creates after it.
        Dim AliOid As ObjectId                  ' ObjectId dell'entita' prima del comando
        Dim RetVal As Integer                   ' Ritorno finale di verifica
        Dim AliInf As New Alignments.AlignInfo  ' Oggetto da tornare
        AliOid = ObjectId.Null

        Using ActTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            ' Prelevo l'ObjectId dell'ultima entita' prima di creare il temporaneo
            AliOid = Utils.EntLast()

            ActTrans.Commit()
        End Using

        ' Definisco nome e percorso delle file temporaneo
        Dim TmpFil As String = Path.GetTempPath() & "tempfile.xml"

        ' Scrivo le informazioni di allineamento all'interno delle file temporaneo
        AlignmentWriteXml(TmpFil, VtxLst, AliNam, BegSta, PviLst)

        ' Creo l'allineamento attraverso il comando di AutoCAD
        RetVal = 0
        ' FILEDIA 0 makes -LANDXMLIN read the file path from the command line instead of opening a
        ' dialog, and CMDECHO 0 hides its prompts. Both are set back to 1 afterwards, whatever
        ' they were before.
        SetSystemVariable("CMDECHO", 0)
        SetSystemVariable("FILEDIA", 0)
        Using ComLst As New ResultBuffer
            ComLst.Add(New TypedValue(DxfCode.LispFunction, "-LANDXMLIN"))
            ComLst.Add(New TypedValue(DxfCode.LispFunction, TmpFil))
            RetVal = RunCommand(ComLst)
        End Using
        SetSystemVariable("FILEDIA", 1)
        SetSystemVariable("CMDECHO", 1)

        ' Ciclo le entita' create dopo l'ultima
        If AliOid.IsValid Then

            ' Inizio una transazione su database
            Using ActTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                ' Ciclo su tutte le entita' 
                Dim NxtOid As ObjectId = ObjectId.Null          ' ObjectId dell'entita'
                ' Walks forward with EntNext until it returns a null id. If the import creates
                ' several alignments, the last one found is the one returned.
                Do
                    NxtOid = Utils.EntNext(AliOid)
                    If NxtOid.IsValid Then

                        ' Verifico che sia un allineamento
                        Dim NxtEnt As Autodesk.AutoCAD.DatabaseServices.Entity = DirectCast(NxtOid.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                        If TypeOf (NxtEnt) Is Alignment Then
                            Dim NxtAli As Alignment = DirectCast(NxtEnt, Alignment)

                            ' Prelevo le informazioni della nuovo 
                            AliInf = Alignments.GetInfo(NxtAli.ObjectId)
                        End If
                    End If
                    ' Moves the walk on. Without this step EntNext would keep returning the same
                    ' entity and the loop would never end.
                    AliOid = NxtOid

                Loop While Not NxtOid.IsNull

                ' Chiudo la transazione
                ActTrans.Commit()
            End Using
        Else

            ' Nessuna entita' prima del comando: ogni allineamento presente e' nuovo
            Using ActTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each NewOid As ObjectId In ActiveDocument.GetAlignmentIds
                    AliInf = Alignments.GetInfo(NewOid)
                Next
                ActTrans.Commit()
            End Using
        End If

        ' Cancello il file temporaneo
        File.Delete(TmpFil)

        ' Completo il comando
        Return AliInf

    End Function

    ''' <summary>
    ''' Return a sorted Dictionary with alignment Object Id on all alignments
    ''' </summary>
    Public Function GetDictionary() As Dictionary(Of String, ObjectId)

        ' Prelevo la lista dei comandi e la metto in ordine
        Dim LcnLst As New SortedDictionary(Of String, ObjectId)
        For Each LcnOid As ObjectId In ActiveDocument.GetAlignmentIds
            Dim LcnIte As Alignment = LcnOid.GetObject(OpenMode.ForRead)
            Dim SiteNam As String = "<None>"
            If Not LcnIte.IsSiteless Then
                Try
                    If IsValid(LcnIte.SiteName) Then SiteNam = LcnIte.SiteName
                Catch ESit As Exception

                End Try
            End If
            ' Keys are "Site | Name", with "<None>" for siteless alignments or an unreadable site.
            ' A repeated key makes Add throw.
            LcnLst.Add(SiteNam & " | " & LcnIte.Name, LcnOid)
        Next
        ' Copied in sorted order into a case-insensitive dictionary. Two keys that differ only in
        ' case make Add throw.
        Dim LcnDic As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        For Each LcnIte As KeyValuePair(Of String, ObjectId) In LcnLst
            LcnDic.Add(LcnIte.Key, LcnIte.Value)
        Next

        ' Completo il comando
        Return LcnDic

    End Function

    ''' <summary>
    ''' Return an AlignInfo struct with Alignment Inforation
    ''' </summary>
    Public Function GetInfo(AliOid As ObjectId) As AlignInfo

        ' An invalid id returns this empty structure with ValAli False, which callers can check.
        Dim InfLst As New AlignInfo   ' Ritorno dal comando

        ' Controllo che l'ObjectId sia valido
        If AliOid.IsValid Then

            ' Interpreto il nome
            Dim AliAli As Alignment = AliOid.GetObject(OpenMode.ForRead)

            ' Assegno i valori del sampling e del substring
            InfLst.AliNam = AliAli.Name
            InfLst.AliDes = AliAli.Description
            InfLst.AliSit = AliAli.SiteName

            ' Prelevo le informazioni dell'allineamento
            InfLst.BegSta = AliAli.StartingStation
            InfLst.EndSta = AliAli.EndingStation
            ' BaseCurve must be a Polyline here. Otherwise TryCast yields Nothing and reading
            ' NumberOfVertices throws.
            InfLst.NumPts = TryCast(AliAli.BaseCurve, Polyline).NumberOfVertices
            InfLst.BegPnt = AliAli.StartPoint
            InfLst.EndPnt = AliAli.EndPoint
            InfLst.ExtBox = AliAli.GeometricExtents

            ' Metto i valori delle lunghezze
            InfLst.HorOid = AliAli.ObjectId
            ' Length is the station span. For example, 100.00 to 350.50 gives 250.50.
            InfLst.TotLen = InfLst.EndSta - InfLst.BegSta
            InfLst.ValAli = True

        End If

        ' Comando completato
        Return InfLst

    End Function

    ''' <summary>
    ''' Return an AlignInfo structure from selected Alignment
    ''' </summary>
    Public Function GetInfo(AliNam As String) As AlignInfo

        Dim AliInf As New AlignInfo
        Dim AliOid As ObjectId = GetObjectId(AliNam)    ' Oid dell'allineamento
        AliInf = GetInfo(AliOid)

        ' Completo il comando
        Return AliInf

    End Function

    ''' <summary>
    ''' Return alignment list for the current database
    ''' </summary>
    Public Function GetList() As List(Of String)

        ' Dichiarazioni
        Dim LcnLst As New List(Of String)   ' Lista delle quote in ordine

        ' Ciclo su tutti gli allineamenti
        For Each AliOid As ObjectId In ActiveDocument.GetAlignmentIds
            Dim AliAli As Alignment = AliOid.GetObject(OpenMode.ForRead)
            Dim SitNam As String = "<None>"
            If Not AliAli.IsSiteless Then
                Try
                    If IsValid(AliAli.SiteName) Then SitNam = AliAli.SiteName
                Catch ESit As Exception

                End Try
            End If
            LcnLst.Add(SitNam & " | " & AliAli.Name)
        Next
        ' Sorted with the default string comparison, which gives the same order as the
        ' SortedDictionary in GetDictionary.
        LcnLst.Sort()

        ' Completo il comando
        Return LcnLst

    End Function

    ''' <summary>
    ''' Return ObjectId of alignment
    ''' </summary>
    Public Function GetObjectId(AliNam As String) As ObjectId


        ' Verifico che il nome sia valido
        If Not IsValid(AliNam) Then Return ObjectId.Null

        ' Modifico il nome dell'allineamento per visualizzazione
        Dim ValNam As String = AliNam.Replace(" | ", Chr(124))
        ' Expects the "Site | Name" key built by GetList and GetDictionary. For example, "Site1 |
        ' Main Road" splits to "Site1" and "Main Road". An input without the separator has no
        ' second element, so reading ValLst(1) throws.
        Dim ValLst As List(Of String) = New List(Of String)(ValNam.Split(Chr(124)))

        ' Dichiarazioni
        Dim AliOid As ObjectId = ObjectId.Null

        ' Ciclo su tutti gli allineamenti del Database
        For Each LinOid As ObjectId In ActiveDocument.GetAlignmentIds

            ' Passo all'altra interpretazione
            Dim LinLin As Alignment = DirectCast(LinOid.GetObject(OpenMode.ForRead), Alignment)
            ' Matches on the name part only, ignoring case and site. The first alignment with that
            ' name wins, even if it sits in another site.
            If LinLin.Name.ToUpper = ValLst(1).ToUpper Then
                AliOid = LinLin.ObjectId
                Exit For
            End If
        Next

        ' Completo il comando
        Return AliOid

    End Function

    ''' <summary>
    ''' Return a Polyline from Alignment starting point
    ''' </summary>
    Public Function GetPolyLine(AliOid As ObjectId) As Polyline
        Dim GetPly As Polyline = Nothing
        If AliOid.IsValid Then
            Dim LinEnt As Autodesk.AutoCAD.DatabaseServices.Entity = DirectCast(AliOid.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
            Dim LinAli As Alignment = DirectCast(AliOid.GetObject(OpenMode.ForRead), Alignment)
            GetPly = DirectCast(LinAli.BaseCurve, Polyline)
            ' The returned polyline has its elevation forced to 0. The result is Nothing for an
            ' invalid id.
            GetPly.Elevation = 0.0
        End If
        Return GetPly
    End Function

    ''' <summary>
    ''' Return the Northing / Easting coordinates from station/offset
    ''' </summary>
    Public Function PointLocation(AliOid As ObjectId, StaVal As Double, OfsVal As Double, _
                                  ByRef RetNor As Double, ByRef RetEas As Double) As Boolean

        ' Dichiarazioni
        Dim ReaStt As Boolean = False   ' Verifica del ritorno

        ' Recupero  dell'allineamento
        Dim LinAli As Alignment = AliOid.GetObject(OpenMode.ForRead)
        Try

            ' Recupero la Stazione / Offset
            LinAli.PointLocation(StaVal, OfsVal, RetEas, RetNor)
            ReaStt = True

        Catch ENtb As PointNotOnEntityException

        End Try

        ' Completo il comando
        Return ReaStt

    End Function

    ''' <summary>
    ''' Return a dictionary with the same alignment
    ''' </summary>
    Public Function RelatedFigures(AliOid As ObjectId) As Dictionary(Of String, ObjectId)

        ' Dichiarazioni
        Dim RetDic As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)

        ' Recupero l'allineamento
        Dim HorAli As Alignment = AliOid.GetObject(OpenMode.ForRead)

        ' Recupero il sito associato
        Dim SitOid As ObjectId = HorAli.SiteId
        ' A siteless alignment has no site and gets an empty dictionary.
        If Not SitOid.IsValid Then Return RetDic
        Dim CurSit As Site = SitOid.GetObject(OpenMode.ForRead)

        ' Recuper le figure del sito
        Dim HorFig As ObjectIdCollection = CurSit.GetFeatureLineIds
        ' This lists every feature line in the alignment's site. Two names that differ only in
        ' case make Add throw.
        For Each FigOid As ObjectId In HorFig
            Dim FigLin As FeatureLine = FigOid.GetObject(OpenMode.ForRead)
            RetDic.Add(FigLin.Name, FigOid)
        Next


        ' Completo il comando
        Return RetDic

    End Function


    Public Function SelectAlignment() As AlignInfo

        ' Dichiarazioni
        Dim AliInf As New Alignments.AlignInfo  ' Ritorno finale

        ' Dichiarazioni
        Dim AliEnt As PromptEntityOptions = New PromptEntityOptions(ControlChars.Lf & "DS> Select Alignment: ")
        ' AutoCAD requires the reject message to be set before AddAllowedClass. True limits
        ' selection to Alignment itself, not derived classes.
        AliEnt.SetRejectMessage(ControlChars.Lf & "DS> Selection Error !")
        AliEnt.AddAllowedClass(GetType(Alignment), True)

        ' Dichiarazioni
        Dim PtrRes As PromptEntityResult = ActEdt.GetEntity(AliEnt)
        ' A cancelled or failed pick returns the empty structure with ValAli False.
        If PtrRes.Status = PromptStatus.OK Then

            ' Prelevo le informazioni dell'entita' selzionate
            Dim LinOid As ObjectId = PtrRes.ObjectId

            ' Inizio una transazione su database
            Using ActTrans As Transaction = ActDbs.TransactionManager.StartTransaction

                ' Prelevo le informazioni relative all'allineamento
                AliInf = Alignments.GetInfo(LinOid)

                ' Scrivo a schermo quello selezionato
                EchoString(ActEdt, "DS> Alignment: " & AliInf.AliNam & " (" & AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)

            End Using

        End If

        ' Completo il comando
        Return AliInf

    End Function

    Public Function SelectAlignments() As List(Of ObjectId)

        ' Dichiarazioni
        Dim GetLst As New List(Of ObjectId)

        ' Dichiarazioni
        Dim AliSel As Autodesk.AutoCAD.EditorInput.SelectionFilter, AliTyp As New List(Of TypedValue)
        ' Filters the selection on the alignment DXF name.
        AliTyp.Add(New TypedValue(DxfCode.Start, "AECC_ALIGNMENT"))
        AliSel = New SelectionFilter(AliTyp.ToArray)
        Dim PtrRes As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(AliTyp.ToArray))
        ' Value is Nothing when nothing is selected or the prompt is cancelled, and the list then
        ' stays empty.
        If PtrRes.Value IsNot Nothing Then GetLst.AddRange(PtrRes.Value.GetObjectIds)

        ' Completo il comando
        Return GetLst

    End Function
    ''' <summary>
    ''' Return the Alignment StationFormat
    ''' </summary>
    Public Function StationFormat(AliOid As ObjectId) As String

        ' DIchiarazione
        Dim RetNam As String = MapDefault.AliStaFmt

        ' Interpreto le impostazioni della quotatura
        Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim StaSet As SettingsAmbient.SettingsStation = ActDoc.Settings.DrawingSettings.AmbientSettings.Station

        ' Definisco la parte decimale
        Dim DecVal As String = "." & StrDup(StaSet.Precision.Value, "0")
        ' Values 2673 to 2677 put one to five digits after the "+". With Precision 2 and 2675, the
        ' format is "#0+000.00", so 1234.5 prints as "1+234.50". Any other value keeps
        ' MapDefault.AliStaFmt.
        Select Case StaSet.StationDelimiterPosition.Value
            Case CType(2673, StationDelimiterPositionType)
                RetNam = "#0+0" & DecVal
            Case CType(2674, StationDelimiterPositionType)
                RetNam = "#0+00" & DecVal
            Case CType(2675, StationDelimiterPositionType)
                RetNam = "#0+000" & DecVal
            Case CType(2676, StationDelimiterPositionType)
                RetNam = "#0+0000" & DecVal
            Case CType(2677, StationDelimiterPositionType)
                RetNam = "#0+00000" & DecVal
        End Select

        ' Completo il comando
        Return RetNam

    End Function

    ''' <summary>
    ''' Return the Station / Offset valued from Northing / Easting coordinates
    ''' </summary>
    Public Function StationOffset(AliOid As ObjectId, ChkNor As Double, ChkEas As Double, _
                                  ByRef RetSta As Double, ByRef RetOfs As Double) As Boolean

        ' Dichiarazioni
        Dim ReaStt As Boolean = False   ' Verifica del ritorno
        ' Reset so that a failed lookup returns 0 for both station and offset.
        RetSta = 0
        RetOfs = 0

        ' Recupero  dell'allineamento
        Dim LinAli As Alignment = AliOid.GetObject(OpenMode.ForRead)
        Try

            ' Recupero la Stazione / Offset
            LinAli.StationOffset(ChkEas, ChkNor, RetSta, RetOfs)

            ' Verifico la presenza di equazioni
            If LinAli.StationEquations.Count > 0 Then
                Dim RetTxt As String = LinAli.GetStationStringWithEquations(RetSta)
                RetTxt = RetTxt.Replace("+", "")
                RetSta = ToDouble(RetTxt)
            End If

            ' Segnalo che sono andato a buon fine
            ReaStt = True

        Catch ENtb As PointNotOnEntityException

        End Try

        ' Completo il comando
        Return ReaStt

    End Function


    ''' <summary>
    ''' Write Alignment info within temporary disk file
    ''' </summary>
    Private Sub AlignmentWriteXml(XmlFil As String, VtxLst As List(Of Vertex3d), AliNam As String, BegSta As Double,
                                    Optional PviLst As List(Of Point2d) = Nothing)

        ' Inizio una transazione su database
        Using ActTrans As Transaction = ActDbs.TransactionManager.StartTransaction

            ' Preparo la file temporaneo
            Using CadFil As StreamWriter = New StreamWriter(XmlFil, False, Encoding.UTF8)

                ' Segnalo la versione e l'encoding
                CadFil.WriteLine("<?xml version=" & InQuotes("1.0", Chr(34)) & "?>")

                ' Definisce l'ambiente generale delle entità 3D
                CadFil.WriteLine("<" & _
                                       "LandXML " & _
                                       "xmlns=" & InQuotes("http://www.landxml.org/schema/LandXML-1.2", Chr(34)) & _
                                       " xmlns:xsi=" & InQuotes("http://www.w3.org/2001/XMLSchema-instance", Chr(34)) & _
                                       " xsi:schemaLocation=" & InQuotes("http://www.landxml.org/schema/LandXML-1.0/LandXML-1.0.Xsd", Chr(34)) & _
                                       " version=" & InQuotes("1.0", Chr(34)) & _
                                       " date=" & InQuotes("2005-03-01", Chr(34)) & _
                                       " time=" & InQuotes("15:12:52", Chr(34)) & _
                                       " readOnly=" & InQuotes("false", Chr(34)) & _
                                       " language=" & InQuotes("English", Chr(34)) & _
                                       ">")
                ' Costruisco la geometria dell'allineamento
                CadFil.WriteLine(StrDup(2, " ") & "<Alignments>")
                ' The name is escaped before it goes into a single-quoted attribute, so an
                ' apostrophe, "<" or "&" keeps the file readable as XML.
                CadFil.WriteLine(StrDup(4, " ") & "<Alignment name='" & System.Security.SecurityElement.Escape(AliNam) & "' staStart='" & _
                                 BegSta.ToString(CultureInfo.InvariantCulture) & "' length='" & Vertex3dList.Length(VtxLst).ToString(CultureInfo.InvariantCulture) & "'>")
                CadFil.WriteLine(StrDup(6, " ") & "<CoordGeom>")
                Dim CurPt As Point3d, NxtPt As Point3d, CurBlg As Double
                ' Each vertex is paired with the next one. The last vertex is used only as an end
                ' point, and fewer than two vertices write no geometry.
                For CurIdx = 0 To VtxLst.Count - 2
                    ' definizione dei vertici e del bulge
                    CurPt = VtxLst(CurIdx + 0).Point
                    NxtPt = VtxLst(CurIdx + 1).Point
                    ' The bulge belongs to the segment's start vertex. An exact 0.0 means a
                    ' straight line, and anything else means an arc.
                    CurBlg = VtxLst(CurIdx).Bulge

                    ' Verifico che non sia un Line
                    If CurBlg.Equals(0.0) Then

                        ' Registro i dati
                        CadFil.WriteLine(StrDup(8, " ") & "<Line>")
                        ' LandXML coordinates are written northing first, so Y comes before X,
                        ' fixed to eight decimals.
                        CadFil.WriteLine(StrDup(10, " ") & "<Start>" & CurPt.Y.ToString("F8", CultureInfo.InvariantCulture) & " " & CurPt.X.ToString("F8", CultureInfo.InvariantCulture) & "</Start>")
                        CadFil.WriteLine(StrDup(10, " ") & "<End>" & NxtPt.Y.ToString("F8", CultureInfo.InvariantCulture) & " " & NxtPt.X.ToString("F8", CultureInfo.InvariantCulture) & "</End>")
                        CadFil.WriteLine(StrDup(8, " ") & "</Line>")

                    Else
                        ' Eseguo il ralcolo dei dati per la definizione dell'arco
                        Using CirPrm As CircularArc3d = CircularArcBy.ChordBulge(CurPt.To2D.To3D, NxtPt.To2D.To3D, CurBlg, ExtCircularArc.ArcDirFromBulge(CurBlg))
                            ' The rotation comes from the arc direction, so a negative bulge gives
                            ' "cw".
                            CadFil.WriteLine(StrDup(8, " ") & "<Curve rot='" & IIf(ExtCircularArc.Clockwise(CirPrm), "cw", "ccw") & "' radius='" & CirPrm.Radius.ToString(CultureInfo.InvariantCulture) & "' crvType='arc'>")
                            CadFil.WriteLine(StrDup(10, " ") & "<Start>" & CurPt.Y.ToString("F8", CultureInfo.InvariantCulture) & " " & CurPt.X.ToString("F8", CultureInfo.InvariantCulture) & "</Start>")
                            CadFil.WriteLine(StrDup(10, " ") & "<Center>" & CirPrm.Center.Y.ToString("F8", CultureInfo.InvariantCulture) & " " & CirPrm.Center.X.ToString("F8", CultureInfo.InvariantCulture) & "</Center>")
                            CadFil.WriteLine(StrDup(10, " ") & "<End>" & NxtPt.Y.ToString("F8", CultureInfo.InvariantCulture) & " " & NxtPt.X.ToString("F8", CultureInfo.InvariantCulture) & "</End>")
                            CadFil.WriteLine(StrDup(8, " ") & "</Curve>")
                        End Using
                    End If
                Next
                CadFil.WriteLine(StrDup(6, " ") & "</CoordGeom>")

                ' Verifico che sia previsto il profilo orizzontale
                If Not PviLst Is Nothing Then
                    ' The profile is written only when there is one PVI per vertex. Otherwise it
                    ' is left out without any notice.
                    If PviLst.Count = VtxLst.Count Then
                        CadFil.WriteLine(StrDup(4, " ") & "<Profile name='" & System.Security.SecurityElement.Escape(AliNam) & "'>")
                        CadFil.WriteLine(StrDup(6, " ") & "<ProfAlign name='PVI List - " & System.Security.SecurityElement.Escape(AliNam) & "'>")
                        For Each CurPvi As Point2d In PviLst
                            ' LandXML reads a PVI as station then elevation, so X must hold the
                            ' station and Y the elevation.
                            CadFil.WriteLine(StrDup(8, " ") & "<PVI>" & CurPvi.X.ToString(CultureInfo.InvariantCulture) & " " & CurPvi.Y.ToString(CultureInfo.InvariantCulture) & "</PVI>")
                        Next
                        CadFil.WriteLine(StrDup(6, " ") & "</ProfAlign>")
                        CadFil.WriteLine(StrDup(4, " ") & "</Profile>")
                    End If
                End If
                CadFil.WriteLine(StrDup(4, " ") & "</Alignment>")
                CadFil.WriteLine(StrDup(2, " ") & "</Alignments>")

                ' Chiudo il contenitore LandXML generale
                CadFil.WriteLine("</LandXML>")
                ' Chiudo il file
                CadFil.Close()
            End Using
            ActTrans.Commit()
        End Using

    End Sub

End Module
