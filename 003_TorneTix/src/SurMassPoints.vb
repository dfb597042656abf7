Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SurMassPoints
    Inherits System.Windows.Forms.Form

    'This is the main form for the tool

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DisRel As ComboBox
    Friend WithEvents TooTip As ToolTip
    Friend WithEvents OutGrd As RadioButton
    Friend WithEvents GrdNam As TextBox
    Friend WithEvents GrdSiz As NumericUpDown
    Friend WithEvents StaStr As StatusStrip
    Friend WithEvents StaLab As ToolStripStatusLabel
    Friend WithEvents DisMod As ComboBox
    Friend WithEvents TinBrk As Button
    Friend WithEvents RgtLyo As TableLayoutPanel
    Friend WithEvents TopTwo As ToolStripSeparator
    Friend WithEvents TbrBro As ToolStripButton
    Friend WithEvents TbrExl As ToolStripButton
    Friend WithEvents TbrWrd As ToolStripButton
    Friend WithEvents TbrCpy As ToolStripButton

    Private FilOpt As Short = 0                              'Short indicator for type of file selection.
    Private LstPer As Short = 0                              'Short indicator of tab selection when form looses focus.
    Private DwgCod As String = ""                            'Global varible - drawing folder code.
    Private IsInit As Boolean = True                         'Boolean indicating whether program initiated.
    Private PrcAct As Boolean = False                        'Boolean process active
    ''' <summary>
    ''' Extents3d is a structure, so this holds a value rather than a reference and is copied on
    ''' assignment.
    ''' </summary>
    Private BndExt As New Extents3d                          'Holder for outer model bounds
    Private BndPts As List(Of Point3d) = New List(Of Point3d)     'Holder for outer model bounds
    Private ObjKey As String = "SurMasPts"                   'Unique key ofr extended data
    Private OutFmt As String = ""                            'String for output format of single file 
    ''' <summary>
    ''' ObjectId values are valid only while their drawing stays open, so this list must not be kept
    ''' or reused after that database closes.
    ''' </summary>
    Private BrkLst As List(Of ObjectId) = New List(Of ObjectId) 'List of TIN breaklines.

    ''' <summary>
    ''' InitializeComponent creates the controls declared above, so no code may touch them before
    ''' this call returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components container is released only on an explicit Dispose; on the finalizer
            ' path disposing is False and other managed objects may already be gone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form always releases its handle and controls, even if
            ' disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
