Partial Class PntAddTraverse
    Inherits System.Windows.Forms.Form

    Public WithEvents TrvFrm As System.Windows.Forms.GroupBox
    Friend WithEvents WrkGrd As System.Windows.Forms.DataGridView

    Friend WithEvents EdtBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrOpn As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepSix As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RowAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowIns As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowMup As System.Windows.Forms.ToolStripButton
    Friend WithEvents RowMdn As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepFou As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPst As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepFiv As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepSev As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents TbrHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrNew As System.Windows.Forms.ToolStripButton

    Friend WithEvents TabPag As DotNetSupp.TabControlX
    Friend WithEvents TabEdt As System.Windows.Forms.TabPage

    Friend WithEvents TabClo As System.Windows.Forms.TabPage
    Friend WithEvents TabPlt As System.Windows.Forms.TabPage

    'Closing Formatting Components
    Public WithEvents CloCal As System.Windows.Forms.Button

    Public WithEvents BalFrm As System.Windows.Forms.GroupBox
    Public WithEvents BalCom As System.Windows.Forms.RadioButton 'Balancing Method - Compass Rule, Proportional Ration, Traverse Rule
    Public WithEvents BalTrn As System.Windows.Forms.RadioButton
    Public WithEvents BalCrn As System.Windows.Forms.RadioButton
    Public WithEvents AngBal As System.Windows.Forms.CheckBox
    Public WithEvents ElvBal As System.Windows.Forms.CheckBox
    Public WithEvents BalNon As System.Windows.Forms.RadioButton
    Public WithEvents TrnSid As System.Windows.Forms.CheckBox
    Public WithEvents CloFrm As System.Windows.Forms.GroupBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents CloNor As System.Windows.Forms.Label
    Public WithEvents CloEas As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents CloAzi As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents CloErr As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents CloDis As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents CloRat As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents CloElv As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents CloAng As System.Windows.Forms.Label

    'Beginning Point Formatting Components
    Public WithEvents BegFrm As System.Windows.Forms.GroupBox
    Public WithEvents BegNum As System.Windows.Forms.TextBox
    Public WithEvents BegBak As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label

    'Plotting Formatting Components
    Public WithEvents LupFrm As System.Windows.Forms.GroupBox

    Public WithEvents PrcBal As System.Windows.Forms.Button

    Friend WithEvents CalCrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Public WithEvents OptFrm As System.Windows.Forms.GroupBox
    Public WithEvents PltTrl As System.Windows.Forms.CheckBox
    Public WithEvents PltTl1 As System.Windows.Forms.ComboBox
    Public WithEvents PltTl2 As System.Windows.Forms.ComboBox
    Public WithEvents PltTrp As System.Windows.Forms.CheckBox
    Public WithEvents PltTp1 As System.Windows.Forms.ComboBox
    Public WithEvents PltSsp As System.Windows.Forms.CheckBox
End Class
