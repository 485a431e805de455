' Runs the main form's data grid and its extraction options. Grid handlers paint 1-based numbers
' in the row and column headers and tint the cell being edited. The copy, paste, clear, insert,
' delete, sum and join routines all exchange cells through the Windows clipboard as tab-separated
' columns and CrLf-separated rows, so what one copies another can paste. Ext_cond_set and the
' *_cond routines keep frames, colours, enabled states and the shared CaseNo count in step with
' the check boxes and option buttons, and set_ini and outset_ini store the check box states in
' Extract.ini beside the executable. Each Cmd_ routine clears Lst_DataList, calls the Ext_
' routines the checked boxes ask for, and then lays the output out through Col_TEXT_Cel or
' Row_TEXT_Cel depending on Opt_Ext_Row.
Partial Class Form_main
    Inherits System.Windows.Forms.Form

    '	'▼DataGridView1の行ヘッダーに行番号を表示する
    Private Sub DataGridView1_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DataGridView1.CellPainting

        '行番号を描画する
        If e.ColumnIndex < 0 And e.RowIndex >= 0 Then

            '背景を描画する
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

            '行ヘッダーのセルと同じ大きさの長方形を作成
            Dim indexRect As Rectangle = e.CellBounds
            '長方形を少し小さくする
            indexRect.Inflate(-2, -2)
            '行番号を描画する
            TextRenderer.DrawText(e.Graphics,
                (e.RowIndex + 1).ToString(),
                e.CellStyle.Font,
                indexRect,
                e.CellStyle.ForeColor,
                TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)

            '描画が完了したことを知らせる
            e.Handled = True
        End If


        '列番号を描画する
        If e.RowIndex < 0 And e.ColumnIndex >= 0 Then

            '背景を描画する
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)

            '列ヘッダーのセルと同じ大きさの長方形を作成
            Dim indexRect As Rectangle = e.CellBounds
            '長方形を少し小さくする
            indexRect.Inflate(-2, -2)
            '列番号を描画する
            TextRenderer.DrawText(e.Graphics,
                            (e.ColumnIndex + 1).ToString(),
                            e.CellStyle.Font,
                            indexRect,
                            e.CellStyle.ForeColor,
                            TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)

            '描画が完了したことを知らせる
            e.Handled = True
        End If

    End Sub


    '▼DataGridView1_セルを色塗る
    Private Sub DataGridView_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridView1.CellBeginEdit

        ' The cell is found through CurrentCellAddress (X is the column, Y the row) rather than
        ' through e. The colours go on that cell's own style and stay there until CellEndEdit
        ' resets them.
        Dim Col_No As Integer = DataGridView1.CurrentCellAddress.X    '現在編集中の列Noを探す
        Dim Row_No As Integer = DataGridView1.CurrentCellAddress.Y    '現在編集中の行Noを探す

        DataGridView1.Item(Col_No, Row_No).Style.BackColor = Color.Aquamarine
        DataGridView1.Item(Col_No, Row_No).Style.ForeColor = Color.Red

    End Sub

    '▼DataGridView1_セルを色塗る_解除
    Private Sub DataGridView_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit

        Dim Col_No As Integer = DataGridView1.CurrentCellAddress.X    '現在編集中の列Noを探す
        Dim Row_No As Integer = DataGridView1.CurrentCellAddress.Y    '現在編集中の行Noを探す

        ' Color.Empty clears the cell-level colours, so the column, row or grid default style
        ' shows through again.
        DataGridView1.Item(Col_No, Row_No).Style.BackColor = Color.Empty
        DataGridView1.Item(Col_No, Row_No).Style.ForeColor = Color.Empty

    End Sub

    '   ▼コピー
    Sub GridCpy(ByVal Grid As DataGridView)

        'ヘッダー列および「*」行ヘッダーは含みません。
        Grid.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        ' GetClipboardContent packs the selected cells in several formats at once. The next line
        ' keeps only the plain text, which is the form GridPast, GridPast2 and GridPastXYZ read
        ' back. ClipboardCopyMode stays changed on the grid after this call.
        Clipboard.SetDataObject(Grid.GetClipboardContent)

        Clipboard.SetDataObject(Clipboard.GetData(DataFormats.Text))

    End Sub

    ' The clipboard text split into lines at CrLf. A trailing CrLf, as copied grid text usually
    ' has, would give one extra empty element; it is dropped.
    Private Function Clip_Lines(ByVal Copytext As String) As String()
        Dim Lines() As String = Split(Copytext, vbCrLf)
        ' The UBound > 0 test keeps a single empty line as one element. For example,
        ' "a<CR><LF>b<CR><LF>" splits to {"a", "b", ""} and is cut to {"a", "b"}.
        If UBound(Lines) > 0 And Lines(UBound(Lines)) = "" Then ReDim Preserve Lines(UBound(Lines) - 1)
        Return Lines
    End Function

    '   ▼貼付
    Sub GridPast(ByVal Grid As DataGridView)

        ' PostEndX and PostEndy hold the column and row counts. X is the current row index and Y
        ' the current column index, so Grid(Y + V, X + W) below addresses the column first and the
        ' row second.
        Dim PostEndX As Integer
        Dim PostEndy As Integer
        Dim X As Integer
        Dim Y As Integer


        ' UnicodeText keeps non-ASCII cell text intact. GetData gives Nothing when the clipboard
        ' holds no text in that format.
        Dim Copytext As String = CType(Clipboard.GetDataObject().GetData(DataFormats.UnicodeText), String)


        With Grid

            PostEndY = .RowCount            '表の現在の縦ｾﾙ数
            PostEndX = .ColumnCount         '表の現在の横ｾﾙ数
            X = .CurrentCell.RowIndex
            Y = .CurrentCell.ColumnIndex

            '行区切りで分けた文字列を行配列に格納
            ' For "a<TAB>b<CR><LF>c<TAB>d<CR><LF>" 2 lines come back, so the grid grows to 2 rows
            ' from X and the row below the pasted block keeps its values.
            Dim Cpy_GYO_Array() As String = Clip_Lines(Copytext)

            ' The line count sets how far down from the current row the grid must reach before any
            ' value is written.
            Dim Cpy_GYO_MAX As Integer = Cpy_GYO_Array.Length   'クリップボード行数

            '当該行数に不足がある場合は、行数追加
            If PostEndY < X + Cpy_GYO_MAX Then Grid.RowCount = X + Cpy_GYO_MAX

            ' Line W goes to row X + W and tab field V to column Y + V. The block keeps its shape,
            ' with its top-left corner at the current cell.
            For W As Integer = 0 To UBound(Cpy_GYO_Array)   '行配列からの取出し

                'タブで区切った文字列を配列に格納
                Dim Cpy_TAB_Array() As String = Split(Cpy_GYO_Array(W), vbTab)

                '区切った文字列の個数 = クリップボード列数
                Dim Cpy_TAB_MAX As Integer = Cpy_TAB_Array.Length

                ' The width check runs for each line just before that line is written, and no
                ' columns are ever added. With 4 columns and the current cell in column 2, a
                ' 3-field line needs 2 + 3 = 5 > 4, so the paste stops there. Lines above it stay
                ' pasted.
                If PostEndX < Y + Cpy_TAB_MAX Then    'クリップボード文字列の列数が、当該列数に不足している場合
                    MsgBox("列数が少なすぎます。")
                    Exit Sub
                End If

                'クリップボード文字列の個数分、ループ処理
                For V As Integer = 0 To UBound(Cpy_TAB_Array)

                    'チェックボックスに貼り付けの際のチェック
                    If TypeOf Grid(Y + V, X + W) Is DataGridViewCheckBoxCell Then
                        ' A check box cell takes only these four spellings. Anything else, the
                        ' empty string included, stops the paste with earlier cells already
                        ' written.
                        If Cpy_TAB_Array(V) = "FALSE" Or Cpy_TAB_Array(V) = "TRUE" Or Cpy_TAB_Array(V) = "False" Or Cpy_TAB_Array(V) = "True" Then
                        Else
                            MsgBox("チェックボックスに基準外の値を貼り付けようとしています。")
                            Exit Sub


                        End If
                    End If


                    ' Setting Value through the indexer does not start an edit, so the
                    ' CellBeginEdit and CellEndEdit colouring never touches pasted cells.
                    Grid(Y + V, X + W).Value = Cpy_TAB_Array(V)

                Next V


            Next W

        End With

    End Sub

    '複数の範囲をコピーして、一つの範囲に貼り付け
    Sub GridPast2(ByVal Grid As DataGridView)
        'クリップボード取得
        Dim Copytext As String = CType(Clipboard.GetDataObject().GetData(DataFormats.UnicodeText), String)

        ' The layout matches GridPast, but startRow and startCol carry the usual sense:
        ' Grid(startCol + j, startRow + i) is column, then row.
        With Grid
            Dim rowCount As Integer '表の現在の行数
            Dim colCount As Integer '表の現在の列数
            Dim startRow As Integer 'スタートする行
            Dim startCol As Integer 'スタートする列


            '求めるルーチンは
            'クリップボードの中身
            'AA1,BB1,CC1
            'DD2,WW2,XX2
            'となった場合xlReshapeToFitOrientationにより
            '縦方向に追加されるのを
            'AA,BB,CC～
            'DD,ww,xx～
            'と横方向に追加したい場合に
            'クリップボードの中身をループさせてまたぎ、全体をループさせる処理を作る必要があると思われます。
            rowCount = .RowCount
            colCount = .ColumnCount
            startRow = .CurrentCell.RowIndex
            startCol = .CurrentCell.ColumnIndex


            Dim aryY() As String = Clip_Lines(Copytext)
            Dim rows As Integer = aryY.Length
            ' Rows are added at the bottom until the whole block fits below the current row. Rows
            ' are never removed.
            If rowCount < startRow + rows Then Grid.RowCount = startRow + rows


            For i = 0 To UBound(aryY)

                Dim aryX() As String = Split(aryY(i), vbTab)
                Dim ccol As Integer = aryX.Length
                ' Unlike GridPast, this widens the grid instead of stopping. Setting ColumnCount
                ' adds text box columns at the right.
                ' colCount follows the grid, so a narrower later line does not take columns away.
                If colCount < startCol + ccol Then Grid.ColumnCount = startCol + ccol : colCount = .ColumnCount
                'Grid(Ｘ座標,Y座標)


                For j As Integer = 0 To UBound(aryX)

                    'チェックボックスに貼り付けてみた時の対応
                    If TypeOf Grid(startCol + j, startRow + i) Is DataGridViewCheckBoxCell Then
                        ' This is the same check box rule as GridPast. An out-of-range value stops
                        ' the paste, and lines and cells already written stay.
                        If aryX(j) = "FALSE" Or aryX(j) = "TRUE" Or aryX(j) = "False" Or aryX(j) = "True" Then
                        Else
                            MsgBox("チェックボックスに基準外の値を貼り付けようとしています。")
                            Exit Sub
                        End If
                    End If

                    Grid(startCol + j, startRow + i).Value = aryX(j)
                Next
            Next
        End With

    End Sub


    '複数の範囲をコピーして、一つの範囲に貼り付け
    'XYZ用
    Sub GridPastXYZ(ByVal Grid As DataGridView)
        'クリップボード取得
        Dim Copytext As String = CType(Clipboard.GetDataObject().GetData(DataFormats.UnicodeText), String)

        With Grid
            Dim rowCount As Integer '表の現在の行数
            Dim colCount As Integer '表の現在の列数
            Dim startRow As Integer 'スタートする行
            Dim startCol As Integer 'スタートする列

            ' X is the clipboard line, which is also the row offset. Y is the running count of
            ' comma parts on that line, used for widening. Z is the column offset of the next
            ' write, and V is the tab field index.
            Dim X As Integer 'ステップの行数
            Dim Y As Integer 'ステップの列数
            Dim Z As Integer
            Dim V As Integer 'タブ区切りの項目番号


            '求めるルーチンは
            'クリップボードの中身
            'AA1,BB1,CC1
            'DD2,WW2,XX2
            'となった場合xlReshapeToFitOrientationにより
            '縦方向に追加されるのを
            'AA,BB,CC～
            'DD,ww,xx～
            'と横方向に追加したい場合に
            'クリップボードの中身をループさせてまたぎ、全体をループさせる処理を作る必要があると思われます。
            rowCount = .RowCount
            colCount = .ColumnCount
            startRow = .CurrentCell.RowIndex
            startCol = .CurrentCell.ColumnIndex


            Dim aryY() As String = Clip_Lines(Copytext)
            Dim rows As Integer = aryY.Length
            If rowCount < startRow + rows Then Grid.RowCount = startRow + rows

            Dim aryX() As String
            ' Tabs and commas both act as column breaks. For the line "1,2<TAB>3" with startCol 0,
            ' field "1,2" puts 1 and 2 in columns 0 and 1 (Y becomes 2), and field "3" goes to
            ' column 2 (Y becomes 3).
            For X = 0 To UBound(aryY)

                aryX = Split(aryY(X), vbTab)
                ' Z and Y start again on each line, so every line begins at startCol.
                Z = 0
                Y = 0

                Dim aryZ() As String
                For V = 0 To UBound(aryX)

                    aryZ = Split(aryX(V), ",")

                    Dim ccol As Integer = aryZ.Length
                    Y = Y + ccol
                    ' The grid is widened before each field's parts are written, so every column
                    ' index Z is already in range when it is used.
                    If colCount < startCol + Y Then Grid.ColumnCount = startCol + Y : colCount = .ColumnCount
                    'Grid(Ｘ座標,Y座標)

                    For AA As Integer = 0 To UBound(aryZ)


                        'チェックボックスに貼り付けてみた時の対応
                        If TypeOf Grid(startCol + Z, startRow + X) Is DataGridViewCheckBoxCell Then
                            If aryZ(AA) = "FALSE" Or aryZ(AA) = "TRUE" Or aryZ(AA) = "False" Or aryZ(AA) = "True" Then
                            Else
                                MsgBox("チェックボックスに基準外の値を貼り付けようとしています。")
                                Exit Sub
                            End If
                        End If

                        ' Trim strips the spaces around each part, so "1, 2" stores "2" rather
                        ' than " 2".
                        Grid(startCol + Z, startRow + X).Value = Trim(aryZ(AA))
                        Z = Z + 1

                    Next

                Next V

            Next X
        End With

    End Sub

    '   ▼DataGridView内の文字選択範囲を削除する
    Sub GridDelete(ByVal Grid As DataGridView)
        '選択状態がすべてのセルではない時はSelectedCellsを使う
        If Grid.AreAllCellsSelected(True) = False Then

            ' Clearing happens only for a cell selection. When whole rows are selected, or when
            ' every cell is selected, nothing changes.
            If Grid.SelectedRows.Count <= 0 Then    '行選択ではない場合
                Dim Index = Grid.CurrentCell.ColumnIndex

                ' Check box cells are left as they are. Every other selected cell gets the empty
                ' string, and the rows themselves stay.
                For i = 0 To Grid.SelectedCells.Count - 1
                    '選択されているセルをひとつずつEmpty（空欄にする）
                    If (TypeOf (Grid.SelectedCells(i)) Is DataGridViewCheckBoxCell) Then
                    Else
                        Grid.SelectedCells(i).Value = String.Empty
                    End If

                Next
            End If
        End If

    End Sub


    '▼DataGridView内をすべて削除する
    '   行数は残す
    Sub GridAllDelete(ByVal Grid As DataGridView)

        Dim Msg As String = "すべてのデータを削除してよろしいですか？。"

        ' Only No cancels. With a Yes/No box, every other answer means Yes.
        Dim Ans As MsgBoxResult = MsgBox(Msg, MsgBoxStyle.YesNo, "すべて削除確認")

        If Ans = MsgBoxResult.No Then
        Else
            With Grid
                ' Rows.Clear removes every row, and setting RowCount back creates as many blank
                ' rows. The grid keeps its height but loses the values along with any per-row and
                ' per-cell styles.
                Dim LastRow As Integer = .RowCount
                .Rows.Clear()
                .RowCount = LastRow
            End With
        End If

    End Sub

    '   ▼Gridのすべてを選択削除
    Sub GridAllClear(ByVal Grid As DataGridView)

        Dim Msg As String = "すべてのデータを削除してよろしいですか？。"

        Dim Ans As MsgBoxResult = MsgBox(Msg, MsgBoxStyle.YesNo, "すべて削除確認")

        If Ans = MsgBoxResult.No Then
        Else
            With Grid

                ' Unlike GridAllDelete, this keeps the rows and their styles and only overwrites
                ' values. Unlike GridDelete, it also clears check box cells, to False.
                Dim RowsMax As Integer = .RowCount
                Dim ColsMax As Integer = .ColumnCount

                For I As Integer = 0 To RowsMax - 1
                    For J As Integer = 0 To ColsMax - 1
                        ' Grid(J, I) is column J, row I. The check box type is tested per cell, so
                        ' mixed columns are handled.
                        If TypeOf Grid(J, I) Is DataGridViewCheckBoxCell Then
                            Grid(J, I).Value = False
                        Else
                            Grid(J, I).Value = String.Empty
                        End If
                    Next
                Next
            End With
        End If

    End Sub

    '▼選択された行数に対しての行挿入
    '   挿入数は選択行数
    Sub GridInsrt(ByVal Grid As DataGridView)
        ' Index comes from the current cell and SelectedCount from whole-row selection. Both must
        ' be valid before anything is inserted.
        Dim Index As Integer = Grid.CurrentCell.RowIndex
        '選択されている行の数
        Dim SelectedCount = Grid.SelectedRows.Count

        ' The selected rows fix where rows go and how many.
        If Index < 0 Then
            MsgBox("行が正しく選択されていません")
            Exit Sub
        ElseIf SelectedCount <= 0 Then
            MsgBox("左の行ヘッダーをクリックして、行全体を選択してください")
            Exit Sub
        End If


        '選択されている行の数だけ、上に行を挿入する
        ' The rows go above the topmost selected row, wherever the current cell is in the selection.
        Dim Top As Integer = Grid.SelectedRows.Cast(Of DataGridViewRow)().Min(Function(R) R.Index)
        ' Rows are inserted at Top, Top + 1 and so on, so they stack in one block. With Top = 3
        ' and two selected rows, new rows land at 3 and 4, and the old row 3 moves down to 5.
        For i As Integer = Top To Top + SelectedCount - 1

            ' InsertCopy models every new row on row 0, whichever rows were selected.
            Grid.Rows.InsertCopy(0, i)

        Next

    End Sub

    '▼選択行削除
    Sub GridGyoDel(ByVal Grid As DataGridView)
        Dim Index As Integer = Grid.CurrentCell.RowIndex
        '選択されている行の数
        Dim SelectedCount = Grid.SelectedRows.Count

        If Index < 0 Then
            MsgBox("行が正しく選択されていません")
            Exit Sub
        ElseIf SelectedCount <= 0 Then
            MsgBox("左の行ヘッダーをクリックして、行全体を選択してください")
            Exit Sub
        End If

        Dim row As DataGridViewRow
        ' Every selected row is removed except the new-row placeholder, which a DataGridView does
        ' not allow to be removed.
        For Each row In Grid.SelectedRows
            '新しい行でなければ削除する
            If Not row.IsNewRow Then
                Grid.Rows.Remove(row)
            End If
        Next row

    End Sub

    '▼選択範囲の数値を合計する
    Sub Grid_SUM(ByVal Grid As DataGridView)
        ' A Decimal total keeps fractions such as 0.1 exact. Selected cells holding "1.5", "2" and
        ' "abc" give 3.5.
        Dim Total As Decimal = 0
        ' Cells that are not numbers are skipped.
        For Each Cel As DataGridViewCell In Grid.SelectedCells
            If IsNumeric(Cel.Value) Then Total = Total + CDec(Cel.Value)
        Next
        ' The total goes to the clipboard as text before the message box shows it.
        Clipboard.SetText(CStr(Total))
        MsgBox("選択範囲の合計：" & Total & vbCr & "クリップボードへコピーしました。", vbInformation, "範囲を集計")
    End Sub

    '▼選択セルの列幅を変更する
    Sub Grid_Colsel_Width(ByVal Grid As DataGridView)
        ' The current column's width is offered as the default.
        Dim Wid As String = InputBox("列幅を入力してください（ピクセル）", "列幅", Grid.CurrentCell.OwningColumn.Width)
        ' Cancel gives "", which is not a number either.
        If Not IsNumeric(Wid) Then Exit Sub
        ' Every column the selection touches gets the width. Several selected cells in one column
        ' set the same value more than once.
        For Each Cel As DataGridViewCell In Grid.SelectedCells
            Cel.OwningColumn.Width = CInt(Wid)
        Next
    End Sub

    '▼行毎に選択セルの文字を結合してコピー
    Sub Grid_Cel_Comb(ByVal Grid As DataGridView)
        ' This uses the same row-wise join as Grid_Cel_Comb_XYZ, but with no separator.
        Clipboard.SetText(Sel_Join(Grid, ""))
    End Sub

    '▼行毎に選択セルを「x,y,z」として結合してコピー
    Sub Grid_Cel_Comb_XYZ(ByVal Grid As DataGridView)
        Clipboard.SetText(Sel_Join(Grid, ","))
    End Sub

    ' One line per row that holds selected cells, their texts joined left to right with Sep.
    Private Function Sel_Join(ByVal Grid As DataGridView, ByVal Sep As String) As String
        ' The outer key is the row index and the inner key the column index. SortedDictionary
        ' orders both, so the output follows the grid's layout, not the order in which the cells
        ' were selected.
        Dim Rows As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, String))
        For Each Cel As DataGridViewCell In Grid.SelectedCells
            If Not Rows.ContainsKey(Cel.RowIndex) Then Rows.Add(Cel.RowIndex, New SortedDictionary(Of Integer, String))
            Rows(Cel.RowIndex).Add(Cel.ColumnIndex, CStr(Cel.Value))
        Next
        ' Selected cells (row 2, col 3) = "c", (row 2, col 1) = "a" and (row 5, col 1) = "x"
        ' joined with "," give "a,c<CR><LF>x". Unselected gaps leave no empty field, unlike
        ' Sel_Copy.
        Return Join(Rows.Values.Select(Function(Row) Join(Row.Values.ToArray, Sep)).ToArray, vbCrLf)
    End Function

    '▼掛け算して丸めてコピー
    Sub Grid_Cel_Cal(ByVal Grid As DataGridView)
        ' Val reads the leading number of Cmb_Kake.Text. "1.08abc" gives 1.08, and text that does
        ' not start with a number gives 0.
        Sel_Copy(Grid, CDec(Val(Cmb_Kake.Text)))
    End Sub

    '▼丸めてコピー
    Sub Grid_Cel_Maru(ByVal Grid As DataGridView)
        ' A factor of 1 leaves values unchanged, so only the rounding applies.
        Sel_Copy(Grid, 1)
    End Sub

    ' Copies the selected rectangle as GridCpy does (tab between columns, CrLf between rows), each
    ' numeric cell times Kake and rounded to Cmb_Maru decimals; cells outside the selection are empty.
    Private Sub Sel_Copy(ByVal Grid As DataGridView, ByVal Kake As Decimal)
        ' Keta is the number of decimal places, read from Cmb_Maru the same way with Val.
        Dim Keta As Integer = Val(Cmb_Maru.Text)
        Dim Cels = Grid.SelectedCells.Cast(Of DataGridViewCell)()
        Dim Lines As New List(Of String)
        ' The loops cover the bounding rectangle of the selection, from the smallest to the
        ' largest selected row and column, so the clipboard block is rectangular.
        For Row As Integer = Cels.Min(Function(c) c.RowIndex) To Cels.Max(Function(c) c.RowIndex)
            Dim Vals As New List(Of String)
            For Col As Integer = Cels.Min(Function(c) c.ColumnIndex) To Cels.Max(Function(c) c.ColumnIndex)
                ' Unselected cells inside the rectangle become "" and keep their tab slot, so
                ' columns stay aligned when pasted back.
                Dim Val1 As Object = If(Grid(Col, Row).Selected, Grid(Col, Row).Value, "")
                ' Example: with Kake 1.1 and Keta 2, "2.345" becomes 2.5795 and then 2.58.
                ' AwayFromZero turns 0.125 into 0.13 where the default rounding gives 0.12.
                If IsNumeric(Val1) Then Val1 = Math.Round(CDec(Val1) * Kake, Keta, MidpointRounding.AwayFromZero)
                Vals.Add(CStr(Val1))
            Next
            Lines.Add(Join(Vals.ToArray, vbTab))
        Next
        Clipboard.SetText(Join(Lines.ToArray, vbCrLf))
    End Sub

    '▼ラジオボタンの文字色
    Sub RadON(ByVal But As RadioButton)

        ' Checked buttons show Magenta text and unchecked ones Black. This is called to keep a
        ' button's colour in step with its state.
        If But.Checked Then
            But.ForeColor = Color.Magenta
        Else
            But.ForeColor = Color.Black
        End If

    End Sub

    '▼チェックボタンの文字色
    Sub chkON(ByVal But As CheckBox)

        If But.Checked Then
            But.ForeColor = Color.Magenta
        Else
            But.ForeColor = Color.Black
        End If

    End Sub

    ' The four frames of items to extract.
    Private Function Chk_Frames() As GroupBox()
        ' Obj_cond and Ini_Chks both walk these four frames.
        Return {Fra_Ext_chk, Fra_length_Option, Fra_XYZ_Option, Fra_AREA_Option}
    End Function

    '▼対象選択の設定 チェックボタンの文字色がチェックに従う
    Private Sub Obj_cond()
        ' Each box is coloured once now, and CheckedChanged is hooked so later clicks recolour it.
        ' Each call adds one more handler to every box.
        For Each Fra As GroupBox In Chk_Frames()
            For Each Chk As CheckBox In Fra.Controls
                chkON(Chk)
                ' sender arrives as Object and goes to chkON, which takes a CheckBox, through an
                ' implicit conversion.
                AddHandler Chk.CheckedChanged, Sub(sender As Object, e As EventArgs) chkON(sender)
            Next
        Next
    End Sub

    ' The check boxes whose state Extract.ini keeps.
    Private Function Ini_Chks() As List(Of CheckBox)
        ' The list holds the boxes outside the frames plus every CheckBox inside the four frames,
        ' and both reading and writing Extract.ini use it.
        Dim Chks As New List(Of CheckBox) From {Chk_copy_ON, Chk_mixtext, Chk_Ext_ketu, Chk_Ext_UCS, Chk_Ext_inside, Chk_Dim_Mea, Chk_Ext_Zuketu, Chk_Zu_Draw}
        For Each Fra As GroupBox In Chk_Frames()
            Chks.AddRange(Fra.Controls.OfType(Of CheckBox))
        Next
        Return Chks
    End Function

    '▼動作条件を読み込む(Extract.ini)
    Sub set_ini()
        ' The file sits beside the executable, the same path outset_ini writes.
        Dim IniPath As String = Application.StartupPath & "\Extract.ini"
        ' Without the file the defaults set in Load stay.
        If Not System.IO.File.Exists(IniPath) Then Exit Sub
        Dim Chks As List(Of CheckBox) = Ini_Chks()
        For Each IniLine As String In System.IO.File.ReadAllLines(IniPath)
            ' Each line is Name=Number. Lines without exactly one "=" or with an unknown name are
            ' skipped. When a name appears twice, the later line wins.
            Dim Pair() As String = Split(IniLine, "=")
            Dim Chk As CheckBox = Chks.Find(Function(c) c.Name = Pair(0))
            ' Val("1") gives Checked and Val("2") gives Indeterminate, matching the numbers
            ' outset_ini writes.
            If Chk IsNot Nothing And Pair.Length = 2 Then Chk.CheckState = Val(Pair(1))
        Next
    End Sub

    '▼動作条件を保存する(Extract.ini)
    Sub outset_ini()
        Dim IniLines As New List(Of String)
        For Each Chk As CheckBox In Ini_Chks()
            ' CInt of the CheckState writes 0, 1 or 2, which set_ini reads back unchanged.
            IniLines.Add(Chk.Name & "=" & CInt(Chk.CheckState))
        Next
        ' WriteAllLines replaces the whole file, so lines for boxes no longer in Ini_Chks are
        ' dropped.
        System.IO.File.WriteAllLines(Application.StartupPath & "\Extract.ini", IniLines)
    End Sub

    '▼抽出項目の色塗
    Sub Ext_cond_set()

        '文字を抽出
        If Opt_Ext_Text.Checked Then                                            '文字が選ばれたら
            ' Each extraction option follows one pattern. When checked, it gets the &HFF colour,
            ' its frame is shown, its dependent boxes are enabled and Lbl_help gets its text. When
            ' unchecked, the colour goes back to 0, the frame hides and the boxes are disabled.
            Opt_Ext_Text.ForeColor = ColorTranslator.FromOle(&HFF)
            Fra_Ext_chk.Visible = True
            ' Every frame moves to the same spot, 10 pixels below DataGridView1 and level with its
            ' left edge, so they overlap and only the visible one shows.
            Fra_Ext_chk.Top = DataGridView1.Top + DataGridView1.Height + 10
            Fra_Ext_chk.Left = DataGridView1.Left

            ' Lbl_help is overwritten by each checked option in turn, so the last checked one in
            ' this order sets the text.
            Lbl_help.Text = "※【文字】を抽出します。下の項目欄より抽出する項目を選択してください。"
        Else
            Opt_Ext_Text.ForeColor = ColorTranslator.FromOle(0)
            Fra_Ext_chk.Visible = False
        End If

        '長さを抽出
        If Opt_Ext_length.Checked Then
            Fra_length_Option.Visible = True
            Fra_length_Option.Top = DataGridView1.Top + DataGridView1.Height + 10
            Fra_length_Option.Left = DataGridView1.Left

            Opt_Ext_length.ForeColor = ColorTranslator.FromOle(&HFF)
            Chk_Ext_inside.Enabled = True
            Lbl_help.Text = "※【長さ】を抽出します。下の項目欄より抽出する項目を選択してください。"
        Else
            Fra_length_Option.Visible = False
            Opt_Ext_length.ForeColor = ColorTranslator.FromOle(0)
            Chk_Ext_inside.Enabled = False
        End If

        '座標を抽出
        If Opt_Ext_XYZ.Checked Then
            Fra_XYZ_Option.Visible = True
            Fra_XYZ_Option.Top = DataGridView1.Top + DataGridView1.Height + 10
            Fra_XYZ_Option.Left = DataGridView1.Left

            Opt_Ext_XYZ.ForeColor = ColorTranslator.FromOle(&HFF)
            Chk_Ext_UCS.Enabled = True
            Chk_Ext_ketu.Enabled = True
            Lbl_help.Text = "※【座標】を抽出します。下の項目欄より抽出する項目を選択してください。"
        Else
            Fra_XYZ_Option.Visible = False
            Opt_Ext_XYZ.ForeColor = ColorTranslator.FromOle(0)
            Chk_Ext_UCS.Enabled = False
            Chk_Ext_ketu.Enabled = False
        End If


        '面積を抽出
        If Opt_Ext_Aria.Checked Then
            Fra_AREA_Option.Visible = True
            Fra_AREA_Option.Top = DataGridView1.Top + DataGridView1.Height + 10

            Fra_AREA_Option.Left = DataGridView1.Left

            Opt_Ext_Aria.ForeColor = ColorTranslator.FromOle(&HFF)
            Lbl_help.Text = "※【面積】を抽出します。下の項目欄より抽出する項目を選択してください。"
        Else
            Fra_AREA_Option.Visible = False
            Opt_Ext_Aria.ForeColor = ColorTranslator.FromOle(0)
        End If

        ' The dimension option has no frame, and only Chk_Dim_Mea depends on it.
        If Opt_Ext_Dim.Checked Then
            Opt_Ext_Dim.ForeColor = ColorTranslator.FromOle(&HFF)
            Lbl_help.Text = "※【寸法値】を抽出します。"
            Chk_Dim_Mea.Enabled = True
        Else
            Opt_Ext_Dim.ForeColor = ColorTranslator.FromOle(0)
            Chk_Dim_Mea.Enabled = False
        End If

        If Opt_Ext_Zu.Checked Then
            Fra_Zu_Option.Visible = True
            Fra_Zu_Option.Top = DataGridView1.Top + DataGridView1.Height + 10
            Fra_Zu_Option.Left = DataGridView1.Left

            Opt_Ext_Zu.ForeColor = ColorTranslator.FromOle(&HFF)
            Lbl_help.Text = "※【図心】をUCS座標で抽出します。ﾘｰｼﾞｮﾝかﾎﾟﾘﾗｲﾝを選択してください。"
            Chk_Ext_Zuketu.Enabled = True
            Chk_Zu_Draw.Enabled = True
            ' Cmb_MCD and Cmb_Scale follow Chk_Zu_Draw only while this option is checked.
            ' Otherwise they keep whatever state they had.
            If Chk_Zu_Draw.Checked Then
                Cmb_MCD.Enabled = True
                Cmb_Scale.Enabled = True
            Else
                Cmb_MCD.Enabled = False
                Cmb_Scale.Enabled = False
            End If
        Else
            Fra_Zu_Option.Visible = False
            Opt_Ext_Zu.ForeColor = ColorTranslator.FromOle(0)
            Chk_Ext_Zuketu.Enabled = False
            Chk_Zu_Draw.Enabled = False
        End If


        ' Chk_mixtext is used by both Cmd_Text and Cmd_XYZ, so it is enabled when either option is
        ' checked.
        If Opt_Ext_Text.Checked Or Opt_Ext_XYZ.Checked Then
            Chk_mixtext.Enabled = True
        Else
            Chk_mixtext.Enabled = False
        End If


        ' Opt_Ext_Col and Opt_Ext_Row also change their background, so the chosen output direction
        ' stands out.
        If Opt_Ext_Col.Checked Then
            Opt_Ext_Col.ForeColor = ColorTranslator.FromOle(&HFF)
            Opt_Ext_Col.BackColor = ColorTranslator.FromOle(&H80FFFF)
        Else
            Opt_Ext_Col.ForeColor = ColorTranslator.FromOle(0)
            Opt_Ext_Col.BackColor = ColorTranslator.FromOle(&HFFFFC0)
        End If

        If Opt_Ext_Row.Checked Then
            Opt_Ext_Row.ForeColor = ColorTranslator.FromOle(&HFF)
            Opt_Ext_Row.BackColor = ColorTranslator.FromOle(&H80FFFF)
        Else
            Opt_Ext_Row.ForeColor = ColorTranslator.FromOle(0)
            Opt_Ext_Row.BackColor = ColorTranslator.FromOle(&HFFFFC0)
        End If

    End Sub

    '▼【文字】
    Private Sub Cmd_Text()

        ' The list is cleared first, so nothing from an earlier run is left in it.
        Lst_DataList.Clear()

        '選択された時
        If Opt_Ext_Text.Checked = True Then
            '    '▼【文字】

            If Chk_Form_Text.CheckState = CheckState.Checked And Chk_Form_MText.CheckState = CheckState.Unchecked Then              '地積測量図中の【文字】
                ' Text alone and MText alone each get their own routine. The case with both
                ' checked is handled below.
                Ext_ENTI_Text()
            End If

            If Chk_Form_MText.CheckState = CheckState.Checked And Chk_Form_Text.CheckState = CheckState.Unchecked Then                    '複数行文字
                Ext_ENTI_MText()
            End If

            ' With both checked, Chk_mixtext chooses between one combined call and the two
            ' separate calls.
            If Chk_Form_Text.CheckState = CheckState.Checked And Chk_Form_MText.CheckState = CheckState.Checked Then
                If Chk_mixtext.CheckState = CheckState.Checked Then
                    Ext_ENTI_MIXText()
                Else
                    Ext_ENTI_Text()
                    Ext_ENTI_MText()
                End If

            End If

            ' The block option calls both the Text and MText routines for blocks.
            If Chk_Form_name.CheckState = CheckState.Checked Then               'ブロック
                Ext_BLOCK_Text()
                Ext_BLOCK_MText()
            End If

            If Chk_Form_atai.CheckState = CheckState.Checked Then               '属性値
                Ext_ENTI_ATTRIB()
            End If

            If Chk_Ext_hyou.CheckState = CheckState.Checked Then
                Ext_ENTI_TABLE()
            End If

            If Chk_Form_MLeader.CheckState = CheckState.Checked Then
                Ext_ENTI_MLeader()
            End If


            '▼出力の大局整理
            If Opt_Ext_Row.Checked = True Then  '行
                ' Opt_Ext_Row checked leads to Col_TEXT_Cel and unchecked leads to Row_TEXT_Cel.
                ' Every Cmd_ routine uses the same mapping.
                Col_TEXT_Cel()
            Else
                Row_TEXT_Cel()

            End If


        End If

    End Sub

    ''' <summary>
    ''' Lengths are extracted only when Opt_Ext_length is checked and Chk_Ext_inside is unchecked.
    ''' With Chk_Ext_inside checked, the routine only clears Lst_DataList.
    ''' </summary>
    Private Sub Cmd_measu()

        Lst_DataList.Clear()

        '選択された時

        If Opt_Ext_length.Checked Then
            If Chk_Ext_inside.CheckState = CheckState.Unchecked Then               'スルー筆界線の中の点 UnChecked

                If Chk_leng_line.CheckState = CheckState.Checked Then
                    Ext_measu_Line()
                End If

                If Chk_leng_Poly.CheckState = CheckState.Checked Then
                    Ext_measu_Poly()
                End If

                If Chk_leng_3Dpoly.CheckState = CheckState.Checked Then
                    Ext_measu_3DPoly()
                End If

                If Chk_leng_circle.CheckState = CheckState.Checked Then
                    Ext_measu_circle()
                End If

                If Chk_leng_arc.CheckState = CheckState.Checked Then
                    Ext_measu_arc()
                End If

                If Chk_leng_ELLIPSE.CheckState = CheckState.Checked Then
                    Ext_measu_ELLIPSE()
                End If

                If Chk_leng_SPLINE.CheckState = CheckState.Checked Then
                    Ext_measu_SPLINE()
                End If

                If Chk_leng_REGION.CheckState = CheckState.Checked Then
                    Ext_measu_REGION()
                End If

                '▼出力の大局整理
                If Opt_Ext_Row.Checked Then  '行
                    Col_TEXT_Cel()
                Else
                    Row_TEXT_Cel()
                End If

            End If
        End If

    End Sub

    '▼【座標】
    Private Sub Cmd_XYZ()

        Lst_DataList.Clear()


        '選択された時

        If Opt_Ext_XYZ.Checked Then
            ' This routine handles the unchecked Chk_Ext_UCS case and Cmd_UCS handles the checked
            ' one, so only one of them produces output for the same settings.
            If Chk_Ext_UCS.CheckState = CheckState.Unchecked Then                  'UCS座標 UnChecked
                If Chk_XYZ_Line.CheckState = CheckState.Checked Then
                    Ext_XYZ_Line()
                End If

                If Chk_XYZ_Poly.CheckState = CheckState.Checked Then
                    Ext_XYZ_Poly()
                End If

                If Chk_XYZ_3DPoly.CheckState = CheckState.Checked Then
                    Ext_XYZ_3DPoly()
                End If

                If Chk_XYZ_Point.CheckState = CheckState.Checked Then
                    Ext_XYZ_POINT()
                End If

                ' Text and MText follow the same three-way rule as in Cmd_Text, with Chk_mixtext
                ' deciding the case where both are checked.
                If Chk_XYZ_Text.CheckState = CheckState.Checked And Chk_XYZ_Mtext.CheckState = CheckState.Unchecked Then
                    Ext_XYZ_TEXT()
                End If

                If Chk_XYZ_Mtext.CheckState = CheckState.Checked And Chk_XYZ_Text.CheckState = CheckState.Unchecked Then
                    Ext_XYZ_MTEXT()
                End If

                If Chk_XYZ_Text.CheckState = CheckState.Checked And Chk_XYZ_Mtext.CheckState = CheckState.Checked Then
                    If Chk_mixtext.CheckState = CheckState.Checked Then
                        Ext_XYZ_MIXTEXT()
                    Else
                        Ext_XYZ_TEXT()
                        Ext_XYZ_MTEXT()
                    End If
                End If

                If Chk_XYZ_Block.CheckState = CheckState.Checked Then
                    Ext_XYZ_INSERT()
                End If

                If Chk_XYZ_circle.CheckState = CheckState.Checked Then
                    Ext_XYZ_CIRCLE()
                End If

                '▼出力の大局整理
                If Opt_Ext_Row.Checked = True Then  '行
                    Col_TEXT_Cel()
                Else
                    Row_TEXT_Cel()
                End If

            End If

        End If

    End Sub


    '▼【図面座標】
    Private Sub Cmd_UCS()

        Lst_DataList.Clear()

        '選択された時
        If Opt_Ext_XYZ.Checked Then
            ' On the UCS path, the same check boxes pick the Ext_UCS_ routines.
            If Chk_Ext_UCS.CheckState = CheckState.Checked Then                 'UCS座標
                If Chk_XYZ_Line.CheckState = CheckState.Checked Then
                    Ext_UCS_Line()
                End If
                If Chk_XYZ_Poly.CheckState = CheckState.Checked Then
                    Ext_UCS_Poly()
                End If
                If Chk_XYZ_3DPoly.CheckState = CheckState.Checked Then
                    Ext_UCS_3DPoly()
                End If
                If Chk_XYZ_Point.CheckState = CheckState.Checked Then
                    Ext_UCS_Point()
                End If
                ' Unlike Cmd_XYZ, Text and MText are called independently here, and Chk_mixtext is
                ' not consulted.
                If Chk_XYZ_Text.CheckState = CheckState.Checked Then
                    Ext_UCS_TEXT()
                End If
                If Chk_XYZ_Mtext.CheckState = CheckState.Checked Then
                    Ext_UCS_MTEXT()
                End If
                If Chk_XYZ_Block.CheckState = CheckState.Checked Then
                    Ext_UCS_INSERT()
                End If
                If Chk_XYZ_circle.CheckState = CheckState.Checked Then
                    Ext_UCS_CIRCLE()
                End If

                '▼出力の大局整理
                If Opt_Ext_Row.Checked = True Then  '行
                    Col_TEXT_Cel()
                Else
                    Row_TEXT_Cel()
                End If

            End If
        End If

    End Sub


    '▼【面積】
    Private Sub Cmd_AREA()

        Lst_DataList.Clear()

        '選択された時

        If Opt_Ext_Aria.Checked Then

            ' The Fra_AREA_ names are read as check boxes through CheckState.
            If Fra_AREA_Poly.CheckState = CheckState.Checked Then
                Ext_AREA_Poly()
            End If

            If Fra_AREA_3DPoly.CheckState = CheckState.Checked Then
                Ext_AREA_3DPoly()
            End If

            If Fra_AREA_REGION.CheckState = CheckState.Checked Then
                Ext_AREA_REGION()
            End If

            If Fra_AREA_circle.CheckState = CheckState.Checked Then
                Ext_AREA_circle()
            End If

            If Fra_AREA_ELLIPSE.CheckState = CheckState.Checked Then
                Ext_AREA_ELLIPSE()
            End If

            '▼出力の大局整理
            If Opt_Ext_Row.Checked = True Then  '行
                Col_TEXT_Cel()
            Else
                Row_TEXT_Cel()
            End If

        End If

    End Sub

    Private Sub Cmd_DIM()
        Lst_DataList.Clear()

        If Opt_Ext_Dim.Checked Then
            ' Chk_Dim_Mea chooses between exactly one of the two dimension routines.
            If Chk_Dim_Mea.CheckState = CheckState.Checked Then
                Ext_DIM_Text()
            Else
                Ext_DIM_DisplayText()
            End If

            '▼出力の大局整理
            If Opt_Ext_Row.Checked = True Then  '行
                Col_TEXT_Cel()
            Else
                Row_TEXT_Cel()
            End If

        End If

    End Sub
    Private Sub Cmd_Zushin()

        Lst_DataList.Clear()
        '選択された時

        If Opt_Ext_Zu.Checked Then

            ' There is no check box choice here: the option alone runs the single region routine.
            Ext_Zushin_REGION()

            '▼出力の大局整理
            If Opt_Ext_Row.Checked = True Then  '行
                Col_TEXT_Cel()
            Else
                Row_TEXT_Cel()
            End If
        End If

    End Sub

    Private Sub Text_cond()

        ' CaseNo is shared with the other *_cond routines, and each of them resets it before
        ' counting.
        CaseNo = 0                    '項目数を取得する変数を初期化

        If Opt_Ext_Text.Checked Then                                            '文字が選ばれたら

            ' Each of the six boxes adds one, so CaseNo ranges from 0 to 6 while Opt_Ext_Text is
            ' checked.
            If Chk_Form_Text.CheckState = CheckState.Checked Then               '地積測量図中の【文字】が選ばれたら
                CaseNo = CaseNo + 1
            End If

            If Chk_Form_MText.CheckState = CheckState.Checked Then              '複数行文字
                CaseNo = CaseNo + 1
            End If

            If Chk_Form_name.CheckState = CheckState.Checked Then               'ブロック
                CaseNo = CaseNo + 1
            End If

            If Chk_Form_atai.CheckState = CheckState.Checked Then               '属性値
                CaseNo = CaseNo + 1
            End If

            If Chk_Ext_hyou.CheckState = CheckState.Checked Then                '表
                CaseNo = CaseNo + 1
            End If

            If Chk_Form_MLeader.CheckState = CheckState.Checked Then                'MLeader
                CaseNo = CaseNo + 1
            End If

        Else
            CaseNo = 0
        End If

    End Sub

    '長さ、座標、面積の項目数 CaseNoはチェックされた数、抽出が選ばれていなければ0
    Private Sub measu_cond()
        CaseNo = 0
        ' Unlike Text_cond, this counts every box in the frame through Chk_Count instead of naming
        ' them.
        If Opt_Ext_length.Checked Then CaseNo = Chk_Count(Fra_length_Option)
    End Sub

    Private Sub XYZ_cond()
        CaseNo = 0
        If Opt_Ext_XYZ.Checked Then CaseNo = Chk_Count(Fra_XYZ_Option)
    End Sub

    Private Sub AREA_cond()
        CaseNo = 0
        If Opt_Ext_Aria.Checked Then CaseNo = Chk_Count(Fra_AREA_Option)
    End Sub

    Private Function Chk_Count(ByVal Fra As GroupBox) As Integer
        ' The function's own name is the counter, starting at 0. Only Checked counts, so
        ' Indeterminate boxes are left out. Every control in the frame is taken as a CheckBox.
        For Each Chk As CheckBox In Fra.Controls
            If Chk.CheckState = CheckState.Checked Then Chk_Count = Chk_Count + 1
        Next
    End Function

End Class
