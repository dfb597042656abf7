Imports System.ComponentModel


Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field below is declared WithEvents, so any method in this partial class with a
    ''' Handles clause on a field is attached when the field is assigned and detached when it is
    ''' reassigned or set to Nothing.
    ''' </summary>
    Friend WithEvents TbrLft As ToolStripButton
    Friend WithEvents TbrCen As ToolStripButton
    Friend WithEvents TbrRgt As ToolStripButton
    Friend WithEvents BotFou As ToolStripSeparator
    Friend WithEvents RtfTxt As ToolStripButton
    Friend WithEvents RtfFil As ToolStripButton
    Friend WithEvents RtfBox As RichTextBox
    Friend WithEvents SetRtb As RichTextBox
    Friend WithEvents TplBar As ToolStrip
    Friend WithEvents TplUdo As ToolStripButton
    Friend WithEvents TplRdo As ToolStripButton
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents TplBld As ToolStripButton
    Friend WithEvents TplIta As ToolStripButton
    Friend WithEvents TplUnd As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TplCut As ToolStripButton
    Friend WithEvents TplCpy As ToolStripButton
    Friend WithEvents TplPst As ToolStripButton
    ''' <summary>
    ''' A TableLayoutPanel places each child in a row and column cell, so moving a control between
    ''' panels changes the layout, not just its position.
    ''' </summary>
    Friend WithEvents BtnLyo As TableLayoutPanel
    Friend WithEvents SetLyo As TableLayoutPanel
    Friend WithEvents TplLyo As TableLayoutPanel
    ''' <summary>
    ''' One ToolTip component can supply hover text for any number of controls through SetToolTip.
    ''' </summary>
    Friend WithEvents TooTip As ToolTip
    ''' <summary>
    ''' A PropertyGrid lists the public properties of whatever object is assigned to its
    ''' SelectedObject, and shows nothing while that is Nothing.
    ''' </summary>
    Friend WithEvents PrpGrd As PropertyGrid
    Friend WithEvents PrpFrm As GroupBox
    Friend WithEvents TplTyp As ComboBox
    ''' <summary>
    ''' NumericUpDown holds a Decimal value that is kept between its Minimum and Maximum.
    ''' </summary>
    Friend WithEvents TolVal As NumericUpDown
    Friend WithEvents AliLst As ComboBox
    Friend WithEvents TbrBro As ToolStripButton
    Friend WithEvents TopLyo As TableLayoutPanel
    Friend WithEvents ActMod As Button
    Friend WithEvents RtfPan As Panel
    Friend WithEvents TbrWav As ToolStripButton

    'Forms

    ''' <summary>
    ''' Polyline here is the AutoCAD DatabaseServices type from the imports. Both fields stay
    ''' Nothing until a polyline is assigned.
    ''' </summary>
    Private RefPln As Polyline  'Reference Polyline
    Private BndPln As Polyline  'Boundary Polyline

    'Region Text
    Private NumberText() As String  'Polyline Region label names

    'Legal Writer

End Class
