''' <summary> Job 1: the start, with the trial check in force, and the settings kept in the INI file. </summary>
Public Class StartTests

    <Fact>
    Public Sub FirstStartShowsVersionWindowThenSettingsComeBack()
        Dim sLimit As String = Nothing
        Dim sTitle As String = Nothing
        Dim bOption As Boolean
        Dim oHistory As New List(Of String)
        Ui.Run(Sub()
                   Ui.When(Of FormVersion)(Sub(f)
                                               sLimit = f.lblLimit.Text
                                               f.btnOk.PerformClick()
                                           End Sub)
                   Ui.StartProgram(Sub(f)
                                       sTitle = f.Text
                                       f.btnSearchOption.PerformClick()
                                       f.cboSearch.Items.Add("りんご")
                                   End Sub)
                   Ui.Restart(Sub(f)
                                       bOption = f.grpSerchOption.Enabled
                                       oHistory.AddRange(f.cboSearch.Items.Cast(Of String)())
                                   End Sub)
               End Sub)
        Assert.Equal(Today.AddMonths(AppUtil.C_AddMonth).ToShortDateString(), sLimit)
        Assert.Equal("Word検索置換", sTitle)
        Assert.DoesNotContain("FormVersion", Ui.Dialogs)
        Assert.True(bOption)
        Assert.Equal({"りんご"}, oHistory)
    End Sub

End Class
