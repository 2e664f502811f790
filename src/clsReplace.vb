' Runs a batch of Word text replacements described by the tBgw.tReplace entries and reports each
' outcome in a list view and a status label. Replace_Word_File walks the entries in order. It
' opens a document through Replace_Word_Open only when the file path changes, then sends each
' entry to Replace_Table, Replace_Shape or Replace_Words, depending on its Target text. Row back
' colours in ListViewRep record each entry's status, and the optional list cleanup reads them
' afterwards. StatusLabel and ListViewRep are shared and must be assigned before the batch starts,
' and the shared wdDoc/wdApp objects always refer to the document that is currently open.
Option Strict Off
Option Explicit On

Friend Class clsReplace

    ''' <summary>
    ''' Status label that is rewritten with the file name and a progress count for every entry.
    ''' </summary>
    Private Shared _StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Public Shared Property StatusLabel() As System.Windows.Forms.ToolStripStatusLabel
        Get
            StatusLabel = _StatusLabel
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolStripStatusLabel)
            _StatusLabel = Value
        End Set
    End Property

    ''' <summary>
    ''' List whose rows are addressed by each entry's Row index; a row's back colour doubles as that
    ''' entry's replace status.
    ''' </summary>
    Private Shared _ListViewRep As ListViewFile
    Public Shared Property ListViewRep() As ListViewFile
        Get
            ListViewRep = _ListViewRep
        End Get
        Set(ByVal Value As ListViewFile)
            _ListViewRep = Value
        End Set
    End Property

    '/**
    '  * 置換ファイル設定
    '  */
    Public Shared Function Replace_Word_File(ByVal oForm As frmDialog) As Boolean

        Dim sDocPath As String = ""
        Dim bIsOpen As Boolean = False
        Dim bErrWarnTable As Boolean = False
        Dim bErrWarnShape As Boolean = False
        Dim bErrWarnWord As Boolean = False
        Dim iCountMax As Integer

        ' An empty tReplace gives -1, so the loop is skipped, nothing is opened, and the function
        ' returns True.
        iCountMax = tBgw.tReplace.Length - 1

        Try
            For i As Integer = 0 To iCountMax
                tBgw.tReplaceIndex = i
                tBgw.tReplace(i).Result = False

                ' The loop runs on the UI thread, so DoEvents lets a cancel click set tBgw.bCancel
                ' between entries.
                System.Windows.Forms.Application.DoEvents()
                ' On cancel, the document that is open is still saved through Replace_Word_Open
                ' with an empty path, and the Finally block still runs DOC_Close_App.
                If tBgw.bCancel Then
                    '/** キャンセル時 **/
                    Replace_Word_Open("", bIsOpen)

                    Replace_Word_File = False
                    Exit Function
                End If

                Dim sFilePath As String = CombinePath( _
                    tBgw.tReplace(i).Path, tBgw.tReplace(i).Name)

                '置換プログレス状態
                _StatusLabel.Text = "置換中：" & tBgw.tReplace(i).Name _
                    & " (" & (i + 1).ToString() & "/" & (iCountMax + 1).ToString() & ")"
                Form1.stbWindow.Refresh()

                ' Entries that share a file must come next to each other to reuse one open
                ' document; a change of path saves the previous document before the next one is
                ' opened.
                If sDocPath <> sFilePath Then    'ドキュメントが異なる場合は開く
                    ' The return value becomes the open state for later entries, so a failed open
                    ' marks every following entry of the same file as an error without retrying.
                    bIsOpen = Replace_Word_Open(sFilePath, bIsOpen)
                End If

                '置換処理
                If bIsOpen Then

                    '抽出リストの行を通常色に戻す
                    _ListViewRep.Items.Item( _
                        tBgw.tReplace(i).Row).BackColor = C_ROW_NORMAL

                    ' "[Table " is tested before the plain "[" because a table target also
                    ' contains "[" and would otherwise be sent to the shape branch.
                    If InStr(tBgw.tReplace(i).Target, "[Table ") > 0 Then

                        ' An exception here, such as a malformed position string or a missing
                        ' cell, is handled the same way as a text mismatch: the row is marked as
                        ' an error and the batch goes on.
                        Try
                            'テーブル内の置換
                            If Replace_Table( _
                                tBgw.tReplace(i).Position, _
                                tBgw.tReplace(i).Value, _
                                tBgw.tReplace(i).RepValue) Then

                                tBgw.tReplace(i).Result = True

                            Else

                                _ListViewRep.Items.Item( _
                                    tBgw.tReplace(i).Row).BackColor = C_ROW_ERROR
                                bErrWarnTable = True

                            End If

                        Catch oFx As Exception

                            _ListViewRep.Items.Item( _
                                tBgw.tReplace(i).Row).BackColor = C_ROW_ERROR
                            bErrWarnTable = True

                        End Try

                    ElseIf InStr(tBgw.tReplace(i).Target, "[") > 0 Then

                        Try
                            'シェイプ内の置換
                            If Replace_Shape( _
                                tBgw.tReplace(i).Position, _
                                tBgw.tReplace(i).Value, _
                                tBgw.tReplace(i).RepValue) Then

                                tBgw.tReplace(i).Result = True

                            Else

                                _ListViewRep.Items.Item( _
                                    tBgw.tReplace(i).Row).BackColor = C_ROW_ERROR
                                bErrWarnShape = True

                            End If

                        Catch oFx As Exception

                            _ListViewRep.Items.Item( _
                                tBgw.tReplace(i).Row).BackColor = C_ROW_ERROR
                            bErrWarnShape = True

                        End Try

                    Else

                        Try
                            'ワード単語文字の置換
                            If Replace_Words( _
                                tBgw.tReplace(i).Position, _
                                 tBgw.tReplace(i).Value, _
                                 tBgw.tReplace(i).RepValue) Then

                                tBgw.tReplace(i).Result = True

                            Else

                                _ListViewRep.Items.Item( _
                                    tBgw.tReplace(i).Row).BackColor = C_ROW_ERROR
                                bErrWarnWord = True

                            End If

                        Catch oFx As Exception

                            _ListViewRep.Items.Item( _
                                tBgw.tReplace(i).Row).BackColor = C_ROW_ERROR
                            bErrWarnWord = True

                        End Try

                    End If

                Else

                    ' The document could not be opened (missing, already open, read-only or a
                    ' failed open), so this entry counts toward the word/file warning.
                    _ListViewRep.Items.Item( _
                        tBgw.tReplace(i).Row).BackColor = C_ROW_ERROR
                    bErrWarnWord = True

                End If

                ' Any row that is not marked as an error is marked as replaced; these colours are
                ' what the deletion pass below relies on.
                If _ListViewRep.Items.Item(tBgw.tReplace(i).Row).BackColor <> C_ROW_ERROR Then
                    '抽出リスト置換成功
                    _ListViewRep.Items.Item( _
                        tBgw.tReplace(i).Row).BackColor = C_ROW_REPLACE
                End If

                '次回ファイルパス保存
                sDocPath = sFilePath

            Next i

            If tBgw.chkListDelete Then
                '置換に成功していれば、リストから内容を削除
                With _ListViewRep
                    ' The loop counts down so that RemoveAt does not shift the indexes of rows
                    ' that are still to be checked; it tests every row in the list, not only the
                    ' rows from this batch.
                    For i As Integer = .Items.Count - 1 To 0 Step -1
                        If .Items.Item(i).BackColor = C_ROW_REPLACE Then
                            .Items.RemoveAt(i)
                        End If
                    Next i
                End With
            End If

            'WORDクローズ
            Replace_Word_Open("", bIsOpen)

            If bErrWarnTable Then tBgw.sResultMsg = tBgw.sResultMsg & "・テーブルの置換に失敗しました。"
            If bErrWarnShape Then tBgw.sResultMsg = tBgw.sResultMsg & "・シェイプの置換に失敗しました。"
            ' Each warning is appended at most once per batch, however many entries failed.
            If bErrWarnWord Then tBgw.sResultMsg = tBgw.sResultMsg & "・ ファイルが既に開かれている。" & vbNewLine & "・ ファイルが読取専用に設定されている。"

            ' The batch ran to its end; only a cancel returns False.
            Replace_Word_File = True

        Finally
            ' Runs on normal completion, on cancel and on an exception, so the Word application is
            ' always shut down.
            DOC_Close_App()

        End Try

    End Function

    '/**
    '  * テーブル内の置換
    '  */
    Private Shared Function Replace_Table(ByVal sPosition As String, _
            ByVal sValue As String, ByVal sRepValue As String) As Boolean

        Dim oTables As Object = Nothing
        Dim oCell As Object = Nothing
        Dim oTable As Object = Nothing
        Dim oRange As Object = Nothing
        Dim oSel As Object = Nothing
        Dim oFont As Object = Nothing
        Dim bResult As Boolean = False

        Try
            Dim sRepstr As String
            Dim sSplitStr() As String
            Dim iTblPosi As Integer
            Dim iRowPosi As Integer
            Dim iColPosi As Integer

            ' The position is "table,row,column"; for example, "2,3,1" selects table 2, row 3,
            ' column 1 through Word's 1-based Tables and Cell indexes.
            sSplitStr = Split(sPosition, ",")
            iTblPosi = Integer.Parse(sSplitStr(0))
            iRowPosi = Integer.Parse(sSplitStr(1))
            iColPosi = Integer.Parse(sSplitStr(2))

            'WORDのtablesコレクションを取得
            oTables = wdDoc.Tables

            'WORDのテーブル要素を取得
            oTable = oTables.Item(iTblPosi)

            'テーブルのセル要素を取得
            oCell = oTable.Cell(iRowPosi, iColPosi)

            'セルのレンジ要素を取得
            oRange = oCell.Range

            ' The cell is selected because the read, the colour change and TypeText below all work
            ' on wdApp.Selection.
            oRange.Select()
            'SELECT

            oSel = wdApp.Selection

            '置換対象テキストを取得（セル末尾の制御文字を取り除く）
            sRepstr = oSel.Text.ToString()
            ' Cell text ends with the end-of-cell marker, so the length of C_TABLE_CHR is removed
            ' before the exact comparison with sValue.
            sRepstr = sRepstr.Remove(sRepstr.Length - C_TABLE_CHR.Length)

            '置換対象テキストと比較
            If sRepstr = sValue Then
                'オプションON
                If tBgw.chkReplaceBC Then
                    '対象項目の色設定
                    oFont = oSel.Font
                    ' The colour is set on the selection before TypeText overwrites it.
                    oFont.Color = RGB(tBgw.cReplaceBC.R, tBgw.cReplaceBC.G, tBgw.cReplaceBC.B)
                End If

                'エンターをカット
                If sRepValue.Length >= vbCr.Length AndAlso sRepValue.Substring(sRepValue.Length - vbCr.Length) = vbCr Then
                    ' A trailing carriage return is dropped so that the typed text does not add a
                    ' paragraph break inside the cell; for example, "abc" & vbCr becomes "abc".
                    sRepValue = sRepValue.Remove(sRepValue.Length - vbCr.Length)
                End If

                '置換実施
                oSel.TypeText(sRepValue)
                ' Returns True only when the cell text matched exactly; a mismatch returns False,
                ' and the caller marks that as an error.
                bResult = True
            End If


        Finally
            'オブジェクトの解放
            MRComObject(oFont)
            ' Objects are released in the reverse order of how they were obtained.
            MRComObject(oSel)
            MRComObject(oRange)
            MRComObject(oCell)
            MRComObject(oTable)
            MRComObject(oTables)

        End Try

        'メソッドの戻り値を設定
        Replace_Table = bResult
    End Function

    '/**
    '  * シェイプ内の置換
    '  */
    Private Shared Function Replace_Shape( _
            ByVal sPosition As String, _
            ByVal sValue As String, _
            ByVal sRepValue As String) As Boolean

        Dim oFont As Object = Nothing
        Dim oTextFrame As Object = Nothing
        Dim oTextEffect As Object = Nothing
        Dim oShapeRange As Object = Nothing
        Dim oShape As Object = Nothing
        Dim oShapes As Object = Nothing
        Dim bResult As Boolean = False

        Try
            '単一シェイプ、グループシェイプを解除
            Dim tShpNode As List(Of OfficeUtil.ShapeNode) = OfficeUtil.Shape_Ungroup( _
                    wdDoc.Shapes)

            'シェイプの内容を取得
            oShapes = wdDoc.Shapes

            For Each oShape In oShapes
                ' Only the first shape whose Name equals the position string is checked; Exit For
                ' stops the search whether or not its text matched.
                If oShape.Name = sPosition Then
                    Select Case oShape.Type
                        ' For these types the whole TextRange text must equal sValue; the text is
                        ' replaced first, and the colour is then applied to the same range.
                        Case msoAutoShape, msoComment, msoTextBox
                            'テキストフレームにテキストがあるかをチェック
                            oTextFrame = oShape.TextFrame
                            oShapeRange = oTextFrame.TextRange
                            If oShapeRange.Text = sValue Then

                                '置換実施
                                oShapeRange.Text = sRepValue

                                'オプションON
                                If tBgw.chkReplaceBC Then
                                    '対象項目の色設定
                                    oFont = oShapeRange.Font
                                    oFont.Color = RGB(tBgw.cReplaceBC.R, tBgw.cReplaceBC.G, tBgw.cReplaceBC.B)
                                End If

                                bResult = True
                            End If

                        ' Text-effect shapes are replaced without the colour option.
                        Case msoTextEffect
                            'テキストエフェクトにテキストがあるかをチェック
                            oTextEffect = oShape.TextEffect
                            If oTextEffect.Text = sValue Then
                                '置換実施
                                oTextEffect.Text = sRepValue
                                bResult = True
                            End If
                    End Select

                    ' A matched shape of any other type leaves bResult False, so the caller
                    ' records a shape error.
                    Exit For
                End If
            Next oShape

            'オブジェクトの解放
            MRComObject(oTextFrame)
            MRComObject(oTextEffect)
            MRComObject(oFont)
            MRComObject(oShapeRange)
            MRComObject(oShape)
            ' The Shapes collection is released and read again so that Shape_Regroup works on the
            ' collection after the edit.
            MRComObject(oShapes)

            '単一シェイプ、グループシェイプを復元
            oShapes = wdDoc.Shapes
            Shape_Regroup(oShapes, tShpNode, False)

        Finally
            'オブジェクトの解放
            MRComObject(oTextFrame)
            MRComObject(oTextEffect)
            MRComObject(oFont)
            MRComObject(oShapeRange)
            MRComObject(oShape)
            MRComObject(oShapes)
        End Try

        'メソッドの戻り値を設定
        Replace_Shape = bResult
    End Function

    '/**
    '  * ワード単語文字の置換
    '  */
    Private Shared Function Replace_Words( _
            ByVal sPosition As String, _
            ByVal sValue As String, _
            ByVal sRepValue As String) As Boolean

        Dim oFont As Object = Nothing
        Dim oRange As Object = Nothing
        Dim oParagraph As Object = Nothing
        Dim oSel As Object = Nothing
        Dim bResult As Boolean = False

        ' An exception from a non-numeric position or a paragraph index out of range goes to the
        ' caller's Catch and marks the row as an error.
        Try
            'WORDのパラグラフコレクションを取得
            oParagraph = wdDoc.Paragraphs.Item(Integer.Parse(sPosition))

            '範囲をセット
            oRange = oParagraph.Range
            ' The end is pulled back by one character to leave out the paragraph mark; for
            ' example, a range from 10 to 14 holding "abc" plus CR becomes 10 to 13, so the
            ' comparison and TypeText leave the mark in place.
            oRange.End = oRange.End - vbCr.Length

            ' The text is selected so that TypeText on wdApp.Selection replaces exactly that
            ' range.
            oRange.Select()
            '選択実施

            'ドキュメントの内容（パラグラフ）を取得
            oSel = wdApp.Selection()

            '選択されたパラグラフ相違なし
            If oSel.Text = sValue Then

                'オプションON
                If tBgw.chkReplaceBC Then
                    '対象項目の色設定
                    oFont = oSel.Font
                    oFont.Color = RGB(tBgw.cReplaceBC.R, tBgw.cReplaceBC.G, tBgw.cReplaceBC.B)
                End If

                '置換実施
                oSel.TypeText(sRepValue)
                bResult = True

            End If


        Finally
            'オブジェクトの解放
            MRComObject(oFont)
            MRComObject(oSel)
            MRComObject(oRange)
            MRComObject(oParagraph)

        End Try

        'メソッドの戻り値を設定
        Replace_Words = bResult
    End Function

    '/**
    '  * ワードファイルのOPENクローズ
    '  */
    Private Shared Function Replace_Word_Open(ByVal sPath As String, ByVal bOpen As Boolean) As Boolean

        Dim bResult As Boolean = False

        ' bOpen is the caller's open state; while it is True, the current document is saved before
        ' anything else happens.
        If bOpen Then
            'クローズ
            Dim strPath As String = ""
            ' When the read-only option is on and the current file is read-only, the document is
            ' saved as a copy next to it: "report" with its extension becomes "report_Replace"
            ' with the same extension.
            If tBgw.chkReadOnlyRep AndAlso IsReadOnly(wdDoc.FullName.ToString()) Then
                '読み取り専用を解除する場合
                Dim strFileName As String = GetFileName(wdDoc.FullName().ToString(), False)
                Dim strExtension As String = GetFileExtension(wdDoc.FullName().ToString(), True)
                strPath = CombinePath(GetParentPath(wdDoc.FullName().ToString()), strFileName & "_Replace" & strExtension)
            End If

            If strPath.Length = 0 Then
                DOC_SaveFile(True)
            Else
                DOC_SaveAsFile(strPath, True)
            End If
        End If

        ' An empty path means save only; the function returns False, and the caller stores that as
        ' "not open".
        If sPath = "" Then
            Exit Function
        ElseIf FileExists(sPath) = False Then
            Exit Function
        ElseIf tBgw.chkReadOnlyRep = False Then
            If DOC_Check_Open(sPath) = False Then
                '既に開かれている。
                Exit Function
            End If
            If IsReadOnly(sPath) Then
                '読み取り専用なので、置換処理をさせない！！
                Exit Function
            End If
        End If

        ' The backup is copied before the file is opened, so it keeps the content from before the
        ' replacements; its name ends with "_" and a 14-digit timestamp from yyyyMMddHHmmss.
        If tBgw.chkBackup Then
            'WORDファイルをバックアップ
            Dim sFileName As String
            Dim sBPath As String

            sBPath = GetParentPath(sPath)
            sFileName = GetFileName(sPath, False)
            sFileName = sFileName & "_" & Format(Now, "yyyyMMddHHmmss")
            sFileName = sFileName & GetFileExtension(sPath, True)
            sBPath = CombinePath(sBPath, sFileName)
            CopyFile(sPath, sBPath, True)

        End If

        ' The configured password is passed on every open; on success Word is hidden and True is
        ' returned, which the caller keeps as its open state.
        If DOC_Open_File(sPath, 0, False, True, Setting.txtPassword) = False Then
            '失敗した場合
            Exit Function
        Else
            'WORDを非表示
            DOC_Visible_File(False)

            '成功した場合
            bResult = True
        End If

        'メソッドの戻り値を設定
        Replace_Word_Open = bResult

    End Function

End Class
