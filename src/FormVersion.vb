''' <summary>
''' Shows a version dialog whose layout depends on AppUtil.Type and the Tsiger flag, and collects
''' registration text from the user. The caller sets Tsiger, Resu, Ssap, RegistSoft and Limit before
''' the form loads. The Load handler copies these values into the controls, then resizes the form
''' and hides or locks controls for the software type. The web and mail buttons open their own
''' captions through the shell, and the regist button opens a prefilled FormMail dialog. Both OK and
''' the form's KeyDown_Enter event close through Form_Close_OK, which writes edited text back to the
''' properties only while the user box is editable.
''' </summary>
Public Class FormVersion

    ''' <summary>
    ''' Used as the mail button caption and as the FormMail recipient; btnMail_Click builds its link
    ''' from the caption, so this one constant drives both.
    ''' </summary>
    Private Const C_EMAIL As String = "author@mail.example"
    ''' <summary>
    ''' Becomes the URL button caption, and btnURL_Click opens whatever that caption holds.
    ''' </summary>
    Private Const C_WEB As String = "http://www.author.example/"
    ''' <summary>
    ''' The Load handler reads this field directly to choose between the registered and unregistered
    ''' shareware layouts, so it must be set before the form loads.
    ''' </summary>
    Private _Tsiger As Boolean                                              ' 送金済み
    Private _Resu As String                                                 ' ユーザ名
    Private _Ssap As String                                                 ' パスワード
    Private _TsigerSoft As String                                           ' 登録済みソフト名
    ''' <summary>
    ''' Kept as text and shown exactly as given; nothing here parses or compares it as a date.
    ''' </summary>
    Private _Limit As String                                                ' 使用期限

    ''' <summary> 登録モード </summary>
    Public Property Tsiger() As Boolean
        Get
            Return _Tsiger
        End Get
        Set(ByVal value As Boolean)
            _Tsiger = value
        End Set
    End Property

    ''' <summary> ユーザを設定します。 </summary>
    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("ユーザ名をセットします。")> _
    Public Property Resu() As String
        Get
            Return _Resu
        End Get
        Set(ByVal value As String)
            _Resu = value
        End Set
    End Property

    ''' <summary> パスワードを設定します。 </summary>
    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("パスワードをセットします。")> _
    Public Property Ssap() As String
        Get
            Return _Ssap
        End Get
        Set(ByVal value As String)
            _Ssap = value
        End Set
    End Property

    ''' <summary> レジスト済みソフト名を設定します。 </summary>
    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("レジスト済みソフト名をセットします。")> _
    Public Property RegistSoft() As String
        Get
            Return _TsigerSoft
        End Get
        Set(ByVal value As String)
            _TsigerSoft = value
        End Set
    End Property

    ''' <summary> 使用期限を設定します。 </summary>
    <System.ComponentModel.Category("CustomPropaty")> _
    <System.ComponentModel.Description("使用期限をセットします。")> _
    Public Property Limit() As String
        Get
            Return _Limit
        End Get
        Set(ByVal value As String)
            _Limit = value
        End Set
    End Property

    ''' <summary> バージョン情報の初期化を行います。 </summary>
    Private Sub FormVersion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any exception during setup is reported with its stack trace, and the form still opens in
        ' whatever state setup had reached.
        Try
            With Me
                .Text = "バージョン情報"                             ' タイトル
                lblLimitName.Text = "試用期限"
                lblExeName.Text = AppUtil.Title & " Version " & AppUtil.Version ' アセンブリ名の設定
                lblLimit.Text = .Limit                              ' 試用期限の設定
                ' The colour is forced to red on every load, whatever it was before.
                lblLimit.ForeColor = Color.Red                      ' 登録時にブルーだった色を赤に設定
                txtRegistUser.Text = .Resu                          ' ユーザ
                txtPassword.Text = .Ssap                            ' パスワード
                picIcon.Image = Me.Icon.ToBitmap                    ' アイコン
                btnURL.Text = C_WEB                                 ' ボタンにHPのURLを設定
                btnMail.Text = C_EMAIL                              ' ボタンにメールアドレスの設定
                lblCopyright.Text = My.Application.Info.Copyright   ' コピーライト設定
                lblMessage.TextAlign = ContentAlignment.TopCenter   ' ラベルテキスト位置（中央上部）
                ' The software name is filled in before the type switch, so the shareware layout
                ' below shows it read-only.
                txtSoftName.Text = .RegistSoft

                ' Only Free and Share are handled; any other type leaves the designer layout with
                ' every control visible and editable.
                Select Case AppUtil.Type
                    Case AppUtil.SoftwareType.Free     ' フリー
                        ' A height of 189 cuts the form down to its upper part. txtRegistUser is
                        ' left editable here, so Form_Close_OK still writes the hidden boxes back
                        ' into the properties.
                        .Height = 189                                   ' 高さ
                        txtSoftName.Enabled = False                     ' ソフト名を無効
                        grpRegist.Enabled = False                       ' グループボックス無効
                        grpRegist.Visible = False                       ' グループボックスを表示しない
                        lblMessage.Visible = False                      ' メッセージ(要約)　ラベルを表示しない
                        lblLimitName.Visible = False                    ' 利用期限ラベルを表示しない
                        lblLimit.Visible = False                        ' 利用期限(期限)　ラベルを表示しない
                        btnRegist.Visible = False                       ' レジストボタンを表示しない
                        btnOk.Select()                                  ' コントロールにフォーカスを設定

                    Case AppUtil.SoftwareType.Share          ' シェアウェア
                        ' The unregistered height of 380 is 60 larger than the registered 320,
                        ' which leaves room for the message, the limit and the regist button.
                        If _Tsiger Then
                            .Height = 320                                   ' レジスト高さ
                        Else
                            .Height = 380                                   ' 未レジスト高さ
                        End If
                        txtSoftName.ReadOnly = True                     ' 変更できないようにする
                        txtSoftName.TextAlign = HorizontalAlignment.Center ' テキスト位置(中央) 
                        lblMessage.ForeColor = Color.Blue               ' 色を青に設定
                        ' The text is set even when registered and is then hidden in the branch
                        ' below.
                        lblMessage.Text = "このソフトはシェアウェアです。" & vbCrLf & _
                                          "試用期限以降も継続してご利用の場合は送金してください。" ' テキスト設定

                        If _Tsiger Then
                            lblMessage.Visible = False                  ' メッセージ(要約)　ラベルを表示しない
                            lblLimit.Visible = False                    ' 利用期限(期限)　ラベルを表示しない
                            lblLimitName.Visible = False                ' 利用期限(項目)　ラベルを表示しない
                            btnRegist.Visible = False                   ' レジストボタンを表示しない
                            ' Making this box read-only is the flag that Form_Close_OK checks.
                            ' Because of it, the placeholder written to txtPassword next is never
                            ' copied back over Ssap.
                            txtRegistUser.ReadOnly = True                       ' 編集不可にする
                            txtRegistUser.TextAlign = HorizontalAlignment.Center ' テキスト位置(中央)
                            txtPassword.ReadOnly = True                         ' 編集不可にする
                            ' The leading line breaks push the placeholder lower when the box
                            ' shows several lines.
                            txtPassword.Text = vbCrLf & vbCrLf & "登録済み"     ' テキスト設定
                            txtPassword.TextAlign = HorizontalAlignment.Center  ' テキスト位置(中央)
                            btnOk.Select()                              ' コントロールにフォーカスを設定

                        Else
                            btnRegist.Select()                          ' コントロールにフォーカスを設定

                        End If
                End Select
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary> KeyDown "Enter"　イベント処理。</summary>
    ''' <param name="sender">イベント発生元のオブジェクト</param>
    ''' <param name="e">イベントの情報を格納したオブジェクト</param>
    Private Sub FormVersion_KeyDown_Enter(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown_Enter
        Try
            ' Enter follows exactly the same close path as the OK button.
            Call Form_Close_OK()

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary> OKボタンイベント処理。 </summary>
    ''' <param name="sender">イベント発生元のオブジェクト</param>
    ''' <param name="e">イベントの情報を格納したオブジェクト</param>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            Call Form_Close_OK()

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary> URLボタンイベント処理。 </summary>
    ''' <param name="sender">イベント発生元のオブジェクト</param>
    ''' <param name="e">イベントの情報を格納したオブジェクト</param>
    Private Sub btnURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnURL.Click
        Try
            ' ブラウザの起動
            System.Diagnostics.Process.Start(btnURL.Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary> メールボタンイベント処理。 </summary>
    ''' <param name="sender">イベント発生元のオブジェクト</param>
    ''' <param name="e">イベントの情報を格納したオブジェクト</param>
    Private Sub btnMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMail.Click
        Try
            'メールアドレスの設定
            Dim strURL As String = ""
            ' The mailto prefix makes the shell open the default mail program addressed to the
            ' caption.
            strURL = "mailto:" & btnMail.Text

            ' メーラー（規定の電子メールアプリケーション）の起動
            System.Diagnostics.Process.Start(strURL)

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary> レジストスレーター起動イベント処理。</summary>
    ''' <param name="sender">イベント発生元のオブジェクト</param>
    ''' <param name="e">イベントの情報を格納したオブジェクト</param>
    Private Sub btnRegist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegist.Click
        Try
            ' For a type other than Free or Share this stays empty, so the message and the subject
            ' then lack the type word.
            Dim strType As String = ""
            Select Case AppUtil.Type
                Case AppUtil.SoftwareType.Free
                    strType = "フリーウェア"
                Case AppUtil.SoftwareType.Share
                    strType = "シェアウェア"
            End Select

            ' メール送信フォームの作成
            Dim form As New FormMail()
            With form
                ' テキスト設定
                .Text = "送金について"                                                          ' フォームのテキスト
                .lblMessage.Text = "送金方法についてはメールにてお知らせしますので、" & vbCrLf & _
                                   "以下のアドレスにメールをお送りください。" & vbCrLf & vbCrLf & _
                                   "送金確認後、レジストキーをお送りさせていただきます。" & vbCrLf & _
                                   "今後の開発・サポートを継続していく為にも、" & vbCrLf & _
                                   strType & "に対するご理解をお願いします。"
                .txtTo.Text = C_EMAIL                                                           ' あて先
                .txtSubject.Text = strType & "送金"                                             ' 件名

                ' 送信内容設定
                Dim str As New System.Text.StringBuilder
                ' Template lines with empty fields for the sender to fill in; only the application
                ' title is inserted.
                str.AppendLine("お名前・ハンドル名 ： ")
                str.AppendLine("ソフト名　　　　　 ： " & AppUtil.Title)                        ' アプリケーションタイトル
                str.AppendLine("感想・要望　　　　 ： ")
                .txtBody.Text = str.ToString

                '  フォームの表示
                .ShowDialog()
                .Dispose()
            End With


        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary> フォームを閉じます。</summary>
    Private Sub Form_Close_OK()

        ' 入力時文字チェックを行います。
        If Not txtRegistUser.ReadOnly Then
            ' Line breaks are removed before the value passes through CheckUtil.IsNothingEx.
            Resu = CheckUtil.IsNothingEx(Replace(txtRegistUser.Text, vbCrLf, ""), "") '                    ユーザ名
            Ssap = CheckUtil.IsNothingEx(Replace(txtPassword.Text, vbCrLf, ""), "") '                     パスワード
            ' Every ".exe" is removed wherever it occurs and regardless of case, so "Tool.EXE"
            ' becomes "Tool". Unlike the two lines above, line breaks are not stripped here.
            RegistSoft = CheckUtil.IsNothingEx(Replace(txtSoftName.Text, ".exe", "", Compare:=CompareMethod.Text), "") ' ソフト名
        End If

        ' フォームを閉じます。
        Me.Close()

    End Sub

End Class
