' Keeps the dialog's form-level state in fields, builds its controls in the constructor, and frees
' designer-created components on disposal.
Imports System.Security.Permissions

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim DwgCod As String = ""
    Dim IsInit As Boolean = True
    Dim ObjKey As String = "MapFilPub"
    Dim OidLst As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
    Dim FilKey As String = "MapPublish KML Settings"
    Dim KmlSet As String = ""

    Dim OrgCap As String = ""

    ''' <summary>
    ''' InitializeComponent builds the form's controls, so it must run before any other code uses
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Form disposal run even if freeing the component container throws.
        Try
            ' The container is freed only on explicit disposal, not from the finalizer, and only
            ' when the designer created one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
