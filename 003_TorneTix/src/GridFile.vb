Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports System.Linq

Public Class GridFile

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _CreNam As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _DesStr As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _PrjCod As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _DatTim As System.DateTime
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _EchRes As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _CelWid As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _CelHgt As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _NumCol As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _NumRow As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _NulVal As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _RotAng As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _ElvDat As Double(,)
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _ValSur As Boolean
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _HorUni As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _VerUni As Int32
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _MinEas As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _MinNor As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _MinElv As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _MaxEas As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _MaxNor As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _MaxElv As Double

    Public Property CellHeight As Double
        Get
            Return _CelHgt
        End Get
        Set(value As Double)
            _CelHgt = value
        End Set
    End Property
    Public Property CellWidth As Double
        Get
            Return _CelWid
        End Get
        Set(value As Double)
            _CelWid = value
        End Set
    End Property
    Public Property ColumnCount As Int32
        Get
            Return _NumCol
        End Get
        Set(value As Int32)
            _NumCol = value
        End Set
    End Property
    Public Property Creator As String
        Get
            Return _CreNam
        End Get
        Set(value As String)
            _CreNam = value
        End Set
    End Property
    Public Property [DateTime] As System.DateTime
        Get
            Return _DatTim
        End Get
        Set(value As System.DateTime)
            _DatTim = value
        End Set
    End Property
    Public Property Description As String
        Get
            Return _DesStr
        End Get
        Set(value As String)
            _DesStr = value
        End Set
    End Property
    Public Property EchoOutput As Boolean
        Get
            Return _EchRes
        End Get
        Set(value As Boolean)
            _EchRes = value
        End Set
    End Property
    ''' <summary>
    ''' Hands out the array reference itself, so a caller that writes into the returned array
    ''' changes this grid. Assigning a new array does not update RowCount or ColumnCount.
    ''' </summary>
    Public Property Elevations As Double(,)
        Get
            Return _ElvDat
        End Get
        Set(value As Double(,))
            _ElvDat = value
        End Set
    End Property
    Public Property ElevUnits As Int32
        Get
            Return _VerUni
        End Get
        Set(value As Int32)
            _VerUni = value
        End Set
    End Property
    ''' <summary>
    ''' Builds the box from the stored minimum and maximum corners, which are node centres after
    ''' Import.
    ''' </summary>
    Public ReadOnly Property Extents As Extents3d
        Get
            Dim LimPnt1 As New Point3d(_MinEas, _MinNor, _MinElv)
            Dim LimPnt2 As New Point3d(_MaxEas, _MaxNor, _MaxElv)

            ' Double.MinValue is the negative of Double.MaxValue, so taking the absolute value
            ' catches both constructor sentinels. A grid whose plan extents were never set
            ' therefore reports an empty Extents3d; if even one of the four values has been set,
            ' the full box is returned.
            If Math.Abs(LimPnt1.X).Equals(Double.MaxValue) AndAlso
           Math.Abs(LimPnt1.Y).Equals(Double.MaxValue) AndAlso
           Math.Abs(LimPnt2.X).Equals(Double.MaxValue) AndAlso
           Math.Abs(LimPnt2.Y).Equals(Double.MaxValue) Then
                Return New Extents3d

            Else
                Return New Extents3d(LimPnt1, LimPnt2)

            End If
        End Get
    End Property
    ''' <summary>
    ''' Turns the grid into a triangulated network. The first pass appends every non-null node to
    ''' PntLst and records its list index in PntInd. The second pass splits each cell into triangles
    ''' whose three index fields refer to entries of PntLst. Both lists must already exist and are
    ''' appended to, not cleared.
    ''' </summary>
    Public Sub GetLinkData(ByRef PntLst As List(Of Point3d), ByRef TriLst As List(Of TinSupport.TinTriangle))

        Dim RowInd As Int64 ' Long Integer
        Dim ColInd As Int64 ' Long Integer
        Dim LocNor As Double
        Dim LocEas As Double
        ' Maps each grid node to its index in PntLst, or to -1 for a null node. The triangle loop
        ' reads only this map, never the elevations.
        Dim PntInd(Me._NumRow - 1, Me._NumCol - 1) As Int32

        Dim Idn1 As Int32
        Dim Idn2 As Int32
        Dim Idn3 As Int32
        Dim Idn4 As Int32

        For RowInd = 0 To Me._NumRow - 1
            LocNor = Me._MinNor + RowInd * CellHeight
            For ColInd = 0 To Me._NumCol - 1
                LocEas = Me._MinEas + ColInd * CellWidth
                ' Null nodes get no point, and every triangle that would use one is dropped below.
                If Me._ElvDat(RowInd, ColInd) <> _NulVal Then
                    PntLst.Add(New Point3d(LocEas, LocNor, Me._ElvDat(RowInd, ColInd)))
                    ' Uses Count - 1 rather than a local counter, so the indices stay correct when
                    ' PntLst already held points from an earlier call.
                    PntInd(RowInd, ColInd) = PntLst.Count - 1
                Else
                    PntInd(RowInd, ColInd) = -1
                End If
            Next
        Next

        ' The progress bar advances once per row of cells in the loop below.
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Building Tin: ", Me._NumRow)
        ' Visits each cell by its south-west node. The loops stop one short of the last row and
        ' column because every cell also reads the nodes at row + 1 and column + 1.
        For RowIdx As UInt32 = 0 To Me._NumRow - 2
            For ColIdx As UInt32 = 0 To Me._NumCol - 2
                ' Corners run anticlockwise from the south-west: 1 is (r, c), 2 is (r+1, c) to the
                ' north, 3 is (r+1, c+1) to the north-east, and 4 is (r, c+1) to the east.
                Idn1 = PntInd(RowIdx + 0, ColIdx + 0)
                Idn2 = PntInd(RowIdx + 1, ColIdx + 0)
                Idn3 = PntInd(RowIdx + 1, ColIdx + 1)
                Idn4 = PntInd(RowIdx + 0, ColIdx + 1)
                ' A corner counts as present when the map holds a real point index rather than -1.
                Dim TriFlg1 As Boolean = CBool(IIf(Idn1 > -1, True, False))
                Dim TriFlg2 As Boolean = CBool(IIf(Idn2 > -1, True, False))
                Dim TriFlg3 As Boolean = CBool(IIf(Idn3 > -1, True, False))
                Dim TriFlg4 As Boolean = CBool(IIf(Idn4 > -1, True, False))

                Dim AddTria As Boolean = False
                Dim AddTrib As Boolean = False
                Dim AddTric As Boolean = False
                Dim AddTrid As Boolean = False

                ' When all four corners exist, the cell is split along the diagonal from corner 1
                ' to corner 3 into triangles (1,2,3) and (1,3,4).
                If TriFlg1 And TriFlg2 And TriFlg3 And TriFlg4 Then
                    AddTria = True
                    AddTrib = True
                Else
                    ' With exactly three corners present, only one of these four tests can pass.
                    ' For example, if corner 4 is null, only (1,2,3) is added. With two or fewer
                    ' corners, no triangle is added.
                    If TriFlg1 And TriFlg2 And TriFlg3 Then AddTria = True
                    If TriFlg1 And TriFlg3 And TriFlg4 Then AddTrib = True

                    ' These two cases use the other diagonal, from corner 2 to corner 4, because
                    ' corner 1 or corner 3 is the one missing.
                    If TriFlg1 And TriFlg2 And TriFlg4 Then AddTric = True
                    If TriFlg2 And TriFlg3 And TriFlg4 Then AddTrid = True
                End If

                If AddTria Then
                    Dim TriLoc As New TinSupport.TinTriangle
                    TriLoc.Id1 = Idn1
                    TriLoc.Id2 = Idn2
                    TriLoc.Id3 = Idn3
                    TriLst.Add(TriLoc)

                End If

                If AddTrib Then
                    Dim TriLoc As New TinSupport.TinTriangle
                    TriLoc.Id1 = Idn1
                    TriLoc.Id2 = Idn3
                    TriLoc.Id3 = Idn4
                    TriLst.Add(TriLoc)
                End If

                If AddTric Then
                    Dim TriLoc As New TinSupport.TinTriangle
                    TriLoc.Id1 = Idn1
                    TriLoc.Id2 = Idn2
                    TriLoc.Id3 = Idn4
                    TriLst.Add(TriLoc)
                End If

                If AddTrid Then
                    Dim TriLoc As New TinSupport.TinTriangle
                    TriLoc.Id1 = Idn2
                    TriLoc.Id2 = Idn3
                    TriLoc.Id3 = Idn4
                    TriLst.Add(TriLoc)
                End If

            Next ColIdx
            ' One bump per row of cells, matching the range given to ProgressInit.
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
        Next RowIdx
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

    End Sub
    Public ReadOnly Property IsValid As Boolean
        Get
            Return _ValSur
        End Get
    End Property
    ''' <summary>
    ''' Reading and writing go straight to the three minimum fields. Setting it does not move the
    ''' elevation data, and Export treats the value as the centre of the south-west node.
    ''' </summary>
    Public Property MinPoint As Point3d
        Get
            Return New Point3d(_MinEas, _MinNor, _MinElv)
        End Get
        Set(Value As Point3d)
            _MinEas = Value.X
            _MinNor = Value.Y
            _MinElv = Value.Z
        End Set
    End Property
    ''' <summary>
    ''' Reading and writing go to the three maximum fields. Export and the point methods work from
    ''' the minimum corner and the counts, and never read this value.
    ''' </summary>
    Public Property MaxPoint As Point3d
        Get
            Return New Point3d(_MaxEas, _MaxNor, _MaxElv)
        End Get
        Set(Value As Point3d)
            _MaxEas = Value.X
            _MaxNor = Value.Y
            _MaxElv = Value.Z
        End Set
    End Property
    ''' <summary>
    ''' Constructor. The extents start at opposite sentinels, minimum at MaxValue and maximum at
    ''' MinValue. Extents reads this state as empty, and Import's final pass treats the elevation
    ''' pair as not yet known.
    ''' </summary>
    Public Sub New()
        _PrjCod = ""
        _CreNam = ""
        _DesStr = ""
        _DatTim = Now
        _EchRes = True
        _CelWid = 0
        _CelHgt = 0
        _NumCol = 0
        _NumRow = 0
        _ElvDat = Nothing
        _RotAng = 0
        _ValSur = False
        _HorUni = 0
        _VerUni = 0
        ' Default no-data value. The DSAA, CSAG, BT and TIF branches of Import replace it with
        ' their own.
        _NulVal = -32767
        _MinEas = Double.MaxValue
        _MinNor = Double.MaxValue
        _MinElv = Double.MaxValue
        _MaxEas = Double.MinValue
        _MaxNor = Double.MinValue
        _MaxElv = Double.MinValue
    End Sub
    Public Property NullValue As Double
        Get
            Return _NulVal
        End Get
        Set(value As Double)
            _NulVal = value
        End Set
    End Property

    Public Property PlanUnits As Int32
        Get
            Return _HorUni
        End Get
        Set(value As Int32)
            _HorUni = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the non-null nodes whose plan position lies inside LimExt, boundaries included. The
    ''' Z range of LimExt is ignored. Positions are node centres computed from MinPoint and the cell
    ''' sizes.
    ''' </summary>
    Public Overloads ReadOnly Property Points(ByVal LimExt As Extents3d) As List(Of Point3d)
        Get
            ' An unloaded grid returns a new empty list rather than Nothing.
            If _ValSur Then
                Dim Results As New List(Of Point3d)
                Dim LocNor As Double
                Dim LocEas As Double
                Dim NorInd As UInt32
                Dim EasInd As UInt32

                ' Whole rows whose north coordinate falls outside the box are skipped before any
                ' column is examined.
                For NorInd = 0 To Me._NumRow - 1
                    LocNor = Me._MinNor + NorInd * Me._CelHgt
                    If LocNor >= LimExt.MinPoint.Y And LocNor <= LimExt.MaxPoint.Y Then
                        For EasInd = 0 To Me._NumCol - 1
                            LocEas = Me._MinEas + EasInd * Me._CelWid
                            If LocEas >= LimExt.MinPoint.X And LocEas <= LimExt.MaxPoint.X Then
                                ' Nodes inside the box that hold the null value are left out, so
                                ' the list can be shorter than the node count within the box.
                                If Me._ElvDat(NorInd, EasInd) <> _NulVal Then
                                    Results.Add(New Point3d(LocEas, LocNor,
                                                            Me._ElvDat(NorInd, EasInd)))
                                End If
                            End If
                        Next EasInd
                    End If
                Next NorInd
                Return Results
            Else

                Return New List(Of Point3d)
            End If

        End Get
    End Property
    ''' <summary>
    ''' Returns the non-null nodes, thinned by taking every StpVal-th row and column from row 0 and
    ''' column 0. For example, StpVal = 2 on a 5 x 5 grid visits rows and columns 0, 2 and 4, which
    ''' is at most 9 nodes.
    ''' </summary>
    Public Overloads ReadOnly Property Points(Optional StpVal As Int32 = 1) As List(Of Point3d)
        Get
            If _ValSur Then
                Dim Results As New List(Of Point3d)
                Dim LocNor As Double
                Dim LocEas As Double
                Dim NorInd As UInt32
                Dim EasInd As UInt32

                ' The step also applies to rows, so thinning is the same in both directions. The
                ' last row is included only when (NumRow - 1) is a multiple of the step.
                For NorInd = 0 To Me._NumRow - 1 Step StpVal
                    LocNor = Me._MinNor + NorInd * Me._CelHgt
                    For EasInd = 0 To Me._NumCol - 1 Step StpVal
                        ' The east coordinate is computed only for nodes that will be kept.
                        If Me._ElvDat(NorInd, EasInd) <> _NulVal Then
                            LocEas = Me._MinEas + EasInd * Me._CelWid
                            Results.Add(New Point3d(LocEas, LocNor,
                                                    Me._ElvDat(NorInd, EasInd)))
                        End If
                    Next EasInd
                Next NorInd

                Return Results
            Else

                Return New List(Of Point3d)
            End If

        End Get
    End Property
    Public Property ProjectCode As String
        Get
            Return _PrjCod
        End Get
        Set(value As String)
            _PrjCod = value
        End Set
    End Property
    ''' <summary>
    ''' Allocates a new NumRow x NumCol array and fills every cell with SetVal. RowCount and
    ''' ColumnCount must be set first. The old array is dropped, although a caller that fetched it
    ''' through Elevations still holds it.
    ''' </summary>
    Public Sub ResetElevData(SetVal As Double)
        Dim NorInd As Int32
        Dim EasInd As Int32

        ' A zero count gives an upper bound of -1, which is an empty dimension.
        Me._ElvDat = New Double(Me._NumRow - 1, Me._NumCol - 1) {}
        For NorInd = 0 To Me._NumRow - 1
            For EasInd = 0 To Me._NumCol - 1
                Me._ElvDat(NorInd, EasInd) = SetVal
            Next
        Next

    End Sub
    Public Property Rotation As Double
        Get
            Return _RotAng
        End Get
        Set(value As Double)
            _RotAng = value
        End Set
    End Property
    Public Property RowCount As Int32
        Get
            Return _NumRow
        End Get
        Set(value As Int32)
            _NumRow = value
        End Set
    End Property
    ''' <summary>
    ''' Sets only the Z values of the minimum and maximum points. The plan extents are untouched.
    ''' </summary>
    Public Sub SetElevRange(MinElv As Double, MaxElv As Double)

        _MinElv = MinElv
        _MaxElv = MaxElv

    End Sub
    ''' <summary>
    ''' Writes the non-null nodes to a raw binary file as consecutive east, north and elevation
    ''' triples, with no header. The order is row by row from south to north and west to east within
    ''' each row. An existing file is overwritten.
    ''' </summary>
    Public Sub WritePoints(FilNam As String)

        ' A grid that was never loaded produces no file at all, not even an empty one.
        If _ValSur Then
            Using DatWrt As BinaryWriter = New BinaryWriter(File.Open(FilNam, FileMode.Create))

                ' The coordinates written are node centres, from the same MinEas/MinNor plus index
                ' times cell size rule used by the Points properties.
                For NorInd As UInt32 = 0 To Me._NumRow - 1
                    Dim LocNor As Double = Me._MinNor + NorInd * Me._CelHgt

                    For EasInd As UInt32 = 0 To Me._NumCol - 1
                        If Me._ElvDat(NorInd, EasInd) <> _NulVal Then
                            Dim LocEas As Double = Me._MinEas + EasInd * Me._CelWid
                            ' Each of the three values goes through the same GenBinary writer with
                            ' the same trailing argument, so the reader must expect the same
                            ' encoding for all three.
                            GenBinary.WriteDouble(DatWrt, LocEas, 1)
                            GenBinary.WriteDouble(DatWrt, LocNor, 1)
                            GenBinary.WriteDouble(DatWrt, Me._ElvDat(NorInd, EasInd), 1)
                        End If
                    Next

                Next
                DatWrt.Close()
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Writes the grid in the format its extension names (the exportable formats of
    ''' GridSupport.GrdFiltDict that this class reads back, plus CSV and DXF points). FilOpt is
    ''' GridSupport.GrdOutputOption: 1 (Carlson) is not written. Returns True if the file was written.
    ''' MinPoint and MaxPoint are cell centres, as Import leaves them; row 0 is the south row.
    ''' </summary>
    Public Function Export(FilNam As String, Optional FilOpt As Integer = 0) As Boolean

        ' Export does not check IsValid. A grid sized through RowCount and ColumnCount and filled
        ' by ResetElevData can be exported without ever being imported.
        If _ElvDat Is Nothing OrElse _NumRow < 1 OrElse _NumCol < 1 Then Return False

        ' Switching to a fixed culture keeps "." as the decimal separator in every number written
        ' through ToString and string concatenation. The Finally block below restores the caller's
        ' culture even when a writer throws.
        Dim CulInf As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        Dim RetBol As Boolean = True
        ' Text without a byte-order mark, as Import's line readers (LineInput) expect.
        Dim TxtEnc As New System.Text.UTF8Encoding(False)

        Try
            ' Converts the south-west node centre back to the outer cell corner, the inverse of
            ' the half-cell shift in Import. For example, MinEas 100.5 with CelWid 1 gives a
            ' corner of 100.
            Dim CorEas As Double = _MinEas - (_CelWid * 0.5)
            Dim CorNor As Double = _MinNor - (_CelHgt * 0.5)
            ' Collects the elevation range of the non-null cells only. The stored _MinElv/_MaxElv
            ' are not used, so the header always matches the array being written.
            Dim ValMin As Double = Double.MaxValue
            Dim ValMax As Double = Double.MinValue
            For RowInd As Int32 = 0 To _NumRow - 1
                For ColInd As Int32 = 0 To _NumCol - 1
                    If _ElvDat(RowInd, ColInd) <> _NulVal Then
                        ValMin = Math.Min(ValMin, _ElvDat(RowInd, ColInd))
                        ValMax = Math.Max(ValMax, _ElvDat(RowInd, ColInd))
                    End If
                Next
            Next
            ' A grid in which every cell is null gets a range of 0 to 0 rather than the sentinel
            ' pair.
            If ValMin > ValMax Then ValMin = 0 : ValMax = 0

            ' Extension matching ignores case, so ".asc" and ".ASC" take the same branch.
            Select Case Path.GetExtension(FilNam).ToUpper

                ' Text raster with a six-line header. Rows are written from north to south, the
                ' order in which Import's ASC branch fills them.
                Case ".ASC"
                    Using OutFil As New StreamWriter(FilNam, False, TxtEnc)
                        OutFil.WriteLine("ncols " & _NumCol)
                        OutFil.WriteLine("nrows " & _NumRow)
                        ' The "R" format round-trips a Double, so reimporting gives back the same
                        ' bits.
                        OutFil.WriteLine("xllcorner " & CorEas.ToString("R"))
                        OutFil.WriteLine("yllcorner " & CorNor.ToString("R"))
                        ' Only the width goes out as cellsize. Import sets both spacings from this
                        ' one value.
                        OutFil.WriteLine("cellsize " & _CelWid.ToString("R"))
                        OutFil.WriteLine("NODATA_value " & _NulVal.ToString("R"))
                        ' Row NumRow-1, the northern row, is written first.
                        For RowInd As Int32 = _NumRow - 1 To 0 Step -1
                            Dim RowVal As New List(Of String)
                            For ColInd As Int32 = 0 To _NumCol - 1
                                RowVal.Add(_ElvDat(RowInd, ColInd).ToString("R"))
                            Next
                            OutFil.WriteLine(String.Join(" ", RowVal))
                        Next
                    End Using

                ' One node per line as x,y,z at its centre position. Null nodes are skipped and
                ' rows run south to north.
                Case ".CSV"
                    Using OutFil As New StreamWriter(FilNam, False, TxtEnc)
                        For RowInd As Int32 = 0 To _NumRow - 1
                            For ColInd As Int32 = 0 To _NumCol - 1
                                If _ElvDat(RowInd, ColInd) <> _NulVal Then
                                    ' GridNodePnt applies the same MinEas/MinNor plus index times
                                    ' cell rule as the rest of the class.
                                    Dim CurPnt As Point3d = GridNodePnt(RowInd, ColInd)
                                    OutFil.WriteLine(String.Format("{0},{1},{2}", CurPnt.X, CurPnt.Y, CurPnt.Z))
                                End If
                            Next
                        Next
                    End Using

                ' Minimal DXF holding only an ENTITIES section. Each non-null node becomes a POINT
                ' on layer 0, with its coordinates under group codes 10, 20 and 30.
                Case ".DXF"
                    Using OutFil As New StreamWriter(FilNam, False, TxtEnc)
                        ' Each group code and its value sit on their own lines, as DXF requires,
                        ' so every WriteLine emits several lines joined with CrLf.
                        OutFil.WriteLine("  0" & vbCrLf & "SECTION" & vbCrLf & "  2" & vbCrLf & "ENTITIES")
                        For RowInd As Int32 = 0 To _NumRow - 1
                            For ColInd As Int32 = 0 To _NumCol - 1
                                If _ElvDat(RowInd, ColInd) <> _NulVal Then
                                    Dim CurPnt As Point3d = GridNodePnt(RowInd, ColInd)
                                    ' Coordinates are concatenated with &, which formats them in
                                    ' the en-US culture set above.
                                    OutFil.WriteLine("  0" & vbCrLf & "POINT" & vbCrLf & "  8" & vbCrLf & "0")
                                    OutFil.WriteLine(" 10" & vbCrLf & CurPnt.X & vbCrLf & " 20" & vbCrLf & CurPnt.Y & vbCrLf & " 30" & vbCrLf & CurPnt.Z)
                                End If
                            Next
                        Next
                        OutFil.WriteLine("  0" & vbCrLf & "ENDSEC" & vbCrLf & "  0" & vbCrLf & "EOF")
                    End Using

                ' Raw float raster. The header goes to a companion .hdr file with the same base
                ' name, and the values go to the named file.
                Case ".FLT"
                    ' Same keys as the ASC header, plus a byte order line. Import's FLT branch
                    ' reads byteorder to decide whether to swap bytes.
                    Using OutFil As New StreamWriter(Path.ChangeExtension(FilNam, ".hdr"), False, TxtEnc)
                        OutFil.WriteLine("ncols " & _NumCol)
                        OutFil.WriteLine("nrows " & _NumRow)
                        OutFil.WriteLine("xllcorner " & CorEas.ToString("R"))
                        OutFil.WriteLine("yllcorner " & CorNor.ToString("R"))
                        OutFil.WriteLine("cellsize " & _CelWid.ToString("R"))
                        OutFil.WriteLine("NODATA_value " & _NulVal.ToString("R"))
                        ' BinaryWriter writes little-endian, which is what LSBFIRST declares.
                        OutFil.WriteLine("byteorder LSBFIRST")
                    End Using
                    Using OutFil As New BinaryWriter(File.Open(FilNam, FileMode.Create))
                        ' Rows are written north first, as in the ASC export, and every cell is
                        ' included, the null value among them.
                        For RowInd As Int32 = _NumRow - 1 To 0 Step -1
                            For ColInd As Int32 = 0 To _NumCol - 1
                                ' Elevations are narrowed to Single. Values that need more than
                                ' single precision come back rounded on reimport.
                                OutFil.Write(CSng(_ElvDat(RowInd, ColInd)))
                            Next
                        Next
                    End Using

                Case ".GRD"
                    ' Option 1 is refused: RetBol turns False, and the failure is echoed below
                    ' when EchoOutput is on.
                    If FilOpt = 1 Then
                        RetBol = False
                    Else
                        ' Surfer ASCII grid; blanks lie outside the Z range, as Import reads them.
                        Using OutFil As New StreamWriter(FilNam, False, TxtEnc)
                            OutFil.WriteLine("DSAA")
                            ' The header lists the column count before the row count.
                            OutFil.WriteLine(_NumCol & " " & _NumRow)
                            ' The X range runs from the corner value to the last node, corner +
                            ' CelWid * (NumCol - 1). Import divides the range by (NumCol - 1) and
                            ' shifts by half a cell. For example, CorEas 100, CelWid 2 and 4
                            ' columns give 100 to 106, which reimports as cell 2 with MinEas 101,
                            ' the original centre.
                            OutFil.WriteLine(CorEas.ToString("R") & " " & (CorEas + _CelWid * (_NumCol - 1)).ToString("R"))
                            OutFil.WriteLine(CorNor.ToString("R") & " " & (CorNor + _CelHgt * (_NumRow - 1)).ToString("R"))
                            ' The Z range comes from the non-null cells. Import nulls any value
                            ' outside this range, so it must bracket every real elevation.
                            OutFil.WriteLine(ValMin.ToString("R") & " " & ValMax.ToString("R"))
                            ' Rows go out south first, matching Import, which fills row index 0
                            ' from the first data row.
                            For RowInd As Int32 = 0 To _NumRow - 1
                                Dim RowVal As New List(Of String)
                                For ColInd As Int32 = 0 To _NumCol - 1
                                    ' Null cells become a fixed large literal above any real ZMax,
                                    ' so the range test in Import turns them back into the null
                                    ' value.
                                    RowVal.Add(IIf(_ElvDat(RowInd, ColInd) = _NulVal, "1.70141e+38", _ElvDat(RowInd, ColInd).ToString("R")))
                                Next
                                OutFil.WriteLine(String.Join(" ", RowVal))
                            Next
                        End Using
                    End If

                ' Keyword lines, each followed by its value on the next line, then the grid after
                ' #GRID.
                Case ".GXF"
                    Using OutFil As New StreamWriter(FilNam, False, TxtEnc)
                        OutFil.WriteLine("#TITLE" & vbCrLf & _DesStr)
                        OutFil.WriteLine("#POINTS" & vbCrLf & _NumCol)
                        OutFil.WriteLine("#ROWS" & vbCrLf & _NumRow)
                        ' Import's GXF branch reads PTSEPARATION as the cell width and
                        ' RWSEPARATION as the cell height.
                        OutFil.WriteLine("#PTSEPARATION" & vbCrLf & _CelWid.ToString("R"))
                        OutFil.WriteLine("#RWSEPARATION" & vbCrLf & _CelHgt.ToString("R"))
                        ' The origin is the outer corner. Import adds half a cell to it.
                        OutFil.WriteLine("#XORIGIN" & vbCrLf & CorEas.ToString("R"))
                        OutFil.WriteLine("#YORIGIN" & vbCrLf & CorNor.ToString("R"))
                        OutFil.WriteLine("#ROTATION" & vbCrLf & _RotAng.ToString("R"))
                        OutFil.WriteLine("#DUMMY" & vbCrLf & _NulVal.ToString("R"))
                        OutFil.WriteLine("#ZMINIMUM" & vbCrLf & ValMin.ToString("R"))
                        OutFil.WriteLine("#ZMAXIMUM" & vbCrLf & ValMax.ToString("R"))
                        OutFil.WriteLine("#GRID")
                        ' Rows go out south first, one full row per line. Import's GXF reader
                        ' moves to the next row only when a row's count is reached exactly, so a
                        ' line must not run across a row boundary.
                        For RowInd As Int32 = 0 To _NumRow - 1
                            Dim RowVal As New List(Of String)
                            For ColInd As Int32 = 0 To _NumCol - 1
                                RowVal.Add(_ElvDat(RowInd, ColInd).ToString("R"))
                            Next
                            ' Every row but the last ends with CrLf, so the file ends directly
                            ' after the last value.
                            OutFil.Write(String.Join(" ", RowVal) & IIf(RowInd < _NumRow - 1, vbCrLf, ""))
                        Next
                    End Using

                Case ".MSG"
                    ' The header and the array go out with FilePut, as Import reads them with FileGet.
                    Dim HedVal As New GridSupport.GridHeader
                    HedVal.HdrStr = GridSupport.GrdIds
                    HedVal.HdrVer = 1
                    HedVal.DesStr = _DesStr
                    ' Val reads only a leading number, so a code such as "ABC" is stored as 0.
                    HedVal.PrjCod = CInt(Val(_PrjCod))
                    HedVal.CreNam = _CreNam
                    HedVal.DatTim = _DatTim
                    HedVal.EasMin = _MinEas
                    HedVal.NorMin = _MinNor
                    HedVal.EasMax = _MaxEas
                    HedVal.NorMax = _MaxNor
                    HedVal.ElvMin = ValMin
                    HedVal.ElvMax = ValMax
                    HedVal.NumRow = _NumRow
                    HedVal.NumCol = _NumCol
                    HedVal.CelWid = _CelWid
                    HedVal.CelHgt = _CelHgt
                    HedVal.Rotate = _RotAng
                    HedVal.NulVal = _NulVal
                    ' Binary mode opens an existing file without truncating it. Deleting first
                    ' keeps a longer old file from leaving its trailing bytes behind the new data.
                    If File.Exists(FilNam) Then File.Delete(FilNam)
                    ' FreeFile supplies an unused file number, so this handle does not clash with
                    ' other legacy file numbers that are open.
                    Dim FilCnt As Int32 = FreeFile()
                    FileOpen(FilCnt, FilNam, Microsoft.VisualBasic.OpenMode.Binary)
                    FilePut(FilCnt, HedVal)
                    ' The whole array is written after the header. Import reads it back into an
                    ' array it has already dimensioned from the header's row and column counts.
                    FilePut(FilCnt, _ElvDat)
                    FileClose(FilCnt)

                ' Unknown extensions are reported as not written.
                Case Else
                    RetBol = False

            End Select

        Catch ex As Exception
            ' Any exception from the writers makes the result False instead of reaching the
            ' caller. A partly written file can remain on disk.
            RetBol = False
        Finally
            ' Restores the culture captured on entry on every path out of the Try block.
            System.Threading.Thread.CurrentThread.CurrentCulture = CulInf
        End Try

        ' A failure is echoed only when EchoOutput is on, and the method still returns False
        ' either way.
        If Not RetBol AndAlso _EchRes Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Grid Format Not Written: " & Path.GetFileName(FilNam), True)
        End If
        Return RetBol

    End Function

    ''' <summary>
    ''' Reads a grid file, choosing the format by extension. Each branch sets the header fields,
    ''' turns the file's extents into node centres, fills _ElvDat unless HdrOnl is True, and sets
    ''' IsValid. A common pass at the end fills in any elevation range the format did not supply.
    ''' </summary>
    Public Sub Import(FilNam As String, Optional HdrOnl As Boolean = False)

        Dim CulInf As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

        Select Case Path.GetExtension(FilNam).ToUpper

            ' Multi-file raster. Whichever .adf file is named, the header, bounds, statistics and
            ' tile index are read from fixed file names in the same directory.
            Case ".ADF"
                Dim ProExt As String = ""
                ' The directory is joined with a backslash, so the companion files are looked up
                ' beside the chosen file.
                Dim CalPth As String = Path.GetDirectoryName(FilNam) & "\"
                Dim BndFil As String = CalPth & "dblbnd.adf"
                Dim HdrFil As String = CalPth & "hdr.adf"
                Dim IdxFil As String = CalPth & "w001001x.adf"
                Dim StaFil As String = CalPth & "sta.adf"

                ' Each failed check overwrites ProExt. When several files are missing, the message
                ' names the one checked last.
                If Not File.Exists(BndFil) Then ProExt = "Boundary File Not Found!"
                If Not File.Exists(HdrFil) Then ProExt = "Header Data File Not Found!"
                If Not File.Exists(IdxFil) Then ProExt = "Tile Index File Not Found!"
                If Not File.Exists(StaFil) Then ProExt = "Statistics File Not Found!"

                If GenStrings.IsInvalid(ProExt) Then

                    Me._PrjCod = Project.FindProjection(FilNam)

                    Dim DtpTyp As Int32
                    Dim HorTil As Int32
                    Dim VerTil As Int32
                    Dim TilCol As Int32
                    Dim TilRow As Int32

                    ' Header values are read at fixed offsets, one after another. Each Seek skips
                    ' relative to the current position, so changing any read or skip shifts every
                    ' value read after it.
                    Using DatRea As New BinaryReader(File.Open(HdrFil, FileMode.Open, FileAccess.Read))
                        Dim FilIdn As String = New String(DatRea.ReadChars(8))
                        DatRea.BaseStream.Seek(8, SeekOrigin.Current)
                        DtpTyp = GenBinary.ReadInt32(DatRea, True)
                        DatRea.BaseStream.Seek(236, SeekOrigin.Current)
                        ' The cell sizes come from this header. Both dimensions below are derived
                        ' from them.
                        _CelWid = GenBinary.ReadDouble(DatRea, True)
                        _CelHgt = GenBinary.ReadDouble(DatRea, True)
                        DatRea.BaseStream.Seek(16, SeekOrigin.Current)
                        HorTil = GenBinary.ReadInt32(DatRea, True)
                        VerTil = GenBinary.ReadInt32(DatRea, True)
                        TilCol = GenBinary.ReadInt32(DatRea, True)
                        DatRea.BaseStream.Seek(4, SeekOrigin.Current)
                        TilRow = GenBinary.ReadInt32(DatRea, True)
                        DatRea.Close()
                    End Using

                    ' The bounds file gives the outer corners of the raster.
                    Using DatRea As New BinaryReader(File.Open(BndFil, FileMode.Open, FileAccess.Read))
                        _MinEas = GenBinary.ReadDouble(DatRea, True)
                        _MinNor = GenBinary.ReadDouble(DatRea, True)
                        _MaxEas = GenBinary.ReadDouble(DatRea, True)
                        _MaxNor = GenBinary.ReadDouble(DatRea, True)
                        DatRea.Close()
                    End Using

                    ' The counts come from dividing the extent by the cell size. CInt rounds to
                    ' the nearest integer, so a range of 1000 with cells of 30 gives 33 columns.
                    _NumCol = CInt((_MaxEas - _MinEas) / _CelWid)
                    _NumRow = CInt((_MaxNor - _MinNor) / _CelHgt)

                    ' The statistics file supplies the minimum and maximum elevations. Cells
                    ' outside this range are nulled after reading.
                    Using DatRea As New BinaryReader(File.Open(StaFil, FileMode.Open, FileAccess.Read))
                        _MinElv = GenBinary.ReadDouble(DatRea, True)
                        _MaxElv = GenBinary.ReadDouble(DatRea, True)
                        DatRea.Close()
                    End Using

                    ' Moves all four bounds north and east by half a cell. This puts the minimum
                    ' on the first node's centre and keeps every index calculation as MinEas + col
                    ' * CelWid.
                    Me._MinNor += (Me._CelHgt * 0.5)
                    Me._MaxNor += (Me._CelHgt * 0.5)
                    Me._MinEas += (Me._CelWid * 0.5)
                    Me._MaxEas += (Me._CelWid * 0.5)

                    ' With HdrOnl set, only the header fields are filled. IsValid stays False in
                    ' this branch.
                    If Not HdrOnl Then

                        ' Integer Data Type
                        If DtpTyp = 2 Then

                            ' Starts from an all-null grid, so cells that no tile covers stay
                            ' null.
                            Call Me.ResetElevData(Me._NulVal)
                            ' Maps each tile's offset to its length, skipping zero-length entries.
                            ' Both numbers are doubled, and the offset is then used as a byte
                            ' position in the data file. A repeated offset would make Add throw.
                            Dim PntLst As New Dictionary(Of Int32, Int32)
                            Using DatRea As New BinaryReader(File.Open(IdxFil, FileMode.Open, FileAccess.Read))

                                Dim FilIdn As String = New String(DatRea.ReadChars(8))
                                DatRea.BaseStream.Seek(16, SeekOrigin.Current)
                                Dim TotDat As Int32 = GenBinary.ReadInt32(DatRea, True)
                                DatRea.BaseStream.Seek(72, SeekOrigin.Current)

                                ' The index holds pairs of Int32 values up to the end of the file.
                                Do While (DatRea.BaseStream.Position < DatRea.BaseStream.Length)
                                    Dim DatRow As Int32 = GenBinary.ReadInt32(DatRea, True)
                                    Dim DatLen As Int32 = GenBinary.ReadInt32(DatRea, True)
                                    If DatLen > 0 Then PntLst.Add(DatRow * 2, DatLen * 2)
                                Loop

                                DatRea.Close()
                            End Using

                            ' Lists the tile offsets in the order the dictionary enumerates them.
                            ' RowCnt walks through this list one tile at a time.
                            Dim OfsLst As New List(Of Int32)
                            For Each DicItm In PntLst
                                OfsLst.Add(DicItm.Key)
                            Next

                            ' The data file is the .adf file that was opened. Its header is read
                            ' past in the same layout as the index file's header.
                            Using DatRea As New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
                                DatRea.BaseStream.Seek(0, SeekOrigin.Begin)

                                Dim FilIdn As String = New String(DatRea.ReadChars(8))
                                DatRea.BaseStream.Seek(16, SeekOrigin.Current)
                                Dim TotDat As Int32 = GenBinary.ReadInt32(DatRea, True)
                                DatRea.BaseStream.Seek(72, SeekOrigin.Current)

                                Dim RowCnt As Int32 = 0
                                ' Tiles per band of tiles: 1 when a single tile spans all columns,
                                ' otherwise NumCol \ TilCol + 1. For example, 1000 columns with
                                ' tiles 256 wide gives 3 + 1 = 4.
                                Dim RowSkp As Int32 = CInt(IIf(Me._NumCol = TilCol, 1, Me._NumCol \ TilCol + 1))
                                ' Number of tile bands, from the tile count divided by the tiles
                                ' per band. It also sets the progress range.
                                Dim BlkTot As Int32 = PntLst.Count \ RowSkp
                                Dim FilVal As Single = 0

                                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Extracting: ", BlkTot)

                                Dim BlkInd As Int32
                                For BlkInd = 0 To BlkTot - 1
                                    ' First grid row covered by this band, counted from the
                                    ' northern edge.
                                    Dim RowOC As Int32 = BlkInd * TilRow
                                    Dim TilInd As Int32

                                    For TilInd = 0 To RowSkp - 1
                                        ' First grid column covered by this tile within the band.
                                        Dim ColOC As Int32 = TilInd * TilCol
                                        ' Each tile is found through its offset rather than by
                                        ' reading on. The 2 skips bytes at the start of the tile
                                        ' record.
                                        DatRea.BaseStream.Seek(OfsLst(RowCnt) + 2, SeekOrigin.Begin)

                                        Dim RowUse As Int32
                                        Dim ColUse As Int32
                                        For RowUse = 0 To TilRow - 1
                                            Dim LocRow As Int32 = RowOC + RowUse
                                            If LocRow < Me._NumRow Then
                                                For ColUse = 0 To TilCol - 1
                                                    Dim LocCol As Int32 = ColOC + ColUse
                                                    ' Four bytes are reversed before conversion, because
                                                    ' the file stores big-endian floats and BitConverter
                                                    ' reads in machine order.
                                                    Dim BytAry() As Byte = DatRea.ReadBytes(4)
                                                    Array.Reverse(BytAry)
                                                    FilVal = BitConverter.ToSingle(BytAry, 0)
                                                    ' Columns past the grid edge are still read so that
                                                    ' the stream moves on to the next row of the tile,
                                                    ' but they are not stored.
                                                    If LocCol < Me._NumCol Then
                                                        ' Tile rows count from the north while row 0 of the
                                                        ' grid is south, so row LocRow is stored at NumRow -
                                                        ' LocRow - 1.
                                                        Me._ElvDat(Me._NumRow - LocRow - 1, LocCol) = FilVal

                                                    End If
                                                Next
                                            End If
                                        Next

                                        ' Moves on to the next tile offset after each tile, across
                                        ' the bands.
                                        RowCnt += 1
                                    Next

                                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                Next

                                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                                DatRea.Close()
                            End Using

                            Dim RowInd As Int32
                            Dim ColInd As Int32
                            Dim CurVal As Double

                            ' Any value outside the statistics range, including fill values the
                            ' tiles may contain, becomes null.
                            For RowInd = 0 To Me._NumRow - 1
                                For ColInd = 0 To Me._NumCol - 1
                                    CurVal = Me._ElvDat(RowInd, ColInd)
                                    If CurVal < _MinElv OrElse CurVal > _MaxElv Then Me._ElvDat(RowInd, ColInd) = Me._NulVal
                                Next
                            Next

                            _ValSur = True

                        Else

                            SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                                    "DS> Unsupported Integer File Format !!!", True)

                        End If

                    End If

                Else

                    SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                            "DS> Error: " & ProExt, True)

                End If

            ' Text raster with a six-line header. The keys may appear in any order and in any
            ' letter case.
            Case ".ASC"
                Using SurRea As New StreamReader(FilNam)

                    Dim CenEas As Double = 0
                    Dim CenNor As Double = 0

                    ' Exactly six header lines are read. A file with more header keys would have
                    ' its extra keys taken as the first data row.
                    For HedCnt As Int32 = 1 To 6
                        ' Commas are turned into points, so values written with a decimal comma
                        ' parse under the en-US culture.
                        Dim CurLin As String = GenStrings.StripDouble(SurRea.ReadLine.Trim).Replace(",", ".")
                        Dim HedVal As New List(Of String)(CurLin.Split(New Char() {" "c}))
                        Dim CurVar As String = HedVal(0).ToLower

                        Select Case CurVar

                            Case "ncols"
                                _NumCol = GenStrings.ToInteger(HedVal(1))

                            Case "nrows"
                                _NumRow = GenStrings.ToInteger(HedVal(1))

                            Case "xllcenter"
                                CenEas = GenStrings.ToDouble(HedVal(1))

                            Case "yllcenter"
                                CenNor = GenStrings.ToDouble(HedVal(1))

                            Case "xllcorner"
                                _MinEas = GenStrings.ToDouble(HedVal(1))

                            Case "yllcorner"
                                _MinNor = GenStrings.ToDouble(HedVal(1))

                            Case "cellsize"
                                _CelWid = GenStrings.ToDouble(HedVal(1))
                                _CelHgt = GenStrings.ToDouble(HedVal(1))

                            Case "nodata_value"
                                NullValue = GenStrings.ToDouble(HedVal(1))

                        End Select

                    Next

                    ' When the header gives centre keys and both are nonzero, the corner is
                    ' recomputed as centre minus half a cell. The half-cell shift below then puts
                    ' MinEas back on that centre.
                    If CenEas <> 0 And CenNor <> 0 Then _MinEas = CenEas - (_CelWid / 2)
                    If CenEas <> 0 And CenNor <> 0 Then _MinNor = CenNor - (_CelHgt / 2)

                    ' Maximum node from the corner: corner + cell * (n - 1). With the shift below,
                    ' xllcorner 100, cellsize 10 and ncols 5 end as MinEas 105 and MaxEas 145.
                    _MaxNor = _MinNor + (_CelHgt * (_NumRow - 1))
                    _MaxEas = _MinEas + (_CelWid * (_NumCol - 1))

                    _MinNor += (_CelHgt * 0.5)
                    _MaxNor += (_CelHgt * 0.5)
                    _MinEas += (_CelWid * 0.5)
                    _MaxEas += (_CelWid * 0.5)

                    If Not HdrOnl Then

                        Dim DatLin As String = ""
                        Dim ElvVal As New List(Of String)
                        ' The array is allocated only after the header is known. A header-only
                        ' import leaves the previous array in place.
                        ReDim _ElvDat(_NumRow - 1, _NumCol - 1)

                        ' The first data row is the northern row, so it fills the highest index.
                        ' Each line must hold at least NumCol values.
                        For RowCnt As Int32 = _NumRow - 1 To 0 Step -1
                            DatLin = GenStrings.StripDouble(SurRea.ReadLine.Trim).Replace(",", ".")
                            ElvVal = New List(Of String)(DatLin.Split(New Char() {" "c}))
                            For ColCnt As Int32 = 0 To _NumCol - 1
                                _ElvDat(RowCnt, ColCnt) = GenStrings.ToDouble(ElvVal(ColCnt))
                            Next
                        Next
                    End If
                    SurRea.Close()
                    ' IsValid turns True after a header-only read as well.
                    _ValSur = True

                End Using

            ' Binary terrain file with a little-endian header. It is read with BinaryReader, which
            ' is little-endian.
            Case ".BT"

                Using InpFil As BinaryReader = New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))

                    Dim TagCnt As Int32 = 0
                    Dim InpScl As Single = 1

                    ' Seven tag characters followed by a three-character version string. The
                    ' version decides which optional header fields exist.
                    Dim TagVal As String = New String(InpFil.ReadChars(7))
                    Dim BinVer As String = New String(InpFil.ReadChars(3))

                    ' Files with another tag leave every header field unchanged.
                    If TagVal = "binterr" Then

                        _NumCol = InpFil.ReadInt32
                        _NumRow = InpFil.ReadInt32

                        ' Byte count and sign flag together select the sample type in the read
                        ' loop below.
                        Dim ByteCnt As Int16 = InpFil.ReadInt16
                        Dim SgnBit As Int16 = InpFil.ReadInt16
                        Dim HorUni As Int16 = InpFil.ReadInt16
                        Dim UtmZon As Int16 = InpFil.ReadInt16
                        Dim ProCom As Int16 = InpFil.ReadInt16
                        ' The file gives the extremes of the node positions, not the cell edges.
                        _MinEas = InpFil.ReadDouble
                        _MaxEas = InpFil.ReadDouble
                        _MinNor = InpFil.ReadDouble
                        _MaxNor = InpFil.ReadDouble
                        _MinElv = Double.MaxValue
                        _MaxElv = Double.MinValue

                        ' The version string is compared as a number. Later versions add a tag
                        ' count and then a vertical scale, which defaults to 1 when absent.
                        If GenStrings.ToSingle(BinVer) > 1.1 Then TagCnt = InpFil.ReadInt16
                        If GenStrings.ToSingle(BinVer) > 1.2 Then InpScl = InpFil.ReadSingle

                        ' The spacing is the extent divided by (n - 1), because the bounds are the
                        ' first and last nodes.
                        _CelWid = (_MaxEas - _MinEas) / (_NumCol - 1)
                        _CelHgt = (_MaxNor - _MinNor) / (_NumRow - 1)

                        ' The half-cell shift is applied as in the other branches, so the bounds
                        ' end half a cell past the nodes given in the file.
                        _MinNor += (_CelHgt * 0.5)
                        _MaxNor += (_CelHgt * 0.5)
                        _MinEas += (_CelWid * 0.5)
                        _MaxEas += (_CelWid * 0.5)

                        If Not HdrOnl Then

                            Dim ElvVal As Double = 0

                            ' Samples start at byte 256, whatever the header length.
                            InpFil.BaseStream.Seek(256, SeekOrigin.Begin)
                            ReDim _ElvDat(_NumRow - 1, _NumCol - 1)

                            Dim ColCnt As UInt32
                            Dim RowCnt As UInt32
                            ' Samples are stored column by column, each column from south to
                            ' north, so the column is the outer loop.
                            For ColCnt = 0 To _NumCol - 1
                                For RowCnt = 0 To _NumRow - 1
                                    ' Only 4-byte floats and 2-byte signed integers are decoded.
                                    ' Each value is multiplied by the scale.
                                    If SgnBit = 1 And ByteCnt = 4 Then
                                        ElvVal = InpFil.ReadSingle * InpScl
                                    ElseIf SgnBit = 0 And ByteCnt = 2 Then
                                        ElvVal = InpFil.ReadInt16 * InpScl
                                    End If
                                    Me._ElvDat(RowCnt, ColCnt) = ElvVal
                                    ' The elevation range comes from every sample read, null fills
                                    ' included.
                                    _MinElv = Math.Min(ElvVal, _MinElv)
                                    _MaxElv = Math.Max(ElvVal, _MaxElv)
                                Next
                            Next
                        End If

                        ' The null value is fixed after reading, so the range computed above may
                        ' include it.
                        _NulVal = -32768
                        _PrjCod = IIf(ProCom > 100, ProCom.ToString, "")
                        ' Choose maps the codes 1 to 4 onto the names and returns Nothing for any
                        ' other code.
                        _DesStr = "Horz Units: " & Choose(HorUni, "Degrees", "Meters", "International Feet", "US Survey Feet")

                    End If
                    InpFil.Close()
                End Using

                _ValSur = True

            ' Elevation matrix read with the legacy VB file functions on fixed file number 1. Any
            ' other code holding number 1 open at the same time would clash.
            Case ".DT0", ".DT1"

                ' Binary mode. InputString reads characters from the current position.
                FileOpen(1, FilNam, Microsoft.VisualBasic.OpenMode.Binary)
                Dim TagVal As String = InputString(1, 3)
                If TagVal = "UHL" Then
                    ' Seek positions are 1-based, so this goes back to the start after the tag
                    ' check.
                    Call Seek(1, 1)
                    TagVal = InputString(1, 80)
                    TagVal = InputString(1, 648)
                    ' Origin fields are cut from fixed columns of the second record. EasVal's text
                    ' becomes _MinNor, with two-digit degrees, and NorVal's becomes _MinEas, with
                    ' three-digit degrees.
                    Dim EasVal As String = Mid(TagVal, 186, 9)
                    Dim NorVal As String = Mid(TagVal, 195, 10)

                    ' Degrees, minutes and seconds are rebuilt as a symbol-delimited string and
                    ' converted to decimal degrees.
                    _MinNor = GenConvert.Dms2DD(Mid(EasVal, 1, 2) & "°" & Mid(EasVal, 3, 2) & "'" & Mid(EasVal, 5, 2) & Chr(34))
                    _MinEas = GenConvert.Dms2DD(Mid(NorVal, 1, 3) & "°" & Mid(NorVal, 4, 2) & "'" & Mid(NorVal, 6, 2) & Chr(34))

                    ' A trailing W or S makes the value negative.
                    If Right(UCase(NorVal), 1) = "W" Then _MinEas = -_MinEas
                    If Right(UCase(EasVal), 1) = "S" Then _MinNor = -_MinNor

                    ' Row and column counts come from fixed four-character fields of the same
                    ' record.
                    _NumRow = CType(Mid(TagVal, 282, 4), Int32)
                    _NumCol = CType(Mid(TagVal, 286, 4), Int32)

                    ' Skips the next 2700 characters before the first column record.
                    TagVal = InputString(1, 2700)
                    Select Case Path.GetExtension(FilNam).ToUpper

                        ' Spacing is in degrees: a spacing in arc seconds divided by 3600.
                        Case ".DT0"
                            _CelWid = 30 / 3600
                            _CelHgt = 30 / 3600

                        Case ".DT1"
                            _CelWid = 3 / 3600
                            _CelHgt = 3 / 3600

                        Case ".DT2"
                            _CelWid = 1 / 3600
                            _CelHgt = 1 / 3600
                    End Select

                    ' The maximum node from the origin and the count, before the common half-cell
                    ' shift.
                    _MaxEas = _MinEas + (_CelWid * (_NumCol - 1))
                    _MaxNor = _MinNor + (_CelHgt * (_NumRow - 1))

                    _MinNor += (_CelHgt * 0.5)
                    _MaxNor += (_CelHgt * 0.5)
                    _MinEas += (_CelWid * 0.5)
                    _MaxEas += (_CelWid * 0.5)

                    If Not HdrOnl Then

                        ReDim _ElvDat(_NumRow - 1, _NumCol - 1)

                        Dim BlkCnt As Int16
                        Dim ElvUni As Int16

                        ' Records are stored one column at a time. Each begins with a marker byte,
                        ' and reading stops at the first column without it, leaving the rest of
                        ' the array at 0.
                        For ColInd As Int64 = 0 To _NumCol - 1

                            Dim TestVal As String = InputString(1, 1)

                            If Asc(TestVal) <> &HAA Then Exit For 'DEM DATA WOULD BE 0xAA, BREAK OUT OF LOOKING IF IT IS NOT THERE.

                            ' Characters between the marker and the two Int16 fields that are
                            ' skipped below.
                            Dim LineCnt As String = InputString(1, 3)

                            ' SKIP BLOCK COUNT & ELEVATION UNITS
                            FileGet(1, BlkCnt, -1)
                            FileGet(1, ElvUni, -1)

                            ' Each sample is read at the current position (-1) and has its bytes
                            ' swapped, because the file stores them big-endian.
                            Dim TipVal As Int16
                            For RowInd As Int64 = 1 To _NumRow
                                FileGet(1, TipVal, -1)
                                ' The first sample of a column goes to row 0, the southern end.
                                TipVal = GenConvert.EndianInt32(TipVal)
                                _ElvDat(RowInd - 1, ColInd) = TipVal
                            Next
                            ' Trailing characters after each column's samples, read past before
                            ' the next marker.
                            Dim ChkSum As String = InputString(1, 4)
                        Next

                    End If
                End If
                FileClose(1)

                _ValSur = True

            Case ".E00"

                ' Text export format, read line by line with the system default encoding.
                Using InpFil As New StreamReader(FilNam, System.Text.Encoding.Default)

                    Dim RecLin As String = InpFil.ReadLine
                    ' Only files whose first six characters match this header are parsed. Any
                    ' other file falls through with nothing read, yet IsValid is still set.
                    Dim RecTyp As String = RecLin.Substring(0, 6)

                    If RecTyp = "EXP  0" Then

                        ' Scans for section markers and handles the grid and projection sections.
                        ' Other lines are passed over.
                        Do While InpFil.Peek >= 0

                            Dim BufSrt As String = InpFil.ReadLine
                            If BufSrt.StartsWith("GRD") Then
                                Dim GrdVal As String = InpFil.ReadLine
                                ' The grid header uses fixed-width fields: columns in characters 1
                                ' to 10, rows in 11 to 20, one more character, then the null
                                ' value.
                                _NumCol = GenStrings.ToInteger(GrdVal.Substring(1, 10))
                                _NumRow = GenStrings.ToInteger(GrdVal.Substring(11, 10))
                                Dim Unused1 As Int16 = GenStrings.ToInteger(GrdVal.Substring(21, 1))
                                NullValue = GenStrings.ToDouble(GrdVal.Substring(22))
                                Dim LinSpc As String = InpFil.ReadLine

                                ' Spacing and lower-left node each come as two 21-character
                                ' fields.
                                _CelWid = GenStrings.ToDouble(LinSpc.Substring(0, 21))
                                _CelHgt = GenStrings.ToDouble(LinSpc.Substring(21))

                                Dim LimLin As String = InpFil.ReadLine
                                _MinEas = GenStrings.ToDouble(LimLin.Substring(0, 21))
                                _MinNor = GenStrings.ToDouble(LimLin.Substring(21))

                                ' The following line is read past and its values are not used.
                                Dim ElvLin As String = InpFil.ReadLine
                                ' The maximum node from the minimum and the counts, before the
                                ' common half-cell shift.
                                _MaxEas = _MinEas + (_CelWid * (_NumCol - 1))
                                _MaxNor = _MinNor + (_CelHgt * (_NumRow - 1))

                                _MinNor += (_CelHgt * 0.5)
                                _MaxNor += (_CelHgt * 0.5)
                                _MinEas += (_CelWid * 0.5)
                                _MaxEas += (_CelWid * 0.5)

                                If Not HdrOnl Then

                                    ReDim _ElvDat(_NumRow - 1, _NumCol - 1)

                                    ' Every cell is nulled first. Cells that the value list does
                                    ' not reach keep the null value.
                                    For RowCnt As Int32 = 0 To _NumRow - 1
                                        For ColCnt As Int32 = 0 To _NumCol - 1
                                            _ElvDat(RowCnt, ColCnt) = _NulVal
                                        Next
                                    Next

                                    Dim EndGrd As Boolean = False
                                    ' Joins all data lines up to the end-of-grid marker into one
                                    ' string. The values are then pulled out of it by pattern
                                    ' instead of by line.
                                    Dim StrGrd As New System.Text.StringBuilder(65535)

                                    Do While InpFil.Peek >= 0

                                        Dim ElvLst As String = InpFil.ReadLine
                                        If Not ElvLst.StartsWith("EOG") Then
                                            StrGrd.Append(ElvLst).Append(" "c)
                                        Else

                                            Exit Do

                                        End If
                                    Loop

                                    Dim ElvStr As String = StrGrd.ToString.Trim
                                    ' Fixed-width fields: a negative value touches the one before it, an integer field holds a run of spaces.
                                    Dim DatVal As New List(Of String)(From ValMat As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(ElvStr, "-?[0-9.]+([Ee][+-]?[0-9]+)?") Select ValMat.Value)

                                    ' Releases the large buffers before the array is filled.
                                    StrGrd = Nothing
                                    ElvStr = Nothing

                                    Dim ElvCnt As Int32 = 0
                                    ' The first value belongs to the northern row. The regex must
                                    ' find at least NumRow * NumCol values, or DatVal indexing
                                    ' throws.
                                    For SetRow As Int32 = _NumRow - 1 To 0 Step -1
                                        For SetCol As Int32 = 0 To _NumCol - 1
                                            _ElvDat(SetRow, SetCol) = GenStrings.ToDouble(DatVal(ElvCnt))
                                            ElvCnt += 1
                                        Next SetCol
                                    Next
                                End If

                            ElseIf BufSrt.StartsWith("PRJ") Then

                                ' Collects the second token of each two-token line, skipping
                                ' tokens with a decimal point, into one space-separated string. A
                                ' line that splits into "Zone" and "33" adds "33".
                                Dim CurPrj As String = ""

                                Do While InpFil.Peek >= 0
                                    Dim CurLin As String = InpFil.ReadLine
                                    If Not CurLin.StartsWith("EOP") Then
                                        ' Lines holding only "~" are passed over.
                                        If Not CurLin.Equals("~") Then
                                            CurLin = GenStrings.StripDouble(CurLin)
                                            Dim CurVal As New List(Of String)(CurLin.Split(New Char() {" "c}))
                                            If CurVal.Count = 2 Then
                                                If Not CurVal(1).Contains(".") Then
                                                    CurPrj &= IIf(GenStrings.IsValid(CurPrj), " ", "")
                                                    CurPrj &= CurVal(1)
                                                End If
                                            End If
                                        End If
                                    Else
                                        Exit Do
                                    End If
                                Loop

                                ' The projection text is resolved to a code and also kept as the
                                ' description.
                                _PrjCod = Project.EvaluatePrjString(CurPrj)
                                _DesStr = _PrjCod

                            End If

                        Loop

                    End If
                    InpFil.Close()
                End Using

                _ValSur = True

            ' Raw float raster whose header lives in a companion .hdr file with the same base
            ' name. Without it, nothing is read.
            Case ".FLT"

                Dim HdrFil As String = Path.ChangeExtension(FilNam, ".hdr")
                If File.Exists(HdrFil) Then

                    ' Byte order defaults to little-endian when the header has no byteorder key.
                    Dim ByteOrder As String = "LSBFIRST"
                    Dim CenEas As Double = 0
                    Dim CenNor As Double = 0

                    Using InpFil As New StreamReader(HdrFil, System.Text.Encoding.Default)

                        Do While InpFil.Peek >= 0

                            ' Header keys are split on single spaces and matched in lower case.
                            ' Values are converted with CType under the en-US culture set on
                            ' entry.
                            Dim CurLin As String = GenStrings.StripDouble(InpFil.ReadLine)
                            Dim CurVal As New List(Of String)(CurLin.Split(New Char() {" "c}))
                            Dim CurVar As String = CurVal(0).ToLower

                            Select Case CurVar

                                Case "ncols"
                                    _NumCol = CType(CurVal(1), Int32)

                                Case "nrows"
                                    _NumRow = CType(CurVal(1), Int32)

                                Case "xllcenter"
                                    CenEas = CType(CurVal(1), Double)

                                Case "yllcenter"
                                    CenNor = CType(CurVal(1), Double)

                                Case "xllcorner"
                                    _MinEas = CType(CurVal(1), Double)

                                Case "yllcorner"
                                    _MinNor = CType(CurVal(1), Double)

                                Case "cellsize"
                                    _CelWid = CType(CurVal(1), Double)
                                    _CelHgt = CType(CurVal(1), Double)

                                Case "nodata_value"
                                    NullValue = CType(CurVal(1), Double)

                                Case "byteorder"
                                    ByteOrder = CurVal(1).ToUpper

                            End Select

                        Loop
                        InpFil.Close()
                    End Using

                    ' As in the ASC branch, nonzero centre keys replace the corner with centre
                    ' minus half a cell.
                    If CenEas <> 0 And CenNor <> 0 Then _MinEas = CenEas - (_CelWid / 2)
                    If CenEas <> 0 And CenNor <> 0 Then _MinNor = CenNor - (_CelHgt / 2)

                    _MaxEas = _MinEas + (_CelWid * (_NumCol - 1))
                    _MaxNor = _MinNor + (_CelHgt * (_NumRow - 1))

                    _MinNor += (_CelHgt * 0.5)
                    _MaxNor += (_CelHgt * 0.5)
                    _MinEas += (_CelWid * 0.5)
                    _MaxEas += (_CelWid * 0.5)

                    If Not HdrOnl Then

                        ' Any byte order text other than LSBFIRST makes every sample byte-swapped.
                        Dim OrdFlg As Boolean = IIf(ByteOrder = "LSBFIRST", True, False)
                        ReDim _ElvDat(_NumRow - 1, _NumCol - 1)

                        Using InpFil As New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))

                            Dim CurVal As Single
                            ' The first samples belong to the northern row, as in the ASC layout
                            ' that Export writes.
                            For RowInd As Int64 = Me._NumRow - 1 To 0 Step -1
                                For ColInd As Int64 = 0 To Me._NumCol - 1

                                    CurVal = InpFil.ReadSingle()
                                    If Not OrdFlg Then CurVal = GenConvert.EndianSingle(CurVal)
                                    ' The null test runs on the raw Single, so a null value that
                                    ' Single cannot hold exactly never matches.
                                    If CurVal = _NulVal Then
                                        _ElvDat(RowInd, ColInd) = _NulVal

                                    Else
                                        _ElvDat(RowInd, ColInd) = GenSingle.ToDouble(CurVal)

                                    End If
                                Next
                            Next
                            InpFil.Close()
                        End Using

                        _ValSur = True

                    End If

                Else

                    SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                        "DS> Companion Header File (*.HDR) Missing !!!", True)

                End If

            ' The first line decides which of several grid layouts applies.
            Case ".GRD" ' ERDAS MESH GRID

                ' Opens the file only to read its first line, then closes it again.
                FileOpen(1, FilNam, Microsoft.VisualBasic.OpenMode.Input)
                Dim FilTag As String = LineInput(1).Trim
                FileClose(1)

                ' Lines starting with "DS" choose by their first four letters, in upper case. Any
                ' other file is treated as the plain text layout handled under CSAG.
                Dim VerFlg As String = IIf(Mid(FilTag, 1, 2) = "DS",
                                           UCase(Mid(FilTag, 1, 4)), "CSAG")

                Select Case VerFlg

                    ' Text grid. The whole file is flattened into one space-separated token list
                    ' and read by position.
                    Case "DSAA"

                        Dim CprVal As String

                        ' Blank lines are skipped, and each kept line is appended with a leading
                        ' space.
                        FileOpen(1, FilNam, Microsoft.VisualBasic.OpenMode.Input)
                        Dim LinBuf As String = ""
                        Do While Not FileSystem.EOF(1)
                            CprVal = LineInput(1).Trim
                            If GenStrings.IsValid(CprVal) Then
                                CprVal = CprVal.Replace(vbLf, " ")
                                CprVal = CprVal.Replace(vbCr, " ")
                                CprVal = GenStrings.StripDouble(CprVal)
                                LinBuf &= " " & CprVal
                            End If
                        Loop
                        FileClose(1)

                        ' Token 0 is the tag, 1 and 2 the column and row counts, 3 to 8 the X, Y
                        ' and Z ranges, and the samples start at token 9.
                        Dim ParVal() As String = LinBuf.Trim.Split(" "c)

                        _MinEas = GenStrings.ToDouble(ParVal(3))
                        _MinNor = GenStrings.ToDouble(ParVal(5))
                        _MaxEas = GenStrings.ToDouble(ParVal(4))
                        _MaxNor = GenStrings.ToDouble(ParVal(6))
                        _MinElv = GenStrings.ToDouble(ParVal(7))
                        _MaxElv = GenStrings.ToDouble(ParVal(8))

                        ' CLng is narrowed back to Int32 by the assignment.
                        _NumRow = CLng(ParVal(2))
                        _NumCol = CLng(ParVal(1))

                        ' The ranges are first and last nodes, so the spacing divides by (n - 1).
                        ' For example, 100 to 106 over 4 columns gives 2.
                        _CelWid = (_MaxEas - _MinEas) / (_NumCol - 1)
                        _CelHgt = (_MaxNor - _MinNor) / (_NumRow - 1)
                        ' A fixed null value, set before reading, so out-of-range samples take it.
                        _NulVal = -32767

                        _MinNor += _CelHgt * 0.5
                        _MaxNor += _CelHgt * 0.5
                        _MinEas += _CelWid * 0.5
                        _MaxEas += _CelWid * 0.5

                        If Not HdrOnl Then

                            ' Set to 8 and incremented before each read, so the first sample read
                            ' is token 9.
                            Dim ByteCnt As Int64 = 8

                            ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
                            ' The first data row goes to row index 0, the southern row.
                            For RowCnt As Int64 = 1 To _NumRow

                                For ColCnt As Int64 = 1 To _NumCol

                                    ByteCnt += 1
                                    Dim CurVal As Double = GenStrings.ToDouble(ParVal(ByteCnt))
                                    ' Samples outside the header's Z range become null. This is
                                    ' how the blank literal written by Export comes back as the
                                    ' null value.
                                    If CurVal < _MinElv Or CurVal > _MaxElv Then
                                        _ElvDat(RowCnt - 1, ColCnt - 1) = _NulVal
                                    Else
                                        _ElvDat(RowCnt - 1, ColCnt - 1) = CurVal
                                    End If
                                Next ColCnt
                            Next RowCnt

                        End If
                        _ValSur = True

                    ' Binary grid with Int16 counts, double ranges and Single samples, read
                    ' little-endian.
                    Case "DSBB"

                        Using InpFil As BinaryReader = New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))

                            ' Reads past the four-character tag already tested.
                            Dim TagVal As String = New String(InpFil.ReadChars(4))

                            _NumCol = InpFil.ReadInt16
                            _NumRow = InpFil.ReadInt16

                            _MinEas = InpFil.ReadDouble
                            _MaxEas = InpFil.ReadDouble

                            _MinNor = InpFil.ReadDouble
                            _MaxNor = InpFil.ReadDouble

                            _MinElv = InpFil.ReadDouble
                            _MaxElv = InpFil.ReadDouble

                            ' Spacing again divides by (n - 1), because the ranges are node
                            ' positions.
                            _CelWid = (_MaxEas - _MinEas) / (_NumCol - 1)
                            _CelHgt = (_MaxNor - _MinNor) / (_NumRow - 1)

                            _MinNor += (_CelHgt * 0.5)
                            _MaxNor += (_CelHgt * 0.5)
                            _MinEas += (_CelWid * 0.5)
                            _MaxEas += (_CelWid * 0.5)

                            ' This branch keeps the current null value instead of setting one.
                            If Not HdrOnl Then

                                ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
                                Dim CurVal As Single
                                Dim RowCnt As UInt32
                                Dim ColCnt As UInt32
                                For RowCnt = 0 To _NumRow - 1
                                    For ColCnt = 0 To _NumCol - 1
                                        CurVal = InpFil.ReadSingle
                                        ' Out-of-range samples are nulled against the Z range from
                                        ' the header.
                                        If CurVal < _MinElv Or CurVal > _MaxElv Then
                                            _ElvDat(RowCnt, ColCnt) = _NulVal
                                        Else
                                            _ElvDat(RowCnt, ColCnt) = GenSingle.ToDouble(CurVal)
                                        End If
                                    Next ColCnt
                                Next RowCnt

                            End If
                            InpFil.Close()
                        End Using
                        _ValSur = True

                    ' Binary grid made of tagged sections, each starting with an Int32 identifier
                    ' and an Int32 size.
                    Case "DSRB"
                        Using InpFil As BinaryReader = New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))

                            Dim DtpDef As Int32
                            Dim DscLen As Int32
                            Dim ParLst As Boolean = False

                            ' Reads section headers until the terminating section, the end of the
                            ' data section, or a header-only stop.
                            Do Until ParLst

                                DtpDef = InpFil.ReadInt32
                                DscLen = InpFil.ReadInt32

                                ' Identifiers are compared as hexadecimal text of the Int32 read.
                                Select Case Hex(DtpDef)

                                    ' This section holds one version value, which is read and not
                                    ' used.
                                    Case "42525344"
                                        Dim VerNum As Int32 = InpFil.ReadInt32

                                    ' Geometry section: counts, lower-left corner, spacing, Z
                                    ' range, rotation and null value.
                                    Case "44495247"
                                        _NumRow = InpFil.ReadInt32
                                        _NumCol = InpFil.ReadInt32
                                        _MinEas = InpFil.ReadDouble
                                        _MinNor = InpFil.ReadDouble
                                        _CelWid = InpFil.ReadDouble
                                        _CelHgt = InpFil.ReadDouble
                                        _MinElv = InpFil.ReadDouble
                                        _MaxElv = InpFil.ReadDouble
                                        _RotAng = InpFil.ReadDouble
                                        _NulVal = InpFil.ReadDouble
                                        ' Here the maximum is corner + cell * n, the outer edge,
                                        ' before the half-cell shift.
                                        _MaxNor = _MinNor + (_CelHgt * (_NumRow))
                                        _MaxEas = _MinEas + (_CelWid * (_NumCol))
                                        ' A positive null value is replaced by -32767.
                                        If _NulVal > 0 Then _NulVal = -32767
                                        _MinNor += (_CelHgt * 0.5)
                                        _MaxNor += (_CelHgt * 0.5)
                                        _MinEas += (_CelWid * 0.5)
                                        _MaxEas += (_CelWid * 0.5)

                                    ' Data section of doubles, row 0 first. With HdrOnl set, the
                                    ' loop stops here without reading it.
                                    Case "41544144"
                                        If Not HdrOnl Then

                                            ReDim _ElvDat(_NumRow - 1, _NumCol - 1)

                                            Dim CurVal As Double
                                            Dim RowCnt As Int64
                                            Dim ColCnt As Int64
                                            For RowCnt = 0 To _NumRow - 1
                                                For ColCnt = 0 To _NumCol - 1
                                                    CurVal = InpFil.ReadDouble()
                                                    ' Samples outside the Z range from the geometry
                                                    ' section become null.
                                                    If CurVal < _MinElv Or CurVal > _MaxElv Then
                                                        _ElvDat(RowCnt, ColCnt) = _NulVal
                                                    Else
                                                        _ElvDat(RowCnt, ColCnt) = CurVal
                                                    End If
                                                Next ColCnt
                                            Next RowCnt

                                            ' Reaching the end of the stream ends the loop.
                                            ' Otherwise the next section header is read.
                                            If InpFil.BaseStream.Position >= InpFil.BaseStream.Length Then ParLst = True

                                        Else

                                            ParLst = True

                                        End If

                                    ' This identifier ends the section loop.
                                    Case "49544C46"
                                        ParLst = True

                                End Select

                            Loop
                            InpFil.Close()
                        End Using

                        _ValSur = True

                    ' Plain text layout with one value per line: four extent lines, two counts,
                    ' then the samples.
                    Case "CSAG"

                        Using InpFil As New StreamReader(FilNam, System.Text.Encoding.Default)

                            ' The extents are given north before east.
                            _MinNor = GenStrings.ToDouble(InpFil.ReadLine)
                            _MinEas = GenStrings.ToDouble(InpFil.ReadLine)
                            _MaxNor = GenStrings.ToDouble(InpFil.ReadLine)
                            _MaxEas = GenStrings.ToDouble(InpFil.ReadLine)

                            _NumRow = GenStrings.ToInteger(InpFil.ReadLine)
                            _NumCol = GenStrings.ToInteger(InpFil.ReadLine)

                            ' Spacing divides the range by the counts as read. The counts are then
                            ' raised by one, so the file's counts are intervals, not nodes.
                            _CelHgt = (_MaxNor - _MinNor) / GenInteger.ToDouble(_NumRow)
                            _CelWid = (_MaxEas - _MinEas) / GenInteger.ToDouble(_NumCol)

                            ' For example, 10 intervals over a range of 100 give spacing 10 and 11
                            ' nodes.
                            _NumRow += 1
                            _NumCol += 1

                            ' This branch applies no half-cell shift, so the minimum stays as
                            ' read.
                            _NulVal = -32767

                            If Not HdrOnl Then

                                Dim DatStr As String = ""
                                ReDim _ElvDat(_NumRow, _NumCol)

                                For RowCnt As Int32 = 0 To _NumRow - 1
                                    For ColCnt As Int32 = 0 To _NumCol - 1
                                        ' One sample per line, row 0 first. "N" marks a null cell.
                                        DatStr = InpFil.ReadLine.Trim
                                        If DatStr = "N" Then
                                            _ElvDat(RowCnt, ColCnt) = _NulVal
                                        Else
                                            _ElvDat(RowCnt, ColCnt) = GenStrings.ToDouble(DatStr)
                                        End If
                                    Next
                                Next

                            End If
                            InpFil.Close()
                        End Using

                        _ValSur = True

                    Case Else

                End Select

            ' Keyword text grid, as written by Export. Each keyword line is followed by a line
            ' holding its value.
            Case ".GXF"

                Using InpFil As New StreamReader(FilNam, System.Text.Encoding.Default)

                    Do While InpFil.Peek >= 0

                        ' Keywords are matched after trimming and in upper case. Lines that are
                        ' not keywords are passed over.
                        Dim CurLin As String = InpFil.ReadLine.Trim
                        Dim CurUpp As String = CurLin.ToUpper
                        Select Case CurUpp

                            Case "#DUMMY"
                                ' Val ignores culture and reads only the leading number on the
                                ' line.
                                _NulVal = Val(InpFil.ReadLine.Trim)

                            Case "#POINTS"
                                _NumCol = CType(Val(InpFil.ReadLine.Trim), Int32)

                            Case "#PTSEPARATION"
                                _CelWid = Val(InpFil.ReadLine.Trim)

                            Case "#ROTATION"
                                _RotAng = Val(InpFil.ReadLine.Trim)

                            Case "#ROWS"
                                _NumRow = CType(Val(InpFil.ReadLine.Trim), Int32)

                            Case "#RWSEPARATION"
                                _CelHgt = Val(InpFil.ReadLine.Trim)

                            Case "#TITLE"
                                _DesStr = InpFil.ReadLine.Trim

                            Case "#XORIGIN"
                                _MinEas = Val(InpFil.ReadLine.Trim)

                            Case "#YORIGIN"
                                _MinNor = Val(InpFil.ReadLine.Trim)

                            Case "#ZMINIMUM"
                                _MinElv = Val(InpFil.ReadLine.Trim)

                            Case "#ZMAXIMUM"
                                _MaxElv = Val(InpFil.ReadLine.Trim)

                            ' The grid keyword ends the header. Everything after it is sample
                            ' data, so all header keywords must come before it.
                            Case "#GRID"
                                ' The maximum is corner + cell * n, the outer edge, before the
                                ' half-cell shift.
                                _MaxNor = _MinNor + (_CelHgt * (_NumRow))
                                _MaxEas = _MinEas + (_CelWid * (_NumCol))

                                _MinNor += (_CelHgt * 0.5)
                                _MaxNor += (_CelHgt * 0.5)
                                _MinEas += (_CelWid * 0.5)
                                _MaxEas += (_CelWid * 0.5)

                                If Not HdrOnl Then

                                    Dim ColCnt As Int32 = 0
                                    Dim RowCnt As Int32 = 0

                                    ' Requires the row and column keywords to have come earlier.
                                    ' Otherwise the counts are still those of an earlier state.
                                    ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
                                    Do While InpFil.Peek >= 0
                                        Dim ElvLin As String = InpFil.ReadLine
                                        ' Values on each line fill the current row from ColCnt.
                                        ' The row advances only when ColCnt equals NumCol exactly.
                                        Dim ElvVal As New List(Of String)(ElvLin.Split(New Char() {" "c}))
                                        For ValCnt As Int32 = 0 To ElvVal.Count - 1
                                            _ElvDat(RowCnt, ColCnt + ValCnt) = Val(ElvVal(ValCnt))
                                        Next
                                        ColCnt += ElvVal.Count
                                        If ColCnt = _NumCol Then

                                            RowCnt += 1
                                            ColCnt = 0

                                        End If
                                    Loop

                                End If

                        End Select

                    Loop
                    InpFil.Close()
                End Using
                ' IsValid is set even after a header-only read.
                _ValSur = True

            ' Binary grid written by Export: a header structure followed by the whole array, both
            ' read with FileGet.
            Case ".MSG"

                ' Files of 200 bytes or less are ignored and leave IsValid unchanged.
                If FileLen(FilNam) > 200 Then

                    ' Uses a free file number, unlike the fixed number 1 used by the other legacy
                    ' branches.
                    Dim FilCnt As Int32 = FreeFile()
                    Dim HedVal As New GridSupport.GridHeader
                    FileOpen(FilCnt, FilNam, Microsoft.VisualBasic.OpenMode.Binary)

                    ' FileGet fills the structure in the same field layout FilePut used in Export.
                    FileGet(FilCnt, HedVal)

                    _CelHgt = HedVal.CelHgt
                    _CelWid = HedVal.CelWid
                    _CreNam = HedVal.CreNam
                    _DatTim = HedVal.DatTim
                    _DesStr = HedVal.DesStr
                    _MaxEas = HedVal.EasMax
                    _MinEas = HedVal.EasMin
                    _MaxElv = HedVal.ElvMax
                    _MinElv = HedVal.ElvMin
                    _MaxNor = HedVal.NorMax
                    _MinNor = HedVal.NorMin
                    _NulVal = HedVal.NulVal
                    _NumCol = HedVal.NumCol
                    _NumRow = HedVal.NumRow
                    ' The numeric project code becomes its text form.
                    _PrjCod = CType(HedVal.PrjCod, String)
                    _RotAng = HedVal.Rotate

                    If Not HdrOnl Then
                        ' The array is read only when the header string matches this literal.
                        ' Otherwise the grid keeps its previous data while IsValid is still set.
                        If HedVal.HdrStr = "MapWorks Surface Grid" Then

                            ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
                            FileGet(FilCnt, _ElvDat)

                        End If

                    End If

                    FileClose(FilCnt)
                    _ValSur = True

                End If

            ' Raw float grid whose key=value header lives in a companion .sgrd file.
            Case ".SDAT"

                ' Without the companion header, nothing is read and only a message is echoed.
                Dim HdrFil As String = Path.ChangeExtension(FilNam, ".sgrd")
                If File.Exists(HdrFil) Then

                    Dim ByteOrder As String = "FALSE"

                    Using InpFil As New StreamReader(HdrFil, System.Text.Encoding.Default)

                        Do While InpFil.Peek >= 0

                            ' Spaces and tabs are removed before splitting on "=", so keys and
                            ' values carry no padding.
                            Dim CurLin As String =
                                GenStrings.StripSpaces(InpFil.ReadLine).Replace(vbTab, "")
                            ' Keys are matched in upper case.
                            Dim CurVal As New List(Of String)(CurLin.Split(New Char() {"="c}))
                            Dim CurVar As String = CurVal(0).ToUpper.Trim

                            Select Case CurVar

                                Case "CELLCOUNT_X"
                                    _NumCol = CType(CurVal(1), Int32)

                                Case "CELLCOUNT_Y"
                                    _NumRow = CType(CurVal(1), Int32)

                                Case "POSITION_XMIN"
                                    _MinEas = CType(CurVal(1), Double)

                                Case "POSITION_YMIN"
                                    _MinNor = CType(CurVal(1), Double)

                                Case "CELLSIZE"
                                    _CelWid = CType(CurVal(1), Double)
                                    _CelHgt = CType(CurVal(1), Double)

                                Case "NODATA_VALUE"
                                    NullValue = CType(CurVal(1), Double)

                                Case "BYTEORDER_BIG"
                                    ByteOrder = CurVal(1).ToUpper

                            End Select

                        Loop
                        InpFil.Close()
                    End Using

                    ' The minimum is taken as the first node, with the maximum at (n - 1) cells
                    ' from it, before the half-cell shift.
                    _MaxEas = _MinEas + (_CelWid * (_NumCol - 1))
                    _MaxNor = _MinNor + (_CelHgt * (_NumRow - 1))

                    _MinNor += (_CelHgt * 0.5)
                    _MaxNor += (_CelHgt * 0.5)
                    _MinEas += (_CelWid * 0.5)
                    _MaxEas += (_CelWid * 0.5)

                    If Not HdrOnl Then

                        ' A big-endian flag of FALSE means samples are read as stored. Any other
                        ' value swaps every sample.
                        Dim OrdFlg As Boolean = IIf(ByteOrder = "FALSE", True, False)
                        ReDim _ElvDat(_NumRow - 1, _NumCol - 1)

                        Using InpFil As New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))

                            Dim CurVal As Single
                            ' Row 0 is read first here, the opposite of the FLT branch.
                            For RowInd As Int64 = 0 To Me._NumRow - 1
                                For ColInd As Int64 = 0 To Me._NumCol - 1

                                    CurVal = InpFil.ReadSingle()
                                    If Not OrdFlg Then CurVal = GenConvert.EndianSingle(CurVal)
                                    If CurVal = _NulVal Then
                                        _ElvDat(RowInd, ColInd) = _NulVal

                                    Else
                                        _ElvDat(RowInd, ColInd) = GenSingle.ToDouble(CurVal)

                                    End If
                                Next
                            Next
                            InpFil.Close()
                        End Using

                        _ValSur = True

                    End If

                Else

                    SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                        "DS> Companion Header File (*.SDAT) Missing !!!", True)

                End If

            ' GeoTIFF raster, read through LibTiff.
            Case ".TIF"

                Dim byz(4) As Byte
                Using InpFil As New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))

                    ' Only the first four bytes are read, enough for the version check.
                    byz = InpFil.ReadBytes(4)
                    InpFil.Close()

                End Using

                ' The 16-bit value after the byte order mark must be 42 or 43. Anything else
                ' leaves the grid untouched.
                Dim verNo As Int16 = BitConverter.ToInt16(byz, 2)
                If GenInteger.Between(verNo, 42, 43) Then

                    Using tiff As BitMiracle.LibTiff.Classic.Tiff = BitMiracle.LibTiff.Classic.Tiff.Open(FilNam, "r")

                        ' The projection is first sought in this ASCII tag. For this and the next
                        ' tag the code takes element 1 of the field array; for software and
                        ' description it takes element 0.
                        Dim nameValue = tiff.GetField(CType(34737, BitMiracle.LibTiff.Classic.TiffTag))

                        If nameValue IsNot Nothing Then

                            Dim tiffName = System.Text.Encoding.ASCII.GetString(nameValue(1).GetBytes())
                            _PrjCod = Project.EvaluatePrjString(tiffName)

                        End If

                        ' When the ASCII tag gives no usable code, the numeric key directory is
                        ' tried.
                        If GenStrings.IsInvalid(_PrjCod) Then

                            nameValue = tiff.GetField(CType(34735, BitMiracle.LibTiff.Classic.TiffTag))
                            If nameValue IsNot Nothing Then

                                ' The key directory bytes are read as consecutive little-endian
                                ' Int16 values.
                                Dim geoKeyDir = nameValue(1).GetBytes()
                                Dim lstInt As New List(Of Int16)
                                For locTag = 0 To geoKeyDir.Length - 1 Step 2
                                    lstInt.Add(BitConverter.ToInt16(geoKeyDir, locTag))
                                Next

                                ' Takes the first positive value from entry 15, from entry 31, or
                                ' from entry 27 when the list has exactly 28 entries. That value
                                ' is looked up as an EPSG code.
                                Dim lstCod As Int32 = 0
                                If lstCod = 0 And lstInt.Count >= 15 Then If lstInt(15) > 0 Then lstCod = lstInt(15)
                                If lstCod = 0 And lstInt.Count >= 31 Then If lstInt(31) > 0 Then lstCod = lstInt(31)
                                If lstCod = 0 And lstInt.Count = 28 Then If lstInt(27) > 0 Then lstCod = lstInt(27)

                                If lstCod > 0 Then
                                    _PrjCod = Project.FindAliasFromEpsg(lstCod)
                                End If

                            End If

                        End If

                        nameValue = tiff.GetField(BitMiracle.LibTiff.Classic.TiffTag.SOFTWARE)
                        If nameValue IsNot Nothing Then
                            Dim software = System.Text.Encoding.ASCII.GetString(nameValue(0).GetBytes())
                            _CreNam = software
                        End If

                        nameValue = tiff.GetField(BitMiracle.LibTiff.Classic.TiffTag.IMAGEDESCRIPTION)
                        If nameValue IsNot Nothing Then
                            _DesStr = System.Text.Encoding.ASCII.GetString(nameValue(0).GetBytes())
                        End If

                        Dim pxlSiz() As Byte
                        Dim ofsXYZ() As Byte
                        ' Pixel scale and tie point come from their GeoTIFF tags. Reading bytes
                        ' from element 1 assumes both tags are present.
                        Dim fldVal() As BitMiracle.LibTiff.Classic.FieldValue = tiff.GetField(BitMiracle.LibTiff.Classic.TiffTag.GEOTIFF_MODELPIXELSCALETAG)
                        Dim ofsVal() As BitMiracle.LibTiff.Classic.FieldValue = tiff.GetField(BitMiracle.LibTiff.Classic.TiffTag.GEOTIFF_MODELTIEPOINTTAG)

                        ' The first two doubles are the X and Y scale. Their absolute values
                        ' become the cell sizes.
                        pxlSiz = fldVal(1).GetBytes()
                        _CelWid = Math.Abs(BitConverter.ToDouble(pxlSiz, 0))
                        _CelHgt = Math.Abs(BitConverter.ToDouble(pxlSiz, 8) * -1)

                        ' Bytes 24 and 32 hold the model X and Y of the tie point. They are taken
                        ' as the raster's upper-left corner.
                        ofsXYZ = ofsVal(1).GetBytes()
                        Dim eastVal As Double = BitConverter.ToDouble(ofsXYZ, 24)
                        Dim northVal As Double = BitConverter.ToDouble(ofsXYZ, 32)

                        ' The counts come from the image width and length.
                        _NumCol = tiff.GetField(BitMiracle.LibTiff.Classic.TiffTag.IMAGEWIDTH)(0).ToInt()
                        _NumRow = tiff.GetField(BitMiracle.LibTiff.Classic.TiffTag.IMAGELENGTH)(0).ToInt()

                        ' The tie point gives the west and north edges.
                        _MinEas = eastVal
                        _MaxNor = northVal

                        ' The opposite edges are the full extent away. For example, a tie point at
                        ' (1000, 2000), cell 10, 3 columns and 2 rows gives 1000 to 1030 east and
                        ' 1980 to 2000 north.
                        _MaxEas = _MinEas + (_CelWid * _NumCol)
                        _MinNor = _MaxNor - (_CelHgt * _NumRow)

                        ' Each edge moves half a cell inward onto the outer node centres. The
                        ' example then ends at 1005 to 1025 east and 1985 to 1995 north.
                        _MinNor += (_CelHgt * 0.5)
                        _MaxNor -= (_CelHgt * 0.5)
                        _MinEas += (_CelWid * 0.5)
                        _MaxEas -= (_CelWid * 0.5)

                        If Not HdrOnl Then

                            ' The null value starts at -9999 and is lowered below, in the strip
                            ' path.
                            _NulVal = -9999
                            ReDim _ElvDat(_NumRow - 1, _NumCol - 1)

                            ' Striped images are read scanline by scanline. Tiled images go
                            ' through the tile path below.
                            If Not tiff.IsTiled Then

                                Dim pixVal As Single = 0

                                ' One scanline buffer is reused for every row.
                                Dim scanline((tiff.ScanlineSize() - 1)) As Byte
                                For row As Int32 = 0 To _NumRow - 1

                                    tiff.ReadScanline(scanline, row)
                                    Dim ofs As Int32 = 0
                                    Dim col As Int32 = 0
                                    ' Each sample is decoded as a 4-byte Single, so the scanline
                                    ' is taken to hold 32-bit float pixels.
                                    Do While (ofs < scanline.Length)

                                        ' Image row 0 is the northern edge, so it is stored at
                                        ' grid row NumRow - 1.
                                        pixVal = BitConverter.ToSingle(scanline, ofs)
                                        If Not Single.IsNaN(pixVal) Then

                                            _ElvDat(_NumRow - (row + 1), col) = pixVal
                                            ' The null value ends at the lower of -9999 and the
                                            ' smallest real pixel, so it never exceeds any stored
                                            ' elevation.
                                            _NulVal = Math.Min(_NulVal, pixVal)

                                        Else
                                            ' NaN pixels are kept as NaN here and replaced by the
                                            ' null value after reading.
                                            _ElvDat(_NumRow - (row + 1), col) = Double.NaN

                                        End If
                                        ofs += 4
                                        col += 1

                                    Loop
                                Next

                            Else

                                If tiff.IsTiled Then

                                    Dim tilWid As Int32 = tiff.GetField(BitMiracle.LibTiff.Classic.TiffTag.TILEWIDTH)(0).ToInt()
                                    Dim tilLen As Int32 = tiff.GetField(BitMiracle.LibTiff.Classic.TiffTag.TILELENGTH)(0).ToInt()
                                    Dim tilSiz As Int32 = tiff.TileSize()

                                    ' Bytes per pixel, from the tile size divided by its pixel
                                    ' count.
                                    Dim pixLen As Int32 = CInt(tilSiz / (tilWid * tilLen))
                                    Dim buffer((tilSiz - 1)) As Byte

                                    Dim pixVal As Single = 0
                                    Dim colTil As Int32
                                    Dim rowTil As Int32

                                    ' The tile loops step by tile size from the upper-left corner
                                    ' of the image.
                                    For s As Int32 = 0 To _NumRow - 1 Step tilLen    ' row index of upper-left pixel of tile
                                        For t As Int32 = 0 To _NumCol - 1 Step tilWid   ' column index of upper-left pixel of tile

                                            ' Reads one whole tile into the reused buffer at
                                            ' column t and row s.
                                            tiff.ReadTile(buffer, 0, t, s, 0, 0)

                                            For j As Int32 = 0 To tilWid - 1   ' column within tile
                                                For i As Int32 = 0 To tilLen - 1 ' row within tile

                                                    ' Byte offset of a pixel within the tile: the column
                                                    ' plus the row times tile width, times bytes per
                                                    ' pixel.
                                                    Dim ofs As Int32 = (j + tilWid * i) * pixLen
                                                    If ofs >= buffer.Length Then Exit For

                                                    colTil = t + j
                                                    rowTil = s + i

                                                    ' Parts of edge tiles that lie outside the grid are
                                                    ' skipped.
                                                    If colTil >= _NumCol OrElse rowTil >= _NumRow Then Exit For

                                                    pixVal = BitConverter.ToSingle(buffer, ofs)
                                                    ' Rows are flipped as in the strip path, and values
                                                    ' are rounded to six decimals. A NaN stays NaN after
                                                    ' rounding, so the pass below still nulls it.
                                                    _ElvDat(_NumRow - (rowTil + 1), colTil) = Math.Round(pixVal, 6)

                                                Next i
                                            Next j

                                        Next t
                                    Next s

                                End If

                            End If

                            ' A no-data cell, read as NaN, takes the null value.
                            For RowInd As Int32 = 0 To _NumRow - 1
                                For ColInd As Int32 = 0 To _NumCol - 1
                                    If Double.IsNaN(_ElvDat(RowInd, ColInd)) Then _ElvDat(RowInd, ColInd) = _NulVal
                                Next
                            Next

                        End If

                        tiff.Close()

                    End Using

                    _ValSur = True

                End If

            ' Other extensions are converted to an ASC file by an external helper extracted into
            ' the temp folder, and that file is then imported.
            Case Else

                ' The helper and its output use fixed names in the temp folder, so two imports
                ' running at once would use the same files.
                Dim TifPth As String = Path.GetTempPath & "DemZip.exe"
                Dim TxtFil As String = Path.GetTempPath & "tempfile.asc"
                Dim SupZip As String = My.Application.Info.DirectoryPath & "\SupportExec.bin"

                ' Extracts the helper executable from the support archive beside the application.
                GenCompression.DecompressFile(SupZip, Path.GetFileName(TifPth), Path.GetTempPath)

                ' Deleting any earlier output first makes the File.Exists test below show what
                ' this run produced.
                File.Delete(TxtFil)
                Using ProExt As New Process
                    With ProExt
                        .StartInfo.UseShellExecute = False
                        .StartInfo.RedirectStandardOutput = True
                        .StartInfo.CreateNoWindow = True
                        ' The input and output paths are each wrapped in quotes.
                        .StartInfo.Arguments = "-i " & GenStrings.InQuotes(FilNam, """") & " -o " & GenStrings.InQuotes(TxtFil, """")
                        .StartInfo.FileName = TifPth
                        .Start()
                        ' Blocks until the helper exits. Only then is its output read.
                        .WaitForExit()
                    End With
                End Using

                If File.Exists(TxtFil) Then

                    ' The recursive call always reads the data, whatever HdrOnl was. It also sets
                    ' and restores the culture on its own, and runs its own range pass.
                    Import(TxtFil, False)

                End If

                ' Both temporary files are removed whether or not the conversion produced output.
                File.Delete(TxtFil)
                File.Delete(TifPth)

        End Select

        ' Common ending. When data was loaded and either elevation bound is still a sentinel, the
        ' range is recomputed from the non-null cells.
        If _ValSur And Not HdrOnl Then

            ' Formats that supplied both bounds keep them, even when the data ranges wider.
            If _MinElv = Double.MaxValue Or _MaxElv = Double.MinValue Then

                _MinElv = Double.MaxValue
                _MaxElv = Double.MinValue

                For RowCnt As UInt32 = 0 To Me._NumRow - 1
                    For ColCnt As UInt32 = 0 To Me._NumCol - 1
                        Dim ElvBas As Double = Me._ElvDat(RowCnt, ColCnt)
                        If ElvBas <> _NulVal Then
                            _MaxElv = Math.Max(_MaxElv, ElvBas)
                            _MinElv = Math.Min(_MinElv, ElvBas)
                        End If
                    Next
                Next

                ' A grid with no non-null cells gets a range of 0 to 0.
                If _MinElv = Double.MaxValue Or _MaxElv = Double.MinValue Then
                    _MinElv = 0
                    _MaxElv = 0
                End If

            End If

        Else

            ' For a header-only read, or when no branch loaded data, any leftover sentinel becomes
            ' 0.
            If _MinElv = Double.MaxValue Then _MinElv = 0
            If _MaxElv = Double.MinValue Then _MaxElv = 0

        End If

        ' Restores the caller's culture, which was captured on entry.
        System.Threading.Thread.CurrentThread.CurrentCulture = CulInf

    End Sub
    ''' <summary>
    ''' Returns the node at (row, column) from the minimum centre and the spacing, with row 0 at the
    ''' south. The array must be loaded and the indices in range.
    ''' </summary>
    Public Function GridNodePnt(RowInd As Int64, ColInd As Int64) As Point3d
        Dim EasPos As Double = _MinEas + (ColInd * _CelWid)
        Dim NorPos As Double = _MinNor + (RowInd * _CelHgt)
        Dim ElvPos As Double = _ElvDat(RowInd, ColInd)
        GridNodePnt = New Point3d(EasPos, NorPos, ElvPos)
    End Function
    ''' <summary>
    ''' Grows the stored box to include AddPnt. Because the constructor starts the minimums at
    ''' MaxValue and the maximums at MinValue, the first point becomes the whole box.
    ''' </summary>
    Private Sub UpdateExtents(AddPnt As Point3d)

        ' OPTIMIZE BOUNDARY BOX
        _MinNor = Math.Min(_MinNor, AddPnt.Y)
        _MaxNor = Math.Max(_MaxNor, AddPnt.Y)
        _MinEas = Math.Min(_MinEas, AddPnt.X)
        _MaxEas = Math.Max(_MaxEas, AddPnt.X)
        _MinElv = Math.Min(_MinElv, AddPnt.Z)
        _MaxElv = Math.Max(_MaxElv, AddPnt.Z)

    End Sub
End Class
