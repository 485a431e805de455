' Enforces a 15-day trial on the main form by keeping a registration marker and an encrypted trial
' start date under one per-user registry key. pass_Siyo drives the flow: regGetM sets regTyp when
' the stored marker equals keyatai, otherwise regGetDay reads and decrypts the start date, and
' regSetDay records today on first run. The remaining days then decide which buttons and menus on
' Form_main stay enabled. EncryptString and DecryptString both derive their key and IV through
' GenerateKeyFromPassword, so the same password gives matching transforms in both directions. The
' module flags are only ever set to 1, never reset.
Imports Microsoft.Win32

Module File
    ''' <summary>
    ''' Becomes 1 once the registration marker is found and stays 0 otherwise.
    ''' </summary>
    Public regTyp As Integer
    Private regDayTyp As Integer
    Public regDayname As String
    Public keyname As String = "KQS1"
    Public keyatai As String = "aij1c36hx51"
    Public keyday As String = "dxtqbh"

    ''' <summary>
    ''' Leaves regTyp untouched when the key or value is missing, because GetValue then returns the
    ''' fallback "non", which differs from keyatai.
    ''' </summary>
    Sub regGetM()
        Dim reg_Key As RegistryKey, reg_Val As String
        reg_Key = Registry.CurrentUser.OpenSubKey("Software\nan\sogo", False)
        If reg_Key Is Nothing Then
            'キーがない場合終了
            Exit Sub
        End If

        reg_Val = CType(reg_Key.GetValue(keyname, "non"), String)
        If reg_Val = keyatai Then
            'レジストリがある場合
            regTyp = 1
        End If

        reg_Key.Close()
    End Sub

    ''' <summary>
    ''' CreateSubKey opens the key or creates it if absent, so this works on a first run too.
    ''' </summary>
    Sub regSetM()
        Dim reg_Key As RegistryKey
        reg_Key = Registry.CurrentUser.CreateSubKey("Software\nan\sogo")
        reg_Key.SetValue(keyname, keyatai)
        reg_Key.Close()
    End Sub

    Public Sub regGetDay()
        Dim reg_Key As RegistryKey  'レジストリキーを扱うオブジェクト
        reg_Key = Registry.CurrentUser.OpenSubKey("Software\nan\sogo", False)
        If reg_Key Is Nothing Then
            'キーがない場合終了
            Exit Sub
        End If

        Dim psss As String
        ' "non" serves as the missing-value sentinel, so any other stored value is treated as an
        ' encrypted start date.
        psss = CType(reg_Key.GetValue(keyday, "non"), String)
        If psss <> "non" Then
            'レジストリがある場合
            regDayTyp = 1
            ' The integer 1104 is implicitly converted to the string "1104", the same password
            ' regSetDay uses, so the derived key matches.
            regDayname = DecryptString(psss, 1104)
        End If

        reg_Key.Close() 'キーを閉じる
    End Sub
    Public Sub regSetDay()
        Dim tday As Date = Date.Today
        Dim reg_Key As RegistryKey
        reg_Key = Registry.CurrentUser.CreateSubKey("Software\nan\sogo")
        Dim psss As String
        ' The date is written as text in the current culture's format, then encrypted and
        ' Base64-encoded; regGetDay reads it back and Date.Parse turns it into a date again.
        psss = EncryptString(tday.ToString, 1104)
        reg_Key.SetValue(keyday, psss)
        reg_Key.Close()
    End Sub

    Public Sub pass_Siyo()
        regGetM() '//レジストリ値取得
        ' Only unregistered users reach the trial check; a registered user just gets the
        ' product-information label.
        If regTyp <> 1 Then
            regGetDay()

            Dim tal_day As Integer = 15
            ' No start date is stored yet, so today is recorded and the full trial length is
            ' reported.
            If regDayTyp <> 1 Then
                regSetDay()
                MessageBox.Show("「Extract」を使用いただきありがとうございます。" & vbCr & vbCr & " 試用版として起動します。試用期間は「" & tal_day & "」日間です。", "製品情報")
                Form_main.Cmd_Part.Text = "試用版解除"
                Form_main.ToolTip1.SetToolTip(Form_main.Cmd_Part, "試用期間はあと「" & tal_day & "」日間です。製品登録をしてください。")
            Else
                Dim tday As Date = Date.Today
                Dim tday_reg As Date = Date.Parse(regDayname)
                Dim tday_reg_add As Date = tday_reg.AddDays(tal_day)
                Dim dateNow As Date = Date.Parse(tday)
                Dim date_d90 As Date = Date.Parse(tday_reg_add)
                ' Example: a start date 10 days ago gives an end date 5 days ahead, so span.Days
                ' is 5.
                Dim span As System.TimeSpan = date_d90.Subtract(dateNow)
                Dim dayspan As Integer = span.Days

                ' On day 15 the end date equals today, which is not greater, so the trial counts
                ' as expired.
                If tday_reg_add > tday Then
                    MessageBox.Show("試用版として起動します。試用期間はあと「" & dayspan & "」日間です。", "製品情報")
                    Form_main.Cmd_Part.Text = "試用版解除"
                    Form_main.ToolTip1.SetToolTip(Form_main.Cmd_Part, "試用期間はあと「" & dayspan & "」日間です。製品登録をしてください。")
                Else
                    MessageBox.Show("試用期間「" & tal_day & "」日を過ぎています。パスワードを入手してください。", "警告", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    With Form_main
                        .Cmd_Ext_Acad.Enabled = False
                        .Cmd_Ext_Calc.Enabled = False
                        .mnuData_select.Enabled = False
                        .mnuData_Calc.Enabled = False
                        .mnuEdit_SUM.Enabled = False
                        .Cmd_Part.Text = "製品登録"
                        .ToolTip1.SetToolTip(.Cmd_Part, "製品登録をして制限を解除してください。")
                    End With
                End If
            End If
        Else
            Form_main.Cmd_Part.Text = "製品情報"
            Form_main.ToolTip1.SetToolTip(Form_main.Cmd_Part, "バージョンなど製品情報を表示します。")
        End If
    End Sub

    ''' <summary>
    ''' UTF-8 bytes go through RijndaelManaged with its default mode and padding, and the ciphertext
    ''' is returned as Base64 so it can be stored as a registry string.
    ''' </summary>
    Function EncryptString(ByVal sourceString As String, ByVal password As String) As String
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged()
        '共有鍵を作成
        Dim byteKey As Byte()
        Dim byteIV As Byte()
        GenerateKeyFromPassword(password, rijndael.KeySize, byteKey,
            rijndael.BlockSize, byteIV)
        rijndael.Key = byteKey
        rijndael.IV = byteIV
        '文字列をバイト型配列に変換する
        Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sourceString)
        '対称暗号化オブジェクトの作成
        Dim encryptor As System.Security.Cryptography.ICryptoTransform =
            rijndael.CreateEncryptor()
        '文字列を暗号化する
        Dim decBytes As Byte() =
            encryptor.TransformFinalBlock(strBytes, 0, strBytes.Length)
        '閉じる
        encryptor.Dispose()
        'Base64文字列に変換
        Return System.Convert.ToBase64String(decBytes)
    End Function

    ''' <summary>
    ''' Reverses EncryptString; FromBase64String or TransformFinalBlock throw when the input is not
    ''' Base64 or was encrypted with a different password.
    ''' </summary>
    Function DecryptString(ByVal sourceString As String, ByVal password As String) As String
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged()
        '共有鍵を作成
        Dim byteKey As Byte()
        Dim byteIV As Byte()
        GenerateKeyFromPassword(password, rijndael.KeySize, byteKey,
            rijndael.BlockSize, byteIV)
        rijndael.Key = byteKey
        rijndael.IV = byteIV
        'Base64文字列をバイト型配列に変換する
        Dim decBytes As Byte() =
            System.Convert.FromBase64String(sourceString)
        '対称暗号化オブジェクトの作成
        Dim decryptor As System.Security.Cryptography.ICryptoTransform =
            rijndael.CreateDecryptor()
        '文字列を復号化する
        Dim strBytes As Byte() =
            decryptor.TransformFinalBlock(decBytes, 0, decBytes.Length)
        '閉じる
        decryptor.Dispose()
        'バイト型配列を文字列に戻して返す
        Return System.Text.Encoding.UTF8.GetString(strBytes)
    End Function

    ''' <summary>
    ''' PBKDF2 with a fixed salt and 1000 iterations makes the output depend only on the password.
    ''' Successive GetBytes calls continue one stream, so the IV is the bytes that follow the key
    ''' (32 and 16 bytes for the default sizes of 256 and 128 bits).
    ''' </summary>
    Private Sub GenerateKeyFromPassword(ByVal password As String, ByVal keySize As Integer, ByRef key As Byte(), ByVal blockSize As Integer, ByRef iv As Byte())
        'パスワードから共有鍵と初期化ベクタを作成する
        'saltを決める
        Dim salt As Byte() =
            System.Text.Encoding.UTF8.GetBytes("saltは必ず8バイト以上")
        'Rfc2898DeriveBytesオブジェクトを作成する
        Dim deriveBytes As New System.Security.Cryptography.Rfc2898DeriveBytes(password, salt)
        '反復処理回数を指定する
        deriveBytes.IterationCount = 1000
        '共有鍵を作成する
        key = deriveBytes.GetBytes(keySize \ 8)
        '初期化ベクタを作成する
        iv = deriveBytes.GetBytes(blockSize \ 8)
    End Sub
End Module
