Imports System.IO
Imports System.Windows.Forms.ComboBox
Imports DotNetSupp

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PntAddTraverse
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BalEas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BalElv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PntDes As System.Windows.Forms.DataGridViewTextBoxColumn

#Region "Class level variable declarations..."
    ''' <summary>
    ''' A String field starts as Nothing. Use String.IsNullOrEmpty to test whether it is set rather
    ''' than comparing it to an empty string.
    ''' </summary>
    Private CurFil As String            'Drawing file 
    Private ObjKey As String            'Event key

    ''' <summary>
    ''' This list is Nothing until one is created. Adding to it or counting it before then throws a
    ''' NullReferenceException.
    ''' </summary>
    Private TrvPts As New List(Of SurveyPoint)        'List of traverse points 

    ''' <summary>
    ''' Declared As Object, so nothing checks at compile time that it holds text. Any conversion for
    ''' display fails only at run time.
    ''' </summary>
    Private FrmCap As Object            'Form caption 

#End Region

End Class
