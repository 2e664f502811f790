' Searches Word documents for a regular expression and lists each match in a shared ListView.
' Search_Word_Files drives the run: it prepares the pattern, starts Word, then passes each listed
' path to Search_Word_File. Search_Word_File opens the document and runs the enabled passes over
' body paragraphs, shapes and table cells. Each pass writes a hit into the shared typWord record
' and calls SetListItem, which turns that record into one row. StatusLabel, ListViewRep and
' WindowState must be set before a search, because the passes read them directly.
Imports System.Text.RegularExpressions

Friend Class clsSearch

    ''' <summary>
    ''' Receives the progress text "検索中：name (n/total)" for each file as it is opened.
    ''' </summary>
    Private Shared _StatusLabel As ToolStripStatusLabel
    Public Shared Property StatusLabel() As ToolStripStatusLabel
        Get
            StatusLabel = _StatusLabel
        End Get
        Set(ByVal Value As ToolStripStatusLabel)
            _StatusLabel = Value
        End Set
    End Property

    ''' <summary>
    ''' Target list for every hit; Search_Word_Files brackets the whole run in BeginUpdate and
    ''' EndUpdate on it.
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

    ''' <summary>
    ''' Read by SetListItem: while this is Minimized, new rows are added without scrolling the list
    ''' to them.
    ''' </summary>
    Private Shared _WindowState As FormWindowState
    Public Shared Property WindowState() As FormWindowState
        Get
            WindowState = _WindowState
        End Get
        Set(ByVal Value As FormWindowState)
            _WindowState = Value
        End Set
    End Property

#Region " Wordファイル検索 "

    ' Wordファイル検索
    Public Shared Function Search_Word_Files(ByVal oForm As frmDialog) As Boolean

        Try

            ' 正規表現開始
            Try
                ' The pattern is set up before Word is started, so a bad expression shows a
                ' warning and returns False without opening Word.
                Make_Regex(tBgw.cmbSearch, tBgw.chkWide, _
                                       tBgw.chkUpLow, False, tBgw.chkRegEx)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "正規表現エラー", _
                                         MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End Try

            DOC_Create_App()
            ' Paired with EndUpdate in Finally, so the list repaints once at the end, even after
            ' cancel or an error.
            _ListViewRep.BeginUpdate()

            ' ファイルごと処理
            For iFile As Integer = 0 To tBgw.aFile.Count - 1

                ' Pumps messages between files so the window stays responsive and a cancel request
                ' can set tBgw.bCancel before the next check.
                Application.DoEvents()

                ' 処理キャンセル中？
                If tBgw.bCancel Then
                    Return False
                End If

                Dim sPath As String = tBgw.aFile.Item(iFile).ToString

                ' A missing file only produces a message; the loop goes on to the next path and
                ' the run can still return True.
                If FileExists(sPath) Then
                    ' iFile + 1 makes the status count 1-based, e.g. the third of ten files shows
                    ' "(3/10)".
                    If Search_Word_File(oForm, sPath, iFile + 1, tBgw.aFile.Count) = False Then
                        DOC_Close_App()
                        Return False
                    End If
                Else
                    MsgBox("Wordファイルを開けません。" & vbCrLf & sPath, _
                           MsgBoxStyle.Critical)
                End If
            Next

            Return True

        Catch ex As Exception
            ErrException(ex)
            Err.Clear()
            Return False
        Finally
            ' Runs on every exit, including cancel and caught exceptions, so Word is shut down
            ' even when a pass fails.
            DOC_Close_App()
            _ListViewRep.EndUpdate()
        End Try

    End Function

    ' フォルダ内のWordファイル
    Private Shared Function Search_Word_File(ByVal oForm As frmDialog, _
                                             ByVal sPath As String, _
                                             ByVal iFile As Integer, _
                                             ByVal iAllFile As Integer) As Boolean

        ' Wordのドキュメントを開く
        DOC_Open_File(sPath, 0, False, False, Setting.txtPassword)

        ' Wordウィンドウ非表示
        DOC_Visible_File(False)

        ' 現処理フォルダとファイル格納
        typWord.Path = GetParentPath(sPath)
        ' Path and Name are stored in the shared record before any pass runs, because SetListItem
        ' copies them into every row for this file.
        typWord.Name = GetFileName(sPath, True)

        If wdDoc Is Nothing Then
            MsgBox("Wordファイルを開けません。" & vbCrLf & sPath, MsgBoxStyle.Critical)
            Return False
        End If

        ' Wordオブジェクトの作成 
        wdDoc = wdDocs.Item(1)
        _StatusLabel.Text = "検索中：" & typWord.Name & " (" & _
                                    iFile.ToString & "/" & iAllFile.ToString & ")"

        ' Passes run in a fixed order: body text, shapes, tables. A False from any pass closes the
        ' document and stops the whole run.
        If Setting.chkSearchWord Then
            ' 通常文書
            If Search_Word() = False Then
                DOC_Close_Book()
                Return False
            End If
        End If

        If Setting.chkSearchShape Then
            ' 図形のテキスト
            If Search_Shapes() = False Then
                DOC_Close_Book()
                Return False
            End If
        End If

        If Setting.chkSearchTable Then
            ' 表組み
            If Search_Table() = False Then
                DOC_Close_Book()
                Return False
            End If
        End If

        ' Wordオブジェクト破棄
        DOC_Close_Book()

        Return True

    End Function

    ' 通常文書
    Private Shared Function Search_Word() As Boolean

        ' Body hits are collected here first so they can be emitted in either direction once the
        ' paragraph walk ends.
        Dim aList As New List(Of typeWordFile)
        Dim objParRange As Object = Nothing
        Dim objPar As Object = Nothing
        Dim objParas As Object = Nothing
        Dim sText As String
        Dim tWord As typeWordFile
        Dim oMatch As Match

        Try

            ' パラグラフの操作
            objParas = wdDoc.Paragraphs
            ' Word paragraph indexes are 1-based, so the loop runs from 1 to Count inclusive.
            For iPar As Integer = 1 To objParas.Count
                objPar = objParas.Item(iPar)
                objParRange = objPar.Range
                sText = objParRange.Text.ToString()
                tWord = New typeWordFile

                ' 行末の改行は除外
                ' テーブルは \r\a
                If sText.Length >= C_TABLE_CHR.Length AndAlso _
                          sText.Substring(sText.Length - C_TABLE_CHR.Length) = _
                          C_TABLE_CHR Then
                    ' 無視する
                    ' 文書は \r
                ElseIf sText.Length >= vbCr.Length AndAlso _
                          sText.Substring(sText.Length - vbCr.Length) = _
                                    vbCr Then

                    ' The trailing carriage return is stripped before matching, so a pattern
                    ' anchored at the end of the text can match the paragraph's last character.
                    sText = sText.Remove(sText.Length - vbCr.Length)

                    oMatch = oRegExp.Match(sText)
                    If oMatch.Success Then

                        ' Paragraphs inside a table are excluded here, even when they end in a
                        ' plain carriage return.
                        If Not Boolean.Parse(objParRange.Information(wdWithInTable).ToString()) Then

                            tWord.Value = sText
                            ' Position holds the 1-based paragraph index, and Target reads as, for
                            ' example, "2 ページ 14 行".
                            tWord.Position = iPar.ToString()
                            tWord.Target = objParRange.Information(wdActiveEndPageNumber).ToString() & _
                                        " ページ " & _
                                        objParRange.Information(wdFirstCharacterLineNumber).ToString() & " 行"
                            aList.Add(tWord)

                        End If

                    End If
                End If

                ' Each paragraph's COM references are released inside the loop so they do not
                ' build up across long documents.
                MRComObject(objParRange)
                MRComObject(objPar)

            Next iPar

        Finally

            MRComObject(objParRange)
            MRComObject(objPar)
            MRComObject(objParas)

        End Try

        ' 方向によってソートされる

        If tBgw.cboUpDown = 0 Then
            ' When cboUpDown is 0, hits are listed in document order; any other value lists them
            ' from the last paragraph back to the first.
            For iL As Integer = 0 To aList.Count - 1
                If aList(iL).Position <> "" Then
                    typWord.Value = aList(iL).Value
                    typWord.Target = aList(iL).Target
                    typWord.Position = aList(iL).Position
                    SetListItem()
                End If
            Next iL
        Else
            For iL As Integer = aList.Count - 1 To 0 Step -1
                If aList(iL).Position <> "" Then
                    typWord.Value = aList(iL).Value
                    typWord.Target = aList(iL).Target
                    typWord.Position = aList(iL).Position
                    SetListItem()
                End If
            Next iL
        End If

        Return True

    End Function

    ' 図形のテキスト
    Private Shared Function Search_Shapes() As Boolean

        Dim objShape As Object = Nothing

        Try

            ' 図形のグループ解除
            Shape_Ungroup(wdDoc.Shapes)

            ' Shape_Ungroup has already run on the collection, so this loop sees the collection as
            ' that call left it.
            For Each objShape In wdDoc.Shapes()

                Application.DoEvents()

                ' 処理キャンセル中？
                If tBgw.bCancel Then
                    Return False
                End If

                Dim oMatch As Match
                Dim sText As String = ""

                Select Case objShape.Type
                    ' Other shape types leave sText empty, so a pattern that can match an empty
                    ' string still reports them.
                    Case msoAutoShape, msoComment, msoTextBox
                        ' テキストボックス、吹き出し、図形内テキスト
                        sText = objShape.TextFrame.TextRange.Text.ToString()

                    Case msoTextEffect
                        ' 図形内テキスト
                        sText = objShape.TextEffect.Text.ToString()

                End Select

                oMatch = oRegExp.Match(sText)
                If oMatch.Success Then

                    ' Target wraps the shape name in brackets while Position keeps the bare name;
                    ' IsNothingEx supplies "" when the name is missing.
                    typWord.Target = "[" & IsNothingEx(objShape.Name, "") & "]"
                    typWord.Value = sText
                    typWord.Position = IsNothingEx(objShape.Name, "")
                    SetListItem()

                End If

            Next objShape

        Finally
            MRComObject(objShape)
        End Try

        Return True

    End Function

    ' 表組み
    Private Shared Function Search_Table() As Boolean

        Dim objTables As Object = Nothing
        Dim objTable As Object = Nothing
        Dim objRow As Object = Nothing
        Dim objCell As Object = Nothing
        Dim objRange As Object = Nothing

        Try

            objTables = wdDoc.Tables
            ' The late-bound Count is converted through ToString and Integer.Parse to get an
            ' Integer loop bound; table indexes start at 1.
            For iTbl As Integer = 1 To Integer.Parse(objTables.Count.ToString)

                Application.DoEvents()

                ' 処理キャンセル中？
                If tBgw.bCancel Then
                    Return False
                End If

                objTable = objTables.Item(iTbl)

                For Each objRow In objTable.Rows()

                    For Each objCell In objRow.Cells()

                        objRange = objCell.Range
                        ' Removing C_TABLE_CHR leaves only the cell's own text for matching and
                        ' display.
                        Dim sText As String = objRange.Text.ToString().Replace(C_TABLE_CHR, "")

                        Dim oMatch As Match = oRegExp.Match(sText)
                        If oMatch.Success Then
                            typWord.Value = sText
                            ' A hit in row 3, column 1 of table 2 gives Target "[Table 2,R3C1]"
                            ' and Position "2,3,1".
                            typWord.Target = "[Table " & iTbl.ToString & ",R" & _
                                             objCell.RowIndex.ToString & _
                                             "C" & objCell.ColumnIndex.ToString & "]"
                            typWord.Position = iTbl.ToString & "," & _
                                               objCell.RowIndex.ToString & "," & _
                                               objCell.ColumnIndex.ToString
                            SetListItem()
                        End If

                        ' References are released from the innermost out (range, cell, row,
                        ' table), and Finally releases whatever a cancel or exception leaves held.
                        MRComObject(objRange)
                        MRComObject(objCell)

                    Next objCell

                    MRComObject(objRow)

                Next objRow

                MRComObject(objTable)

            Next iTbl

        Finally
            MRComObject(objRange)
            MRComObject(objCell)
            MRComObject(objRow)
            MRComObject(objTable)
            MRComObject(objTables)
        End Try

        Return True

    End Function

    ' ListView書き込み
    Private Shared Sub SetListItem()

        Dim oListItem As New ListViewItem

        With oListItem

            ' Rows are numbered by list size, so the first row ever added shows "1" and numbering
            ' continues across all files in the run.
            .Text = CStr(_ListViewRep.Items.Count + 1)
            .SubItems.Add(typWord.Path)
            .SubItems.Add(typWord.Name)
            .SubItems.Add(typWord.Target)
            .SubItems.Add(typWord.Value)
            ' The fifth subitem is always left blank, which keeps Position in the last column.
            .SubItems.Add("")
            .SubItems.Add(typWord.Position.ToString())

        End With

        _ListViewRep.Items.Add(oListItem)

        Try
            ' Any error while scrolling to the new row is swallowed, so a failed scroll never
            ' stops the search.
            If _WindowState <> FormWindowState.Minimized Then
                _ListViewRep.TopItem = oListItem
            End If
        Catch oEx As Exception
        End Try

    End Sub

    ' 図形タイトル抽出
    Private Shared Function Get_ShapeText(ByVal sText As String, _
                                 Optional ByRef sName As String = "") As String

        Dim iPos As Integer
        Dim sResult As String = ""

        ' Finds the first ": " by exact, case-sensitive comparison. For "Oval 3: hello", iPos is
        ' 7, so sName becomes "Oval 3: " and the result is "hello". Without ": ", the result is ""
        ' and sName keeps its value.
        iPos = InStr(1, sText, ": ", CompareMethod.Binary)
        If iPos > 0 Then
            sName = Mid(sText, 1, iPos + 1)
            sResult = Mid(sText, iPos + 2)
        End If

        Return sResult

    End Function

#End Region

End Class
