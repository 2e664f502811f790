' Runs the form's search-and-replace workflow over files listed in two list views: one of files to
' search, one of results. Search_Word copies the criteria and file paths into the shared tBgw
' state and hands the search to clsSearch. Replace_Word then checks that the on-screen criteria
' still match that state, fills each result row's preview through Check_Replace and
' Replace_Target, copies the selected rows into tBgw.tReplace and runs clsReplace. Other members
' load search and replace keywords from an Excel template, copy or remove list rows, edit options,
' and adjust search-box text and the option panel.
Partial Public Class Form1

    Inherits Syreza.BaseForm

    '------------------------------------------------------------
	' 変数定義

	'----------------------------------------------------------------------
	'// 読み込みクリック
	Private Sub Get_LoadTemplate(ByVal sPath As String)

		Dim iCol As Integer
		Dim iRow As Integer
		Dim xlSheets As Object = Nothing
		Dim xlSheet As Object = Nothing
		Dim xlRange As Object = Nothing
		Dim bState As Boolean = True
		' Object, not Array: a single cell's Value is a scalar and is refused below, not cast.
		Dim vValues As Object = Nothing

		' Reads the first worksheet of the workbook at sPath and loads its two columns into the
		' search and replace boxes. Column 1 becomes the search keywords and column 2 the
		' replacement keywords.
		Try
			'// 開く
			OfficeUtil.XLS_Open_File(sPath, 0, True, False, False, "")

			If OfficeUtil.xlBook Is Nothing Then
				MessageBox.Show("ファイルが読み込めませんでした。" & vbCrLf & sPath, AppUtil.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Exit Try
			End If

			xlSheets = OfficeUtil.xlBook.Worksheets
			xlSheet = xlSheets.Item(1)
			' The last used column and row come back through the ByRef arguments iCol and iRow,
			' and they set the range read below.
			OfficeUtil.XLS_Last_Cell(xlSheet, iCol, iRow)

			' Only a sheet of exactly two columns is accepted, because the code reads only column
			' 1 (search) and column 2 (replace).
			If iCol <> 2 Then
				bState = False
			End If

			With xlSheet
				xlRange = .Range(.Cells(1, 1), .Cells(iRow, iCol))

				If IsArray(xlRange.Value) Then
					vValues = xlRange.Value
				Else
					bState = False
				End If
			End With

			If bState = False Then
				MessageBox.Show("ファイルが読み込めませんでした。" & vbCrLf & sPath, AppUtil.Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Exit Try
			End If

			Dim iCnt As Integer = 1

			Dim sbSearch As New System.Text.StringBuilder()

			' Excel returns a multi-cell Range.Value as a 1-based 2-D array, so GetValue(row,
			' column) starts at 1. Example: rows ("cat","dog") and ("red","blue") give search
			' "cat|red" and replace "dog|blue", which is the "|" format Replace_Target splits.
			For iY As Integer = 1 To iRow
				sbSearch.Append(CheckUtil.IsNothingEx(vValues.GetValue(iY, iCnt), "") & "|")
			Next
			' Drops the trailing "|" left by the last row's append.
			sbSearch.Remove(sbSearch.Length - 1, 1)

			iCnt = 2

			Dim sbReplace As New System.Text.StringBuilder()

			For iY As Integer = 1 To iRow
				sbReplace.Append(CheckUtil.IsNothingEx(vValues.GetValue(iY, iCnt), "") & "|")
			Next
			sbReplace.Remove(sbReplace.Length - 1, 1)

			cboSearch.Text = sbSearch.ToString
			cboReplace.Text = sbReplace.ToString

			sbSearch = Nothing
			sbReplace = Nothing

		Finally

			OfficeUtil.MRComObject(xlRange)
			OfficeUtil.MRComObject(xlSheet)
			OfficeUtil.MRComObject(xlSheets)

			' This runs after every path, including the early Exit Try and an exception, so Excel
			' is always closed.
			OfficeUtil.XLS_Close_App()

		End Try

	End Sub

	''' <summary>
	''' Copies the full paths of the selected search-list files, one per line, but only while the
	''' search tab is shown.
	''' </summary>
	Private Sub Context_Copy()
		Dim Buf As System.Text.StringBuilder = New System.Text.StringBuilder
		Dim lvwItem As ListViewItem
		If Me.tabSyori.SelectedIndex = 0 Then
			For Each lvwItem In Me.lvwSearch.SelectedItems
				'//--------------------------------------------------------------
				'// ディレクトリ＋ファイル名
				Buf.AppendLine(FileUtil.CombinePath(lvwItem.Text, lvwItem.SubItems(C_S_COL_NAME).Text))
			Next
			If Buf.Length <> 0 Then
				Clipboard.SetText(Buf.ToString)
			End If
		End If
	End Sub

	''' <summary>
	''' Copies each selected result row as row number, folder, file name, target and value, each
	''' followed by a tab, with one line per row, for pasting into a spreadsheet.
	''' </summary>
	Private Sub Context_CopyLine()
		Dim Buf As System.Text.StringBuilder = New System.Text.StringBuilder
		Dim lvwItem As ListViewItem
		For Each lvwItem In Me.lvwReplace.SelectedItems
			'//--------------------------------------------------------------
			'// 行
			Buf.Append(lvwItem.SubItems(C_R_COL_NO).Text & vbTab)
			'//--------------------------------------------------------------
			'// ディレクトリ
			Buf.Append(lvwItem.SubItems(C_R_COL_PATH).Text & vbTab)
			'//--------------------------------------------------------------
			'// ファイル名
			Buf.Append(lvwItem.SubItems(C_R_COL_NAME).Text & vbTab)
			'//--------------------------------------------------------------
			'// 対象
			Buf.Append(lvwItem.SubItems(C_R_COL_TARGET).Text & vbTab)
			'//--------------------------------------------------------------
			'// 値
			Buf.Append(lvwItem.SubItems(C_R_COL_VALUE).Text & vbTab)
			Buf.AppendLine()
		Next
		If Buf.Length <> 0 Then Clipboard.SetText(Buf.ToString)
	End Sub

	''' <summary>
	''' Copies the full path (folder plus file name) of each selected result row, one per line.
	''' </summary>
	Private Sub Context_CopyFull()
		Dim Buf As System.Text.StringBuilder = New System.Text.StringBuilder
		Dim lvwItem As ListViewItem
		For Each lvwItem In Me.lvwReplace.SelectedItems
			'//--------------------------------------------------------------
			'// ディレクトリ＋ファイル名
			Buf.AppendLine(FileUtil.CombinePath(lvwItem.SubItems(C_R_COL_PATH).Text, lvwItem.SubItems(C_R_COL_NAME).Text))
		Next
		If Buf.Length <> 0 Then Clipboard.SetText(Buf.ToString)
	End Sub

	''' <summary>
	''' Copies the value column of each selected result row, one per line.
	''' </summary>
	Private Sub Context_CopyValue()
		Dim Buf As System.Text.StringBuilder = New System.Text.StringBuilder
		Dim lvwItem As ListViewItem
		For Each lvwItem In Me.lvwReplace.SelectedItems
			Buf.AppendLine(lvwItem.SubItems(C_R_COL_VALUE).Text)
		Next
		If Buf.Length <> 0 Then Clipboard.SetText(Buf.ToString)
	End Sub

	''' <summary>
	''' Removes the selected rows from whichever list belongs to the current tab: tab 0 is the
	''' search list, and any other tab is the result list.
	''' </summary>
	Private Sub Context_Del()
		Dim ObjList As ListViewFile = Nothing
		If Me.tabSyori.SelectedIndex() = 0 Then
			ObjList = Me.lvwSearch
		Else
			ObjList = Me.lvwReplace
		End If
		ObjList.SelectedItemRemove()
		ObjList = Nothing
	End Sub

	''' <summary>
	''' Selects every row of the list on the current tab, chosen the same way as in Context_Del.
	''' </summary>
	Private Sub Context_AllSelect()
		Dim ObjList As ListViewFile = Nothing
		If Me.tabSyori.SelectedIndex() = 0 Then
			ObjList = Me.lvwSearch
		Else
			ObjList = Me.lvwReplace
		End If
		ObjList.SelectAllItem()
		ObjList = Nothing
	End Sub


	'----------------------------------------------------------------------
	'// 検索開始処理
	Private Function Search_Word() As Boolean

		Dim bRet As Boolean = False

		' Nothing runs unless there is at least one file in the list and the search text is not
		' empty; either failure warns and returns False.
		If Me.lvwSearch.Items.Count <= 0 Then
			MsgBox("Wordファイルが指定されていません。" & vbCrLf & _
			 "Wordファイル もしくは フォルダ をリストにドラッグ＆ドロップして追加してください。", _
			  MsgBoxStyle.Exclamation, AppUtil.Title)
			Exit Function
		End If

		If Me.cboSearch.Text = "" Then
			MsgBox("検索条件が入力されていません。", MsgBoxStyle.Exclamation, AppUtil.Title)
			Exit Function
		End If

		Me.Cursor = Cursors.AppStarting

		'//結果をクリア
		Me.lvwReplace.Items.Clear()

		'//列ソート
		Me.listViewItemSorter.Column = C_R_COL_NO
		Me.listViewItemSorter.Order = SortOrder.Ascending
		' Results are cleared and the sort is reset to ascending row number before the search adds
		' new rows.
		Me.lvwReplace.Sort()

		'//オプションを設定する
		Setting.chkSearchWord = Me.chkSearchWord.Checked
		Setting.chkSearchShape = Me.chkSearchShape.Checked
		Setting.chkSearchTable = Me.chkSearchTable.Checked
		Me.tssLabel.Text = "検索を開始します。"
		Refresh()

		'//処理対象数分ダイアログを表示する
		Dim objDialog As New frmDialog
		objDialog.Text = "検索中"

		ControlUtil.FrmParentCenter(Me, objDialog)

		'// ダイアログを表示する
		objDialog.Owner = Me
		' The dialog is shown modelessly so the form code keeps running, and the dialog is passed
		' to the search call below.
		objDialog.Show()
		objDialog.Refresh()

		'//メニュータブは使用不可
		Me.tabSyori.Enabled = False
		' The tabs and menu stay disabled until the search call returns, which blocks a second
		' start or a tab change meanwhile.
		Me.MenuStrip1.Enabled = False

		'//置換転記
		Me.txtSearch.Text = Me.cboSearch.Text

		'//置換タブに移動する
		Me.tabSyori.SelectedIndex = 1
		Me.cboReplace.Focus()
		Refresh()

		'//バックグラウンド処理へデータ受け渡し
		tBgw.cmbSearch = Me.cboSearch.Text
		' These tBgw values are the snapshot of the criteria that Replace_Word later compares with
		' the controls. Changing any of them after a search forces a new search.
		tBgw.chkUpLow = Me.chkUpLow.Checked
		tBgw.chkWide = Me.chkWide.Checked
		tBgw.chkRegEx = Me.chkRegEx.Checked
		tBgw.cboUpDown = Me.cboUpDown.SelectedIndex
		tBgw.aFile = New Collections.ArrayList

		'//中断フラグ
		tBgw.bCancel = False

		Dim lv As ListViewItem

		'//リストからファイルを追加
		For Each lv In Me.lvwSearch.Items
			' The file list is built as full paths in list order.
			tBgw.aFile.Add(FileUtil.CombinePath(lv.Text, lv.SubItems(C_S_COL_NAME).Text))
		Next

		lv = Nothing

		clsSearch.StatusLabel = Me.tssLabel
		clsSearch.ListViewRep = Me.lvwReplace
		clsSearch.WindowState = Me.WindowState

		'//ワード検索開始
		bRet = clsSearch.Search_Word_Files(objDialog)

		' From here on the search call has returned, so the UI is restored whatever the result
		' was.
		Me.Cursor = Cursors.Default

		objDialog.Dispose()

		Me.tabSyori.Enabled = True
		Me.MenuStrip1.Enabled = True

		' bCancel was reset to False before the search, so True here means the run was
		' interrupted.
		If tBgw.bCancel Then
			Me.tssLabel.Text = "検索を中断しました。"
		Else
			Me.tssLabel.Text = "検索を終了しました。[件数：" & Me.lvwReplace.Items.Count & "]"
		End If
		' On failure the user is moved back to the search tab to change the criteria.
		If bRet Then
			Me.cboReplace.Focus()
		Else
			Me.tabSyori.SelectedIndex = 0
			Me.cboSearch.Focus()
		End If

		'//リストの位置を初期化する
		With Me.lvwReplace
			If .Items.Count > 0 Then
				If .CanFocus = True Then
					' The list scrolls back to the first result row, but only when rows exist and
					' the list can take focus.
					.TopItem = .Items(0)
				End If
			End If
		End With

		'//検索文字を検索履歴に追加する
		With Me.cboSearch
			' New search text goes to the top of the history only if no item matches it exactly,
			' so the history holds no duplicates.
			If .FindStringExact(.Text) < 0 Then
				.Items.Insert(0, .Text)
			End If
		End With

		Return bRet

	End Function

	'----------------------------------------------------------------------
	'// 置換開始処理
	Private Function Replace_Word() As Boolean

		Dim bRet As Boolean
		Dim cnt As Integer = 0
		Dim lv As ListViewItem

		' The text, direction, case, width and regex options must all equal the values stored by
		' the last search; otherwise the results could belong to different criteria and the user
		' is told to search again.
		bRet = True

		'//同じでないとエラー
		If tBgw.cmbSearch <> Me.cboSearch.Text Then
			bRet = False
		ElseIf tBgw.cboUpDown <> Me.cboUpDown.SelectedIndex Then
			bRet = False
		ElseIf tBgw.chkUpLow <> Me.chkUpLow.Checked Then
			bRet = False
		ElseIf tBgw.chkWide <> Me.chkWide.Checked Then
			bRet = False
		ElseIf tBgw.chkRegEx <> Me.chkRegEx.Checked Then
			bRet = False
		End If

		If bRet = False Then
			MsgBox("検索条件と検索結果が一致しません。再度検索してください。", _
			  MsgBoxStyle.Exclamation, AppUtil.Title)
			Exit Function
		End If

		' In plain mode the nth search keyword is replaced by the nth replacement keyword, so both
		' "|" lists need the same count. In regex mode the replacement text is used whole.
		If tBgw.chkRegEx = False Then
			If Split(Me.cboSearch.Text, "|").Length <> Split(Me.cboReplace.Text, "|").Length Then
				MsgBox("検索と置換のキーワードの数が一致しません。", _
				  MsgBoxStyle.Exclamation, AppUtil.Title)
				Exit Function
			End If
		End If

		' Set before Check_Replace, because Replace_Target reads tBgw.cmbReplace to build each
		' preview.
		tBgw.cmbReplace = Me.cboReplace.Text

		'// 検査する
		Check_Replace()

		cnt = 0
		' Only selected rows whose background is not C_ROW_REPLACE are counted. Example: 5
		' selected rows with 2 in that colour give cnt 3, and tReplace becomes indices 0 to 2.
		For Each lv In Me.lvwReplace.SelectedItems
			If lv.BackColor.ToArgb <> C_ROW_REPLACE.ToArgb Then
				cnt += 1
			End If
		Next
		lv = Nothing

		If cnt = 0 Then
			MsgBox("置換対象がありません。", _
			  MsgBoxStyle.Exclamation, AppUtil.Title)
			Exit Function
		End If

		Dim oMsg As MsgBoxResult = MsgBox(cnt & " 件置換しますがよろしいですか？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, AppUtil.Title)

		If oMsg <> MsgBoxResult.Yes Then Exit Function '//キャンセル

		Me.Cursor = Cursors.WaitCursor

		Me.tssLabel.Text = "置換を開始します。"
		Refresh()

		'//ダイアログを開く
		Dim objDialog As New frmDialog()
		objDialog.Text = "置換中"

		ControlUtil.FrmParentCenter(Me, objDialog)

		'// ダイアログを表示する
		objDialog.Owner = Me
		objDialog.Show()
		objDialog.Refresh()

		'//メニュータブは使用不可
		Me.tabSyori.Enabled = False
		Me.MenuStrip1.Enabled = False
		Refresh()

		'//初期化
		tBgw.sResultMsg = ""

		'//バックアップする
		tBgw.chkBackup = Setting.chkBackup
		tBgw.chkReplaceBC = Setting.chkReplaceBC
		tBgw.cReplaceBC = Setting.cReplaceBC
		tBgw.chkListDelete = Setting.chkListDelete
		tBgw.chkReadOnlyRep = Setting.chkReadOnlyRep

		'//中断フラグ
		tBgw.bCancel = False

		'//対象をカウントする
		ReDim tBgw.tReplace(cnt - 1)

		'//置換対象
		Me.lvwReplace.BeginUpdate()

		Me.lvwReplace.Refresh()

		' The user's sort is saved here and restored in Finally. Sorting by row number first means
		' SelectedItems is walked in row-number order, so tReplace is filled in that order.
		Dim col As Integer = Me.listViewItemSorter.Column
		Dim ord As SortOrder = Me.listViewItemSorter.Order

		Me.listViewItemSorter.Column = C_R_COL_NO
		Me.listViewItemSorter.Order = SortOrder.Ascending
		Me.lvwReplace.Sort()

		cnt = 0

		'// AllData
		For Each lv In Me.lvwReplace.SelectedItems

			' This is the same colour test as the counting loop, so cnt ends equal to the array
			' size set by ReDim.
			If lv.BackColor.ToArgb() <> C_ROW_REPLACE.ToArgb() Then

				With tBgw

					.tReplace(cnt).Path = lv.SubItems(C_R_COL_PATH).Text
					.tReplace(cnt).Name = lv.SubItems(C_R_COL_NAME).Text
					.tReplace(cnt).Target = lv.SubItems(C_R_COL_TARGET).Text
					.tReplace(cnt).Value = lv.SubItems(C_R_COL_VALUE).Text
					.tReplace(cnt).RepValue = lv.SubItems(C_R_COL_REP_VALUE).Text
					' Row holds the item's index in the row-number order set above, not in the
					' user's restored sort.
					.tReplace(cnt).Row = lv.Index
					.tReplace(cnt).Position = lv.SubItems(C_R_COL_POSITION).Text

					cnt += 1

				End With

			End If

		Next

		lv = Nothing

		clsReplace.StatusLabel = Me.tssLabel
		clsReplace.ListViewRep = Me.lvwReplace

		' Finally re-enables the UI, restores the sort and ends BeginUpdate even if the replace
		' call throws.
		Try
			'//置換開始
			clsReplace.Replace_Word_File(objDialog)

		Finally

			Me.Cursor = Cursors.Default

			objDialog.Dispose()

			Me.tabSyori.Enabled = True
			Me.MenuStrip1.Enabled = True

			With Me.listViewItemSorter
				.Column = col
				.Order = ord
			End With

			Me.lvwReplace.Sort()

			Me.lvwReplace.EndUpdate()
			Me.lvwReplace.Focus()
		End Try

		' A non-empty tBgw.sResultMsg after the run is shown after an explanatory heading. The
		' completion message is shown only when there is no failure text and the setting asks for
		' it.
		If tBgw.sResultMsg <> "" Then
			tBgw.sResultMsg = "いくつかの置換に失敗しました。以下の理由が考えられます。" & vbCrLf & vbCrLf & tBgw.sResultMsg
			MsgBox(tBgw.sResultMsg, MsgBoxStyle.Exclamation, AppUtil.Title)
		Else
			If Setting.chkFinishMsg = True Then
				MsgBox("置換が完了しました。", MsgBoxStyle.Information, AppUtil.Title)
			End If
		End If

		Me.tssLabel.Text = "置換を終了しました。"

		'//検索文字を検索履歴に追加する
		With Me.cboReplace
			' The replacement text is added to its history under the same no-duplicate rule as the
			' search history.
			If .FindStringExact(.Text) < 0 Then
				.Items.Insert(0, .Text)
			End If
		End With

	End Function


	''' <summary>
	''' Opens the options dialog on oSetting. Only when the dialog reports changed values are the
	''' settings written to the ini file and the tray-icon mode switched.
	''' </summary>
	Private Sub Show_FormOption(Optional ByRef oSetting As clsSetting = Nothing)

		Dim objDialog As New frmOption

		With objDialog
			.Setting = oSetting
			.Text = "環境設定"
			.ShowDialog()
			If .UpdateValues = True Then
				IniUtil.Set_OptionSetting(oSetting, AppUtil.Path.Ini)

				If oSetting.chkTaskIcon = True Then
					Me.NotifyIcon = TaskIconType.Minimized
				Else
					Me.NotifyIcon = TaskIconType.None
				End If

			End If
			.Dispose()
		End With

	End Sub


	''' <summary>
	''' Appends text to the search box, then puts the caret at the end with no selection so typing
	''' continues after the added text.
	''' </summary>
	Private Sub Add_cboSearch_Text(ByVal sText As String)
		Me.cboSearch.Text = Me.cboSearch.Text & sText
		Me.cboSearch.Focus()

		Me.cboSearch.SelectionStart = Me.cboSearch.Text.Length
		Me.cboSearch.SelectionLength = 0

	End Sub

	''' <summary>
	''' Expands or collapses the search option group between two fixed heights. The group is
	''' disabled while collapsed, and the button shows "-" or "+" to match.
	''' </summary>
	Private Sub SetSearchOptionDisp(bVisible As Boolean)
		With Me.grpSearchOption
			If bVisible = True Then
				.Height = C_SEARCH_MAX
				.Enabled = True

				Me.btnSearchOption.Text = "-"
			Else
				.Height = C_SEARCH_MIN
				.Enabled = False
				Me.btnSearchOption.Text = "+"
			End If
		End With
	End Sub

	''' <summary>
	''' Recomputes the preview replacement for every result row not coloured C_ROW_REPLACE. Rows
	''' with that colour keep their existing text.
	''' </summary>
	Private Function Check_Replace() As Boolean

		Dim lvwItem As ListViewItem

		'// AllData
		For Each lvwItem In Me.lvwReplace.Items

			If lvwItem.BackColor.ToArgb() <> C_ROW_REPLACE.ToArgb() Then

				' The replaced-value column gets a preview of each not-yet-replaced row. It is later passed on as
				' RepValue.
				lvwItem.SubItems(C_R_COL_REP_VALUE).Text = Replace_Target(lvwItem.SubItems(C_R_COL_VALUE).Text)

			End If

		Next
		lvwItem = Nothing

	End Function

	'----------------------------------------------------------------------
	'// ターゲットの行を置換する
	Private Function Replace_Target(ByVal sTarget As String) As String

		' Returns sTarget with the tBgw search applied. If the pattern cannot be built, it shows
		' the error and returns the input unchanged.
		Dim cnt As Integer
		Dim i As Integer
		Dim sChar As String
		Dim sNext As String
		Dim Mtc As System.Text.RegularExpressions.Match
		Dim sResult As String = sTarget
		Dim aSearch() As String
		Dim aReplace() As String
		Dim sbMarked As System.Text.StringBuilder

		' In regex mode the whole search text is one pattern, and every match is replaced in a
		' single pass with the whole replacement text.
		If tBgw.chkRegEx = True Then

			Try
				Make_Regex(tBgw.cmbSearch, tBgw.chkWide, tBgw.chkUpLow, False, tBgw.chkRegEx)
			Catch ex As Exception
				MessageBox.Show(ex.Message, "正規表現エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Replace_Target = sTarget
				Exit Function
			End Try

			sResult = oRegExp.Replace(sResult, tBgw.cmbReplace)

		Else

			' Keyword pair cnt maps aSearch(cnt) to aReplace(cnt). Replace_Word has already
			' checked that both lists have the same count in this mode.
			aSearch = Split(tBgw.cmbSearch, "|")
			aReplace = Split(tBgw.cmbReplace, "|")

			' Each replacement character is followed by a marker (vbNullChar, which document text
			' never holds, unlike a tab), so later search pairs cannot match text that an earlier
			' pair produced. Example: search "a|b", replace "b|c" turns "ab" into "b\0b", then
			' "b\0c\0", and finally "bc" rather than "cc".
			For cnt = 0 To UBound(aSearch)
				sbMarked = New System.Text.StringBuilder

				For Each sChar In aReplace(cnt).ToCharArray
					sbMarked.Append(sChar & vbNullChar)
				Next
				aReplace(cnt) = sbMarked.ToString
				Try
					' Make_Regex is rebuilt for each keyword; the per-pair search below uses
					' oRegExp.
					Make_Regex(aSearch(cnt), tBgw.chkWide, tBgw.chkUpLow, False, tBgw.chkRegEx)
				Catch ex As Exception
					MessageBox.Show(ex.Message, "正規表現エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
					Replace_Target = sTarget
					Exit Function
				End Try
				' Each keyword scans the text from the start, including text left by earlier
				' pairs.
				i = 0

				Do
					Mtc = oRegExp.Match(sResult, i)

					If Mtc.Success = False Then
						Exit Do
					End If

					sNext = ""
					' The character right after the match is read; at the end of the text it stays
					' empty.
					If sResult.Length > Mtc.Index + Mtc.Length Then
						sNext = sResult.Substring(Mtc.Index + Mtc.Length, 1)
					End If

					' A match followed by the marker is text inserted by an earlier pair, so it is
					' left as is.
					If sNext <> vbNullChar Then
						' The call replaces exactly one match, starting at this match's index, so
						' only this occurrence changes.
						sResult = oRegExp.Replace(sResult, aReplace(cnt), 1, Mtc.Index)
					End If

					' The next scan starts after the inserted replacement, or after a match left as
					' is, so neither is matched again; an empty match moves on one more character.
					i = Mtc.Index + If(sNext <> vbNullChar, aReplace(cnt).Length, Mtc.Length) + If(Mtc.Length = 0, 1, 0)
					' Example: "aXa" with "a"→"bb", marked as four characters. The first match
					' becomes "b\0b\0Xa" and i = 4. The next match at 5 is replaced, giving length
					' 9 and i = 9, and Match at 9 then fails.
					If i > sResult.Length Then Exit Do

				Loop

			Next

			' This removes the markers once all pairs are done; the result is the plain
			' replaced text.
			sResult = Replace(sResult, vbNullChar, "")

		End If

		' This single result value serves as both the preview and the RepValue passed to the
		' replace run.
		Replace_Target = sResult

	End Function

End Class
