' Converts drawing unit codes between numbers, display names and scale factors, and defines a
' small vertex record. UnitEnum uses the host's INSUNITS codes 0–21, plus negative codes for
' degrees and for US survey rods, links and chains. UnitName and UnitScale treat -1 as a request
' to read the current INSUNITS system variable. UnitValue returns -1 for any name it does not
' know, so an unrecognised name passed back into those functions resolves to the drawing's own
' units. UnitScale uses fixed factors for the survey units and hands every other pair to the
' host's UnitsConverter.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Module SupExtUnits


    '....................
    ' Variables
    '....................

    Public Enum UnitEnum
        '''<summary>Degrees Decimal</summary>
        Degrees = -6
        '''<summary>US Survey Rods</summary>
        Rods = -5
        '''<summary>US Survey Links</summary>
        Links = -4
        '''<summary>US Survey Chains</summary>
        Chains = -3
        '''<summary>Unitless</summary>
        Unspecified = 0
        '''<summary>Feet</summary>
        Output = 2
        '''<summary>Inches</summary>
        Inches = 1
        '''<summary>Feet</summary>
        Feet = 2
        '''<summary>Miles</summary>
        Miles = 3
        '''<summary>MIllimeters</summary>
        Millimeters = 4
        '''<summary>Centimeters</summary>
        Centimeters = 5
        '''<summary>Meters</summary>
        Meters = 6
        '''<summary>Kilometers</summary>
        Kilometers = 7
        '''<summary>Microinches</summary>
        Microinches = 8
        '''<summary>Mils</summary>
        Mils = 9
        '''<summary>Yards</summary>
        Yards = 10
        '''<summary>Angstroms</summary>
        Angstroms = 11
        '''<summary>Nanometerss</summary>
        Nanometers = 12
        '''<summary>Microns</summary>
        Microns = 13
        '''<summary>Decimeters</summary>
        Decimeters = 14
        '''<summary>Dekameters</summary>
        Dekameters = 15
        '''<summary>Hectometers</summary>
        Hectometers = 16
        '''<summary>Gigameters</summary>
        Gigameters = 17
        '''<summary>Astronomical</summary>
        Astronomical = 18
        '''<summary>Light Years</summary>
        LightYears = 19
        '''<summary>Parsecs</summary>
        Parsecs = 20
        '''<summary>Feet</summary>
        'USA Surveyor Feet = InternationalFeet / 0.999998
        SurveyFeetUS = 21
    End Enum

    '....................
    ' Support Functions
    '....................

    'FUNCTION to return minimum unit value

    Public Function UnitMin() As Integer
        Return UnitEnum.Degrees
    End Function

    'FUNCTION to return maximum unit value

    Public Function UnitMax() As Integer
        ' UnitList relies on this being 21 so that it adds every code from 0 up.
        Return UnitEnum.SurveyFeetUS
    End Function

    'FUNCTION to return list of holding valid unit values

    Public Function UnitList() As List(Of Integer)

        Dim Lst As New List(Of Integer)

        ' The negative codes come first, ending with -2, which matches what UnitValue returns for
        ' international feet.
        Lst.AddRange(New Integer() _
            {UnitEnum.Degrees, UnitEnum.Rods, _
             UnitEnum.Links, UnitEnum.Chains, _
             -2} _
            )

        ' Adds 0 through UnitMax, so the list holds 27 entries: -6, -5, -4, -3 and -2, then 0 to
        ' 21. It leaves out -1, which UnitName and UnitScale read as the current drawing units.
        For i As Integer = 0 To UnitMax()
            Lst.Add(i)
        Next

        Return Lst

    End Function

    'FUNCTION to return unit string from system value or presets

    Public Function UnitName(Optional ByVal UniNum As UnitEnum = -1) As String

        Dim UniNam As String = "Other"

        ' -1 is the default, so a call with no argument names the active drawing's INSUNITS value.
        If UniNum = -1 Then
            UniNum = CInt(Application.GetSystemVariable("INSUNITS"))
        End If

        ' Cases match by value, so Output (2) yields "Feet". Any code without a case, such as -2
        ' or anything above 21, keeps the starting label "Other".
        Select Case UniNum
            Case UnitEnum.Degrees : UniNam = "Degrees"
            Case UnitEnum.Rods : UniNam = "Rods"
            Case UnitEnum.Links : UniNam = "Links"
            Case UnitEnum.Chains : UniNam = "Chains"
            Case UnitEnum.Unspecified : UniNam = "Unitless"
            Case UnitEnum.Inches : UniNam = "Inches"
            Case UnitEnum.Output : UniNam = "Feet"
            Case UnitEnum.Miles : UniNam = "Miles"
            Case UnitEnum.Millimeters : UniNam = "Millimeters"
            Case UnitEnum.Centimeters : UniNam = "Centimeters"
            Case UnitEnum.Meters : UniNam = "Meters"
            Case UnitEnum.Kilometers : UniNam = "Kilometers"
            Case UnitEnum.Microinches : UniNam = "Microinches"
            Case UnitEnum.Mils : UniNam = "Mils"
            Case UnitEnum.Yards : UniNam = "Yards"
            Case UnitEnum.Angstroms : UniNam = "Angstroms"
            Case UnitEnum.Nanometers : UniNam = "Nanometers"
            Case UnitEnum.Microns : UniNam = "Microns"
            Case UnitEnum.Decimeters : UniNam = "Decimeters"
            Case UnitEnum.Dekameters : UniNam = "Dekameters"
            Case UnitEnum.Hectometers : UniNam = "Hectometers"
            Case UnitEnum.Gigameters : UniNam = "Gigameters"
            Case UnitEnum.Astronomical : UniNam = "Astronomical Units"
            Case UnitEnum.LightYears : UniNam = "Light Years"
            Case UnitEnum.Parsecs : UniNam = "Parsecs"
            Case UnitEnum.SurveyFeetUS : UniNam = "SurveyFeetUS"
        End Select
        Return UniNam
    End Function

    'FUNCTION to return the scale factor to convert from a source unit value to a target unit value

    Public Function UnitScale(ByVal SrcUni As Integer, ByVal TarUni As Integer) As Double

        ' Equal codes return before any lookup, so UnitScale(-1, -1) gives 1 without reading
        ' INSUNITS.
        If SrcUni = TarUni Then Return 1.0#


        ' Because of the ElseIf, only one side is resolved; both cannot be -1 here, since equal
        ' codes have already returned.
        If SrcUni = -1 Then
            SrcUni = CInt(Application.GetSystemVariable("INSUNITS"))
        ElseIf TarUni = -1 Then
            TarUni = CInt(Application.GetSystemVariable("INSUNITS"))
        End If

        Dim Scl As Double
        ' The factor multiplies a source value: 3 chains to feet is 3 * 66 = 198 feet. Each fixed
        ' pair below works in one direction only, so a reversed pair such as Feet to Chains goes
        ' to the host converter.
        If SrcUni = UnitEnum.Chains And TarUni = UnitEnum.Inches Then
            Scl = 66 * 12 'Chain (US_Survey) to Inch (International)
        ElseIf SrcUni = UnitEnum.Chains And TarUni = UnitEnum.Feet Then
            Scl = 66 'Chain (US_Survey) to Foot (International)
        ElseIf SrcUni = UnitEnum.Chains And TarUni = UnitEnum.Meters Then
            Scl = 20.1168 'Chain (US_Survey) to Meter (International)

        ElseIf SrcUni = UnitEnum.Links And TarUni = UnitEnum.Inches Then
            Scl = 7.92 'Link (US_Survey) to Inch (International)
        ElseIf SrcUni = UnitEnum.Links And TarUni = UnitEnum.Feet Then
            Scl = 0.66 'Link (US_Survey) to Foot (International)
        ElseIf SrcUni = UnitEnum.Links And TarUni = UnitEnum.Meters Then
            Scl = 0.201168 'Link (US_Survey) to Meter (International)

        ElseIf SrcUni = UnitEnum.Rods And TarUni = UnitEnum.Inches Then
            Scl = 198.00039370079 'Rod (US_Survey) to Inch (International)
        ElseIf SrcUni = UnitEnum.Rods And TarUni = UnitEnum.Feet Then
            Scl = 16.5 'Rod (US_Survey) to Foot (International)
        ElseIf SrcUni = UnitEnum.Rods And TarUni = UnitEnum.Meters Then
            Scl = 5.0292 'Rod (US_Survey) to Meter (International)

        ElseIf SrcUni = UnitEnum.Feet And TarUni = UnitEnum.SurveyFeetUS Then
            Scl = 0.999998000004  'Foot (International) to US Survey foot
        ElseIf SrcUni = UnitEnum.Meters And TarUni = UnitEnum.SurveyFeetUS Then
            Scl = 3.2808333333  'Meter (International) to US Survey foot
        ElseIf SrcUni = UnitEnum.SurveyFeetUS And TarUni = UnitEnum.Feet Then
            Scl = 1.000002 ' US Survey foot to international foot
        ElseIf SrcUni = UnitEnum.SurveyFeetUS And TarUni = UnitEnum.Meters Then
            Scl = 0.3048006096 '  US Survey foot to international Meter

        Else
            ' Every unlisted pair, including the negative local codes, is cast to UnitsValue. If
            ' the converter throws, the factor becomes 1, so callers cannot tell a failed
            ' conversion from identical units.
            Try
                Scl = UnitsConverter.GetConversionFactor(CType(SrcUni, UnitsValue), CType(TarUni, UnitsValue))
            Catch ex As Exception
                Scl = 1.0#
            End Try

        End If

        Return Scl

    End Function

    'FUNCTION to return unit value from unit string or name

    Public Function UnitValue(ByVal UniNam As String) As UnitEnum


        ' Stays -1 for any unmatched name, and UnitName and UnitScale then use the drawing's
        ' INSUNITS rather than signalling an error.
        Dim UniVal As Integer = -1

        ' ToUpper makes the match case-insensitive, but there is no trimming, so surrounding
        ' spaces cause a miss. A Nothing argument throws.
        Select Case UniNam.ToUpper
            Case "DD", "DEGREES" : UniVal = UnitEnum.Degrees
            Case "RODS" : UniVal = UnitEnum.Rods
            Case "LINKS" : UniVal = UnitEnum.Links
            Case "CHAINS" : UniVal = UnitEnum.Chains
            ' -2 has no UnitEnum member, so callers receive an enum value with no name.
            Case "INTERNATIONAL FEET", "INTFT" : UniVal = -2
            Case "UNITLESS" : UniVal = UnitEnum.Unspecified
            Case "INCHES" : UniVal = UnitEnum.Inches
            Case "FOOT", "FEET" : UniVal = UnitEnum.Feet
            Case "MILES" : UniVal = UnitEnum.Miles
            Case "MILLIMETER", "MILLIMETERS" : UniVal = UnitEnum.Millimeters
            Case "CENTIMETERS" : UniVal = UnitEnum.Centimeters
            Case "METER", "METERS" : UniVal = UnitEnum.Meters
            Case "KILOMETERS" : UniVal = UnitEnum.Kilometers
            Case "MICROINCHES" : UniVal = UnitEnum.Microinches
            Case "MILS" : UniVal = UnitEnum.Mils
            Case "YARDS" : UniVal = UnitEnum.Yards
            Case "ANGSTROMS" : UniVal = UnitEnum.Angstroms
            Case "NANOMETERS" : UniVal = UnitEnum.Nanometers
            Case "MICRONS" : UniVal = UnitEnum.Microns
            Case "DECIMETERS" : UniVal = UnitEnum.Decimeters
            Case "DEKAMETERS" : UniVal = UnitEnum.Dekameters
            Case "HECTOMETERS" : UniVal = UnitEnum.Hectometers
            Case "GIGAMETERS" : UniVal = UnitEnum.Gigameters
            ' These literal codes equal Astronomical, LightYears, Parsecs and SurveyFeetUS.
            Case "ASTRONOMICAL UNITS" : UniVal = 18
            Case "LIGHT YEARS" : UniVal = 19
            Case "PARSECS" : UniVal = 20
            Case "SURVEYFEETUS" : UniVal = 21
        End Select

        Return UniVal

    End Function

    ''' <summary>
    ''' Appends the unit code from SupExtEditor.InsUnits(SupExtEditor.ActEdt) as three digits: base
    ''' name "Tbl" with code 6 gives "Tbl006".
    ''' </summary>
    Public Function InsUniNam(ByVal BasNam As String) As String
        Dim UniVal As Integer
        UniVal = SupExtEditor.InsUnits(SupExtEditor.ActEdt)
        Return BasNam & Format(UniVal, "000")
    End Function

    ''' <summary>
    ''' Uses the same labels as UnitName for codes 0 to 21, but matches them by literal number on
    ''' the code from SupExtEditor.InsUnits; negative codes give "Other".
    ''' </summary>
    Public Function InsUniDes() As String
        Dim UniDes As String = "Other"
        Select Case SupExtEditor.InsUnits(SupExtEditor.ActEdt)
            Case 0 : UniDes = "Unitless"
            Case 1 : UniDes = "Inches"
            Case 2 : UniDes = "Feet"
            Case 3 : UniDes = "Miles"
            Case 4 : UniDes = "Millimeters"
            Case 5 : UniDes = "Centimeters"
            Case 6 : UniDes = "Meters"
            Case 7 : UniDes = "Kilometers"
            Case 8 : UniDes = "Microinches"
            Case 9 : UniDes = "Mils"
            Case 10 : UniDes = "Yards"
            Case 11 : UniDes = "Angstroms"
            Case 12 : UniDes = "Nanometers"
            Case 13 : UniDes = "Microns"
            Case 14 : UniDes = "Decimeters"
            Case 15 : UniDes = "Dekameters"
            Case 16 : UniDes = "Hectometers"
            Case 17 : UniDes = "Gigameters"
            Case 18 : UniDes = "Astronomical Units"
            Case 19 : UniDes = "Light Years"
            Case 20 : UniDes = "Parsecs"
            Case 21 : UniDes = "SurveyFeetUS"
        End Select
        Return UniDes
    End Function

End Module

''' <summary>
''' Holds one vertex: a position, a bulge and an integer type tag, each zero when not passed.
''' </summary>
Public Class Vertex3d

    Public Property Point As Point3d
    Public Property Bulge As Double
    Public Property Type As Integer

    Sub New()
        ' Point3d is a structure, so assigning Nothing gives the origin (0,0,0), not a null
        ' reference.
        Point = Nothing
        Bulge = 0
        Type = 0
    End Sub

    Sub New(ByVal PntLoc As Point3d)
        Point = PntLoc
        Bulge = 0
        Type = 0
    End Sub

    Sub New(ByVal PntLoc As Point3d, ByVal BulFac As Double)
        Point = PntLoc
        Bulge = BulFac
        Type = 0
    End Sub

    Sub New(ByVal PntLoc As Point3d, ByVal BulFac As Double, ByVal VtxTyp As Integer)
        Point = PntLoc
        Bulge = BulFac
        Type = VtxTyp
    End Sub

End Class
