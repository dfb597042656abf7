' Declares part of a Windows Forms dialog whose state is two integer bounds and a list of
' SurveyPoint objects.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MapPublish
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#Region " Class Variables "
    ''' <summary>
    ''' MinZom and MaxZom default to zero until assigned.
    ''' </summary>
    Private MinZom As Integer
    Private MaxZom As Integer
    ''' <summary>
    ''' SvyPts is Nothing until a list is assigned.
    ''' </summary>
    Private SvyPts As List(Of SurveyPoint)
#End Region

End Class 'MapPublish
