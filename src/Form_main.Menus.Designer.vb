Partial Class Form_main
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnuData_select As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuData_Calc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuData_Close As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit_copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit_Paste_xyz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit_scope As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit_Col As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit_Insert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit_Dele As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit_SUM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEdit_comb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit_XYZ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCond_Text As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCond_length As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCond_XYZ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCond_Aria As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCond_Dim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_Cond As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuText_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuText__kaijyo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLengh_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLengh_kaijyo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLengh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuXYZ_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuXYZ_kaijyo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuXYZ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAria_All As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAria_kaijyo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAria As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_set_copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_set_mixtext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_set As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuhelp_help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuhelp_URL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuhelp_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuhelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
