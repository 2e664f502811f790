<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOption
    Inherits Syreza.FormOption

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkReplaceBC = New System.Windows.Forms.CheckBox
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.tabOption = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.btnClearReplace = New System.Windows.Forms.Button
        Me.btnClearSearch = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.chkReadOnlyBC = New System.Windows.Forms.CheckBox
        Me.pnlReadOnlyBC = New System.Windows.Forms.Panel
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.chkFinishMsg = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.pnlBackColor = New System.Windows.Forms.Panel
        Me.chkReadOnlyRep = New System.Windows.Forms.CheckBox
        Me.chkListDelete = New System.Windows.Forms.CheckBox
        Me.chkBackup = New System.Windows.Forms.CheckBox
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtWkana = New System.Windows.Forms.TextBox
        Me.btnTemplateReset = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtSeisu = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtWeisu = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtSkana = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.chkTaskIcon = New System.Windows.Forms.CheckBox
        Me.tabOption.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(276, 160)
        Me.btnOK.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(356, 160)
        Me.btnCancel.TabIndex = 2
        '
        'chkReplaceBC
        '
        Me.chkReplaceBC.AutoSize = True
        Me.chkReplaceBC.Location = New System.Drawing.Point(6, 8)
        Me.chkReplaceBC.Name = "chkReplaceBC"
        Me.chkReplaceBC.Size = New System.Drawing.Size(120, 16)
        Me.chkReplaceBC.TabIndex = 0
        Me.chkReplaceBC.Text = "文字色を変更する。"
        Me.chkReplaceBC.UseVisualStyleBackColor = True
        '
        'tabOption
        '
        Me.tabOption.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabOption.Controls.Add(Me.TabPage1)
        Me.tabOption.Controls.Add(Me.TabPage2)
        Me.tabOption.Controls.Add(Me.TabPage3)
        Me.tabOption.Controls.Add(Me.TabPage4)
        Me.tabOption.Location = New System.Drawing.Point(3, 4)
        Me.tabOption.Name = "tabOption"
        Me.tabOption.SelectedIndex = 0
        Me.tabOption.Size = New System.Drawing.Size(432, 155)
        Me.tabOption.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkTaskIcon)
        Me.TabPage1.Controls.Add(Me.btnClearReplace)
        Me.TabPage1.Controls.Add(Me.btnClearSearch)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtPassword)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(424, 130)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "全般"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'btnClearReplace
        '
        Me.btnClearReplace.Location = New System.Drawing.Point(6, 79)
        Me.btnClearReplace.Name = "btnClearReplace"
        Me.btnClearReplace.Size = New System.Drawing.Size(153, 23)
        Me.btnClearReplace.TabIndex = 4
        Me.btnClearReplace.Text = "置換履歴を削除する"
        Me.btnClearReplace.UseVisualStyleBackColor = True
        '
        'btnClearSearch
        '
        Me.btnClearSearch.Location = New System.Drawing.Point(7, 52)
        Me.btnClearSearch.Name = "btnClearSearch"
        Me.btnClearSearch.Size = New System.Drawing.Size(153, 23)
        Me.btnClearSearch.TabIndex = 3
        Me.btnClearSearch.Text = "検索履歴を削除する"
        Me.btnClearSearch.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "読み取りパスワード"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(111, 4)
        Me.txtPassword.MaxLength = 15
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(309, 19)
        Me.txtPassword.TabIndex = 1
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.chkReadOnlyBC)
        Me.TabPage2.Controls.Add(Me.pnlReadOnlyBC)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(424, 130)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "検索"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'chkReadOnlyBC
        '
        Me.chkReadOnlyBC.AutoSize = True
        Me.chkReadOnlyBC.Location = New System.Drawing.Point(6, 8)
        Me.chkReadOnlyBC.Name = "chkReadOnlyBC"
        Me.chkReadOnlyBC.Size = New System.Drawing.Size(304, 16)
        Me.chkReadOnlyBC.TabIndex = 0
        Me.chkReadOnlyBC.Text = "検索結果を読み取り専用で開く場合、背景色を設定する。"
        Me.chkReadOnlyBC.UseVisualStyleBackColor = True
        '
        'pnlReadOnlyBC
        '
        Me.pnlReadOnlyBC.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.pnlReadOnlyBC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlReadOnlyBC.Location = New System.Drawing.Point(316, 9)
        Me.pnlReadOnlyBC.Name = "pnlReadOnlyBC"
        Me.pnlReadOnlyBC.Size = New System.Drawing.Size(52, 16)
        Me.pnlReadOnlyBC.TabIndex = 1
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.chkFinishMsg)
        Me.TabPage3.Controls.Add(Me.Label9)
        Me.TabPage3.Controls.Add(Me.pnlBackColor)
        Me.TabPage3.Controls.Add(Me.chkReadOnlyRep)
        Me.TabPage3.Controls.Add(Me.chkListDelete)
        Me.TabPage3.Controls.Add(Me.chkBackup)
        Me.TabPage3.Controls.Add(Me.chkReplaceBC)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(424, 130)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "置換"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'chkFinishMsg
        '
        Me.chkFinishMsg.AutoSize = True
        Me.chkFinishMsg.Location = New System.Drawing.Point(6, 68)
        Me.chkFinishMsg.Name = "chkFinishMsg"
        Me.chkFinishMsg.Size = New System.Drawing.Size(234, 16)
        Me.chkFinishMsg.TabIndex = 4
        Me.chkFinishMsg.Text = "置換が完了した時に、メッセージを表示する。"
        Me.chkFinishMsg.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(138, 107)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(219, 12)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "※同一ファイル名がある場合上書きされます。"
        '
        'pnlBackColor
        '
        Me.pnlBackColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.pnlBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBackColor.Location = New System.Drawing.Point(206, 8)
        Me.pnlBackColor.Name = "pnlBackColor"
        Me.pnlBackColor.Size = New System.Drawing.Size(52, 16)
        Me.pnlBackColor.TabIndex = 1
        '
        'chkReadOnlyRep
        '
        Me.chkReadOnlyRep.AutoSize = True
        Me.chkReadOnlyRep.Location = New System.Drawing.Point(6, 88)
        Me.chkReadOnlyRep.Name = "chkReadOnlyRep"
        Me.chkReadOnlyRep.Size = New System.Drawing.Size(328, 16)
        Me.chkReadOnlyRep.TabIndex = 5
        Me.chkReadOnlyRep.Text = "読み取り専用ファイルの場合は「_Replace」を付加して保存する。"
        Me.chkReadOnlyRep.UseVisualStyleBackColor = True
        '
        'chkListDelete
        '
        Me.chkListDelete.AutoSize = True
        Me.chkListDelete.Location = New System.Drawing.Point(6, 48)
        Me.chkListDelete.Name = "chkListDelete"
        Me.chkListDelete.Size = New System.Drawing.Size(221, 16)
        Me.chkListDelete.TabIndex = 3
        Me.chkListDelete.Text = "置換が成功したものをリストから削除する。"
        Me.chkListDelete.UseVisualStyleBackColor = True
        '
        'chkBackup
        '
        Me.chkBackup.AutoSize = True
        Me.chkBackup.Location = New System.Drawing.Point(6, 28)
        Me.chkBackup.Name = "chkBackup"
        Me.chkBackup.Size = New System.Drawing.Size(352, 16)
        Me.chkBackup.TabIndex = 2
        Me.chkBackup.Text = "バックアップを作成する。 ※同一ファイル名がある場合上書きされます。"
        Me.chkBackup.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label10)
        Me.TabPage4.Controls.Add(Me.txtWkana)
        Me.TabPage4.Controls.Add(Me.btnTemplateReset)
        Me.TabPage4.Controls.Add(Me.Label11)
        Me.TabPage4.Controls.Add(Me.txtSeisu)
        Me.TabPage4.Controls.Add(Me.Label12)
        Me.TabPage4.Controls.Add(Me.txtWeisu)
        Me.TabPage4.Controls.Add(Me.Label13)
        Me.TabPage4.Controls.Add(Me.txtSkana)
        Me.TabPage4.Controls.Add(Me.Label14)
        Me.TabPage4.Location = New System.Drawing.Point(4, 21)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(424, 130)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "テンプレート"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(77, 89)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(226, 12)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "※区切り文字は「|(パイプ)」を利用してください。"
        '
        'txtWkana
        '
        Me.txtWkana.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWkana.Location = New System.Drawing.Point(74, 5)
        Me.txtWkana.Name = "txtWkana"
        Me.txtWkana.Size = New System.Drawing.Size(340, 19)
        Me.txtWkana.TabIndex = 1
        '
        'btnTemplateReset
        '
        Me.btnTemplateReset.Location = New System.Drawing.Point(341, 85)
        Me.btnTemplateReset.Name = "btnTemplateReset"
        Me.btnTemplateReset.Size = New System.Drawing.Size(75, 23)
        Me.btnTemplateReset.TabIndex = 9
        Me.btnTemplateReset.Text = "初期値"
        Me.btnTemplateReset.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(65, 12)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "全角カタカナ"
        '
        'txtSeisu
        '
        Me.txtSeisu.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSeisu.Location = New System.Drawing.Point(74, 65)
        Me.txtSeisu.Name = "txtSeisu"
        Me.txtSeisu.Size = New System.Drawing.Size(340, 19)
        Me.txtSeisu.TabIndex = 7
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 28)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 12)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "半角カタカナ"
        '
        'txtWeisu
        '
        Me.txtWeisu.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtWeisu.Location = New System.Drawing.Point(74, 45)
        Me.txtWeisu.Name = "txtWeisu"
        Me.txtWeisu.Size = New System.Drawing.Size(340, 19)
        Me.txtWeisu.TabIndex = 5
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(65, 12)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "全角英数字"
        '
        'txtSkana
        '
        Me.txtSkana.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSkana.Location = New System.Drawing.Point(74, 25)
        Me.txtSkana.Name = "txtSkana"
        Me.txtSkana.Size = New System.Drawing.Size(340, 19)
        Me.txtSkana.TabIndex = 3
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 68)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(65, 12)
        Me.Label14.TabIndex = 6
        Me.Label14.Text = "半角英数字"
        '
        'chkTaskIcon
        '
        Me.chkTaskIcon.AutoSize = True
        Me.chkTaskIcon.Location = New System.Drawing.Point(7, 28)
        Me.chkTaskIcon.Name = "chkTaskIcon"
        Me.chkTaskIcon.Size = New System.Drawing.Size(184, 16)
        Me.chkTaskIcon.TabIndex = 2
        Me.chkTaskIcon.Text = "最小化時にタスクトレイに格納する"
        Me.chkTaskIcon.UseVisualStyleBackColor = True
        '
        'frmOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(435, 189)
        Me.Controls.Add(Me.tabOption)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "frmOption"
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.tabOption, 0)
        Me.tabOption.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkReplaceBC As System.Windows.Forms.CheckBox
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents tabOption As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents btnClearReplace As System.Windows.Forms.Button
    Friend WithEvents btnClearSearch As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents chkReadOnlyBC As System.Windows.Forms.CheckBox
    Friend WithEvents pnlReadOnlyBC As System.Windows.Forms.Panel
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents chkFinishMsg As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents pnlBackColor As System.Windows.Forms.Panel
    Friend WithEvents chkReadOnlyRep As System.Windows.Forms.CheckBox
    Friend WithEvents chkListDelete As System.Windows.Forms.CheckBox
    Friend WithEvents chkBackup As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtWkana As System.Windows.Forms.TextBox
    Friend WithEvents btnTemplateReset As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtSeisu As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtWeisu As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtSkana As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents chkTaskIcon As System.Windows.Forms.CheckBox

End Class
