<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormInit
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormInit))
        Me.Lbl_License = New System.Windows.Forms.Label()
        Me.TxBLicense = New System.Windows.Forms.TextBox()
        Me.BtnRegist = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.WebBrowserPut = New System.Windows.Forms.WebBrowser()
        Me.WebBrowserUpdate = New System.Windows.Forms.WebBrowser()
        Me.LblMailAdress1 = New System.Windows.Forms.Label()
        Me.TextBMailAdress1 = New System.Windows.Forms.TextBox()
        Me.LblMemo1 = New System.Windows.Forms.Label()
        Me.LblMailAdress2 = New System.Windows.Forms.Label()
        Me.TextBMailAdress2 = New System.Windows.Forms.TextBox()
        Me.LblMemo3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Lbl_License
        '
        Me.Lbl_License.AutoSize = True
        Me.Lbl_License.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_License.Location = New System.Drawing.Point(21, 16)
        Me.Lbl_License.Name = "Lbl_License"
        Me.Lbl_License.Size = New System.Drawing.Size(294, 13)
        Me.Lbl_License.TabIndex = 0
        Me.Lbl_License.Text = "ライセンスキーを入力（コピー&&ペースト）してください。"
        '
        'TxBLicense
        '
        Me.TxBLicense.BackColor = System.Drawing.Color.White
        Me.TxBLicense.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxBLicense.ForeColor = System.Drawing.Color.Black
        Me.TxBLicense.Location = New System.Drawing.Point(22, 39)
        Me.TxBLicense.Name = "TxBLicense"
        Me.TxBLicense.Size = New System.Drawing.Size(327, 23)
        Me.TxBLicense.TabIndex = 1
        '
        'BtnRegist
        '
        Me.BtnRegist.BackColor = System.Drawing.Color.LemonChiffon
        Me.BtnRegist.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnRegist.Font = New System.Drawing.Font("メイリオ", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnRegist.Location = New System.Drawing.Point(205, 271)
        Me.BtnRegist.Name = "BtnRegist"
        Me.BtnRegist.Size = New System.Drawing.Size(85, 38)
        Me.BtnRegist.TabIndex = 2
        Me.BtnRegist.Text = "登録"
        Me.BtnRegist.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(12, 322)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(260, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "※登録ボタンは、１回だけクリックしてください。"
        '
        'WebBrowserPut
        '
        Me.WebBrowserPut.Location = New System.Drawing.Point(383, 16)
        Me.WebBrowserPut.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowserPut.Name = "WebBrowserPut"
        Me.WebBrowserPut.ScriptErrorsSuppressed = True
        Me.WebBrowserPut.Size = New System.Drawing.Size(57, 26)
        Me.WebBrowserPut.TabIndex = 7
        Me.WebBrowserPut.Visible = False
        '
        'WebBrowserUpdate
        '
        Me.WebBrowserUpdate.Location = New System.Drawing.Point(395, 64)
        Me.WebBrowserUpdate.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowserUpdate.Name = "WebBrowserUpdate"
        Me.WebBrowserUpdate.ScriptErrorsSuppressed = True
        Me.WebBrowserUpdate.Size = New System.Drawing.Size(45, 22)
        Me.WebBrowserUpdate.TabIndex = 8
        Me.WebBrowserUpdate.Visible = False
        '
        'LblMailAdress1
        '
        Me.LblMailAdress1.AutoSize = True
        Me.LblMailAdress1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMailAdress1.Location = New System.Drawing.Point(21, 96)
        Me.LblMailAdress1.Name = "LblMailAdress1"
        Me.LblMailAdress1.Size = New System.Drawing.Size(294, 13)
        Me.LblMailAdress1.TabIndex = 9
        Me.LblMailAdress1.Text = "本ソフトを登録するメールアドレスを入力してください。"
        '
        'TextBMailAdress1
        '
        Me.TextBMailAdress1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBMailAdress1.Location = New System.Drawing.Point(22, 119)
        Me.TextBMailAdress1.Name = "TextBMailAdress1"
        Me.TextBMailAdress1.Size = New System.Drawing.Size(327, 23)
        Me.TextBMailAdress1.TabIndex = 10
        '
        'LblMemo1
        '
        Me.LblMemo1.AutoSize = True
        Me.LblMemo1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMemo1.ForeColor = System.Drawing.Color.Red
        Me.LblMemo1.Location = New System.Drawing.Point(12, 150)
        Me.LblMemo1.Name = "LblMemo1"
        Me.LblMemo1.Size = New System.Drawing.Size(465, 13)
        Me.LblMemo1.TabIndex = 11
        Me.LblMemo1.Text = "※パソコンの買い替え時やライセンスの移行時に、メールアドレスが必要になります。"
        '
        'LblMailAdress2
        '
        Me.LblMailAdress2.AutoSize = True
        Me.LblMailAdress2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMailAdress2.Location = New System.Drawing.Point(21, 189)
        Me.LblMailAdress2.Name = "LblMailAdress2"
        Me.LblMailAdress2.Size = New System.Drawing.Size(207, 13)
        Me.LblMailAdress2.TabIndex = 12
        Me.LblMailAdress2.Text = "メールアドレスを再入力してください。"
        '
        'TextBMailAdress2
        '
        Me.TextBMailAdress2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBMailAdress2.Location = New System.Drawing.Point(22, 210)
        Me.TextBMailAdress2.Name = "TextBMailAdress2"
        Me.TextBMailAdress2.Size = New System.Drawing.Size(327, 23)
        Me.TextBMailAdress2.TabIndex = 13
        '
        'LblMemo3
        '
        Me.LblMemo3.AutoSize = True
        Me.LblMemo3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMemo3.ForeColor = System.Drawing.Color.Red
        Me.LblMemo3.Location = New System.Drawing.Point(16, 243)
        Me.LblMemo3.Name = "LblMemo3"
        Me.LblMemo3.Size = New System.Drawing.Size(414, 13)
        Me.LblMemo3.TabIndex = 14
        Me.LblMemo3.Text = "※登録前に、今一度、メールアドレスに間違いがないか、確認してください。"
        '
        'FormInit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Honeydew
        Me.ClientSize = New System.Drawing.Size(494, 345)
        Me.Controls.Add(Me.LblMemo3)
        Me.Controls.Add(Me.TextBMailAdress2)
        Me.Controls.Add(Me.LblMailAdress2)
        Me.Controls.Add(Me.LblMemo1)
        Me.Controls.Add(Me.TextBMailAdress1)
        Me.Controls.Add(Me.LblMailAdress1)
        Me.Controls.Add(Me.WebBrowserUpdate)
        Me.Controls.Add(Me.WebBrowserPut)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BtnRegist)
        Me.Controls.Add(Me.TxBLicense)
        Me.Controls.Add(Me.Lbl_License)
        Me.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormInit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ライセンスキーの登録 --サンプル工房"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Lbl_License As Windows.Forms.Label
    Friend WithEvents TxBLicense As Windows.Forms.TextBox
    Friend WithEvents BtnRegist As Windows.Forms.Button
    Friend WithEvents Label2 As Label
    Friend WithEvents WebBrowserPut As WebBrowser
    Friend WithEvents WebBrowserUpdate As WebBrowser
    Friend WithEvents LblMailAdress1 As Label
    Friend WithEvents TextBMailAdress1 As TextBox
    Friend WithEvents LblMemo1 As Label
    Friend WithEvents LblMailAdress2 As Label
    Friend WithEvents TextBMailAdress2 As TextBox
    Friend WithEvents LblMemo3 As Label
End Class
