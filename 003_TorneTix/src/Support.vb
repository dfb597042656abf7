' Picks a display color for a slope value from a threshold-keyed dictionary.
Imports Autodesk.AutoCAD.Geometry

Module Support

    Public Function RangeColor(ByVal ChkDIc As Dictionary(Of Double, Color), ByVal SlpVal As Double) As System.Drawing.Color
        Dim OutCol As Color = Color.Black
        For Each KvpLoc As KeyValuePair(Of Double, Color) In ChkDIc
            ' Compares magnitudes; the last matching entry in enumeration order wins, and black is
            ' returned when none match.
            If Math.Abs(SlpVal) >= KvpLoc.Key Then
                OutCol = KvpLoc.Value
            End If
        Next
        Return OutCol
    End Function

End Module
