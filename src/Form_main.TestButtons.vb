' Routes the main form's two test button clicks directly to FormSet.Cel_Comb_XYZ and
' Extract.change_text, ignoring event arguments.
Partial Friend Class Form_main
    Inherits System.Windows.Forms.Form

    Private Sub Cmd_test_Click(eventSender As Object, eventArgs As EventArgs) Handles Cmd_test.Click
        FormSet.Cel_Comb_XYZ()
    End Sub

    Private Sub Cmd_test2_Click(eventSender As Object, eventArgs As EventArgs) Handles Cmd_test2.Click
        Extract.change_text()
    End Sub

End Class
