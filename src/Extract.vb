' Turns AutoCAD drawing data into rows of text for a grid, by one of two routes. In the first
' route, Obj_Listup reads MK_Autofile.dxf from beside the executable into four shared section
' lists, and must run first. The Ext_ENTI_, Ext_BLOCK_, Ext_XYZ_ and Ext_DIM_ routines then walk
' those lists as alternating group-code and value lines. In the second route, Ext_List_cmd sends
' LUPREC and LIST to AutoCAD and copies the command history into Form_main.Txt_clip, and
' Ext_LIST_Get trims that text. The Ext_measu_, Ext_UCS_ and Ext_AREA_ routines then cut values
' out of it by Japanese label words. The extractors append to the shared Lst_DataList with tabs
' between cells, and Col_TEXT_Cel or Row_TEXT_Cel writes that list into DataGridView1 from the
' current cell, optionally after change_text strips MTEXT format codes.
Imports System.IO.Path
Imports System.Math


Module Extract

    Public DXFout_name As String
    ''' <summary>
    ''' Ext_List_cmd sets this to 1 on each path that stops early: no AutoCAD process, no drawing,
    ''' no waiting command, no selection, or an error. It sets it to 0 once the process and drawing
    ''' checks pass, so a caller can tell whether Txt_clip was filled by a full run.
    ''' </summary>
    Public cancel1 As Integer
    ''' <summary>
    ''' Only Ext_XYZ_Poly fills this. It is reset to empty on entry, then each LWPOLYLINE row is
    ''' appended after a vbCr, so the text begins with a vbCr whenever any row exists.
    ''' </summary>
    Public Ext_Σ As String

    ''' <summary>
    ''' Each error handler stores its MsgBox return value in the field whose number its message
    ''' shows, and each routine sets its field to 0 on entry. Err3, Err11, Err12 and Err16 are each
    ''' shared by two routines, so the later routine's reset clears the earlier one's value.
    ''' </summary>
    Public Err1 As Integer
    Public Err2 As Integer
    Public Err3 As Integer
    Public Err4 As Integer
    Public Err5 As Integer
    Public Err6 As Integer
    Public Err7 As Integer
    Public Err8 As Integer
    Public Err8_1 As Integer
    Public Err9 As Integer
    Public Err10 As Integer
    Public Err11 As Integer
    Public Err12 As Integer
    Public Err13 As Integer
    Public Err14 As Integer
    Public Err15 As Integer
    Public Err16 As Integer
    Public Err17 As Integer
    Public Err18 As Integer
    Public Err19 As Integer
    Public Err20 As Integer
    Public Err21 As Integer
    Public Err22 As Integer
    Public Err23 As Integer
    Public Err24 As Integer
    Public Err25 As Integer
    Public Err26 As Integer
    Public Err27 As Integer
    Public Err28 As Integer
    Public Err29 As Integer
    Public Err30 As Integer
    Public Err31 As Integer
    Public Err32 As Integer
    Public Err33 As Integer
    Public Err34 As Integer
    Public Err35 As Integer
    Public Err36 As Integer
    Public Err37 As Integer
    Public Err38 As Integer
    Public Err39 As Integer
    Public Err40 As Integer
    Public Err41 As Integer
    Public Err42 As Integer
    Public Err43 As Integer


    ''' <summary>
    ''' Obj_Listup fills these with one string per DXF file line. Each list ends with the marker
    ''' line that closed its section (BLOCKS, ENTITIES, OBJECTS, EOF). The scanners assume that in
    ''' every list an even index holds a group code and the next odd index holds its value, which is
    ''' the parity the Row Mod 2 tests rely on.
    ''' </summary>
    Public Lst_HEADER As New List(Of String)
    Public Lst_BLOCK As New List(Of String)
    Public Lst_ENTITIE As New List(Of String)
    Public Lst_OBJECT As New List(Of String)
    ''' <summary>
    ''' This is the output of every extractor: one string per grid row, with cells separated by
    ''' vbTab. The extractors only append to it, and Ext_List_cmd clears it before each LIST run, so
    ''' results from several extractors pile up in call order.
    ''' </summary>
    Public Lst_DataList As New List(Of String)
    ''' <summary>
    ''' Width given to each column that Col_TEXT_Cel or Row_TEXT_Cel adds to the grid.
    ''' </summary>
    Public ColWid As Double = 25



    ''=========================== 出力リストを作成するプログラム =========================
    Sub Obj_Listup()
        ' The DXF is read in one forward pass, with four loops sharing one text stream. Each loop
        ' resumes where the previous one stopped, so if a marker is missing, the loop before it
        ' reads to the end and every later list stays empty.
        Err2 = 0
        On Error GoTo Err2

        Dim FSO, Fileo As Object
        Dim FileOutpath As String, Buf As String

        ' Only the four section lists are reset here; Lst_DataList keeps whatever it holds.
        Lst_HEADER.Clear()
        Lst_BLOCK.Clear()
        Lst_ENTITIE.Clear()
        Lst_OBJECT.Clear()

        ' The file is always taken from the folder of the running assembly, under the fixed name
        ' MK_Autofile.dxf.
        FileOutpath = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\MK_Autofile.dxf"
        FSO = CreateObject("Scripting.FileSystemObject")
        ' Late-bound Scripting.FileSystemObject; openTextFile given only a path opens the file for
        ' reading, and a missing file raises an error that the handler reports as error 2.
        Fileo = FSO.openTextFile(FileOutpath)

        'HEADER
        Do Until Fileo.AtEndOfStream
            Buf = Fileo.readLine
            Lst_HEADER.Add(Buf)
            ' The Left test picks out candidate lines and the Trim test then requires the whole
            ' line to read BLOCKS. The BLOCKS line itself stays as the last entry of Lst_HEADER,
            ' which keeps Lst_BLOCK starting on a code line.
            If Microsoft.VisualBasic.Left(Buf, 6) = "BLOCKS" Then
                If Trim(Buf) = "BLOCKS" Then Exit Do
            End If
        Loop

        'BLOCK
        Do Until Fileo.AtEndOfStream
            Buf = Fileo.readLine
            Lst_BLOCK.Add(Buf)
            ' Lst_BLOCK takes every line after BLOCKS up to and including the first line whose
            ' trimmed text is ENTITIES.
            If Trim(Buf) = "ENTITIES" Then
                Exit Do
            End If
        Loop

        'ENTITIE
        Do Until Fileo.AtEndOfStream
            Buf = Fileo.readLine
            Lst_ENTITIE.Add(Buf)
            If Trim(Buf) = "OBJECTS" Then
                Exit Do
            End If
        Loop

        'OBJECT
        Do Until Fileo.AtEndOfStream
            Buf = Fileo.readLine
            Lst_OBJECT.Add(Buf)
            If Trim(Buf) = "EOF" Then
                Exit Do
            End If
        Loop

        Fileo.Close()
        Fileo = Nothing
        Exit Sub

' Every handler in this module has this shape: beep, show a message carrying its error number,
' store the MsgBox result in its Err field, and leave. Rows already added to Lst_DataList before
' the error stay there.
Err2:
        Beep()
        Err2 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「2」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    '======================== テキストの項目を抽出するプログラム ========================
    'TEXT Enti　※文字列1入力
    Sub Ext_ENTI_Text()
        ' Collects the value of every group code 1 within the first 16 code/value pairs of each
        ' TEXT entity, counting from the entity's own 0 line. Each value becomes its own row.
        ' Unlike Ext_ENTI_MIXText, the window does not stop at the next entity's 0 code.
        Err3 = 0
        On Error GoTo Err3

        Dim Row, Col1, Col2 As Long
        Dim Val As String

        For Row = 0 To Lst_ENTITIE.Count - 1
            ' Only even indexes are code lines; testing odd rows for "0" would match a value line
            ' that happens to read 0.
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "TEXT" Then
                    ' レイヤー検索からTEXTまで検索
                    Col2 = Row
                    ' Col1 walks pairs: index Col2 + Col1*2 is a code and the next index is its
                    ' value. For Col1 = 0 to 15 this covers indexes Row to Row+31.
                    For Col1 = 0 To 15 Step 1
                        If Trim(Lst_ENTITIE(Col2 + Col1 * 2)) = "1" Then '文字列番地が見つかったら
                            Val = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Lst_DataList.Add(Val)
                        End If
                    Next Col1
                End If
            End If
        Next
        Exit Sub
Err3:
        Beep()
        Err3 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「3」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'MTEXT Enti　※文字列1入力
    Sub Ext_ENTI_MText()
        ' Same code 1 scan as Ext_ENTI_Text, for MTEXT, with a 19-pair window (Col1 0 to 18,
        ' indexes Row to Row+37). Each value is added as its own row.
        Err4 = 0
        On Error GoTo Err4

        Dim Row, Col1, Col2 As Long
        Dim Val As String

        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "MTEXT" Then
                    ' レイヤー検索からTEXTまで検索
                    Col2 = Row
                    For Col1 = 0 To 18 Step 1
                        If Trim(Lst_ENTITIE(Col2 + Col1 * 2)) = "1" Then '文字列番地が見つかったら
                            Val = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Lst_DataList.Add(Val)
                        End If
                    Next Col1
                End If
            End If
        Next
        Exit Sub
Err4:
        Beep()
        Err4 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「4」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'TEXT、MT Enti　※文字列1(関数は入れ込んである) LOOPされているとき、停止する
    Sub Ext_ENTI_MIXText()
        ' Handles TEXT and MTEXT in one pass with the 19-pair window, but ends each entity's scan
        ' at the next group code 0. As a result, only code 1 values belonging to that entity are
        ' added. It shares Err3 with Ext_ENTI_Text.
        Err3 = 0
        On Error GoTo Err3

        Dim Row, Col1, Col2 As Long
        Dim Val As String

        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                ' The Or branch tests only the following line, so an even row is taken whenever
                ' the next line reads MTEXT, without the 0-code check the TEXT branch applies.
                If (Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "TEXT") Or (Trim(Lst_ENTITIE(Row + 1)) = "MTEXT") Then
                    ' レイヤー検索からTEXTまで検索
                    Col2 = Row
                    For Col1 = 0 To 18 Step 1
                        If Trim(Lst_ENTITIE(Col2 + Col1 * 2)) = "1" Then '文字列番地が見つかったら
                            Val = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Lst_DataList.Add(Val)
                        ElseIf Trim(Lst_ENTITIE(Col2 + Col1 * 2)) = "0" And Col1 <> 0 Then
                            Exit For
                        End If
                    Next Col1
                End If
            End If
        Next
        Exit Sub
Err3:
        Beep()
        Err3 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「3」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'TEXT Block　※文字列1入力
    Sub Ext_BLOCK_Text()
        ' Same 16-pair code 1 scan as Ext_ENTI_Text, run over Lst_BLOCK so that TEXT inside block
        ' definitions is collected.
        Err5 = 0
        On Error GoTo Err5

        Dim Row, Col1, Col2 As Long
        Dim Val As String

        For Row = 0 To Lst_BLOCK.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_BLOCK(Row)) = "0" And Trim(Lst_BLOCK(Row + 1)) = "TEXT" Then
                    ' レイヤー検索からTEXTまで検索
                    Col2 = Row
                    For Col1 = 0 To 15 Step 1
                        If Trim(Lst_BLOCK(Col2 + Col1 * 2)) = "1" Then '文字列番地が見つかったら
                            Val = Trim(Lst_BLOCK(Col2 + Col1 * 2 + 1))
                            Lst_DataList.Add(Val)
                        End If
                    Next Col1
                End If
            End If
        Next
        Exit Sub
Err5:
        Beep()
        Err5 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「5」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'MTEXT Block　※文字列1入力
    Sub Ext_BLOCK_MText()
        ' MTEXT counterpart over Lst_BLOCK, with the 19-pair window and one row per code 1 value.
        Err6 = 0
        On Error GoTo Err6

        Dim Row, Col1, Col2 As Long
        Dim Val As String

        For Row = 0 To Lst_BLOCK.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_BLOCK(Row)) = "0" And Trim(Lst_BLOCK(Row + 1)) = "MTEXT" Then
                    ' レイヤー検索からTEXTまで検索
                    Col2 = Row
                    For Col1 = 0 To 18 Step 1
                        If Trim(Lst_BLOCK(Col2 + Col1 * 2)) = "1" Then '文字列番地が見つかったら
                            Val = Trim(Lst_BLOCK(Col2 + Col1 * 2 + 1))
                            Lst_DataList.Add(Val)
                        End If
                    Next Col1
                End If
            End If
        Next
        Exit Sub
Err6:
        Beep()
        Err6 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「6」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    '属性、Enti　※属性必須
    Sub Ext_ENTI_ATTRIB()
        ' Builds one row per INSERT that is followed by ATTRIB entities. Pairs are walked from the
        ' INSERT's first code until a 0/SEQEND pair, and each ATTRIB contributes a code 1 value
        ' plus a tab. The joined text is added as one row. An INSERT whose next entity is anything
        ' other than ATTRIB yields no row.
        Dim Row, Col1, Col2, Col3 As Long
        Dim Val As String = "", HText As String = ""
        Dim AttOut As Integer = 0
        Err7 = 0
        On Error GoTo Err7

        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "INSERT" Then
                    HText = ""
                    ' Row+2 is the first code after the INSERT's own 0/INSERT pair, so the INSERT
                    ' itself is not mistaken for a foreign entity by the test below.
                    Col1 = Row + 2
                    AttOut = 0
                    Do Until Trim(Lst_ENTITIE(Col1)) = "0" And Trim(Lst_ENTITIE(Col1 + 1)) = "SEQEND"
                        ' Reaching any other entity than an ATTRIB before SEQEND means this
                        ' block has no attributes. AttOut stops its row from being added.
                        If Trim(Lst_ENTITIE(Col1)) = "0" And Trim(Lst_ENTITIE(Col1 + 1)) <> "ATTRIB" Then
                            AttOut = 1
                            Exit Do
                        End If
                        If Trim(Lst_ENTITIE(Col1)) = "0" And Trim(Lst_ENTITIE(Col1 + 1)) = "ATTRIB" Then
                            Col3 = Col1
                            ' Of the 19 pairs starting at the ATTRIB's 0 line, Val ends up holding
                            ' the last code 1 value seen.
                            For Col2 = 0 To 18 Step 1
                                If Trim(Lst_ENTITIE(Col3 + Col2 * 2)) = "1" Then '文字列番地が見つかったら
                                    Val = Trim(Lst_ENTITIE(Col3 + Col2 * 2 + 1)) & vbTab
                                End If
                            Next Col2
                            ' Example: attributes with values A1 and B2 give HText = "A1" & vbTab
                            ' & "B2" & vbTab. This splits into three grid cells, the last one
                            ' empty.
                            HText = HText & Val
                        End If
                        Col1 = Col1 + 2
                        ' Stepping by two keeps Col1 on code lines. The bound check ends the walk
                        ' when the next value line would be past the end, and the row is still
                        ' added if no foreign entity was met.
                        If Col1 + 1 > Lst_ENTITIE.Count - 1 Then Exit Do
                    Loop
                    If AttOut = 0 Then Lst_DataList.Add(HText)
                End If
            End If
        Next
        Exit Sub
Err7:
        Beep()
        Err7 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「7」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'ACAD_TABLE Enti　※文字列1入力
    Sub Ext_ENTI_TABLE()
        ' Turns each ACAD_TABLE entity into grid rows. It first reads the first code 91 value and
        ' the value of the pair after it. It then joins the code 1 cell texts with tabs, adding a
        ' row each time the running cell count reaches a multiple of that second value.
        Dim Row, Col1, Col2, Col3 As Long
        Dim Valstr, ValSum As String
        Dim ColCount, ROWCount, ColNo As Long
        Err8 = 0
        On Error GoTo Err8

        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "ACAD_TABLE" Then
                    ValSum = ""
                    Valstr = ""
                    ColCount = 0
                    ColNo = Row
                    ' Number of pairs from the table's 0 line to the end of the list, used as the
                    ' upper bound of both scans. Example: 1000 lines with the table at index 400
                    ' gives Round(600/2) = 300.
                    ROWCount = Round((Lst_ENTITIE.Count - ColNo) / 2, 0, MidpointRounding.AwayFromZero)
                    For Col1 = 1 To ROWCount Step 1
                        ' Col2 takes the code 91 value and Col3 the value two lines further on,
                        ' which is the value of the pair after code 91. Only Col3 is used below,
                        ' as the number of cells per row.
                        If Trim(Lst_ENTITIE(ColNo + Col1 * 2)) = "91" Then
                            Col2 = CLng(Trim(Lst_ENTITIE(ColNo + Col1 * 2 + 1)))
                            Col3 = CLng(Trim(Lst_ENTITIE(ColNo + Col1 * 2 + 3)))
                            Exit For
                        End If
                    Next Col1
                    For Col1 = 1 To ROWCount Step 1
                        If Trim(Lst_ENTITIE(ColNo + Col1 * 2)) = "1" Then
                            ColCount = ColCount + 1
                            Valstr = Trim(Lst_ENTITIE(ColNo + Col1 * 2 + 1)) & vbTab
                            ValSum = ValSum & Valstr
                            ' Example: with Col3 = 3 and cells a to g, rows a,b,c and d,e,f are
                            ' added; g, still in ValSum when code 0 ends the scan, is not added. A
                            ' Col3 of 0 makes Mod raise an error, reported as error 8.
                            If ColCount Mod Col3 = 0 Then
                                Lst_DataList.Add(ValSum)
                                ValSum = ""
                            End If
                        ElseIf Trim(Lst_ENTITIE(ColNo + Col1 * 2)) = "0" Then
                            Exit For
                        End If
                    Next Col1
                End If
            End If
        Next
        Exit Sub
Err8:
        Beep()
        Err8 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「8」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'MLEADER Enti ※文字列1 (ACADver2016以降)
    Sub Ext_ENTI_MLeader()
        ' One row per MULTILEADER: the first code 304 value after its 0 line, or an empty row when
        ' the next entity's code 0 comes first.
        Err8_1 = 0
        On Error GoTo Err8_1
        Dim Row, Col1, Col2 As Long
        Dim Val As String = ""
        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "MULTILEADER" Then
                    Col2 = Row
                    Val = ""
                    ' The bound is the number of pairs left to the end of the list, so the scan
                    ' can run as far as the next 0 code wherever it lies.
                    For Col1 = 1 To Round((Lst_ENTITIE.Count - Col2) / 2, 0, MidpointRounding.AwayFromZero) Step 1
                        Select Case Trim(Lst_ENTITIE(Col2 + Col1 * 2))
                            Case "304"
                                Val = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                                Lst_DataList.Add(Val)
                                Exit For
                            Case "0"
                                Lst_DataList.Add(Val)
                                Exit For
                        End Select
                    Next Col1
                End If
            End If
        Next
        Exit Sub
Err8_1:
        Beep()
        Err8_1 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「8.1」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'LINE Enti ※XYZ(１行3列)
    Sub Ext_XYZ_Line()
        ' One row per LINE: the start point from codes 10/20/30 and the end point from 11/21/31,
        ' read within 16 pairs of the LINE's 0 line, with the scan ending at code 31. With the
        ' comma option the row is x1,y1,z1, a tab, then x2,y2,z2, giving two cells; otherwise all
        ' six values are tab-separated, giving six cells.
        Dim Row, Col1, Col2 As Long
        Dim Val1(2), Val2(2) As String
        Dim Valstr As String
        Dim Ketu_kk As String
        ' Ketu_kk joins the coordinates of one point. A tab gives each coordinate its own cell,
        ' while a comma keeps the whole point in one cell; points are always separated by tabs.
        ' Every XYZ and UCS routine reads this same checkbox.
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Ketu_kk = vbTab Else Ketu_kk = ","
        Err9 = 0
        On Error GoTo Err9
        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "LINE" Then
                    Col2 = Row
                    ' Col1 starts at 0, the LINE's own 0 line. The scan ends on code 31 or after
                    ' 16 pairs, and does not stop at a following code 0.
                    For Col1 = 0 To 15 Step 1
                        Valstr = Trim(Lst_ENTITIE(Col2 + Col1 * 2))
                        Select Case Valstr
                            Case "10"
                                Val1(0) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "20"
                                Val1(1) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "30"
                                Val1(2) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "11"
                                Val2(0) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "21"
                                Val2(1) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "31"
                                Val2(2) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                                Exit For
                        End Select
                    Next Col1
                    Lst_DataList.Add(Join(Val1, Ketu_kk) & vbTab & Join(Val2, Ketu_kk))
                End If
            End If
        Next
        Exit Sub
Err9:
        Beep()
        Err9 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「9」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub

    End Sub

    'LWPOLYLINE Enti ※XYZ(水平とxyのみ)
    Sub Ext_XYZ_Poly()
        ' One row per LWPOLYLINE listing its vertices, reading only X and Y. Each code 20 closes a
        ' vertex, appending x, Ketu_kk, y and a tab. The next code 0 ends the entity and adds the
        ' row both to Lst_DataList and to Ext_Σ.
        Dim Row, Col1, Col2 As Long
        Dim Val1(1) As String
        Dim Val2, ValSum, Valstr As String
        Dim Ketu_kk As String
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Ketu_kk = vbTab Else Ketu_kk = ","
        Err10 = 0
        On Error GoTo Err10
        Ext_Σ = ""
        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "LWPOLYLINE" Then
                    Col2 = Row
                    ValSum = ""
                    For Col1 = 1 To Round((Lst_ENTITIE.Count - Col2) / 2, 0, MidpointRounding.AwayFromZero) Step 1
                        Valstr = Trim(Lst_ENTITIE(Col2 + Col1 * 2))
                        Select Case Valstr
                            Case "10"
                                Val1(0) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            ' Example: vertices (0,0) and (5,2) with the comma option give "0,0" &
                            ' vbTab & "5,2" & vbTab, i.e. two filled cells and a trailing empty
                            ' one.
                            Case "20"
                                Val1(1) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                                Val2 = Join(Val1, Ketu_kk) & vbTab
                                ValSum = ValSum & Val2
                            ' This is the only place a row is added, so a polyline with no code 0
                            ' before the end of the list adds none.
                            Case "0"
                                Lst_DataList.Add(ValSum)
                                Ext_Σ = Ext_Σ & vbCr & ValSum
                                Exit For
                        End Select
                    Next Col1
                End If
            End If
        Next
        Exit Sub
Err10:
        Beep()
        Err10 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「10」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'POLYLINE Enti ※XYZ(1行1セル)
    Sub Ext_XYZ_3DPoly()
        ' One row per POLYLINE. The pairs after it are searched for 0/VERTEX, and each vertex's
        ' codes 10, 20 and 30 within 15 pairs are joined as x, y, z plus a tab. The 0/SEQEND pair
        ' then adds the row.
        Dim Row, Col1, Col2, Col4 As Long
        Dim Col3 As Long
        Dim Val(2) As String
        Dim Val2, ValSum, Valstr As String
        Dim Ketu_kk As String
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Ketu_kk = vbTab Else Ketu_kk = ","

        ' POLYLINE Enti　※XYZ(１行3列)表示
        'ENTITIEリスト内のPOLYLINEの座標点を取り出し、3座標から3D Polylineの持つVERTEXの座標点を探し出して、リストアップする。
        Err11 = 0
        On Error GoTo Err11
        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "POLYLINE" Then
                    Col2 = Row
                    ValSum = ""
                    ' The bound uses Col3, which is 0 for the first POLYLINE in a call and
                    ' afterwards holds the last vertex index seen.
                    For Col1 = 1 To Round((Lst_ENTITIE.Count - Col3) / 2, 0, MidpointRounding.AwayFromZero) Step 1
                        ' Col3 is moved to the vertex's 0 line so the inner pairs start at the
                        ' vertex's first code.
                        If Trim(Lst_ENTITIE(Col2 + Col1 * 2)) = "0" And Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1)) = "VERTEX" Then
                            Col3 = Col2 + Col1 * 2
                            For Col4 = 1 To 15 Step 1
                                Valstr = Trim(Lst_ENTITIE(Col3 + Col4 * 2))
                                Select Case Valstr
                                    Case "10"
                                        Val(0) = Trim(Lst_ENTITIE(Col3 + Col4 * 2 + 1))
                                    Case "20"
                                        Val(1) = Trim(Lst_ENTITIE(Col3 + Col4 * 2 + 1))
                                    ' A vertex is written when its code 30 arrives; a code 0 ends
                                    ' the vertex's scan before any later pair is read.
                                    Case "30"
                                        Val(2) = Trim(Lst_ENTITIE(Col3 + Col4 * 2 + 1))
                                        Val2 = Join(Val, Ketu_kk) & vbTab
                                        ValSum = ValSum & Val2
                                    Case "0"
                                        Exit For
                                End Select
                            Next Col4
                        ElseIf Trim(Lst_ENTITIE(Col2 + Col1 * 2)) = "0" And Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1)) = "SEQEND" Then
                            Lst_DataList.Add(ValSum)
                            Exit For
                        End If
                    Next Col1
                End If
            End If
        Next
        Exit Sub
Err11:
        Beep()
        Err11 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「11」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub

    End Sub

    'POINT Enti ※XYZ(1行3列)
    Sub Ext_XYZ_POINT()
        ' One row per POINT: codes 10, 20 and 30 within 15 pairs after the 0 line, stopping at the
        ' next code 0, joined by Ketu_kk. Shares Err11 with Ext_XYZ_3DPoly.
        Dim Row, Col1, Col2 As Long
        Dim ValPnt(2) As String
        Dim Valstr As String
        Dim Ketu_kk As String
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Ketu_kk = vbTab Else Ketu_kk = ","

        Err11 = 0
        On Error GoTo Err11
        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "POINT" Then
                    Col2 = Row
                    ' Col1 starts at 1, past the entity's own 0 line, so the code 0 stop fires
                    ' only at the next entity.
                    For Col1 = 1 To 15 Step 1
                        Valstr = Trim(Lst_ENTITIE(Col2 + Col1 * 2))
                        Select Case Valstr
                            Case "10"
                                ValPnt(0) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "20"
                                ValPnt(1) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "30"
                                ValPnt(2) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "0"
                                Exit For
                        End Select
                    Next Col1
                    Lst_DataList.Add(Join(ValPnt, Ketu_kk))
                End If
            End If
        Next
        Exit Sub
Err11:
        Beep()
        Err11 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「11」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub


    'TEXT Enti　※XYZ(1行3列)
    Sub Ext_XYZ_TEXT()
        ' Insertion point of each TEXT: codes 10, 20 and 30 within 15 pairs, stopping at the next
        ' code 0, added as one row joined by Ketu_kk.
        Dim Row, Col1, Col2 As Long
        Dim Val(2) As String
        Dim Valstr As String
        Dim Ketu_kk As String
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Ketu_kk = vbTab Else Ketu_kk = ","

        Err12 = 0
        On Error GoTo Err12
        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "TEXT" Then
                    Col2 = Row
                    For Col1 = 1 To 15 Step 1
                        Valstr = Trim(Lst_ENTITIE(Col2 + Col1 * 2))
                        Select Case Valstr
                            Case "10"
                                Val(0) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "20"
                                Val(1) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "30"
                                Val(2) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "0"
                                Exit For
                        End Select
                    Next Col1
                    Lst_DataList.Add(Join(Val, Ketu_kk))
                End If
            End If
        Next
        Exit Sub
Err12:
        Beep()
        Err12 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「12」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'MTEXT Enti　※XYZ(1行3列)
    Sub Ext_XYZ_MTEXT()
        ' Same point read for MTEXT, over 18 pairs.
        Dim Row, Col1, Col2 As Long
        Dim Val(2) As String
        Dim Valstr As String
        Dim Ketu_kk As String
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Ketu_kk = vbTab Else Ketu_kk = ","

        Err13 = 0
        On Error GoTo Err13
        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "MTEXT" Then
                    Col2 = Row
                    For Col1 = 1 To 18 Step 1
                        Valstr = Trim(Lst_ENTITIE(Col2 + Col1 * 2))
                        Select Case Valstr
                            Case "10"
                                Val(0) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "20"
                                Val(1) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "30"
                                Val(2) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "0"
                                Exit For
                        End Select
                    Next Col1
                    Lst_DataList.Add(Join(Val, Ketu_kk))
                End If
            End If
        Next
        Exit Sub
Err13:
        Beep()
        Err13 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「13」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'TEXT,MTEXT Enti　※XYZ(1行3列)　最初の座標点で止まる
    Sub Ext_XYZ_MIXTEXT()
        ' Point read for TEXT and MTEXT in one pass over 18 pairs, stopping at the next code 0.
        ' Shares Err12 with Ext_XYZ_TEXT.
        Dim Row, Col1, Col2 As Long
        Dim Val(2) As String
        Dim Valstr As String
        Dim Ketu_kk As String
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Ketu_kk = vbTab Else Ketu_kk = ","

        Err12 = 0
        On Error GoTo Err12
        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                ' As in Ext_ENTI_MIXText, the MTEXT branch checks only the following line, not the
                ' 0 code.
                If (Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "TEXT") Or (Trim(Lst_ENTITIE(Row + 1)) = "MTEXT") Then
                    Col2 = Row
                    For Col1 = 1 To 18 Step 1
                        Valstr = Trim(Lst_ENTITIE(Col2 + Col1 * 2))
                        Select Case Valstr
                            Case "10"
                                Val(0) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "20"
                                Val(1) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "30"
                                Val(2) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "0"
                                Exit For
                        End Select
                    Next Col1
                    Lst_DataList.Add(Join(Val, Ketu_kk))
                End If
            End If
        Next
        Exit Sub
Err12:
        Beep()
        Err12 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「12」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'INSERT Enti　※XYZ(1行3列)
    Sub Ext_XYZ_INSERT()
        ' Insertion point of each INSERT from codes 10, 20 and 30 within 15 pairs, stopping at the
        ' next code 0.
        Dim Row, Col1, Col2 As Long
        Dim Val(2) As String
        Dim Valstr As String
        Dim Ketu_kk As String
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Ketu_kk = vbTab Else Ketu_kk = ","

        Err14 = 0
        On Error GoTo Err14
        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "INSERT" Then
                    Col2 = Row
                    For Col1 = 1 To 15 Step 1
                        Valstr = Trim(Lst_ENTITIE(Col2 + Col1 * 2))
                        Select Case Valstr
                            Case "10"
                                Val(0) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "20"
                                Val(1) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "30"
                                Val(2) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "0"
                                Exit For
                        End Select
                    Next Col1
                    Lst_DataList.Add(Join(Val, Ketu_kk))
                End If
            End If
        Next
        Exit Sub
Err14:
        Beep()
        Err14 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「14」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'CIRCLE Enti　※XYZ(1行3列)
    Sub Ext_XYZ_CIRCLE()
        ' Centre of each CIRCLE from codes 10, 20 and 30 within 15 pairs, stopping at the next
        ' code 0.
        Dim Row, Col1, Col2 As Long
        Dim Val(2) As String
        Dim Valstr As String
        Dim Ketu_kk As String
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Ketu_kk = vbTab Else Ketu_kk = ","

        Err15 = 0
        On Error GoTo Err15
        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "CIRCLE" Then
                    Col2 = Row
                    For Col1 = 1 To 15 Step 1
                        Valstr = Trim(Lst_ENTITIE(Col2 + Col1 * 2))
                        Select Case Valstr
                            Case "10"
                                Val(0) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "20"
                                Val(1) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "30"
                                Val(2) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "0"
                                Exit For
                        End Select
                    Next Col1
                    Lst_DataList.Add(Join(Val, Ketu_kk))
                End If
            End If
        Next
        Exit Sub
Err15:
        Beep()
        Err15 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「15」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'DIMENSION Enti(寸法=DISP値+1) ※DISPに設定した値や数値(aaa 13.73)の表示をする。
    Sub Ext_DIM_Text()
        ' One row per DIMENSION with two cells: the code 42 value, then the code 1 value. Both are
        ' reset for each entity, so either cell is empty when its code is absent. The scan covers
        ' 20 pairs and stops at the next code 0.
        Dim Row, Col1, Col2 As Long
        Dim Buf(1) As String
        Dim Valstr As String
        Err16 = 0
        On Error GoTo Err16
        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "DIMENSION" Then
                    Col2 = Row
                    Buf(0) = ""
                    Buf(1) = ""
                    For Col1 = 1 To 20 Step 1
                        Valstr = Trim(Lst_ENTITIE(Col2 + Col1 * 2))
                        Select Case Valstr
                            Case "42"
                                Buf(0) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "1"
                                Buf(1) = Trim(Lst_ENTITIE(Col2 + Col1 * 2 + 1))
                            Case "0"
                                Exit For
                        End Select
                    Next Col1
                    Lst_DataList.Add(Join(Buf, vbTab))
                End If
            End If
        Next
        Exit Sub
Err16:
        Beep()
        Err16 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「16」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    '入力による表示 DIMENSION Enti & BLOCK (寸法=DISP値+1) ※DISPに設定した値や数値(aaa 13.73)の表示をする。
    Sub Ext_DIM_DisplayText()
        ' Works in two passes. First, the code 2 value of each DIMENSION (empty when absent) is
        ' collected in order. Then, for each name, Lst_BLOCK is searched, after its first 0/BLOCK
        ' pair, for a code 2 line with that value. The code 1 values of the first MTEXT after that
        ' line are added as separate rows.
        Dim Row, Col1, Col2, Col3, Col4, Col5, Col6, Col7 As Long
        Dim Buf As String
        Dim Valstr As String
        Dim List_dimIsp As New List(Of String)
        Dim I_f_flag As Boolean
        Err16 = 0
        On Error GoTo Err16_1

        List_dimIsp.Clear()

        For Row = 0 To Lst_ENTITIE.Count - 1
            If Row Mod 2 <> 1 Then
                If Trim(Lst_ENTITIE(Row)) = "0" And Trim(Lst_ENTITIE(Row + 1)) = "DIMENSION" Then
                    Col6 = Row
                    Buf = ""
                    For Col2 = 1 To 20 Step 1
                        Valstr = Trim(Lst_ENTITIE(Col6 + Col2 * 2))
                        Select Case Valstr
                            Case "2"
                                Buf = Trim(Lst_ENTITIE(Col6 + Col2 * 2 + 1))
                            Case "0"
                                Exit For
                        End Select
                    Next Col2
                    ' A DIMENSION without code 2 still adds an empty name, which can then only
                    ' match a code 2 line whose trimmed value is empty.
                    List_dimIsp.Add(Buf)
                End If
            End If
        Next

        Buf = ""
        For Row = 0 To List_dimIsp.Count - 1 Step 1
            Buf = List_dimIsp(Row)
            I_f_flag = False
            For Col1 = 0 To Lst_BLOCK.Count - 1
                If Col1 Mod 2 <> 1 Then
                    ' Step1 特定のブロックかどうか。
                    If I_f_flag = False Then
                        ' Once set, I_f_flag stays True for the rest of this name's scan, so any
                        ' later code 2 line with a matching value is accepted.
                        If Trim(Lst_BLOCK(Col1)) = "0" And Trim(Lst_BLOCK(Col1 + 1)) = "BLOCK" Then
                            I_f_flag = True
                        End If
                    End If
                    ' STEP2 DXFコード=2(エンティティの名前）の値と2つ上段のDXFコード=1(エンティティ型)の値の元に戻る
                    If Trim(Lst_BLOCK(Col1)) = "2" And Trim(Lst_BLOCK(Col1 + 1)) = Buf And I_f_flag Then
                        Col5 = Col1
                        ' Number of pairs left from the matching code 2 line to the end of
                        ' Lst_BLOCK, bounding the MTEXT search.
                        Col3 = Round((Lst_BLOCK.Count - Col5) / 2, 0, MidpointRounding.AwayFromZero)
                        'MTEXT Enti　※文字列1入力
                        For Col2 = 1 To Col3 Step 1
                            If Trim(Lst_BLOCK(Col5 + Col2 * 2)) = "0" And Trim(Lst_BLOCK(Col5 + Col2 * 2 + 1)) = "MTEXT" Then
                                Col4 = Col5 + Col2 * 2
                                ' 19 pairs starting at the MTEXT's 0 line; every code 1 value in
                                ' that window is added as its own row.
                                For Col7 = 0 To 18
                                    '文字列1入力
                                    If Trim(Lst_BLOCK(Col4 + Col7 * 2)) = "1" Then '文字列番地が見つかったら
                                        Valstr = Trim(Lst_BLOCK(Col4 + Col7 * 2 + 1))
                                        Lst_DataList.Add(Valstr)
                                    End If
                                Next Col7
                                ' GoTo Lab1 leaves both inner loops at once and moves on to the
                                ' next dimension name, so only the first MTEXT after the matching
                                ' name is used.
                                GoTo Lab1
                            End If
                        Next
                        ' Reached when no MTEXT follows the matching name; the Lst_BLOCK scan for
                        ' this name ends without output.
                        Exit For
                    End If
                End If
            Next
Lab1:
        Next
        Exit Sub
Err16_1:
        Beep()
        Err16 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「16-1」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    '================================= リストを変換するコマンド =================================
    Sub Ext_List_cmd()
        ' Lists the current AutoCAD selection and puts the command history into Txt_clip for the
        ' Ext_measu_, Ext_UCS_ and Ext_AREA_ routines. The order is fixed: check the session,
        ' begin an UNDO group, test the selection, set QAFLAGS and LUPREC and run LIST, restore
        ' QAFLAGS, send Esc, then read the history. Finally the UNDO group is ended and undone.
        Dim Undo_Text As String
        com_Acad()   ' Acadオブジェクト使用関数
        ' After com_Acad, an empty Acad.procName or Acad.dwgName stops the command with cancel1 =
        ' 1 before anything is sent.
        If Acad.procName = "" Then
            MessageBox.Show("AutoCADが起動していません", "警告", MessageBoxButtons.OK, MessageBoxIcon.Error)
            cancel1 = 1
        ElseIf Acad.dwgName = "" Then
            MessageBox.Show("図面が開かれていません。", "警告", MessageBoxButtons.OK, MessageBoxIcon.Error)
            cancel1 = 1
        Else
            '--------- マス目の精度を決定する I
            Dim Precision As Integer
            ' The combo text is converted to Integer and capped at 8; this becomes the LUPREC
            ' value sent with LIST.
            Precision = Form_main.Cbo_Ext_seido.Text
            If Precision > 8 Then Precision = 8
            Err17 = 0
            cancel1 = 0

            ' Clearing Txt_clip and Lst_DataList first means a run that stops early leaves both
            ' empty rather than holding the previous run's output.
            Form_main.Txt_clip.Text = ""
            On Error GoTo Err17
            'エラーリストクリア
            Lst_DataList.Clear()

            '='-------- AutoCAD出力部
            '        ’ AutoCADがエラーでいる状態なら、初期化する。
            Dim Undo_CK As Integer = 0
            ' AutoCAD's window is brought to the front before any command text is sent.
            AppActivate(Acad.proId)
            ' UNDO BE is sent and Undo_CK set only when CommandWaited returns 1, so the exit paths
            ' know whether a group is open and must be ended.
            If CommandWaited() = 1 Then
                ' クマンドが起動している場合　UNDOの開始を行う
                Undo_Text = "UNDO" & vbCr & "BE"
                send_Com(Undo_Text)
                Undo_CK = 1
            Else
                MsgBox("コマンド実行中ではありませんか？ ", MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "コマンド実行確認")
                ' No group was begun on this path, so GG only sets cancel1.
                GoTo GG
            End If
            ' SelectWaited runs before GetSelect is tested. GetSelect = 1 means objects are
            ' selected; any other value is reset to 0 and the open group is ended via GG.
            SelectWaited()
            If GetSelect = 1 Then
                ' QAFLAGS is set to 6 only for the LUPREC and LIST send, and put back to 0
                ' straight after.
                SendText = "QAFLAGS" & vbCr & "6"
                send_Com(SendText)
                'LUPREC
                SendText = "LUPREC" & vbCr & Precision & vbCr & "LIST" & vbCr & "P" & vbCr
                ' One send carries LUPREC with the precision, then LIST with P for the previous
                ' selection. This is why the history shows LUPREC just ahead of the listed
                ' objects.
                send_Com(SendText)
                SendText = "QAFLAGS" & vbCr & "0"
                send_Com(SendText)
                SendText = "GRAPHSCR"
                send_Com(SendText)
            Else
                Beep()
                MsgBox("オブジェクトが選択してありません？ ", MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "選択の確認")
                GetSelect = 0
                GoTo GG
            End If
            ' Esc is sent before the history is read. TextHist, filled by GetTextHist, is then
            ' copied whole into Txt_clip, and Ext_LIST_Get trims it later.
            send_Esc()
            ' 応答待ちの時はテキストウィンドウを開き結果を導き出す。
            GetTextHist()   ' API関数群のコマンドプロンプト隠れた部分を見る
            ' 結果を出力
            Form_main.Txt_clip.Text = TextHist
            '此れがエラー制御コマンド
            SendText = "undo" & vbCr & "E" & vbCr & vbCr & "1"
            ' In the string, E answers the UNDO prompt, the bare vbCr repeats the UNDO command,
            ' and 1 is its step count.
            send_Com(SendText)
            Exit Sub
GG:
            ' The GG path only closes the group with UNDO E, without the one-step undo sent after
            ' a full run, and marks the run cancelled.
            If Undo_CK = 1 Then
                Undo_Text = "UNDO" & vbCr & "E"
                send_Com(Undo_Text)
            End If
            cancel1 = 1
            Exit Sub

Err17:
            Beep()
            Err17 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「17」", MsgBoxStyle.Question, "エラーが発生しました")
            ' An UNDO group that was begun is ended and taken back, as at the end of a run.
            If Undo_CK = 1 Then send_Com("undo" & vbCr & "E" & vbCr & vbCr & "1")
            cancel1 = 1
        End If

    End Sub

    '================================= 結果のテキストを1行毎に分解するコマンド =================================
    Sub Ext_LIST_Get()

        ' Cuts Txt_clip down to the output of the last LIST run: first from the last LUPREC in the
        ' history, then from the last LIST after it, and the result replaces Txt_clip. With no
        ' LUPREC, the text is left unchanged and a message asks for a smaller selection.
        Dim List_Txt, Text_buf As String
        Dim List As Long


        Err18 = 0
        On Error GoTo Err18
        List_Txt = Form_main.Txt_clip.Text
        ' キー情報QAFLAGSで6が選択されると、「LUPREC」の後に「LIST」が現れる
        '  選択されるものが多くなると、途中に表示される可能性あり
        List = List_Txt.LastIndexOf("LUPREC")
        ' LastIndexOf returns -1 when the word is absent. The message wording depends on whether
        ' either polyline-length checkbox is checked.
        If List < 0 Then
            If Form_main.Chk_leng_Poly.CheckState = CheckState.Checked Or Form_main.Chk_leng_3Dpoly.CheckState = CheckState.Checked Then
                Beep()
                MsgBox("選択したオブジェクトが多すぎるか頂点数の多いポリラインです。選択数を少なくしてください", MsgBoxStyle.Question, "選択数制限")
            Else
                Beep()
                MsgBox("選択したオブジェクトが多すぎます。選択数を少なくしてください", MsgBoxStyle.Question, "選択数制限")
            End If
            Exit Sub
        End If
        ' LUPRECのポジションを取り出す
        Text_buf = Mid(List_Txt, List + 1)
        ' LISTのポジションを取り出す
        List = Text_buf.LastIndexOf("LIST")
        ' LastIndexOf counts from 0 and Mid from 1, hence the + 1. When no LIST follows the last
        ' LUPREC, execution runs on into the Err18 label and shows message 18, leaving Txt_clip
        ' unchanged.
        If List >= 0 Then
            Text_buf = Mid(Text_buf, List + 1)
            Form_main.Txt_clip.Text = Text_buf
            Exit Sub
        End If

Err18:
        Beep()
        Err18 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「18」", MsgBoxStyle.Question, "エラーが発生しました")

        Exit Sub

    End Sub

    '================================= リストから"線分"の数値を検索し、拾い出すプログラム =================================
    '='----線分 Line
    Sub Ext_measu_Line()
        ' Length of each LINE in the LIST text. The text is split on 線分, and each part after the
        ' first yields the value after the first "=" following 長さ and before XY, with its last
        ' character dropped.
        Dim Cols As Long
        Dim List_Txt As String

        Err19 = 0
        On Error GoTo Err19
        List_Txt = Form_main.Txt_clip.Text
        ' 確認を取る
        If InStr(List_Txt, "線分") <= 0 Then Exit Sub
        ' Part 0 is the text before the first 線分 and is skipped by starting at 1; each later part
        ' holds one listed line.
        Dim measuArr() As String = Split(List_Txt, "線分")
        Dim StrLeng As String
        For Cols = 1 To measuArr.Length - 1 Step 1
            ' Example: a part holding "長さ = 100.0000,  XY" gives "100.0000," after Trim, and the
            ' next step drops the trailing comma to leave "100.0000".
            StrLeng = Trim(Split(Split(Split(measuArr(Cols), "長さ")(1), "=")(1), "XY")(0))
            StrLeng = Left(StrLeng, Len(StrLeng) - 1)
            ' A value with no comma that is not numeric goes through Val, which reads the leading
            ' number: "12.5m" becomes 12.5, and text with no leading number becomes 0. Values
            ' containing a comma are kept as text. Every text-parsing routine below applies the
            ' same rule.
            If InStr(StrLeng, ",") = 0 And Not IsNumeric(StrLeng) Then StrLeng = Val(StrLeng)
            Lst_DataList.Add(StrLeng)
        Next
        Exit Sub
Err19:
        Beep()
        Err19 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
        "ご迷惑をおかけして申し訳ございません。エラー「19」", MsgBoxStyle.Question, "エラーが発生しました")

        Exit Sub

    End Sub

    'POLYLINE Enti LWPOLYLINE &　(新|旧) ※長さのを表示する。"点"を1にセットして実行する
    Sub Ext_measu_Poly()
        Err20 = 0
        On Error GoTo Err20
        ' Length of each LWPOLYLINE: the text between 長さ and 点. Rep = 1 first rewrites every 円周 as
        ' 長さ, so a part that labels its value 円周 is read the same way.
        SpLengText("LWPOLYLINE", "長さ", "点", 1, "円周", "長さ")
        Exit Sub

Err20:
        Beep()
        Err20 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「20」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'POLYLINE Enti & (新|旧) ※長さのを表示する。"点"を1にセットして実行する
    Sub Ext_measu_3DPoly()
        Err21 = 0
        On Error GoTo Err21
        ' Same for POLYLINE parts, found under ポリライン (the half-width spelling is normalised in
        ' SpLengText). The value lies between 長さ and 頂点, with 周長 rewritten as 長さ.
        SpLengText("ポリライン", "長さ", "頂点", 1, "周長", "長さ")
        Exit Sub

Err21:
        Beep()
        Err21 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「21」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'LIST 円<入力=中心>(長さ 円周)
    Sub Ext_measu_circle()
        Err22 = 0
        On Error GoTo Err22
        ' Circumference of each circle: the text between 円周 and 面積, in parts split on "  円  ". The
        ' padding spaces keep 円 inside 円周 or 円弧 from splitting the text. Rep is 1 but FndName is
        ' empty, and Replace with an empty search string returns the text unchanged.
        SpLengText("  円  ", "円周", "面積", 1, "", "")
        Exit Sub

Err22:
        Beep()
        Err22 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「22」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'LIST 円弧(開始角度=270.00 終了角度=90.00 中心   X=0.0000  Y=-500.0000)
    Sub Ext_measu_arc()
        ' Length of each arc: in parts split on 円弧, the value after the first 長さ up to the first
        ' space.
        Dim Cols As Long
        Dim List_Txt As String
        Dim List_base As Long

        Err23 = 0
        On Error GoTo Err23
        List_Txt = Form_main.Txt_clip.Text
        ' 確認を取る
        If InStr(List_Txt, "円弧") <= 0 Then Exit Sub
        '長さの取り出し
        Dim HenArr() As String = Split(List_Txt, "円弧")
        Dim LeNam As String
        Dim LengthBuf As String
        For Cols = 1 To HenArr.Length - 1 Step 1
            LeNam = LTrim(Split(HenArr(Cols), "長さ")(1))
            ' A value not followed by a space makes InStr return 0, so Left gets -1 and raises an
            ' error, reported as error 23.
            List_base = InStr(LeNam, " ")
            LengthBuf = Trim(Left(LeNam, List_base - 1))
            If InStr(LengthBuf, ",") = 0 And Not IsNumeric(LengthBuf) Then LengthBuf = Val(LengthBuf)
            Lst_DataList.Add(LengthBuf)
        Next
        Exit Sub

Err23:
        Beep()
        Err23 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「23」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub


    'LIST Ellipse <入力=中心> 　(中心 長軸終点 短/長 開始角度 終了角度 周囲:)
    Sub Ext_measu_ELLIPSE()
        Err24 = 0
        On Error GoTo Err24
        ' Ellipse perimeter: the text between 円周: and 中心 in each part after ELLIPSE, with no
        ' replacement since Rep is 0.
        SpLengText("ELLIPSE", "円周:", "中心", 0, "", "")
        Exit Sub

Err24:
        Beep()
        Err24 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「24」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'SPLINE Enti <入力=次数> 　(開始点 終了点 次数 節点数 制御点 長さ:)
    Sub Ext_measu_SPLINE()
        Err25 = 0
        On Error GoTo Err25
        ' Spline length: the text between 長さ: and 次数 in each part after SPLINE.
        SpLengText("SPLINE", "長さ:", "次数", 0, "", "")
        Exit Sub

Err25:
        Beep()
        Err25 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「25」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'REGION <入力=境界点> 　(面積:	29349.6052 周囲:	794.8302 境界:	109941.6417, 重心:	X=0.0000    Y=-3.5000 慣性モーメント:	104236858711 断面

    Sub Ext_measu_REGION()
        Err39 = 0
        On Error GoTo Err39
        ' Region perimeter: the text between 周囲: and 境界 in each part after REGION.
        SpLengText("REGION", "周囲:", "境界", 0, "", "")
        Exit Sub

Err39:
        Beep()
        Err39 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「39」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub


    ''' <summary>
    ''' Start and end points of each LINE from the LIST text. For each part after 線分, the text after
    ''' 始点 (and, separately, after 終点) has every X, Y and Z removed and is split on "=". This leaves
    ''' x at index 1, y at index 2, and z as the start of index 3 up to its first space.
    ''' </summary>
    Sub Ext_UCS_Line()
        Dim Cblank As String
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Cblank = vbTab Else Cblank = ","
        Dim Cols As Long
        Dim List_Txt As String
        Dim Nam_Buf, Num_Buf As String
        Dim List_base As Long

        Err26 = 0
        On Error GoTo Err26
        List_Txt = Form_main.Txt_clip.Text

        ' 確認を取る
        If InStr(List_Txt, "線分") <= 0 Then Exit Sub
        Dim SXArr() As String = Split(List_Txt, "線分")
        Dim HenArr() As String
        Dim XYZBuf, LeNam As String
        For Cols = 1 To SXArr.Length - 1 Step 1
            ' Example: " 点  X=1.0  Y=2.0  Z=0.0  終点 ..." becomes " 点  =1.0  =2.0  =0.0  終点 ...",
            ' split into " 点  ", "1.0  ", "2.0  " and "0.0  終点 ...". Only these first four pieces
            ' are used.
            HenArr = Split(Replace(Replace(Replace(Split(SXArr(Cols), "始点")(1), "X", ""), "Y", ""), "Z", ""), "=")
            LeNam = LTrim(HenArr(3))
            List_base = InStr(LeNam, " ")
            ' z is cut at the first space because index 3 runs on to the end of the part; x and y
            ' need only Trim, as each ends at the next "=".
            XYZBuf = Trim(Left(LeNam, List_base - 1))
            If InStr(XYZBuf, ",") = 0 And Not IsNumeric(XYZBuf) Then XYZBuf = Val(XYZBuf)
            Nam_Buf = Trim(HenArr(1)) & Cblank & Trim(HenArr(2)) & Cblank & XYZBuf
            ' The end point is parsed in the same way from the text after the first 終点.
            HenArr = Split(Replace(Replace(Replace(Split(SXArr(Cols), "終点")(1), "X", ""), "Y", ""), "Z", ""), "=")
            LeNam = LTrim(HenArr(3))
            List_base = InStr(LeNam, " ")
            XYZBuf = Trim(Left(LeNam, List_base - 1))
            If InStr(XYZBuf, ",") = 0 And Not IsNumeric(XYZBuf) Then XYZBuf = Val(XYZBuf)
            Num_Buf = Trim(HenArr(1)) & Cblank & Trim(HenArr(2)) & Cblank & XYZBuf

            ' リスト出力
            LeNam = Nam_Buf & vbTab & Num_Buf
            ' The row has two cells with the comma option (start, end) or six with tabs.
            Lst_DataList.Add(LeNam)

        Next
        Exit Sub

Err26:
        Beep()
        Err26 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「26」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub

    End Sub

    'LWPOLYLINE 軸方向に水平及び文字列の番地がONの場合(Z方向は表示されない)
    Sub Ext_UCS_Poly()
        ' Vertices of each LWPOLYLINE from the LIST text. The part after 画層 is split on 点の位置, and
        ' each piece after the first is parsed as x, y, z as in Ext_UCS_Line. All vertices, each
        ' followed by a tab, form one row.
        Dim Cblank As String
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Cblank = vbTab Else Cblank = ","
        Dim Cols, Rows As Long

        Err27 = 0
        On Error GoTo Err27
        Dim List_Txt, Nam_Buf, ColSum As String
        Dim HeiPkt_Arr(), List_Arr() As String
        Dim List_base As Long

        List_Txt = Form_main.Txt_clip.Text

        ' 確認を取る
        If InStr(List_Txt, "LWPOLYLINE") <= 0 Then Exit Sub
        Dim SXArr() As String = Split(List_Txt, "LWPOLYLINE")

        Dim XYZBuf, LeNam As String
        For Cols = 1 To SXArr.Length - 1 Step 1
            ColSum = ""
            ' Text before 画層 is dropped so that 点の位置 splits only the vertex list; piece 0 holds
            ' what precedes the first vertex and is skipped.
            List_Arr = Split(Split(SXArr(Cols), "画層")(1), "点の位置")
            For Rows = 1 To UBound(List_Arr, 1) Step 1
                HeiPkt_Arr = Split(Replace(Replace(Replace(List_Arr(Rows), "X", ""), "Y", ""), "Z", ""), "=")
                LeNam = LTrim(HeiPkt_Arr(3))
                List_base = InStr(LeNam, " ")
                XYZBuf = Trim(Left(LeNam, List_base - 1))
                If InStr(XYZBuf, ",") = 0 And Not IsNumeric(XYZBuf) Then XYZBuf = Val(XYZBuf)
                Nam_Buf = Trim(HeiPkt_Arr(1)) & Cblank & Trim(HeiPkt_Arr(2)) & Cblank & XYZBuf & vbTab

                ' リストを追加する。
                ColSum = ColSum & Nam_Buf
                ' The row is added at the last vertex. A part with no 点の位置 adds nothing, because
                ' the inner loop then does not run.
                If Rows = UBound(List_Arr, 1) Then Lst_DataList.Add(ColSum)
            Next Rows

        Next Cols
        Exit Sub

Err27:
        Beep()
        Err27 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
          "ご迷惑をおかけして申し訳ございません。エラー「27」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'POLYLINE　軸方向に水平及び文字列の番地がONの場合(Z方向は表示されない)
    Sub Ext_UCS_3DPoly()
        ' Vertices of each POLYLINE from the LIST text, parsed as in Ext_UCS_Poly, except that the
        ' part is cut before シーケンス終了 and split on "で 点".
        Dim Cblank As String
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Cblank = vbTab Else Cblank = ","
        Dim Cols, Rows As Long

        Err28 = 0
        On Error GoTo Err28
        Dim List_Txt, Nam_Buf, ColSum As String
        Dim HeiPkt_Arr(), List_Arr() As String
        Dim List_base As Long

        List_Txt = Form_main.Txt_clip.Text
        ' ポリラインに字母（片假名）の表示を消す
        List_Txt = Replace(List_Txt, "ﾎﾟﾘﾗｲﾝ", "ポリライン")
        ' Half-width spellings of ポリライン and シーケンス終了 are replaced first, so both spellings split
        ' the same way.
        List_Txt = Replace(List_Txt, "ｼｰｹﾝｽ終了", "シーケンス終了")
        ' 確認を取る
        If InStr(List_Txt, "ポリライン") <= 0 Then Exit Sub
        Dim SXArr() As String = Split(List_Txt, "ポリライン")

        Dim XYZBuf, LeNam As String
        For Cols = 1 To SXArr.Length - 1 Step 1
            ColSum = ""
            ' Only the text before the first シーケンス終了 of each part is split into vertex pieces.
            List_Arr = Split(Split(SXArr(Cols), "シーケンス終了")(0), "で 点")
            For Rows = 1 To UBound(List_Arr, 1) Step 1
                HeiPkt_Arr = Split(Replace(Replace(Replace(List_Arr(Rows), "X", ""), "Y", ""), "Z", ""), "=")
                LeNam = LTrim(HeiPkt_Arr(3))
                List_base = InStr(LeNam, " ")
                XYZBuf = Trim(Left(LeNam, List_base - 1))
                If InStr(XYZBuf, ",") = 0 And Not IsNumeric(XYZBuf) Then XYZBuf = Val(XYZBuf)
                Nam_Buf = Trim(HeiPkt_Arr(1)) & Cblank & Trim(HeiPkt_Arr(2)) & Cblank & XYZBuf & vbTab

                ' リストを追加する。
                ColSum = ColSum & Nam_Buf
                If Rows = UBound(List_Arr, 1) Then Lst_DataList.Add(ColSum)
            Next Rows
        Next Cols

        Exit Sub
Err28:
        Beep()
        Err28 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「28」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    ' 点の座標
    Sub Ext_UCS_Point()
        Err29 = 0
        On Error GoTo Err29
        ' Point coordinates via SpUCS_XYZ, splitting on "  点  " with padding spaces so that 点
        ' inside other words does not split the text.
        SpUCS_XYZ("  点  ", "画層", "で 点")
        Exit Sub

Err29:
        Beep()
        Err29 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「29」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    ' TEXTの座標
    Sub Ext_UCS_TEXT()
        ' Insertion point of each TEXT from the LIST text. Parts are split on "  TEXT  ", then the
        ' text after 画層 and after its first X has Y and Z removed and is split on "=".
        Dim Cblank As String
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Cblank = vbTab Else Cblank = ","
        Dim Cols As Long
        Dim Nam_Buf As String
        Dim List_base As Long

        Err30 = 0
        On Error GoTo Err30
        Dim List_Arr() As String
        Dim TextArr(), List_Txt As String

        List_Txt = Form_main.Txt_clip.Text

        ' 確認を取る
        If InStr(List_Txt, "  TEXT  ") <= 0 Then Exit Sub
        TextArr = Split(List_Txt, "  TEXT  ")

        Dim XYZBuf, LeNam As String
        For Cols = 1 To TextArr.Length - 1 Step 1
            ' Only the piece between the first and second X is used. Example: "=1.0  Y=2.0  Z=0.0
            ' ..." becomes "=1.0  =2.0  =0.0 ...", split into "", "1.0  ", "2.0  " and "0.0 ...",
            ' giving the same indexes 1 to 3 as the other parsers.
            List_Arr = Split(Replace(Replace(Split(Split(TextArr(Cols), "画層")(1), "X")(1), "Y", ""), "Z", ""), "=")
            LeNam = LTrim(List_Arr(3))
            List_base = InStr(LeNam, " ")
            XYZBuf = Trim(Left(LeNam, List_base - 1))
            If InStr(XYZBuf, ",") = 0 And Not IsNumeric(XYZBuf) Then XYZBuf = Val(XYZBuf)
            Nam_Buf = Trim(List_Arr(1)) & Cblank & Trim(List_Arr(2)) & Cblank & XYZBuf

            ' リストを追加する。
            Lst_DataList.Add(Nam_Buf)
        Next Cols

        Exit Sub

Err30:
        Beep()
        Err30 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「30」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub

    End Sub

    ' 複数行文字列の座標
    Sub Ext_UCS_MTEXT()
        Err31 = 0
        On Error GoTo Err31
        ' MTEXT  画層: SYS-SVX3  占有平面: 水平,  位置: 点        X=23774      Y=-26209      Z=0
        SpUCS_XYZ("MTEXT", "画層", "位置")
        Exit Sub

Err31:
        Beep()
        Err31 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「31」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub

    End Sub

    ' ブロックの座標
    Sub Ext_UCS_INSERT()
        '  ブロック参照  名前: SY05F22    画層: SYS-F2NJ    で 点   X=10202.74641  Y=-20433.28596  Z=0      ブ
        Err32 = 0
        On Error GoTo Err32
        ' Insertion point of each block reference: the coordinates after "で 点", searched after 画層.
        SpUCS_XYZ("ブロック参照", "画層", "で 点")
        Exit Sub

Err32:
        Beep()
        Err32 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「32」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    ' 円の座標
    Sub Ext_UCS_CIRCLE()
        Err33 = 0
        ' Circle centre from the coordinates after 中心 点, using the padded "  円  " split as in
        ' Ext_measu_circle.
        On Error GoTo Err33
        ' 円  画層: SG-0  中心 点   X=20551.85929  Y=-11102.15821  Z=0.0000     円周 215.47     面 
        SpUCS_XYZ("  円  ", "画層", "中心 点")
        Exit Sub

Err33:
        Beep()
        Err33 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「33」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Area of each LWPOLYLINE: the text between 面積 and 長さ in each part after LWPOLYLINE.
    ''' </summary>
    Sub Ext_AREA_Poly()
        Err34 = 0
        On Error GoTo Err34
        SpLengText("LWPOLYLINE", "面積", "長さ", 0, "", "")
        Exit Sub

Err34:
        Beep()
        Err34 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「34」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub
    '====================================================================================
    'REGION		 面積:	29349.6052 周囲:	794.8302 境界:	109941.6417, 重心:	X=0.0000    Y=-3.5000 慣性モーメント:	104236858711 断面
    Sub Ext_AREA_REGION()
        Err35 = 0
        On Error GoTo Err35
        ' Region area: the text between 面積: and 周囲 in each part after REGION.
        SpLengText("REGION", "面積:", "周囲", 0, "", "")
        Exit Sub

Err35:
        Beep()
        Err35 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「35」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub
    '####################  3DPolylineをリスト出力　輪郭線の長さと面積を抽出する　#########################
    ' area=SPLを入力して面長を取り除く
    'LIST  ポリライン  画層: SG-0   でシーケンス終了   長さ 32764.8445      面積 5008679.12
    Sub Ext_AREA_3DPoly()
        Err36 = 0
        On Error GoTo Err36
        ' POLYLINE area: the text between 面積 and 長さ, after the half-width ポリライン spelling is
        ' normalised.
        SpLengText("ポリライン", "面積", "長さ", 0, "", "")
        Exit Sub

Err36:
        Beep()
        Err36 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「36」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub

    End Sub

    'LIST  円 中心点 画層: SG-0    中心 点   X=23559.93774  Y=-1836.06237  Z=0.0000     円周 159.30     面積 2020.64
    Sub Ext_AREA_circle()
        ' Area of each circle: the value after the first 面積 up to the first space, in parts split
        ' on "  円  ". A value with no following space makes Left get -1 and raises error 37.
        Dim Cols As Long
        Dim List_Txt As String
        Dim List_base As Long

        Err37 = 0
        On Error GoTo Err37
        List_Txt = Form_main.Txt_clip.Text
        ' 確認を取る
        If InStr(List_Txt, "  円  ") <= 0 Then Exit Sub
        '長さの取り出し
        Dim HenArr() As String = Split(List_Txt, "  円  ")
        Dim LeNam As String
        Dim LengthBuf As String
        For Cols = 1 To HenArr.Length - 1 Step 1
            LeNam = LTrim(Split(HenArr(Cols), "面積")(1))
            List_base = InStr(LeNam, " ")
            LengthBuf = Trim(Left(LeNam, List_base - 1))
            If InStr(LengthBuf, ",") = 0 And Not IsNumeric(LengthBuf) Then LengthBuf = Val(LengthBuf)
            Lst_DataList.Add(LengthBuf)
        Next
        Exit Sub

Err37:
        Beep()
        Err37 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「37」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    'ellipse=REGを入力し、周囲を取り除く 
    Sub Ext_AREA_ELLIPSE()
        Err38 = 0
        On Error GoTo Err38
        ' Ellipse area: the text between 面積: and 円周 in each part after ELLIPSE.
        SpLengText("ELLIPSE", "面積:", "円周", 0, "", "")
        Exit Sub

Err38:
        Beep()
        Err38 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「38」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub
    '' Listの出力先として「段組み」への出力コマンド ''
    ' 順番に２次元的な四角の中を埋める
    Sub Col_TEXT_Cel()
        ' Writes Lst_DataList into DataGridView1 one entry per row, from the current cell
        ' downward. Each entry's tab-separated parts fill the columns from the current column
        ' rightward. Rows and columns are added as needed, and only newly added columns get ColWid
        ' and the alignment styles.
        Err40 = 0
        On Error GoTo Err40
        'Cell縦横
        Dim Col_Cnt, ColQty As Long
        Dim Valstr() As String
        Dim Col1, Row1, Row2, Col2, Col1MAX As Integer
        With Form_main.DataGridView1
            Row2 = .CurrentCellAddress.Y
            Col2 = .CurrentCellAddress.X
            ' Index of the last row to write. Example: with the current row at 3 and 5 entries,
            ' rows 3 to 7 are used, so RowCount becomes at least 8.
            Col_Cnt = Lst_DataList.Count + Row2 - 1
            If Col_Cnt >= .RowCount Then .RowCount = Col_Cnt + 1
            ' change_text rewrites Lst_DataList in place, so it must run before the entries are
            ' split below.
            If Form_main.Opt_Ext_Text.Checked And Form_main.Chk_Form_cood.CheckState = CheckState.Checked Then
                change_text()
            End If
            For Row1 = 0 To Lst_DataList.Count - 1 Step 1
                ' A trailing tab, which the polyline and attribute routines leave, yields one more
                ' part, which is empty but still takes a cell.
                Valstr = Split(Lst_DataList(Row1), vbTab)
                ColQty = Col2 + UBound(Valstr, 1)
                ' ColQty is the last column index this entry needs; when it is below ColumnCount,
                ' the cells already exist.
                If ColQty < .ColumnCount Then
                    ColQty = .ColumnCount
                    For Col1 = 0 To UBound(Valstr, 1) Step 1
                        .Item(Col2 + Col1, Row2 + Row1).Value = Valstr(Col1)
                    Next Col1

                Else
                    ColQty = ColQty
                    Col1MAX = .ColumnCount
                    ' ColumnCount only grows here, because ColQty is at least the old count.
                    ' Col1MAX keeps the old count so that only the new columns get styled.
                    .ColumnCount = ColQty + 1
                    For Col1 = 0 To UBound(Valstr, 1) Step 1
                        .Item(Col2 + Col1, Row2 + Row1).Value = Valstr(Col1)
                        If Col2 + Col1 > Col1MAX - 1 Then
                            .Columns(Col2 + Col1).Width = ColWid
                            .Columns(Col2 + Col1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            .Columns(Col2 + Col1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            .Columns(Col2 + Col1).DefaultCellStyle.WrapMode = DataGridViewTriState.[False]
                        End If
                    Next Col1

                End If
            Next Row1
        End With
        Exit Sub
Err40:
        Beep()
        Err40 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「40」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub

    End Sub

    ' 順番に上に積む場合、No1からNo n (列順)
    Sub Row_TEXT_Cel()
        ' Transposed form of Col_TEXT_Cel: entry n fills column current + n, and its tab-separated
        ' parts run down from the current row. ColumnCount grows once to hold every entry, while
        ' RowCount grows per entry when its parts reach past the last row.
        Dim Col1MAX As Integer
        Err41 = 0
        On Error GoTo Err41
        Dim Row_Cnt, RowQty As Long
        Dim Valstr() As String
        Dim Col1, Row1, Row2, Col2 As Integer
        With Form_main.DataGridView1
            Row2 = .CurrentCellAddress.Y
            Col2 = .CurrentCellAddress.X
            ' Last column index needed. Example: current column 2 with 4 entries gives 5, so
            ' ColumnCount becomes at least 6.
            Row_Cnt = Lst_DataList.Count + Col2 - 1
            ' Column count before growth; columns at or beyond this index are the new ones styled
            ' in the loop.
            Col1MAX = .ColumnCount
            If Row_Cnt >= .ColumnCount Then
                .ColumnCount = Row_Cnt + 1
            End If
            If Form_main.Opt_Ext_Text.Checked And Form_main.Chk_Form_cood.CheckState = CheckState.Checked Then
                change_text()
            End If
            For Col1 = 0 To Lst_DataList.Count - 1 Step 1
                Valstr = Split(Lst_DataList(Col1), vbTab)
                RowQty = Row2 + UBound(Valstr, 1)
                If RowQty < .RowCount Then
                    RowQty = .RowCount
                    For Row1 = 0 To UBound(Valstr, 1) Step 1
                        .Item(Col2 + Col1, Row2 + Row1).Value = Valstr(Row1)
                    Next Row1
                Else
                    RowQty = RowQty
                    ' RowCount is set from this entry's needs alone, and since RowQty is at least
                    ' RowCount here, it only grows.
                    .RowCount = RowQty + 1
                    For Row1 = 0 To UBound(Valstr, 1) Step 1
                        .Item(Col2 + Col1, Row2 + Row1).Value = Valstr(Row1)
                    Next Row1
                End If
                If Col2 + Col1 > Col1MAX - 1 Then
                    .Columns(Col2 + Col1).Width = ColWid
                    .Columns(Col2 + Col1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .Columns(Col2 + Col1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    .Columns(Col2 + Col1).DefaultCellStyle.WrapMode = DataGridViewTriState.[False]
                End If
            Next Col1

        End With

        Exit Sub
Err41:
        Beep()
        Err41 = MsgBox("予期せぬエラーが発生しました、データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「41」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Strips AutoCAD MTEXT formatting from every Lst_DataList entry in place. The codes \Q, \W,
    ''' \T, \H and \C are cut out together with their arguments up to ";". \P and \~ become tabs, so
    ''' paragraphs land in separate cells, and special-character codes become symbols. Finally, any
    ''' remaining backslash-to-semicolon run is removed, followed by leftover semicolons.
    ''' </summary>
    Sub change_text()
        Dim Row1, Start1, Finish1 As Long
        Dim Valstr, Valsum As String
        Err42 = 0
        On Error GoTo Err42
        With Form_main
            For Row1 = 0 To Lst_DataList.Count - 1 Step 1
                Valsum = ""
                Valstr = Lst_DataList(Row1)

                '\Qと\Qの間の文字列を除外する(左寄せのコード) \Q ;
                Start1 = InStr(Valstr, "\Q")
                ' Finish1 is the position of ";" counted from the character after the code letter,
                ' so the cut removes the backslash, the letter, the argument and the ";". Example:
                ' "\H2.5;ABC" gives Start1 = 1 and Finish1 = 4, and Mid from 1+1+4+1 = 7 leaves
                ' "ABC".
                Finish1 = InStr(Mid(Valstr, Start1 + 2), ";")
                If Start1 > 0 And Finish1 > 0 Then
                    Valsum = Left(Valstr, Start1 - 1) & Mid(Valstr, Start1 + 1 + Finish1 + 1)
                    Start1 = InStr(Valsum, "\Q")
                    Finish1 = InStr(Mid(Valsum, Start1 + 2), ";")
                    ' The loop keeps cutting further occurrences of the same code from Valsum
                    ' until none with a later ";" remains.
                    Do Until Start1 = 0 Or Finish1 = 0
                        Valsum = Left(Valsum, Start1 - 1) & Mid(Valsum, Start1 + 1 + Finish1 + 1)
                        Start1 = InStr(Valsum, "\Q")
                        Finish1 = InStr(Mid(Valsum, Start1 + 2), ";")
                        If Start1 = 0 Or Finish1 = 0 Then Exit Do
                    Loop
                End If
                '\Wと\Wの間の文字列を除外するコード(横幅要素文字の長さを変更する) \W ; 
                Start1 = InStr(Valstr, "\W")
                ' Each code block starts again from the untouched Valstr, so when several blocks
                ' match, Valsum holds only the last matching block's result. Codes still left in
                ' it are removed by the generic pass further down.
                Finish1 = InStr(Mid(Valstr, Start1 + 2), ";")
                If Start1 > 0 And Finish1 > 0 Then
                    Valsum = Left(Valstr, Start1 - 1) & Mid(Valstr, Start1 + 1 + Finish1 + 1)
                    Start1 = InStr(Valsum, "\W")
                    Finish1 = InStr(Mid(Valsum, Start1 + 2), ";")
                    Do Until Start1 = 0 Or Finish1 = 0
                        Valsum = Left(Valsum, Start1 - 1) & Mid(Valsum, Start1 + 1 + Finish1 + 1)
                        Start1 = InStr(Valsum, "\W")
                        Finish1 = InStr(Mid(Valsum, Start1 + 2), ";")
                        If Start1 = 0 Or Finish1 = 0 Then Exit Do
                    Loop
                End If

                '\Tと\Tの間の文字列を除外するコード(文字の高さを指定する) \T ;
                Start1 = InStr(Valstr, "\T")
                Finish1 = InStr(Mid(Valstr, Start1 + 2), ";")
                If Start1 > 0 And Finish1 > 0 Then
                    Valsum = Left(Valstr, Start1 - 1) & Mid(Valstr, Start1 + 1 + Finish1 + 1)
                    Start1 = InStr(Valsum, "\T")
                    Finish1 = InStr(Mid(Valsum, Start1 + 2), ";")
                    Do Until Start1 = 0 Or Finish1 = 0
                        Valsum = Left(Valsum, Start1 - 1) & Mid(Valsum, Start1 + 1 + Finish1 + 1)
                        Start1 = InStr(Valsum, "\T")
                        Finish1 = InStr(Mid(Valsum, Start1 + 2), ";")
                        If Start1 = 0 Or Finish1 = 0 Then Exit Do
                    Loop
                End If
                '\Hと\Hの間の文字列を除外するコード(文字の高さを指定する) \H ;
                Start1 = InStr(Valstr, "\H")
                Finish1 = InStr(Mid(Valstr, Start1 + 2), ";")
                If Start1 > 0 And Finish1 > 0 Then
                    Valsum = Left(Valstr, Start1 - 1) & Mid(Valstr, Start1 + 1 + Finish1 + 1)
                    Start1 = InStr(Valsum, "\H")
                    Finish1 = InStr(Mid(Valsum, Start1 + 2), ";")
                    Do Until Start1 = 0 Or Finish1 = 0
                        Valsum = Left(Valsum, Start1 - 1) & Mid(Valsum, Start1 + 1 + Finish1 + 1)
                        Start1 = InStr(Valsum, "\H")
                        Finish1 = InStr(Mid(Valsum, Start1 + 2), ";")
                        If Start1 = 0 Or Finish1 = 0 Then Exit Do
                    Loop
                End If
                '\Cと\Cの間の文字列を除外するコード(文字のR G B値を指定する) \C ;
                Start1 = InStr(Valstr, "\C")
                Finish1 = InStr(Mid(Valstr, Start1 + 2), ";")
                If Start1 > 0 And Finish1 > 0 Then
                    Valsum = Left(Valstr, Start1 - 1) & Mid(Valstr, Start1 + 1 + Finish1 + 1)
                    Start1 = InStr(Valsum, "\C")
                    Finish1 = InStr(Mid(Valsum, Start1 + 2), ";")
                    Do Until Start1 = 0 Or Finish1 = 0
                        Valsum = Left(Valsum, Start1 - 1) & Mid(Valsum, Start1 + 1 + Finish1 + 1)
                        Start1 = InStr(Valsum, "\C")
                        Finish1 = InStr(Mid(Valsum, Start1 + 2), ";")
                        If Start1 = 0 Or Finish1 = 0 Then Exit Do
                    Loop
                End If
                ' An empty Valsum means no code block matched, so the original text is used. An
                ' entry made only of one such code also leaves Valsum empty, falls back to the
                ' original here, and is emptied by the generic pass.
                If Valsum <> "" Then
                    Valsum = Valsum
                Else
                    Valsum = Valstr
                End If
                ' \P is the paragraph break; turning it into a tab sends each paragraph of an
                ' MTEXT to its own grid cell.
                Valsum = Replace(Valsum, "\P", vbTab)
                Valsum = Replace(Valsum, "\A0", "")         '\Aは文字のレイアウト設定に関連「mtextの申し送り」を参照　\A0:Bottom,\A1:Center\\A2:Top
                Valsum = Replace(Valsum, "\A1", "")         '  \Aは文字のレイアウト設定に関連するコード
                Valsum = Replace(Valsum, "\A2", "")
                Valsum = Replace(Valsum, "\S", "")          ' \Sは分数表示のコード　< 1/2,2#3,5^6, 等 >
                Valsum = Replace(Valsum, "\{", "{")
                Valsum = Replace(Valsum, "\}", "}")
                ' Runs after \{ and \} are handled, so an escaped backslash becomes "/" and is not
                ' taken as the start of a code by the generic pass below.
                Valsum = Replace(Valsum, "\\", "/")
                Valsum = Replace(Valsum, "\~", vbTab)      ' Tab
                Valsum = Replace(Valsum, "\L", "")          ' 左線
                Valsum = Replace(Valsum, "\l", "")          ' 左線終了コード
                Valsum = Replace(Valsum, "\O", "")          '上線
                Valsum = Replace(Valsum, "\o", "")          '上線終了コード
                ' %%D, %%P and %%C are the text control codes for degree, plus-minus and diameter;
                ' the \U+ escapes that follow are mapped to the symbols shown.
                Valsum = Replace(Valsum, "%%D", "°")        ' 度 Degree
                Valsum = Replace(Valsum, "%%P", "±")        '　±　Plus and minus tolerance
                Valsum = Replace(Valsum, "%%C", "φ")        '　φ　Circle diameter
                Valsum = Replace(Valsum, "\U+03C6", "φ")
                Valsum = Replace(Valsum, "\U+2220", "∠")
                Valsum = Replace(Valsum, "\U+0394", "⊿")
                Valsum = Replace(Valsum, "\U+0278", "φ")
                Valsum = Replace(Valsum, "\U+2261", "≡")
                Valsum = Replace(Valsum, "\U+2126", "Ω")
                Valsum = Replace(Valsum, "\U+03A9", "Ω")
                Valsum = Replace(Valsum, "\U+2260", "≠")
                Valsum = Replace(Valsum, "\U+00B2", "^2")
                Valsum = Replace(Valsum, "\U+00B3", "^3")
                Valsum = Replace(Valsum, "\U+03C0", "π")
                Valsum = Replace(Valsum, "\U+03BC", "μ")
                Valsum = Replace(Valsum, "\U+03B8", "θ")
                '\と；の2文字で構成されるフォント及び；が付いているコード
                Start1 = InStr(Valsum, "\")
                ' Generic pass for any other code ending in ";", such as a font change, cutting
                ' from a backslash through the next ";". Example: "\fArial|b0;AB" gives Start1 = 1
                ' and Finish1 = 10, and Mid from 12 leaves "AB". A backslash with no later ";"
                ' stops the pass.
                Finish1 = InStr(Mid(Valsum, Start1 + 1), ";")
                If Start1 > 0 And Finish1 > 0 Then
                    Valsum = Left(Valsum, Start1 - 1) & Mid(Valsum, Start1 + Finish1 + 1)
                    Start1 = InStr(Valsum, "\")
                    Finish1 = InStr(Mid(Valsum, Start1 + 1), ";")
                    Do Until Start1 = 0 Or Finish1 = 0
                        Valsum = Left(Valsum, Start1 - 1) & Mid(Valsum, Start1 + Finish1 + 1)
                        Start1 = InStr(Valsum, "\")
                        Finish1 = InStr(Mid(Valsum, Start1 + 1), ";")
                        If Start1 = 0 Or Finish1 = 0 Then Exit Do
                    Loop
                End If
                ' Stray semicolons left after the cuts are dropped.
                Valsum = Replace(Valsum, ";", "")
                If Valsum <> "" Then
                    Lst_DataList(Row1) = Valsum
                Else
                    Lst_DataList(Row1) = ""
                End If
            Next Row1
        End With

        Exit Sub
Err42:
        Beep()
        Err42 = MsgBox("書式コード除去中にエラーが発生しました、書式コードには制限があります「ヘルプ」で確認してください。データの取得を中断します。" & vbCr &
                  "ご迷惑をおかけして申し訳ございません。エラー「42」", MsgBoxStyle.Question, "エラーが発生しました")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Shared by the Ext_measu_ and Ext_AREA_ routines. It splits the LIST text on TargetName and,
    ''' from each part after the first, takes the text after the first SplitName1 and before the
    ''' first SplitName2 after it. That text is trimmed, and passed through Val if it has no comma
    ''' and is not numeric. If SplitName2 is absent, the piece runs to the end of the part. A part
    ''' with no SplitName1 raises an index error, which the caller's handler reports.
    ''' </summary>
    Private Sub SpLengText(TargetName As String, SplitName1 As String, SplitName2 As String, Rep As Integer, FndName As String, RepName As String)
        Dim Cols As Long
        Dim Txt_Buf As String
        Dim List_Txt() As String

        ' 確認を取る
        Txt_Buf = Form_main.Txt_clip.Text
        ' Only for ポリライン is the half-width spelling normalised, so both spellings split alike.
        If TargetName = "ポリライン" Then Txt_Buf = Replace(Txt_Buf, "ﾎﾟﾘﾗｲﾝ", "ポリライン")
        ' With Rep = 1, every FndName is replaced by RepName before splitting. Ext_measu_Poly and
        ' Ext_measu_3DPoly use this to read a 円周 or 周長 value as if it were labelled 長さ.
        If Rep = 1 Then Txt_Buf = Replace(Txt_Buf, FndName, RepName)
        ' If TargetName is absent from the text, nothing is added.
        If InStr(Txt_Buf, TargetName) <= 0 Then Exit Sub
        '長さの取り出し
        List_Txt = Split(Txt_Buf, TargetName)
        Dim StrLeng As String
        For Cols = 1 To List_Txt.Length - 1 Step 1
            ' Part 0 is the text before the first TargetName and is skipped by starting at 1.
            StrLeng = Trim(Split(Split(List_Txt(Cols), SplitName1)(1), SplitName2)(0))
            If InStr(StrLeng, ",") = 0 And Not IsNumeric(StrLeng) Then StrLeng = Val(StrLeng)
            Lst_DataList.Add(StrLeng)
        Next
    End Sub

    ''' <summary>
    ''' Shared by the Ext_UCS_ point routines. For each part after TargetName, it takes the text
    ''' after the first SplitName1, then the piece between the first and second SplitName2. That
    ''' piece has X, Y and Z removed and is split on "=", so x, y and z sit at indexes 1 to 3. The
    ''' three values, joined by the chosen separator, are added as one row.
    ''' </summary>
    Private Sub SpUCS_XYZ(TargetName As String, SplitName1 As String, SplitName2 As String)
        Dim Cblank As String
        If Form_main.Chk_Ext_ketu.CheckState = CheckState.Unchecked Then Cblank = vbTab Else Cblank = ","
        Dim Cols As Long
        Dim ArrBuf(), BufList() As String
        Dim List_Txt As String
        Dim List_base As Long

        List_Txt = Form_main.Txt_clip.Text
        If InStr(List_Txt, TargetName) <= 0 Then Exit Sub
        ArrBuf = Split(List_Txt, TargetName)

        Dim XYZBuf, LeNam As String
        For Cols = 1 To ArrBuf.Length - 1 Step 1
            BufList = Split(Replace(Replace(Replace(Split(Split(ArrBuf(Cols), SplitName1)(1), SplitName2)(1), "X", ""), "Y", ""), "Z", ""), "=")
            ' z runs to the first space in index 3. With no space, Left gets -1 and raises an
            ' error; so does a part lacking SplitName1 or SplitName2. The caller's handler reports
            ' either case.
            LeNam = LTrim(BufList(3))
            List_base = InStr(LeNam, " ")
            XYZBuf = Trim(Left(LeNam, List_base - 1))
            If InStr(XYZBuf, ",") = 0 And Not IsNumeric(XYZBuf) Then XYZBuf = Val(XYZBuf)
            ' No trailing tab is added, so each row fills exactly three cells with tabs, or one
            ' cell with commas.
            Lst_DataList.Add(Trim(BufList(1)) & Cblank & Trim(BufList(2)) & Cblank & XYZBuf)
        Next Cols
    End Sub

End Module
