' Handles display events on the main form. The two option buttons recolor themselves when they are
' checked or unchecked. The draw checkbox turns the circle-size and scale combo boxes on and off.
' Opening either the context menu or the Edit menu moves focus to the data grid.
Partial Friend Class Form_main
    Inherits System.Windows.Forms.Form

    Private Sub Opt_Region_CheckedChanged(sender As Object, e As EventArgs) Handles Opt_Region.CheckedChanged

        ' sender is late-bound, so this only works while it is wired to a control that has
        ' Checked, ForeColor and BackColor.
        If sender.Checked = True Then

            sender.ForeColor = ColorTranslator.FromOle(&HFF)
            sender.BackColor = ColorTranslator.FromOle(&H80FFFF)
        Else
            sender.ForeColor = ColorTranslator.FromOle(&H0)
            sender.BackColor = ColorTranslator.FromOle(&HFFFFC0)
        End If

    End Sub
    Private Sub Opt_Pline_CheckedChanged(sender As Object, e As EventArgs) Handles Opt_Pline.CheckedChanged

        If sender.Checked = True Then

            sender.ForeColor = ColorTranslator.FromOle(&HFF)
            sender.BackColor = ColorTranslator.FromOle(&H80FFFF)

        Else
            sender.ForeColor = ColorTranslator.FromOle(&H0)
            sender.BackColor = ColorTranslator.FromOle(&HFFFFC0)
        End If

    End Sub

    ''' <summary>
    ''' M_point reads Cmb_MCD and Cmb_Scale to size the marker circle, so they can be used only
    ''' while drawing is on.
    ''' </summary>
    Private Sub Chk_Zu_Draw_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Zu_Draw.CheckedChanged
        If sender.Checked = True Then
            Cmb_MCD.Enabled = True
            Cmb_Scale.Enabled = True
        Else
            Cmb_MCD.Enabled = False
            Cmb_Scale.Enabled = False
        End If
    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object,
                                           e As System.ComponentModel.CancelEventArgs) _
                                           Handles ContextMenuStrip1.Opening
        DataGridView1.Select()
    End Sub

    Private Sub MnuEdit_DropDownOpened(sender As Object, e As EventArgs) Handles mnuEdit.DropDownOpened
        DataGridView1.Select()
    End Sub

End Class
