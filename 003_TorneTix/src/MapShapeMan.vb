' Holds the state of a Windows Forms window, grouped into import, export, reverse and transform
' regions, and handles its construction and disposal.
Imports System.Data.OleDb
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcAp = Autodesk.AutoCAD.ApplicationServices
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Imports Ae = Autodesk.Aec
Imports Exc = System.Exception
Imports IO = System.IO
Imports Wf = System.Windows.Forms
Imports Wd = System.Drawing

Partial Public Class MapShapeMan : Inherits Wf.Form

    Dim IsInit As Boolean = True
    Dim ObjKey As String = "MapShpMan"

#Region "Import"
    Dim ImpDat As New DataSet
    Dim ShpLst As New List(Of String)
#End Region

#Region "Export"
    ''' <summary>
    ''' Dictionary keys are unique, so each string key owns exactly one list of drawing object ids.
    ''' </summary>
    Dim ExpDic As New Dictionary(Of String, List(Of AcDb.ObjectId))
    Dim ExpDat As New DataSet
#End Region

#Region "Reverse"
    Dim RevExt As New List(Of AcDb.Extents2d)
#End Region

#Region "Transform"
    Dim TrnSmt As String = ""
#End Region

    ''' <summary>
    ''' InitializeComponent has to run before any of the form's controls are used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components container is disposed only on an explicit Dispose call, because when
            ' disposing is False managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            ' This sits in Finally so the base form still releases its own resources even if
            ' disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
