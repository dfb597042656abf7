Imports Autodesk.AutoCAD.Colors
Imports DotNetSupp

''' <summary>
''' A module for color conversion functions.
''' </summary>
Public Module SupExtColor
    ''' <summary>
    ''' ACI 256 means ByLayer and ACI 0 means ByBlock.
    ''' </summary>
    Public Const ColorByLayer As Integer = 256
    Public Const ColorByBlock As Integer = 0
    Public Function ACI2RGB(ByVal AciCol As Integer) As Long
        ' The sign of the index is dropped before the lookup, so -1 and 1 give the same RGB value.
        Return GenColor.ECL2RGB(Autodesk.AutoCAD.Colors.EntityColor.LookUpRgb(System.Math.Abs(AciCol)))
    End Function
    Public Function ACI2System(ByVal AciCol As Integer) As System.Drawing.Color
        Return Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, AciCol).ColorValue
    End Function
    Public Function ByLayerColor() As Autodesk.AutoCAD.Colors.Color
        Return Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, SupExtColor.ColorByLayer)
    End Function
    Public Function ClosestACI(ByVal ChkCol As System.Drawing.Color) As Integer
        ' Pure black is mapped to index 7 instead of being passed to the lookup.
        If ChkCol.R = 0 AndAlso ChkCol.G = 0 AndAlso ChkCol.B = 0 Then Return 7
        Return Autodesk.AutoCAD.Colors.EntityColor.LookUpAci(ChkCol.R, ChkCol.G, ChkCol.B)
    End Function
    Public Function Color2System(ByVal ColVal As Autodesk.AutoCAD.Colors.Color) As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(ColVal.Red, ColVal.Green, ColVal.Blue)
    End Function
    Public Function String2Color(ByVal ColStr As String) As Autodesk.AutoCAD.Colors.Color
        Dim TmpCol As New Autodesk.AutoCAD.Colors.Color
        ' With four parts the first one is ignored and the last three are taken as red, green and
        ' blue. Any other count of parts returns a new, unset Color.
        If ColStr.Contains(",") Then
            Dim ColLst As New List(Of String)(ColStr.Split(","))
            If ColLst.Count = 3 Then
                TmpCol = Autodesk.AutoCAD.Colors.Color.FromRgb(CInt(ColLst(0)), CInt(ColLst(1)), CInt(ColLst(2)))
            ElseIf ColLst.Count = 4 Then
                TmpCol = Autodesk.AutoCAD.Colors.Color.FromRgb(CInt(ColLst(1)), CInt(ColLst(2)), CInt(ColLst(3)))
            End If
        Else
            ' The text is converted implicitly to an index number, so text that is not numeric
            ' raises an error here.
            TmpCol = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, ColStr)
        End If
        Return TmpCol
    End Function
    Public Function String2Index(ByVal ColStr As String) As Integer
        ' Index 7 is the result for invalid text, unknown names and comma lists that do not have
        ' three parts.
        Dim ColInt As Integer = 7
        If GenStrings.IsValid(ColStr) Then
            Select Case ColStr.ToUpper
                Case "BYBLOCK" : ColInt = 0
                Case "RED" : ColInt = 1
                Case "YELLOW" : ColInt = 2
                Case "GREEN" : ColInt = 3
                Case "CYAN" : ColInt = 4
                Case "BLUE" : ColInt = 5
                Case "MAGENTA" : ColInt = 6
                Case "WHITE" : ColInt = 7
                Case "BYLAYER" : ColInt = SupExtColor.ColorByLayer
                Case Else
                    ' Numeric text is used as the index as it stands; text that is neither a known
                    ' name nor a number keeps 7.
                    If Not ColStr.Contains(",") Then
                        If IsNumeric(ColStr) Then ColInt = GenStrings.ToInteger(ColStr)
                    Else
                        Dim ColLst As New List(Of String)(ColStr.Split(","))
                        If ColLst.Count = 3 Then
                            ' Implicit conversion to Byte raises an error for parts outside 0 to
                            ' 255 or parts that are not numeric.
                            Dim RedVal As Byte = ColLst(0)
                            Dim GreVal As Byte = ColLst(1)
                            Dim BluVal As Byte = ColLst(2)
                            ColInt = EntityColor.LookUpAci(RedVal, GreVal, BluVal)
                        End If
                    End If
            End Select
        End If
        Return ColInt
    End Function
    Public Function String2System(ByVal ColStr As String) As System.Drawing.Color
        Dim ColLng As Long = 0
        If ColStr.Contains(",") Then
            Dim ColArr As String() = ColStr.Split(",")
            If ColArr.Length = 3 Then
                ' RGB packs red in the low byte, the order FromOle reads. For example, "255,0,0"
                ' gives 255, which is red. Other counts of parts leave 0, which gives black.
                ColLng = RGB(ColArr(0), ColArr(1), ColArr(2))
            End If
        Else
            ' Text without commas is treated as an index number and looked up as RGB.
            ColLng = GenColor.ECL2RGB(EntityColor.LookUpRgb(ColStr))
        End If
        Return System.Drawing.ColorTranslator.FromOle(ColLng)
    End Function
    Public Function System2Color(ByVal ColVal As System.Drawing.Color) As Autodesk.AutoCAD.Colors.Color
        Return Autodesk.AutoCAD.Colors.Color.FromRgb(ColVal.R, ColVal.G, ColVal.B)
    End Function
End Module
