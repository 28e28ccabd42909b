<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests drive the form through its real message boxes. They share Application.OpenForms and local
''' port 587, which is why the assembly turns off parallel test runs.
''' </summary>
Public Class FormInitTests

    ' act の間に開いたメッセージボックスに result で答え、その本文を返す
    Private Shared Function Answer(result As DialogResult, act As Action) As List(Of String)
        Dim texts As New List(Of String)
        ' The tick runs on the UI thread while the modal box pumps messages, so it can answer a
        ' box that blocks act.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ' ToList takes a snapshot, because setting DialogResult closes the box and changes
                ' OpenForms while the loop runs.
                For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                    ' The None check records and answers each box only once, even if it is still
                    ' open on the next tick.
                    If box.GetType().Name = "MessageBoxForm" AndAlso box.DialogResult = DialogResult.None Then
                        ' The box text is read from its non-public msgbox_text field through
                        ' reflection.
                        texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                        ' Setting DialogResult ends the modal loop, and the box returns result to
                        ' the code that opened it.
                        box.DialogResult = result
                    End If
                Next
            End Sub
        timer.Start()
        Try
            act()
        Finally
            ' Disposing in Finally stops the timer even when act throws, so later tests get no
            ' stray answers.
            timer.Dispose()
        End Try
        Return texts
    End Function

    <Fact>
    Public Sub StartOpensRegistrationWindowWithIcon()
        ' This builds the application object and its startup form the way program start does, but
        ' without running the message loop.
        Dim app As Object = Activator.CreateInstance(GetType(FormInit).Assembly.GetType("VoiceRep3.My.MyApplication"), True)
        app.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Dim form As FormInit = app.GetType().GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(app)

        Dim texts = Answer(DialogResult.OK, AddressOf form.Show)

        ' Show reports a missing network with one box and shows none when the network is
        ' available.
        Assert.Equal(If(Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable(), {}, {"ネットワークに接続されていません。"}), texts)
        Assert.True(form.Visible)
        Assert.Equal(16, form.Icon.Width)
        form.Hide()
    End Sub

    <Fact>
    Public Sub RegistRefusesBadKeysAndDarkensKeyField()
        Dim form As New FormInit
        Answer(DialogResult.OK, AddressOf form.Show)
        ' Controls("name") finds only direct children of the form.
        Dim key As TextBox = form.Controls("TxBLicense")
        Dim regist As Button = form.Controls("BtnRegist")

        ' (1) 28 文字でない、(2) 復号できない、(3) 自前の平文 "OtherCode" に復号される
        For Each c In {("", "(1)"), ("abc" & New String("!"c, 22) & "xyz", "(2)"), ("abcsXg6mI1euuXilDxdkGliegxyz", "(3)")}
            key.Text = c.Item1
            Assert.Equal({"ライセンスキーが正しくありません。" & c.Item2}, Answer(DialogResult.OK, AddressOf regist.PerformClick))
            Assert.Equal(Color.DarkSlateGray, key.BackColor)
        Next
        form.Hide()
    End Sub

    <Fact>
    Public Sub ClosingAsksAndNoKeepsWindowOpen()
        Dim form As New FormInit
        Answer(DialogResult.OK, AddressOf form.Show)

        ' Answering No must cancel the close.
        Assert.Equal({"終了しても良いですか？"}, Answer(DialogResult.No, AddressOf form.Close))
        Assert.True(form.Visible)
        form.Hide()
    End Sub

    <Fact>
    Public Sub IsValidMailAddressChecksForm()
        Dim form As New FormInit
        Assert.True(form.IsValidMailAddress("someone@example.org"))
        Assert.False(form.IsValidMailAddress(""))
        Assert.False(form.IsValidMailAddress("someone.example.org"))
    End Sub

    <Fact>
    Public Sub SendmailDeliversToSmtpServerAndReportsFailure()
        Dim maildir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        ' 送信者の認証には、テストの App.config にある SmtpPassword だけを受け付ける
        Dim script = "import sys, signal; from aiosmtpd.controller import Controller; from aiosmtpd.handlers import Mailbox; from aiosmtpd.smtp import AuthResult; " &
            "Controller(Mailbox(sys.argv[1]), hostname='127.0.0.1', port=587, auth_require_tls=False, authenticator=lambda server, session, envelope, mechanism, data: AuthResult(success=data.password == b'password of the tests')).start(); signal.pause()"
        ' The Python server stores each accepted mail under maildir and authenticates only with
        ' the quoted password.
        Dim server = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-c """ & script & """ " & maildir) With {.UseShellExecute = False})
        Try
            ' Polls up to 100 times, 100 ms apart, until the port accepts connections.
            For i = 1 To 100
                Try
                    Using client As New Net.Sockets.TcpClient("127.0.0.1", 587)
                    End Using
                    Exit For
                Catch ex As Net.Sockets.SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
            Dim form As New FormInit

            ' A successful send shows no box.
            Assert.Empty(Answer(DialogResult.OK, Sub() form.sendmail("someone@example.org", "Test subject", "Test body")))
            ' Single requires exactly one delivered message.
            Dim mail = File.ReadAllText(Directory.GetFiles(Path.Combine(maildir, "new")).Single())
            Assert.Contains("someone@example.org", mail)
            Assert.Contains("Subject: Test subject", mail)
            Assert.Contains("Test body", mail)

            server.Kill()
            server.WaitForExit()
            ' With the server gone, the send fails and reports through a box.
            Assert.Equal({"メールが送信できませんでした。メールアドレスを確認してください。"}, Answer(DialogResult.OK, Sub() form.sendmail("someone@example.org", "Test subject", "Test body")))
        Finally
            If Not server.HasExited Then server.Kill()
            If Directory.Exists(maildir) Then Directory.Delete(maildir, True)
        End Try
    End Sub

    <Fact>
    Public Sub DecryptStringReadsOwnVectorAndThrowsOnWrongPassword()
        Assert.Equal("OtherCode", FormInit.DecryptString("sXg6mI1euuXilDxdkGlieg==", "abcxyz"))
        ' Changing the case of one password letter must make decryption throw.
        Assert.ThrowsAny(Of Exception)(Function() FormInit.DecryptString("sXg6mI1euuXilDxdkGlieg==", "abcxyZ"))
    End Sub

End Class
