' Sets up and drives the main window. On load it stops a second copy of the program, sizes the
' grid to the screen DPI, fills the option combo boxes with preset values and restores the check
' box settings. On resize it keeps the grid, the side frames and the bottom frames tied to the
' form's edges. The menu bar and the grid's context menu pass their commands to shared FormSet
' routines, so both menus run the same code. The extract button connects to the running CAD
' session and runs each checked extraction in a fixed order: text, length, coordinates, area,
' dimensions, centroid. Before each of the first four it refreshes CaseNo through that section's
' *_cond routine, and a CaseNo of 0 stops the run with a message.
Partial Friend Class Form_main
	Inherits System.Windows.Forms.Form

	'メイン画面の初期表示コード
	Private Sub Form_main_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		' This runs before the single-instance test, so it also runs in a second copy that then
		' quits. The test counts processes with this program's name: with two copies the array has
		' two entries, UBound returns 1, and 1 > 0 triggers the exit.
		File.pass_Siyo()

		'二重起動の禁止
		If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
			'すでに起動している時の処理
			MsgBox("すでに起動しています",, vbNullString)
			End
		End If

		'フォームサイズとタイトルの設定
		Me.Width = 490
		Me.Height = 510
		' The title joins Major, Minor and Revision and leaves out Build. Cmd_Ext_Acad_Click
		' rebuilds this exact string for AppActivate, so the two must be changed together.
		Me.Text = "Extract Ver" & My.Application.Info.Version.Major _
		            & "." & My.Application.Info.Version.Minor _
		            & "." & My.Application.Info.Version.Revision

		'DataGridView1の設定コード
		Dim c As Integer
		Dim ratX As Single

		'システムDPIの取得
		Using G As Graphics = Panel1.CreateGraphics
			' DPI is scaled against 120. At 96 DPI ratX is 0.8, at 120 it is 1, and at 144 it is
			' 1.2. Every grid size below is multiplied by it, so at 144 DPI the row header is 35 *
			' 1.2 = 42 px.
			ratX = G.DpiX / 120
		End Using

		With DataGridView1
			'行、列幅を可変不能とする
			.AllowUserToResizeRows = False
			.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
			.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

			'行、列幅を設定する
			.RowHeadersWidth = 35 * ratX
			' The scaled column width is kept in Extract.ColWid rather than a local, and the
			' column loop below applies it to every column.
			Extract.ColWid = 100 * ratX

			.ColumnHeadersHeight = 25 * ratX

			'列数の設定
			.ColumnCount = 10
			'行数の設定
			.Rows(0).Height = 25 * ratX
			' Rows(0) already exists, so its height is set directly. The template affects only
			' rows created later, so it must be set before RowCount grows the grid, or the other
			' 49 rows keep the default height.
			.RowTemplate.Height = 25 * ratX

			' The grid is fixed at 10 columns by 50 rows.
			.RowCount = 50

			'自動調整オフ
			.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None

			'セルの幅、位置、標題設定
			For c = 0 To .ColumnCount - 1
				'見出しのセルの中央寄せ
				.Columns(c).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
				'セル内の値寄せ
				.Columns(c).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
				'セル内の折り返し
				.Columns(c).DefaultCellStyle.WrapMode = DataGridViewTriState.False
				.Columns(c).Width = Extract.ColWid
			Next
			' This uses the same rule as Form_main_Resize. At the starting width of 490 it gives
			' 290, which is also the width Resize falls back to below 490.
			.Width = Me.Width - 200
			' The height is fixed here; the next Resize replaces it with Height - 190, which is
			' 320 at the starting height of 510.
			.Height = 333
			.ContextMenuStrip = ContextMenuStrip1
			' The four option frames share ContextMenuStrip2. ContextMenuStrip2_Opening records
			' which frame opened it, so the shared items know which frame to act on.
			Fra_Ext_chk.ContextMenuStrip = ContextMenuStrip2
			Fra_length_Option.ContextMenuStrip = ContextMenuStrip2
			Fra_XYZ_Option.ContextMenuStrip = ContextMenuStrip2
			Fra_AREA_Option.ContextMenuStrip = ContextMenuStrip2
		End With

		'条件フレームの設定
		Fra_condition.Left = Me.Width - 165

		'掛け率数値の設定
		With Cbo_Ext_seido
			Dim ai As Long
			' Adds the 17 strings "0" to "16" and shows 4. Cmd_Ext_Acad_Click later reads this
			' text as an Integer and passes it to every DXFout_S call.
			For ai = 0 To 16
				.Items.Add(CStr(ai))
				.Text = 4
			Next
		End With

		'補正率を設定(数値)
		With Cmb_Scale
			.Items.Clear()
			.Items.Add("1")
			.Items.Add("2")
			.Items.Add("3")
			.Items.Add("4")
			.Items.Add("5")
			.Items.Add("10")
			.Items.Add("20")
			.Items.Add("30")
			.Items.Add("40")
			.Items.Add("50")
			.Items.Add("60")
			.Items.Add("70")
			.Items.Add("80")
			.Items.Add("90")
			.Items.Add("100")
			.Items.Add("200")
			.Items.Add("300")
			.Items.Add("400")
			.Items.Add("500")
			.Items.Add("600")
			.Items.Add("700")
			.Items.Add("800")
			.Items.Add("900")
			.Items.Add("1000")
			.Items.Add("2000")
			.Items.Add("3000")
			.Items.Add("4000")
			.Items.Add("5000")
			' The Integer 1 is converted to the text "1", which is the first preset entry.
			.Text = 1
		End With

		'文字の高さMCD(数値)
		With Cmb_MCD

			' Text height and Cmb_Scale are enabled only when Chk_Zu_Draw is checked, as set near
			' the end of this routine.
			.Items.Clear()
			.Items.Add("1.0")
			.Items.Add("1.5")
			.Items.Add("2.0")
			.Items.Add("2.5")
			.Items.Add("3.0")
			.Items.Add("4.0")
			.Items.Add("5.0")

			.Text = "2.0"

			' The input method is turned off so numeric entry goes straight into the box.
			.ImeMode = ImeMode.Off

			ToolTip1.SetToolTip(Cmb_MCD, "図面上（紙上）の値で入力してください")
		End With

		'計算条件の設定

		'計算条件フレームの配置
		Fra_Cal.Left = Me.Width - 165

		'掛け率の設定（実数）
		With Cmb_Kake
			' The tooltip describes this as the multiplier for calculated paste. The list runs in
			' powers of ten from 1000 down to 0.001, and 0.001 is the default.
			.Items.Clear()
			.Items.Add("1000")
			.Items.Add("100")
			.Items.Add("10")
			.Items.Add("1")
			.Items.Add("0.1")
			.Items.Add("0.01")
			.Items.Add("0.001")
			.Text = "0.001"
			.ImeMode = ImeMode.Off

			ToolTip1.SetToolTip(Cmb_Kake, "計算貼り付け実行時の掛ける数値を入力してください")
		End With

		'丸める数値の設定（丸める桁数）
		With Cmb_Maru
			' The tooltip describes this as the digit count for rounded paste: 0 to 8, with a
			' default of 3.
			.Items.Clear()
			.Items.Add("0")
			.Items.Add("1")
			.Items.Add("2")
			.Items.Add("3")
			.Items.Add("4")
			.Items.Add("5")
			.Items.Add("6")
			.Items.Add("7")
			.Items.Add("8")
			.Text = "3"
			.ImeMode = ImeMode.Off

			ToolTip1.SetToolTip(Cmb_Maru, "計算貼り付け実行時の丸める数値を入力してください")
		End With

		'　初期設定
		Chk_Ext_ketu.CheckState = CheckState.Checked
		' Checking these radio buttons raises their CheckedChanged handlers below, so Ext_cond_set
		' already runs once during load.
		Opt_Ext_Text.Checked = True


		Opt_Ext_Row.Checked = True
		Chk_Ext_Zuketu.CheckState = CheckState.Checked
		Chk_Dim_Mea.CheckState = CheckState.Unchecked


		'動作条件のチェックボダンの初期値を設定する
		set_ini()

		'メニューのミラーチェック設定の初期値を設定する
		With mnu_set_copy
			' set_ini has just set the check boxes, so the menu ticks are copied from them here.
			' After that, the mnu_set_* click handlers keep each pair matched.
			If Chk_copy_ON.CheckState = CheckState.Checked Then
				.Checked = True
			Else
				.Checked = False
			End If
		End With

		With mnu_set_mixtext
			If Chk_mixtext.CheckState = CheckState.Checked Then
				.Checked = True
			Else
				.Checked = False
			End If
		End With

		'図面図示の設定
		If Chk_Zu_Draw.Checked = True Then
			' This enabling is decided once, from the Chk_Zu_Draw state that set_ini left.
			Cmb_MCD.Enabled = True
			Cmb_Scale.Enabled = True
		Else
			Cmb_MCD.Enabled = False
			Cmb_Scale.Enabled = False
		End If

		'出力区域の図示の初期を設定
		Opt_Region.Checked = True

		'対象選択の設定
		Obj_cond()

		'起動時のデータグリッドのチラつきなし設定
		GetType(DataGridView).GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(DataGridView1, True, Nothing)

	End Sub

	'メインサイズの変更処理
	Private Sub Form_main_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
		With DataGridView1
			' The grid is hidden while both sizes change and shown again at the end, so it is
			' redrawn at the final size.
			.Visible = False
			' Example: a form 800 wide gives a 600-wide grid, and at 600 high the grid is 410
			' high. Below 490 wide or 440 high the grid stays at 290 by 250.
			If Me.Width >= 490 Then
				.Width = Me.Width - 200
			Else
				.Width = 290
			End If
			If Me.Height >= 440 Then
				.Height = Me.Height - 190
			Else
				.Height = 250
			End If
			.Visible = True
		End With
		' Both frames stay 165 px in from the form's outer right edge, the same offset used in
		' Form_main_Load. At a width of 800 they sit at 635.
		Fra_condition.Left = Me.Width - 165
		Fra_Cal.Left = Me.Width - 165
		Cmd_Part.Left = Me.Width - 110

		' The four option frames that use ContextMenuStrip2 stay 110 px above the form's bottom
		' edge.
		Fra_Ext_chk.Top = Me.Height - 110
		Fra_length_Option.Top = Me.Height - 110
		Fra_XYZ_Option.Top = Me.Height - 110
		Fra_AREA_Option.Top = Me.Height - 110
	End Sub

	'メインフォームのクローズ処理
	Private Sub Form_main_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
	End Sub

	''' <summary>
	''' Each context-menu item from here down passes to the same FormSet routine as its matching
	''' Edit menu entry, so a change in FormSet affects both menus.
	''' </summary>
	Private Sub コピーToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles コピーToolStripMenuItem.Click
		FormSet.copy_menu2()
	End Sub

	Private Sub 貼り付けPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 貼り付けPToolStripMenuItem.Click
		FormSet.Paste_menu2()
	End Sub

	Private Sub 計算してコピーQToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 計算してコピーQToolStripMenuItem.Click
		FormSet.Cel_Copy_Cal()
	End Sub

	Private Sub 丸めてコピーRToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 丸めてコピーRToolStripMenuItem.Click
		FormSet.Cel_Copy_Maru()
	End Sub

	Private Sub 座標を貼り付けXToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 座標を貼り付けXToolStripMenuItem.Click
		FormSet.Paste_menuXYZ()
	End Sub

	Private Sub 選択範囲を消去SToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 選択範囲を消去SToolStripMenuItem.Click
		FormSet.SetDele_menu()
	End Sub

	Private Sub 全データ消去DToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全データ消去DToolStripMenuItem.Click
		FormSet.Dele_menu()
	End Sub

	Private Sub 列幅LToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 列幅LToolStripMenuItem.Click
		FormSet.Colsel_Width()
	End Sub

	Private Sub 行を挿入IToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 行を挿入IToolStripMenuItem.Click
		FormSet.Gyoin_menu()
	End Sub

	Private Sub 行を削除BToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 行を削除BToolStripMenuItem.Click
		FormSet.GyoDele_menu()
	End Sub

	Private Sub 範囲を合計ΣGToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 範囲を合計ΣGToolStripMenuItem.Click
		FormSet.Cel_SUM()
	End Sub

	Private Sub 文字の結合KToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 文字の結合KToolStripMenuItem.Click
		FormSet.Cel_Comb()
	End Sub

	Private Sub 座標として結合ZToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 座標として結合ZToolStripMenuItem.Click
		FormSet.Cel_Comb_XYZ()
	End Sub

	'メニューバー表示
	Public Sub mnuData_select_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuData_select.Click
		' Reuses the extract button's handler with the button as sender, so the menu and the
		' button run one code path.
		Cmd_Ext_Acad_Click(Cmd_Ext_Acad, New System.EventArgs())
	End Sub

	Public Sub mnuData_Calc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuData_Calc.Click
		' Runs the same Cel_SUM as Cmd_Ext_Calc_Click, but without moving focus to the grid first.
		FormSet.Cel_SUM()
	End Sub

	Public Sub mnuData_Close_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuData_Close.Click
		Beep()
		' Only on OK does outset_ini run, before Close, and End then stops the whole program.
		' Cancel leaves the form open.
		If MsgBox("「Extract」を終了します、よろしいですか？", vbOKCancel + vbQuestion, "Extract") = vbOK Then
			outset_ini()
			Me.Close()
			End
		End If
	End Sub

	Public Sub mnuEdit_copy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEdit_copy.Click
		FormSet.copy_menu2()
	End Sub

	Public Sub mnuEdit_Paste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEdit_Paste.Click
		FormSet.Paste_menu2()
	End Sub

	Private Sub MnuEdit_Copy_Cal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Copy_Cal.Click
		FormSet.Cel_Copy_Cal()
	End Sub

	Private Sub MnuEdit_Copy_Maru_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit_Copy_Maru.Click
		FormSet.Cel_Copy_Maru()
	End Sub

	Public Sub mnuEdit_Paste_xyz_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEdit_Paste_xyz.Click
		FormSet.Paste_menuXYZ()
	End Sub

	Public Sub mnuEdit_scope_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEdit_scope.Click
		FormSet.SetDele_menu()
	End Sub

	Public Sub mnuEdit_All_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEdit_All.Click
		FormSet.Dele_menu()
	End Sub

	Public Sub mnuEdit_Col_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEdit_Col.Click
		FormSet.Colsel_Width()
	End Sub

	Public Sub mnuEdit_Dele_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEdit_Dele.Click
		FormSet.GyoDele_menu()
	End Sub

	Public Sub mnuEdit_Insert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEdit_Insert.Click
		FormSet.Gyoin_menu()
	End Sub

	Public Sub mnuEdit_SUM_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEdit_SUM.Click
		FormSet.Cel_SUM()
	End Sub

	Public Sub mnuEdit_comb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEdit_comb.Click
		FormSet.Cel_Comb()
	End Sub

	Public Sub mnuEdit_XYZ_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuEdit_XYZ.Click
		FormSet.Cel_Comb_XYZ()
	End Sub

	Public Sub mnuCond_Text_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCond_Text.Click
		' Choosing a condition from the menu only checks the radio button. Its CheckedChanged
		' handler then calls Ext_cond_set.
		Opt_Ext_Text.Checked = True
	End Sub

	Public Sub mnuCond_length_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCond_length.Click
		Opt_Ext_length.Checked = True
	End Sub

	Public Sub mnuCond_XYZ_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCond_XYZ.Click
		Opt_Ext_XYZ.Checked = True
	End Sub

	Public Sub mnuCond_Aria_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCond_Aria.Click
		Opt_Ext_Aria.Checked = True
	End Sub

	Public Sub mnuCond_Dim_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCond_Dim.Click
		Opt_Ext_Dim.Checked = True
	End Sub

	Private Sub mnuCond_Zushin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCond_Zushin.Click
		Opt_Ext_Zu.Checked = True
	End Sub

	Public Sub mnuText_All_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuText_All.Click
		' The Text, Length, XYZ and Area menus each pair a check-all routine with an uncheck-all
		' routine in FormSet.
		FormSet.Chk_Text_All()
	End Sub

	Public Sub mnuText__kaijyo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuText__kaijyo.Click
		FormSet.Un_Chk_Text_All()
	End Sub

	Public Sub mnuLengh_All_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuLengh_All.Click
		FormSet.Chk_Leng_All()
	End Sub

	Public Sub mnuLengh_kaijyo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuLengh_kaijyo.Click
		FormSet.Un_Chk_Leng_All()
	End Sub

	Public Sub mnuXYZ_All_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuXYZ_All.Click
		FormSet.Chk_XYZ_All()
	End Sub

	Public Sub mnuXYZ_kaijyo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuXYZ_kaijyo.Click
		FormSet.Un_Chk_XYZ_All()
	End Sub

	Public Sub mnuAria_All_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAria_All.Click
		FormSet.Chk_Aria_All()
	End Sub

	Public Sub mnuAria_kaijyo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAria_kaijyo.Click
		FormSet.Un_Chk_Aria_All()
	End Sub

	Public Sub mnu_set_copy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_set_copy.Click
		' The menu check and Chk_copy_ON are flipped together to stay in step.
		With mnu_set_copy
			If .Checked Then
				.Checked = False
				Chk_copy_ON.CheckState = CheckState.Unchecked
			Else
				.Checked = True
				Chk_copy_ON.CheckState = CheckState.Checked
			End If
		End With
	End Sub

	''' <summary>
	''' Uses the same toggle as mnu_set_copy_Click, keeping Chk_mixtext and the menu tick matched.
	''' </summary>
	Public Sub mnu_set_mixtext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnu_set_mixtext.Click
		With mnu_set_mixtext
			If .Checked Then
				.Checked = False
				Chk_mixtext.CheckState = CheckState.Unchecked
			Else
				.Checked = True
				Chk_mixtext.CheckState = CheckState.Checked
			End If
		End With
	End Sub

	Public Sub mnuhelp_help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuhelp_help.Click
		' The help file is found next to the executable and opened through the shell with the
		' program associated with .chm files.
		System.Diagnostics.Process.Start(Application.StartupPath & "\Extractのヘルプ.chm")
	End Sub

	Public Sub mnuhelp_URL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuhelp_URL.Click
		System.Diagnostics.Process.Start("http://www.vendor.example/")
	End Sub

	Public Sub mnuhelp_About_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuhelp_About.Click
		' TopMost is cleared first; otherwise this form would stay above the About box.
		TopMost = False
		AboutBox1.Show()
	End Sub

	Private Sub Cmd_Part_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Part.Click
		' The Cmd_Part button just reuses the About handler.
		mnuhelp_About_Click(sender, e)
	End Sub

	Private Sub 全て選択ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全て選択ToolStripMenuItem.Click
		' These two ContextMenuStrip2 items run after ContextMenuStrip2_Opening, so
		' FormSet.FramName already names the frame that was right-clicked.
		FormSet.Chk_Fra_All()
	End Sub

	Private Sub 全て解除SToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全て解除SToolStripMenuItem.Click
		FormSet.Un_Chk_Fra_All()
	End Sub

	'コントロールから拡張メニュー呼び出し時のコントロール名取得
	Private Sub ContextMenuStrip2_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip2.Opening
		' SourceControl is the control the menu was opened over, which is one of the four frames
		' assigned in Form_main_Load. When it is Nothing, FramName keeps its previous value.
		Dim ctlSource As Control = CType(sender, ContextMenuStrip).SourceControl
		If Not ctlSource Is Nothing Then
			FormSet.FramName = ctlSource.Name
		End If
	End Sub

	'条件設定チェックボックスの拡張部メニュー設定
	Private Sub Opt_Ext_Text_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Opt_Ext_Text.CheckedChanged
		' The sender is used late-bound as a radio button. Only the newly checked button passes
		' this test, so switching from Text to Length runs Ext_cond_set once, not twice.
		If eventSender.Checked Then
			Ext_cond_set()
		End If
	End Sub
	Private Sub Opt_Ext_length_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Opt_Ext_length.CheckedChanged
		If eventSender.Checked Then
			Ext_cond_set()
		End If
	End Sub
	Private Sub Opt_Ext_XYZ_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Opt_Ext_XYZ.CheckedChanged
		If eventSender.Checked Then
			Ext_cond_set()
		End If
	End Sub
	Private Sub Opt_Ext_Aria_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Opt_Ext_Aria.CheckedChanged
		If eventSender.Checked Then
			Ext_cond_set()
		End If
	End Sub
	Private Sub Opt_Ext_Dim_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Opt_Ext_Dim.CheckedChanged
		If eventSender.Checked Then
			Ext_cond_set()
		End If
	End Sub
	''' <summary>
	''' The Col and Row options go through the same Ext_cond_set refresh as the extraction options.
	''' </summary>
	Private Sub Opt_Ext_Col_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Opt_Ext_Col.CheckedChanged
		If eventSender.Checked Then
			Ext_cond_set()
		End If
	End Sub

	Private Sub Opt_Ext_Row_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Opt_Ext_Row.CheckedChanged
		If eventSender.Checked Then
			Ext_cond_set()
		End If
	End Sub

	Private Sub Opt_Ext_Zu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Opt_Ext_Zu.CheckedChanged
		If sender.Checked Then
			Ext_cond_set()
		End If
	End Sub

	'条件設定フレームの集計結果のコードを実行
	Private Sub Cmd_Ext_Acad_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_Ext_Acad.Click

		Dim i As Integer

		' The combo text is converted to an Integer; the default "4" gives 4. The same value goes
		' to every DXFout_S call below.
		i = Cbo_Ext_seido.Text

		' com_Acad fills acad_Tool.Acad. An empty procName or dwgName ends the run before any
		' extraction starts.
		acad_Tool.com_Acad()
		If acad_Tool.Acad.procName = "" Then
			MessageBox.Show("AutoCADが起動していません", "警告", MessageBoxButtons.OK, MessageBoxIcon.Hand)
			Exit Sub
		End If

		If acad_Tool.Acad.dwgName = "" Then
			MessageBox.Show("図面が開かれていません。", "警告", MessageBoxButtons.OK, MessageBoxIcon.Hand)
			Exit Sub
		End If
		' The CAD window is brought forward by process id so work continues there. Only a run that
		' reaches the end sets TopMost again; any early Return or Exit Sub leaves it False.
		TopMost = False
		AppActivate(acad_Tool.Acad.proId)

		' CaseNo is shared by all the sections. Each *_cond call resets it for the next section,
		' so every test must directly follow its own *_cond.
		Text_cond()
		If Opt_Ext_Text.Checked = True And CaseNo > 0 Then

			' Text extraction goes through the DXF path: export, then stop if GetDXF returns 0,
			' then build the object list with Obj_Listup, then fill the grid.
			acad_Tool.DXFout_S("2000", "True", i)

			If acad_Tool.GetDXF = 0 Then
				Return
			End If

			Extract.Obj_Listup()

			'選択文字の抽出処理メインコード
			Cmd_Text()


		ElseIf Opt_Ext_Text.Checked = True And CaseNo = 0 Then
			Beep()
			MsgBox("文字の抽出項目が選択されてません、項目を選択してください", vbQuestion, "項目選択確認")
			Exit Sub
		End If

		'長さの抽出画用のコマンドセット
		measu_cond()

		' Length extraction runs only with Chk_Ext_inside unchecked. With it checked, the run
		' stops with a message that the feature is unavailable.
		If Opt_Ext_length.Checked = True And Chk_Ext_inside.CheckState = CheckState.Unchecked Then
			If CaseNo > 0 Then
				Extract.Ext_List_cmd()
				' A cancel1 of 1 after the list command ends the whole run, so later sections are
				' skipped too.
				If Extract.cancel1 = 1 Then
					Return
				End If
				Extract.Ext_LIST_Get()
				Cmd_measu()

			ElseIf CaseNo = 0 Then
				Beep()
				MsgBox("長さの抽出項目が選択されてません、項目を選択してください", vbQuestion, "項目選択確認")
				Exit Sub
			End If
		ElseIf Opt_Ext_length.Checked = True And Chk_Ext_inside.CheckState = CheckState.Checked Then
			Beep()
			MsgBox("現在は選択頂いた機能は使用できません。", vbQuestion, "機能制限確認")
			Exit Sub
		End If
		'長さの抽出処理ここまで

		'座標の抽出処理メインコード
		XYZ_cond()

		' The UCS check chooses the route: unchecked uses the DXF export with Cmd_XYZ, and checked
		' uses the list command with Cmd_UCS.
		If Opt_Ext_XYZ.Checked = True And CaseNo > 0 Then
			If Chk_Ext_UCS.CheckState = CheckState.Unchecked Then

				acad_Tool.DXFout_S("2000", "True", i)

				If acad_Tool.GetDXF = 0 Then
					Return
				End If

				Extract.Obj_Listup()

				Cmd_XYZ()

			ElseIf Chk_Ext_UCS.CheckState = CheckState.Checked Then

				Extract.Ext_List_cmd()

				If Extract.cancel1 = 1 Then
					Return
				End If

				Extract.Ext_LIST_Get()

				Cmd_UCS()


			End If
		ElseIf Opt_Ext_XYZ.Checked = True And CaseNo = 0 Then
			Beep()
			MsgBox("座標の抽出項目が選択されてません、項目を選択してください", vbQuestion, "項目選択確認")
			Exit Sub
		End If

		'座標の抽出ここまで

		'面積の抽出画用のコマンドセット
		AREA_cond()

		' Area extraction uses the list-command route, the same as length.
		If Opt_Ext_Aria.Checked = True And CaseNo > 0 Then

			Extract.Ext_List_cmd()

			If Extract.cancel1 = 1 Then
				Return
			End If

			Extract.Ext_LIST_Get()
			Cmd_AREA()

		ElseIf Opt_Ext_Aria.Checked = True And CaseNo = 0 Then
			Beep()
			MsgBox("面積の抽出項目が選択されてません、項目を選択してください", vbQuestion, "項目選択確認")
			Exit Sub
		End If
		'面積の抽出処理ここまで

		'寸法の抽出処理
		If Opt_Ext_Dim.Checked = True Then

			' Dimension extraction has no *_cond step and no CaseNo test; it always takes the DXF
			' route when its option is checked.
			acad_Tool.DXFout_S("2000", "True", i)

			If acad_Tool.GetDXF = 0 Then
				Return
			End If

			Extract.Obj_Listup()

			Cmd_DIM()
		End If

		'図心の抽出処理
		If Opt_Ext_Zu.Checked = True Then
			' The Opt_Region choice (checked in Form_main_Load) decides whether regions or
			' polylines are queried. The cancel1 test that follows covers both.
			If Opt_Region.Checked = True Then
				Zushin.Regi_Inqiry()
			Else
				Zushin.PLINE_Inqiry()
			End If
			If Extract.cancel1 = 1 Then
				Return
			End If

			Zushin.Ext_Mass_Get()

			Cmd_Zushin()
		End If

		' Brings Extract back to the front by title. This string must match the Me.Text set in
		' Form_main_Load, or the activation fails.
		TopMost = True
		AppActivate("Extract Ver" & My.Application.Info.Version.Major _
		            & "." & My.Application.Info.Version.Minor _
		            & "." & My.Application.Info.Version.Revision)
	End Sub

	Private Sub Cmd_Ext_Calc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_Ext_Calc.Click
		' Clicking the button moves focus to it, so focus is set back on the grid before Cel_SUM
		' runs.
		ActiveControl = DataGridView1 'フォーカスをセットする
		FormSet.Cel_SUM()
	End Sub
End Class
