Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Windows.Forms
''' <summary>
''' Each property's values appear in a PropertyGrid, grouped by Category and labeled by DisplayName.
''' Most property names match the VarDic keys.
''' </summary>
Class LegSetClass

#Region "Bearings"

    ''' <summary>
    ''' The grid groups by Category, so these four Bearings entries sit apart from the Cardinals
    ''' entries that reuse the display names North, South, East and West. As plain auto-properties,
    ''' each string stays Nothing until something assigns it.
    ''' </summary>
    <Category("Bearings")>
    <DisplayName("North")>
    <Description("Text string to use for the north indicator.")>
    Property BrgNor As String
    <Category("Bearings")>
    <DisplayName("South")>
    <Description("Text string to use for the south indicator.")>
    Property BrgSou As String
    <Category("Bearings")>
    <DisplayName("East")>
    <Description("Text string to use for the east indicator.")>
    Property BrgEas As String
    <Category("Bearings")>
    <DisplayName("West")>
    <Description("Text string to use for the west indicator.")>
    Property BrgWes As String
    ''' <summary>
    ''' Despite its Crd prefix, the Category attribute places this flag under Bearings, so it
    ''' appears beside the four bearing strings it overrides. Being a Boolean, the grid offers it as
    ''' a True/False drop-down.
    ''' </summary>
    <Category("Bearings")>
    <DisplayName("Override")>
    <Description("Override primary quadrants with words.")>
    Property CrdOvr As Boolean

#End Region

#Region "Breaks"

    ''' <summary>
    ''' The grid converts typed text to an Integer and rejects text that does not parse. Nothing
    ''' here limits the range, so zero or a negative count reaches the property unchanged.
    ''' </summary>
    <Category("Breaks")>
    <DisplayName("Line Breaks")>
    <Description("The number of line breaks after each output call.")>
    Property LinBrk As Integer

#End Region

#Region "Cardinals"

    ''' <summary>
    ''' These eight strings cover the four primary and four intermediate directions. The grid
    ''' matches each one by property name rather than by DisplayName, so the duplicate labels shared
    ''' with Bearings do not clash.
    ''' </summary>
    <Category("Cardinals")>
    <DisplayName("North")>
    <Description("Text string to use for cardinal north.")>
    Property CrdNor As String
    <Category("Cardinals")>
    <DisplayName("NorthEast")>
    <Description("Text string to use for cardinal north east.")>
    Property CrdNoe As String
    <Category("Cardinals")>
    <DisplayName("East")>
    <Description("Text string to use for cardinal east.")>
    Property CrdEas As String
    <Category("Cardinals")>
    <DisplayName("SouthEast")>
    <Description("Text string to use for cardinal south east.")>
    Property CrdSoe As String
    <Category("Cardinals")>
    <DisplayName("South")>
    <Description("Text string to use for cardinal south.")>
    Property CrdSou As String
    <Category("Cardinals")>
    <DisplayName("SouthWest")>
    <Description("Text string to use for cardinal south west.")>
    Property CrdSow As String
    <Category("Cardinals")>
    <DisplayName("West")>
    <Description("Text string to use for cardinal west.")>
    Property CrdWes As String
    <Category("Cardinals")>
    <DisplayName("NorthWest")>
    <Description("Text string to use for cardinal north west.")>
    Property CrdNow As String

#End Region

#Region "Characters"

    ''' <summary>
    ''' Although these carry the Brg prefix, their Category puts them under Characters, apart from
    ''' the Bearings group.
    ''' </summary>
    <Category("Characters")>
    <DisplayName("Degree")>
    <Description("The word or character for degrees.")>
    Property BrgDeg As String
    <Category("Characters")>
    <DisplayName("Minutes")>
    <Description("The word or character for minutes.")>
    Property BrgMin As String
    <Category("Characters")>
    <DisplayName("Seconds")>
    <Description("The word or character for seconds.")>
    Property BrgSec As String

#End Region

#Region "Description"

    ''' <summary>
    ''' This is a String chosen from a list, while VarDic stores DesCas as an Int32. The two hold
    ''' different types for the same setting.
    ''' </summary>
    <Category("Description")>
    <DisplayName("Case")>
    <Description("Apply case change to entire description text.")>
    <TypeConverter(GetType(DesCasCls))>
    Property CasStr As String

    ''' <summary>
    ''' This is a Single here, while the VarDic default for DesRad is the Double 5.0.
    ''' </summary>
    <Category("Description")>
    <DisplayName("Find Radius")>
    <Description("The radius to search for descriptions at boundary end points.")>
    Property DesRad As Single

    ''' <summary>
    ''' This is a String chosen from a list, while VarDic stores DesSrc as an Int32.
    ''' </summary>
    <Category("Description")>
    <DisplayName("Source")>
    <Description("Description source field (raw/full).")>
    <TypeConverter(GetType(DesSrcCls))>
    Property DesSrc As String

#End Region

#Region "Other Strings"

    ''' <summary>
    ''' Like the other string settings, this accepts any free text, including an empty string,
    ''' because no converter restricts it.
    ''' </summary>
    <Category("Other Strings")>
    <DisplayName("Ending String")>
    <Description("The final string appended to the description.")>
    Property EndStr As String

    ''' <summary>
    ''' The grid shows the Description text verbatim in its help pane beneath the property list.
    ''' </summary>
    <Category("Other Strings")>
    <DisplayName("Passthru String")>
    <Description("String template for  [].")>
    Property PasStr As String

#End Region

#Region "Raw File"

    ''' <summary>
    ''' This is a String chosen from a list, while VarDic stores this setting as the Int32 RawOpt.
    ''' </summary>
    <Category("Raw File")>
    <DisplayName("Output")>
    <Description("Output option as a raw data file.")>
    <TypeConverter(GetType(RawOptCls))>
    Property RawStr As String

#End Region

#Region "Tangency"

    ''' <summary>
    ''' The PropertyGrid sorts alphabetically within each category by default. Under that sort,
    ''' Point of Intersecton is listed after Tolerance Angle is not, so it appears first in the
    ''' Tangency group.
    ''' </summary>
    <Category("Tangency")>
    <DisplayName("Point of Intersecton")>
    <Description("Check for 180.0 degree angle to PI to determine tangency.")>
    Property PoiChk As Boolean

    ''' <summary>
    ''' The value is entered in seconds of arc. For example, a tolerance of one minute is typed as
    ''' 60. Parsing follows the current culture's decimal separator.
    ''' </summary>
    <Category("Tangency")>
    <DisplayName("Tolerance Angle")>
    <Description("The tolerance angle (in seconds) for tangent determination.")>
    Property TanTol As Double

#End Region

#Region "Units"

    ''' <summary>
    ''' Each precision Integer is paired with a Words Boolean for the same quantity. With the grid's
    ''' default alphabetical sort, each pair still shows together, such as Angular Values then
    ''' Angular Words.
    ''' </summary>
    <Category("Units")>
    <DisplayName("Angular Values")>
    <Description("The decimal precision for angular values.")>
    Property PrcAng As Integer
    <Category("Units")>
    <DisplayName("Angular Words")>
    <Description("Use words for angular values.")>
    Property WrdBrg As Boolean
    <Category("Units")>
    <DisplayName("Distance Values")>
    <Description("The decimal precision for distance values.")>
    Property PrcDis As Integer
    <Category("Units")>
    <DisplayName("Distance Words")>
    <Description("Use words for distance values.")>
    Property WrdDis As Boolean
    <Category("Units")>
    <DisplayName("Coordinate Values")>
    <Description("The decimal precision for coordinate values.")>
    Property PrcCrd As Integer
    <Category("Units")>
    <DisplayName("Coordinate Words")>
    <Description("Use words for coordinate values.")>
    Property WrdCrd As Boolean
    <Category("Units")>
    <DisplayName("Primary Areas")>
    <Description("The decimal precision for primary area values.")>
    Property PrcAr1 As Integer
    <Category("Units")>
    <DisplayName("Primary Words")>
    <Description("Use words for primary area values.")>
    Property WrdAr1 As Boolean
    <Category("Units")>
    <DisplayName("Secondary Areas")>
    <Description("The decimal precision for secondary area values.")>
    Property PrcAr2 As Integer
    <Category("Units")>
    <DisplayName("Secondary Words")>
    <Description("Use words for secondary area values.")>
    Property WrdAr2 As Boolean
    ''' <summary>
    ''' This flag is independent of the per-quantity precision and Words settings above. It applies
    ''' to numbers over one thousand regardless of which quantity they belong to.
    ''' </summary>
    <Category("Units")>
    <DisplayName("Use Commas")>
    <Description("Use commas for numbers over one thousand.")>
    Property UseCom As Boolean
    ''' <summary>
    ''' This is a Boolean, so the grid shows it as a True/False choice alongside the other Units
    ''' flags.
    ''' </summary>
    <Category("Units")>
    <DisplayName("Hundreds Words")>
    <Description("Express decimal values as 'hundreths'.")>
    Property HunWds As Boolean

#End Region

End Class
''' <summary>
''' Supplies the fixed list of case options for the Case property in the grid.
''' </summary>
Class DesCasCls : Inherits StringConverter

    ''' <summary>
    ''' The grid stores the chosen entry's text in CasStr, not its position in this array.
    ''' </summary>
    Private _DesCasArr() As String = {"No Change", "Upper Case", "Lower Case", "Sentence Case", "Title Case"}

    ''' <summary>
    ''' The context argument is ignored, so every property using this converter gets the same five
    ''' entries. A new collection wraps the array on each call.
    ''' </summary>
    Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(_DesCasArr)
    End Function
    ''' <summary>
    ''' Returning True is what makes the grid show a drop-down at all. GetStandardValues is only
    ''' consulted when this reports support.
    ''' </summary>
    Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' An exclusive list makes the grid offer only these five entries as a drop-down, with no
    ''' free-text entry.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

End Class
