' Switches the form between a rich-text description editor and a settings layout, and routes the
' Edit menu's paste, select, copy and cut items to the matching toolbar handlers. On closing, it
' writes the splitter width, tolerance, font name and font size to the registry under "C3DTools"
' and ObjKey, then disposes RefPln and BndPln. Escape closes the form through that same closing
' path.
Imports System.Runtime.InteropServices.Marshal

Imports Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles

Imports DotNetSupp
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenGeometry
Imports DotNetSupp.GenMath.LinAlg
Imports DotNetSupp.UtlFiles
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.CadAutoCAD
Imports DotNetSupp.CadDotNet
Imports DotNetSupp.CadAutoCAD.AcadBase
Imports DotNetSupp.CadAutoCAD.Database
Imports DotNetSupp.CadAutoCAD.Entities
Imports DotNetSupp.CadAutoCAD.Tables
Imports DotNetSupp.CadAutoCAD.Ui
Imports DotNetSupp.CadAutoCAD.Events

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors

Partial Public Class ParLegWriter
  Inherits System.Windows.Forms.Form

  Public WithEvents TplFrm As System.Windows.Forms.GroupBox
  Public WithEvents KeyWds As System.Windows.Forms.ComboBox
  Public WithEvents KeyIns As System.Windows.Forms.Button
  Public WithEvents KeyLbl As System.Windows.Forms.Label
  Public WithEvents SetImp As System.Windows.Forms.Button
  Public WithEvents SetExp As System.Windows.Forms.Button
  Public WithEvents Label2 As System.Windows.Forms.Label
  Public WithEvents SetSav As System.Windows.Forms.Button
  Public WithEvents AliLbl As System.Windows.Forms.Label
  Public WithEvents TolLbl As System.Windows.Forms.Label
  Public WithEvents PlnLbl As System.Windows.Forms.Label
  Public WithEvents GeoLbl As System.Windows.Forms.Label
  Public WithEvents ParLbl As System.Windows.Forms.Label
  Public WithEvents Label7 As System.Windows.Forms.Label
  Public WithEvents SetRes As System.Windows.Forms.Button
  Public WithEvents SetUnd As System.Windows.Forms.Button

#Region "Toggles Form Control Modes - Parameters or Coding"

  ''' <summary>
  ''' Whether RtfPan is visible decides the current mode, so the two panels are swapped together,
  ''' and the one shown is docked to Fill so it takes the freed space.
  ''' </summary>
  Private Sub ActMod_Click(sender As System.Object, e As System.EventArgs) Handles ActMod.Click
    If RtfPan.Visible Then
      RtfPan.Visible = False
      SetLyo.Visible = True
      ' The left layout is usable only in description mode.
      LftLyo.Enabled  = False
      SetLyo.Dock = DockStyle.Fill
      ' The property grid is refreshed as it becomes visible so it shows current values.
      PrpGrd.Refresh : DoEvents()
      ' The tooltip names the mode the next click switches to, not the current one.
      TooTip.SetToolTip(ActMod, "Description Editor")
    Else
      SetLyo.Visible = False
      RtfPan.Visible = True
      LftLyo.Enabled = True
      RtfPan.Dock = DockStyle.Fill
      TooTip.SetToolTip(ActMod, "Configuration Editor")
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Sender and event args are passed as Nothing, so the toolbar handlers must not depend on them.
  ''' </summary>
  Private Sub EdtPst_Click(sender As System.Object, e As System.EventArgs) Handles EdtPst.Click
    TbrPst_Click(Nothing, Nothing)
  End Sub

  Private Sub EdtSel_Click(sender As System.Object, e As System.EventArgs) Handles EdtSel.Click
    TbrSel_Click(Nothing, Nothing)
  End Sub

  Private Sub EdtCpy_Click(sender As System.Object, e As System.EventArgs) Handles EdtCpy.Click
    TbrCpy_Click(Nothing, Nothing)
  End Sub

  Private Sub EdtCut_Click(sender As System.Object, e As System.EventArgs) Handles EdtCut.Click
    TbrCut_Click(Nothing, Nothing)
  End Sub

  Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ' Each value is stored under its control's name, and the splitter position is kept as the
    ' width of the first panel.
    RegPutValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)
    RegPutValue("C3DTools", ObjKey, "TolVal", TolVal.Value)
    RegPutValue("C3DTools", ObjKey, "FntNam", FntNam.Text)
    RegPutValue("C3DTools", ObjKey, "FntSiz", FntSiz.Text)
    ' Each object is disposed only if assigned, since either may still be Nothing at close.
    If RefPln IsNot Nothing Then RefPln.Dispose()
    If BndPln IsNot Nothing Then BndPln.Dispose()
  End Sub

  Private Sub MainForm_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    ' Close raises FormClosing, so leaving with Escape also saves the settings.
    If e.KeyCode = Keys.Escape Then Close()
  End Sub

End Class
