''' <summary>
''' The grid's menus, reached through FormSet with DataGridView1 active, as the menus reach them.
''' </summary>
Public Class GridTests

    ' Empties the grid, writes Values from the top left (rows of tab-separated cells) and selects
    ' the cells named "column,row" in Selected, the first one current.
    Private Shared Function Grid(ByVal Values As String, ByVal ParamArray Selected() As String) As DataGridView
        Dim Form As Form_main = Ui.Main()
        Dim View As DataGridView = Form.DataGridView1
        Ui.Run(Sub()
                   ' Ten columns and fifty fresh rows give every test the same empty grid,
                   ' whatever an earlier test left.
                   View.ColumnCount = 10
                   View.Rows.Clear()
                   View.RowCount = 50
                   ' Values uses LF between rows and tabs between cells, so a trailing LF gives an
                   ' empty last row.
                   Dim Lines() As String = Values.Split(CChar(vbLf))
                   For Row As Integer = 0 To Lines.Length - 1
                       Dim Cells() As String = Lines(Row).Split(CChar(vbTab))
                       For Col As Integer = 0 To Cells.Length - 1
                           View(Col, Row).Value = Cells(Col)
                       Next
                   Next
                   Dim First() As String = Selected(0).Split(","c)
                   ' The first named cell becomes current. Setting CurrentCell also selects it, so
                   ' the selection is cleared before the named cells are selected.
                   View.CurrentCell = View(CInt(First(0)), CInt(First(1)))
                   View.ClearSelection()
                   For Each Name As String In Selected
                       Dim At() As String = Name.Split(","c)
                       View(CInt(At(0)), CInt(At(1))).Selected = True
                   Next
                   ' FormSet acts on the active grid, so the grid is made active as a menu click
                   ' would leave it.
                   Form.ActiveControl = View
               End Sub)
        Return View
    End Function

    Private Shared Function ClipboardText() As String
        Dim Text As String = Nothing
        ' Clipboard access needs an STA thread, so it runs inside Ui.Run with the form.
        Ui.Run(Sub() Text = Clipboard.GetText())
        Return Text
    End Function

    Private Shared Function Cell(ByVal View As DataGridView, ByVal Col As Integer, ByVal Row As Integer) As String
        ' Untouched cells hold Nothing, which becomes "" so they compare equal to empty text.
        Return CStr(If(View(Col, Row).Value, ""))
    End Function

    <Fact>
    Public Sub Sum_adds_the_numbers_of_the_selection_and_copies_the_total()
        ' The selection is 1.5, 2 and "abc", while 100 stays unselected. Text is skipped, so the
        ' total is 1.5 + 2 = 3.5.
        Grid("1.5" & vbTab & "2" & vbTab & "abc" & vbTab & "100", "0,0", "1,0", "2,0")
        Ui.Run(AddressOf FormSet.Cel_SUM)
        Assert.Contains("3.5", Ui.Shown.Single())
        Assert.Equal("3.5", ClipboardText())
    End Sub

    <Fact>
    Public Sub Column_width_goes_to_every_selected_column_unless_cancelled()
        Dim View As DataGridView = Grid("a", "1,0", "2,3")
        ' The selected cells lie in columns 1 and 2 on different rows, and the width answered to
        ' the prompt goes to both columns.
        Ui.Run(AddressOf FormSet.Colsel_Width, "120")
        Assert.Equal({120, 120}, {View.Columns(1).Width, View.Columns(2).Width})
        Ui.Run(AddressOf FormSet.Colsel_Width, DialogResult.Cancel)
        ' Neither a Cancel nor an answer that is not a number may change the widths.
        Ui.Run(AddressOf FormSet.Colsel_Width, "wide")
        Assert.Equal({120, 120}, {View.Columns(1).Width, View.Columns(2).Width})
        ' Column 0 holds a value but no selected cell, so it keeps its width.
        Assert.NotEqual(120, View.Columns(0).Width)
    End Sub

    <Fact>
    Public Sub Join_puts_each_rows_texts_together()
        ' The cells are joined by column within each row, so "ab" comes out although (1,0) was
        ' selected first. The unselected "x" is left out, and rows are separated by CRLF.
        Grid("a" & vbTab & "b" & vbTab & "x" & vbLf & "c", "1,0", "0,0", "0,1")
        Ui.Run(AddressOf FormSet.Cel_Comb)
        Assert.Equal("ab" & vbCrLf & "c", ClipboardText())
    End Sub

    <Fact>
    Public Sub Join_as_coordinates_pastes_back_as_coordinates()
        Dim View As DataGridView = Grid("1" & vbTab & "2" & vbTab & "3" & vbLf & "4" & vbTab & "5" & vbTab & "6", "0,0", "1,0", "2,0", "0,1", "1,1", "2,1")
        Ui.Run(AddressOf FormSet.Cel_Comb_XYZ)
        Assert.Equal("1,2,3" & vbCrLf & "4,5,6", ClipboardText())
        Ui.Run(Sub() View.CurrentCell = View(4, 5))
        Ui.Run(AddressOf FormSet.Paste_menuXYZ)
        ' Pasting at column 4, row 5 splits each line at its commas: 1, 2, 3 fill columns 4 to 6,
        ' and the second line goes one row down, so (6,6) gets 6.
        Assert.Equal({"1", "2", "3", "6"}, {Cell(View, 4, 5), Cell(View, 5, 5), Cell(View, 6, 5), Cell(View, 6, 6)})
    End Sub

    <Fact>
    Public Sub Calculated_copy_multiplies_and_rounds_away_from_zero()
        Grid("1234.5" & vbTab & "x" & vbTab & "-1234.5" & vbLf & "" & vbTab & "" & vbTab & "7", "0,0", "1,0", "2,0", "2,1")
        Ui.Run(Sub()
                   ' Cmb_Kake is the multiplier and Cmb_Maru is the number of decimal places.
                   Ui.Main().Cmb_Kake.Text = "0.001"
                   Ui.Main().Cmb_Maru.Text = "3"
               End Sub)
        Ui.Run(AddressOf FormSet.Cel_Copy_Cal)
        ' 1234.5 × 0.001 = 1.2345 rounds away from zero to 1.235, where rounding half to even
        ' would give 1.234. The result is -1.235 for the negative. "x" is copied as it is, and the
        ' empty cells in the copied block stay empty.
        Assert.Equal("1.235" & vbTab & "x" & vbTab & "-1.235" & vbCrLf & vbTab & vbTab & "0.007", ClipboardText())
    End Sub

    <Fact>
    Public Sub Rounded_copy_rounds_without_multiplying()
        Grid("2.5" & vbTab & "-2.5", "0,0", "1,0")
        Ui.Run(Sub()
                   Ui.Main().Cmb_Kake.Text = "1000"
                   Ui.Main().Cmb_Maru.Text = "0"
               End Sub)
        Ui.Run(AddressOf FormSet.Cel_Copy_Maru)
        ' Cmb_Kake is ignored here. 2.5 becomes 3 and -2.5 becomes -3, both away from zero.
        Assert.Equal("3" & vbTab & "-3", ClipboardText())
    End Sub

    <Fact>
    Public Sub Copy_asks_first_when_set_to_and_pastes_as_several_ranges()
        Dim View As DataGridView = Grid("a" & vbTab & "b", "0,0", "1,0")
        ' "old" lets the test see that a cancelled copy leaves the clipboard alone.
        Ui.Run(Sub() Clipboard.SetText("old"))
        Ui.Run(Sub() Ui.Main().mnu_set_copy.Checked = True)
        ' With mnu_set_copy ticked, the copy asks first, and Cancel must not copy.
        Ui.Run(AddressOf FormSet.copy_menu2, DialogResult.Cancel)
        Assert.Equal("old", ClipboardText())
        Ui.Run(AddressOf FormSet.copy_menu2, DialogResult.OK)
        ' The setting is turned off again so later copies are not asked.
        Ui.Run(Sub() Ui.Main().mnu_set_copy.Checked = False)
        ' StartsWith allows for a line break after the copied row.
        Assert.StartsWith("a" & vbTab & "b", ClipboardText())
        Ui.Run(Sub() View.CurrentCell = View(8, 2))
        ' The two copied cells land from the current cell rightward, in columns 8 and 9.
        Ui.Run(AddressOf FormSet.Paste_menu2)
        Assert.Equal({"a", "b"}, {Cell(View, 8, 2), Cell(View, 9, 2)})
    End Sub

    <Fact>
    Public Sub Pasting_keeps_the_cells_it_does_not_paste_over()
        ' Text that ends with a line break, as a spreadsheet copies it, leaves the row below alone.
        For Each Paste As Action In New Action() {AddressOf FormSet.Paste_menu, AddressOf FormSet.Paste_menu2, AddressOf FormSet.Paste_menuXYZ}
            Dim View As DataGridView = Grid(vbLf & vbLf & "keep", "0,0")
            Ui.Run(Sub() Clipboard.SetText("1" & vbTab & "2" & vbCrLf & "3" & vbTab & "4" & vbCrLf))
            Ui.Run(Paste)
            ' Every paste menu must fill only the four cells it has text for, and must leave
            ' "keep" in row 2.
            Assert.Equal({"1", "2", "3", "4", "keep"}, {Cell(View, 0, 0), Cell(View, 1, 0), Cell(View, 0, 1), Cell(View, 1, 1), Cell(View, 0, 2)})
        Next
        ' A narrower line after a wider one keeps the columns that the wider one added.
        Dim Wide As DataGridView = Grid("", "8,0")
        Ui.Run(Sub() Clipboard.SetText("a" & vbTab & "b" & vbTab & "c" & vbTab & "d" & vbCrLf & "e" & vbTab & "f" & vbTab & "g"))
        Ui.Run(AddressOf FormSet.Paste_menu2)
        ' The four-cell line pasted at column 8 needs columns 8 to 11, so the grid grows from 10
        ' to 12 columns.
        Assert.Equal(12, Wide.ColumnCount)
        ' The second line is one cell narrower and ends at column 10, and column 11 of the first
        ' row keeps its "d".
        Assert.Equal({"d", "g"}, {Cell(Wide, 11, 0), Cell(Wide, 10, 1)})
    End Sub

    <Fact>
    Public Sub Clearing_the_selection_or_everything()
        Dim View As DataGridView = Grid("a" & vbTab & "b" & vbLf & "c", "1,0")
        ' SetDele_menu empties only the selected cell (1,0).
        Ui.Run(AddressOf FormSet.SetDele_menu)
        Assert.Equal({"a", "", "c"}, {Cell(View, 0, 0), Cell(View, 1, 0), Cell(View, 0, 1)})
        ' Dele_menu asks first, and No leaves every cell as it was.
        Ui.Run(AddressOf FormSet.Dele_menu, DialogResult.No)
        Assert.Equal("a", Cell(View, 0, 0))
        Ui.Run(AddressOf FormSet.Dele_menu, DialogResult.Yes)
        Assert.Equal({"", ""}, {Cell(View, 0, 0), Cell(View, 0, 1)})
        ' Clearing everything empties the cells but keeps all fifty rows.
        Assert.Equal(50, View.RowCount)
    End Sub

    <Fact>
    Public Sub Rows_are_inserted_and_deleted_only_when_whole_rows_are_selected()
        Dim View As DataGridView = Grid("a" & vbLf & "b" & vbLf & "c", "0,2")
        Ui.Run(AddressOf FormSet.Gyoin_menu)
        ' Only one cell is selected, not a whole row, so nothing is inserted and one message is
        ' shown.
        Assert.Contains("行全体を選択してください", Ui.Shown.Single())
        Ui.Run(Sub()
                   View.CurrentCell = View(0, 1)
                   View.Rows(1).Selected = True
               End Sub)
        ' With row 1 selected whole, one row goes in above it: "b" moves to row 2 and "c" to row
        ' 3.
        Ui.Run(AddressOf FormSet.Gyoin_menu)
        ' The new row's own cells are left unread: Mono's InsertCopy puts the copied row object in its first cell.
        Assert.Equal({"a", "b", "c"}, {Cell(View, 0, 0), Cell(View, 0, 2), Cell(View, 0, 3)})
        Assert.Equal(51, View.RowCount)
        Ui.Run(Sub()
                   View.CurrentCell = View(0, 2)
                   View.ClearSelection()
                   View.Rows(2).Selected = True
               End Sub)
        ' Row 2 now holds "b". Deleting it leaves "c" in row 2 under the inserted row and brings
        ' the count back to 50.
        Ui.Run(AddressOf FormSet.GyoDele_menu)
        Assert.Equal({"a", "c"}, {Cell(View, 0, 0), Cell(View, 0, 2)})
        Assert.Equal(50, View.RowCount)
        ' Rows selected downward from the current row get as many new rows above them.
        Ui.Run(Sub()
                   View.CurrentCell = View(0, 0)
                   View.ClearSelection()
                   View.Rows(0).Selected = True
                   View.Rows(1).Selected = True
               End Sub)
        ' Rows 0 and 1 are selected from the current row down, so two rows go in above them: "a"
        ' moves to row 2 and "c" from row 2 to row 4.
        Ui.Run(AddressOf FormSet.Gyoin_menu)
        Assert.Equal({"a", "c"}, {Cell(View, 0, 2), Cell(View, 0, 4)})
        Assert.Equal(52, View.RowCount)
    End Sub

End Class
