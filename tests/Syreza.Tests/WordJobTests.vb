''' <summary> Jobs 2 to 5: documents added, searched, replaced and opened through Word, and the progress window's cancel. </summary>
Public Class WordJobTests

    ''' <summary> Body text, a table and a text box holding "apple", a document in a subfolder, and files that are no documents. </summary>
    Private Shared Function Sample() As String
        Dim sDir = Docs.Folder()
        ' The sample holds one body hit in each case, a full-width "ａｐｐｌｅ", a table cell, a text
        ' box and a document in a subfolder. These let each search option drop a known hit.
        Docs.Make(sDir, "a.docx", Docs.P("Apple pie"), Docs.P("no fruit"), Docs.Table({"りんご apple", "x"}, {"y", "z"}), Docs.Shape("Text Box 1", "box apple"), Docs.P("last ａｐｐｌｅ"))
        Docs.Make(Directory.CreateDirectory(Path.Combine(sDir, "sub")).FullName, "b.docx", Docs.P("banana apple"))
        ' This file is not a document, so no way of adding it may list it.
        File.WriteAllText(Path.Combine(sDir, "notes.txt"), "apple")
        Return sDir
    End Function

    ''' <summary> The result list as "name|place|value" rows. </summary>
    Private Shared Function Rows(f As Form1) As List(Of String)
        ' Subitems 2, 3 and 4 are the document name, the place and the hit's text.
        Return f.lvwReplace.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(2).Text & "|" & i.SubItems(3).Text & "|" & i.SubItems(4).Text).ToList()
    End Function

    ''' <summary> From the command line, by dropping, and through the File menu's file and folder dialogs; no duplicates. </summary>
    <Fact>
    Public Sub AddDocumentsFromTheCommandLineDroppingAndTheFileMenu()
        Dim sDir = Sample()
        Dim sDropped = Docs.Make(Docs.Folder(), "c.docx", Docs.P("c"))
        Dim sChosen = Docs.Make(Docs.Folder(), "d.docx", Docs.P("d"))
        Dim sFolder = Docs.Folder()
        Docs.Make(sFolder, "e.docx", Docs.P("e"))
        Dim oFiles As New List(Of String)
        Ui.Run(Sub()
                   Ui.StartProgram(Sub(f)
                                       ' The drop repeats a.docx, which the command line already
                                       ' added, and includes notes.txt. Neither may add a row.
                                       Dim oData As New DataObject(DataFormats.FileDrop, {Path.Combine(sDir, "a.docx"), sDropped, Path.Combine(sDir, "notes.txt")})
                                       ' OnDragDrop is protected, so reflection calls it on the
                                       ' search list with a FileDrop payload, as a real drop
                                       ' would.
                                       GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f.lvwSearch, {New DragEventArgs(oData, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)})
                                       ' Two quoted paths typed into the file name box pick two
                                       ' files at once. c.docx was already dropped, so only d.docx
                                       ' is new.
                                       Ui.Choose("""" & sChosen & """ """ & sDropped & """")
                                       f.mnuFileBrows.PerformClick()
                                       sWordDir = sFolder
                                       ' OK is pressed without a folder typed in, so the folder
                                       ' added is the one the dialog starts in, which is set
                                       ' through sWordDir just above.
                                       Ui.Choose()
                                       f.mnuFolderBrows.PerformClick()
                                       ' Each row becomes its name plus whether its size column
                                       ' ends in " KB". a, b, c, d and e must each appear once, in
                                       ' the order they were added.
                                       oFiles.AddRange(f.lvwSearch.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text & " " & i.SubItems(2).Text.EndsWith(" KB")))
                                   End Sub, sDir)
               End Sub)
        Assert.Equal({"a.docx True", "b.docx True", "c.docx True", "d.docx True", "e.docx True"}, oFiles)
    End Sub

    <Fact>
    Public Sub SearchFindsBodyTableAndShapeTextWithItsPlace()
        Dim oRows As New List(Of String)
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         Ui.Search(f, "apple")
                                         oRows.AddRange(Rows(f))
                                         oRows.Add(f.tssLabel.Text)
                                     End Sub, Sample()))
        ' Five hits are expected in this order: the two body lines of a.docx, then its text box
        ' (whose text keeps a trailing vbCr), then its table cell, then b.docx. The status line
        ' carries the count of 5.
        Assert.Equal("a.docx|1 ページ 1 行|Apple pie/a.docx|1 ページ 6 行|last ａｐｐｌｅ/a.docx|[Text Box 1]|box apple" & vbCr &
                     "/a.docx|[Table 1,R1C1]|りんご apple/b.docx|1 ページ 1 行|banana apple/検索を終了しました。[件数：5]", String.Join("/", oRows))
    End Sub

    ''' <summary> Case, width, the places searched, the direction and several conditions. </summary>
    <Fact>
    Public Sub SearchOptionsNarrowAndOrderTheHits()
        Dim oCounts As New List(Of Integer)
        Dim oBackwards As New List(Of String)
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         ' Matching case drops "Apple pie", giving 4. Matching
                                         ' width instead drops the full-width line, giving 4
                                         ' again. Leaving out shapes and tables as well leaves
                                         ' only "Apple pie" and "banana apple", giving 2.
                                         f.chkUpLow.Checked = True
                                         Ui.Search(f, "apple")
                                         oCounts.Add(f.lvwReplace.Items.Count)
                                         f.chkUpLow.Checked = False
                                         f.chkWide.Checked = True
                                         Ui.Search(f, "apple")
                                         oCounts.Add(f.lvwReplace.Items.Count)
                                         f.chkSearchShape.Checked = False
                                         f.chkSearchTable.Checked = False
                                         Ui.Search(f, "apple")
                                         oCounts.Add(f.lvwReplace.Items.Count)
                                         f.cboUpDown.SelectedIndex = 1
                                         ' "|" joins two conditions. With the direction set
                                         ' backwards, the "fruit" line is listed before the "pie"
                                         ' line.
                                         Ui.Search(f, "pie|fruit")
                                         oBackwards.AddRange(Rows(f))
                                     End Sub, Sample()))
        Assert.Equal({4, 4, 2}, oCounts)
        Assert.Equal({"a.docx|1 ページ 2 行|no fruit", "a.docx|1 ページ 1 行|Apple pie"}, oBackwards)
    End Sub

    <Fact>
    Public Sub ReplaceWritesTheSelectedHitsIntoTheDocuments()
        Dim sDir = Sample()
        Dim oColours As New List(Of Boolean)
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         Ui.Search(f, "apple")
                                         f.lvwReplace.SelectAllItem()
                                         ' Row 1 is the full-width "last ａｐｐｌｅ" hit. With it
                                         ' unselected, four hits are replaced, and the
                                         ' confirmation says 4.
                                         f.lvwReplace.Items(1).Selected = False
                                         f.cboReplace.Text = "pear"
                                         ' The answer is queued before the click because the
                                         ' confirmation box shows while the click is still
                                         ' running.
                                         Ui.Reply(DialogResult.Yes)
                                         f.btnReplace.PerformClick()
                                         ' Only the replaced rows take the replace colour, so row
                                         ' 1 is expected to read False.
                                         oColours.AddRange(f.lvwReplace.Items.Cast(Of ListViewItem)().Select(Function(i) i.BackColor = C_ROW_REPLACE))
                                     End Sub, sDir))
        Assert.Equal({"4 件置換しますがよろしいですか？", "置換が完了しました。"}, Ui.Messages)
        Assert.Equal({True, False, True, True, True}, oColours)
        Assert.Equal("pear pie|no fruit|りんご pear|x|y|z|box pear|last ａｐｐｌｅ", String.Join("|", Docs.Texts(Path.Combine(sDir, "a.docx"))))
        Assert.Equal({"banana pear"}, Docs.Texts(Path.Combine(sDir, "sub", "b.docx")))
    End Sub

    ''' <summary> A table hit is selected as its cell; with a hit of a second document, each is selected in its own document. </summary>
    <Fact>
    Public Sub OpenSelectsTheHitInWord()
        Dim oOut As New StringWriter
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         ' The table hit in a.docx comes first and the b.docx hit
                                         ' second.
                                         Ui.Search(f, "りんご|banana")
                                         f.lvwReplace.Items(0).Selected = True
                                         Dim oConsole = Console.Out
                                         ' Word's selection is written to Console.Out here. The
                                         ' console is swapped for a writer during the two opens
                                         ' and put back in Finally, so later output is not lost.
                                         Console.SetOut(oOut)
                                         Try
                                             f.mnuOpenReadOnly.PerformClick()
                                             ' Row 0 stays selected. The second open therefore
                                             ' covers hits in two documents, and each must be
                                             ' selected in its own one.
                                             f.lvwReplace.Items(1).Selected = True
                                             f.mnuOpenReadOnly.PerformClick()
                                         Finally
                                             Console.SetOut(oConsole)
                                         End Try
                                     End Sub, Sample()))
        ' A selected table cell ends with Word's end-of-cell mark, vbCr followed by ChrW(7).
        Assert.Contains("[Word] Selection: りんご apple" & vbCr & ChrW(7), oOut.ToString())
        Assert.Contains("[Word] Selection: banana apple" & vbCr, oOut.ToString())
    End Sub

    <Fact>
    Public Sub CancelInTheProgressWindowStopsTheSearch()
        Dim sDir = Docs.Folder()
        ' Thirty documents give the search enough work for Cancel in the progress window to land
        ' before the last one.
        For i As Integer = 1 To 30
            Docs.Make(sDir, "d" & i & ".docx", Docs.P("apple " & i))
        Next
        Dim sStatus As String = Nothing
        Dim iHits As Integer
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         Ui.When(Of frmDialog)(Sub(d) d.btnCancel.PerformClick())
                                         Ui.Search(f, "apple")
                                         sStatus = f.tssLabel.Text
                                         iHits = f.lvwReplace.Items.Count
                                     End Sub, sDir))
        Assert.Equal("検索を中断しました。", sStatus)
        ' At least one of the 30 documents must be left unsearched, so at most 29 hits may be
        ' listed.
        Assert.InRange(iHits, 0, 29)
    End Sub

End Class
