''' <summary> The rules that replacing rests on: the preview, the refusals, and how documents are opened and saved. </summary>
Public Class ReplaceRuleTests

    ''' <summary>
    ''' "|" pairs replace by position and leave text that an earlier pair wrote alone, keep the document's
    ''' tabs, and end with an empty search or replacement; regex mode uses the groups.
    ''' </summary>
    <Fact>
    Public Sub PreviewReplacesPairsOnceAndUsesRegexGroups()
        Dim oPreview As New List(Of String)
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         ' Each hit is replaced pair by pair in place. "ab"
                                         ' becomes "bc", not "cc", because the "b" written for "a"
                                         ' is not searched again by the second pair.
                                         Ui.Search(f, "a|b")
                                         ' Answering No to the confirmation leaves the documents
                                         ' unchanged. Column 5 of each row then holds only the
                                         ' preview of the replaced text.
                                         Ui.ReplaceAll(f, "b|c", DialogResult.No)
                                         oPreview.AddRange(From i As ListViewItem In f.lvwReplace.Items Select i.SubItems(5).Text)
                                         ' "a|" has an empty second condition and "|" two empty
                                         ' replacements. "a" is deleted, and the empty pair adds
                                         ' nothing, giving "b 120円" and a tab before "b".
                                         Ui.Search(f, "a|")
                                         Ui.ReplaceAll(f, "|", DialogResult.No)
                                         oPreview.AddRange(From i As ListViewItem In f.lvwReplace.Items Select i.SubItems(5).Text)
                                         f.chkRegEx.Checked = True
                                         ' In regex mode the replacement may refer to groups. "$1
                                         ' yen" keeps the digits captured by (\d+) and drops the
                                         ' 円.
                                         Ui.Search(f, "(\d+)円")
                                         Ui.ReplaceAll(f, "$1 yen", DialogResult.No)
                                         oPreview.Add(f.lvwReplace.Items(0).SubItems(5).Text)
                                     End Sub, Docs.Make(Docs.Folder(), "a.docx", Docs.P("ab 120円"), Docs.P("a" & vbTab & "b"))))
        Assert.Equal({"bc 120円", "b" & vbTab & "c", "b 120円", vbTab & "b", "ab 120 yen"}, oPreview)
    End Sub

    <Fact>
    Public Sub SearchIsRefusedWithoutFilesTextOrAValidPattern()
        ' iHits starts at -1 so the final check proves it was read from the list after the invalid
        ' pattern.
        Dim iHits As Integer = -1
        Ui.Run(Sub()
                   ' The first program has no documents, and the second has a document but an
                   ' empty condition and then an unbalanced pattern. These three refusals produce
                   ' two messages, and no hits are listed.
                   Ui.StartProgram(Sub(f) Ui.Search(f, "apple"))
                   Ui.StartProgram(Sub(f)
                                       Ui.Search(f, "")
                                       f.chkRegEx.Checked = True
                                       Ui.Search(f, "(apple")
                                       iHits = f.lvwReplace.Items.Count
                                   End Sub, Docs.Make(Docs.Folder(), "a.docx", Docs.P("apple")))
               End Sub)
        Assert.Equal("検索条件が入力されていません。", Ui.Messages(0))
        Assert.Equal(2, Ui.Messages.Count)
        Assert.Equal(0, iHits)
    End Sub

    <Fact>
    Public Sub ReplaceIsRefusedWhenConditionsChangedPartsDifferOrNothingIsLeft()
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         Ui.Search(f, "a|b")
                                         ' Turning chkUpLow on after the search makes the
                                         ' conditions differ from the listed results, so the first
                                         ' replace is refused until a new search.
                                         f.chkUpLow.Checked = True
                                         Ui.ReplaceAll(f, "x|y")
                                         f.chkUpLow.Checked = False
                                         ' The single replacement "x" does not match the two
                                         ' search parts, so it is refused by the part count.
                                         Ui.ReplaceAll(f, "x")
                                         Ui.ReplaceAll(f, "x|y")
                                         ' The one-paragraph hit was replaced by the previous
                                         ' call, so nothing is left to replace.
                                         Ui.ReplaceAll(f, "x|y")
                                     End Sub, Docs.Make(Docs.Folder(), "a.docx", Docs.P("ab"))))
        Assert.Equal({"検索条件と検索結果が一致しません。再度検索してください。", "検索と置換のキーワードの数が一致しません。",
                      "1 件置換しますがよろしいですか？", "置換が完了しました。", "置換対象がありません。"}, Ui.Messages)
    End Sub

    ''' <summary> A selection holding a row already replaced replaces and saves only the other rows. </summary>
    <Fact>
    Public Sub ReplaceSkipsRowsAlreadyReplaced()
        Dim sDir = Docs.Folder()
        Docs.Make(sDir, "a.docx", Docs.P("ACME"))
        Dim sSecond = Docs.Make(sDir, "b.docx", Docs.P("ACME Ltd"))
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         Ui.Search(f, "ACME")
                                         ' Row 0 is replaced alone through btnReplace, after
                                         ' Ui.Reply answers its confirmation. The later
                                         ' replace-all counts only the other row, which is why
                                         ' both confirmations say 1.
                                         f.lvwReplace.Items(0).Selected = True
                                         f.cboReplace.Text = "Corp"
                                         Ui.Reply(DialogResult.Yes)
                                         f.btnReplace.PerformClick()
                                         Ui.ReplaceAll(f, "Corp")
                                     End Sub, sDir))
        Assert.Equal({"1 件置換しますがよろしいですか？", "置換が完了しました。", "1 件置換しますがよろしいですか？", "置換が完了しました。"}, Ui.Messages)
        Assert.Equal({"Corp Ltd"}, Docs.Texts(sSecond))
    End Sub

    ''' <summary>
    ''' With the backup option a dated copy is kept; a read-only document is refused, or with its option
    ''' written to name_Replace.docx, and stays as it was.
    ''' </summary>
    <Fact>
    Public Sub ReplaceBacksUpAndKeepsReadOnlyDocuments()
        Dim sDir = Docs.Folder()
        Dim sWritable = Docs.Make(sDir, "w.docx", Docs.P("apple"))
        Dim sReadOnly = Docs.Make(sDir, "r.docx", Docs.P("apple"))
        ' The read-only attribute is set on the file itself. The first replace must refuse it and
        ' leave its text unchanged.
        File.SetAttributes(sReadOnly, FileAttributes.ReadOnly)
        Dim oRefused As New List(Of String)
        Dim sMessage As String = Nothing
        Ui.Run(Sub()
                   Ui.StartProgram(Sub(f)
                                       Ui.Search(f, "apple")
                                       Ui.ReplaceAll(f, "pear")
                                       ' Rows whose replace failed are coloured C_ROW_ERROR.
                                       ' Column 2 gives the file name of each.
                                       oRefused.AddRange(From i As ListViewItem In f.lvwReplace.Items Where i.BackColor = C_ROW_ERROR Select i.SubItems(2).Text)
                                   End Sub, sDir)
                   sMessage = Ui.Messages.Last()
                   ' Backup and read-only writing are switched on and saved to the ini before the
                   ' restart, so the second run reads them.
                   Setting.chkBackup = True
                   Setting.chkReadOnlyRep = True
                   IniUtil.Set_OptionSetting(Setting, Ui.Ini)
                   Ui.Restart(Sub(f)
                                  ' After the first run w.docx holds "pear" and r.docx still
                                  ' "apple". The two-part search reaches both, and both parts are
                                  ' replaced by "plum".
                                  Ui.Search(f, "pear|apple")
                                  Ui.ReplaceAll(f, "plum|plum")
                              End Sub, sDir)
               End Sub)
        Assert.Equal({"r.docx"}, oRefused)
        Assert.StartsWith("いくつかの置換に失敗しました。", sMessage)
        Assert.Equal({"apple"}, Docs.Texts(sReadOnly))
        Assert.Equal({"plum"}, Docs.Texts(Path.Combine(sDir, "r_Replace.docx")))
        Assert.Equal({"plum"}, Docs.Texts(sWritable))
        ' Exactly one backup of w.docx matches the w_ prefix, and it holds the text from before
        ' the second replace.
        Assert.Equal({"pear"}, Docs.Texts(Directory.GetFiles(sDir, "w_*.docx").Single()))
    End Sub

    ''' <summary> A text box inside a group is found, replaced and stays in its group. </summary>
    <Fact>
    Public Sub ReplaceReachesATextBoxInAGroup()
        ' The group holds two named text boxes. Only Box A contains the search text.
        Dim sPath = Docs.Make(Docs.Folder(), "g.docx", Docs.Group("Group 1", {"Box A", "apple"}, {"Box B", "kiwi"}))
        Dim oRows As New List(Of String)
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         Ui.Search(f, "apple")
                                         ' Column 3 is the position column. For a text box it
                                         ' shows the box name in brackets.
                                         oRows.AddRange(f.lvwReplace.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(3).Text))
                                         Ui.ReplaceAll(f, "pear")
                                     End Sub, sPath))
        Assert.Equal({"[Box A]"}, oRows)
        ' Texts are read back in box order. The unmatched box keeps "kiwi", so the replaced box
        ' stays beside it in the group.
        Assert.Equal({"pear", "kiwi"}, Docs.Texts(sPath))
    End Sub

End Class
