''' <summary>
''' Opens a drawing of tests/data in the AutoCAD stand-in and runs the program's own extraction
''' entry on it.
''' </summary>
Friend Class Cad

    Public Shared Sub Open(ByVal Drawing As String)
        Environment.SetEnvironmentVariable("EXTRACT_DRAWING", If(Drawing Is Nothing, Nothing, IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Cad).Assembly.Location), "data", Drawing & ".dxf")))
    End Sub

    ''' <summary>
    ''' Empties the grid, sets Setup's conditions and presses ファイル > 図形を選択 on Drawing.
    ''' </summary>
    Public Shared Function Extract(ByVal Drawing As String, ByVal Setup As Action(Of Form_main), ByVal ParamArray Answers() As Object) As Form_main
        Dim Form As Form_main = Ui.Main()
        Open(Drawing)
        Ui.Run(Sub()
                   For Each Row As DataGridViewRow In Form.DataGridView1.Rows
                       For Each Cell As DataGridViewCell In Row.Cells
                           Cell.Value = Nothing
                       Next
                   Next
                   Form.DataGridView1.CurrentCell = Form.DataGridView1(0, 0)
                   Defaults(Form)
                   Setup(Form)
                   Form.mnuData_select_Click(Nothing, EventArgs.Empty)
               End Sub, Answers)
        Return Form
    End Function

    ' Down the grid, values joined, no item ticked, every option off.
    Private Shared Sub Defaults(ByVal Form As Form_main)
        Form.Opt_Ext_Row.Checked = True
        Form.Chk_Ext_ketu.Checked = True
        Form.Chk_Ext_Zuketu.Checked = True
        Form.Opt_Region.Checked = True
        For Each Box As CheckBox In {Form.Chk_Ext_UCS, Form.Chk_Ext_inside, Form.Chk_Dim_Mea, Form.Chk_mixtext, Form.Chk_Zu_Draw}
            Box.Checked = False
        Next
        FormSet.Un_Chk_Text_All()
        FormSet.Un_Chk_Leng_All()
        FormSet.Un_Chk_XYZ_All()
        FormSet.Un_Chk_Aria_All()
    End Sub

    ''' <summary>
    ''' The grid's filled rows, cells joined by "|".
    ''' </summary>
    Public Shared Function Rows(ByVal Form As Form_main) As String()
        Return Form.DataGridView1.Rows.Cast(Of DataGridViewRow)().
            Select(Function(R) String.Join("|", R.Cells.Cast(Of DataGridViewCell)().Select(Function(C) CStr(C.Value))).TrimEnd("|"c)).
            Where(Function(R) R <> "").ToArray()
    End Function

End Class
