Imports Autodesk.AutoCAD.DatabaseServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MapShapeMan
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImpGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TabRev As System.Windows.Forms.TabPage
    Friend WithEvents TabExp As System.Windows.Forms.TabPage
    Friend WithEvents TabImp As System.Windows.Forms.TabPage
    Friend WithEvents TabCon As DotNetSupp.TabControlX
    Friend WithEvents RevGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PrvBot As System.Windows.Forms.ToolStrip
    Friend WithEvents RevCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents RevSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents HorThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RevPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents RevTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents RevExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents RevWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents VueLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrvTop As System.Windows.Forms.ToolStrip
    Friend WithEvents VueReg As System.Windows.Forms.ToolStripButton
    Friend WithEvents VueExt As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents VueLb1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents RevZom As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SepNin As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LabLab As System.Windows.Forms.ToolStripLabel
    Friend WithEvents RevSiz As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents DwgVue As System.Windows.Forms.Panel
    Friend WithEvents FolFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FolLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ImpLab As System.Windows.Forms.Label
    Friend WithEvents ImpSel As System.Windows.Forms.Button
    Friend WithEvents ImpFol As System.Windows.Forms.TextBox
    Friend WithEvents FldGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TooTip As System.Windows.Forms.ToolTip
    Friend WithEvents RevSpl As System.Windows.Forms.SplitContainer
    Friend WithEvents RevFil As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ImpBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ImpPrc As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpHyp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImpImp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpExp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImpPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrpGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PrpBar As System.Windows.Forms.ToolStrip
    Friend WithEvents PrpLb1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents PrpNam As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents PrpAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldBar As System.Windows.Forms.ToolStrip
    Friend WithEvents FldAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldNon As System.Windows.Forms.ToolStripButton
    Friend WithEvents FldInv As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpFou As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrpLb2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents PrpVal As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents PrpFld As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpTpl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpUpd As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrpOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents FldFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ImpFrm As System.Windows.Forms.GroupBox
    Friend WithEvents RevFol As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ExpSel As System.Windows.Forms.Button
    Friend WithEvents ExpFol As System.Windows.Forms.TextBox
    Friend WithEvents ImpGrp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ChkCol As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents FilCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CntCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TypCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DrwCol As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents PrpCol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DwgFol As System.Windows.Forms.TextBox
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ExpPrc As System.Windows.Forms.Button
    Friend WithEvents ExpLst As System.Windows.Forms.CheckedListBox
    Friend WithEvents ImpFil As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrpDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents RevFld As System.Windows.Forms.DataGridView
    Friend WithEvents TabSet As System.Windows.Forms.TabPage
    Friend WithEvents TrnFrm As System.Windows.Forms.GroupBox
    Friend WithEvents TrnGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TrnShp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TrnDat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TrnStr As System.Windows.Forms.ToolStrip
    Friend WithEvents TrnLod As System.Windows.Forms.ToolStripButton
    Friend WithEvents TrnSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TrnOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TrnAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TrnDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImpUpd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpRgt As System.Windows.Forms.ToolStrip
    Friend WithEvents ExpCol As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpTre As System.Windows.Forms.TreeView
    Friend WithEvents ExpLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ConMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ConAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConNon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExpSrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExpChd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpChp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpChl As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExpTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExpGrd As System.Windows.Forms.DataGridView
    Friend WithEvents ExpLft As System.Windows.Forms.ToolStrip
    Friend WithEvents ExpLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ExpCbo As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ExpGrp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExpCnt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExpNum As ToolStripButton
    Friend WithEvents ImpRgt As TableLayoutPanel
    Friend WithEvents VerSpl As SplitContainer
    Friend WithEvents ImpLft As TableLayoutPanel

    Private ExpNod As TreeNode
    Private RevDir As String
End Class
