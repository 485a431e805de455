''' <summary>
''' Finds AutoCAD's text window and reads text from its child windows through Win32 calls.
''' GetCommand and GetTextHist each set mainClass and then call GetAllWindows. GetAllWindows
''' enumerates top-level windows, keeps the first whose caption starts with TextWindname, and then
''' enumerates that window's children. The child callback uses mainClass to decide whether to store
''' the command line in CommandText and CmdHist or the history in TextHist. All results and counters
''' live in module fields, which each run resets before it starts.
''' </summary>
Module GetAuto
    Public CommandText As String
    Public SendText As String
    Public CmdHist As String
    Public Textcmd As String
    Public TextHist As String
    Public claNo As Long
    Public drwNo As Long
    Public txtwNo As Long


    Public TextCaption As String = "AutoCAD テキスト ウィンドウ"
    Public TextLTCaption As String = "AutoCAD LT テキスト ウィンドウ"
    Public TextCaptionOL As String = "AutoCAD ﾃｷｽﾄ ｳｨﾝﾄﾞｳ"
    Public TextLTCaptionOL As String = "AutoCAD LT ﾃｷｽﾄ ｳｨﾝﾄﾞｳ"


    Public GetmainClass As String
    Public GetTextClass As String

    Public TextWindname As String
    Public TextWindLen As String

    Private Declare Function EnumWindows _
     Lib "user32.dll" _
      (ByVal lpEnumFunc As D_EnumWindowsProc, _
      ByVal lParam As Integer) As Integer

    Private Declare Function EnumChildWindows _
      Lib "user32.dll" _
      (ByVal hwndParent As Integer, _
      ByVal lpEnumFunc As D_EnumChildWindowsProc, _
      ByVal lParam As Integer) As Integer

    Private Declare Function GetClassName _
     Lib "user32.dll" _
     Alias "GetClassNameA" _
     (ByVal hWnd As Integer, _
     ByVal lpClassName As Byte(), _
     ByVal nMaxCount As Integer) As Integer

    Private Declare Function SendMessage _
     Lib "user32.dll" _
     Alias "SendMessageA" _
     (ByVal hWnd As Integer, ByVal wMsg As Integer, _
     ByVal wParam As Integer, ByVal lParam As Byte()) As Integer


    Private Const WM_GETTEXT As Integer = &HD
    Private colWindows As New Collection
    Private mainClass As String
    Private childNo As Integer
    Private marinNo As Integer

    ''' <summary>
    ''' Clearing the counters and the collection first keeps results from an earlier call out.
    ''' EnumWindows finishes before any child enumeration starts. This order matters because
    ''' EnumWindowsProc sets GetTextClass, which the child callback compares against.
    ''' </summary>
    Public Function GetAllWindows() As Collection
        On Error Resume Next
        claNo = 0
        drwNo = 0
        txtwNo = 0
        childNo = 0
        marinNo = 0

        colWindows = New Collection

        With colWindows

            EnumWindows(AddressOf EnumWindowsProc, 0)
            For Ret As Long = 1 To colWindows.Count

                ' Each entry is a 1-based Collection whose first item is the array {hWnd, class,
                ' caption}, so Item(1)(0) is the window handle.
                EnumChildWindows(colWindows(Ret).Item(1)(0), AddressOf EnumChildWindowsProc, Ret)
            Next
            Return colWindows
        End With

    End Function

    ''' <summary>
    ''' Returning 0 stops EnumWindows, so at most one window is collected: the first whose caption
    ''' prefix matches. Returning 1 keeps the enumeration going.
    ''' </summary>
    Public Function EnumWindowsProc( _
       ByVal hWnd As Integer, _
       ByVal lParam As Integer) As Integer
        On Error Resume Next

        Dim buffer1 As Byte() = New Byte(255) {}
        ' WM_GETTEXT is told the buffer holds 30000 bytes, but the array holds 30001. Its last
        ' byte is never written, so StripNulls always finds a null.
        Dim txt1 As Byte() = New Byte(30000) {}
        GetClassName(hWnd, buffer1, 255)

        Dim strClass As String
        strClass = StripNulls(buffer1)

        SendMessage(hWnd, WM_GETTEXT, 30000, txt1)
        Dim strTxt1 As String
        strTxt1 = StripNulls(txt1)

        ' A caption equal to acad_Tool.Acad.mainTitle records that window's class in GetmainClass,
        ' whether or not enumeration stops at this window.
        If acad_Tool.Acad.mainTitle = strTxt1 Then
            GetmainClass = strClass
        End If

        If Left(strTxt1, TextWindLen) = TextWindname Then

            GetTextClass = strClass
            txtwNo += 1
            claNo += 1
            colWindows.Add(New Collection From {New Object() {hWnd, strClass, strTxt1}})
            Return 0
        Else
            Return 1
        End If

    End Function

    Public Function EnumChildWindowsProc( _
       ByVal hWnd As Integer, _
       ByVal lParam As Integer) As Integer
        On Error Resume Next

        Dim buf As Byte() = New Byte(255) {}
        Dim buftxt As Byte() = New Byte(30000) {}

        GetClassName(hWnd, buf, 255)
        Dim strClass As String
        strClass = StripNulls(buf)

        SendMessage(hWnd, WM_GETTEXT, 30000, buftxt)
        Dim strTxt1 As String
        strTxt1 = StripNulls(buftxt)

        ' childNo numbers children in enumeration order. marinNo remembers the child whose class
        ' matches the text window and whose text is "Marin". The wanted text is read at a fixed
        ' offset after it: one for the command line, two for the history. This only works while
        ' the child order stays fixed.
        childNo += 1
        Select Case mainClass

            Case "Afx:00400000:8:00010011"
                If strClass = GetTextClass And strTxt1 = "Marin" Then marinNo = childNo
                If (marinNo > 0) And (childNo = (marinNo + 1)) Then
                    CommandText = strTxt1
                    CmdHist = strTxt1

                End If

            Case "Afx:00400000:b:00010011"

                If strClass = GetTextClass And strTxt1 = "Marin" Then marinNo = childNo
                If (marinNo > 0) And (childNo = (marinNo + 2)) Then
                    TextHist = strTxt1
                End If

        End Select

        ' Always returns 1, so every child of the collected window is visited.
        Return 1

    End Function

    ''' <summary>
    ''' Decodes the whole buffer as Shift-JIS and cuts it at the first null. InStr is 1-based and
    ''' Substring is 0-based. For "ab" followed by a null, InStr gives 3 and Substring(0, 2) keeps
    ''' "ab".
    ''' </summary>
    Private Function StripNulls(ByVal bytOrg() As Byte) As String
        On Error Resume Next
        Dim encod As System.Text.Encoding = System.Text.Encoding.GetEncoding("SHIFT-JIS")
        Dim strTmp As String

        strTmp = encod.GetString(bytOrg)

        If InStr(strTmp, vbNullChar) > 0 Then

            strTmp = strTmp.Substring(0, InStr(strTmp, vbNullChar) - 1)

        End If
        Return strTmp

    End Function

    Private Delegate Function D_EnumChildWindowsProc( _
     ByVal hWnd As Integer, _
     ByVal lParam As Integer) As Integer
    Private Delegate Function D_EnumWindowsProc( _
    ByVal hWnd As Integer, _
    ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' mainClass must be set before GetAllWindows because it picks the branch in
    ''' EnumChildWindowsProc. This one fills CommandText and CmdHist.
    ''' </summary>
    Sub GetCommand()

        mainClass = "Afx:00400000:8:00010011"
        GetAllWindows()

    End Sub
    ''' <summary>
    ''' Runs the same enumeration, but selects the branch that stores the child two places after the
    ''' marker in TextHist.
    ''' </summary>
    Sub GetTextHist()

        mainClass = "Afx:00400000:b:00010011"
        GetAllWindows()

    End Sub
End Module
