Imports System.ComponentModel

''' <summary>
''' Shown in a PropertyGrid, which reads Category to group rows, DisplayName for each row's label
''' and Description for its help text. Every member shares the one "Settings" category, so all
''' appear together.
''' </summary>
Friend Class AltSetClass

    ''' <summary>
    ''' The four side flags are independent auto-properties, so any mix of them, including none, can
    ''' be set. Each starts False until assigned.
    ''' </summary>
    <Category("Settings")>
    <DisplayName("Coordinates Left")>
    <Description("Label Coordinates on Left Side.")>
    Public Property CrdLft As Boolean

    <Category("Settings")>
    <DisplayName("Coordinates Right")>
    <Description("Label Coordinates on Right Side.")>
    Public Property CrdRgt As Boolean

    <Category("Settings")>
    <DisplayName("Coordinates Top")>
    <Description("Label Coordinates on Top Side.")>
    Public Property CrdTop As Boolean

    <Category("Settings")>
    <DisplayName("Coordinates Bottom")>
    <Description("Label Coordinates on Bottom Side.")>
    Public Property CrdBot As Boolean

    <Category("Settings")>
    <DisplayName("Coordinates Rotate")>
    <Description("Rotate Labels on Top/Bottom.")>
    Public Property CrdRot As Boolean

    ''' <summary>
    ''' An unset DrwCol is 0, which the description pairs with ByBlock. The grid accepts any Integer
    ''' typed in, since this setter does no range check.
    ''' </summary>
    <Category("Settings")>
    <DisplayName("Draw Geometry Color")>
    <Description("Draw Color Number (0=ByBlock, 256=ByLayer).")>
    Public Property DrwCol As Integer

    <Category("Settings")>
    <DisplayName("Draw Tic Marks")>
    <Description("Draw Tic Marks (Instead of Lines).")>
    Public Property DrwTic As Boolean

    ''' <summary>
    ''' TicSiz and TxtSiz start at 0.0. These setters accept zero or negative sizes unchanged.
    ''' </summary>
    <Category("Settings")>
    <DisplayName("Draw Tic Size")>
    <Description("Tic Leg Size.")>
    Public Property TicSiz As Double

    <Category("Settings")>
    <DisplayName("Label Text Size")>
    <Description("Label Text Size.")>
    Public Property TxtSiz As Double

    ''' <summary>
    ''' LayNam is Nothing until assigned, so a fresh instance shows an empty value in the grid.
    ''' </summary>
    <Category("Settings")>
    <DisplayName("Draw Layer Name")>
    <Description("Layer for Geometry.")>
    Public Property LayNam As String

    ''' <summary>
    ''' LayLok starts False, like the other unassigned flags.
    ''' </summary>
    <Category("Settings")>
    <DisplayName("Draw Layer Lock")>
    <Description("Lock Layer to Protect.")>
    Public Property LayLok As Boolean

End Class
