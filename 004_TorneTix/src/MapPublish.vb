' Declares the controls and private state of an AutoCAD-hosted Windows Forms dialog whose event
' logic lives in another part of this partial class. Every control field is declared WithEvents,
' so handler methods can bind to it with Handles clauses, and the fields are Friend, so other code
' in the assembly can reach them. The constructor calls InitializeComponent before anything else,
' and Dispose frees the designer's component container before the base form tears down.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports System
Imports System.Data.OleDb
Imports System.Math
Imports System.IO

Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Net.Mail
Imports System.Net.Mime

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MapPublish
            Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field rewires its event handlers whenever the field is assigned, so the
    ''' controls must be created before handlers can fire.
    ''' </summary>
    Friend WithEvents KmlLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FinLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BegPan As System.Windows.Forms.Panel
    Friend WithEvents BegLbl As System.Windows.Forms.Label
    Friend WithEvents GeoPan As System.Windows.Forms.Panel
    Friend WithEvents GeoLbl As System.Windows.Forms.Label
    Friend WithEvents GeoUsd As System.Windows.Forms.RadioButton
    Friend WithEvents GeoUsl As System.Windows.Forms.RadioButton
    Friend WithEvents LeaPan As System.Windows.Forms.Panel
    Friend WithEvents LeaLbl As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents KmlPan As System.Windows.Forms.Panel
    Friend WithEvents KmlLbl As System.Windows.Forms.Label
    Friend WithEvents FinPan As System.Windows.Forms.Panel
    Friend WithEvents FinLbl As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GmpLb1 As System.Windows.Forms.Label
    Friend WithEvents GmpKey As System.Windows.Forms.TextBox
    Friend WithEvents GmpBro As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents RngLbl As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents GmpLb2 As System.Windows.Forms.Label
    Friend WithEvents GmpOpt As System.Windows.Forms.ComboBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents ColAdj As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents LinWid As System.Windows.Forms.NumericUpDown
    Friend WithEvents KmlPrp As System.Windows.Forms.CheckBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents KmlAsc As System.Windows.Forms.RadioButton
    Friend WithEvents KmlNod As System.Windows.Forms.CheckBox
    Friend WithEvents KmlZip As System.Windows.Forms.RadioButton
    Friend WithEvents GeoSel As System.Windows.Forms.Button
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FilFlo As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents GeoFno As System.Windows.Forms.RadioButton
    Friend WithEvents GeoFal As System.Windows.Forms.RadioButton
    Friend WithEvents GeoFda As System.Windows.Forms.RadioButton
    Friend WithEvents GeoFpv As System.Windows.Forms.NumericUpDown
    Friend WithEvents GeoFlb As System.Windows.Forms.Label
    Friend WithEvents GeoEdg As System.Windows.Forms.CheckBox

#Region " Class Level Variables "

#End Region

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so it can be compared or concatenated before
    ''' it is assigned.
    ''' </summary>
    Private DwgCod As String = ""
    Private IsInit As Boolean = True  'true if we're doing set-up (modules being called programatically)
    ''' <summary>
    ''' No initializer, so both zoom fields start at 0 until assigned.
    ''' </summary>
    Private MinZom As Integer, MaxZom As Integer

    Private ObjKey As String = "MapFilPub"
    ''' <summary>
    ''' Created along with the form, so it is never Nothing and starts empty; it holds AutoCAD
    ''' ObjectIds.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)

    Private FilKey As String = "MapPublish KML Settings"
    ''' <summary>
    ''' Starts empty rather than Nothing, like DwgCod.
    ''' </summary>
    Private KmlSet As String = ""  'KML settings file

    Private OrgCap As String = ""  'Original number of captures

    ''' <summary>
    ''' Unlike OidLst there is no New here, so this stays Nothing until a list is assigned, and any
    ''' read before then needs a Nothing check.
    ''' </summary>
    Private SvyPts As List(Of SurveyPoint)

    ''' <summary>
    ''' InitializeComponent must run first, so the control fields above are populated before any
    ''' other code touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the component
        ' container throws.
        Try
            ' The container is released only on an explicit Dispose (disposing True). It is
            ' skipped when components is Nothing, which happens when no designer components were
            ' added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form call releases the window handle and child controls; it runs whether
            ' disposing is True or False.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
