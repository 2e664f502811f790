''' <summary>
''' Lets the user choose the background colors for replaced cells and for read-only cells, reset the
''' four template text boxes to defaults, and clear the search and replace histories kept in Form1's
''' combo boxes. On load the two stored colors in Setting are copied into two panels, which then
''' hold the pending choice; clicking a panel opens the shared ColorDialog1 on that panel's color.
''' When FormClose_Save fires, Check_Error is consulted first and, only if it passes, the panel
''' colors are written back to Setting. History clearing acts on Form1 right after the user
''' confirms, not at save time.
''' </summary>
Public Class frmOption

#Region "　イベント　==========================================="

    '------------------------------------------------------------
    '機能：置換背景色設定枠クリック
    '引数：sender    ：イベント発生オブジェクト
    '　　：e         ：イベントパラメータ
    '戻値：なし
    '------------------------------------------------------------
    Private Sub pnlBackColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlBackColor.Click
        Try

            ' ColorDialog1 is shared with pnlReadOnlyBC_Click, so Color is seeded from this panel
            ' each time; otherwise the dialog would open on whatever color was last picked for the
            ' other panel.
            With ColorDialog1
                .Color = pnlBackColor.BackColor		'初期の色
                .FullOpen = False					'詳細モード
                .SolidColorOnly = True				'指定色のみ

                ' Cancelling the dialog leaves the panel unchanged, and even a chosen color
                ' reaches Setting only when FormClose_Save runs.
                If .ShowDialog() = DialogResult.OK Then
                    pnlBackColor.BackColor = .Color		'選択された色で枠の色を設定
                End If
            End With

        Catch ex As Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    '------------------------------------------------------------
    '機能：フォーム閉じる前
    '引数：sender    ：イベント発生オブジェクト
    '　　：e         ：イベントパラメータ
    '　　：Cancel    ：キャンセルフラグ
    '戻値：なし
    '------------------------------------------------------------
    Private Sub frmOption_FormClose_Save(ByVal sender As Object, ByVal e As System.EventArgs, ByRef Cancel As Boolean) Handles Me.FormClose_Save
        Try
            ' A False result is passed back through the ByRef Cancel flag, and the method exits
            ' before anything is written to Setting.
            If Check_Error() = False Then
                Cancel = True
                Exit Sub
            End If

            '置換Cellの背景色
            Setting.cReplaceBC = pnlBackColor.BackColor
            '読み取り専用の場合の色
            Setting.cReadOnlyBC = pnlReadOnlyBC.BackColor

        Catch ex As Exception
            ' A failure while storing also sets Cancel so the form stays open; the replace color
            ' may already be stored if the read-only assignment is the one that throws.
            Cancel = True
            AppUtil.ErrException(ex)
        End Try
    End Sub

    '------------------------------------------------------------
    '機能：フォームロード
    '引数：sender    ：イベント発生オブジェクト
    '　　：e         ：イベントパラメータ
    '戻値：なし
    '------------------------------------------------------------
    Private Sub frmOption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each stored value is converted with CType; if the first conversion throws, the second
        ' panel is not set and both keep their designer colors after the error is reported.
        Try
            '置換Cellの背景色
            pnlBackColor.BackColor = CType(Setting.cReplaceBC, Color)
            '読み取り専用の場合の色
            pnlReadOnlyBC.BackColor = CType(Setting.cReadOnlyBC, Color)

        Catch ex As Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    '------------------------------------------------------------
    '機能：テンプレート初期値クリック
    '引数：sender    ：イベント発生オブジェクト
    '　　：e         ：イベントパラメータ
    '戻値：なし
    '------------------------------------------------------------
    Private Sub btnTemplateReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTemplateReset.Click
        ' Overwrites whatever the user typed in the four boxes with the clsSetting constants.
        Try
            '全角カナデフォルト値
            txtWkana.Text = clsSetting.C_WKANA
            '半角カナデフォルト値
            txtSkana.Text = clsSetting.C_SKANA
            '全角英数
            txtWeisu.Text = clsSetting.C_WEISU
            '半角英数
            txtSeisu.Text = clsSetting.C_SEISU

        Catch ex As Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    '------------------------------------------------------------
    '機能：テンプレートキーダウン
    '引数：sender    ：イベント発生オブジェクト
    '　　：e         ：イベントパラメータ
    '戻値：なし
    '------------------------------------------------------------
    Private Sub txtSeisu_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSeisu.KeyDown
        ' Both operands of And are Boolean and = binds tighter, so the test is Control held and
        ' KeyCode equal to A; KeyCode carries no modifier bits, so Ctrl+Shift+A also selects all.
        Try
            'ctrl+a
            If e.Control And e.KeyCode = Keys.A Then
                txtSeisu.SelectAll()
            End If

        Catch ex As Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same Ctrl+A handling as txtSeisu_KeyDown, applied to txtWeisu.
    ''' </summary>
    Private Sub txtWeisu_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWeisu.KeyDown
        Try
            'ctrl+a
            If e.Control And e.KeyCode = Keys.A Then
                txtWeisu.SelectAll()
            End If

        Catch ex As Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub txtSkana_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSkana.KeyDown
        Try
            'ctrl+a
            If e.Control And e.KeyCode = Keys.A Then
                txtSkana.SelectAll()
            End If

        Catch ex As Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub txtWkana_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWkana.KeyDown
        Try
            'ctrl+a
            If e.Control And e.KeyCode = Keys.A Then
                txtWkana.SelectAll()
            End If

        Catch ex As Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    '------------------------------------------------------------
    '機能：読み取り専用背景色設定枠クリック
    '引数：sender    ：イベント発生オブジェクト
    '　　：e         ：イベントパラメータ
    '戻値：なし
    '------------------------------------------------------------
    Private Sub pnlReadOnlyBC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlReadOnlyBC.Click
        Try

            ' Same dialog steps as pnlBackColor_Click, seeded from this panel's own color.
            With ColorDialog1
                .Color = pnlReadOnlyBC.BackColor       '初期の色
                .FullOpen = False                   '詳細モード
                .SolidColorOnly = True              '指定色のみ

                If .ShowDialog() = DialogResult.OK Then
                    pnlReadOnlyBC.BackColor = .Color       '選択された色で枠の色を設定
                End If
            End With

        Catch ex As Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    '------------------------------------------------------------
    '機能：検索履歴削除ボタンクリック
    '引数：sender    ：イベント発生オブジェクト
    '　　：e         ：イベントパラメータ
    '戻値：なし
    '------------------------------------------------------------
    Private Sub btnClearSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSearch.Click
        Dim msg As String = "検索履歴を削除してもよろしいですか？"
        Dim Result As DialogResult

        ' Button2, the No button, is the default, so pressing Enter leaves the history in place.
        Result = MessageBox.Show(msg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If Result = DialogResult.Yes Then
            ' The items are removed from Form1 at once, so cancelling the close of this form does
            ' not bring them back.
            Form1.cboSearch.Items.Clear()
        End If
    End Sub

    '------------------------------------------------------------
    '機能：置換履歴削除ボタンクリック
    '引数：sender    ：イベント発生オブジェクト
    '　　：e         ：イベントパラメータ
    '戻値：なし
    '------------------------------------------------------------
    Private Sub btnClearReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearReplace.Click
        Dim msg As String = "置換履歴を削除してもよろしいですか？"
        Dim Result As DialogResult

        Result = MessageBox.Show(msg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If Result = DialogResult.Yes Then
            ' Same immediate, unrecoverable clear as the search history, applied to
            ' Form1.cboReplace.
            Form1.cboReplace.Items.Clear()
        End If
    End Sub

#End Region

#Region "　関数　==============================================="

    '------------------------------------------------------------
    '機能：エラーチェック
    '引数：なし
    '戻値：エラーなし＝True、エラーあり＝False
    '------------------------------------------------------------
    Private Function Check_Error() As Boolean
        ' A True result lets FormClose_Save store the colors; False would make it set Cancel and
        ' keep the form open.
        Check_Error = True
    End Function

#End Region

End Class
