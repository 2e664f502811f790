''' <summary> Jobs 6 and 7: the result list exported to Excel, and search and replace pairs loaded from an Excel template. </summary>
Public Class ExcelJobTests

    ''' <summary>
    ''' Export is driven through the menu and its output is taken from the console, so the test
    ''' reads the sheet as lines of tab-separated cells under a "[Excel] Sheet1" line instead of
    ''' opening a workbook.
    ''' </summary>
    <Fact>
    Public Sub ExportWritesTitleHeaderAndOneRowAHitAndGivesTheClipboardBack()
        Dim oOut As New StringWriter
        Dim sClipboard As String = Nothing
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         Ui.Search(f, "apple")
                                         ' The clipboard holds "mine" before the export. The last
                                         ' assertion then shows the user's clipboard text is the
                                         ' same after exporting.
                                         Clipboard.SetText("mine")
                                         Dim oConsole = Console.Out
                                         ' Console.Out is swapped only around the click and put
                                         ' back in Finally, so a failing export cannot leave later
                                         ' tests writing into oOut.
                                         Console.SetOut(oOut)
                                         Try
                                             f.mnuExport.PerformClick()
                                         Finally
                                             Console.SetOut(oConsole)
                                         End Try
                                         sClipboard = Clipboard.GetText()
                                     End Sub, Docs.Make(Docs.Folder(), "a.docx", Docs.P("apple pie"), Docs.Table({"apple"}))))
        Dim sLines = oOut.ToString().Split({vbLf, vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        ' The title line ends in four tabs, so it spans the same five columns as the header row
        ' below it.
        Assert.Equal({"[Excel] Sheet1", "文字列「apple」の検索結果" & New String(ChrW(9), 4), "パス" & vbTab & "名前" & vbTab & "位置" & vbTab & "値" & vbTab & "置換後：値"}, sLines.Take(3))
        ' Everything up to the first tab of each hit row is dropped, so only name, position, value
        ' and the empty replacement column are compared. The paragraph hit is listed before the
        ' table hit.
        Assert.Equal({"a.docx" & vbTab & "1 ページ 1 行" & vbTab & "apple pie" & vbTab, "a.docx" & vbTab & "[Table 1,R1C1]" & vbTab & "apple" & vbTab}, sLines.Skip(3).Select(Function(l) l.Substring(l.IndexOf(vbTab) + 1)))
        Assert.Equal("mine", sClipboard)
    End Sub

    <Fact>
    Public Sub TemplateFillsTheSearchAndReplaceBoxes()
        Dim sBoxes As String = Nothing
        ' Each array is one row, with column A as search and column B as replace. The row "b" with
        ' an empty cell checks that an empty replacement keeps its slot.
        Dim sPath = Docs.Workbook(Docs.Folder(), "t.xlsx", {"a", "x"}, {"b", ""}, {"c", "z"})
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         Ui.Choose(sPath)
                                         f.mnuLoadTemplate.PerformClick()
                                         sBoxes = f.cboSearch.Text & " / " & f.cboReplace.Text
                                     End Sub))
        ' Rows are joined with "|" in sheet order, so the empty B cell shows up as "x||z".
        Assert.Equal("a|b|c / x||z", sBoxes)
        Assert.Empty(Ui.Messages)
    End Sub

    <Fact>
    Public Sub TemplateOfAnotherShapeOrUnreadableIsRefused()
        Dim sDir = Docs.Folder()
        ' The first book has three columns, the second one column, and broken.xls is plain text.
        ' All three are refused with the same message followed by the path.
        Dim sThree = Docs.Workbook(sDir, "three.xlsx", {"a", "x", "1"})
        Dim sOne = Docs.Workbook(sDir, "one.xlsx", {"a"})
        Dim sBroken = Path.Combine(sDir, "broken.xls")
        File.WriteAllText(sBroken, "no workbook")
        Dim sBoxes As String = Nothing
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         Ui.Choose(sThree)
                                         f.mnuLoadTemplate.PerformClick()
                                         Ui.Choose(sOne)
                                         f.mnuLoadTemplate.PerformClick()
                                         Ui.Choose(sBroken)
                                         f.mnuLoadTemplate.PerformClick()
                                         sBoxes = f.cboSearch.Text & "/" & f.cboReplace.Text
                                     End Sub))
        Assert.Equal({sThree, sOne, sBroken}.Select(Function(s) "ファイルが読み込めませんでした。" & vbCrLf & s), Ui.Messages)
        Assert.Equal("/", sBoxes)
        ' Closing the book after a failed open is quiet.
        Assert.False(OfficeUtil.XLS_Open_File(sBroken))
        OfficeUtil.XLS_Close_Book()
        OfficeUtil.XLS_Close_App()
    End Sub

    ''' <summary> Addresses up to two letters, and the last cell of a used range that does not start at A1. </summary>
    <Fact>
    Public Sub AddressesAndLastCellFollowExcel()
        ' Columns count from 1 with letters in base 26 and no zero digit: 26 is Z, 28 is 26+2 or
        ' AB, and 52 is 26+26 or AZ.
        Assert.Equal({"Z1", "AB5", "AZ2"}, {OfficeUtil.XLS_Get_Address(1, 26), OfficeUtil.XLS_Get_Address(5, 28), OfficeUtil.XLS_Get_Address(2, 52)})
        ' Rows 1 and 2 are empty, "c3" sits in C3 and "e4" in E4. The used range therefore starts
        ' at C3, and its last cell is column 5, row 4.
        Dim sPath = Docs.Workbook(Docs.Folder(), "u.xlsx", {}, {}, {"", "", "c3"}, {"", "", "", "", "e4"})
        Dim iCol, iRow As Integer
        Assert.True(OfficeUtil.XLS_Open_File(sPath))
        Try
            OfficeUtil.XLS_Last_Cell(OfficeUtil.xlBook.Worksheets.Item(1), iCol, iRow)
        Finally
            ' The Excel application is closed even when XLS_Last_Cell throws, so no instance is
            ' left open for later tests.
            OfficeUtil.XLS_Close_App()
        End Try
        Assert.Equal({5, 4}, {iCol, iRow})
    End Sub

End Class
