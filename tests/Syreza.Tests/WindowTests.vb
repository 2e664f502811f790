''' <summary> Jobs 11 and 12: the options window and the version window, opened from the main window's menus. </summary>
Public Class WindowTests

    <Fact>
    Public Sub OptionsOkSavesAndCancelKeepsTheOldValues()
        Dim sSaved As String = Nothing
        ' It starts True, so the check that it is False fails if the Cancel step never runs and
        ' the assignment is skipped.
        Dim bListDelete As Boolean = True
        Ui.Run(Sub()
                   Ui.StartProgram(Sub(f)
                                       ' The step is queued inside the body, before the menu
                                       ' click. The click returns only after this step has closed
                                       ' the options window, so the INI read that follows sees
                                       ' what OK wrote.
                                       Ui.When(Of frmOption)(Sub(o)
                                                                 o.chkBackup.Checked = True
                                                                 o.txtPassword.Text = "secret"
                                                                 o.btnOK.PerformClick()
                                                             End Sub)
                                       f.mnuOption.PerformClick()
                                       ' Both keys are read from the Setting section and joined
                                       ' with "|". The check expects the password exactly as
                                       ' typed, next to the checkbox state "True".
                                       sSaved = IniUtil.GetString("Setting", "txtPassword", "", Ui.Ini) & "|" & IniUtil.GetString("Setting", "chkBackup", "", Ui.Ini)
                                       Ui.When(Of frmOption)(Sub(o)
                                                                 ' After Cancel, the shared Setting must keep its old
                                                                 ' False, even though the box was ticked in the
                                                                 ' window.
                                                                 o.chkListDelete.Checked = True
                                                                 o.btnCancel.PerformClick()
                                                             End Sub)
                                       f.mnuOption.PerformClick()
                                       bListDelete = Setting.chkListDelete
                                   End Sub)
               End Sub)
        Assert.Equal("secret|True", sSaved)
        Assert.False(bListDelete)
    End Sub

    <Fact>
    Public Sub VersionWindowRefusesAWrongKey()
        Ui.Run(Sub()
                   Ui.StartProgram(Sub(f)
                                       Ui.When(Of FormVersion)(Sub(v)
                                                                   v.txtRegistUser.Text = "user.name"
                                                                   v.txtPassword.Text = "123456789"
                                                                   v.btnOk.PerformClick()
                                                               End Sub)
                                       ' No Reply is queued, so the timer answers the refusal's
                                       ' message box with OK after 300 ms and closes the version
                                       ' window if it is still open. Only then does the click
                                       ' return.
                                       f.mnuVersion.PerformClick()
                                   End Sub)
               End Sub)
        Assert.Contains("レジストキーが不正です。", Ui.Messages)
        ' A refused key must leave Tsiger unset.
        Assert.False(AppUtil.INFO.Tsiger)
    End Sub

End Class
