Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The shareware check and the program's title, paths and version window come first; the
        ''' start ends when AppUtil.Init refuses.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            If Not AppUtil.Init(Form1) Then e.Cancel = True
        End Sub

    End Class

End Namespace
