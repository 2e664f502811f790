' Fills the search box with regular-expression fragments picked from a context menu, builds the
' search list from Word documents found under given paths, opens selected documents in Word and
' jumps to a recorded passage, and exports the replace list to a new Excel sheet. The Word and
' Excel work goes through OfficeUtil, which holds the shared application, document and workbook
' objects. Each Office routine opens or adds a file there and works on it through late-bound COM
' calls. It then releases the COM references it took with MRComObject, shows the application and
' calls the matching dispose routine. The menu handlers report errors through AppUtil.ErrException
' instead of letting them propagate.
Imports System.IO
Imports System.Text
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits BaseForm

    Private Sub btnRegSample_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegSample.Click
        Try
            ' Opens the menu beside the button: x is the button's width and y is 0, both in the
            ' button's own coordinates, so the menu's top edge lines up with the button's top.
            cmsRegSample.Show(btnRegSample, btnRegSample.Width, 0)
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each menu handler from here on passes one fixed token to Add_cboSearch_Text. Placeholders
    ''' such as "{n}" and "{n,m}" go in literally, and the user must type real numbers over n and m.
    ''' </summary>
    Private Sub cmsRegSample_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_Start.Click
        Try
            Me.Add_cboSearch_Text("^")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_End.Click
        Try
            Me.Add_cboSearch_Text("$")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_List_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_List.Click
        Try
            Me.Add_cboSearch_Text("[]")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_NotList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_NotList.Click
        Try
            Me.Add_cboSearch_Text("[^]")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_Group_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_Group.Click
        Try
            Me.Add_cboSearch_Text("()")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_One_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_One.Click
        Try
            Me.Add_cboSearch_Text(".")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_ZeroUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_ZeroUp.Click
        Try
            Me.Add_cboSearch_Text("*")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_OneUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_OneUp.Click
        Try
            Me.Add_cboSearch_Text("+")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_ZeroUpShort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_ZeroUpShort.Click
        Try
            Me.Add_cboSearch_Text("*?")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_OneUpShort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_OneUpShort.Click
        Try
            Me.Add_cboSearch_Text("+?")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_ZeroOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_ZeroOne.Click
        Try
            Me.Add_cboSearch_Text("?")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_Or_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_Or.Click
        Try
            Me.Add_cboSearch_Text("|")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_n_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_n.Click
        Try
            Me.Add_cboSearch_Text("{n}")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_nUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_nUp.Click
        Try
            Me.Add_cboSearch_Text("{n,}")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub cmsRegSample_n_m_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmsRegSample_n_m.Click
        Try
            Me.Add_cboSearch_Text("{n,m}")
        Catch ex As System.Exception
            AppUtil.ErrException(ex)
        End Try
    End Sub

    Private Sub btnSearchOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearchOption.Click
        ' The stored setting is flipped first, and the new value is then passed on, so the display
        ' always follows the saved flag.
        Setting.bolSearchOption = Not Setting.bolSearchOption
        Me.SetSearchOptionDisp(Setting.bolSearchOption)
    End Sub

    Private Sub lvwReplace_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwReplace.KeyDown
        ' Ctrl+C in the replace list runs Context_CopyLine, which takes over from the control's
        ' default key handling.
        If e.Control AndAlso e.KeyCode = Keys.C Then Me.Context_CopyLine()
    End Sub

    ''' <summary>
    ''' Adds a row for every .doc or .docx file that FileUtil.GetFileList returns for each given
    ''' path. A row shows the folder, the file name, the size in KB and the last write time.
    ''' </summary>
    Private Sub Set_lvwSearch_Item(ByVal sFiles() As String)
        ' A Nothing argument returns before the cursor changes. An empty array runs through and
        ' adds nothing.
        If sFiles Is Nothing Then Exit Sub
        Cursor = Cursors.WaitCursor
        With Me.lvwSearch
            .BeginUpdate()
            Dim iPos As Integer
            Dim sFile As String

            'すでに追加されているファイルを取得する
            Dim colDocs As New List(Of String)
            For Each lvwItem As ListViewItem In .Items
                ' Existing rows are turned back into full paths from the folder text and the name
                ' column, so that a file already listed is not added again.
                colDocs.Add(FileUtil.CombinePath(lvwItem.Text, lvwItem.SubItems(C_S_COL_NAME).Text))
            Next

            Dim lvwItemAdd As ListViewItem
            Dim fInfo As FileInfo
            For iPos = 0 To sFiles.Length - 1
                For Each sFile In FileUtil.GetFileList(sFiles(iPos), True, Nothing)
                    ' The extension is upper-cased before the comparison, so ".Doc" and ".docx"
                    ' both match.
                    If UCase(FileUtil.GetFileExtension(sFile, False)) = "DOC" _
                    OrElse UCase(FileUtil.GetFileExtension(sFile, False)) = "DOCX" Then
                        ' IndexOf compares whole path strings exactly, so the same file written
                        ' with different letter case counts as a new entry.
                        If colDocs.IndexOf(sFile) = -1 Then
                            lvwItemAdd = New ListViewItem
                            lvwItemAdd.Text = FileUtil.GetParentPath(sFile)
                            lvwItemAdd.SubItems.Add(FileUtil.GetFileName(sFile, True))
                            fInfo = My.Computer.FileSystem.GetFileInfo(sFile)
                            ' Length / 1024 is a Double, and "#,##0" rounds it and groups
                            ' thousands. For example, 1,572,864 bytes gives 1536, shown as "1,536
                            ' KB", and a 300-byte file shows "0 KB".
                            lvwItemAdd.SubItems.Add(Format(fInfo.Length / 1024, "#,##0") + " KB")
                            lvwItemAdd.SubItems.Add(fInfo.LastWriteTime.ToString)
                            fInfo = Nothing
                            .Items.Add(lvwItemAdd)
                            lvwItemAdd = Nothing
                        End If
                    End If
                Next sFile
            Next iPos
            .EndUpdate()
        End With
        ' Calls the edit menu's opening handler directly with Nothing for the sender and the
        ' arguments, so that handler must accept them.
        mnuEdits_DropDownOpening(Nothing, Nothing)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens each selected row's document in Word, read-only when bReadOnly is set. For
    ''' replace-list rows, it also selects and scrolls to the recorded passage and can recolour it
    ''' using the colour from the settings.
    ''' </summary>
    Private Sub Shell_WordFile(ByVal lvwSelect As ListView, ByVal bReadOnly As Boolean)
        If lvwSelect.SelectedItems.Count <= 0 Then Exit Sub
        ' Remembers the last document opened, so consecutive rows from the same file open it only
        ' once. Rows whose files alternate open each file again.
        Dim sPreDoc As String = ""
        Dim objDoc As Object = Nothing
        Dim objRange As Object = Nothing
        Dim objShapes As Object = Nothing
        Dim objRowCell As Object = Nothing
        Try
            Dim lvwItem As ListViewItem
            Dim sDoc As String
            Dim sPara As String
            Dim sParentShape As String
            Dim sParaNo As String
            Dim sSplitParaNo() As String
            For Each lvwItem In lvwSelect.SelectedItems
                ' Search-list rows only name a document, so there is no passage to select.
                ' Replace-list rows hold the folder, the file, the place shown and its position.
                If lvwSelect.Name = lvwSearch.Name Then             '文章読み取り検索時
                    sDoc = FileUtil.CombinePath(lvwItem.Text, lvwItem.SubItems(C_S_COL_NAME).Text)
                    sPara = ""
                    ' This position is never read, because passage selection runs only for
                    ' replace-list rows.
                    sParaNo = "0"
                Else                                                '文字置換時
                    sDoc = FileUtil.CombinePath(lvwItem.SubItems(C_R_COL_PATH).Text, lvwItem.SubItems(C_R_COL_NAME).Text)
                    sPara = lvwItem.SubItems(C_R_COL_TARGET).Text
                    sParaNo = lvwItem.SubItems(C_R_COL_POSITION).Text
                End If
                If Not sPreDoc = sDoc Then
                    ' If a document fails to open, the remaining rows are skipped, but the code
                    ' after the Try still shows Word and disposes of it.
                    If Not OfficeUtil.DOC_Open_File(sDoc, 0, bReadOnly, False, Setting.txtPassword) Then Exit For
                    sPreDoc = sDoc
                End If
                If lvwSelect.Name = lvwReplace.Name Then            '文字置換の場合取消線を設定
                    ' Word collections start at 1, so this always takes the first open document.
                    objDoc = OfficeUtil.wdDocs.Item(1)
                    ' Table passages contain "[Table " and keep their location in the position column as
                    ' comma-separated table, row and column numbers, so "2,3,1" selects table 2,
                    ' row 3, column 1. This test must come before the plain "[" test below,
                    ' because table text also contains "[".
                    If sPara.IndexOf("[Table ") >= 0 Then          'テーブルの行ならセルを選択する
                        sSplitParaNo = Split(sParaNo, ",")
                        ' Integer.Parse throws if the position text does not hold three numbers.
                        ' The outer Catch then closes Word and rethrows the error.
                        objRowCell = objDoc.Tables.Item(Integer.Parse(sSplitParaNo(0))).Cell(Integer.Parse(sSplitParaNo(1)), Integer.Parse(sSplitParaNo(2)))
                        objRowCell.Select()
                        ' GoTo moves the selection to the object and scrolls there, and the second
                        ' Select restores the cell as the visible selection.
                        OfficeUtil.wdApp.Selection.GoTo(OfficeUtil.wdGoToObject)
                        objRowCell.Select()
                        ' Table cells and shapes are recoloured whenever chkReadOnlyBC is set,
                        ' while paragraphs below are recoloured only when the document is also
                        ' opened read-only.
                        If Setting.chkReadOnlyBC Then objRowCell.Range.Font.Color = RGB(Setting.cReadOnlyBC.R, Setting.cReadOnlyBC.G, Setting.cReadOnlyBC.B)
                    ElseIf sPara.IndexOf("[") >= 0 Then            'シェイプならセルを選択する
                        ' Any error in the shape handling is caught and ignored, so the loop goes
                        ' on to the next selected row.
                        Try
                            For Each objShapes In objDoc.Shapes
                                If objShapes.Name = sParaNo Then
                                    If Setting.chkReadOnlyBC Then objShapes.TextFrame.TextRange.Font.Color = RGB(Setting.cReadOnlyBC.R, Setting.cReadOnlyBC.G, Setting.cReadOnlyBC.B)
                                    Exit For        'Exit for の理由：表切り取り時にコピー表のシェイプ(ex.テーブル 3)もチェックしちゃう為
                                End If
                            Next
                            ' If a parent shape name is found, that parent is selected and
                            ' scrolled to instead of the matched shape. If no shape carries that
                            ' name, nothing is selected.
                            sParentShape = OfficeUtil.GetParentShapeName(objDoc.Shapes, sParaNo)
                            For Each objShapes In objDoc.Shapes
                                If objShapes.Name = sParentShape Then       '親シェイプが存在すれば親シェイプを優先選択
                                    objShapes.Select()
                                    OfficeUtil.wdApp.Selection.GoTo(OfficeUtil.wdGoToObject)
                                    objShapes.Select()
                                    Exit For
                                End If
                            Next
                        Catch ex As Exception
                        Finally
                            OfficeUtil.MRComObject(objShapes)
                        End Try
                    Else
                        ' The position column holds a paragraph number, which is looked up in
                        ' Word's 1-based Paragraphs collection.
                        objRange = objDoc.Paragraphs.Item(Integer.Parse(sParaNo)).Range
                        objRange.Select()
                        OfficeUtil.wdApp.Selection.GoTo(OfficeUtil.wdGoToObject)
                        objRange.Select()
                        ' The recolour goes through the current selection, which is the paragraph
                        ' range selected just above.
                        If bReadOnly Then If Setting.chkReadOnlyBC Then OfficeUtil.wdApp.Selection.Font.Color = RGB(Setting.cReadOnlyBC.R, Setting.cReadOnlyBC.G, Setting.cReadOnlyBC.B)
                    End If
                End If
            Next
        Catch ex As Exception
            ' Word is closed before the error is rethrown, so the show and dispose steps after
            ' this Try do not run on failure.
            OfficeUtil.DOC_Close_App()
            Throw
        Finally
            OfficeUtil.MRComObject(objDoc)
            OfficeUtil.MRComObject(objShapes)
            OfficeUtil.MRComObject(objRange)
        End Try
        ' Setting Saved to True makes Word treat the colour changes as saved, so closing a
        ' read-only document does not prompt the user.
        If bReadOnly Then If (Not OfficeUtil.wdDoc Is Nothing) Then OfficeUtil.wdDoc.Saved = True
        ' Word is made visible before DOC_Dispose_App runs, so the user can see the selected
        ' passage.
        OfficeUtil.DOC_Visible_File(True)
        OfficeUtil.DOC_Dispose_App()
    End Sub

#Region "  検索結果エクセル出力 "

    ''' <summary>
    ''' Builds tab-separated text from the replace list, pastes it into a new workbook's first sheet
    ''' and then formats the sheet.
    ''' </summary>
    Private Sub Export_Excel_File()
        Dim sbX As New StringBuilder
        Dim iRowCount As Integer = 0
        ' iRowCount counts the lines written, so the sheet ranges cover them. For example, with 3
        ' result rows the count is 1 + 1 + 3 = 5.
        sbX.AppendLine("文字列「" + Me.txtSearch.Text + "」の検索結果")
        iRowCount += 1
        For iPos As Integer = C_R_COL_PATH To C_R_COL_REP_VALUE
            ' Only the columns from the folder to the replaced value are exported; No and Index are left out.
            sbX.Append(Me.lvwReplace.Columns(iPos).Text + Chr(9))
        Next
        sbX.AppendLine()
        iRowCount += 1
        With Me.lvwReplace
            Dim lvwItem As ListViewItem
            For Each lvwItem In .Items
                For iPos As Integer = C_R_COL_PATH To C_R_COL_REP_VALUE
                    ' Line feeds are removed so that a multi-line value stays in one pasted row.
                    ' Carriage returns are not removed here.
                    sbX.Append(Replace(lvwItem.SubItems(iPos).Text, Chr(10), "") + Chr(9))
                Next
                sbX.AppendLine()
                iRowCount += 1
            Next
        End With
        Dim objWorkSheets As Object = Nothing
        Dim objWorkSheet As Object = Nothing
        Dim objRange As Object = Nothing
        Dim objInterior As Object = Nothing
        Dim objEntireColumn As Object = Nothing
        Try
            ' If no workbook can be added, the method returns, and Finally still releases whatever
            ' was taken.
            If Not OfficeUtil.XLS_Open_Add() Then Exit Sub
            objWorkSheets = OfficeUtil.xlBook.Worksheets
            objWorkSheet = objWorkSheets.Item(1)
            ' The ranges here use a fixed width of 5 columns, which must match the number of
            ' exported columns.
            objRange = objWorkSheet.Range("A1", OfficeUtil.XLS_Get_Address(iRowCount, 5))
            ' Setting the text format ("@") before the paste keeps values that look like numbers
            ' or dates exactly as they appear in the list.
            objRange.NumberFormatLocal = "@"
            OfficeUtil.MRComObject(objRange)
            ' Row 2 holds the column headers and gets the grey fill (colour index 15).
            objRange = objWorkSheet.Range("A2", OfficeUtil.XLS_Get_Address(2, 5))
            objInterior = objRange.Interior
            objInterior.ColorIndex = 15
            OfficeUtil.MRComObject(objInterior)
            OfficeUtil.MRComObject(objRange)
            ' The title cells on row 1 are merged so the title can span the table's width.
            objRange = objWorkSheet.Range("A1", OfficeUtil.XLS_Get_Address(1, 5))
            objRange.Merge()
            OfficeUtil.MRComObject(objRange)
            Dim myClipBoard As New ClipBoardUtil
            ' The user's clipboard contents are saved first and put back at SetData, because the
            ' paste has to go through the clipboard.
            Call myClipBoard.GetData()
            Clipboard.Clear()
            If Not sbX.ToString = "" Then
                Clipboard.SetText(sbX.ToString)
                objWorkSheet.Paste()
            End If
            Call myClipBoard.SetData()
            ' Columns are autofitted after the paste so their widths follow the pasted text.
            objRange = objWorkSheet.Cells()
            objEntireColumn = objRange.EntireColumn()
            objEntireColumn.AutoFit()
            OfficeUtil.MRComObject(objEntireColumn)
            OfficeUtil.MRComObject(objRange)
            ' Selects A3, the first data row, under the title and the headers.
            objRange = objWorkSheet.Range("A3")
            objRange.Select()
            OfficeUtil.MRComObject(objRange)
            OfficeUtil.XLS_Visible_File(True)
            OfficeUtil.MRComObject(objWorkSheet)
            OfficeUtil.MRComObject(objWorkSheets)
            OfficeUtil.XLS_Dispose_App()
        Finally
            OfficeUtil.MRComObject(objEntireColumn)
            OfficeUtil.MRComObject(objInterior)
            OfficeUtil.MRComObject(objRange)
            OfficeUtil.MRComObject(objWorkSheet)
            OfficeUtil.MRComObject(objWorkSheets)
        End Try
    End Sub

#End Region

End Class '-- Form1
