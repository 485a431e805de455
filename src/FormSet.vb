''' <summary>
''' Routes menu commands to Form_main's grid routines and switches groups of check boxes on that
''' form. Each grid command reads Form_main.ActiveControl and does nothing when no control is
''' active. It warns when the active control has an empty name. Otherwise it passes the control to
''' one Form_main method, but only if the name is "DataGridView" followed by exactly one character.
''' The check-box routines set a fixed list of boxes all to Checked or all to Unchecked. Chk_Fra_All
''' and Un_Chk_Fra_All pick that list from the shared FramName field, which must be set before
''' either is called.
''' </summary>
Module FormSet


    Public Ver As Double
    ''' <summary>
    ''' Name of the frame whose check boxes Chk_Fra_All and Un_Chk_Fra_All act on. Only four names
    ''' are recognised; any other value, including Nothing, makes both calls do nothing.
    ''' </summary>
    Public FramName As String

    Public Sub copy_menu()


        ' ActiveControl is Nothing when no control on Form_main has focus. The If below then ends
        ' the sub with no message at all.
        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            ' An empty name is treated as a cell being edited or nothing selected, so the user is
            ' warned and no grid call is made. This test also keeps Len(Wc.Name) - 1 from going
            ' negative on the next line.
            If Wc.Name = "" Then
                MsgBox("セルが選択されていないか編集中です。")
                Exit Sub
            End If
            ' Drops the last character of the name, so "DataGridView1" gives "DataGridView" and
            ' matches. "DataGridView12" gives "DataGridView1" and does not match, and a
            ' one-character name gives an empty string.
            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                ' The active grid control itself is handed to Form_main, so one routine serves
                ' whichever matching grid has focus.
                Form_main.GridCpy(Wc)
            Else
                MsgBox("コピー元のセル範囲がアクティブでないか選択されていません。")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the same gate as copy_menu, but the copy may first need confirmation from the user.
    ''' </summary>
    Public Sub copy_menu2()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが選択されていないか編集中です。")
                Exit Sub
            End If
            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                ' When the mnu_set_copy menu item is checked, the sub beeps and shows an OK/Cancel
                ' box, and only OK leads to GridCpy. When the item is unchecked, it copies at once
                ' like copy_menu.
                If Form_main.mnu_set_copy.Checked Then
                    Beep()
                    '変更毎に確認するか？
                    If MsgBox("選択範囲をクリップボードへコピーします、よろしいですか？", vbQuestion + vbOKCancel, "クリップボードへコピーの確認") = MsgBoxResult.Ok Then
                        Form_main.GridCpy(Wc)
                    End If
                Else
                    Form_main.GridCpy(Wc)
                End If
            Else
                MsgBox("コピー元のセル範囲がアクティブでないか選択されていません。")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same gate as copy_menu, but the matched grid goes to Form_main.GridPast, with a paste-target
    ''' message when another control is active.
    ''' </summary>
    Public Sub Paste_menu()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが選択されていないか編集中です。")
                Exit Sub
            End If

            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.GridPast(Wc)
            Else
                MsgBox("貼り付け先のセルがアクティブでないか選択されていません。")
            End If

        End If
    End Sub


    ''' <summary>
    ''' Same gate and messages as Paste_menu. The only difference is that the grid goes to GridPast2
    ''' instead of GridPast.
    ''' </summary>
    Public Sub Paste_menu2()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが選択されていないか編集中です。")
                Exit Sub
            End If
            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.GridPast2(Wc)
            Else
                MsgBox("貼り付け先のセルがアクティブでないか選択されていません。")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same gate and messages as Paste_menu, with the grid handed to GridPastXYZ.
    ''' </summary>
    Public Sub Paste_menuXYZ()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが選択されていないか編集中です。")
                Exit Sub
            End If
            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.GridPastXYZ(Wc)
            Else
                MsgBox("貼り付け先のセルがアクティブでないか選択されていません。")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same gate, handing the grid to GridDelete. It shows its own warning about the erase range
    ''' when another control is active.
    ''' </summary>
    Public Sub SetDele_menu()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが選択されていないか編集中です。")
                Exit Sub
            End If
            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.GridDelete(Wc)
            Else
                MsgBox("消去範囲がアクティブでないか選択されていません。")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same gate for GridAllDelete. Here the empty-name message only mentions a cell being edited,
    ''' and the non-grid message refers to the sheet rather than a selected range.
    ''' </summary>
    Public Sub Dele_menu()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが編集中です。")
                Exit Sub
            End If

            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.GridAllDelete(Wc)
            Else
                MsgBox("シートがアクティブでないか選択されていません。")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same gate for GridInsrt, with the same sheet-level messages as Dele_menu.
    ''' </summary>
    Public Sub Gyoin_menu()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが編集中です。")
                Exit Sub
            End If

            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.GridInsrt(Wc)
            Else
                MsgBox("シートがアクティブでないか選択されていません。")
            End If

        End If
    End Sub
    ''' <summary>
    ''' Same gate for GridGyoDel, with the sheet-level messages used by Dele_menu and Gyoin_menu.
    ''' </summary>
    Public Sub GyoDele_menu()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが編集中です。")
                Exit Sub
            End If

            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.GridGyoDel(Wc)
            Else
                MsgBox("シートがアクティブでないか選択されていません。")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same gate for GridAllClear, again with the sheet-level messages.
    ''' </summary>
    Public Sub clear_menu()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが編集中です。")
                Exit Sub
            End If

            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.GridAllClear(Wc)
            Else
                MsgBox("シートがアクティブでないか選択されていません。")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same gate for Grid_SUM, with the range-level messages used by the copy and paste commands.
    ''' </summary>
    Public Sub Cel_SUM()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが選択されていないか編集中です。")
                Exit Sub
            End If
            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.Grid_SUM(Wc)
            Else
                MsgBox("セル範囲がアクティブでないか選択されていません。")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same gate for Grid_Colsel_Width, with the range-level messages.
    ''' </summary>
    Public Sub Colsel_Width()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが選択されていないか編集中です。")
                Exit Sub
            End If
            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.Grid_Colsel_Width(Wc)
            Else
                MsgBox("セル範囲がアクティブでないか選択されていません。")
            End If

        End If
    End Sub
    ''' <summary>
    ''' Same gate for Grid_Cel_Comb, with the range-level messages.
    ''' </summary>
    Public Sub Cel_Comb()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが選択されていないか編集中です。")
                Exit Sub
            End If
            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.Grid_Cel_Comb(Wc)
            Else
                MsgBox("セル範囲がアクティブでないか選択されていません。")
            End If

        End If
    End Sub
    ''' <summary>
    ''' Same gate for Grid_Cel_Comb_XYZ, with the range-level messages.
    ''' </summary>
    Public Sub Cel_Comb_XYZ()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが選択されていないか編集中です。")
                Exit Sub
            End If
            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.Grid_Cel_Comb_XYZ(Wc)
            Else
                MsgBox("セル範囲がアクティブでないか選択されていません。")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same gate for Grid_Cel_Cal. Note that the sub's name and the Form_main routine it calls do
    ''' not share a suffix.
    ''' </summary>
    Public Sub Cel_Copy_Cal()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが選択されていないか編集中です。")
                Exit Sub
            End If
            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.Grid_Cel_Cal(Wc)
            Else
                MsgBox("セル範囲がアクティブでないか選択されていません。")
            End If

        End If
    End Sub


    ''' <summary>
    ''' Same gate for Grid_Cel_Maru, again with a sub name that differs from the routine it calls.
    ''' </summary>
    Public Sub Cel_Copy_Maru()

        Dim Wc As Control = Form_main.ActiveControl
        Dim Countermenu As String

        If Wc IsNot Nothing Then
            If Wc.Name = "" Then
                MsgBox("セルが選択されていないか編集中です。")
                Exit Sub
            End If
            Countermenu = Left(Wc.Name, Len(Wc.Name) - 1)
            If Countermenu = "DataGridView" Then
                Form_main.Grid_Cel_Maru(Wc)
            Else
                MsgBox("セル範囲がアクティブでないか選択されていません。")
            End If

        End If
    End Sub


    ''' <summary>
    ''' Dispatches on FramName to the matching set-all routine. The Case Else branch is empty, so an
    ''' unknown frame name leaves every box as it is.
    ''' </summary>
    Public Sub Chk_Fra_All()

        Select Case FramName
            Case "Fra_Ext_chk"
                Chk_Text_All()
            Case "Fra_length_Option"
                Chk_Leng_All()
            Case "Fra_XYZ_Option"
                Chk_XYZ_All()
            Case "Fra_AREA_Option"
                Chk_Aria_All()
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Mirror of Chk_Fra_All, sending the same four frame names to the Un_ routines.
    ''' </summary>
    Public Sub Un_Chk_Fra_All()

        Select Case FramName
            Case "Fra_Ext_chk"
                Un_Chk_Text_All()
            Case "Fra_length_Option"
                Un_Chk_Leng_All()
            Case "Fra_XYZ_Option"
                Un_Chk_XYZ_All()
            Case "Fra_AREA_Option"
                Un_Chk_Aria_All()
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Sets the seven boxes of the Fra_Ext_chk group. Assigning CheckState raises each box's change
    ''' events whenever the state actually changes, so any handlers on these boxes run here.
    ''' </summary>
    Public Sub Chk_Text_All()

        With Form_main
            .Chk_Form_Text.CheckState = CheckState.Checked
            .Chk_Form_MText.CheckState = CheckState.Checked
            .Chk_Form_cood.CheckState = CheckState.Checked
            .Chk_Form_name.CheckState = CheckState.Checked
            .Chk_Form_atai.CheckState = CheckState.Checked
            .Chk_Ext_hyou.CheckState = CheckState.Checked
            .Chk_Form_MLeader.CheckState = CheckState.Checked
        End With
    End Sub
    ''' <summary>
    ''' Clears the same seven boxes. This list must stay in step with Chk_Text_All so that a set
    ''' followed by a clear leaves no box in the group checked.
    ''' </summary>
    Public Sub Un_Chk_Text_All()

        With Form_main
            .Chk_Form_Text.CheckState = CheckState.Unchecked
            .Chk_Form_MText.CheckState = CheckState.Unchecked
            .Chk_Form_cood.CheckState = CheckState.Unchecked
            .Chk_Form_name.CheckState = CheckState.Unchecked
            .Chk_Form_atai.CheckState = CheckState.Unchecked
            .Chk_Ext_hyou.CheckState = CheckState.Unchecked
            .Chk_Form_MLeader.CheckState = CheckState.Unchecked
        End With
    End Sub
    ''' <summary>
    ''' Sets the eight boxes of the Fra_length_Option group.
    ''' </summary>
    Public Sub Chk_Leng_All()

        With Form_main
            .Chk_leng_line.CheckState = CheckState.Checked
            .Chk_leng_Poly.CheckState = CheckState.Checked
            .Chk_leng_3Dpoly.CheckState = CheckState.Checked
            .Chk_leng_circle.CheckState = CheckState.Checked
            .Chk_leng_arc.CheckState = CheckState.Checked
            .Chk_leng_ELLIPSE.CheckState = CheckState.Checked
            .Chk_leng_SPLINE.CheckState = CheckState.Checked
            .Chk_leng_REGION.CheckState = CheckState.Checked

        End With
    End Sub
    ''' <summary>
    ''' Clears the same eight boxes set by Chk_Leng_All. Keep both lists identical when adding a
    ''' box.
    ''' </summary>
    Public Sub Un_Chk_Leng_All()

        With Form_main
            .Chk_leng_line.CheckState = CheckState.Unchecked
            .Chk_leng_Poly.CheckState = CheckState.Unchecked
            .Chk_leng_3Dpoly.CheckState = CheckState.Unchecked
            .Chk_leng_circle.CheckState = CheckState.Unchecked
            .Chk_leng_arc.CheckState = CheckState.Unchecked
            .Chk_leng_ELLIPSE.CheckState = CheckState.Unchecked
            .Chk_leng_SPLINE.CheckState = CheckState.Unchecked
            .Chk_leng_REGION.CheckState = CheckState.Unchecked

        End With
    End Sub
    ''' <summary>
    ''' Sets the eight boxes of the Fra_XYZ_Option group.
    ''' </summary>
    Public Sub Chk_XYZ_All()

        With Form_main
            .Chk_XYZ_Line.CheckState = CheckState.Checked
            .Chk_XYZ_Poly.CheckState = CheckState.Checked
            .Chk_XYZ_3DPoly.CheckState = CheckState.Checked
            .Chk_XYZ_Point.CheckState = CheckState.Checked
            .Chk_XYZ_Text.CheckState = CheckState.Checked
            .Chk_XYZ_Mtext.CheckState = CheckState.Checked
            .Chk_XYZ_Block.CheckState = CheckState.Checked
            .Chk_XYZ_circle.CheckState = CheckState.Checked
        End With
    End Sub
    ''' <summary>
    ''' Clears the same eight boxes set by Chk_XYZ_All. Keep both lists identical when adding a box.
    ''' </summary>
    Public Sub Un_Chk_XYZ_All()

        With Form_main
            .Chk_XYZ_Line.CheckState = CheckState.Unchecked
            .Chk_XYZ_Poly.CheckState = CheckState.Unchecked
            .Chk_XYZ_3DPoly.CheckState = CheckState.Unchecked
            .Chk_XYZ_Point.CheckState = CheckState.Unchecked
            .Chk_XYZ_Text.CheckState = CheckState.Unchecked
            .Chk_XYZ_Mtext.CheckState = CheckState.Unchecked
            .Chk_XYZ_Block.CheckState = CheckState.Unchecked
            .Chk_XYZ_circle.CheckState = CheckState.Unchecked
        End With
    End Sub
    ''' <summary>
    ''' Sets the five boxes of the Fra_AREA_Option group. These boxes carry Fra_ names rather than
    ''' the Chk_ names used in the other groups.
    ''' </summary>
    Public Sub Chk_Aria_All()

        With Form_main
            .Fra_AREA_Poly.CheckState = CheckState.Checked
            .Fra_AREA_3DPoly.CheckState = CheckState.Checked
            .Fra_AREA_REGION.CheckState = CheckState.Checked
            .Fra_AREA_circle.CheckState = CheckState.Checked
            .Fra_AREA_ELLIPSE.CheckState = CheckState.Checked
        End With
    End Sub
    ''' <summary>
    ''' Clears the same five boxes set by Chk_Aria_All.
    ''' </summary>
    Public Sub Un_Chk_Aria_All()

        With Form_main
            .Fra_AREA_Poly.CheckState = CheckState.Unchecked
            .Fra_AREA_3DPoly.CheckState = CheckState.Unchecked
            .Fra_AREA_REGION.CheckState = CheckState.Unchecked
            .Fra_AREA_circle.CheckState = CheckState.Unchecked
            .Fra_AREA_ELLIPSE.CheckState = CheckState.Unchecked
        End With
    End Sub

End Module
