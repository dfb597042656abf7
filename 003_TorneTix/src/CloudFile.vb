Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Holds a point cloud as a list of CloudPoint records, with running bounds, class presence flags
''' and a list of accepted classes. Import appends records from one of several file formats. The
''' Apply methods mark records as removed by setting their state code S to 0, and Compact deletes
''' the marked records. Export runs Compact and then writes the list out in the format chosen by the
''' file extension.
''' </summary>
Public Class CloudFile
Implements IDisposable 'DO NOT CHANGE
    ''' <summary>
    ''' Backing list for every record. Filters change a record by copying it out, changing it and
    ''' storing it back at the same index, so a record marked removed keeps its place and still
    ''' counts until Compact runs.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _DatLst As New List(Of CloudSupport.CloudPoint)
    ''' <summary>
    ''' Filled only by header-only imports of CL3, LAS, LAZ and MPB files, and by every PTS import,
    ''' which stores the count from the file's first line.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _HdrCnt As UInteger = 0
    ''' <summary>
    ''' Set by Import. It becomes true once a binary signature matches or a text format has been
    ''' read, and false when a signature check or the LAS record-size check fails. A call with an
    ''' unknown extension leaves it as it was.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _ValFil As Boolean = False
    ''' <summary>
    ''' Held only for callers through ProjectCode; Export writes fixed header text and does not use
    ''' it.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _PrjCod As String = ""
    ''' <summary>
    ''' Turned on by MarkClass whenever any class value is recorded; the CSV export adds a Class
    ''' column only when this is set.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _HasCls As Boolean = False
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _HasInt As Boolean = False
    ''' <summary>
    ''' Only ApplyColorByClass sets this. The CL3 and PCD exports write per-point color exactly when
    ''' it is true.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _HasCol As Boolean = False
    ''' <summary>
    ''' Starts as the full Double range and is consulted only after the Limits setter switches
    ''' _LimAct on, by UpdateExtents for single points and by HeaderPass for whole files.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _LimExt As New Extents3d(New Point3d(Double.MinValue, Double.MinValue, Double.MinValue), New Point3d(Double.MaxValue, Double.MaxValue, Double.MaxValue))
    ''' <summary>
    ''' Set by the Limits setter; nothing in the class switches it back off.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _LimAct As Boolean = False
    ''' <summary>
    ''' Minimums start at Double.MaxValue and maximums at Double.MinValue, so the first point fed to
    ''' UpdateExtents replaces both; before any point, Extents returns this inverted box. The LAS,
    ''' LAZ, MPB and PCG imports overwrite all six values straight from the file header instead.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _MinEas As Double = Double.MaxValue
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _MinNor As Double = Double.MaxValue
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _MinElv As Double = Double.MaxValue
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _MaxEas As Double = Double.MinValue
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _MaxNor As Double = Double.MinValue
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _MaxElv As Double = Double.MinValue
    ''' <summary>
    ''' One presence byte per class value from 0 to 255; MarkClass writes 1 and the default HasClass
    ''' property reads it.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _ClsArr(255) As Byte
    ''' <summary>
    ''' Class values accepted by the LAS and LAZ imports: a point from those files is kept only when
    ''' its class value is in this list. The constructor refills it with 0 to 254.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _ClsLim As New List(Of Byte)
    ''' <summary>
    ''' RGB source for AddPoint and AddList(Point3d); Color.Empty gives 0 for red, green and blue.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _CurCol As System.Drawing.Color = System.Drawing.Color.Empty
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> Private _Disposed As Boolean = False
    ReadOnly Property Count As UInteger
        Get
            ' The list's Integer count is converted to UInteger; records marked removed are
            ' included.
            Return _DatLst.Count
        End Get
    End Property
    ''' <summary>
    ''' RecInd is converted to the list's Integer index, so an index at or past Count raises
    ''' ArgumentOutOfRangeException. The setter stores the record without touching the extents or
    ''' the class flags.
    ''' </summary>
    Property Record(ByVal RecInd As UInteger) As CloudSupport.CloudPoint
        Get
            Return _DatLst(RecInd)
        End Get
        Set(ByVal SetPnt As CloudSupport.CloudPoint)
            _DatLst(RecInd) = SetPnt
        End Set
    End Property
    ''' <summary>
    ''' Returns the live list, so changes made through it bypass UpdateExtents and MarkClass. The
    ''' setter likewise swaps in a new list without recomputing bounds or flags.
    ''' </summary>
    Property Records() As List(Of CloudSupport.CloudPoint)
        Get
            Return _DatLst
        End Get
        Set(ByVal value As List(Of CloudSupport.CloudPoint))
            _DatLst = value
        End Set
    End Property
    ''' <summary>Returns true if file contains classification data</summary>
    ReadOnly Property HasClassifications() As Boolean
        Get
            Return _HasCls
        End Get
    End Property
    ''' <summary>Returns true if file contains intensity data</summary>
    ReadOnly Property HasIntensity() As Boolean
        Get
            Return _HasInt
        End Get
    End Property
    ''' <summary>Returns true if file contains color data</summary>
    ReadOnly Property HasColor() As Boolean
        Get
            Return _HasCol
        End Get
    End Property
    ''' <summary>
    ''' Changing the color affects only points added later through AddPoint or AddList(Point3d);
    ''' existing records keep their color.
    ''' </summary>
    Property Color() As System.Drawing.Color
        Get
            Return _CurCol
        End Get
        Set(ByVal value As System.Drawing.Color)
            _CurCol = value
        End Set
    End Property
    Property ProjectCode() As String
        Get
            Return _PrjCod
        End Get
        Set(ByVal value As String)
            _PrjCod = value
        End Set
    End Property
    ''' <summary>
    ''' Assigning limits switches filtering on for good. Set them before Import or Add, since they
    ''' only affect extents and header checks made afterwards and never remove records already
    ''' stored.
    ''' </summary>
    Property Limits() As Extents3d
        Get
            Return _LimExt
        End Get
        Set(value As Extents3d)
            _LimExt = value
            _LimAct = True
        End Set
    End Property
    ReadOnly Property IsValid() As Boolean
        Get
            Return _ValFil
        End Get
    End Property
    ''' <summary>
    ''' Builds a new list on each call from the records whose state code equals StaCod. The default
    ''' 1 gives points still in use; 0 gives points marked removed by the filters.
    ''' </summary>
    ReadOnly Property Points(Optional ByVal StaCod As Byte = 1) As List(Of Point3d)
        Get
            Dim _PntLst As New List(Of Point3d)
            For Each P As CloudSupport.CloudPoint In _DatLst
                If P.S = StaCod Then _PntLst.Add(New Point3d(P.X, P.Y, P.Z))
            Next
            Return _PntLst
        End Get
    End Property
    ''' <summary>Returns overall extents.  Valid for location of the point data.</summary>
    ReadOnly Property Extents() As Extents3d
        Get
            ' The box holds either the running bounds from UpdateExtents or the header bounds
            ' copied by some imports; it is not recomputed after the filters or Compact.
            Dim _MinPnt As New Point3d(_MinEas, _MinNor, _MinElv)
            Dim _MaxPnt As New Point3d(_MaxEas, _MaxNor, _MaxElv)

            Return New Extents3d(_MinPnt, _MaxPnt)
        End Get
    End Property
    ''' <summary>Returns list of enabled classification values.</summary>
    Public Property ClassLimits() As List(Of Byte)
        Get
            ' Returns the live list, so edits through it directly affect later LAS and LAZ
            ' imports; it must be set before Import to restrict those files.
            Return _ClsLim
        End Get
        Set(ByVal value As List(Of Byte))
            _ClsLim = value
        End Set
    End Property
    ''' <summary>Returns presence of class in file data.</summary>
    Default ReadOnly Property HasClass(ByVal ClsInd) As Boolean
        Get
            ' ClsInd has no declared type, so it is an Object converted when used as the array
            ' index, and values outside 0 to 255 raise IndexOutOfRangeException. Because this is
            ' the Default property, an instance can be indexed directly: cf(2) means HasClass(2).
            Return (_ClsArr(ClsInd) = 1)
        End Get
    End Property
    ''' <summary>Returns count of points in file header.  Only valid after HdrOnl parameter set to TRUE for call to IMPORT.</summary>
    ReadOnly Property HeaderCount() As UInteger
        Get
            Return _HdrCnt
        End Get
    End Property
    Sub New()
        _ClsLim = New List(Of Byte)
        ' The Byte counter stops at 254, so class 255 is left out of the default accepted list; a
        ' Byte loop running To 255 would overflow when stepping past 255.
        For _ClsInd As Byte = 0 To 254
            _ClsLim.Add(_ClsInd)
        Next
    End Sub
    ''' <summary>
    ''' Add a cloud file point record to the list.
    ''' </summary>
    ''' <param name="AddRec">Cloud file point record</param>
    ''' <remarks>Requires a properly formatted CloudPoint structure.</remarks>
    Sub Add(ByVal AddRec As CloudSupport.CloudPoint)
        ' Extents are widened only when the point lies inside active limits, but the record is
        ' added either way, so a point outside the limits is stored yet left out of Extents.
        UpdateExtents(AddRec) 'update extents (upper & lower bounds)
        _DatLst.Add(AddRec)   'add record to collection
    End Sub
    ''' <summary>
    ''' Add a cloud file point record to the list.
    ''' </summary>
    ''' <param name="AddLst">Collection of cloud file point records.</param>
    ''' <remarks>Requires a properly formatted list of CloudPoint structures.</remarks>
    Sub AddList(ByVal AddLst As List(Of CloudSupport.CloudPoint))
        ' All records are appended first, then each is passed through UpdateExtents. Neither step
        ' calls MarkClass, so the class flags are not updated for these records.
        _DatLst.AddRange(AddLst.ToArray)
        For Each _AddRec In AddLst
            UpdateExtents(_AddRec) 'update extents (upper & lower bounds)
        Next
    End Sub
    ''' <summary>
    ''' Add point locations to point cloud as collection of Point3d objects.
    ''' </summary>
    ''' <param name="PntLst">List of points to add</param>
    ''' <remarks>Requires a properly formatted List(Of Point3d). Color values are applied based on current settings.</remarks>
    Sub AddList(ByVal PntLst As List(Of Point3d))
        For Each _LocPnt As Point3d In PntLst
            Dim _AddPnt As New CloudSupport.CloudPoint
            ' New points start active (S 1), in class 0, with the current Color. The record is
            ' built here rather than through Add, but follows the same order: extents first, then
            ' append.
            _AddPnt.S = 1
            _AddPnt.C = 0
            _AddPnt.X = _LocPnt.X
            _AddPnt.Y = _LocPnt.Y
            _AddPnt.Z = _LocPnt.Z
            _AddPnt.R = _CurCol.R
            _AddPnt.G = _CurCol.G
            _AddPnt.B = _CurCol.B
            UpdateExtents(_AddPnt)
            _DatLst.Add(_AddPnt)
        Next
    End Sub
    ''' <summary>
    ''' Add point locations to point cloud as Point3d object.
    ''' </summary>
    ''' <param name="PntRec">Point to add</param>
    ''' <remarks>Requires a properly formatted Point3d. Color values are applied based on current settings.</remarks>
    Sub AddPoint(ByVal PntRec As Point3d)
        Dim _AddRec As New CloudSupport.CloudPoint
        _AddRec.S = 1
        _AddRec.C = 0
        _AddRec.X = PntRec.X
        _AddRec.Y = PntRec.Y
        _AddRec.Z = PntRec.Z
        _AddRec.R = _CurCol.R
        _AddRec.G = _CurCol.G
        _AddRec.B = _CurCol.B
        ' Routing through Add updates the extents the same way as for imported records.
        Add(_AddRec)
    End Sub
    ''' <summary>
    ''' Add point locations to point cloud as list of coordinate values.
    ''' </summary>
    ''' <param name="X">X value</param>
    ''' <param name="Y">Y value</param>
    ''' <param name="Z">Z value</param>
    Sub AddPoint(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim _AddRec As New CloudSupport.CloudPoint
        _AddRec.S = 1
        _AddRec.C = 0
        _AddRec.X = X
        _AddRec.Y = Y
        _AddRec.Z = Z
        _AddRec.R = _CurCol.R
        _AddRec.G = _CurCol.G
        _AddRec.B = _CurCol.B
        ' Same record layout as the Point3d overload; only the source of the coordinates differs.
        Add(_AddRec)
    End Sub
    ''' <summary>
    ''' Remove data above or below range of values provided
    ''' </summary>
    ''' <param name="MinElv">Lower limit</param>
    ''' <param name="MaxElv">Upper limit</param>
    ''' <remarks>Removed points are not deleted but marked as removed - this not reflected in import count.</remarks>
    Sub ApplyAboveBelow(ByVal MinElv As Double, ByVal MaxElv As Double)
        ' Only active records are tested. Each one whose Z fails GenDouble.Between against the two
        ' limits is marked removed and stored back at its index, so Count stays unchanged until
        ' Compact.
        For _PntInd = 0 To _DatLst.Count - 1
            Dim P = _DatLst(_PntInd)
            If P.S = 1 Then
                If Not DotNetSupp.GenDouble.Between(P.Z, MinElv, MaxElv) Then
                    P.S = 0 : _DatLst(_PntInd) = P
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Marks data as removed outside encircling polygon.
    ''' </summary>
    ''' <param name="PntLst">Set of point outlining the boundary; assumed closed.</param>
    ''' <remarks>Removed points are not deleted but marked as removed - this not reflected in import count.</remarks>
    Sub ApplyBoundary(ByVal PntLst As List(Of Point3d))
        ' The polygon's bounding extents are worked out once here and handed to every PntInPoly
        ' call inside the loop.
        Dim _PntLoc As New Point3d
        Dim _PntExt = SupExtPoint3d.Extents(PntLst)

        For _PntInd = 0 To _DatLst.Count - 1
            Dim P = _DatLst(_PntInd)
            If P.S = 1 Then
                _PntLoc = New Point3d(P.X, P.Y, P.Z)

                ' Check against boundary list provided
                If Not SupExtMath.PntInPoly(_PntLoc, _PntExt, PntLst, False) Then
                    P.S = 0 : _DatLst(_PntInd) = P
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Remove points using filter provided based on classification values.
    ''' </summary>
    ''' <param name="ClsLst">List of classes matching rejected points.</param>
    ''' <remarks>Removed points are not deleted but marked as removed - this not reflected in import count.</remarks>
    Sub ApplyClasses(ByVal ClsLst As List(Of Integer))
        For _PntInd = 0 To _DatLst.Count - 1
            Dim P = _DatLst(_PntInd)
            If P.S = 1 Then
                ' ClsLst lists the classes to reject: an active point whose class value appears
                ' there is marked removed, and an empty list removes nothing.
                If ClsLst.Contains(P.C) Then
                    P.S = 0 : _DatLst(_PntInd) = P
                End If
            End If
        Next
    End Sub
    ''' <summary>Apply color values to points based on classification.</summary>
    ''' <param name="ClsDic">Mapping of color values as System.Drawing.Color to classification as integer.</param>
    Sub ApplyColorByClass(ByVal ClsDic As Dictionary(Of Integer, System.Drawing.Color))
        ' Only active points whose class has an entry in ClsDic are recolored; others keep their
        ' color. HasColor is turned on afterwards even when no record matched, which makes the CL3
        ' and PCD exports write color.
        Dim _InpCol As System.Drawing.Color = Drawing.Color.Empty
        For _PntInd = 0 To _DatLst.Count - 1
            Dim P = _DatLst(_PntInd)
            If P.S = 1 Then
                If ClsDic.ContainsKey(P.C) Then
                    _InpCol = ClsDic(P.C)
                    P.R = _InpCol.R
                    P.G = _InpCol.G
                    P.B = _InpCol.B
                    _DatLst(_PntInd) = P
                End If
            End If
        Next
        _HasCol = True
    End Sub
    ''' <summary>Apply factor to point Z values above base.</summary>
    ''' <param name="BasElv">Base elevation that is not adjusted.</param>
    ''' <param name="FacOpt">Factor option from FactorMode enumeration to apply to all Z values.</param>
    ''' <param name="FacVal">Value adjustment parameter.</param>
    Sub ApplyFactor(ByVal BasElv As Double, ByVal FacOpt As CloudSupport.FactorMode, ByVal FacVal As Double)
        ' Each active Z is moved relative to BasElv. Add and Subtract shift it by FacVal, since
        ' BasElv cancels out, while Multiply and Divide scale its height above the base. With
        ' BasElv 100 and Z 110: Multiply by 2 gives 100 + 10 × 2 = 120, Divide by 2 gives 105, and
        ' Add 5 gives 115. Invert ignores the base and uses GenDouble.Inverted; any other mode
        ' leaves Z unchanged.
        Dim _OutVal As Double = 0
        For _PntInd = 0 To _DatLst.Count - 1
            Dim P = _DatLst(_PntInd)
            If P.S = 1 Then
                _OutVal = P.Z
                Select Case FacOpt
                    Case CloudSupport.FactorMode.Add
                        _OutVal = BasElv + ((_OutVal - BasElv) + FacVal)
                    Case CloudSupport.FactorMode.Subtract
                        _OutVal = BasElv + ((_OutVal - BasElv) - FacVal)
                    Case CloudSupport.FactorMode.Multiply
                        _OutVal = BasElv + ((_OutVal - BasElv) * FacVal)
                    Case CloudSupport.FactorMode.Divide
                        ' Double division by zero gives Infinity or NaN rather than an exception,
                        ' so FacVal 0 in Divide mode turns each active Z into one of those values.
                        _OutVal = BasElv + ((_OutVal - BasElv) / FacVal)
                    Case CloudSupport.FactorMode.Invert
                        _OutVal = DotNetSupp.GenDouble.Inverted(_OutVal)
                End Select
                P.Z = _OutVal
                _DatLst(_PntInd) = P
            End If
        Next
    End Sub
    ''' <summary>
    ''' Eliminate points based on relative Z differential within an X/Y boundary
    ''' </summary>
    ''' <param name="HorTol">Radius of circle for horizontal boundary.</param>
    ''' <param name="VerTol">Limiting value for vertical delta.</param>
    ''' <param name="RetInt">Keep Higher (1) or Lower (-1).</param>
    Sub ApplyRelative(ByVal HorTol As Double, ByVal VerTol As Double, ByVal RetInt As Integer)

        ' Compares every active point with every other active point, so run time grows with the
        ' square of Count. A pair counts when the Z difference is within VerTol and the plan
        ' distance is within HorTol. RetInt -1 marks the evaluated point removed when it is higher
        ' than such a neighbor, 1 marks it when it is lower, and any other value marks nothing.
        Dim _EvaRec As New CloudSupport.CloudPoint
        Dim _EvaLoc As Integer
        Dim _EvaPrv As Integer

        ' This is the last index rather than the count, so an empty list gives -1 and neither loop
        ' runs.
        Dim _SrcCnt As Integer = _DatLst.Count - 1

        ' Initialize progress bar object.
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating:", 100)

        ' Evaluate within circle at each point
        Dim _DifVal As Double
        Dim _DifEas As Double
        Dim _DifNor As Double
        Dim _DifHor As Double

        For _EvaPnt = 0 To _SrcCnt
            If _DatLst(_EvaPnt).S = 1 Then
                For _ChkPnt = 0 To _SrcCnt
                    If _DatLst(_ChkPnt).S = 1 Then

                        'skip analysis of point versus itself
                        If Not _EvaPnt.Equals(_ChkPnt) Then
                            ' Equal Z values give a difference of 0, which neither branch below
                            ' acts on, so tied points both stay.
                            _DifVal = _DatLst(_EvaPnt).Z - _DatLst(_ChkPnt).Z
                            If Math.Abs(_DifVal) <= VerTol Then
                                _DifEas = _DatLst(_EvaPnt).X - _DatLst(_ChkPnt).X
                                _DifNor = _DatLst(_EvaPnt).Y - _DatLst(_ChkPnt).Y
                                _DifHor = Math.Sqrt((_DifNor * _DifNor) + (_DifEas * _DifEas))
                                If _DifHor <= HorTol Then
                                    ' Example with A at Z 10.0 and B at Z 10.3, 0.5 apart, HorTol
                                    ' 1, VerTol 0.5 and RetInt 1. Evaluating A gives -0.3, so A is
                                    ' marked removed; evaluating B gives 0.3, so B stays. Marked
                                    ' points are skipped as neighbors afterwards, so the outcome
                                    ' can depend on list order.
                                    If RetInt = -1 And _DifVal > 0 Then
                                        _EvaRec = _DatLst(_EvaPnt)
                                        _EvaRec.S = 0
                                        _DatLst(_EvaPnt) = _EvaRec
                                    ElseIf RetInt = 1 And _DifVal < 0 Then
                                        _EvaRec = _DatLst(_EvaPnt)
                                        _EvaRec.S = 0
                                        _DatLst(_EvaPnt) = _EvaRec
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' Percent done: the Double quotient times 100 is converted to Integer on assignment,
            ' e.g. index 10 with last index 999 gives 1.001, which becomes 1. The bar is bumped
            ' only when this whole percent changes, about 100 times in all, matching the maximum
            ' given to ProgressInit. A single point (last index 0) goes straight to 100.
            _EvaLoc = If(_SrcCnt > 0, _EvaPnt / _SrcCnt * 100, 100)
            If Not _EvaLoc = _EvaPrv Then

                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                _EvaPrv = _EvaLoc
                ' DoEvents lets the host window repaint between bumps during the long pairwise
                ' pass.
                DotNetSupp.GenSystem.DoEvents()

            End If
        Next

        ' Shut down progress bar object.
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

    End Sub
    ''' <summary>
    ''' Remove data based on survey station adherence to objective interval.
    ''' </summary>
    ''' <param name="IntVal">Interval objective</param>
    ''' <param name="TolVal">Interval tolerance as plus or minus about objective</param>
    Sub ApplyThrowOut(ByVal IntVal As Double, ByVal TolVal As Double)
        ' Int rounds down, so the remainder is Z minus the largest multiple of IntVal not above
        ' it. With a positive IntVal it lies from 0 up to IntVal, so only the distance above the
        ' lower multiple is tested. Example with IntVal 0.5 and TolVal 0.05: Z 10.52 leaves 0.02
        ' and stays, Z 10.27 leaves 0.27 and is marked removed, and Z 10.49 leaves 0.49 and is
        ' also marked removed.
        Dim _RemVal As Double = 0
        For _PntInd = 0 To _DatLst.Count - 1
            Dim P = _DatLst(_PntInd)
            If P.S = 1 Then
                _RemVal = P.Z - (Int(P.Z / IntVal) * IntVal)
                If Math.Abs(_RemVal) > TolVal Then
                    P.S = 0
                    _DatLst(_PntInd) = P
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Remove all data with removed tag set into the state code.
    ''' </summary>
    Sub Compact()
        ' The Count check matters because _PntInd is UInteger: with an empty list, Count - 1 is
        ' -1, which cannot convert to UInteger. Extents and class flags keep their old values
        ' after records are removed.
        If _DatLst.Count > 0 Then
            Dim _RemLst As New List(Of UInteger)
            For _PntInd As UInteger = 0 To _DatLst.Count - 1
                If _DatLst(_PntInd).S = 0 Then _RemLst.Add(_PntInd)
            Next

            If _RemLst.Count > 0 Then
                'Remove in reverse order to avoid shifting when deleting earlier added records.
                _RemLst.Reverse()
                For Each _RemInd In _RemLst
                    _DatLst.RemoveAt(_RemInd)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns False only when red, green and blue are all 0 or less; any positive channel makes it
    ''' True.
    ''' </summary>
    Private Function ColorValid(ByVal ChkRec As CloudSupport.CloudPoint) As Boolean
        Dim _TrgCol As Boolean
        _TrgCol = True
        If ChkRec.R <= 0 AndAlso ChkRec.G <= 0 Then
            If ChkRec.B <= 0 Then
                _TrgCol = False
            End If
        End If
        Return _TrgCol
    End Function
    ''' <summary>
    ''' Bulk importer method.  Based on file extension.
    ''' </summary>
    ''' <param name="FilNam">File Name and Path</param>
    ''' <param name="HdrOnl">True to import just header</param>
    Sub [Import](ByVal FilNam As String, Optional ByVal HdrOnl As Boolean = False)

        ' The extension is compared in upper case, so ".las" and ".LAS" behave alike, and an
        ' unknown extension matches no case and changes nothing. Every branch appends to the
        ' existing records rather than replacing them. HdrOnl is honored only by the CL3, LAS,
        ' LAZ, MPB and PCG branches; the text formats read all points regardless.
        Select Case IO.Path.GetExtension(FilNam).ToUpper
            Case ".CL3"
                Dim _SclFac As Double = 1
                ' CL3 points go through UpdateExtents but not through HeaderPass or the
                ' accepted-class list, and no class value is recorded.
                Using _BinRdr As New IO.BinaryReader(IO.File.OpenRead(FilNam), System.Text.Encoding.ASCII)
                    Dim _FilSig As String = New String(_BinRdr.ReadChars(3))
                    If _FilSig = "CL3" Then
                        _ValFil = True
                        ' The three signature characters are read again here as the start of the
                        ' 32-character version field, so the header reads below count from byte 0.
                        _BinRdr.BaseStream.Seek(0, IO.SeekOrigin.Begin)
                        Dim _FilVer As String = New String(_BinRdr.ReadChars(32))
                        Dim _PrjNum As String = New String(_BinRdr.ReadChars(12))
                        Dim _VerMaj As String = New String(_BinRdr.ReadChars(4))
                        Dim _VerMin As String = New String(_BinRdr.ReadChars(4))
                        ' The rest of the header is read only when both version fields have a dot
                        ' as their second character, as in the "1.00" that Export writes.
                        ' Otherwise no points are read, and _ValFil keeps the True set above.
                        If _VerMaj.Substring(1, 1) = "." And _VerMin.Substring(1, 1) = "." Then
                            Dim _SrvNum As String = New String(_BinRdr.ReadChars(12))
                            Dim _SrvDat As String = New String(_BinRdr.ReadChars(8))
                            Dim _SrvTim As String = New String(_BinRdr.ReadChars(6))
                            ' Eight Single values are skipped here, matching the eight zero
                            ' Singles that Export writes.
                            _BinRdr.ReadSingle()
                            _BinRdr.ReadSingle()
                            _BinRdr.ReadSingle()
                            _BinRdr.ReadSingle()
                            _BinRdr.ReadSingle()
                            _BinRdr.ReadSingle()
                            _BinRdr.ReadSingle()
                            _BinRdr.ReadSingle()
                            ' Per-point color is present only when this flag is 1, so each record
                            ' is 28 bytes (three Doubles and a Single), or 31 bytes with the three
                            ' color bytes.
                            Dim _ColFlg As Byte = _BinRdr.ReadByte()
                            Dim _PntTyp As Integer = CInt(_BinRdr.ReadUInt32())
                            Dim _PntCnt As Integer = CInt(_BinRdr.ReadUInt32())
                            Dim _EndFlg As Byte = _BinRdr.ReadByte()
                            If Not HdrOnl Then
                                ' Records follow each other with nothing between them; if the file
                                ' holds fewer than the header count, a ReadDouble call throws
                                ' EndOfStreamException.
                                For _PntInd As Integer = 1 To _PntCnt
                                    Dim _AddRec As New CloudSupport.CloudPoint
                                    _AddRec.S = 1
                                    _AddRec.C = 0
                                    _AddRec.X = DotNetSupp.GenDouble.MultiplyBy(_BinRdr.ReadDouble(), _SclFac)
                                    _AddRec.Y = DotNetSupp.GenDouble.MultiplyBy(_BinRdr.ReadDouble(), _SclFac)
                                    _AddRec.Z = DotNetSupp.GenDouble.MultiplyBy(_BinRdr.ReadDouble(), _SclFac)
                                    ' Intensity is stored as a Single and scaled by 100 into a
                                    ' Short, so 0.37 becomes 37; Export divides by 100 again.
                                    ' CShort rounds, and throws OverflowException for a stored
                                    ' value above about 327.67.
                                    _AddRec.I = CShort(_BinRdr.ReadSingle() * 100)
                                    If _ColFlg = 1 Then
                                        _AddRec.R = _BinRdr.ReadByte()
                                        _AddRec.G = _BinRdr.ReadByte()
                                        _AddRec.B = _BinRdr.ReadByte()
                                    End If
                                    UpdateExtents(_AddRec)
                                    _DatLst.Add(_AddRec)
                                Next
                            Else
                                ' A header-only call stops after the count, which HeaderCount then
                                ' reports.
                                _HdrCnt = CUInt(_PntCnt)
                            End If
                        End If
                    Else
                        MsgBox("Invalid File Format! ", MsgBoxStyle.Information)
                        _ValFil = False
                    End If
                    _BinRdr.Close()
                End Using
            Case ".CSV"
                Using _StrRdr As New IO.StreamReader(FilNam, System.Text.Encoding.Default)
                    Do Until _StrRdr.Peek < 0
                        ' StripDouble is applied first and spaces then become commas, so
                        ' space-separated lines split the same way as comma-separated ones. Lines
                        ' starting with "X," are skipped, which covers the header line the CSV
                        ' export writes.
                        Dim _LinStr As String = DotNetSupp.GenStrings.StripDouble(_StrRdr.ReadLine()).Replace(" ", ",")
                        If _LinStr.StartsWith("X,") Then Continue Do
                        ' Only the first three fields are read, so the Class column written by the
                        ' CSV export is not imported. Every other line needs at least three
                        ' fields, or the indexing below throws ArgumentOutOfRangeException.
                        Dim _ValLst As New List(Of String)(_LinStr.Split(","c))
                        Dim _AddRec As New CloudSupport.CloudPoint
                        _AddRec.S = 1
                        _AddRec.C = 0
                        _AddRec.X = DotNetSupp.GenStrings.ToDouble(_ValLst(0))
                        _AddRec.Y = DotNetSupp.GenStrings.ToDouble(_ValLst(1))
                        _AddRec.Z = DotNetSupp.GenStrings.ToDouble(_ValLst(2))
                        UpdateExtents(_AddRec)
                        _DatLst.Add(_AddRec)
                    Loop
                    _StrRdr.Close()
                    _ValFil = True
                End Using
            Case ".E57"
                ' The helper executable is decompressed from SupportExec.bin in the application
                ' folder into the temp folder. It is run against the source file with --dst
                ' pointing at a fresh GUID-named folder, and the code waits for it to exit. Both
                ' the folder and the executable are deleted afterwards.
                Dim _ExeFil As String = IO.Path.GetTempPath() & "E57Unpack.exe"
                Dim _SupFil As String = My.Application.Info.DirectoryPath & "\SupportExec.bin"
                DotNetSupp.GenCompression.DecompressFile(_SupFil, IO.Path.GetFileName(_ExeFil), IO.Path.GetTempPath())
                Dim _TmpDir As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
                IO.Directory.CreateDirectory(_TmpDir)
                Dim _StaTim As DateTime = Now
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unpacking E57 File ... ", False)
                DotNetSupp.GenSystem.DoEvents()
                Using _UnpPrc As New Process
                    With _UnpPrc
                        .StartInfo.UseShellExecute = False
                        .StartInfo.RedirectStandardOutput = True
                        .StartInfo.CreateNoWindow = True
                        .StartInfo.Arguments = DotNetSupp.GenStrings.InQuotes(FilNam, """") & " --dst " & DotNetSupp.GenStrings.InQuotes(_TmpDir, """")
                        .StartInfo.FileName = _ExeFil
                        .Start()
                        .WaitForExit()
                    End With
                End Using
                ' The elapsed time since _StaTim is echoed once the helper has exited.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unpacking E57 File ... " & Now.Subtract(_StaTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                DotNetSupp.GenSystem.DoEvents()
                Dim _CsvLst() As String = IO.Directory.GetFiles(_TmpDir, "*.csv")
                ' Points are read only when the unpack produced exactly one CSV file. With none or
                ' several, nothing is added, yet _ValFil is still set to True.
                If _CsvLst.Length = 1 Then
                    Using _StrRdr As New IO.StreamReader(_CsvLst(0), System.Text.Encoding.Default)
                        Do Until _StrRdr.Peek < 0
                            Dim _LinStr As String = _StrRdr.ReadLine().Trim()
                            Dim _ValLst As New List(Of String)(_LinStr.Split(","c))
                            Dim _AddRec As New CloudSupport.CloudPoint
                            _AddRec.S = 1
                            _AddRec.C = 0
                            _AddRec.X = DotNetSupp.GenStrings.ToDouble(_ValLst(0))
                            _AddRec.Y = DotNetSupp.GenStrings.ToDouble(_ValLst(1))
                            _AddRec.Z = DotNetSupp.GenStrings.ToDouble(_ValLst(2))
                            ' Color is taken only when a line has exactly six fields (x, y, z, r,
                            ' g, b); lines with other field counts keep coordinates only.
                            If _ValLst.Count = 6 Then
                                _AddRec.R = DotNetSupp.GenStrings.ToByte(_ValLst(3))
                                _AddRec.G = DotNetSupp.GenStrings.ToByte(_ValLst(4))
                                _AddRec.B = DotNetSupp.GenStrings.ToByte(_ValLst(5))
                            End If
                            UpdateExtents(_AddRec)
                            _DatLst.Add(_AddRec)
                        Loop
                        _StrRdr.Close()
                    End Using
                End If
                IO.Directory.Delete(_TmpDir, True)
                IO.File.Delete(_ExeFil)
                _ValFil = True
            ' LAS header fields are read in the standard layout: the point data offset at byte 96,
            ' point format at 104, record length at 105, legacy point count at 107, then from byte
            ' 131 the three scales, three offsets and a max/min pair for each axis. The header
            ' bounds are copied straight into the extent fields.
            Case ".LAS"
                Dim _PntFmt As Byte = 0
                Dim _RecLen As Short = 0
                Dim _BufStr As String = ""
                Dim _VerMaj, _VerMin As Byte
                Dim _PntOff, _PntCnt As ULong
                Dim _SclEas, _SclNor, _SclElv, _OffEas, _OffNor, _OffElv As Double
                Using _BinRdr As New IO.BinaryReader(IO.File.OpenRead(FilNam), System.Text.Encoding.ASCII)
                    _BinRdr.BaseStream.Seek(0, IO.SeekOrigin.Begin)
                    _BufStr = New String(_BinRdr.ReadChars(4))
                    If _BufStr = "LASF" Then
                        _ValFil = True
                        _BufStr = New String(_BinRdr.ReadChars(20))
                        _VerMaj = _BinRdr.ReadByte()
                        _VerMin = _BinRdr.ReadByte()
                        _BufStr = New String(_BinRdr.ReadChars(70))
                        _PntOff = _BinRdr.ReadInt32()
                        _BufStr = New String(_BinRdr.ReadChars(4))
                        _PntFmt = _BinRdr.ReadByte()
                        _RecLen = _BinRdr.ReadInt16()
                        _PntCnt = _BinRdr.ReadInt32()
                        _BufStr = New String(_BinRdr.ReadChars(20))
                        _SclEas = _BinRdr.ReadDouble()
                        _SclNor = _BinRdr.ReadDouble()
                        _SclElv = _BinRdr.ReadDouble()
                        _OffEas = _BinRdr.ReadDouble()
                        _OffNor = _BinRdr.ReadDouble()
                        _OffElv = _BinRdr.ReadDouble()
                        _MaxEas = _BinRdr.ReadDouble()
                        _MinEas = _BinRdr.ReadDouble()
                        _MaxNor = _BinRdr.ReadDouble()
                        _MinNor = _BinRdr.ReadDouble()
                        _MaxElv = _BinRdr.ReadDouble()
                        _MinElv = _BinRdr.ReadDouble()
                        ' For version 1.4, the 20 bytes after the bounds are skipped to reach the
                        ' 64-bit point count at byte 247, which replaces the 32-bit legacy count.
                        If _VerMaj = 1 And _VerMin = 4 Then
                            _BinRdr.ReadChars(20)
                            _PntCnt = _BinRdr.ReadUInt64()
                        End If
                        If Not HdrOnl Then
                            ' The format 7 branch reads at least 23 fixed bytes and the generic
                            ' branch 16, so these minimums keep the RecLen - 23 and RecLen - 16
                            ' skips below from going negative. A point offset past the end of the
                            ' file also fails the check.
                            Dim _MinLen As Short = If(_PntFmt = 7, CShort(24), CShort(16))
                            If _RecLen < _MinLen OrElse _PntOff > CULng(_BinRdr.BaseStream.Length) Then
                                MsgBox("Invalid File Format! ", MsgBoxStyle.Information)
                                _ValFil = False
                            ElseIf HeaderPass() Then
                                ' The count is capped at the number of whole records that fit
                                ' after the offset: a 1,000,227-byte file with offset 227 and
                                ' 20-byte records yields at most 50,000 points, whatever the
                                ' header says. When HeaderPass finds that the file's box misses
                                ' Limits, no points are read.
                                _PntCnt = Math.Min(_PntCnt, CULng(_BinRdr.BaseStream.Length - CLng(_PntOff)) \ CULng(_RecLen))
                                _BinRdr.BaseStream.Seek(_PntOff, IO.SeekOrigin.Begin)
                                For _PntInd As Integer = 1 To _PntCnt
                                    Dim _AddRec As New CloudSupport.CloudPoint
                                    _AddRec.S = 1
                                    ' Stored integers are scaled and offset per axis, so raw
                                    ' 123456 with scale 0.01 and offset 500000 gives 501234.56.
                                    _AddRec.X = _BinRdr.ReadInt32() * _SclEas + _OffEas
                                    _AddRec.Y = _BinRdr.ReadInt32() * _SclNor + _OffNor
                                    _AddRec.Z = _BinRdr.ReadInt32() * _SclElv + _OffElv
                                    ' Each branch consumes exactly RecLen bytes, so the stream
                                    ' stays aligned on the next record. Format 1 at 28 bytes skips
                                    ' the 12 bytes after the class, and format 2 at 25 or 26 bytes
                                    ' reads 16-bit RGB after its skipped bytes.
                                    If _PntFmt = 1 AndAlso _RecLen = 28 Then
                                        _AddRec.I = CShort(_BinRdr.ReadUInt16())
                                        _BinRdr.ReadBytes(1)
                                        _AddRec.C = CloudSupport.ClassValue(_BinRdr.ReadByte())
                                        _BinRdr.ReadByte()
                                        _BinRdr.ReadByte()
                                        _BinRdr.ReadUInt16()
                                        _BinRdr.ReadDouble()
                                    ElseIf _PntFmt = 2 AndAlso _RecLen = 25 Then
                                        _AddRec.I = CShort(_BinRdr.ReadUInt16())
                                        _BinRdr.ReadBytes(1)
                                        _AddRec.C = CloudSupport.ClassValue(_BinRdr.ReadByte())
                                        _BinRdr.ReadByte()
                                        _BinRdr.ReadUInt16()
                                        ' 16-bit color channels are reduced to bytes by integer
                                        ' division by 256, so 65535 becomes 255 and 32768 becomes
                                        ' 128.
                                        _AddRec.R = CByte(_BinRdr.ReadUInt16() \ 256)
                                        _AddRec.G = CByte(_BinRdr.ReadUInt16() \ 256)
                                        _AddRec.B = CByte(_BinRdr.ReadUInt16() \ 256)
                                    ElseIf _PntFmt = 2 AndAlso _RecLen = 26 Then
                                        _AddRec.I = CShort(_BinRdr.ReadUInt16())
                                        _BinRdr.ReadBytes(1)
                                        _AddRec.C = CloudSupport.ClassValue(_BinRdr.ReadByte())
                                        _BinRdr.ReadByte()
                                        _BinRdr.ReadByte()
                                        _BinRdr.ReadUInt16()
                                        _AddRec.R = CByte(_BinRdr.ReadUInt16() \ 256)
                                        _AddRec.G = CByte(_BinRdr.ReadUInt16() \ 256)
                                        _AddRec.B = CByte(_BinRdr.ReadUInt16() \ 256)
                                    ElseIf _PntFmt = 7 Then
                                        _AddRec.I = CShort(_BinRdr.ReadUInt16())
                                        _BinRdr.ReadBytes(2)
                                        _AddRec.C = CloudSupport.ClassValue(_BinRdr.ReadByte())
                                        ' In format 7, the bytes between the class and the color
                                        ' are skipped as RecLen - 23, which is 13 for a 36-byte
                                        ' record.
                                        _BinRdr.ReadBytes(_RecLen - 23)
                                        _AddRec.R = CByte(_BinRdr.ReadUInt16() \ 256)
                                        _AddRec.G = CByte(_BinRdr.ReadUInt16() \ 256)
                                        _AddRec.B = CByte(_BinRdr.ReadUInt16() \ 256)
                                    Else
                                        _BinRdr.ReadBytes(3)
                                        _AddRec.C = CloudSupport.ClassValue(_BinRdr.ReadByte())
                                        ' Any format or length not matched above reads only the
                                        ' class and skips the rest, leaving intensity and color
                                        ' unset.
                                        _BinRdr.ReadBytes(_RecLen - 16)
                                    End If
                                    ' Both statements after Then belong to the single-line If, so
                                    ' only points whose class is accepted are added and marked.
                                    ' UpdateExtents is not called, so the extents stay as the
                                    ' header gave them.
                                    If _ClsLim.Contains(CByte(_AddRec.C)) Then _DatLst.Add(_AddRec) : MarkClass(_AddRec.C)
                                Next
                            End If
                        Else
                            _HdrCnt = CUInt(_PntCnt)
                        End If
                    Else
                        MsgBox("Invalid File Format! ", MsgBoxStyle.Information)
                        _ValFil = False
                    End If
                    _BinRdr.Close()
                End Using
            ' The LASzip.Net reader reads the file; its header bounds are copied into the extent
            ' fields before HeaderPass tests them against Limits.
            Case ".LAZ"
                Dim _ClsVal As Byte = 0
                Dim _LazRdr As New LASzip.Net.laszip
                _LazRdr.open_reader(FilNam, True)
                Dim _PntCnt As UInteger = _LazRdr.header.number_of_point_records
                _MinEas = _LazRdr.header.min_x
                _MinNor = _LazRdr.header.min_y
                _MinElv = _LazRdr.header.min_z
                _MaxEas = _LazRdr.header.max_x
                _MaxNor = _LazRdr.header.max_y
                _MaxElv = _LazRdr.header.max_z
                If Not HdrOnl Then
                    If HeaderPass() Then
                        Dim _CrdArr(2) As Double
                        Dim _RgbArr(4) As UShort
                        For _PntInd As Integer = 0 To _PntCnt - 1
                            ' A nonzero return from read_point ends the loop early and keeps the
                            ' points read so far; _ValFil is still set to True after the reader
                            ' closes.
                            If _LazRdr.read_point() <> 0 Then Exit For
                            _LazRdr.get_coordinates(_CrdArr)
                            _ClsVal = CloudSupport.ClassValue(_LazRdr.point.classification)
                            _RgbArr = _LazRdr.point.rgb
                            If _ClsLim.Contains(_ClsVal) Then
                                Dim _AddRec As New CloudSupport.CloudPoint
                                _AddRec.S = 1
                                _AddRec.X = _CrdArr(0)
                                _AddRec.Y = _CrdArr(1)
                                _AddRec.Z = _CrdArr(2)
                                _AddRec.C = _ClsVal
                                ' Same 16-bit to 8-bit reduction as the LAS branch; only points
                                ' whose class is in the accepted list are stored and marked.
                                _AddRec.R = CByte(_RgbArr(0) \ 256)
                                _AddRec.G = CByte(_RgbArr(1) \ 256)
                                _AddRec.B = CByte(_RgbArr(2) \ 256)
                                MarkClass(_ClsVal)
                                _DatLst.Add(_AddRec)
                            End If
                        Next
                    End If
                Else
                    _HdrCnt = _PntCnt
                End If
                _LazRdr.close_reader()
                _ValFil = True
            ' MPB starts with a five-character signature whose last two characters pick the record
            ' layout. "01" holds three Doubles per point; "02" adds Int32 intensity, Int16 class
            ' and three Int16 color values, 36 bytes in all, as the MPB export writes. Any other
            ' suffix reads no points.
            Case ".MPB"
                Using _BinRdr As New IO.BinaryReader(IO.File.OpenRead(FilNam), System.Text.Encoding.ASCII)
                    Dim _FilSig As String = New String(_BinRdr.ReadChars(5))
                    If _FilSig.StartsWith("MPB") Then
                        _ValFil = True
                        ' Next come an Int32 code, an Int32 point count and six Doubles, minimums
                        ' before maximums, which replace the extent fields. Points are not passed
                        ' through UpdateExtents or the accepted-class list.
                        Dim _DwgCod As Integer = _BinRdr.ReadInt32()
                        Dim _PntCnt As UInteger = CUInt(_BinRdr.ReadInt32())
                        _MinEas = _BinRdr.ReadDouble()
                        _MinNor = _BinRdr.ReadDouble()
                        _MinElv = _BinRdr.ReadDouble()
                        _MaxEas = _BinRdr.ReadDouble()
                        _MaxNor = _BinRdr.ReadDouble()
                        _MaxElv = _BinRdr.ReadDouble()
                        If Not HdrOnl Then
                            If HeaderPass() Then
                                ' Version "01" records carry no class, so MarkClass is not called
                                ' for them.
                                If _FilSig.EndsWith("01") Then
                                    For _PntInd As UInteger = 1 To _PntCnt
                                        Dim _AddRec As New CloudSupport.CloudPoint
                                        _AddRec.S = 1
                                        _AddRec.C = 0
                                        _AddRec.X = _BinRdr.ReadDouble()
                                        _AddRec.Y = _BinRdr.ReadDouble()
                                        _AddRec.Z = _BinRdr.ReadDouble()
                                        _DatLst.Add(_AddRec)
                                    Next
                                ElseIf _FilSig.EndsWith("02") Then
                                    For _PntInd As UInteger = 1 To _PntCnt
                                        Dim _AddRec As New CloudSupport.CloudPoint
                                        _AddRec.S = 1
                                        _AddRec.X = _BinRdr.ReadDouble()
                                        _AddRec.Y = _BinRdr.ReadDouble()
                                        _AddRec.Z = _BinRdr.ReadDouble()
                                        _AddRec.I = CShort(_BinRdr.ReadInt32())
                                        _AddRec.C = _BinRdr.ReadInt16()
                                        _AddRec.R = CByte(_BinRdr.ReadInt16())
                                        _AddRec.G = CByte(_BinRdr.ReadInt16())
                                        _AddRec.B = CByte(_BinRdr.ReadInt16())
                                        MarkClass(_AddRec.C)
                                        _DatLst.Add(_AddRec)
                                    Next
                                End If
                            End If
                        Else
                            _HdrCnt = _PntCnt
                        End If
                    Else
                        MsgBox("Invalid File Format! ", MsgBoxStyle.Information)
                        _ValFil = False
                    End If
                    _BinRdr.Close()
                End Using
            Case ".PCD"
                Using _StrRdr As New IO.StreamReader(FilNam)
                    ' After a first line that must contain "PCD", ten header lines are read by
                    ' position, in the order VERSION, FIELDS, SIZE, TYPE, COUNT, WIDTH, HEIGHT,
                    ' VIEWPOINT, POINTS, DATA, each with its keyword stripped. Only the POINTS
                    ' count and the DATA mode are used.
                    Dim _HdrLin As String = _StrRdr.ReadLine()
                    If _HdrLin.Contains("PCD") Then
                        Dim _PcdVer As String = _StrRdr.ReadLine().Replace("VERSION", "").Trim()
                        Dim _PcdFld As String = _StrRdr.ReadLine().Replace("FIELDS", "").Trim()
                        Dim _PcdSiz As String = _StrRdr.ReadLine().Replace("SIZE", "").Trim()
                        Dim _PcdTyp As String = _StrRdr.ReadLine().Replace("TYPE", "").Trim()
                        Dim _PcdCnt As String = _StrRdr.ReadLine().Replace("COUNT", "").Trim()
                        Dim _PcdWid As String = _StrRdr.ReadLine().Replace("WIDTH", "").Trim()
                        Dim _PcdHgt As String = _StrRdr.ReadLine().Replace("HEIGHT", "").Trim()
                        Dim _PcdVpt As String = _StrRdr.ReadLine().Replace("VIEWPOINT", "").Trim()
                        Dim _PcdPnt As String = _StrRdr.ReadLine().Replace("POINTS", "").Trim()
                        Dim _PcdDat As String = _StrRdr.ReadLine().Replace("DATA", "").Trim()
                        ' Only ascii data is read. Binary data, or a first line without "PCD",
                        ' adds no points but still leaves _ValFil True.
                        If _PcdDat.ToUpper() = "ASCII" Then
                            Dim _RgbVal As Integer = 0
                            Dim _PntCnt As Integer = DotNetSupp.GenStrings.ToInteger(_PcdPnt)
                            For _PntInd As Long = 1 To _PntCnt
                                Dim _LinStr As String = _StrRdr.ReadLine()
                                Dim _ValLst As New List(Of String)(_LinStr.Split(" "c))
                                Dim _AddRec As New CloudSupport.CloudPoint
                                _AddRec.S = 1
                                _AddRec.C = 0
                                _AddRec.X = DotNetSupp.GenStrings.ToDouble(_ValLst(0))
                                _AddRec.Y = DotNetSupp.GenStrings.ToDouble(_ValLst(1))
                                _AddRec.Z = DotNetSupp.GenStrings.ToDouble(_ValLst(2))
                                ' A fourth value is taken as a packed color equal to red × 65536 +
                                ' green × 256 + blue, so 16711680 gives red 255, green 0 and blue
                                ' 0; the PCD export packs it the same way.
                                If Not _ValLst.Count < 4 Then
                                    _RgbVal = DotNetSupp.GenStrings.ToInteger(_ValLst(3))
                                    _AddRec.R = CByte((_RgbVal >> 16) And 255)
                                    _AddRec.G = CByte((_RgbVal >> 8) And 255)
                                    _AddRec.B = CByte(_RgbVal And 255)
                                End If
                                UpdateExtents(_AddRec)
                                _DatLst.Add(_AddRec)
                            Next
                        End If
                    End If
                    _StrRdr.Close()
                End Using
                _ValFil = True
            Case ".PCG"
                ' The PCG header holds a three-character signature, two version bytes, 14 skipped
                ' bytes, six Doubles of bounds (minimums first) copied into the extent fields, and
                ' then three Doubles of offset.
                Dim _OffEas, _OffNor, _OffElv As Double
                Using _BinRdr As New IO.BinaryReader(IO.File.OpenRead(FilNam), System.Text.Encoding.ASCII)
                    _BinRdr.BaseStream.Seek(0, IO.SeekOrigin.Begin)
                    Dim _FilSig As String = New String(_BinRdr.ReadChars(3))
                    If _FilSig.StartsWith("PCG") Then
                        _ValFil = True
                        Dim _VerMaj As Byte = _BinRdr.ReadByte()
                        Dim _VerMin As Byte = _BinRdr.ReadByte()
                        _BinRdr.ReadBytes(6)
                        _BinRdr.ReadBytes(8)
                        _MinEas = _BinRdr.ReadDouble()
                        _MinNor = _BinRdr.ReadDouble()
                        _MinElv = _BinRdr.ReadDouble()
                        _MaxEas = _BinRdr.ReadDouble()
                        _MaxNor = _BinRdr.ReadDouble()
                        _MaxElv = _BinRdr.ReadDouble()
                        _OffEas = _BinRdr.ReadDouble()
                        _OffNor = _BinRdr.ReadDouble()
                        _OffElv = _BinRdr.ReadDouble()
                        ' Point records are read from the fixed byte position 19063. A header-only
                        ' call stops after the bounds and leaves HeaderCount unchanged.
                        _BinRdr.BaseStream.Seek(19063, IO.SeekOrigin.Begin)
                        If Not HdrOnl Then
                            ' Each record is 19 bytes: three Singles added to the Double offsets,
                            ' four skipped bytes and three color bytes. Reading continues while at
                            ' least 20 bytes remain past the current position.
                            Do Until _BinRdr.BaseStream.Position > _BinRdr.BaseStream.Length - 20
                                Dim _AddRec As New CloudSupport.CloudPoint
                                _AddRec.S = 1
                                _AddRec.C = 0
                                _AddRec.X = _OffEas + _BinRdr.ReadSingle()
                                _AddRec.Y = _OffNor + _BinRdr.ReadSingle()
                                _AddRec.Z = _OffElv + _BinRdr.ReadSingle()
                                _BinRdr.ReadBytes(4)
                                _AddRec.R = _BinRdr.ReadByte()
                                _AddRec.G = _BinRdr.ReadByte()
                                _AddRec.B = _BinRdr.ReadByte()
                                _DatLst.Add(_AddRec)
                            Loop
                        End If
                    Else
                        MsgBox("Invalid File Format! ", MsgBoxStyle.Information)
                        _ValFil = False
                    End If
                    _BinRdr.Close()
                End Using
            Case ".PTS"
                Using _StrRdr As New IO.StreamReader(FilNam)
                    ' Val reads the leading number of the first line and stops at the first
                    ' character it cannot parse, so an empty first line yields 0 points. HdrOnl is
                    ' ignored here; HeaderCount is set from this count after the points are read.
                    Dim _PntCnt As Long = CLng(Val(_StrRdr.ReadLine().Trim()))
                    For _PntInd As Long = 1 To _PntCnt
                        Dim _LinStr As String = _StrRdr.ReadLine()
                        Dim _ValLst As New List(Of String)(_LinStr.Split(" "c))
                        Dim _AddRec As New CloudSupport.CloudPoint
                        _AddRec.S = 1
                        _AddRec.C = 0
                        _AddRec.X = DotNetSupp.GenStrings.ToDouble(_ValLst(0))
                        _AddRec.Y = DotNetSupp.GenStrings.ToDouble(_ValLst(1))
                        _AddRec.Z = DotNetSupp.GenStrings.ToDouble(_ValLst(2))
                        ' Fields are separated by single spaces: x y z, then an optional class,
                        ' then optional r g b. For example, "1.5 2.5 3.5 2 255 0 0" gives class 2
                        ' and red. The PTS export writes the same seven fields.
                        If Not _ValLst.Count < 4 Then _AddRec.C = CShort(_ValLst(3)) : MarkClass(_AddRec.C)
                        If Not _ValLst.Count < 7 Then
                            _AddRec.R = DotNetSupp.GenStrings.ToByte(_ValLst(4))
                            _AddRec.G = DotNetSupp.GenStrings.ToByte(_ValLst(5))
                            _AddRec.B = DotNetSupp.GenStrings.ToByte(_ValLst(6))
                        End If
                        UpdateExtents(_AddRec)
                        _DatLst.Add(_AddRec)
                    Next
                    _HdrCnt = CUInt(_PntCnt)
                    _StrRdr.Close()
                End Using
                _ValFil = True
            Case ".XYZ"
                Dim _SepChr As String = ""
                Dim _LinStr As String = ""
                Using _StrRdr As New IO.StreamReader(FilNam, System.Text.Encoding.Default)
                    Do Until _StrRdr.Peek < 0
                        ' The separator is chosen from the first line that contains one,
                        ' preferring comma, then space, then tab, and is used for every later
                        ' line. A file written by the XYZ export is detected as space-separated.
                        _LinStr = _StrRdr.ReadLine().Trim()
                        If _SepChr.Length = 0 Then
                            If _LinStr.Contains(",") Then
                                _SepChr = ","
                            ElseIf _LinStr.Contains(" ") Then
                                _SepChr = " "
                            ElseIf _LinStr.Contains(vbTab) Then
                                _SepChr = vbTab
                            End If
                        End If
                        ' StripDouble runs after detection, so the separator is chosen from the
                        ' trimmed raw line.
                        _LinStr = DotNetSupp.GenStrings.StripDouble(_LinStr)
                        Dim _ValLst As New List(Of String)(_LinStr.Split(CChar(_SepChr)))
                        Dim _AddRec As New CloudSupport.CloudPoint
                        _AddRec.S = 1
                        _AddRec.C = 0
                        _AddRec.X = DotNetSupp.GenStrings.ToDouble(_ValLst(0))
                        _AddRec.Y = DotNetSupp.GenStrings.ToDouble(_ValLst(1))
                        _AddRec.Z = DotNetSupp.GenStrings.ToDouble(_ValLst(2))
                        UpdateExtents(_AddRec)
                        _DatLst.Add(_AddRec)
                    Loop
                    _StrRdr.Close()
                End Using
                _ValFil = True
            ' Both extensions are comma-separated with a fourth field. It is read as the class for
            ' XYZC, which also marks the class, and as intensity for XYZI.
            Case ".XYZC", ".XYZI"
                Dim _FilExt As String = IO.Path.GetExtension(FilNam).ToUpper()
                Using _StrRdr As New IO.StreamReader(FilNam)
                    Do Until _StrRdr.Peek < 0
                        Dim _LinStr As String = _StrRdr.ReadLine()
                        Dim _ValLst As New List(Of String)(_LinStr.Split(","c))
                        Dim _AddRec As New CloudSupport.CloudPoint
                        _AddRec.S = 1
                        _AddRec.C = 0
                        _AddRec.X = DotNetSupp.GenStrings.ToDouble(_ValLst(0))
                        _AddRec.Y = DotNetSupp.GenStrings.ToDouble(_ValLst(1))
                        _AddRec.Z = DotNetSupp.GenStrings.ToDouble(_ValLst(2))
                        If _FilExt = ".XYZC" Then
                            _AddRec.C = CShort(DotNetSupp.GenStrings.ToInteger(_ValLst(3)))
                            MarkClass(_AddRec.C)
                        ElseIf _FilExt = ".XYZI" Then
                            _AddRec.I = CShort(DotNetSupp.GenStrings.ToInteger(_ValLst(3)))
                        End If
                        UpdateExtents(_AddRec)
                        _DatLst.Add(_AddRec)
                    Loop
                    _StrRdr.Close()
                End Using
                _ValFil = True
        End Select
    End Sub
    ''' <summary>Bulk exporter method.  Based on file extension.</summary>
    ''' <param name="FilNam">File Name and Path</param>
    Function [Export](ByVal FilNam As String) As Boolean
        ' Compact runs first, so records marked removed are deleted from this object for good
        ' before anything is written. Extents are not recomputed, so headers carry the bounds from
        ' before compaction. Unknown extensions return False, and IO exceptions are not caught
        ' here.
        Compact()
        Dim _ValRet As Boolean = False
        Select Case IO.Path.GetExtension(FilNam).ToUpper
            Case ".CL3"
                Dim _SclFac As Double = 1
                ' IIf returns Object, which is converted to Byte here. The flag tells the CL3
                ' reader whether each record carries three color bytes, and the loop below writes
                ' them under the same _HasCol test.
                Dim _ColFlg As Byte = IIf(_HasCol, 1, 0)
                Using _BinWrt As New IO.BinaryWriter(IO.File.Open(FilNam, IO.FileMode.Create))
                    _BinWrt.Seek(0, IO.SeekOrigin.Begin)
                    ' Header fields are written in the order the CL3 import reads them: version
                    ' text, project text, the two dotted version strings, a further text field,
                    ' date and time text, eight zero Singles, the color flag, point type 1, the
                    ' record count and a closing byte.
                    DotNetSupp.GenBinary.WriteString(_BinWrt, "CL3_0.7", 32, False)
                    DotNetSupp.GenBinary.WriteString(_BinWrt, "ABC1000", 12, False)
                    DotNetSupp.GenBinary.WriteString(_BinWrt, "1.00", 0, False)
                    DotNetSupp.GenBinary.WriteString(_BinWrt, "1.00", 0, False)
                    DotNetSupp.GenBinary.WriteString(_BinWrt, "000001", 12, False)
                    DotNetSupp.GenBinary.WriteString(_BinWrt, Format(Now, "yyyyMMdd"), 0, False)
                    DotNetSupp.GenBinary.WriteString(_BinWrt, Format(Now, "HHmmss"), 0, False)
                    DotNetSupp.GenBinary.WriteSingle(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteSingle(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteSingle(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteSingle(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteSingle(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteSingle(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteSingle(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteSingle(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteByte(_BinWrt, _ColFlg, 1)
                    DotNetSupp.GenBinary.WriteUInt32(_BinWrt, 1, 1)
                    DotNetSupp.GenBinary.WriteUInt32(_BinWrt, CUInt(_DatLst.Count), 1)
                    DotNetSupp.GenBinary.WriteByte(_BinWrt, 1, 1)
                    For _PntInd As Integer = 0 To _DatLst.Count - 1
                        Dim _OutRec As CloudSupport.CloudPoint = _DatLst(_PntInd)
                        DotNetSupp.GenBinary.WriteDouble(_BinWrt, _OutRec.X * _SclFac, 1)
                        DotNetSupp.GenBinary.WriteDouble(_BinWrt, _OutRec.Y * _SclFac, 1)
                        DotNetSupp.GenBinary.WriteDouble(_BinWrt, _OutRec.Z * _SclFac, 1)
                        ' Intensity is written as I / 100 in a Single, the inverse of the import's
                        ' scaling by 100.
                        DotNetSupp.GenBinary.WriteSingle(_BinWrt, CSng(_OutRec.I / 100), 1)
                        If _HasCol Then
                            DotNetSupp.GenBinary.WriteByte(_BinWrt, _OutRec.R, 1)
                            DotNetSupp.GenBinary.WriteByte(_BinWrt, _OutRec.G, 1)
                            DotNetSupp.GenBinary.WriteByte(_BinWrt, _OutRec.B, 1)
                        End If
                    Next
                    _BinWrt.Close()
                End Using
                _ValRet = True
            Case ".CSV"
                Using _StrWrt As New IO.StreamWriter(FilNam, False, System.Text.Encoding.ASCII)
                    ' The Class column is added only when class data was marked during import.
                    If Not _HasCls Then
                        _StrWrt.WriteLine("X,Y,Z")
                        For _PntInd As Integer = 0 To _DatLst.Count - 1
                            Dim _OutRec As CloudSupport.CloudPoint = _DatLst(_PntInd)
                            ' InvariantCulture keeps the decimal point a period whatever the
                            ' locale, which matters because commas separate the fields; the
                            ' "X,Y,Z" header line is the one the CSV import skips.
                            _StrWrt.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", _OutRec.X, _OutRec.Y, _OutRec.Z))
                        Next
                    Else
                        _StrWrt.WriteLine("X,Y,Z,Class")
                        For _PntInd As Integer = 0 To _DatLst.Count - 1
                            Dim _OutRec As CloudSupport.CloudPoint = _DatLst(_PntInd)
                            _StrWrt.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2},{3}", _OutRec.X, _OutRec.Y, _OutRec.Z, _OutRec.C))
                        Next
                    End If
                    _StrWrt.Close()
                End Using
                _ValRet = True
            Case ".LAS"
                ' Points are written as point format 2 with 26-byte records, the layout the LAS
                ' import reads in its format 2, 26-byte branch. Coordinates are stored as (value -
                ' minimum) / 0.01 rounded by CInt, and the minimums are written where the header
                ' offsets go.
                Dim _SclVal As Double = 0.01
                Dim _SysIdn As String = "WINPC OTHER"
                Dim _GenSft As String = "AlreMex CloudFile Driver"
                Using _BinWrt As New IO.BinaryWriter(IO.File.Open(FilNam, IO.FileMode.Create))
                    _BinWrt.Seek(0, IO.SeekOrigin.Begin)
                    DotNetSupp.GenBinary.WriteString(_BinWrt, "LASF", 0, False)
                    DotNetSupp.GenBinary.WriteUShort(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteUShort(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteUInt32(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteUShort(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteUShort(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteString(_BinWrt, vbNullChar, 8, False)
                    DotNetSupp.GenBinary.WriteByte(_BinWrt, 1, 1)
                    DotNetSupp.GenBinary.WriteByte(_BinWrt, 2, 1)
                    DotNetSupp.GenBinary.WriteString(_BinWrt, _SysIdn, 32, False)
                    DotNetSupp.GenBinary.WriteString(_BinWrt, _GenSft, 32, False)
                    DotNetSupp.GenBinary.WriteUShort(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteUShort(_BinWrt, 0, 1)
                    ' The position before these fields is kept so that, after the records are
                    ' written, the writer can seek back and store the data start position _DatPos
                    ' there.
                    Dim _HdrPos As Integer = _BinWrt.BaseStream.Position
                    DotNetSupp.GenBinary.WriteUInt16(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteUInt32(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteUInt32(_BinWrt, 0, 1)
                    DotNetSupp.GenBinary.WriteByte(_BinWrt, 2, 1)
                    DotNetSupp.GenBinary.WriteUShort(_BinWrt, 26, 1)
                    DotNetSupp.GenBinary.WriteUInt32(_BinWrt, CUInt(_DatLst.Count), 1)
                    DotNetSupp.GenBinary.WriteUInt32(_BinWrt, 0, 5)
                    DotNetSupp.GenBinary.WriteDouble(_BinWrt, _SclVal, 1)
                    DotNetSupp.GenBinary.WriteDouble(_BinWrt, _SclVal, 1)
                    DotNetSupp.GenBinary.WriteDouble(_BinWrt, _SclVal, 1)
                    DotNetSupp.GenBinary.WriteDouble(_BinWrt, _MinEas, 1)
                    DotNetSupp.GenBinary.WriteDouble(_BinWrt, _MinNor, 1)
                    DotNetSupp.GenBinary.WriteDouble(_BinWrt, _MinElv, 1)
                    DotNetSupp.GenBinary.WriteDouble(_BinWrt, _MaxEas, 1)
                    DotNetSupp.GenBinary.WriteDouble(_BinWrt, _MinEas, 1)
                    DotNetSupp.GenBinary.WriteDouble(_BinWrt, _MaxNor, 1)
                    DotNetSupp.GenBinary.WriteDouble(_BinWrt, _MinNor, 1)
                    DotNetSupp.GenBinary.WriteDouble(_BinWrt, _MaxElv, 1)
                    DotNetSupp.GenBinary.WriteDouble(_BinWrt, _MinElv, 1)
                    Dim _DatPos As Integer = _BinWrt.BaseStream.Position
                    For _PntInd As Integer = 0 To _DatLst.Count - 1
                        Dim _OutRec As CloudSupport.CloudPoint = _DatLst(_PntInd)
                        ' Example: X 501234.567 with minimum 501200 gives 3456.7, stored as 3457.
                        ' A value more than about 21,474,836 units above its minimum exceeds the
                        ' Int32 range, and CInt throws OverflowException.
                        DotNetSupp.GenBinary.WriteInt32(_BinWrt, CInt((_OutRec.X - _MinEas) / _SclVal), 1)
                        DotNetSupp.GenBinary.WriteInt32(_BinWrt, CInt((_OutRec.Y - _MinNor) / _SclVal), 1)
                        DotNetSupp.GenBinary.WriteInt32(_BinWrt, CInt((_OutRec.Z - _MinElv) / _SclVal), 1)
                        DotNetSupp.GenBinary.WriteUShort(_BinWrt, CUShort(_OutRec.I), 1)
                        DotNetSupp.GenBinary.WriteByte(_BinWrt, 0, 1)
                        DotNetSupp.GenBinary.WriteByte(_BinWrt, CByte(_OutRec.C), 1)
                        DotNetSupp.GenBinary.WriteByte(_BinWrt, 0, 1)
                        DotNetSupp.GenBinary.WriteByte(_BinWrt, 0, 1)
                        DotNetSupp.GenBinary.WriteShort(_BinWrt, 0, 1)
                        DotNetSupp.GenBinary.WriteUShort(_BinWrt, _OutRec.R, 1)
                        DotNetSupp.GenBinary.WriteUShort(_BinWrt, _OutRec.G, 1)
                        DotNetSupp.GenBinary.WriteUShort(_BinWrt, _OutRec.B, 1)
                    Next
                    _BinWrt.Seek(_HdrPos, IO.SeekOrigin.Begin)
                    DotNetSupp.GenBinary.WriteUInt16(_BinWrt, CUShort(_DatPos), 1)
                    DotNetSupp.GenBinary.WriteUInt64(_BinWrt, CULng(_DatPos), 1)
                    _BinWrt.Close()
                End Using
                _ValRet = True
            Case ".LAZ"
                Dim _LazWrt As New LASzip.Net.laszip
                ' clean resets the writer's header and point. Each library call here returns 0 on
                ' success, and any failure before writing leaves _ValRet False.
                Dim _ErrCod As Integer = _LazWrt.clean()
                If _ErrCod = 0 Then
                    _LazWrt.header.point_data_format = 2
                    _LazWrt.header.point_data_record_length = 26
                    _LazWrt.header.number_of_point_records = CUInt(_DatLst.Count)
                    _LazWrt.header.extended_number_of_point_records = CULng(_DatLst.Count)
                    _LazWrt.header.min_x = _MinEas
                    _LazWrt.header.min_y = _MinNor
                    _LazWrt.header.min_z = _MinElv
                    _LazWrt.header.max_x = _MaxEas
                    _LazWrt.header.max_y = _MaxNor
                    _LazWrt.header.max_z = _MaxElv
                    ' Header offsets come from GenDouble.RoundBy applied to the minimums;
                    ' set_coordinates then stores each point relative to those offsets and the
                    ' header scale.
                    _LazWrt.header.x_offset = DotNetSupp.GenDouble.RoundBy(_MinEas, -1000)
                    _LazWrt.header.y_offset = DotNetSupp.GenDouble.RoundBy(_MinNor, -1000)
                    _LazWrt.header.z_offset = DotNetSupp.GenDouble.RoundBy(_MinElv, -100)
                    _ErrCod = _LazWrt.open_writer(FilNam, True)
                    If _ErrCod = 0 Then
                        Dim _CrdArr(2) As Double
                        For _PntInd As Integer = 0 To _DatLst.Count - 1
                            Dim _OutRec As CloudSupport.CloudPoint = _DatLst(_PntInd)
                            _CrdArr(0) = _OutRec.X
                            _CrdArr(1) = _OutRec.Y
                            _CrdArr(2) = _OutRec.Z
                            _LazWrt.set_coordinates(_CrdArr)
                            _LazWrt.point.classification = CByte(_OutRec.C)
                            ' Multiplying by 257 spreads 0 to 255 over the 16-bit range: 255 × 257
                            ' = 65535 and 128 × 257 = 32896.
                            _LazWrt.point.rgb(0) = CUShort(_OutRec.R * 257)
                            _LazWrt.point.rgb(1) = CUShort(_OutRec.G * 257)
                            _LazWrt.point.rgb(2) = CUShort(_OutRec.B * 257)
                            _LazWrt.point.rgb(3) = 255
                            _ErrCod = _LazWrt.write_point()
                            ' Writing stops at the first failed point, and the writer is still
                            ' closed. The result is True only when the last write returned 0; the
                            ' close code is not part of the result.
                            If _ErrCod <> 0 Then Exit For
                        Next
                        Dim _ClsCod As Integer = _LazWrt.close_writer()
                        _ValRet = IIf(_ErrCod = 0, True, False)
                        _LazWrt = Nothing
                    End If
                End If
            Case ".MPB"
                ' The code from Project.DwgCodeGet is written as the Int32 that follows the
                ' "MPB02" signature.
                Dim _DwgCod As Integer = DotNetSupp.GenStrings.ToInteger(Project.DwgCodeGet())
                Using _BinWrt As New IO.BinaryWriter(IO.File.Open(FilNam, IO.FileMode.Create), System.Text.Encoding.ASCII)
                    DotNetSupp.GenBinary.WriteString(_BinWrt, "MPB02", 0, False)
                    DotNetSupp.GenBinary.WriteInt32(_BinWrt, _DwgCod, 1)
                    ' Write with an Integer emits a four-byte count, which the MPB import reads
                    ' back with ReadInt32; the six bounds follow, minimums first.
                    _BinWrt.Write(_DatLst.Count)
                    _BinWrt.Write(_MinEas)
                    _BinWrt.Write(_MinNor)
                    _BinWrt.Write(_MinElv)
                    _BinWrt.Write(_MaxEas)
                    _BinWrt.Write(_MaxNor)
                    _BinWrt.Write(_MaxElv)
                    For _PntInd As Integer = 0 To _DatLst.Count - 1
                        Dim _OutRec As CloudSupport.CloudPoint = _DatLst(_PntInd)
                        DotNetSupp.GenBinary.WriteDouble(_BinWrt, _OutRec.X, 1)
                        DotNetSupp.GenBinary.WriteDouble(_BinWrt, _OutRec.Y, 1)
                        DotNetSupp.GenBinary.WriteDouble(_BinWrt, _OutRec.Z, 1)
                        ' Each record is 36 bytes: three Doubles, Int32 intensity, then Int16
                        ' class and three Int16 color values, the "02" layout the import reads.
                        DotNetSupp.GenBinary.WriteInt32(_BinWrt, _OutRec.I, 1)
                        DotNetSupp.GenBinary.WriteInt16(_BinWrt, _OutRec.C, 1)
                        DotNetSupp.GenBinary.WriteInt16(_BinWrt, _OutRec.R, 1)
                        DotNetSupp.GenBinary.WriteInt16(_BinWrt, _OutRec.G, 1)
                        DotNetSupp.GenBinary.WriteInt16(_BinWrt, _OutRec.B, 1)
                    Next
                    _BinWrt.Close()
                End Using
                _ValRet = True
            Case ".PCD"
                Using _StrWrt As New IO.StreamWriter(FilNam, False, System.Text.Encoding.ASCII)
                    _StrWrt.WriteLine("# .PCD v.7 - Point Cloud Data file format")
                    _StrWrt.WriteLine("VERSION .7")
                    ' The rgb field is listed only when HasColor is on, and the data loop below
                    ' writes a fourth value under the same test.
                    _StrWrt.WriteLine("FIELDS x y z" & IIf(_HasCol, " rgb", ""))
                    _StrWrt.WriteLine("SIZE 4 4 4 4")
                    _StrWrt.WriteLine("TYPE F F F F")
                    _StrWrt.WriteLine("COUNT 1 1 1 1")
                    ' WIDTH and HEIGHT hold the east and north spans of the extents. The PCD
                    ' import reads these lines by position and does not use them.
                    _StrWrt.WriteLine("WIDTH " & (_MaxEas - _MinEas))
                    _StrWrt.WriteLine("HEIGHT " & (_MaxNor - _MinNor))
                    _StrWrt.WriteLine("VIEWPOINT 0 0 0 1 0 0 0")
                    _StrWrt.WriteLine("POINTS " & _DatLst.Count)
                    _StrWrt.WriteLine("DATA ascii")
                    If Not _HasCol Then
                        For _PntInd As Integer = 0 To _DatLst.Count - 1
                            Dim _OutRec As CloudSupport.CloudPoint = _DatLst(_PntInd)
                            ' These format strings use the writer's current culture, unlike the
                            ' CSV branch, so number formatting follows the machine's locale.
                            _StrWrt.WriteLine("{0} {1} {2}", _OutRec.X, _OutRec.Y, _OutRec.Z)
                        Next
                    Else
                        For _PntInd As Integer = 0 To _DatLst.Count - 1
                            Dim _OutRec As CloudSupport.CloudPoint = _DatLst(_PntInd)
                            ' Color is packed as red × 65536 + green × 256 + blue, so red 255,
                            ' green 128, blue 0 gives 16744448, the packing the PCD import
                            ' unpacks.
                            Dim _RgbVal As Integer = (CInt(_OutRec.R) << 16) Or (CInt(_OutRec.G) << 8) Or _OutRec.B
                            _StrWrt.WriteLine("{0} {1} {2} {3}", _OutRec.X, _OutRec.Y, _OutRec.Z, _RgbVal)
                        Next
                    End If
                    _StrWrt.Close()
                End Using
                _ValRet = True
            Case ".PTS"
                Using _StrWrt As New IO.StreamWriter(FilNam, False, System.Text.Encoding.ASCII)
                    ' The first line is the record count, which the PTS import reads with Val
                    ' before the records.
                    _StrWrt.WriteLine(_DatLst.Count)
                    For _PntInd As Integer = 0 To _DatLst.Count - 1
                        Dim _OutRec As CloudSupport.CloudPoint = _DatLst(_PntInd)
                        _StrWrt.WriteLine("{0} {1} {2} {3} {4} {5} {6}", _OutRec.X, _OutRec.Y, _OutRec.Z, _OutRec.C, _OutRec.R, _OutRec.G, _OutRec.B)
                    Next
                    _StrWrt.Close()
                End Using
                _ValRet = True
            Case ".XYZ"
                Using _StrWrt As New IO.StreamWriter(FilNam, False, System.Text.Encoding.ASCII)
                    For _PntInd As Integer = 0 To _DatLst.Count - 1
                        Dim _OutRec As CloudSupport.CloudPoint = _DatLst(_PntInd)
                        ' Output is space-separated, which the XYZ import's separator detection
                        ' picks up as space.
                        _StrWrt.WriteLine("{0} {1} {2}", _OutRec.X, _OutRec.Y, _OutRec.Z)
                    Next
                    _StrWrt.Close()
                End Using
                _ValRet = True
            Case ".XYZC"
                Using _StrWrt As New IO.StreamWriter(FilNam, False, System.Text.Encoding.ASCII)
                    For _PntInd As Integer = 0 To _DatLst.Count - 1
                        Dim _OutRec As CloudSupport.CloudPoint = _DatLst(_PntInd)
                        _StrWrt.WriteLine("{0} {1} {2} {3}", _OutRec.X, _OutRec.Y, _OutRec.Z, _OutRec.C)
                    Next
                    _StrWrt.Close()
                End Using
                _ValRet = True
            Case ".XYZI"
                Using _StrWrt As New IO.StreamWriter(FilNam, False, System.Text.Encoding.ASCII)
                    For _PntInd As Integer = 0 To _DatLst.Count - 1
                        Dim _OutRec As CloudSupport.CloudPoint = _DatLst(_PntInd)
                        _StrWrt.WriteLine("{0} {1} {2} {3}", _OutRec.X, _OutRec.Y, _OutRec.Z, _OutRec.I)
                    Next
                    _StrWrt.Close()
                End Using
                _ValRet = True
        End Select
        Return _ValRet
    End Function
    ''' <summary>
    ''' Tests whether the box in the six extent fields overlaps Limits, failing as soon as the box
    ''' lies wholly beyond a limit on one axis. For example, limits of X 1000 to 2000 and a file
    ''' range of X 2500 to 3000 fail because 2500 &gt; 2000. It is called right after an import
    ''' loads header bounds into those fields, and always passes when no limits are set.
    ''' </summary>
    Private Function HeaderPass() As Boolean
        If _LimAct = True Then
            Dim _PassVal As Boolean = True
            If _MaxEas < _LimExt.MinPoint.X Then
                _PassVal = False
            ElseIf _MinEas > _LimExt.MaxPoint.X Then
                _PassVal = False
            ElseIf _MaxNor < _LimExt.MinPoint.Y Then
                _PassVal = False
            ElseIf _MinNor > _LimExt.MaxPoint.Y Then
                _PassVal = False
            ElseIf _MaxElv < _LimExt.MinPoint.Z Then
                _PassVal = False
            ElseIf _MinElv > _LimExt.MaxPoint.Z Then
                _PassVal = False
            End If
            Return _PassVal
        Else : Return True
        End If
    End Function
    Private Sub UpdateExtents(ByVal AddRec As CloudSupport.CloudPoint)
        Dim _AddVal As Boolean = True
        ' With limits active, only a point that SupExtExtents3d.Encloses accepts widens the
        ' bounds; the caller stores the record either way.
        If _LimAct = True Then _AddVal = SupExtExtents3d.Encloses(_LimExt, New Point3d(AddRec.X, AddRec.Y, AddRec.Z), False)
        If _AddVal = True Then
            _MinNor = Math.Min(_MinNor, AddRec.Y)
            _MaxNor = Math.Max(_MaxNor, AddRec.Y)
            _MinEas = Math.Min(_MinEas, AddRec.X)
            _MaxEas = Math.Max(_MaxEas, AddRec.X)
            _MinElv = Math.Min(_MinElv, AddRec.Z)
            _MaxElv = Math.Max(_MaxElv, AddRec.Z)
        End If
    End Sub
    Private Sub MarkClass(ByVal ClsVal As Integer)
        ' Values outside 0 to 255 are not recorded in the array, but any call still turns
        ' HasClassifications on.
        If ClsVal >= 0 AndAlso ClsVal <= 255 Then _ClsArr(ClsVal) = 1
        _HasCls = True
    End Sub
    ''' <summary>
    ''' Set the classification value for all file data.
    ''' </summary>
    ''' <param name="ClaVal">Classification value</param>
    Sub SetClassValue(ByVal ClaVal As Short)
        ' Every record, including those marked removed, gets the new class. MarkClass is not
        ' called, so HasClass and HasClassifications are not updated.
        Dim _UpdRec As New CloudSupport.CloudPoint
        For _PntInd = 0 To _DatLst.Count - 1
            _UpdRec = _DatLst(_PntInd)
            _UpdRec.C = ClaVal : _DatLst(_PntInd) = _UpdRec
        Next
    End Sub
    ''' <summary>
    ''' After disposal _DatLst is Nothing, so any later member that touches the records throws
    ''' NullReferenceException. _Disposed is set on every call, so a second call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal Disposing As Boolean)
        If Not _Disposed Then
            If Disposing Then
                _DatLst.Clear()
                _DatLst = Nothing
            End If
        End If
        _Disposed = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' SuppressFinalize after Dispose(True) follows the standard .NET dispose pattern.
        GC.SuppressFinalize(Me)
    End Sub
End Class
