' Holds eleven auto-implemented settings, each tagged with System.ComponentModel attributes that
' property-grid style editors read for grouping, labels and help text; the class itself has no
' logic.
Option Strict On
Option Explicit On

Imports System.ComponentModel

Friend Class AltSetClass
    ''' <summary>
    ''' No initializers are given, so every Boolean here starts False until assigned.
    ''' </summary>
    <Category("Settings"), Description("Label Coordinates on Left Side.")> <DisplayName("Coordinates Left")> Property CrdLft As Boolean
    <Category("Settings"), Description("Label Coordinates on Right Side.")> <DisplayName("Coordinates Right")> Property CrdRgt As Boolean
    <Category("Settings"), Description("Label Coordinates on Top Side.")> <DisplayName("Coordinates Top")> Property CrdTop As Boolean
    <Category("Settings"), Description("Label Coordinates on Bottom Side.")> <DisplayName("Coordinates Bottom")> Property CrdBot As Boolean
    <Category("Settings"), Description("Rotate Labels on Top/Bottom.")> <DisplayName("Coordinates Rotate")> Property CrdRot As Boolean
    ''' <summary>
    ''' Any Integer is accepted; nothing here limits the value to a valid color range.
    ''' </summary>
    <Category("Settings"), Description("Draw Color Number (0=ByBlock, 256=ByLayer).")> <DisplayName("Draw Geometry Color")> Property DrwCol As Integer
    <Category("Settings"), Description("Draw Tic Marks (Instead of Lines).")> <DisplayName("Draw Tic Marks")> Property DrwTic As Boolean
    ''' <summary>
    ''' Both sizes default to 0 and accept negatives, since no checks exist.
    ''' </summary>
    <Category("Settings"), Description("Tic Leg Size.")> <DisplayName("Draw Tic Size")> Property TicSiz As Double
    <Category("Settings"), Description("Label Text Size.")> <DisplayName("Label Text Size")> Property TxtSiz As Double
    ''' <summary>
    ''' Starts as Nothing rather than an empty string until assigned.
    ''' </summary>
    <Category("Settings"), Description("Layer for Geometry.")> <DisplayName("Draw Layer Name")> Property LayNam As String
    <Category("Settings"), Description("Lock Layer to Protect.")> <DisplayName("Draw Layer Lock")> Property LayLok As Boolean
End Class
