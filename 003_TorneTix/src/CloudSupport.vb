' Supports point-cloud handling with a fixed-layout point record, lists of file formats for import
' and export dialogs, text names for classification codes, extraction of a class value from a
' packed byte, and conversion of a point's RGB values to a color. The filter lists both come from
' one table whose flag pair marks import and export capability. The remaining functions are
' independent.
Imports DotNetSupp
Imports System.Runtime.InteropServices

Public Module CloudSupport

    ''' <summary>
    ''' Sequential layout keeps the field order shown, which matters wherever the record is
    ''' marshalled or read as raw bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure CloudPoint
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
        ''' The northing comes before the easting in the arguments but is stored in Y, with the
        ''' easting in X: New(2, 5000.0, 300.0, 12.5) gives X = 300, Y = 5000, Z = 12.5, C = 2. S is
        ''' set to 1, and I, R, G and B stay zero.
        ''' </summary>
        Public Sub New(ByVal ClsVal As Short,
                       ByVal NorVal As Double,
                       ByVal EasVal As Double,
                       ByVal ElvVal As Double)
            S = 1
            C = ClsVal
            X = EasVal
            Y = NorVal
            Z = ElvVal
        End Sub
    End Structure

    Public Enum FactorMode
        None = 0
        Add = 1
        Subtract = 2
        Multiply = 3
        Divide = 4
        Invert = 5
    End Enum

    ''' <summary>
    ''' Item1 marks a format as importable and Item2 as exportable. E57 and PCG are import-only;
    ''' every other format allows both.
    ''' </summary>
    Private Function CldFiltDict() As SortedDictionary(Of String, GenBoolean.BooleanPair)
        Dim ResDic As New SortedDictionary(Of String, GenBoolean.BooleanPair)
        ResDic.Add("ASTM E57 Point Cloud (*.e57)",
                   New GenBoolean.BooleanPair(True, False))
        ResDic.Add("Autodesk Point Cloud File (*.pcg)",
                   New GenBoolean.BooleanPair(True, False))
        ResDic.Add("Comma Separated X,Y,Z Values (*.csv)",
                   New GenBoolean.BooleanPair(True, True))
        ResDic.Add("Generic XYZ Mass Points (*.xyz)",
                   New GenBoolean.BooleanPair(True, True))
        ResDic.Add("Generic XYZc Mass Points (*.xyzc)",
                   New GenBoolean.BooleanPair(True, True))
        ResDic.Add("Generic XYZi Mass Points (*.xyzi)",
                   New GenBoolean.BooleanPair(True, True))
        ResDic.Add("Leica Cyclone Point Scan (*.pts)",
                   New GenBoolean.BooleanPair(True, True))
        ResDic.Add("Lidar Light Detection And Ranging (*.las)",
                   New GenBoolean.BooleanPair(True, True))
        ResDic.Add("LasZip Compressed Lidar (*.laz)",
                   New GenBoolean.BooleanPair(True, True))
        ResDic.Add("Mass Points Binary (*.mpb)",
                   New GenBoolean.BooleanPair(True, True))
        ResDic.Add("Point Cloud Data Ascii (*.pcd)",
                   New GenBoolean.BooleanPair(True, True))
        ResDic.Add("Topcon Point Cloud File (*.cl3)",
                   New GenBoolean.BooleanPair(True, True))
        Return ResDic
    End Function

    Public Function CldImportFilters() As List(Of String)
        Dim ResLst As New List(Of String)
        For Each Kvp As KeyValuePair(Of String, GenBoolean.BooleanPair) In CldFiltDict()
            If (Kvp.Value.Item1) Then
                ResLst.Add(Kvp.Key)
            End If
        Next
        ResLst.Sort()
        Return ResLst
    End Function

    ''' <summary>
    ''' Export entries come out in the dictionary's sorted key order.
    ''' </summary>
    Public Function CldExportFilters() As List(Of String)
        Dim ResLst As New List(Of String)
        For Each Kvp As KeyValuePair(Of String, GenBoolean.BooleanPair) In CldFiltDict()
            If (Kvp.Value.Item2) Then
                ResLst.Add(Kvp.Key)
            End If
        Next
        Return ResLst
    End Function

    ''' <summary>
    ''' Maps a class number to its name for codes 0 to 18; any higher value gives "Undefined Class".
    ''' </summary>
    Public Function CldClassString(ByVal ClaNum As Byte) As String
        Dim ResStr As String = ""
        Select Case ClaNum
            Case 0 : ResStr = "Created, never classified" : Exit Select
            Case 1 : ResStr = "Unclassified" : Exit Select
            Case 2 : ResStr = "Ground" : Exit Select
            Case 3 : ResStr = "Low vegetation" : Exit Select
            Case 4 : ResStr = "Medium vegetation" : Exit Select
            Case 5 : ResStr = "High vegetation" : Exit Select
            Case 6 : ResStr = "Buildings" : Exit Select
            Case 7 : ResStr = "Low point" : Exit Select
            Case 8 : ResStr = "Model key point" : Exit Select
            Case 9 : ResStr = "Water" : Exit Select
            Case 10 : ResStr = "Rail" : Exit Select
            Case 11 : ResStr = "Road Surface" : Exit Select
            Case 12 : ResStr = "Reserved" : Exit Select
            Case 13 : ResStr = "Wire - Guard (Shield)" : Exit Select
            Case 14 : ResStr = "Wire - Conductor (Phase)" : Exit Select
            Case 15 : ResStr = "Transmission Tower" : Exit Select
            Case 16 : ResStr = "Wire-Structure Connector (Insulator)" : Exit Select
            Case 17 : ResStr = "Bridge Deck" : Exit Select
            Case 18 : ResStr = "High Noise" : Exit Select
            Case Else : ResStr = "Undefined Class" : Exit Select
        End Select
        Return ResStr
    End Function

    ''' <summary>
    ''' Keeps only the lowest five bits, so the result ranges from 0 to 31. For example, byte 130
    ''' (binary 10000010) has only bit 1 set among those five, giving 2.
    ''' </summary>
    Public Function ClassValue(ByVal BitCod As Byte) As Byte
        Dim ResNum As Byte = 0
        Dim Bits As New Collections.BitArray(New Byte() {BitCod})
        If (Bits.Get(0)) Then
            ResNum += 1
        End If
        If (Bits.Get(1)) Then
            ResNum += 2
        End If
        If (Bits.Get(2)) Then
            ResNum += 4
        End If
        If (Bits.Get(3)) Then
            ResNum += 8
        End If
        If (Bits.Get(4)) Then
            ResNum += 16
        End If
        Return ResNum
    End Function

    Public Function CloudColor(ByRef ChkRec As CloudPoint) As System.Drawing.Color
        ' Alpha is fixed at 255, so the color is always fully opaque.
        Return System.Drawing.Color.FromArgb(255, ChkRec.R, ChkRec.G, ChkRec.B)
    End Function

End Module
