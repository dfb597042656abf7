' Declares a Windows Forms dialog whose controls are held as WithEvents fields, alongside private
' state fields that start empty, zero, Nothing or with fixed option lists. The constructor builds
' the controls through InitializeComponent, and Dispose releases the component container before
' the base form disposes itself. The Imports bring in the AutoCAD runtime, document, database,
' geometry, editor and colour namespaces, so names such as Polyline resolve to the AutoCAD
' database types. The DesignerGenerated attribute marks the class for the forms designer.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees the base form's Dispose runs even if disposing the component
        ' container throws, so the window handle and child controls are still released.
        Try
            ' Only an explicit Dispose call (disposing True) touches managed components; during
            ' finalisation other managed objects may already be collected. The Nothing check
            ' covers forms whose designer code never created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing the same disposing flag on lets the base class decide what to release on
            ' each path.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any member of this partial class handle these controls' events with a
    ''' Handles clause, and reassigning a field moves those handlers to the new control. Every field
    ''' stays Nothing until InitializeComponent assigns it.
    ''' </summary>
    Friend WithEvents NorLab As System.Windows.Forms.Label
    Friend WithEvents EasLab As System.Windows.Forms.Label
    Friend WithEvents AziLab As System.Windows.Forms.Label
    Friend WithEvents ErrLab As System.Windows.Forms.Label
    Friend WithEvents DisLab As System.Windows.Forms.Label
    Friend WithEvents RatLab As System.Windows.Forms.Label
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents CloLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LftLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ParMul As System.Windows.Forms.CheckBox
    Friend WithEvents ParPrc As System.Windows.Forms.Button
    Friend WithEvents ParLst As System.Windows.Forms.ListBox
    Friend WithEvents SelPln As System.Windows.Forms.Button
    Friend WithEvents SelGeo As System.Windows.Forms.Button
    Friend WithEvents TopBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrOpn As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrUnd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrRed As System.Windows.Forms.ToolStripButton
    Friend WithEvents TopFou As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrExt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPst As System.Windows.Forms.ToolStripButton
    Friend WithEvents TopFiv As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrFnd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TopSev As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrTxt As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrAcd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents TopTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EdtMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EdtCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EdtCpy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EdtPst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EdtSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EdtSel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TbrImg As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents TopOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrRev As System.Windows.Forms.ToolStripButton
    Friend WithEvents TopSiz As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrInd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrBul As System.Windows.Forms.ToolStripButton
    Friend WithEvents BotBar As System.Windows.Forms.ToolStrip
    Friend WithEvents FntNam As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents FntSiz As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents BotTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrBld As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrIta As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrUdl As System.Windows.Forms.ToolStripButton
    Friend WithEvents BotThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrLft As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrCen As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrRgt As System.Windows.Forms.ToolStripButton
    Friend WithEvents BotFou As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RtfTxt As System.Windows.Forms.ToolStripButton
    Friend WithEvents RtfFil As System.Windows.Forms.ToolStripButton
    Friend WithEvents RtfBox As System.Windows.Forms.RichTextBox
    Friend WithEvents TplFrm As System.Windows.Forms.GroupBox
    Friend WithEvents SetRtb As System.Windows.Forms.RichTextBox
    Friend WithEvents TplBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TplUdo As System.Windows.Forms.ToolStripButton
    Friend WithEvents TplRdo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TplBld As System.Windows.Forms.ToolStripButton
    Friend WithEvents TplIta As System.Windows.Forms.ToolStripButton
    Friend WithEvents TplUnd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TplCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents TplCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TplPst As System.Windows.Forms.ToolStripButton
    Friend WithEvents KeyIns As System.Windows.Forms.Button
    Friend WithEvents KeyLbl As System.Windows.Forms.Label
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SetImp As System.Windows.Forms.Button
    Friend WithEvents SetExp As System.Windows.Forms.Button
    Friend WithEvents SetLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TplLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TooTip As System.Windows.Forms.ToolTip
    Friend WithEvents PrpGrd As System.Windows.Forms.PropertyGrid
    Friend WithEvents PrpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TplTyp As System.Windows.Forms.ComboBox
    Friend WithEvents SetSav As System.Windows.Forms.Button
    Friend WithEvents TolVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents AliLst As System.Windows.Forms.ComboBox
    Friend WithEvents AliLbl As System.Windows.Forms.Label
    Friend WithEvents TolLbl As System.Windows.Forms.Label
    Friend WithEvents PlnLbl As System.Windows.Forms.Label
    Friend WithEvents GeoLbl As System.Windows.Forms.Label
    Friend WithEvents ParLbl As System.Windows.Forms.Label
    Friend WithEvents TbrBro As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TopLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ActMod As System.Windows.Forms.Button
    Friend WithEvents RtfPan As System.Windows.Forms.Panel
    Friend WithEvents TbrWav As System.Windows.Forms.ToolStripButton
    Friend WithEvents SetRes As System.Windows.Forms.Button
    Friend WithEvents SetUnd As System.Windows.Forms.Button

#Region " FIELDS "
    ''' <summary>
    ''' Created when the form is constructed, so it is never Nothing for code running after the
    ''' constructor.
    ''' </summary>
    Private LegSet As New LegSetClass
    ''' <summary>
    ''' Starts as an empty list; any count checks see zero until items are added.
    ''' </summary>
    Private DesCol As New List(Of PntDesRec)
    ''' <summary>
    ''' Initialised to a fixed key string when the form is created.
    ''' </summary>
    Private ObjKey As String = "ParLegWrt"
    ''' <summary>
    ''' Starts True, before any code of the form has run.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' The string fields start as empty strings, not Nothing, so string operations on them need no
    ''' null check before they are first assigned.
    ''' </summary>
    Private DisMsk As String = ""
    Private CrdMsk As String = ""
    Private Ar1Msk As String = ""
    Private Ar2Msk As String = ""
    Private ParNam As String = ""
    Private ParDes As String = ""
    ''' <summary>
    ''' Both polylines are Nothing until assigned, so code that reads them must allow for that case.
    ''' </summary>
    Private RefPln As Polyline = Nothing
    Private BndPln As Polyline = Nothing
    ''' <summary>
    ''' Starts True when the form is constructed.
    ''' </summary>
    Private PrcClo As Boolean = True
    ''' <summary>
    ''' Declared without a size, so the array is Nothing and has no length until an array is
    ''' assigned to it.
    ''' </summary>
    Private NumberText() As String
    Private TplNam As String = ""
    ''' <summary>
    ''' Starts at zero when the form is constructed.
    ''' </summary>
    Private CurPos As Integer = 0
    ''' <summary>
    ''' The dictionary uses the default string comparer, which is case-sensitive, so "Name" and
    ''' "name" would be two separate keys.
    ''' </summary>
    Private VarDic As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Five entries in a fixed order, so index 0 is "No Change" and index 4 is "Title Case"; any
    ''' code that stores or reads a selected index depends on this order.
    ''' </summary>
    Private CasLst As New List(Of String)(New String() {"No Change", "Upper Case", "Lower Case", "Sentence Case", "Title Case"})
    ''' <summary>
    ''' Three entries, index 0 to 2: "Nothing", "Clipboard", "Save File".
    ''' </summary>
    Private RawLst As New List(Of String)(New String() {"Nothing", "Clipboard", "Save File"})
    ''' <summary>
    ''' Two entries: index 0 is "Full" and index 1 is "Raw".
    ''' </summary>
    Private DesLst As New List(Of String)(New String() {"Full", "Raw"})
#End Region

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, because the WithEvents fields
    ''' are Nothing until it assigns them. The field initialisers above have already run by the time
    ''' this body executes.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class 'Of Form
