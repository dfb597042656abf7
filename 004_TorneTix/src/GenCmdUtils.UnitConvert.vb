' Converts a value typed in an alternate unit system into the drawing's units and sends the result
' to the command line as typed input. The chosen alternate unit ID is stored in the registry and
' offered as the default on the next run.
Imports Aed = Autodesk.AutoCAD.EditorInput

Partial Public Module GenCmdUtils

    Public Sub UnitConvert()
        Dim UserUnits As Integer = Project.SystemDetails("").UniVal
        Dim AlternateInteger As New Aed.PromptIntegerOptions(
                                            "DS> Alternate Units:")
        AlternateInteger.DefaultValue =
            CInt(
            DotNetSupp.GenRegistry.RegGetValue("C3DTools", "AppGenSet",
                        "AltUni", UserUnits))

        Dim AlternateUnits As Aed.PromptIntegerResult =
            SupExtEditor.ActEdt.GetInteger(AlternateInteger)

        If AlternateUnits.Status = Aed.PromptStatus.OK Then
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "AppGenSet",
                        "AltUni", AlternateUnits.Value)
            ' UnitScale gets the alternate units first and the drawing units second; with a factor
            ' of 0.3048, an entry of 10 sends 3.048.
            Dim UnitDouble As Double =
                 SupExtUnits.UnitScale(AlternateUnits.Value, UserUnits)
            SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                    ">>DS> Resulting Scale Factor: " & UnitDouble.ToString(), True)

            Dim ConvertOptions As New Aed.PromptDoubleOptions(
                                          vbCrLf & "DS> Convert Value:")
            Dim ConvertResult As Aed.PromptDoubleResult =
                    SupExtEditor.ActEdt.GetDouble(ConvertOptions)
            If ConvertResult.Status = Aed.PromptStatus.OK Then
                Dim AlternativeVAlue As Double =
                    ConvertResult.Value * UnitDouble
                ' Invariant culture keeps a period as the decimal separator whatever the locale;
                ' the trailing carriage return submits the value.
                Dim ComandString As String = AlternativeVAlue.ToString(Globalization.CultureInfo.InvariantCulture) & vbCr
                SupExtEditor.SendCommand(SupExtEditor.ActEdt,
                                       ComandString, False, True, True)
            End If
        End If

    End Sub
End Module
