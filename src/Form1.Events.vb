' Wires up Form1's event handlers: a Word-document search-and-replace window with a search file
' list and a replace result list on the two tabs of tabSyori. Load builds both lists and the
' result sorter, restores controls, options and remembered folders from Path.Ini, and takes files
' from the command line. FormClosing closes Word and writes the same settings back. In between,
' menu, context-menu, button and key handlers mostly hand off to Search_Word, Replace_Word,
' Shell_WordFile, Export_Excel_File and the Context_* methods. Many of them pick their target list
' from tabSyori.SelectedIndex (0 for search, otherwise replace). Shared state includes the
' remembered paths sWordDir, sWordFile and sTemplateFile, the Setting options, the cmsList menu
' used by both lists, and the tssLabel status text that focus handlers fill and clear.
Option Explicit On

Imports Syreza.ControlUtil
Imports Syreza.FileUtil
Imports Syreza.IniUtil
Imports Syreza.AppUtil
Imports Syreza.OfficeUtil

Partial Public Class Form1
    Inherits BaseForm

    '= Form_Load =========================================================
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'ステータスバー設定
            Me.NotifyIcon = TaskIconType.Minimized    'TaskTrayだけにすると、メイン画面が出てなくてツライ
            ' Attaches cmsTaskTray as the tray icon's menu; cmsTaskTrayWindow_Click and
            ' cmsEnd_Click further down handle its items.
            Me.NotifyIconMenu = Me.cmsTaskTray

            'コンボボックス作成
            Me.cboUpDown.Items.Add("下")
            ' Added in this order, so 下 is item 0 and 上 item 1; nothing in this handler selects
            ' either one.
            Me.cboUpDown.Items.Add("上")

            'リストビュー設定
            With Me.lvwSearch
                ' The pipe-separated extension list matches the *.doc;*.docx filter of the file
                ' dialog and the command-line patterns used later, so drops, dialogs and startup
                ' arguments all admit the same file types.
                .FileDropFilter = "doc|docx"                        '検索対象拡張子
                .Columns.Add("パス", 277)
                .Columns.Add("名前", 100)
                .Columns.Add("サイズ", 65, HorizontalAlignment.Right)
                .Columns.Add("更新日時", 117)
            End With

            ' File drops are turned off here, so files can only be added to the search list; this
            ' list is filled with results.
            With Me.lvwReplace
                .FileDrop = False
                .GridLines = True                                   ' 表形式
                .Columns.Add("No", 30, HorizontalAlignment.Right)
                .Columns.Add("パス", 100)
                .Columns.Add("名前", 100)
                .Columns.Add("位置", 50)
                .Columns.Add("値", 100)
                .Columns.Add("置換後：値", 100)
                ' The zero width hides the Index column, but it still holds a value and still
                ' takes part in sorting.
                .Columns.Add("Index", 0)
            End With

            'リストビューソーター設定
            Me.listViewItemSorter = New ListViewItemComparer
            ' The modes are matched to lvwReplace's seven columns by position. No and Index
            ' compare as integers, so 10 sorts after 9 rather than between 1 and 2; every other
            ' column, including size-like text, compares as a string.
            With Me.listViewItemSorter
                .ColumnModes = New ListViewItemComparer.ComparerMode() _
                { _
                    ListViewItemComparer.ComparerMode.Integer, _
                    ListViewItemComparer.ComparerMode.String, _
                    ListViewItemComparer.ComparerMode.String, _
                    ListViewItemComparer.ComparerMode.String, _
                    ListViewItemComparer.ComparerMode.String, _
                    ListViewItemComparer.ComparerMode.String, _
                    ListViewItemComparer.ComparerMode.Integer _
                }
            End With
            ' Only lvwReplace gets this sorter, so lvwReplace_ColumnClick is the only place that
            ' re-sorts by column.
            Me.lvwReplace.ListViewItemSorter = Me.listViewItemSorter

            'フォーム設定（起動時）
            Init_Application_Setting(Me)
            ' These defaults are set after Init_Application_Setting and before
            ' Get_Application_Setting, so any checkbox state the INI read restores replaces them.
            Me.chkUpLow.Checked = False
            Me.chkWide.Checked = False
            Me.chkRegEx.Checked = False
            Me.chkSearchWord.Checked = True
            Me.chkSearchShape.Checked = True
            Me.chkSearchTable.Checked = True

            'INIファイル情報：コントロール
            Get_Application_Setting(Me, Path.Ini, Nothing)
            GetComboBox(Me.cboSearch, Path.Ini)
            GetComboBox(Me.cboReplace, Path.Ini)
            ' Each default string holds one width per column added above: seven for lvwReplace,
            ' ending in the 0 that keeps Index hidden, and four for lvwSearch.
            GetListView_Width(Me.lvwReplace, "30|100|100|92|110|110|0", Path.Ini)
            GetListView_Width(Me.lvwSearch, "172|194|60|116", Path.Ini)

            'INIファイル情報：共通設定
            Get_OptionSetting(Setting, Path.Ini)    '一般情報：ステータスバー表示、...

            'INIファイル情報：Private
            sWordDir = GetString("PATH", "sWordDir", Path.Exe, Path.Ini)
            sWordFile = GetString("PATH", "sWordFile", Path.Exe, Path.Ini)
            sTemplateFile = GetString("PATH", "sTemplateFile", Path.Exe, Path.Ini)

            '検索オプション表示
            SetSearchOptionDisp(Setting.bolSearchOption)

            'TaskTrayアイコン表示
            If Setting.chkTaskIcon = True Then
                Me.NotifyIcon = TaskIconType.Minimized
            Else
                Me.NotifyIcon = TaskIconType.None
            End If

            '起動パラメータ
            Set_lvwSearch_Item(GetCommandLine(My.Application.CommandLineArgs, Split("*.doc|*.docx", "|")))

            '======================================================================
            Me.cboSearch.Text = ""
            Me.txtSearch.Text = ""
            ' Set after the INI widths are applied, so a saved width for the position column can
            ' never make it visible.
            Me.lvwReplace.Columns.Item(C_R_COL_POSITION).Width = 0

            '======================================================================
            Me.Show()
            ' The form is shown first because focus cannot move to a control on a form that is not
            ' yet visible.
            Me.cboSearch.Focus()

        Catch ex As Exception
            ' Any failure during startup is reported, then the form is disposed and End stops the
            ' whole process instead of leaving a half-built window.
            ErrException(ex)
            Me.Dispose()
            End

        End Try
    End Sub

    '= Form_Closing ======================================================
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            '終了時に後始末を行う
            oRegExp = Nothing

            ' Word is closed before settings are written. If this or any later step throws, the
            ' catch reports it and every save after that point is skipped, while the form still
            ' closes.
            DOC_Close_App()

            'フォームの設定を保存しておく

            '共通情報：コントロール
            Set_Application_Setting(Me, Path.Ini)
            SetComboBox(Me.cboSearch, Path.Ini)
            SetComboBox(Me.cboReplace, Path.Ini)
            SetListView_Width(Me.lvwReplace, Path.Ini)
            SetListView_Width(Me.lvwSearch, Path.Ini)

            'INIファイル情報：Private
            IniUtil.SetString("PATH", "sWordDir", sWordDir, Path.Ini)
            ' Written under the same section and keys that Form1_Load reads, so each value
            ' round-trips between sessions.
            IniUtil.SetString("PATH", "sWordFile", sWordFile, Path.Ini)
            IniUtil.SetString("PATH", "sTemplateFile", sTemplateFile, Path.Ini)

            '共通設定
            Set_OptionSetting(Setting, Path.Ini)

        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= Drop Done ========================================================
    'ListView SearchをDragDropしたときの処理
    Private Sub lvwSearch_DragDropFinish(ByVal sender As Object, ByVal sFileList() As String) Handles lvwSearch.DragDropFinish
        Try
            ' Dropped paths go through the same Set_lvwSearch_Item as the dialogs and the command
            ' line, so the two paths cannot drift apart.
            Set_lvwSearch_Item(sFileList)
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= ダブルクリック ===================================================
    'ListView SearchをダブルクリックしたときにWordを開く
    Private Sub lvwSearch_ShellExecuteFile(ByVal sender As Object) Handles lvwSearch.ShellExecuteFile
        Try
            ' False opens the file normally; the read-only menu items pass True instead.
            Shell_WordFile(Me.lvwSearch, False)

        Catch ex As Exception
            ErrException(ex)

        End Try

    End Sub

    '= マウスボタン処理(ListView SEARCH) ================================
    Private Sub lvwSearch_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwSearch.MouseClick
        Try
            '未選択なら帰る
            If Me.lvwSearch.ClickedIndex = -1 Then Exit Sub

            '右クリックは内容表示
            If e.Button = MouseButtons.Right Then
                ' Both lists share cmsList. Each handler sets the caption and all three extra
                ' items, because the last list to open the menu left them in its own state. The
                ' search list only offers copying the full path.
                Me.cmsCopy.Text = "フルパスをコピーする(&C)"
                Me.cmsCopyLine.Visible = False
                Me.cmsCopyFull.Visible = False
                Me.cmsCopyValue.Visible = False
                Me.cmsList.Show(System.Windows.Forms.Control.MousePosition)
            End If
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= 列タイトルクリック処理 ===================================================
    Private Sub lvwReplace_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwReplace.ColumnClick
        ' ソート対象列を設定してソート実行
        listViewItemSorter.Column = e.Column
        ' The column index is passed straight to the sorter, which picks the matching entry of
        ' ColumnModes; clicking No, for example, sorts numerically.
        Me.lvwReplace.Sort()
    End Sub

    '= ダブルクリック ===================================================
    'ListView REPALCEをダブルクリックしたときにWordを開く
    Private Sub lvwReplace_ShellExecuteFile(ByVal sender As Object) Handles lvwReplace.ShellExecuteFile
        Try
            Shell_WordFile(Me.lvwReplace, False)

        Catch ex As Exception
            ErrException(ex)

        End Try

    End Sub

    '= マウスボタン処理(ListView REPALCE) ================================
    Private Sub lvwReplace_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwReplace.MouseClick
        Try
            '未選択なら帰る
            If Me.lvwReplace.ClickedIndex = -1 Then Exit Sub

            '右クリックは内容表示
            If e.Button = MouseButtons.Right Then
                ' The replace list restores the generic caption and shows all three extra copy
                ' items, undoing the search list's settings on the shared menu.
                Me.cmsCopy.Text = "コピー(&C)"
                Me.cmsCopyLine.Visible = True
                Me.cmsCopyFull.Visible = True
                Me.cmsCopyValue.Visible = True
                Me.cmsList.Show(System.Windows.Forms.Control.MousePosition)
            End If
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= MENU:ファイル(F)：出力Excel表示 ====================================
    Private Sub mnuExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExport.Click
        Try
            'Excel表示
            Export_Excel_File()

        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= MENU:ファイル(F)：ファイル選択 ====================================
    Private Sub mnuFileBrows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileBrows.Click
        Try
            'OpenFileDialog設定
            With Me.OpenFileDialog1
                ' sWordFile holds a folder, not a file: below it is set to the parent folder of
                ' the chosen file, and FormClosing saves it.
                .InitialDirectory = sWordFile                                       '初期フォルダ
                .FileName = ""                                                      '初期ファイル名
                .Multiselect = True                                                 '複数選択する
                .Filter = "Microsoft Word ファイル (*.doc;*.docx)|*.doc;*.docx"     '拡張子
                .Title = "ファイルの選択"

                'ダイアログ表示
                If .ShowDialog() <> DialogResult.OK Then Exit Sub

                '選択されたとき：フォルダを選択
                sWordFile = GetParentPath(.FileName)

                'ListBox設定
                Set_lvwSearch_Item(.FileNames)
            End With

        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= MENU:ファイル(F)：フォルダ選択 ====================================
    Private Sub mnuFolderBrows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFolderBrows.Click
        Try
            'FolderBrowserDialog設定
            With Me.FolderBrowserDialog1
                ' Starts in the last chosen folder; sWordDir is updated only when the dialog
                ' returns OK.
                .SelectedPath = sWordDir            '初期フォルダ
                .ShowNewFolderButton = False        'NewFolderButtonを隠す
                .Description = "フォルダの選択"

                'ダイアログ表示
                If .ShowDialog <> DialogResult.OK Then Exit Sub

                '選択されたとき：フォルダを選択
                sWordDir = .SelectedPath

                'ListBox設定
                Set_lvwSearch_Item(New String() {.SelectedPath})
            End With

        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= MENU:ファイル(F)：バージョン情報画面 ==============================
    Private Sub mnuVersion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuVersion.Click
        Try
            'フォームバージョン情報
            Show_FormVersion(False)
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= MENU:ファイル(F)：オプション画面 ==============================
    Private Sub mnuOption_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOption.Click
        Try
            'フォームオプション作成
            Me.Show_FormOption(Setting)
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= MENU:ファイル(F)：終了 ============================================
    Private Sub mnuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnd.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= MENU:編集(E)：文字変換 ==============================================
    Private Sub mnuWkana_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWkana.Click
        Try
            ' mnuWkana and mnuSkana put the same two Setting strings into the search and replace
            ' boxes in opposite order; mnuWeisu and mnuSeisu do the same with their pair.
            Me.cboSearch.Text = Setting.txtWkana                         '全角←→半角
            Me.cboReplace.Text = Setting.txtSkana
            ' All four preset menus force both flags on, whatever the user had set before.
            Me.chkWide.Checked = True                                       '全角
            Me.chkUpLow.Checked = True                                      '大小文字を区別する
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    Private Sub mnuSkana_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSkana.Click
        Try
            Me.cboSearch.Text = Setting.txtSkana                         '半角←→全角
            Me.cboReplace.Text = Setting.txtWkana
            Me.chkWide.Checked = True                                       '全角
            Me.chkUpLow.Checked = True                                      '大小文字を区別する
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    Private Sub mnuWeisu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWeisu.Click
        Try
            ' Same pattern as the kana pair, using the txtWeisu and txtSeisu settings.
            Me.cboSearch.Text = Setting.txtWeisu                         '小数→整数
            Me.cboReplace.Text = Setting.txtSeisu
            Me.chkWide.Checked = True                                       '全角
            Me.chkUpLow.Checked = True                                      '大小文字を区別する
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    Private Sub mnuSeisu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSeisu.Click
        Try
            Me.cboSearch.Text = Setting.txtSeisu                         '整数→小数
            Me.cboReplace.Text = Setting.txtWeisu
            Me.chkWide.Checked = True                                       '全角
            Me.chkUpLow.Checked = True                                      '大小文字を区別する
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= KEY_EVENT : ------------------------------------------------------------------------
    Private Sub cboReplace_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboReplace.KeyDown
        Try
            ' Enter in the replace box runs the replace; Enter in the search-side controls runs
            ' Search_Word through grpSearch_KeyDown instead.
            If e.KeyCode = Keys.Enter Then
                Replace_Word()
            End If

        Catch ex As Exception
            ErrException(ex)

        Finally
            'Cursor設定
            Me.Cursor = Cursors.Default

        End Try
    End Sub

    '= UI_EVENT : 検索(S) ========================================================
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            Search_Word()

        Catch ex As Exception
            ErrException(ex)

        Finally
            'Cursor設定
            Me.Cursor = Cursors.Default

        End Try
    End Sub

    '= UI_EVENT : 置換(R) ========================================================
    Private Sub btnReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplace.Click
        Try
            Replace_Word()

        Catch ex As Exception
            ErrException(ex)

        Finally
            'Cursor設定
            Me.Cursor = Cursors.Default

        End Try
    End Sub

    '= 開く ====================================================
    Private Sub cmsSearchOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsSearchOpen.Click
        Try
            Dim lvwObject As ListViewFile = Nothing

            ' Index 0 is the search tab; any other index uses the replace list. The same rule is
            ' used by the Open menus and the Files menu's enable logic.
            If tabSyori.SelectedIndex = 0 Then
                lvwObject = Me.lvwSearch
            Else
                lvwObject = Me.lvwReplace
            End If
            Shell_WordFile(lvwObject, False)

        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= 読み取り専用で開く ======================================
    Private Sub cmsSearchOpenReadOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsSearchOpenReadOnly.Click
        Try
            Dim lvwObject As ListViewFile = Nothing

            If tabSyori.SelectedIndex = 0 Then
                lvwObject = Me.lvwSearch
            Else
                lvwObject = Me.lvwReplace
            End If
            ' Same list choice as the Open item, but True asks Shell_WordFile for the read-only
            ' variant.
            Shell_WordFile(lvwObject, True)

        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= バックグラウンド処理 ====================================
    Private Sub cmsTaskTrayWindow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsTaskTrayWindow.Click
        Try
            ' Brings the window back from the tray menu; the form is not hidden or re-shown here.
            Me.WindowState = FormWindowState.Normal
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= 終了処理 ================================================
    Private Sub cmsEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsEnd.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= 全て選択 ================================================
    Private Sub cmsAllSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsAllSelect.Click
        Try
            ' The context menu and the Edit menu call the same Context_* methods, so both routes
            ' behave alike.
            Context_AllSelect()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= 削除 ====================================================
    Private Sub cmsDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsDel.Click
        Try
            Context_Del()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= コピー ==================================================
    Private Sub cmsCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsCopy.Click
        Try
            Context_Copy()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= コピー：フルパス ========================================
    Private Sub cmsCopyFull_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsCopyFull.Click
        Try
            Context_CopyFull()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= コピー：置換情報 ========================================
    Private Sub cmsCopyValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsCopyValue.Click
        Try
            Context_CopyValue()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= コピー：１行 ============================================
    Private Sub cmsCopyLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsCopyLine.Click
        Try
            Context_CopyLine()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= このメニューが押されたときに処理 : ファイル開く操作 ==========================
    '選択しているかオプションを切り替える：検索なら、置換
    Private Sub mnuFiles_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFiles.DropDownOpening
        Dim lvwChange As Syreza.ListViewFile = Nothing

        Try
            If Me.tabSyori.SelectedIndex = 0 Then
                lvwChange = Me.lvwSearch                    'Search
            Else
                lvwChange = Me.lvwReplace                   'Replace
            End If

            '選択されていたら、操作できる
            If lvwChange.SelectedItems.Count > 0 Then
                mnuOpen.Enabled = True                       'Wordファイル
                mnuOpenReadOnly.Enabled = True               'Wordファイル読み取り専用
            Else
                mnuOpen.Enabled = False                      'Wordファイル
                mnuOpenReadOnly.Enabled = False              'Wordファイル読み取り専用
            End If

            ' Export depends on the replace results whatever tab is showing, so it stays available
            ' from the search tab once results exist.
            If Me.lvwReplace.Items.Count > 0 Then
                mnuExport.Enabled = True        'Excelファイル表示
            Else
                mnuExport.Enabled = False        'Excelファイル表示
            End If

        Catch ex As Exception
            ErrException(ex)

        Finally
            ' Clears the local reference on every path out, including after an exception.
            lvwChange = Nothing

        End Try
    End Sub

    '= MENU:ファイル：Wordファイルを開く ==========================
    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        Try
            If Me.tabSyori.SelectedIndex = 0 Then
                Shell_WordFile(Me.lvwSearch, False)
            Else
                Shell_WordFile(Me.lvwReplace, False)
            End If
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= MENU:ファイル：Wordファイルを開く ==========================
    Private Sub mnuOpenReadOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpenReadOnly.Click
        Try
            If Me.tabSyori.SelectedIndex = 0 Then
                Shell_WordFile(Me.lvwSearch, True)
            Else
                Shell_WordFile(Me.lvwReplace, True)
            End If
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= MENU:ファイル：全て選択 ==========================
    Private Sub mnuAllSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAllSelect.Click
        Try
            Context_AllSelect()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= MENU:ファイルを開く：削除 ==========================
    Private Sub mnuDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDel.Click
        Try
            Context_Del()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= このメニューが押されたときに処理 : ファイル開く操作 ==========================
    '表示項目を変更
    '   コピー時、オマケ項目を表示するか
    'Replace, Search両方で実行するが、tabSyori状態が大本なので、Viewの個別処理は不要．
    Private Sub mnuEdits_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdits.DropDownOpening
        Try
            Dim bolReplace As Boolean

            ' The extra copy items apply to the replace tab only.
            If Me.tabSyori.SelectedIndex = 0 Then
                bolReplace = False
            Else
                bolReplace = True
            End If

            '置換後の項目設定
            mnuCopyLine.Visible = bolReplace
            mnuCopyFull.Visible = bolReplace
            mnuCopyValue.Visible = bolReplace

        Catch ex As Exception
            ErrException(ex)

        End Try
    End Sub

    'コピー [Ctrl]+[C] ==========
    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        Try
            Context_Copy()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    'コピー:１行 ================
    Private Sub mnuCopyLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyLine.Click
        Try
            Context_CopyLine()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    'コピー:フルパス ============
    Private Sub mnuCopyFull_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyFull.Click
        Try
            Context_CopyFull()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    'コピー:置換情報 ============
    Private Sub mnuCopyValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyValue.Click
        Try
            Context_CopyValue()
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    'テンプレート読み込み ============
    Private Sub mnuLoadTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadTemplate.Click
        Try
            'OpenFileDialog設定
            With Me.OpenFileDialog1
                .InitialDirectory = sTemplateFile                                            '初期フォルダ
                .FileName = ""                                                          '初期ファイル名
                .Multiselect = False                                                    '複数選択しない
                .Filter = "Microsoft Excel ファイル (*.xls;*.xlsx)|*.xls;*.xlsx"        '拡張子
                .Title = "ファイルの選択"

                'ダイアログ表示
                If .ShowDialog() <> DialogResult.OK Then Exit Sub

                'ListBox設定
                sTemplateFile = GetParentPath(.FileName)    'TempateFileへ代入
                Get_LoadTemplate(.FileName)

            End With
        Catch ex As Exception
            ErrException(ex)
        End Try
    End Sub

    '= タブ状態変更 : Focus ========================================
    Private Sub tabSyori_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabSyori.SelectedIndexChanged
        'Focus位置
        Select Case Me.tabSyori.SelectedIndex
            Case 0
                Me.cboSearch.Focus()
            Case 1
                Me.cboReplace.Focus()
        End Select
    End Sub

    '= パネル入場以降 : ステータス表示 =============================
    Private Sub grpSearch_GotFocus(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles chkUpLow.GotFocus, chkWide.GotFocus, btnSearch.GotFocus, _
                                                                        cboSearch.GotFocus, cboUpDown.GotFocus, grpSearch.GotFocus, _
                                                                        lvwSearch.GotFocus, chkRegEx.GotFocus, chkSearchWord.GotFocus, _
                                                                        chkSearchShape.GotFocus, chkSearchTable.GotFocus
        Dim sName As String

        ' A non-empty label means another control's hint is still showing; the first hint stays
        ' until a LostFocus handler clears it.
        If Me.tssLabel.Text <> "" Then Exit Sub                'ステータスバー表示

        ' The sender is typed as Object and Option Strict is not turned on, so Name is resolved at
        ' run time; each handled control is then matched by comparing names.
        sName = sender.Name.ToString                          'コントロール

        If btnSearch.Name = sName Then                          'ボタン
            'ステータス表示
            Me.tssLabel.Text = "検索を開始します。" & Chr(32)
        ElseIf cboSearch.Name = sName Then                'コンボボックス 
            ' The hint for the same box depends on whether the regular-expression checkbox is on.
            ' For example, with it off, the hint explains that terms split by | are searched as
            ' separate conditions.
            If Me.chkRegEx.Checked = True Then
                'ステータス表示
                Me.tssLabel.Text = "正規表現を利用して検索可能です。" & Chr(32)
            Else
                'ステータス表示
                Me.tssLabel.Text = """|""で区切ると複数条件で検索可能です。" & Chr(32)
            End If
        ElseIf cboUpDown.Name = sName Then                  'コンボボックス
            'ステータス表示
            Me.tssLabel.Text = "下：上から下に検索します。　上：下から上に検索します。"
        ElseIf chkUpLow.Name = sName Then                          'チェックボックス
            'ステータス表示
            Me.tssLabel.Text = "[A]と[a]を区別します。"
        ElseIf chkWide.Name = sName Then                          'チェックボックス
            'ステータス表示
            Me.tssLabel.Text = "[A]と[Ａ]を区別します。"
        ElseIf Me.lvwSearch.Name = sName Then
            'ステータス表示
            Me.tssLabel.Text = "ファイル、フォルダをDrag＆Dropで追加可能です。" & Chr(32)
        ElseIf Me.chkRegEx.Name = sName Then
            'ステータス表示
            Me.tssLabel.Text = "正規表現で検索します。" & Chr(32)
        ElseIf Me.chkSearchWord.Name = sName Then
            'ステータス表示
            Me.tssLabel.Text = "セルを検索対象にします。" & Chr(32)
        ElseIf Me.chkSearchShape.Name = sName Then
            'ステータス表示
            Me.tssLabel.Text = "シェイプ内を検索対象にします。" & Chr(32)
        ElseIf Me.chkSearchTable.Name = sName Then
            'ステータス表示
            Me.tssLabel.Text = "テーブル内を検索対象にします。" & Chr(32)

        End If
    End Sub

    '= パネル退場以降 : ステータス表示 =============================
    Private Sub grpSearch_LostFocus(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) Handles chkUpLow.LostFocus, chkWide.LostFocus, btnSearch.LostFocus, _
                                                                         cboSearch.LostFocus, cboUpDown.LostFocus, grpSearch.LostFocus, _
                                                                         lvwSearch.LostFocus, chkRegEx.LostFocus, chkSearchWord.LostFocus, _
                                                                         chkSearchShape.LostFocus, chkSearchTable.LostFocus
        'ステータスバー表示
        Me.tssLabel.Text = ""
    End Sub

    '= KEY_EVENT : ------------------------------------------------------------------------
    Private Sub grpSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grpSearch.KeyDown, chkUpLow.KeyDown, chkWide.KeyDown, cboSearch.KeyDown, cboUpDown.KeyDown, chkRegEx.KeyDown, chkSearchWord.KeyDown, chkSearchShape.KeyDown, chkSearchTable.KeyDown
        Try
            ' Enter in any search-side control starts a search; lvwSearch and btnSearch are not in
            ' this handler's list.
            If e.KeyCode = Keys.Enter Then
                Search_Word()
            End If

        Catch ex As Exception
            ErrException(ex)

        Finally
            'Cursor設定
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    '= パネル入場以降 : ステータス表示 =============================
    Private Sub grpReplace_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReplace.GotFocus, txtSearch.GotFocus, _
                                                                                                    cboReplace.GotFocus, grpReplace.GotFocus, lvwReplace.GotFocus
        Dim sName As String

        ' Same first-hint-wins guard as grpSearch_GotFocus; grpReplace_LostFocus clears the label
        ' so the next control can set it.
        If Me.tssLabel.Text <> "" Then Exit Sub                'ステータスバー表示

        sName = sender.Name.ToString                          'コントロール

        If btnReplace.Name = sName Then                          'ボタン
            'ステータス表示
            Me.tssLabel.Text = "置換を開始します。" & Chr(32)
        ElseIf txtSearch.Name = sName Then                         '検索条件
            'ステータス表示
            Me.tssLabel.Text = "検索条件"
        ElseIf cboReplace.Name = sName Then                        '置換条件
            ' The replace hint also follows chkRegEx, a search-side checkbox. Without regex, it
            ' warns that pipe-split replace terms must match the search terms in number.
            If Me.chkRegEx.Checked = True Then
                'ステータス表示
                Me.tssLabel.Text = "置換条件を入力します。"
            Else
                'ステータス表示
                Me.tssLabel.Text = """|""で区切ると複数条件で置換可能です。ただし、検索条件と同じ数の条件が必要です。" & Chr(32)
            End If
        ElseIf lvwReplace.Name = sName Then
            'ステータス表示
            Me.tssLabel.Text = "ダブルクリックで対象セルにあわせてファイルを開きます。"

        End If
    End Sub

    '= パネル退場以降 : ステータス表示 =============================
    Private Sub grpReplace_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReplace.LostFocus, txtSearch.LostFocus, _
                                                                                                  cboReplace.LostFocus, grpReplace.LostFocus, lvwReplace.LostFocus
        'ステータスバー表示
        Me.tssLabel.Text = ""
    End Sub

    '= 正規表現:  ============================================="
    Private Sub chkRegEx_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRegEx.CheckedChanged
        ' With regex on, the full-width/half-width option is disabled and the regex sample button
        ' enabled; turning regex off reverses both.
        If chkRegEx.Checked Then
            chkWide.Enabled = False         '全角半角を無視
            btnRegSample.Enabled = True     '正規表現ボタン
        Else
            chkWide.Enabled = True
            btnRegSample.Enabled = False
        End If
    End Sub

End Class
