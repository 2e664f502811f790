''' <summary> Jobs 8 to 14: the main window's own work, without Office except where a job replaces text. </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' Raise calls a non-public instance method such as OnKeyDown or OnGotFocus by name through
    ''' reflection. This fires key, focus and column-click handling as the control itself would. A
    ''' misspelled name makes GetMethod return Nothing, and the Invoke call then throws.
    ''' </summary>
    Private Shared Sub Raise(oControl As Control, sMethod As String, oArgs As EventArgs)
        oControl.GetType().GetMethod(sMethod, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oControl, {oArgs})
    End Sub

    ''' <summary> The four presets fill both boxes from the option lists; kana converts both ways and the lists come back whole. </summary>
    <Fact>
    Public Sub PresetsConvertKanaBothWaysAndTheListsSurviveARestart()
        ' The paragraph mixes plain katakana, a space and a voiced kana. The half-width form
        ' spells ガ as two characters, ｶﾞ.
        Dim sPath = Docs.Make(Docs.Folder(), "k.docx", Docs.P("アイウ ガ"))
        Dim oBoxes As New List(Of String)
        Dim oTexts As New List(Of String)
        Ui.Run(Sub()
                   Ui.StartProgram(Sub(f)
                                       f.mnuWeisu.PerformClick()
                                       ' Each check adds either a name or an empty string. A
                                       ' failing preset shows up as a blank at its own place in
                                       ' the list compared at the end.
                                       oBoxes.Add(If(f.cboSearch.Text = clsSetting.C_WEISU AndAlso f.cboReplace.Text = clsSetting.C_SEISU AndAlso f.chkWide.Checked AndAlso f.chkUpLow.Checked, "weisu", ""))
                                       f.mnuSeisu.PerformClick()
                                       oBoxes.Add(If(f.cboSearch.Text = clsSetting.C_SEISU AndAlso f.cboReplace.Text = clsSetting.C_WEISU, "seisu", ""))
                                   End Sub)
                   ' Restart opens the program again with the document and reads the settings the
                   ' first run saved. The kana presets and the saved lists are therefore checked
                   ' after a reload.
                   Ui.Restart(Sub(f)
                                  f.mnuWkana.PerformClick()
                                  ' Each preset is searched and then replaced with exactly what it
                                  ' put into the boxes. The document text is read after each pass.
                                  Ui.Search(f, f.cboSearch.Text)
                                  Ui.ReplaceAll(f, f.cboReplace.Text)
                                  oTexts.AddRange(Docs.Texts(sPath))
                                  f.mnuSkana.PerformClick()
                                  Ui.Search(f, f.cboSearch.Text)
                                  Ui.ReplaceAll(f, f.cboReplace.Text)
                                  oTexts.AddRange(Docs.Texts(sPath))
                                  ' The saved lists must equal the built-in constants after the
                                  ' restart, showing they were stored and read back without loss.
                                  oBoxes.Add(If(Setting.txtWkana = clsSetting.C_WKANA AndAlso Setting.txtSkana = clsSetting.C_SKANA, "whole", ""))
                              End Sub, sPath)
               End Sub)
        Assert.Equal({"weisu", "seisu", "whole"}, oBoxes)
        ' The first pass turns full-width kana into half-width, and the second pass restores the
        ' original text exactly.
        Assert.Equal("ｱｲｳ ｶﾞ|アイウ ガ", String.Join("|", oTexts))
    End Sub

    ''' <summary> Copying from both lists, deleting and selecting rows by keys and menus, and sorting by a column. </summary>
    <Fact>
    Public Sub CopyDeleteSelectAndSortTheLists()
        Dim sDir = Docs.Folder()
        Dim sPath = Docs.Make(sDir, "a.docx", Docs.P("apple 1"), Docs.P("apple 2"), Docs.P("apple 3"))
        Dim oClips As New List(Of String)
        Dim oCounts As New List(Of Integer)
        Dim oOrder As New List(Of String)
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         ' Before any search, lvwSearch already lists the document
                                         ' passed at startup. Copying row 0 therefore gives its
                                         ' full path plus a newline.
                                         f.lvwSearch.Items(0).Selected = True
                                         f.mnuCopy.PerformClick()
                                         oClips.Add(Clipboard.GetText())
                                         Ui.Search(f, "apple")
                                         ' Row 1 of the results is the second hit, "apple 2". It
                                         ' stays selected for the next three copies.
                                         f.lvwReplace.Items(1).Selected = True
                                         ' Ctrl+C on the results copies the whole row
                                         ' tab-separated: row number, folder, file name, position,
                                         ' value and the still-empty replacement column.
                                         Raise(f.lvwReplace, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.C))
                                         oClips.Add(Clipboard.GetText())
                                         ' cmsCopyFull copies the full path of the selected row's
                                         ' document, and cmsCopyValue copies only the matched
                                         ' value.
                                         f.cmsCopyFull.PerformClick()
                                         oClips.Add(Clipboard.GetText())
                                         f.cmsCopyValue.PerformClick()
                                         oClips.Add(Clipboard.GetText())
                                         ' One click on column 0 orders the rows by their number.
                                         ' After this click the order is 3, 2, 1.
                                         Raise(f.lvwReplace, "OnColumnClick", New ColumnClickEventArgs(0))
                                         oOrder.AddRange(f.lvwReplace.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                                         ' Delete removes the selected row, which is still "apple
                                         ' 2" after sorting, leaving two rows.
                                         Raise(f.lvwReplace, "OnKeyDown", New KeyEventArgs(Keys.Delete))
                                         oCounts.Add(f.lvwReplace.Items.Count)
                                         Raise(f.lvwReplace, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.A))
                                         oCounts.Add(f.lvwReplace.SelectedItems.Count)
                                         ' Clearing the selection first makes the menu delete act
                                         ' on row 0 alone. After it, one row is left for
                                         ' mnuAllSelect to select.
                                         f.lvwReplace.SelectAllItem(False)
                                         f.lvwReplace.Items(0).Selected = True
                                         f.mnuDel.PerformClick()
                                         f.mnuAllSelect.PerformClick()
                                         oCounts.Add(f.lvwReplace.SelectedItems.Count)
                                     End Sub, sPath))
        Dim sLine = Environment.NewLine
        ' Every clip ends in Environment.NewLine. The row copy also keeps the trailing tab of its
        ' empty replacement column.
        Assert.Equal({sPath & sLine, "2" & vbTab & sDir & vbTab & "a.docx" & vbTab & "1 ページ 2 行" & vbTab & "apple 2" & vbTab & sLine, sPath & sLine, "apple 2" & sLine}, oClips)
        Assert.Equal({"3", "2", "1"}, oOrder)
        Assert.Equal({2, 2, 1}, oCounts)
    End Sub

    ''' <summary> The regular-expression samples, the option panel (kept after a restart) and the status-bar hints. </summary>
    <Fact>
    Public Sub SearchHelpersInsertTokensToggleThePanelAndShowHints()
        Dim oSeen As New List(Of String)
        Ui.Run(Sub()
                   Ui.StartProgram(Sub(f)
                                       f.chkRegEx.Checked = True
                                       ' The five sample items are clicked in this order, and each
                                       ' adds its token to the search text. Together they build
                                       ' "^()+?{n,m}$".
                                       For Each oItem In {f.cmsRegSample_Start, f.cmsRegSample_Group, f.cmsRegSample_OneUpShort, f.cmsRegSample_n_m, f.cmsRegSample_End}
                                           oItem.PerformClick()
                                       Next
                                       oSeen.Add(f.cboSearch.Text)
                                       ' Focus is lost and then regained so the status bar shows
                                       ' the search box's hint for regex mode. The expected text
                                       ' keeps its trailing space.
                                       Raise(f.cboSearch, "OnLostFocus", EventArgs.Empty)
                                       Raise(f.cboSearch, "OnGotFocus", EventArgs.Empty)
                                       oSeen.Add(f.tssLabel.Text)
                                       Raise(f.cboSearch, "OnLostFocus", EventArgs.Empty)
                                       ' Focusing chkWide replaces the hint with that box's own
                                       ' text about telling A and Ａ apart.
                                       Raise(f.chkWide, "OnGotFocus", EventArgs.Empty)
                                       oSeen.Add(f.tssLabel.Text)
                                       f.btnSearchOption.PerformClick()
                                       oSeen.Add(f.btnSearchOption.Text & f.grpSearchOption.Height)
                                   End Sub)
                   Ui.Restart(Sub(f)
                                  ' The panel state from one click in the first run is read back
                                  ' after the restart. A second click switches it the other way.
                                  oSeen.Add(f.btnSearchOption.Text & f.grpSearchOption.Height)
                                  f.btnSearchOption.PerformClick()
                                  oSeen.Add(f.btnSearchOption.Text & f.grpSearchOption.Height)
                              End Sub)
               End Sub)
        Assert.Equal({"^()+?{n,m}$", "正規表現を利用して検索可能です。 ", "[A]と[Ａ]を区別します。", "-83", "-83", "+15"}, oSeen)
    End Sub

    ''' <summary> Every option shown, saved on OK and kept after a restart; the histories cleared and the templates reset. </summary>
    <Fact>
    Public Sub OptionsAreKeptAfterARestartAndClearTheHistories()
        Dim oShown As New List(Of String)
        Ui.Run(Sub()
                   Ui.StartProgram(Sub(f)
                                       ' One entry in each history gives the two clear buttons
                                       ' something to remove. The restart then shows both counts
                                       ' as zero.
                                       f.cboSearch.Items.Add("old")
                                       f.cboReplace.Items.Add("old")
                                       Ui.When(Of frmOption)(Sub(o)
                                                                 ' Every box is flipped, so each saved value differs
                                                                 ' from where it started. chkFinishMsg comes back
                                                                 ' False while the others come back True.
                                                                 For Each oBox In {o.chkTaskIcon, o.chkReplaceBC, o.chkReadOnlyBC, o.chkBackup, o.chkListDelete, o.chkReadOnlyRep, o.chkFinishMsg}
                                                                     oBox.Checked = Not oBox.Checked
                                                                 Next
                                                                 o.txtPassword.Text = "pw"
                                                                 o.txtWkana.Text = "ア"
                                                                 o.pnlBackColor.BackColor = Drawing.Color.FromArgb(1, 2, 3)
                                                                 ' Ui.Reply queues the Yes answer for the
                                                                 ' confirmation each clear button asks before it
                                                                 ' empties its history.
                                                                 Ui.Reply(DialogResult.Yes)
                                                                 o.btnClearSearch.PerformClick()
                                                                 Ui.Reply(DialogResult.Yes)
                                                                 o.btnClearReplace.PerformClick()
                                                                 o.btnOK.PerformClick()
                                                             End Sub)
                                       f.mnuOption.PerformClick()
                                   End Sub)
                   Ui.Restart(Sub(f)
                                  oShown.Add(f.cboSearch.Items.Count & f.cboReplace.Items.Count.ToString())
                                  Ui.When(Of frmOption)(Sub(o)
                                                            oShown.Add(String.Join(",", {o.chkTaskIcon, o.chkReplaceBC, o.chkReadOnlyBC, o.chkBackup, o.chkListDelete, o.chkReadOnlyRep, o.chkFinishMsg}.Select(Function(c) c.Checked)))
                                                            ' Only the blue part of the saved colour, 3, is
                                                            ' compared, together with the password and kana text
                                                            ' typed earlier.
                                                            oShown.Add(o.txtPassword.Text & o.txtWkana.Text & o.pnlBackColor.BackColor.B)
                                                            ' The template reset runs on tab index 3. Its result
                                                            ' is read while the window is open, and Cancel then
                                                            ' closes it without saving the reset.
                                                            o.tabOption.SelectedIndex = 3
                                                            o.btnTemplateReset.PerformClick()
                                                            oShown.Add(If(o.txtWkana.Text = clsSetting.C_WKANA AndAlso o.txtSeisu.Text = clsSetting.C_SEISU, "reset", ""))
                                                            o.btnCancel.PerformClick()
                                                        End Sub)
                                  f.mnuOption.PerformClick()
                              End Sub)
               End Sub)
        Assert.Equal({"00", "True,True,True,True,True,True,False", "pwア3", "reset"}, oShown)
    End Sub

    ''' <summary> Title, version and trial limit; the payment button's mail form. </summary>
    <Fact>
    Public Sub VersionWindowShowsTheTrialAndOpensTheMailForm()
        Dim oShown As New List(Of String)
        Ui.Run(Sub() Ui.StartProgram(Sub(f)
                                         ' Ui.When is registered before the menu click that opens
                                         ' the version window. The mail form's handler is
                                         ' registered before btnRegist opens that form, so each
                                         ' handler is ready when its window appears.
                                         Ui.When(Of FormVersion)(Sub(v)
                                                                     oShown.Add(v.lblExeName.Text)
                                                                     oShown.Add(v.lblLimit.Text)
                                                                     Ui.When(Of FormMail)(Sub(m)
                                                                                              oShown.Add(m.txtTo.Text & " " & m.txtSubject.Text & " " & m.txtBody.Text.Contains("Word検索置換"))
                                                                                              m.btnCancel.PerformClick()
                                                                                          End Sub)
                                                                     v.btnRegist.PerformClick()
                                                                     v.btnOk.PerformClick()
                                                                 End Sub)
                                         f.mnuVersion.PerformClick()
                                     End Sub))
        ' The trial limit shown is today's date one month ahead, in the short date format of the
        ' current culture.
        Assert.Equal({"Word検索置換 Version 1.0.0", Today.AddMonths(1).ToShortDateString(), "author@mail.example シェアウェア送金 True"}, oShown)
    End Sub

    ''' <summary>
    ''' With the option on, minimizing shows the tray icon and hides the taskbar button, and the tray menu
    ''' ends the program. (Its restore entry sets WindowState to Normal; under Mono the window that
    ''' ShowInTaskbar recreated stays iconified, see the README, so that entry is tried by hand on Windows.)
    ''' </summary>
    <Fact>
    Public Sub MinimizingGoesToTheTrayWhoseMenuEndsTheProgram()
        Dim oStates As New List(Of String)
        Ui.Run(Sub()
                   ' The tray option is set in Setting and written to a freshly deleted ini file.
                   ' Restart then starts the program with the option on.
                   Setting.chkTaskIcon = True
                   Ui.DeleteIni()
                   IniUtil.Set_OptionSetting(Setting, Ui.Ini)
                   Ui.Restart(Sub(f)
                                  f.WindowState = FormWindowState.Minimized
                                  ' Pump runs the message loop for a while so the resize handling
                                  ' that swaps taskbar button and tray icon has run before the
                                  ' check.
                                  Ui.Pump(1000)
                                  oStates.Add(f.TaskIcon.Visible & " " & f.ShowInTaskbar)
                                  ' The tray menu's end entry closes and disposes the main form,
                                  ' which the second check reads.
                                  f.cmsEnd.PerformClick()
                                  oStates.Add(f.IsDisposed.ToString())
                              End Sub)
               End Sub)
        Assert.Equal({"True False", "True"}, oStates)
    End Sub

    ''' <summary> Ending from the File menu saves the window position, column widths and folders. </summary>
    <Fact>
    Public Sub ExitSavesPositionColumnWidthsAndFolders()
        Dim sDir = Docs.Folder()
        Dim oRestored As New List(Of String)
        Ui.Run(Sub()
                   Ui.StartProgram(Sub(f)
                                       f.Left = 40
                                       f.Width = 700
                                       f.lvwSearch.Columns(1).Width = 150
                                       ' sTemplateFile is a shared value set directly. The restart
                                       ' shows that ending through mnuEnd saves it along with the
                                       ' window and column sizes.
                                       sTemplateFile = sDir
                                       f.mnuEnd.PerformClick()
                                   End Sub)
                   ' Left, width, column width and the folder are read from the restarted window
                   ' and compared as one string.
                   Ui.Restart(Sub(f) oRestored.Add(f.Left & " " & f.Width & " " & f.lvwSearch.Columns(1).Width & " " & (sTemplateFile = sDir)))
               End Sub)
        Assert.Equal({"40 700 150 True"}, oRestored)
    End Sub

End Class
