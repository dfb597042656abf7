' Declares the form's state fields, builds its controls through the designer's InitializeComponent
' when constructed, and on disposal releases the designer's component container before the base
' form disposes itself.
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private LegSet As New LegSetClass

    Private DesCol As New List(Of PntDesRec)

    Private ObjKey As String = "ParLegWrt"

    Private IsInit As Boolean = True

    Private DisMsk As String = ""
    Private CrdMsk As String = ""
    Private Ar1Msk As String = ""
    Private Ar2Msk As String = ""

    Private ParNam As String = ""
    Private ParDes As String = ""

    Private PrcClo As Boolean = True

    Private TplNam As String = ""
    Private CurPos As Integer = 0

    Private VarDic As New Dictionary(Of String, Object)

    Private CasLst As New List(Of String)({"No Change", "Upper Case", "Lower Case", "Sentence Case", "Title Case"})
    Private RawLst As New List(Of String)({"Nothing", "Clipboard", "Save File"})
    Private DesLst As New List(Of String)({"Full", "Raw"})

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is still disposed even if releasing the
        ' components throws.
        Try
            ' Components are released only on an explicit Dispose call, not when disposing is
            ' False; the null check covers a form that has no designer components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
