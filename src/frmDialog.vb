''' <summary>
''' Progress window shown while Search_Word and Replace_Word run. Its cancel button sets
''' tBgw.bCancel, which the search and replace loops check between documents and items.
''' </summary>
Public Class frmDialog
    Inherits FormDialog

    Friend WithEvents lblMessage As New Label
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        Me.CloseBox = False
        Me.ClientSize = New Size(240, 80)
        With lblMessage
            .Text = "処理中です。しばらくお待ちください。"
            .Location = New Point(12, 12)
            .Size = New Size(216, 24)
        End With
        With btnCancel
            .Name = "btnCancel"
            .Text = "中止(&C)"
            .Location = New Point(82, 44)
            .Size = New Size(75, 23)
        End With
        Me.Controls.Add(lblMessage)
        Me.Controls.Add(btnCancel)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        tBgw.bCancel = True
        btnCancel.Enabled = False
    End Sub

End Class
