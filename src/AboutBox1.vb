''' <summary>
''' The version information: title, version, copyright and description from My.Application.Info.
''' </summary>
Public Class AboutBox1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so OKButton_Click below can attach with Handles. It is also made the
    ''' AcceptButton, so pressing Enter closes the form as well.
    ''' </summary>
    Friend WithEvents OKButton As New Button With {.Text = "OK"}

    Public Sub New()
        With My.Application.Info
            Text = String.Format("{0} のバージョン情報", .Title)
            Dim Panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(10)}
            ' These four lines become labels stacked top to bottom in this order, and the OK
            ' button is added after them, so it sits below the text.
            For Each Line As String In {.Title, String.Format("バージョン {0}", .Version), .Copyright, .Description}
                Panel.Controls.Add(New Label With {.Text = Line, .AutoSize = True})
            Next
            Panel.Controls.Add(OKButton)
            Controls.Add(Panel)
        End With
        AcceptButton = OKButton
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(300, 160)
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Close()
    End Sub

End Class
