''' <summary>
''' Checks the main form as started: the trial notice and caption, the title, the grid size and
''' first column width, and the entries of the condition lists.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_shows_the_trial_notice_and_lays_out_the_grid_and_conditions()
        Dim Form As Form_main = Ui.Main()
        ' StartDialogs keeps the dialogs noted when the main form was first shown, whichever test
        ' showed it first.
        Assert.Contains(Ui.StartDialogs, Function(D) D.Contains("試用版として起動します"))
        Assert.Equal("試用版解除", Form.Cmd_Part.Text)
        Assert.StartsWith("Extract Ver", Form.Text)
        Assert.True(Form.DataGridView1.ColumnCount >= 10 And Form.DataGridView1.RowCount >= 50)
        Assert.Equal(Extract_3.Extract.ColWid, Form.DataGridView1.Columns(0).Width)
        Assert.Equal(17, Form.Cbo_Ext_seido.Items.Count)
        Assert.Equal(28, Form.Cmb_Scale.Items.Count)
        Assert.Equal({"1000", "100", "10", "1", "0.1", "0.01", "0.001"}, Form.Cmb_Kake.Items.Cast(Of String))
        Assert.Equal(9, Form.Cmb_Maru.Items.Count)
    End Sub

End Class
