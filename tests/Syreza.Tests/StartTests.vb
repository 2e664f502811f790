''' <summary> Job 1: the start, with the trial check in force, and the settings kept in the INI file. </summary>
Public Class StartTests

    <Fact>
    Public Sub FirstStartShowsVersionWindowThenSettingsComeBack()
        ' Each value is copied out of the program's windows into a local here, and it is checked
        ' only after Run returns and the program has closed.
        Dim sLimit As String = Nothing
        Dim sTitle As String = Nothing
        Dim bOption As Boolean
        Dim iWidth As Integer
        Dim oHistory As New List(Of String)
        Ui.Run(Sub()
                   ' This step is queued before the main window's step, and steps are matched in
                   ' queue order. The trial check's version window must therefore show and be
                   ' answered before the main window can be handled.
                   Ui.When(Of FormVersion)(Sub(f)
                                               sLimit = f.lblLimit.Text
                                               f.btnOk.PerformClick()
                                           End Sub)
                   Ui.StartProgram(Sub(f)
                                       sTitle = f.Text
                                       f.btnSearchOption.PerformClick()
                                       f.cboSearch.Items.Add("りんご")
                                   End Sub)
                   ' The INI is changed between the two runs. Its first column width, 3000000000,
                   ' is beyond the Integer range, and the check below expects that column to come
                   ' back as 100 instead.
                   IniUtil.SetString("lvwSearch", "ColWidth", "3000000000|194|60|116", Ui.Ini)
                   ' Restart clears Dialogs. The check that FormVersion is absent therefore covers
                   ' only this second start, which reads the INI the first run wrote on closing.
                   Ui.Restart(Sub(f)
                                       bOption = f.grpSearchOption.Enabled
                                       oHistory.AddRange(f.cboSearch.Items.Cast(Of String)())
                                       iWidth = f.lvwSearch.Columns(0).Width
                                   End Sub)
               End Sub)
        Assert.Equal(Today.AddMonths(AppUtil.C_AddMonth).ToShortDateString(), sLimit)
        Assert.Equal("Word検索置換", sTitle)
        Assert.DoesNotContain("FormVersion", Ui.Dialogs)
        Assert.True(bOption)
        Assert.Equal({"りんご"}, oHistory)
        Assert.Equal(100, iWidth)
    End Sub

    ''' <summary> Option settings keep a Long beyond the Integer range and pass over a read-only property. </summary>
    <Fact>
    Public Sub OptionSettingsKeepLongValuesAndSkipReadOnlyOnes()
        Dim sIni = Path.Combine(Docs.Folder(), "o.ini")
        ' 3000000000 does not fit an Integer, so it comes back equal only if it is stored and read
        ' as a Long.
        IniUtil.Set_OptionSetting(New Options With {.Big = 3000000000L}, sIni)
        Dim oLoaded As Object = New Options
        IniUtil.Get_OptionSetting(oLoaded, sIni)
        Assert.Equal(3000000000L, CType(oLoaded, Options).Big)
    End Sub

    ''' <summary>
    ''' Fixed has a value but no setter. Loading passes only if the read-only property is left alone
    ''' and nothing is thrown.
    ''' </summary>
    Private Class Options
        Public Property Big As Long
        Public ReadOnly Property Fixed As String = "fixed"
    End Class

End Class
