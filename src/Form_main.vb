<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_main
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。

    Public WithEvents Chk_copy_ON As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Declaring a field WithEvents lets a method in this partial class bind to the control's
    ''' events with a Handles clause. When the field is reassigned, Visual Basic detaches those
    ''' handlers from the old control and attaches them to the new one. Because the field is Public,
    ''' code outside the form can also read or replace the control.
    ''' </summary>
    Public WithEvents Fra_set As System.Windows.Forms.GroupBox
    Public WithEvents Chk_XYZ_3DPoly As System.Windows.Forms.CheckBox
    Public WithEvents Chk_XYZ_Mtext As System.Windows.Forms.CheckBox
    Public WithEvents Chk_XYZ_circle As System.Windows.Forms.CheckBox
    Public WithEvents Chk_XYZ_Block As System.Windows.Forms.CheckBox
    Public WithEvents Chk_XYZ_Text As System.Windows.Forms.CheckBox
    Public WithEvents Chk_XYZ_Point As System.Windows.Forms.CheckBox
    Public WithEvents Chk_XYZ_Poly As System.Windows.Forms.CheckBox
    Public WithEvents Chk_XYZ_Line As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' When a GroupBox is disabled or hidden, every control in its Controls collection is disabled
    ''' or hidden too. The check boxes placed inside it therefore follow its Enabled and Visible
    ''' state without any extra code.
    ''' </summary>
    Public WithEvents Fra_XYZ_Option As System.Windows.Forms.GroupBox
    Public WithEvents Fra_AREA_3DPoly As System.Windows.Forms.CheckBox
    Public WithEvents Fra_AREA_Poly As System.Windows.Forms.CheckBox
    Public WithEvents Fra_AREA_circle As System.Windows.Forms.CheckBox
    Public WithEvents Fra_AREA_ELLIPSE As System.Windows.Forms.CheckBox
    Public WithEvents Fra_AREA_REGION As System.Windows.Forms.CheckBox
    Public WithEvents Fra_AREA_Option As System.Windows.Forms.GroupBox
    Public WithEvents Chk_leng_REGION As System.Windows.Forms.CheckBox
    Public WithEvents Chk_leng_SPLINE As System.Windows.Forms.CheckBox
    Public WithEvents Chk_leng_ELLIPSE As System.Windows.Forms.CheckBox
    Public WithEvents Chk_leng_arc As System.Windows.Forms.CheckBox
    Public WithEvents Chk_leng_circle As System.Windows.Forms.CheckBox
    Public WithEvents Chk_leng_line As System.Windows.Forms.CheckBox
    Public WithEvents Chk_leng_Poly As System.Windows.Forms.CheckBox
    Public WithEvents Chk_leng_3Dpoly As System.Windows.Forms.CheckBox
    Public WithEvents Fra_length_Option As System.Windows.Forms.GroupBox
    Public WithEvents Chk_Form_MText As System.Windows.Forms.CheckBox
    Public WithEvents Chk_Form_Text As System.Windows.Forms.CheckBox
    Public WithEvents Chk_Form_cood As System.Windows.Forms.CheckBox
    Public WithEvents Chk_Form_name As System.Windows.Forms.CheckBox
    Public WithEvents Chk_Form_atai As System.Windows.Forms.CheckBox
    Public WithEvents Chk_Ext_hyou As System.Windows.Forms.CheckBox
    Public WithEvents Fra_Ext_chk As System.Windows.Forms.GroupBox
    Public WithEvents Cmd_test2 As System.Windows.Forms.Button
    Public WithEvents Cmd_test As System.Windows.Forms.Button
    Public WithEvents Txt_clip As System.Windows.Forms.TextBox
    Public WithEvents Chk_mixtext As System.Windows.Forms.CheckBox
    Public WithEvents Chk_Ext_ketu As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' A Panel groups its child controls the same way a GroupBox does and passes on Enabled and
    ''' Visible in the same way. Unlike a GroupBox, it draws no caption text.
    ''' </summary>
    Public WithEvents Fra_Opt_retu As System.Windows.Forms.Panel
    Public WithEvents Cmd_Ext_Acad As System.Windows.Forms.Button
    Public WithEvents Cmd_Ext_Calc As System.Windows.Forms.Button
    ''' <summary>
    ''' SelectedIndex on a ComboBox is -1 when no list item is selected. In DropDown style, Text can
    ''' still hold typed input that matches no item, so reading Text and reading SelectedIndex can
    ''' disagree.
    ''' </summary>
    Public WithEvents Cbo_Ext_seido As System.Windows.Forms.ComboBox
    Public WithEvents Chk_Ext_UCS As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' An AutoCheck RadioButton clears only the other radio buttons that share its parent
    ''' container. The Opt_ buttons exclude one another only where they sit in the same container.
    ''' </summary>
    Public WithEvents Opt_Ext_XYZ As System.Windows.Forms.RadioButton
    Public WithEvents Chk_Ext_inside As System.Windows.Forms.CheckBox
    Public WithEvents Opt_Ext_Dim As System.Windows.Forms.RadioButton
    Public WithEvents Opt_Ext_Aria As System.Windows.Forms.RadioButton
    Public WithEvents Opt_Ext_length As System.Windows.Forms.RadioButton
    Public WithEvents Opt_Ext_Text As System.Windows.Forms.RadioButton
    Public WithEvents Lbl_BRABETRA As System.Windows.Forms.Label
    Public WithEvents Lbl_Ext_seido As System.Windows.Forms.Label
    Public WithEvents Fra_condition As System.Windows.Forms.GroupBox
    Public WithEvents Lbl_help As System.Windows.Forms.Label
    Public WithEvents Lbl_clip As System.Windows.Forms.Label
    Public WithEvents Cmd_Part As System.Windows.Forms.Button
    ''' <summary>
    ''' Friend fields are reachable only from code in the same assembly. The Public fields above can
    ''' also be reached from other assemblies.
    ''' </summary>
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Visual Basic identifiers may contain Unicode letters, so these menu item names are used
    ''' exactly as written in code and in Handles clauses.
    ''' </summary>
    Friend WithEvents 選択範囲を消去SToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全データ消去DToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 列幅LToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 行を挿入IToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 行を削除BToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' The Σ in this name is a Greek capital letter, which makes it a valid identifier character.
    ''' </summary>
    Friend WithEvents 範囲を合計ΣGToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 文字の結合KToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 座標として結合ZToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A ContextMenuStrip appears only when it is assigned to a control's ContextMenuStrip property
    ''' or shown by an explicit call. Declaring it does not show it.
    ''' </summary>
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 全て選択ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全て解除SToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Opt_Ext_Zu As System.Windows.Forms.RadioButton
    Public WithEvents Fra_Zu_Option As System.Windows.Forms.GroupBox
    Public WithEvents Chk_Zu_Draw As System.Windows.Forms.CheckBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Cmb_MCD As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Cmb_Scale As System.Windows.Forms.ComboBox
    Public WithEvents Opt_Region As System.Windows.Forms.RadioButton
    Public WithEvents Opt_Pline As System.Windows.Forms.RadioButton
    Public WithEvents Chk_Ext_Zuketu As System.Windows.Forms.CheckBox
    Friend WithEvents mnuCond_Zushin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Chk_Dim_Mea As System.Windows.Forms.CheckBox
    Friend WithEvents 計算してコピーQToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit_Copy_Cal As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Fra_Cal As System.Windows.Forms.GroupBox
    Public WithEvents Cmb_Maru As System.Windows.Forms.ComboBox
    Public WithEvents Cmb_Kake As System.Windows.Forms.ComboBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents 丸めてコピーRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit_Copy_Maru As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' The order of these declarations has no effect on layout or tab order. Tab order comes from
    ''' TabIndex, and stacking order comes from the order in which controls are added to their
    ''' parent's Controls collection.
    ''' </summary>
    Public WithEvents Chk_Form_MLeader As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Dim at class level declares Private instance fields, which every part of this partial class
    ''' can use. Each one starts at 0, so code that reads a field before assigning it sees 0.
    ''' </summary>
    Dim NextCell As Integer
    ''' <summary>
    ''' Integer arithmetic on these indices is overflow-checked by default, so a sum above
    ''' 2,147,483,647, for example Rowi + Rown at that limit, throws OverflowException rather than
    ''' wrapping around.
    ''' </summary>
    Dim Rowi As Integer
    Dim Coli As Integer
    Dim Rown As Integer
    Dim Coln As Integer
    ''' <summary>
    ''' EndRow and EndCol are Long while the other indices are Integer. Storing either one into an
    ''' Integer needs a narrowing conversion, and that conversion throws OverflowException above
    ''' 2,147,483,647.
    ''' </summary>
    Dim EndRow As Long
    ''' <summary>
    ''' A comparison or arithmetic mixing an Integer index with EndCol widens the Integer to Long
    ''' and cannot overflow at that step. Only storing the result back into an Integer narrows it.
    ''' </summary>
    Dim EndCol As Long
    ''' <summary>
    ''' Because CaseNo starts at 0, any test against it before it is first assigned takes the branch
    ''' for 0.
    ''' </summary>
    Dim CaseNo As Integer

End Class
