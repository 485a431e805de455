Partial Class Form_main
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Public WithEvents mnuSep8 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuSep6 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuSep1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuSep2 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuSep5 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuSep3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuSep7 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents Opt_Ext_Row As System.Windows.Forms.RadioButton
    Public WithEvents Opt_Ext_Col As System.Windows.Forms.RadioButton

End Class
