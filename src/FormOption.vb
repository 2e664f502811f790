''' <summary>
''' Base of option windows. The controls of the derived form carry the names of Setting's properties:
''' their values are shown when the window opens and, on OK, written back to Setting unless a
''' FormClose_Save handler cancels. UpdateValues then tells the caller to save. Cancel changes nothing.
''' </summary>
Public Class FormOption
    Inherits FormDialog

    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    ''' <summary> 設定値オブジェクト </summary>
    Public Property Setting As Object

    ''' <summary> OKで閉じて設定値を更新した </summary>
    Public Property UpdateValues As Boolean = False

    ''' <summary> OKで閉じる前：Cancel=True で閉じない </summary>
    Public Event FormClose_Save(ByVal sender As Object, ByVal e As EventArgs, ByRef Cancel As Boolean)

    Public Sub New()
        With btnOK
            .Name = "btnOK"
            .Text = "OK"
            .Size = New Size(75, 23)
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        End With
        With btnCancel
            .Name = "btnCancel"
            .Text = "キャンセル"
            .Size = New Size(75, 23)
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        End With
        Me.Controls.Add(btnOK)
        Me.Controls.Add(btnCancel)
    End Sub

    Private Sub FormOption_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Copy_Setting(False)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim bCancel As Boolean = False

        RaiseEvent FormClose_Save(Me, e, bCancel)
        If bCancel Then Exit Sub

        Copy_Setting(True)
        UpdateValues = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies between Setting's properties and the check boxes and text boxes of the same name:
    ''' bSave=True writes the controls into Setting, False shows Setting in the controls.
    ''' </summary>
    Private Sub Copy_Setting(ByVal bSave As Boolean)
        If Setting Is Nothing Then Exit Sub

        For Each oC As Control In ControlUtil.Get_All_Controls(Me)
            Dim oProp As Reflection.PropertyInfo = Setting.GetType().GetProperty(oC.Name)
            If oProp Is Nothing Then Continue For

            If TypeOf oC Is CheckBox Then
                If bSave Then
                    oProp.SetValue(Setting, CType(oC, CheckBox).Checked, Nothing)
                Else
                    CType(oC, CheckBox).Checked = CBool(oProp.GetValue(Setting, Nothing))
                End If
            ElseIf TypeOf oC Is TextBox Then
                If bSave Then
                    oProp.SetValue(Setting, oC.Text, Nothing)
                Else
                    oC.Text = CStr(oProp.GetValue(Setting, Nothing))
                End If
            End If
        Next
    End Sub

End Class
