''' <summary>
''' The 抽出条件 and 設定 menus, the frames' tick-all menus, and the conditions kept in Extract.ini.
''' </summary>
Public Class ConditionTests

    <Fact>
    Public Sub A_mode_chosen_from_the_menu_shows_its_frame_only()
        ' Ui.Main is called before every form action in these tests, and each click or setting
        ' change runs inside Ui.Run.
        Dim Form As Form_main = Ui.Main()
        Ui.Run(Sub() Form.mnuCond_length.PerformClick())
        Assert.True(Form.Opt_Ext_length.Checked)
        ' The four frames are checked in one array so a single assertion reports every visibility.
        ' Only the length frame may be showing after 長さ is chosen.
        Assert.Equal({True, False, False, False}, {Form.Fra_length_Option.Visible, Form.Fra_Ext_chk.Visible, Form.Fra_XYZ_Option.Visible, Form.Fra_AREA_Option.Visible})
        Assert.Contains("【長さ】", Form.Lbl_help.Text)
        ' Choosing another mode must hide the frame the previous mode showed. Frames are replaced,
        ' not added.
        Ui.Run(Sub() Form.mnuCond_Zushin.PerformClick())
        Assert.True(Form.Fra_Zu_Option.Visible And Not Form.Fra_length_Option.Visible)
    End Sub

    <Fact>
    Public Sub A_frame_is_ticked_from_its_menu_and_cleared_from_its_right_click_menu_with_colours_following()
        Dim Form As Form_main = Ui.Main()
        ' OfType keeps only the check boxes placed directly in the frame, so the array lists
        ' exactly the boxes that the tick-all and clear-all menus act on.
        Dim Boxes() As CheckBox = Form.Fra_XYZ_Option.Controls.OfType(Of CheckBox).ToArray()
        Ui.Run(Sub() Form.mnuXYZ_All.PerformClick())
        ' Ticking also recolours each box. A box that is ticked but keeps its old colour fails the
        ' And.
        Assert.All(Boxes, Sub(B) Assert.True(B.Checked And B.ForeColor = Drawing.Color.Magenta))
        Ui.Run(Sub()
                   ' WM_CONTEXTMENU, as a right-click on the frame sends it.
                   Dim Message As Message = Message.Create(Form.Fra_XYZ_Option.Handle, &H7B, Form.Fra_XYZ_Option.Handle, New IntPtr(-1))
                   ' WndProc is protected, so reflection calls it on the frame to deliver the
                   ' message. An lParam of -1 is Win32's value for a menu opened from the
                   ' keyboard, so no cursor position is needed.
                   GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Form.Fra_XYZ_Option, {Message})
                   Form.全て解除SToolStripMenuItem.PerformClick()
                   ' The right-click menu is closed so it does not stay open into the form's next
                   ' use.
                   Form.ContextMenuStrip2.Close()
               End Sub)
        ' The Or fails on any box that is still ticked or still magenta.
        Assert.All(Boxes, Sub(B) Assert.False(B.Checked Or B.ForeColor = Drawing.Color.Magenta))
    End Sub

    <Fact>
    Public Sub Setting_menus_mirror_their_check_boxes()
        Dim Form As Form_main = Ui.Main()
        Ui.Run(Sub() Form.mnu_set_copy.PerformClick())
        Assert.Equal(Form.mnu_set_copy.Checked, Form.Chk_copy_ON.Checked)
        Ui.Run(Sub() Form.mnu_set_copy.PerformClick())
        ' A second click must clear both the menu tick and its box, so the mirror works in both
        ' directions.
        Assert.False(Form.Chk_copy_ON.Checked Or Form.mnu_set_copy.Checked)
        Ui.Run(Sub() Form.mnu_set_mixtext.PerformClick())
        Assert.True(Form.Chk_mixtext.Checked And Form.mnu_set_mixtext.Checked)
        Ui.Run(Sub() Form.mnu_set_mixtext.PerformClick())
        Assert.False(Form.Chk_mixtext.Checked Or Form.mnu_set_mixtext.Checked)
    End Sub

    <Fact>
    Public Sub Conditions_saved_on_exit_are_read_back_at_start()
        Dim Form As Form_main = Ui.Main()
        ' The file sits beside the application. Finally deletes it so saved conditions do not
        ' reach other tests that start the form.
        Dim Ini As String = IO.Path.Combine(Application.StartupPath, "Extract.ini")
        Try
            Ui.Run(Sub()
                       Form.Chk_leng_arc.Checked = True
                       Form.Chk_Ext_UCS.Checked = True
                       Form.Chk_Ext_ketu.Checked = False
                       ' The three boxes are flipped after saving, so a read-back that did nothing
                       ' would leave the flipped values and fail the check below.
                       Form.outset_ini()
                       Form.Chk_leng_arc.Checked = False
                       Form.Chk_Ext_UCS.Checked = False
                       Form.Chk_Ext_ketu.Checked = True
                       Form.set_ini()
                   End Sub)
            ' A ticked box is kept in the file as the line NAME=1.
            Assert.Contains("Chk_leng_arc=1", IO.File.ReadAllLines(Ini))
            Assert.Equal({True, True, False}, {Form.Chk_leng_arc.Checked, Form.Chk_Ext_UCS.Checked, Form.Chk_Ext_ketu.Checked})
        Finally
            IO.File.Delete(Ini)
        End Try
    End Sub

    <Fact>
    Public Sub Exit_asks_first_and_stays_on_cancel()
        Dim Form As Form_main = Ui.Main()
        Ui.Run(Sub() Form.mnuData_Close.PerformClick(), DialogResult.Cancel)
        ' Single requires exactly one message: the exit confirmation, answered with Cancel.
        Assert.Contains("「Extract」を終了します", Ui.Shown.Single())
        ' After Cancel the form must still be showing.
        Assert.True(Form.Visible)
    End Sub

End Class
