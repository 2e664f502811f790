''' <summary>
''' Mail form opened by FormVersion's payment button. Sending hands the address, subject and body to
''' the system's mail program as a mailto: address, as FormVersion's mail button does.
''' </summary>
Public Class FormMail
    Inherits FormDialog

    ''' <summary>
    ''' No text is assigned to lblMessage in this class; its 104-pixel height is the space left
    ''' above the address and subject rows.
    ''' </summary>
    Friend WithEvents lblMessage As New Label
    Friend WithEvents lblTo As New Label
    Friend WithEvents txtTo As New TextBox
    Friend WithEvents lblSubject As New Label
    Friend WithEvents txtSubject As New TextBox
    Friend WithEvents txtBody As New TextBox
    Friend WithEvents btnSend As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        Me.ClientSize = New Size(360, 350)
        lblMessage.SetBounds(12, 12, 336, 104)
        lblTo.SetBounds(12, 124, 60, 16)
        lblTo.Text = "宛先"
        txtTo.SetBounds(76, 120, 272, 19)
        ' Read-only, so the address is whatever code puts into txtTo, and it goes into the mailto:
        ' string as it stands, unescaped.
        txtTo.ReadOnly = True
        lblSubject.SetBounds(12, 148, 60, 16)
        lblSubject.Text = "件名"
        txtSubject.SetBounds(76, 144, 272, 19)
        txtBody.SetBounds(12, 170, 336, 140)
        ' AcceptsReturn lets Enter insert a line break in the body instead of pressing the form's
        ' accept button, if one is set.
        txtBody.Multiline = True
        txtBody.AcceptsReturn = True
        txtBody.ScrollBars = ScrollBars.Vertical
        btnSend.SetBounds(192, 318, 75, 23)
        btnSend.Text = "送信(&S)"
        btnCancel.SetBounds(273, 318, 75, 23)
        btnCancel.Text = "閉じる"
        Me.Controls.AddRange(New Control() {lblMessage, lblTo, txtTo, lblSubject, txtSubject, txtBody, btnSend, btnCancel})
    End Sub

    Private Sub btnSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSend.Click
        ' Uri.EscapeDataString keeps spaces, "&", "?" and line breaks inside the subject and body
        ' values. Close runs only after Process.Start returns, so if it fails the Catch shows the
        ' error and the form stays open with the text kept.
        Try
            ' メーラー（規定の電子メールアプリケーション）の起動
            System.Diagnostics.Process.Start("mailto:" & txtTo.Text & _
                "?subject=" & Uri.EscapeDataString(txtSubject.Text) & _
                "&body=" & Uri.EscapeDataString(txtBody.Text))
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
