' Supplies point cloud helpers: file filter lists for import and export dialogs, class code
' decoding into labels, conversion of color bytes into a Color, and a point record structure.
' CldFiltDict is the single table that both filter lists read; its first flag marks a format for
' import and its second for export. ClassValue extracts a class code from a byte, and
' CldClassString turns that code into text.
Imports System.Drawing
Public Module CloudSupport
    Private Function CldFiltDict() As SortedDictionary(Of String, DotNetSupp.GenBoolean.BooleanPair)
        ' Each flag pair is (import, export). For example, .e57 and .pcg are import-only, while
        ' every other format is offered both ways.
        Dim FilDic = New SortedDictionary(Of String, DotNetSupp.GenBoolean.BooleanPair) From {
            {"ASTM E57 Point Cloud (*.e57)", New DotNetSupp.GenBoolean.BooleanPair(True, False)},
            {"Autodesk Point Cloud File (*.pcg)", New DotNetSupp.GenBoolean.BooleanPair(True, False)},
            {"Comma Separated X,Y,Z Values (*.csv)", New DotNetSupp.GenBoolean.BooleanPair(True, True)},
            {"Generic XYZ Mass Points (*.xyz)", New DotNetSupp.GenBoolean.BooleanPair(True, True)},
            {"Generic XYZc Mass Points (*.xyzc)", New DotNetSupp.GenBoolean.BooleanPair(True, True)},
            {"Generic XYZi Mass Points (*.xyzi)", New DotNetSupp.GenBoolean.BooleanPair(True, True)},
            {"Leica Cyclone Point Scan (*.pts)", New DotNetSupp.GenBoolean.BooleanPair(True, True)},
            {"Lidar Light Detection And Ranging (*.las)", New DotNetSupp.GenBoolean.BooleanPair(True, True)},
            {"LasZip Compressed Lidar (*.laz)", New DotNetSupp.GenBoolean.BooleanPair(True, True)},
            {"Mass Points Binary (*.mpb)", New DotNetSupp.GenBoolean.BooleanPair(True, True)},
            {"Point Cloud Data Ascii (*.pcd)", New DotNetSupp.GenBoolean.BooleanPair(True, True)},
            {"Topcon Point Cloud File (*.cl3)", New DotNetSupp.GenBoolean.BooleanPair(True, True)}}
        Return FilDic
    End Function
    Public Function CldImportFilters() As List(Of String)
        Dim ImpFilters = New List(Of String)
        For Each C In CldFiltDict()
            If C.Value.Item1 Then ImpFilters.Add(C.Key)
        Next
        ' The import list is sorted explicitly; the export list keeps the dictionary's key order.
        ImpFilters.Sort()
        Return ImpFilters
    End Function
    Public Function CldExportFilters() As List(Of String)
        Dim ImpFilters = New List(Of String)
        For Each C In CldFiltDict()
            If C.Value.Item2 Then ImpFilters.Add(C.Key)
        Next
        Return ImpFilters
    End Function
    Public Function CldClassString(ByVal ClaNum As Byte) As String
        Dim ClsString As String = ""
        ' Codes 0 to 18 have labels; anything else, including the 19 to 31 that ClassValue can
        ' return, maps to "Undefined Class".
        Select Case ClaNum
            Case 0 : ClsString = "Created, never classified"
            Case 1 : ClsString = "Unclassified"
            Case 2 : ClsString = "Ground"
            Case 3 : ClsString = "Low vegetation"
            Case 4 : ClsString = "Medium vegetation"
            Case 5 : ClsString = "High vegetation"
            Case 6 : ClsString = "Buildings"
            Case 7 : ClsString = "Low point"
            Case 8 : ClsString = "Model key point"
            Case 9 : ClsString = "Water"
            Case 10 : ClsString = "Rail"
            Case 11 : ClsString = "Road Surface"
            Case 12 : ClsString = "Reserved"
            Case 13 : ClsString = "Wire - Guard (Shield)"
            Case 14 : ClsString = "Wire - Conductor (Phase)"
            Case 15 : ClsString = "Transmission Tower"
            Case 16 : ClsString = "Wire-Structure Connector (Insulator)"
            Case 17 : ClsString = "Bridge Deck"
            Case 18 : ClsString = "High Noise"
            Case Else : ClsString = "Undefined Class"
        End Select
        Return ClsString
    End Function
    Public Function ClassValue(ByVal BitCod As Byte) As Byte
        Dim CldVal As Byte = 0
        ' Only the low five bits are summed, giving a code from 0 to 31. For example, 37 (binary
        ' 100101) has bits 0, 2 and 5 set, which yields 1 + 4 = 5, because bit 5 is ignored.
        Dim CldBit = New BitArray(New Byte() {BitCod})
        If CldBit.Item(0) Then CldVal += 1
        If CldBit.Item(1) Then CldVal += 2
        If CldBit.Item(2) Then CldVal += 4
        If CldBit.Item(3) Then CldVal += 8
        If CldBit.Item(4) Then CldVal += 16
        Return CldVal
    End Function
    Public Function CloudColor(ByRef ChkRec As CloudPoint) As Color
        ' Alpha is fixed at 255, so the color is always opaque.
        Return Color.FromArgb(255, ChkRec.R, ChkRec.G, ChkRec.B)
    End Function
    Structure CloudPoint
        Public S As Byte
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public I As Short
        Public C As Short
        Public R As Byte
        Public G As Byte
        Public B As Byte
        ''' <summary>
        ''' X receives the easting argument and Y the northing argument, the reverse of the
        ''' parameter order. S is set to 1, whereas a default-constructed value leaves S at 0.
        ''' </summary>
        Sub New(ByVal ClsVal As Short, ByVal NorVal As Double, ByVal EasVal As Double, ByVal ElvVal As Double)
            S = 1
            C = ClsVal
            X = EasVal
            Y = NorVal
            Z = ElvVal
        End Sub
    End Structure
    Enum FactorMode
        None
        Add
        Subtract
        Multiply
        Divide
        Invert
    End Enum
End Module
