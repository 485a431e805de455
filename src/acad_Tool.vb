''' <summary>
''' Reaches the running AutoCAD through its automation object, late bound, and keeps what it
''' found in Acad. GetAuto reads AutoCAD's command line and text window through the caption set
''' here.
''' </summary>
Module acad_Tool

    Public Structure AcadInfo
        Public procName As String
        Public dwgName As String
        Public mainTitle As String
        Public proId As Integer
    End Structure

    Public Acad As AcadInfo
    ''' <summary>
    ''' 1 when the last pick selected something, else 0.
    ''' </summary>
    Public GetSelect As Integer
    ''' <summary>
    ''' 1 once DXFout_S has written MK_Autofile.dxf, else 0.
    ''' </summary>
    Public GetDXF As Integer

    Private AcadApp As Object

    Private Declare Function GetWindowThreadProcessId _
     Lib "user32.dll" _
     (ByVal hWnd As Integer, _
     ByRef lpdwProcessId As Integer) As Integer

    '▼AutoCADの起動と図面の確認
    Sub com_Acad()
        Acad = New AcadInfo With {.procName = "", .dwgName = "", .mainTitle = ""}
        On Error GoTo NotRun

        AcadApp = CreateObject("AutoCAD.Application")
        GetWindowThreadProcessId(AcadApp.HWND, Acad.proId)
        Acad.mainTitle = AcadApp.Caption
        ' No open drawing leaves dwgName empty.
        If AcadApp.Documents.Count > 0 Then Acad.dwgName = AcadApp.ActiveDocument.Name

        ' GetAuto finds the text window by this caption prefix.
        TextWindname = TextCaption
        TextWindLen = Len(TextCaption)
        Acad.procName = Process.GetProcessById(Acad.proId).ProcessName
        Exit Sub
NotRun:
        Acad.procName = ""
    End Sub

    '▼コマンドラインへの送信(最後にEnter)
    Sub send_Com(ByVal ComText As String)
        AcadApp.ActiveDocument.SendCommand(ComText & vbCr)
    End Sub

    '▼Escで応答待ちを終了する
    Sub send_Esc()
        AcadApp.ActiveDocument.SendCommand(Chr(27))
    End Sub

    '▼コマンド待ちなら1
    Function CommandWaited() As Integer
        CommandText = ""
        GetCommand()
        Dim Prompt As String = Trim(CommandText)
        If Prompt.EndsWith("コマンド:") Or Prompt.EndsWith("Command:") Then Return 1
        Return 0
    End Function

    '▼図形を選択(複数) 選択したものは前回の選択セット「P」になる
    Sub SelectWaited()
        PickObjects(False)
    End Sub

    '▼図形を選択(1つ)
    Sub SelectSingleWaited()
        PickObjects(True)
    End Sub

    Private Sub PickObjects(ByVal OnlyOne As Boolean)
        GetSelect = 0
        On Error Resume Next
        Dim SSet As Object = AcadApp.ActiveDocument.SelectionSets.Add("EXTRACT")
        If OnlyOne Then
            SSet.SelectAtPoint(AcadApp.ActiveDocument.Utility.GetPoint(, "図形を選択:"))
        Else
            SSet.SelectOnScreen()
        End If
        If SSet.Count > 0 Then GetSelect = 1
        SSet.Delete()
    End Sub

    '▼選択した図形をDXFOUTでMK_Autofile.dxfに書き出す
    Sub DXFout_S(ByVal DxfVer As String, ByVal Objects As Boolean, ByVal Precision As Integer)
        ' The same file that Obj_Listup reads.
        Dim DxfPath As String = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\MK_Autofile.dxf"
        Dim DxfText As String
        GetDXF = 0

        If CommandWaited() <> 1 Then
            MsgBox("コマンド実行中ではありませんか？ ", MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "コマンド実行確認")
            Exit Sub
        End If
        DxfText = "DXFOUT" & vbCr & DxfPath & vbCr & "V" & vbCr & DxfVer & vbCr
        If Objects Then
            SelectWaited()
            If GetSelect = 0 Then
                Beep()
                MsgBox("オブジェクトが選択してありません？ ", MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "選択の確認")
                Exit Sub
            End If
            DxfText = DxfText & "O" & vbCr & "P" & vbCr & vbCr
        End If

        ' An older file is replaced, and the name is typed on the command line, not in a dialog.
        If System.IO.File.Exists(DxfPath) Then Kill(DxfPath)
        send_Com("FILEDIA" & vbCr & "0")
        send_Com(DxfText & Precision)
        send_Com("FILEDIA" & vbCr & "1")
        If System.IO.File.Exists(DxfPath) Then GetDXF = 1
    End Sub

End Module
