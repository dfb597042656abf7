Imports System.IO.Directory
Imports System.IO.Path
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.Aec.ApplicationServices
Imports Autodesk.Aec.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface

''' <summary>
''' Holds display settings only. Each setting is a Shared field behind an instance property, so a
''' value set through one instance is seen by every instance and stays until changed.
''' </summary>
Public Class RegenOverrule
    Inherits DrawableOverrule

    ''' <summary>
    ''' Slope thresholds mapped to colours for RangeColor. This is Nothing until DrwSlpDic is set,
    ''' and RangeColor throws when given Nothing.
    ''' </summary>
    Private Shared SlpDic As Dictionary(Of Double, System.Drawing.Color)

    '! ###########################################################################################
    'tab editing followup3d
    Private Shared PrcAct As Boolean = False
    ''' <summary>
    ''' Every flag starts False, so nothing is processed or drawn until a caller turns it on.
    ''' </summary>
    Private Shared PrcArc As Boolean = False
    ''' <summary>
    ''' Each of these private fields is written only through its matching property below (PrcLin
    ''' through PrcLinObj, and so on), so searching for the property name finds every write in this
    ''' class.
    ''' </summary>
    Private Shared PrcLin As Boolean = False
    Private Shared PrcFac As Boolean = False
    Private Shared PrcFea As Boolean = False
    Private Shared PrcPln As Boolean = False
    Private Shared PrcPl3 As Boolean = False
    ''' <summary>
    ''' Unlike the flags, MinLen holds a Double, and its 0.0 default is what PrmMinLen returns until
    ''' a caller sets it.
    ''' </summary>
    Private Shared MinLen As Double = 0.0

    ' tab segments 
    Private Shared RefObj As Boolean = False ' just refresh overruled objects
    ''' <summary>
    ''' SegCol and SlpDic are set separately, so turning this flag on does not supply a dictionary,
    ''' and SlpDic can still be Nothing while SegCol is True.
    ''' </summary>
    Private Shared SegCol As Boolean = False ' color each segment by slope values
    Private Shared SegLbl As Boolean = False
    Private Shared SegArr As Boolean = False
    Private Shared SegGrd As Boolean = False
    Private Shared SegDis As Boolean = False

    ' tab vertices
    Private Shared VtxLbl As Boolean = False
    ''' <summary>
    ''' None of the vertex flags depends on another or on a segment flag, so any combination can be
    ''' switched on independently.
    ''' </summary>
    Private Shared VtxTic As Boolean = False
    Private Shared VtxSta As Boolean = False
    Private Shared VtxElv As Boolean = False
    Private Shared VtxLhl As Boolean = False
    Private Shared VtxOhl As Boolean = False
    '! ###########################################################################################
    Public Property PrcActTog As Boolean
        Get
            ' The getter reads the Shared field, so a newly created instance reports whatever
            ' value any instance last stored, not False.
            Return PrcAct
        End Get
        Set(value As Boolean)
            ' The setter only assigns. Nothing here regenerates or redraws the drawing, so the new
            ' value takes effect only when some code next reads it.
            PrcAct = value
        End Set
    End Property
    ''' <summary>
    ''' PrcArcObj through PrcPl3Obj each map to the Prc field with the same stem. No setter reads or
    ''' changes any other field.
    ''' </summary>
    Public Property PrcArcObj As Boolean
        Get
            Return PrcArc
        End Get
        Set(value As Boolean)
            PrcArc = value
        End Set
    End Property

    Public Property PrcLinObj As Boolean
        Get
            Return PrcLin
        End Get
        Set(value As Boolean)
            PrcLin = value
        End Set
    End Property

    Public Property PrcFacObj As Boolean
        Get
            Return PrcFac
        End Get
        Set(value As Boolean)
            PrcFac = value
        End Set
    End Property

    Public Property PrcFeaObj As Boolean
        Get
            Return PrcFea
        End Get
        Set(value As Boolean)
            PrcFea = value
        End Set
    End Property
    Public Property PrcPlnObj As Boolean
        Get
            Return PrcPln
        End Get
        Set(value As Boolean)
            PrcPln = value
        End Set
    End Property
    Public Property PrcPl3Obj As Boolean
        Get
            Return PrcPl3
        End Get
        Set(value As Boolean)
            PrcPl3 = value
        End Set
    End Property
    ''' <summary>
    ''' PrcRefObj carries the Prc prefix but wraps RefObj, which is declared with the segment
    ''' settings rather than with the other Prc fields.
    ''' </summary>
    Public Property PrcRefObj As Boolean
        Get
            Return RefObj
        End Get
        Set(value As Boolean)
            RefObj = value
        End Set
    End Property

    ''' <summary>
    ''' Setting DrwSegCol does not touch DrwSlpDic, so a caller that wants slope colours has to set
    ''' both properties.
    ''' </summary>
    Public Property DrwSegCol As Boolean
        Get
            Return SegCol
        End Get
        Set(value As Boolean)
            SegCol = value
        End Set
    End Property

    Public Property DrwSegLbl As Boolean
        Get
            Return SegLbl
        End Get
        Set(value As Boolean)
            SegLbl = value
        End Set
    End Property
    Public Property DrwSegArr As Boolean
        Get
            Return SegArr
        End Get
        Set(value As Boolean)
            SegArr = value
        End Set
    End Property
    Public Property DrwSegGrd As Boolean
        Get
            Return SegGrd
        End Get
        Set(value As Boolean)
            SegGrd = value
        End Set
    End Property
    Public Property DrwSegDis As Boolean
        Get
            Return SegDis
        End Get
        Set(value As Boolean)
            SegDis = value
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps the caller's dictionary itself, not a copy, so later edits to that
    ''' dictionary take effect here.
    ''' </summary>
    Public Property DrwSlpDic As Dictionary(Of Double, System.Drawing.Color)
        Get
            ' The getter returns the shared dictionary reference itself, so adding, removing or
            ' changing entries on the result alters the colour mapping seen by every instance.
            Return SlpDic
        End Get
        Set(value As Dictionary(Of Double, System.Drawing.Color))
            ' Assigning Nothing is accepted and puts SlpDic back into its initial Nothing state.
            SlpDic = value
        End Set
    End Property

    ''' <summary>
    ''' DrwVtxLbl and the vertex properties after it follow the same pattern: a plain read and write
    ''' of one Shared Boolean, with no side effects.
    ''' </summary>
    Public Property DrwVtxLbl As Boolean
        Get
            Return VtxLbl
        End Get
        Set(value As Boolean)
            VtxLbl = value
        End Set
    End Property

    Public Property DrwVtxTic As Boolean
        Get
            Return VtxTic
        End Get
        Set(value As Boolean)
            VtxTic = value
        End Set
    End Property
    Public Property DrwVtxSta As Boolean
        Get
            Return VtxSta
        End Get
        Set(value As Boolean)
            VtxSta = value
        End Set
    End Property
    Public Property DrwVtxElv As Boolean
        Get
            Return VtxElv
        End Get
        Set(value As Boolean)
            VtxElv = value
        End Set
    End Property
    Public Property DrwVtxLhl As Boolean
        Get
            Return VtxLhl
        End Get
        Set(value As Boolean)
            VtxLhl = value
        End Set
    End Property
    Public Property DrwVtxOhl As Boolean
        Get
            Return VtxOhl
        End Get
        Set(value As Boolean)
            VtxOhl = value
        End Set
    End Property
    '! ###########################################################################################
    'tab editing followup3d
    Public Property PrmMinLen As Double
        Get
            ' Returns the value last stored through any instance, or 0.0 if no caller has set it
            ' yet.
            Return MinLen
        End Get
        Set(value As Double)
            ' No range check is applied, so negative values, NaN or infinity are stored exactly as
            ' given, and any limit must be enforced where MinLen is used.
            MinLen = value
        End Set
    End Property
    '! ###########################################################################################

End Class
