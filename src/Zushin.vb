''' <summary>
''' Drives AutoCAD by sending command text, measures the centroid of a selected region or closed
''' polyline, and parses the results into Lst_DataList. Regi_Inqiry or PLINE_Inqiry runs MASSPROP
''' inside an undo group and copies the text history into Form_main.Txt_clip. Ext_Mass_Get trims
''' that text to the last run, and Ext_Zushin_REGION extracts each centroid, optionally calling
''' M_point to draw a circle there. Txt_clip carries the text between these steps, so they must run
''' in that order. Errors show a numbered message whose result is kept in ZErr1 to ZErr5.
''' </summary>
Module Zushin

    Public ZErr1 As Integer
    Public ZErr2 As Integer
    Public ZErr3 As Integer
    Public ZErr4 As Integer
    Public ZErr5 As Integer
    ''' <summary>
    ''' Rcancel is 1 after Ext_Zushin_REGION when the text held no region block.
    ''' </summary>
    Public Rcancel As Integer


    Sub Regi_Inqiry()

        Call com_Acad()
        If Acad.procName = "" Then
            MessageBox.Show("AutoCADが起動していません", "警告",
            MessageBoxButtons.OK, MessageBoxIcon.Error)
            cancel1 = 1
            Exit Sub
        End If
        If Acad.dwgName = "" Then
            MessageBox.Show("図面が開かれていません。", "警告",
            MessageBoxButtons.OK, MessageBoxIcon.Error)
            cancel1 = 1
            Exit Sub
        End If

        ' The precision comes from the combo text and is capped at 8: "10" becomes 8, and smaller
        ' values pass unchanged.
        Dim Ext_Accuracy1 As Integer
        Ext_Accuracy1 = Form_main.Cbo_Ext_seido.Text
        If Ext_Accuracy1 > 8 Then Ext_Accuracy1 = 8
        ZErr1 = 0
        cancel1 = 0
        Form_main.Txt_clip.Text = ""


        On Error GoTo ERRend

        ' データリストを空にする
        Lst_DataList.Clear()

        Dim NextRun As Integer
        NextRun = 0

        AppActivate(Acad.proId)

        '        undoを追加
        If CommandWaited() = 1 Then
            Call send_Com("UNDO" & vbCr & "BE")
            NextRun = 1
        Else
            MsgBox("コマンド実行中ではありませんか？ ", MsgBoxStyle.SystemModal + MsgBoxStyle.Question, "コマンド実行確認")
            GoTo ERRend2
        End If


        SelectSingleWaited()

        If GetSelect = 1 Then
            ' LUPREC sets the reported precision. MASSPROP with P then reports on the previous
            ' selection, which is the object picked in SelectSingleWaited.
            SendText = "LUPREC" & vbCr & Ext_Accuracy1 & vbCr & "MASSPROP" & vbCr & "P" & vbCr
            Call send_Com(SendText)
        Else
            Beep()
            MsgBox("オブジェクトが選択してありません？ ", MsgBoxStyle.SystemModal + MsgBoxStyle.Question, "選択の確認")
            GetSelect = 0
            GoTo ERRend2
        End If

        ' send_Esc ends MASSPROP before the text window is read. GetTextHist then copies the whole
        ' history, which Ext_Mass_Get trims later.
        send_Esc()
        GetTextHist()
        Form_main.Txt_clip.Text = TextHist

        '        undoを追加
        SendText = "undo" & vbCr & "E" & vbCr & vbCr & "1"
        Call send_Com(SendText)

        Exit Sub

' Reached when AutoCAD is busy or nothing is selected. The group is closed without being undone,
' and cancel1 = 1 marks the inquiry as not completed; a finished run leaves cancel1 at 0.
ERRend2:
        If NextRun = 1 Then
            Call send_Com("UNDO" & vbCr & "E")
        End If
        cancel1 = 1

Exit Sub


ERRend:
        Beep()
        ZErr1 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「Z1」", MsgBoxStyle.Question, "エラーが発生しました")
        ' An undo group that was begun is ended and taken back, as at the end of a run.
        If NextRun = 1 Then Call send_Com("undo" & vbCr & "E" & vbCr & vbCr & "1")
        cancel1 = 1

    End Sub
    ''' <summary>
    ''' Follows the same flow as Regi_Inqiry, except that REGION first turns the previous selection
    ''' into a region. MASSPROP then runs on L, the last object created. The closing UNDO removes
    ''' that new region along with the rest of the group.
    ''' </summary>
    Sub PLINE_Inqiry()

        Call com_Acad()
        If Acad.procName = "" Then
            MessageBox.Show("AutoCADが起動していません", "警告",
            MessageBoxButtons.OK, MessageBoxIcon.Error)
            cancel1 = 1
            Exit Sub
        End If
        If Acad.dwgName = "" Then
            MessageBox.Show("図面が開かれていません。", "警告",
            MessageBoxButtons.OK, MessageBoxIcon.Error)
            cancel1 = 1
            Exit Sub
        End If

        Dim Ext_Accuracy1 As Integer
        Ext_Accuracy1 = Form_main.Cbo_Ext_seido.Text
        If Ext_Accuracy1 > 8 Then Ext_Accuracy1 = 8
        ZErr2 = 0
        cancel1 = 0
        Form_main.Txt_clip.Text = ""


        On Error GoTo ERRend

        ' データリストを空にする
        Lst_DataList.Clear()

        Dim NextRun As Integer
        NextRun = 0

        AppActivate(Acad.proId)

        '        undoを追加
        If CommandWaited() = 1 Then
            Call send_Com("UNDO" & vbCr & "BE")
            NextRun = 1
        Else
            MsgBox("コマンド実行中ではありませんか？ ", MsgBoxStyle.SystemModal + MsgBoxStyle.Question, "コマンド実行確認")
            GoTo ERRend2
        End If


        SelectSingleWaited()

        If GetSelect = 1 Then
            SendText = "LUPREC" & vbCr & Ext_Accuracy1 & vbCr & "region" & vbCr & "P" & vbCr & vbCr & "MASSPROP" & vbCr & "L" & vbCr
                Call send_Com(SendText)
        Else
            Beep()
            MsgBox("オブジェクトが選択してありません？ ", MsgBoxStyle.SystemModal + MsgBoxStyle.Question, "選択の確認")
            GetSelect = 0
            GoTo ERRend2
        End If

        send_Esc()
        GetTextHist()
        Form_main.Txt_clip.Text = TextHist

        '        undoを追加
        SendText = "undo" & vbCr & "E" & vbCr & vbCr & "1"
        Call send_Com(SendText)

        Exit Sub

ERRend2:
        If NextRun = 1 Then
            Call send_Com("UNDO" & vbCr & "E")
        End If
        cancel1 = 1

Exit Sub


ERRend:
        Beep()
        ZErr2 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「Z2」", MsgBoxStyle.Question, "エラーが発生しました")
        ' An undo group that was begun is ended and taken back, as at the end of a run.
        If NextRun = 1 Then Call send_Com("undo" & vbCr & "E" & vbCr & vbCr & "1")
        cancel1 = 1

    End Sub

    ''' <summary>
    ''' Cuts the history in Txt_clip down to the last MASSPROP run. LastIndexOf is 0-based and Mid
    ''' is 1-based, hence the +1: for "abLUPREC" the index is 2, and Mid from 3 starts at "LUPREC".
    ''' Searching for MASSPROP inside that tail also skips the REGION step's output.
    ''' </summary>
    Sub Ext_Mass_Get()

        ZErr3 = 0


        On Error GoTo ERRend

        Dim Strdwg As String
        Dim strPoint1, strPoint2 As Long


        Strdwg = Form_main.Txt_clip.Text
        strPoint1 = Strdwg.LastIndexOf("LUPREC")
        ' If the captured text has no LUPREC, the user is told that too many objects were
        ' selected, and Txt_clip is left untouched.
        If strPoint1 < 0 Then
            Beep()
            MsgBox("選択したオブジェクトが多すぎます。選択数を少なくしてください", MsgBoxStyle.Question, "選択数制限")
            Exit Sub
        End If
        Strdwg = Mid(Strdwg, strPoint1 + 1)

        strPoint2 = Strdwg.LastIndexOf("MASSPROP")
        If strPoint2 < 0 Then
            GoTo ERRend
        End If
        Strdwg = Mid(Strdwg, strPoint2 + 1)

        Form_main.Txt_clip.Text = Strdwg
        Exit Sub


ERRend:
        Beep()
        ZErr3 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「Z3」", MsgBoxStyle.Question, "エラーが発生しました")


    End Sub

    ''' <summary>
    ''' Parses each centroid from the trimmed MASSPROP text. Half-width katakana is first rewritten
    ''' as full-width so one set of markers matches both forms. The text is then split on the region
    ''' marker, so each piece after the first holds one object's report.
    ''' </summary>
    Sub Ext_Zushin_REGION()

        Dim StrSepchar As String
        Dim strImn As String

        Dim Px1 As Integer
        Dim Py1 As Integer
        Dim Pz1 As Integer
        Dim strX As String
        Dim strY As String
        Dim strZ As String
        Dim myText1 As String
        Dim FREGION() As String
        Dim StrCHEK As String
        Dim StrRegion As String

        Px1 = 0
        Py1 = 0
        Pz1 = 0
        strX = ""
        strY = ""
        strZ = ""

        ZErr4 = 0
        On Error GoTo ERRend


        ' Fields are separated by a tab unless Chk_Ext_Zuketu is checked, in which case a comma is
        ' used.
        If Form_main.Chk_Ext_Zuketu.CheckState = CheckState.Unchecked Then
            StrSepchar = vbTab
        Else
            StrSepchar = ","
        End If

        StrRegion = Form_main.Txt_clip.Text

        StrRegion = Replace(StrRegion, "ﾘｰｼﾞｮﾝ", "リージョン")
        StrRegion = Replace(StrRegion, "ﾏｽﾌﾟﾛ", "マスプロ")

        Rcancel = 1

        If InStr(StrRegion, " リージョン ") > 0 Then
            Rcancel = 0
            FREGION = Split(StrRegion, " リージョン ")

            For Ctr = 1 To FREGION.Length - 1
                ' Takes the text between 図心 and the next マスプロ and drops the colons. What remains
                ' is the X, Y and optional Z labels with their values.
                StrCHEK = Split(Split(FREGION(Ctr), "図心")(1), "マスプロ")(0)
                StrCHEK = Replace(StrCHEK, ":", "")
                Px1 = InStr(StrCHEK, "X")
                Py1 = InStr(StrCHEK, "Y")
                Pz1 = InStr(StrCHEK, "Z")
                ' When a Z label is present, each value is the text strictly between two labels.
                ' For "X 1.5 Y 2.0 Z 0", Px1 is 1 and Py1 is 7, so Mid from position 2 for 5
                ' characters gives " 1.5 ". Without a Z label the report is 2D, and 慣性 marks where
                ' the Y value ends.
                If Pz1 > 0 Then
                    strX = Mid(StrCHEK, Px1 + 1, Py1 - Px1 - 1)
                    strY = Mid(StrCHEK, Py1 + 1, Pz1 - Py1 - 1)
                    strZ = Mid(StrCHEK, Pz1 + 1)
                    strImn = Trim(strZ)
                    ' If the last value is not numeric and has no comma, Val cuts it to its
                    ' leading number, so "12.5 mm" gives 12.5. A value that contains a comma is
                    ' kept as text.
                    If InStr(strImn, ",") = 0 And IsNumeric(strImn) = False Then
                        strImn = Val(strImn)
                    End If
                    strX = Trim(strX)
                    strY = Trim(strY)
                    strZ = strImn
                    myText1 = strX & StrSepchar & strY & StrSepchar & strImn
                Else
                    Pz1 = InStr(StrCHEK, "慣性")
                    strX = Mid(StrCHEK, Px1 + 1, Py1 - Px1 - 1)
                    strY = Mid(StrCHEK, Py1 + 1, Pz1 - Py1 - 1)
                    strZ = ""
                    strImn = Trim(strY)
                    If InStr(strImn, ",") = 0 And IsNumeric(strImn) = False Then
                        strImn = Val(strImn)
                    End If
                    strX = Trim(strX)
                    strY = strImn
                    myText1 = Trim(strX) & StrSepchar & strImn
                End If
                ' Each parsed block adds one line to Lst_DataList. A circle is drawn at the
                ' centroid only while Chk_Zu_Draw is checked.
                Lst_DataList.Add(myText1)
                If Form_main.Chk_Zu_Draw.Checked = True Then
                    Call M_point(strX, strY, strZ)
                End If
            Next
        End If

        ' The warning names a region or a closed polyline according to the option button the user
        ' chose.
        If Rcancel = 1 Then
            If Form_main.Opt_Region.Checked = True Then
                Form_main.TopMost = True
                MsgBox("選択された図形は、「リージョン」ではありません。", MsgBoxStyle.Question, "図形要素の確認")
            Else
                Form_main.TopMost = True
                MsgBox("選択された図形は、「閉じたポリライン」ではありません。", MsgBoxStyle.Question, "図形要素の確認")
            End If

        End If


Exit Sub

ERRend:
        Beep()
        ZErr4 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「Z4」", MsgBoxStyle.Question, "エラーが発生しました")


    End Sub

    ''' <summary>
    ''' Draws a circle at the centroid with a radius of Cmb_MCD divided by 2, times Cmb_Scale: "4"
    ''' and "10" give 20. Nothing is drawn when AutoCAD is not waiting for a command. An empty MpZ
    ''' sends a 2D point; otherwise a 3D point is sent.
    ''' </summary>
    Sub M_point(ByVal MpX As String, ByVal MpY As String, ByVal MpZ As String)

        Dim HalfSize As Single
        Dim Scale As Single

        Call com_Acad()
        If Acad.procName = "" Then
            MessageBox.Show("AutoCADが起動していません", "警告",
            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If Acad.dwgName = "" Then
            MessageBox.Show("図面が開かれていません。", "警告",
            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        On Error GoTo ERRend

        If CommandWaited() <> 1 Then Exit Sub

        HalfSize = Val(Form_main.Cmb_MCD.Text) / 2
        Scale = Val(Form_main.Cmb_Scale.Text)

        If MpZ = "" Then
            SendText = "_circle" & vbCr & MpX & "," & MpY & vbCr & HalfSize * Scale
            Call send_Com(SendText)
            Exit Sub
        End If

        SendText = "_circle" & vbCr & MpX & "," & MpY & "," & MpZ & vbCr & HalfSize * Scale
        Call send_Com(SendText)

        Exit Sub

ERRend:
        Beep()
        ZErr5 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。エラー「Z5」", MsgBoxStyle.Question, "エラーが発生しました")

    End Sub

End Module
