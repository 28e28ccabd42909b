Imports System.Net
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Net.NetworkInformation

Public Class FormInit
    Private Declare Function timeGetTime Lib "winmm.dll" () As Integer
    ''' <summary>
    ''' Win32 MB_TOPMOST flag, added to the MsgBox style of every dialog in this form so the boxes
    ''' appear above other windows.
    ''' </summary>
    Const MB_TOPMOST As Integer = &H40000

    '-------------------------------------------------------------------------------
    '   Load
    '-------------------------------------------------------------------------------
    Private formmainp As FormMain
    ''' <summary>
    ''' This field and the three below are filled by BtnRegist_Click and read again by
    ''' WebBrowserPut_DocumentCompleted, so a transfer request resends the same key and PC details
    ''' as the original registration.
    ''' </summary>
    Private MachneName As String = ""
    Private username As String = ""
    Private volumeserialnumber As String = ""
    Private LicenseKey As String = ""
    ''' <summary>
    ''' Only checks that a network connection exists; when none is found it shows a message and
    ''' returns, leaving the form open. Any runtime error in this handler jumps to ERR1, which kills
    ''' the current process.
    ''' </summary>
    Private Sub FormInit_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        On Error GoTo ERR1

        Dim netOk As Boolean = NetworkInterface.GetIsNetworkAvailable()
        If netOk = False Then

            MsgBox("ネットワークに接続されていません。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
            Exit Sub

        End If

        Exit Sub
ERR1:
        'エラー処理
        Dim p As Process = Process.GetCurrentProcess
        p.Kill()
        p.Close()
        p.Dispose()
        End

    End Sub


    '-------------------------------------------------------------------------------
    '    前提：  処理中断をする
    '        から、それを要求
    '    結果：  処理中断するか否か
    '    備考：  なし
    '-------------------------------------------------------------------------------
    Private Sub FormInit_FormClosing(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Every close attempt asks for confirmation. Yes terminates the process directly, and No
        ' cancels the close. An error while asking also ends the process, so the form never closes
        ' half-way.
        On Error GoTo ERR1

        ' 終了確認を常に表示する。
        Dim result As Integer
        ' TopMost is set only while the dialog is up, so the form and its question stay above
        ' other windows, and then it is cleared again.
        TopMost = True
        result = MsgBox("終了しても良いですか？", MsgBoxStyle.YesNo + MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
        TopMost = False
        '  キャンセルがクリックされたら、終了処理をキャンセルする。
        If result = vbYes Then
            Dim p As Process = Process.GetCurrentProcess
            p.Kill()
            p.Close()
            p.Dispose()
            End
        Else
            e.Cancel = True
        End If
        Exit Sub
ERR1:
        Dim p1 As Process = Process.GetCurrentProcess
        p1.Kill()
        p1.Close()
        p1.Dispose()
        End
    End Sub

    '-------------------------------------------------------------------------------
    '   登録開始
    '-------------------------------------------------------------------------------
    Private Sub BtnRegist_Click(sender As Object, e As EventArgs) Handles BtnRegist.Click

        ' Any exception not handled by the checks below, for example a failing WMI disk query,
        ' lands in the outer Catch, which highlights the key box and asks for re-entry.
        Try

            ' The wait cursor is reset on each validation failure and by the completion handlers
            ' once the server page has loaded.
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor


            ' Stores the FormMain default instance so the completion handlers can set its resta
            ' flag before restarting. It must be assigned here before either handler runs.
            formmainp = FormMain

            Dim LicenseKeyIV As String = ""
            Dim strDelivery As String = ""

            'ライセンスキーを分解
            'ライセンスキーを入力
            '***3-3donglekey***7-15PWWR-YNE9V-ZW8KQ01
            LicenseKey = TxBLicense.Text
            ' Only keys of exactly 28 characters are accepted. Any other length, including an
            ' empty box, is rejected with message (1).
            Select Case LicenseKey.Length
                Case 28         '3-3donglekey***7-15PWWR-YNE9V-ZW8KQ01
                    ' Characters 3 to 24 (22 characters) plus "==" make a 24-character Base64
                    ' string, which decodes to 16 bytes, exactly one AES block of ciphertext.
                    LicenseKeyIV = LicenseKey.Substring(3, 22) & "=="
                    ' The password is the first 3 and the last 3 characters. For
                    ' "ABCxxxxxxxxxxxxxxxxxxxxxxDEF" it is "ABCDEF".
                    strDelivery = LicenseKey.Substring(0, 3) & LicenseKey.Substring(25, 3)
                Case Else
                    Dim resq As Integer = MsgBox("ライセンスキーが正しくありません。(1)", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                    TxBLicense.Focus()
                    TxBLicense.BackColor = Color.DarkSlateGray
                    TxBLicense.ForeColor = Color.White
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    Exit Sub
            End Select
            ' Each passed check resets the box to normal colours, so highlighting from an earlier
            ' failed attempt is cleared.
            TxBLicense.BackColor = Color.White
            TxBLicense.ForeColor = Color.Black


            '解読
            Dim DeviceCode As String = ""
            ' Invalid Base64 or a padding error during decryption throws here and gives message
            ' (2). A key that decrypts but yields the wrong text gives message (3) instead.
            Try
                DeviceCode = DecryptString(LicenseKeyIV, strDelivery)
            Catch ex As Exception
                Dim resq As Integer = MsgBox("ライセンスキーが正しくありません。(2)", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                TxBLicense.Focus()
                TxBLicense.BackColor = Color.DarkSlateGray
                TxBLicense.ForeColor = Color.White
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Exit Sub
            End Try
            TxBLicense.BackColor = Color.White
            TxBLicense.ForeColor = Color.Black
            ' The decrypted text must equal the fixed product code exactly; any other plaintext
            ' means the key was not issued for this product.
            If DeviceCode <> "VoiceNewStd3" Then
                Dim resq As Integer = MsgBox("ライセンスキーが正しくありません。(3)", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                TxBLicense.Focus()
                TxBLicense.BackColor = Color.DarkSlateGray
                TxBLicense.ForeColor = Color.White
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Exit Sub
            End If
            TxBLicense.BackColor = Color.White
            TxBLicense.ForeColor = Color.Black

            'ライセンスキーは問題なし
            'メールアドレスチェック
            Dim Mailaddress1 = TextBMailAdress1.Text
            ' Both address fields are validated separately before being compared, so the user is
            ' told which field is malformed before being told they differ.
            If IsValidMailAddress(Mailaddress1) = False Then
                MsgBox("メールアドレスが正しく入力されていません。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                TextBMailAdress1.Focus()
                TextBMailAdress1.BackColor = Color.DarkSlateGray
                TextBMailAdress1.ForeColor = Color.White
                Exit Sub
            End If
            TextBMailAdress1.BackColor = Color.White
            TextBMailAdress1.ForeColor = Color.Black

            Dim Mailaddress2 = TextBMailAdress2.Text
            If IsValidMailAddress(Mailaddress2) = False Then
                MsgBox("（再入力）メールアドレスが正しく入力されていません。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                TextBMailAdress2.Focus()
                TextBMailAdress2.BackColor = Color.DarkSlateGray
                TextBMailAdress2.ForeColor = Color.White
                Exit Sub
            End If
            TextBMailAdress2.BackColor = Color.White
            TextBMailAdress2.ForeColor = Color.Black

            'メールアドレス比較
            If Mailaddress1 <> Mailaddress2 Then
                MsgBox("メールアドレスが一致しません。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                TextBMailAdress2.Focus()
                TextBMailAdress2.BackColor = Color.DarkSlateGray
                TextBMailAdress2.ForeColor = Color.White
                Exit Sub
            End If
            TextBMailAdress2.BackColor = Color.White
            TextBMailAdress2.ForeColor = Color.Black

            '登録を開始する
            'パソコン情報取得
            'pcの名前
            MachneName = Environment.MachineName
            'UserName
            username = Environment.UserName
            ' Reads the volume serial number of drive C: through WMI. It is one of the machine
            ' identifiers sent with the key, along with the machine name and user name.
            Dim disk As New System.Management.ManagementObject("Win32_LogicalDisk=""C:""")
            ' CStr turns a missing (Nothing) property value into an empty string rather than
            ' throwing.
            volumeserialnumber = CStr(disk.Properties("VolumeSerialNumber").Value)
            disk.Dispose()

            'SQLサーバーにPUTする
            Dim sendString As String = "?Li=" & Uri.EscapeDataString(LicenseKey) & "&Ma=" & Uri.EscapeDataString(MachneName) _
                 & "&Us=" & Uri.EscapeDataString(username) & "&Vo=" & Uri.EscapeDataString(volumeserialnumber) _
                 & "&Ad=" & Uri.EscapeDataString(Mailaddress1) _
                 & "&Nver=1"
            ' Each value is escaped with EscapeDataString so characters such as & or = in names or
            ' addresses cannot break the query. Navigating the WebBrowser control sends the
            ' request, and the reply is handled in WebBrowserPut_DocumentCompleted.
            WebBrowserPut.Url = New Uri("https://license.example/VoiceRep3/License/LicensePut.aspx" & sendString)

        Catch ex As Exception
            TxBLicense.BackColor = Color.DarkSlateGray
            TxBLicense.ForeColor = Color.White
            MsgBox("もう一度入力し直してください。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Reads the server's result from the InnerText of the page element LblMsg. SQLPUTNG1 means a
    ''' bad key (4), DUPPUTNG means already registered, PUTOK means success, and SQLPUTNG2 or any
    ''' other text asks for re-entry. A missing element raises an error that goes to ERR1.
    ''' </summary>
    Private Sub WebBrowserPut_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowserPut.DocumentCompleted
        On Error GoTo ERR1
        System.Windows.Forms.Cursor.Current = Cursors.Default

        ' The address is read from the text box again when the reply arrives, not taken from the
        ' value validated in BtnRegist_Click.
        Dim MailAdress1 As String = TextBMailAdress1.Text
        Dim MsgText As String = WebBrowserPut.Document.GetElementById("LblMsg").InnerText
        If MsgText = "SQLPUTNG1" Then
            TxBLicense.BackColor = Color.DarkSlateGray
            TxBLicense.ForeColor = Color.White
            Dim resqr As Integer = MsgBox("ライセンスキーが正しくありません。(4)", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
            WebBrowserPut.Stop()
        Else
            If MsgText = "DUPPUTNG" Then
                Dim rest As Integer = MsgBox("このライセンスキーは、既に登録されています。" & vbNewLine _
                                               & "複数のパソコンにインストールできません。" & vbNewLine _
                                               & "ライセンスをこのパソコンに移動するには、" & vbNewLine _
                                               & "ライセンスの移行を行ってください。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                TopMost = True
                ' The second dialog asks whether to move the license. Only Yes sends the transfer
                ' request, and No highlights the key box instead.
                Dim rESq As Integer = MsgBox("このパソコンに、ライセンスを移行しますか？" & vbNewLine _
                                             & "移行すると、このライセンスキーでご利用中のパソコンは利用できなくなります。" & vbNewLine _
                                             & "移行回数は5回までです。5回を超えるとライセンスキーは無効になります。", MsgBoxStyle.YesNo + MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                TopMost = False
                If rESq = vbYes Then
                    'SQLサーバーにPUTする
                    Dim sendString As String = "?Li=" & Uri.EscapeDataString(LicenseKey) & "&Ma=" & Uri.EscapeDataString(MachneName) _
                                                   & "&Us=" & Uri.EscapeDataString(username) & "&Vo=" & Uri.EscapeDataString(volumeserialnumber) _
                                                   & "&Ad=" & Uri.EscapeDataString(MailAdress1)
                    ' The transfer request repeats the registration fields without Nver and goes
                    ' through a second control, so its reply is handled by
                    ' WebBrowserUpdate_DocumentCompleted rather than by this handler.
                    WebBrowserUpdate.Url = New Uri("https://license.example/VoiceRep3/License/LicenseUpdate.aspx" & sendString)
                Else
                    TxBLicense.Focus()
                    TxBLicense.BackColor = Color.DarkSlateGray
                    TxBLicense.ForeColor = Color.White
                End If
                WebBrowserPut.Stop()
            Else
                If MsgText = "SQLPUTNG2" Then
                    TxBLicense.BackColor = Color.DarkSlateGray
                    TxBLicense.ForeColor = Color.White
                    Dim resw As Integer = MsgBox("もう一度入力し直してください。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                    WebBrowserPut.Stop()
                Else
                    If MsgText = "PUTOK" Then
                        Dim resALL As Integer = MsgBox("ご購入ありがとうございます。" & vbNewLine & "ライセンスキーが正常に登録されました。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                        Dim resRestart As Integer = MsgBox("本ソフトは自動で再起動されます。[OK]をクリックした後、そのままお待ちください。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                        ' FormMain's resta flag is set to 1 before Application.Restart, so the
                        ' main form sees it when it runs its own handling during the restart.
                        formmainp.resta = 1
                        Application.Restart()
                    Else
                        TxBLicense.BackColor = Color.DarkSlateGray
                        TxBLicense.ForeColor = Color.White
                        Dim res As Integer = MsgBox("もう一度入力し直してください。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                        WebBrowserPut.Stop()
                    End If
                End If
            End If
        End If

        Exit Sub
ERR1:

        TxBLicense.BackColor = Color.DarkSlateGray
        TxBLicense.ForeColor = Color.White
        Dim resqr1 As Integer = MsgBox("もう一度入力し直してください。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
        WebBrowserPut.Stop()
    End Sub

    ''' <summary>
    ''' Handles the transfer reply in the same way as the registration reply. SQLNODATA asks the
    ''' user to check the key and address, UPDATEOK restarts the application, and any other text or
    ''' a missing LblMsg element asks for re-entry.
    ''' </summary>
    Private Sub WebBrowserUpdate_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowserUpdate.DocumentCompleted

        On Error GoTo ERR1

        System.Windows.Forms.Cursor.Current = Cursors.Default

        Dim Mg As String = WebBrowserUpdate.Document.GetElementById("LblMsg").InnerText
        If Mg = "SQLNODATA" Then
            Dim rES As Integer = MsgBox("ライセンスキーとメールアドレスを確認してください。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
            WebBrowserUpdate.Stop()
        Else
            If Mg = "UPDATEOK" Then
                Dim aa As Integer = MsgBox("ライセンスキーの移行が完了しました。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                ' Sets the same flag as the successful registration path before restarting.
                formmainp.resta = 1
                Application.Restart()
            Else
                Dim resqrr As Integer = MsgBox("もう一度入力し直してください。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
                WebBrowserUpdate.Stop()
            End If
        End If
        Exit Sub
ERR1:
        Dim reesrr As Integer = MsgBox("もう一度入力し直してください。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
        WebBrowserUpdate.Stop()

    End Sub

    'メールアドレスチェック
    Public Function IsValidMailAddress(ByVal address As String) As Boolean

        ' Null or empty input is rejected before parsing, so the MailAddress constructor only sees
        ' non-empty text.
        If String.IsNullOrEmpty(address) Then Return False

        Try
            ' The MailAddress constructor throws on text it cannot parse. The parsed object is
            ' discarded; only whether parsing succeeded matters.
            Dim model As New System.Net.Mail.MailAddress(address)
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    'Email
    Public Sub sendmail(ByVal mail As String, ByVal subject As String, ByVal body As String)
        ' オブジェクトの生成
        Dim objSmtp As New SmtpClient
        ' 送信者アドレス
        Dim objAddressFrom As New MailAddress("info@mailer.example")

        ' A malformed recipient throws here, outside the Try below, so the exception reaches the
        ' caller instead of showing the message.
        Dim objAddressTo As New MailAddress(mail)
        Dim objMessage As New MailMessage(objAddressFrom, objAddressTo)
        objMessage.Subject = subject
        objMessage.Body = body

        objSmtp.Host = "smtp.mailer.example"
        objSmtp.Port = 587
        objSmtp.DeliveryMethod = SmtpDeliveryMethod.Network

        'SMTP 認証が必要な場合（パスワードは設定ファイルの SmtpPassword）
        objSmtp.Credentials = New NetworkCredential("info@mailer.example", System.Configuration.ConfigurationManager.AppSettings("SmtpPassword"))

        ' sending
        Try
            ' A failed send only shows a message and the method returns normally. The message and
            ' the client are disposed in either case.
            objSmtp.Send(objMessage)
        Catch ex As Exception
            MsgBox("メールが送信できませんでした。メールアドレスを確認してください。", MsgBoxStyle.MsgBoxSetForeground + MB_TOPMOST, "Voice Rep 3")
        End Try

        objMessage.Dispose()
        objSmtp.Dispose()

    End Sub


    'AES128で暗号化された文字列をパスワードを使って復号する
    Public Shared Function DecryptString(ByVal sourceString As String, ByVal password As String) As String
        Dim key() As Byte
        Dim iv() As Byte
        ' RijndaelManaged defaults to CBC mode, PKCS7 padding, a 256-bit key and a 128-bit block.
        ' With these values the key is 32 bytes and the IV is 16 bytes.
        Dim rijndael As New RijndaelManaged()

        'AES128で暗号化するための初期化ベクトルと鍵の生成
        GenerateKeyFromPassword(password, rijndael.KeySize, key, rijndael.BlockSize, iv)

        rijndael.Key = key
        rijndael.IV = iv

        'Base64で復号してバイト型配列に変換する
        Dim enBytes() As Byte = System.Convert.FromBase64String(sourceString)

        '復号する
        Dim decryptor As ICryptoTransform = rijndael.CreateDecryptor()
        ' With PKCS7 padding, one 16-byte block decrypts to at most 15 bytes. A wrong password
        ' almost always breaks the padding, which throws a CryptographicException that the caller
        ' catches as error (2).
        Dim deBytes() As Byte = decryptor.TransformFinalBlock(enBytes, 0, enBytes.Length)
        decryptor.Dispose()

        'バイト型配列を純粋な文字列に変換して返す
        Return System.Text.Encoding.UTF8.GetString(deBytes)

    End Function

    ''' <summary>
    ''' パスフレーズから鍵を生成する
    ''' </summary>
    ''' <param name="password">パスフレーズ</param>
    ''' <param name="keySize">鍵のサイズ（ビット単位）</param>
    ''' <param name="key">鍵を返す引数</param>
    ''' <param name="blockSize">初期化ベクトルのサイズ（ビット単位）</param>
    ''' <param name="iv">初期化ベクトルを返す引数</param>
    Private Shared Sub GenerateKeyFromPassword(ByVal password As String, ByVal keySize As Integer, ByRef key() As Byte, ByVal blockSize As Integer, ByRef iv() As Byte)
        ' The salt is a fixed UTF-8 string. Encrypting and decrypting must use the same salt and
        ' iteration count, or every issued key stops decrypting.
        Dim saltValue() As Byte = System.Text.Encoding.UTF8.GetBytes("リアルタイムStd転送")
        Dim deriveBytes As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(password, saltValue)

        ' Changing the iteration count from 1000 changes every derived key and IV, which would
        ' make existing license keys fail to decrypt.
        deriveBytes.IterationCount = 1000

        ' Key and IV come from one derivation stream: the first keySize\8 bytes (32 by default)
        ' form the key, and the next blockSize\8 bytes (16) form the IV, so the order of these two
        ' calls matters.
        key = deriveBytes.GetBytes(keySize \ 8)
        iv = deriveBytes.GetBytes(blockSize \ 8)
    End Sub

End Class
