''' <summary>
''' The ヘルプ menu and the product button.
''' </summary>
Public Class HelpTests

    ' Clicks Item and returns the version information form that it opened, closing it.
    Private Shared Function AboutShownBy(ByVal Click As Action) As String
        Dim Text As String = Nothing
        Ui.Run(Sub()
                   Click()
                   Dim About As Form = Application.OpenForms.OfType(Of Extract_3.AboutBox1).Single()
                   Text = String.Join(" ", About.Controls(0).Controls.OfType(Of Label).Select(Function(L) L.Text))
                   About.Close()
               End Sub)
        Return Text
    End Function

    <Fact>
    Public Sub Version_information_opens_from_the_menu_and_the_product_button()
        Dim Form As Form_main = Ui.Main()
        ' My.Application.Info describes the program that runs: here, the test runner.
        Dim Version As String = "バージョン " & Reflection.Assembly.GetEntryAssembly().GetName().Version.ToString()
        Assert.Contains(Version, AboutShownBy(Sub() Form.mnuhelp_About.PerformClick()))
        Assert.Contains(Version, AboutShownBy(Sub() Form.Cmd_Part.PerformClick()))
    End Sub

    <Fact>
    Public Sub The_help_file_is_built_beside_the_program()
        Dim Program As String = GetType(Form_main).Assembly.Location
        Dim Built As String = IO.Path.Combine(IO.Path.GetDirectoryName(Program), "..", "..", "..", "..", "src", "bin", "Debug", "net48")
        Assert.True(IO.File.Exists(IO.Path.Combine(Built, "Extractのヘルプ.chm")))
        Assert.True(IO.File.Exists(IO.Path.Combine(Built, "Extract.exe")))
    End Sub

End Class
