Partial Class Form1
    Inherits BaseForm

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.lvwReplace = New Syreza.ListViewFile
        Me.tabReplace = New System.Windows.Forms.TabPage
        Me.grpReplace = New System.Windows.Forms.GroupBox
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboReplace = New System.Windows.Forms.ComboBox
        Me.btnReplace = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.tabSyori = New System.Windows.Forms.TabControl
        Me.tabSearch = New System.Windows.Forms.TabPage
        Me.btnSearchOption = New System.Windows.Forms.Button
        Me.pnlSearch = New System.Windows.Forms.Panel
        Me.lvwSearch = New Syreza.ListViewFile
        Me.grpSearchOption = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkWide = New System.Windows.Forms.CheckBox
        Me.btnRegSample = New System.Windows.Forms.Button
        Me.cboUpDown = New System.Windows.Forms.ComboBox
        Me.chkRegEx = New System.Windows.Forms.CheckBox
        Me.chkUpLow = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.grpTarget = New System.Windows.Forms.GroupBox
        Me.chkSearchTable = New System.Windows.Forms.CheckBox
        Me.chkSearchShape = New System.Windows.Forms.CheckBox
        Me.chkSearchWord = New System.Windows.Forms.CheckBox
        Me.grpSearch = New System.Windows.Forms.GroupBox
        Me.btnSearch = New System.Windows.Forms.Button
        Me.cboSearch = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.mnuFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileBrows = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFolderBrows = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpenReadOnly = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEnd = New System.Windows.Forms.ToolStripMenuItem
        Me.tssLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbWindow = New System.Windows.Forms.StatusStrip
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuEdits = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyLine = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyFull = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyValue = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDel = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAllSelect = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWkana = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSkana = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuWeisu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeisu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuLoadTemplate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOption = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelps = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsSearchOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsSearchOpenReadOnly = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator
        Me.cmsCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsCopyLine = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsCopyFull = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsCopyValue = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsDel = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.cmsAllSelect = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsTaskTray = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsTaskTrayWindow = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.cmsEnd = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRegSample = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsRegSample_List = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRegSample_NotList = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRegSample_Group = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRegSample_Start = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRegSample_End = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRegSample_One = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRegSample_Or = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator
        Me.cmsRegSample_ZeroOne = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRegSample_ZeroUp = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRegSample_OneUp = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRegSample_ZeroUpShort = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRegSample_OneUpShort = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator
        Me.cmsRegSample_n = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRegSample_nUp = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsRegSample_n_m = New System.Windows.Forms.ToolStripMenuItem
        Me.tabReplace.SuspendLayout()
        Me.grpReplace.SuspendLayout()
        Me.tabSyori.SuspendLayout()
        Me.tabSearch.SuspendLayout()
        Me.pnlSearch.SuspendLayout()
        Me.grpSearchOption.SuspendLayout()
        Me.grpTarget.SuspendLayout()
        Me.grpSearch.SuspendLayout()
        Me.stbWindow.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.cmsList.SuspendLayout()
        Me.cmsTaskTray.SuspendLayout()
        Me.cmsRegSample.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwReplace
        '
        Me.lvwReplace.AllowDeleteRow = True
        Me.lvwReplace.AllowDrop = True
        Me.lvwReplace.ClickedIndex = -1
        Me.lvwReplace.ColExtention = False
        Me.lvwReplace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwReplace.FileDrop = True
        Me.lvwReplace.FileDropFilter = "*"
        Me.lvwReplace.FullRowSelect = True
        Me.lvwReplace.HideSelection = False
        Me.lvwReplace.Location = New System.Drawing.Point(3, 64)
        Me.lvwReplace.Name = "lvwReplace"
        Me.lvwReplace.Size = New System.Drawing.Size(563, 217)
        Me.lvwReplace.TabIndex = 1
        Me.lvwReplace.UseCompatibleStateImageBehavior = False
        Me.lvwReplace.View = System.Windows.Forms.View.Details
        '
        'tabReplace
        '
        Me.tabReplace.Controls.Add(Me.lvwReplace)
        Me.tabReplace.Controls.Add(Me.grpReplace)
        Me.tabReplace.Location = New System.Drawing.Point(4, 21)
        Me.tabReplace.Name = "tabReplace"
        Me.tabReplace.Padding = New System.Windows.Forms.Padding(3)
        Me.tabReplace.Size = New System.Drawing.Size(569, 284)
        Me.tabReplace.TabIndex = 1
        Me.tabReplace.Text = "置換条件"
        Me.tabReplace.UseVisualStyleBackColor = True
        '
        'grpReplace
        '
        Me.grpReplace.Controls.Add(Me.txtSearch)
        Me.grpReplace.Controls.Add(Me.Label2)
        Me.grpReplace.Controls.Add(Me.cboReplace)
        Me.grpReplace.Controls.Add(Me.btnReplace)
        Me.grpReplace.Controls.Add(Me.Label4)
        Me.grpReplace.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpReplace.Location = New System.Drawing.Point(3, 3)
        Me.grpReplace.Name = "grpReplace"
        Me.grpReplace.Size = New System.Drawing.Size(563, 61)
        Me.grpReplace.TabIndex = 0
        Me.grpReplace.TabStop = False
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.Location = New System.Drawing.Point(56, 12)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.ReadOnly = True
        Me.txtSearch.Size = New System.Drawing.Size(442, 19)
        Me.txtSearch.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "検索(&N)"
        '
        'cboReplace
        '
        Me.cboReplace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboReplace.FormattingEnabled = True
        Me.cboReplace.Location = New System.Drawing.Point(56, 34)
        Me.cboReplace.Name = "cboReplace"
        Me.cboReplace.Size = New System.Drawing.Size(442, 20)
        Me.cboReplace.TabIndex = 3
        '
        'btnReplace
        '
        Me.btnReplace.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReplace.Location = New System.Drawing.Point(501, 32)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(56, 24)
        Me.btnReplace.TabIndex = 4
        Me.btnReplace.Text = "置換(&R)"
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 12)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "置換(&E)"
        '
        'tabSyori
        '
        Me.tabSyori.Controls.Add(Me.tabSearch)
        Me.tabSyori.Controls.Add(Me.tabReplace)
        Me.tabSyori.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabSyori.Location = New System.Drawing.Point(0, 24)
        Me.tabSyori.Name = "tabSyori"
        Me.tabSyori.SelectedIndex = 0
        Me.tabSyori.Size = New System.Drawing.Size(577, 309)
        Me.tabSyori.TabIndex = 0
        '
        'tabSearch
        '
        Me.tabSearch.Controls.Add(Me.btnSearchOption)
        Me.tabSearch.Controls.Add(Me.pnlSearch)
        Me.tabSearch.Controls.Add(Me.grpSearch)
        Me.tabSearch.Location = New System.Drawing.Point(4, 21)
        Me.tabSearch.Name = "tabSearch"
        Me.tabSearch.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSearch.Size = New System.Drawing.Size(569, 284)
        Me.tabSearch.TabIndex = 0
        Me.tabSearch.Text = "検索条件"
        Me.tabSearch.UseVisualStyleBackColor = True
        '
        'btnSearchOption
        '
        Me.btnSearchOption.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearchOption.Location = New System.Drawing.Point(15, 43)
        Me.btnSearchOption.Name = "btnSearchOption"
        Me.btnSearchOption.Size = New System.Drawing.Size(23, 18)
        Me.btnSearchOption.TabIndex = 1
        Me.btnSearchOption.Text = "+"
        Me.btnSearchOption.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnSearchOption.UseVisualStyleBackColor = True
        '
        'pnlSearch
        '
        Me.pnlSearch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSearch.Controls.Add(Me.lvwSearch)
        Me.pnlSearch.Controls.Add(Me.grpSearchOption)
        Me.pnlSearch.Location = New System.Drawing.Point(3, 47)
        Me.pnlSearch.Name = "pnlSearch"
        Me.pnlSearch.Size = New System.Drawing.Size(563, 234)
        Me.pnlSearch.TabIndex = 15
        '
        'lvwSearch
        '
        Me.lvwSearch.AllowDeleteRow = True
        Me.lvwSearch.AllowDrop = True
        Me.lvwSearch.ClickedIndex = -1
        Me.lvwSearch.ColExtention = False
        Me.lvwSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwSearch.FileDrop = True
        Me.lvwSearch.FileDropFilter = "*"
        Me.lvwSearch.FullRowSelect = True
        Me.lvwSearch.HideSelection = False
        Me.lvwSearch.Location = New System.Drawing.Point(0, 83)
        Me.lvwSearch.Name = "lvwSearch"
        Me.lvwSearch.Size = New System.Drawing.Size(563, 151)
        Me.lvwSearch.TabIndex = 1
        Me.lvwSearch.UseCompatibleStateImageBehavior = False
        Me.lvwSearch.View = System.Windows.Forms.View.Details
        '
        'grpSearchOption
        '
        Me.grpSearchOption.Controls.Add(Me.Label7)
        Me.grpSearchOption.Controls.Add(Me.chkWide)
        Me.grpSearchOption.Controls.Add(Me.btnRegSample)
        Me.grpSearchOption.Controls.Add(Me.cboUpDown)
        Me.grpSearchOption.Controls.Add(Me.chkRegEx)
        Me.grpSearchOption.Controls.Add(Me.chkUpLow)
        Me.grpSearchOption.Controls.Add(Me.Label5)
        Me.grpSearchOption.Controls.Add(Me.grpTarget)
        Me.grpSearchOption.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSearchOption.Location = New System.Drawing.Point(0, 0)
        Me.grpSearchOption.Name = "grpSearchOption"
        Me.grpSearchOption.Size = New System.Drawing.Size(563, 83)
        Me.grpSearchOption.TabIndex = 0
        Me.grpSearchOption.TabStop = False
        Me.grpSearchOption.Text = "       オプション"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(137, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 12)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "対象オブジェクト(&O)"
        '
        'chkWide
        '
        Me.chkWide.AutoSize = True
        Me.chkWide.Location = New System.Drawing.Point(325, 40)
        Me.chkWide.Name = "chkWide"
        Me.chkWide.Size = New System.Drawing.Size(149, 16)
        Me.chkWide.TabIndex = 5
        Me.chkWide.Text = "半角と全角の区別する(&B)"
        Me.chkWide.UseVisualStyleBackColor = True
        '
        'btnRegSample
        '
        Me.btnRegSample.Location = New System.Drawing.Point(414, 57)
        Me.btnRegSample.Name = "btnRegSample"
        Me.btnRegSample.Size = New System.Drawing.Size(25, 19)
        Me.btnRegSample.TabIndex = 7
        Me.btnRegSample.Text = ">>"
        Me.btnRegSample.UseVisualStyleBackColor = True
        '
        'cboUpDown
        '
        Me.cboUpDown.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUpDown.FormattingEnabled = True
        Me.cboUpDown.Location = New System.Drawing.Point(75, 17)
        Me.cboUpDown.Name = "cboUpDown"
        Me.cboUpDown.Size = New System.Drawing.Size(52, 20)
        Me.cboUpDown.TabIndex = 1
        '
        'chkRegEx
        '
        Me.chkRegEx.AutoSize = True
        Me.chkRegEx.Location = New System.Drawing.Point(325, 59)
        Me.chkRegEx.Name = "chkRegEx"
        Me.chkRegEx.Size = New System.Drawing.Size(88, 16)
        Me.chkRegEx.TabIndex = 6
        Me.chkRegEx.Text = "正規表現(&R)"
        Me.chkRegEx.UseVisualStyleBackColor = True
        '
        'chkUpLow
        '
        Me.chkUpLow.AutoSize = True
        Me.chkUpLow.Location = New System.Drawing.Point(325, 21)
        Me.chkUpLow.Name = "chkUpLow"
        Me.chkUpLow.Size = New System.Drawing.Size(173, 16)
        Me.chkUpLow.TabIndex = 4
        Me.chkUpLow.Text = "大文字と小文字の区別する(&C)"
        Me.chkUpLow.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "検索方向(&V)"
        '
        'grpTarget
        '
        Me.grpTarget.Controls.Add(Me.chkSearchTable)
        Me.grpTarget.Controls.Add(Me.chkSearchShape)
        Me.grpTarget.Controls.Add(Me.chkSearchWord)
        Me.grpTarget.Location = New System.Drawing.Point(233, 11)
        Me.grpTarget.Name = "grpTarget"
        Me.grpTarget.Size = New System.Drawing.Size(76, 66)
        Me.grpTarget.TabIndex = 3
        Me.grpTarget.TabStop = False
        '
        'chkSearchTable
        '
        Me.chkSearchTable.AutoSize = True
        Me.chkSearchTable.Location = New System.Drawing.Point(5, 43)
        Me.chkSearchTable.Name = "chkSearchTable"
        Me.chkSearchTable.Size = New System.Drawing.Size(62, 16)
        Me.chkSearchTable.TabIndex = 2
        Me.chkSearchTable.Text = "テーブル"
        Me.chkSearchTable.UseVisualStyleBackColor = True
        '
        'chkSearchShape
        '
        Me.chkSearchShape.AutoSize = True
        Me.chkSearchShape.Location = New System.Drawing.Point(5, 26)
        Me.chkSearchShape.Name = "chkSearchShape"
        Me.chkSearchShape.Size = New System.Drawing.Size(59, 16)
        Me.chkSearchShape.TabIndex = 1
        Me.chkSearchShape.Text = "シェイプ"
        Me.chkSearchShape.UseVisualStyleBackColor = True
        '
        'chkSearchWord
        '
        Me.chkSearchWord.AutoSize = True
        Me.chkSearchWord.Location = New System.Drawing.Point(5, 10)
        Me.chkSearchWord.Name = "chkSearchWord"
        Me.chkSearchWord.Size = New System.Drawing.Size(36, 16)
        Me.chkSearchWord.TabIndex = 0
        Me.chkSearchWord.Text = "行"
        Me.chkSearchWord.UseVisualStyleBackColor = True
        '
        'grpSearch
        '
        Me.grpSearch.Controls.Add(Me.btnSearch)
        Me.grpSearch.Controls.Add(Me.cboSearch)
        Me.grpSearch.Controls.Add(Me.Label3)
        Me.grpSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSearch.Location = New System.Drawing.Point(3, 3)
        Me.grpSearch.Name = "grpSearch"
        Me.grpSearch.Size = New System.Drawing.Size(563, 40)
        Me.grpSearch.TabIndex = 0
        Me.grpSearch.TabStop = False
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.Location = New System.Drawing.Point(501, 10)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(56, 24)
        Me.btnSearch.TabIndex = 2
        Me.btnSearch.Text = "検索(&F)"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'cboSearch
        '
        Me.cboSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSearch.FormattingEnabled = True
        Me.cboSearch.Location = New System.Drawing.Point(56, 12)
        Me.cboSearch.Name = "cboSearch"
        Me.cboSearch.Size = New System.Drawing.Size(442, 20)
        Me.cboSearch.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "検索(&N)"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'mnuFiles
        '
        Me.mnuFiles.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileBrows, Me.mnuFolderBrows, Me.ToolStripSeparator2, Me.mnuOpen, Me.mnuOpenReadOnly, Me.ToolStripMenuItem1, Me.mnuExport, Me.ToolStripMenuItem2, Me.mnuEnd})
        Me.mnuFiles.Name = "mnuFiles"
        Me.mnuFiles.Size = New System.Drawing.Size(66, 20)
        Me.mnuFiles.Text = "ファイル(&F)"
        '
        'mnuFileBrows
        '
        Me.mnuFileBrows.Name = "mnuFileBrows"
        Me.mnuFileBrows.Size = New System.Drawing.Size(224, 22)
        Me.mnuFileBrows.Text = "ファイルを追加する(&F)"
        '
        'mnuFolderBrows
        '
        Me.mnuFolderBrows.Name = "mnuFolderBrows"
        Me.mnuFolderBrows.Size = New System.Drawing.Size(224, 22)
        Me.mnuFolderBrows.Text = "フォルダを指定して追加する(&D)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(221, 6)
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.Size = New System.Drawing.Size(224, 22)
        Me.mnuOpen.Text = "ファイルを開く(&O)"
        '
        'mnuOpenReadOnly
        '
        Me.mnuOpenReadOnly.Name = "mnuOpenReadOnly"
        Me.mnuOpenReadOnly.Size = New System.Drawing.Size(224, 22)
        Me.mnuOpenReadOnly.Text = "ファイルを読み取り専用で開く(&R)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(221, 6)
        '
        'mnuExport
        '
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(224, 22)
        Me.mnuExport.Text = "検索結果をExcel出力(&E)"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(221, 6)
        '
        'mnuEnd
        '
        Me.mnuEnd.Name = "mnuEnd"
        Me.mnuEnd.Size = New System.Drawing.Size(224, 22)
        Me.mnuEnd.Text = "終了(&X)"
        '
        'tssLabel
        '
        Me.tssLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tssLabel.Name = "tssLabel"
        Me.tssLabel.Size = New System.Drawing.Size(0, 17)
        Me.tssLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbWindow
        '
        Me.stbWindow.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssLabel})
        Me.stbWindow.Location = New System.Drawing.Point(0, 333)
        Me.stbWindow.Name = "stbWindow"
        Me.stbWindow.Size = New System.Drawing.Size(577, 22)
        Me.stbWindow.TabIndex = 19
        Me.stbWindow.Text = "StatusStrip1"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFiles, Me.mnuEdits, Me.ToolStripMenuItem4, Me.mnuTools, Me.mnuHelps})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(577, 24)
        Me.MenuStrip1.TabIndex = 20
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuEdits
        '
        Me.mnuEdits.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopy, Me.mnuDel, Me.ToolStripSeparator3, Me.mnuAllSelect})
        Me.mnuEdits.Name = "mnuEdits"
        Me.mnuEdits.Size = New System.Drawing.Size(56, 20)
        Me.mnuEdits.Text = "編集(&E)"
        '
        'mnuCopy
        '
        Me.mnuCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyLine, Me.mnuCopyFull, Me.mnuCopyValue})
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.ShortcutKeyDisplayString = ""
        Me.mnuCopy.Size = New System.Drawing.Size(193, 22)
        Me.mnuCopy.Text = "フルパスをコピーする(&C)"
        '
        'mnuCopyLine
        '
        Me.mnuCopyLine.Name = "mnuCopyLine"
        Me.mnuCopyLine.Size = New System.Drawing.Size(138, 22)
        Me.mnuCopyLine.Text = "行(&L)"
        '
        'mnuCopyFull
        '
        Me.mnuCopyFull.Name = "mnuCopyFull"
        Me.mnuCopyFull.Size = New System.Drawing.Size(138, 22)
        Me.mnuCopyFull.Text = "ファイルパス(&F)"
        '
        'mnuCopyValue
        '
        Me.mnuCopyValue.Name = "mnuCopyValue"
        Me.mnuCopyValue.Size = New System.Drawing.Size(138, 22)
        Me.mnuCopyValue.Text = "値(&V)"
        '
        'mnuDel
        '
        Me.mnuDel.Name = "mnuDel"
        Me.mnuDel.ShortcutKeyDisplayString = "Del"
        Me.mnuDel.Size = New System.Drawing.Size(193, 22)
        Me.mnuDel.Text = "リストから削除する(&D)"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(190, 6)
        '
        'mnuAllSelect
        '
        Me.mnuAllSelect.Name = "mnuAllSelect"
        Me.mnuAllSelect.ShortcutKeyDisplayString = "Ctrl+A"
        Me.mnuAllSelect.Size = New System.Drawing.Size(193, 22)
        Me.mnuAllSelect.Text = "すべて選択(&A)"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWkana, Me.mnuSkana, Me.ToolStripSeparator1, Me.mnuWeisu, Me.mnuSeisu, Me.ToolStripSeparator5, Me.mnuLoadTemplate})
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(86, 20)
        Me.ToolStripMenuItem4.Text = "テンプレート(&S)"
        '
        'mnuWkana
        '
        Me.mnuWkana.Name = "mnuWkana"
        Me.mnuWkana.Size = New System.Drawing.Size(226, 22)
        Me.mnuWkana.Text = "全角カタカナ→半角カタカナ(&1)"
        '
        'mnuSkana
        '
        Me.mnuSkana.Name = "mnuSkana"
        Me.mnuSkana.Size = New System.Drawing.Size(226, 22)
        Me.mnuSkana.Text = "半角カタカナ→全角カタカナ(&2)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(223, 6)
        '
        'mnuWeisu
        '
        Me.mnuWeisu.Name = "mnuWeisu"
        Me.mnuWeisu.Size = New System.Drawing.Size(226, 22)
        Me.mnuWeisu.Text = "全角英数字→半角英数字(&3)"
        '
        'mnuSeisu
        '
        Me.mnuSeisu.Name = "mnuSeisu"
        Me.mnuSeisu.Size = New System.Drawing.Size(226, 22)
        Me.mnuSeisu.Text = "半角英数字→全角英数字(&4)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(223, 6)
        '
        'mnuLoadTemplate
        '
        Me.mnuLoadTemplate.Name = "mnuLoadTemplate"
        Me.mnuLoadTemplate.Size = New System.Drawing.Size(226, 22)
        Me.mnuLoadTemplate.Text = "テンプレートファイルを読み込む(&5)"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOption})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(61, 20)
        Me.mnuTools.Text = "ツール(&T)"
        '
        'mnuOption
        '
        Me.mnuOption.Name = "mnuOption"
        Me.mnuOption.Size = New System.Drawing.Size(129, 22)
        Me.mnuOption.Text = "オプション(&O)"
        '
        'mnuHelps
        '
        Me.mnuHelps.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuVersion})
        Me.mnuHelps.Name = "mnuHelps"
        Me.mnuHelps.Size = New System.Drawing.Size(62, 20)
        Me.mnuHelps.Text = "ヘルプ(&H)"
        '
        'mnuVersion
        '
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(155, 22)
        Me.mnuVersion.Text = "バージョン情報(&A)"
        '
        'cmsList
        '
        Me.cmsList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsSearchOpen, Me.cmsSearchOpenReadOnly, Me.ToolStripMenuItem5, Me.cmsCopy, Me.cmsDel, Me.ToolStripSeparator4, Me.cmsAllSelect})
        Me.cmsList.Name = "ContextMenuStrip1"
        Me.cmsList.Size = New System.Drawing.Size(182, 126)
        '
        'cmsSearchOpen
        '
        Me.cmsSearchOpen.Name = "cmsSearchOpen"
        Me.cmsSearchOpen.Size = New System.Drawing.Size(181, 22)
        Me.cmsSearchOpen.Text = "開く(&O)"
        '
        'cmsSearchOpenReadOnly
        '
        Me.cmsSearchOpenReadOnly.Name = "cmsSearchOpenReadOnly"
        Me.cmsSearchOpenReadOnly.Size = New System.Drawing.Size(181, 22)
        Me.cmsSearchOpenReadOnly.Text = "読み取り専用で開く(&R)"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(178, 6)
        '
        'cmsCopy
        '
        Me.cmsCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsCopyLine, Me.cmsCopyFull, Me.cmsCopyValue})
        Me.cmsCopy.Name = "cmsCopy"
        Me.cmsCopy.Size = New System.Drawing.Size(181, 22)
        Me.cmsCopy.Text = "フルパスをコピーする(&C)"
        '
        'cmsCopyLine
        '
        Me.cmsCopyLine.Name = "cmsCopyLine"
        Me.cmsCopyLine.Size = New System.Drawing.Size(138, 22)
        Me.cmsCopyLine.Text = "行(&L)"
        '
        'cmsCopyFull
        '
        Me.cmsCopyFull.Name = "cmsCopyFull"
        Me.cmsCopyFull.Size = New System.Drawing.Size(138, 22)
        Me.cmsCopyFull.Text = "ファイルパス(&F)"
        '
        'cmsCopyValue
        '
        Me.cmsCopyValue.Name = "cmsCopyValue"
        Me.cmsCopyValue.Size = New System.Drawing.Size(138, 22)
        Me.cmsCopyValue.Text = "値(&V)"
        '
        'cmsDel
        '
        Me.cmsDel.Name = "cmsDel"
        Me.cmsDel.Size = New System.Drawing.Size(181, 22)
        Me.cmsDel.Text = "削除(&D)"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(178, 6)
        '
        'cmsAllSelect
        '
        Me.cmsAllSelect.Name = "cmsAllSelect"
        Me.cmsAllSelect.Size = New System.Drawing.Size(181, 22)
        Me.cmsAllSelect.Text = "すべて選択(&A)"
        '
        'cmsTaskTray
        '
        Me.cmsTaskTray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsTaskTrayWindow, Me.ToolStripMenuItem3, Me.cmsEnd})
        Me.cmsTaskTray.Name = "cmsTaskTray"
        Me.cmsTaskTray.Size = New System.Drawing.Size(207, 54)
        '
        'cmsTaskTrayWindow
        '
        Me.cmsTaskTrayWindow.Name = "cmsTaskTrayWindow"
        Me.cmsTaskTrayWindow.Size = New System.Drawing.Size(206, 22)
        Me.cmsTaskTrayWindow.Text = "元のサイズに戻す(&R)"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(203, 6)
        '
        'cmsEnd
        '
        Me.cmsEnd.Name = "cmsEnd"
        Me.cmsEnd.Size = New System.Drawing.Size(206, 22)
        Me.cmsEnd.Text = "アプリケーションを終了する(&X)"
        '
        'cmsRegSample
        '
        Me.cmsRegSample.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsRegSample_List, Me.cmsRegSample_NotList, Me.cmsRegSample_Group, Me.cmsRegSample_Start, Me.cmsRegSample_End, Me.cmsRegSample_One, Me.cmsRegSample_Or, Me.ToolStripMenuItem8, Me.cmsRegSample_ZeroOne, Me.cmsRegSample_ZeroUp, Me.cmsRegSample_OneUp, Me.cmsRegSample_ZeroUpShort, Me.cmsRegSample_OneUpShort, Me.ToolStripMenuItem7, Me.cmsRegSample_n, Me.cmsRegSample_nUp, Me.cmsRegSample_n_m})
        Me.cmsRegSample.Name = "cmsRegSample"
        Me.cmsRegSample.Size = New System.Drawing.Size(233, 346)
        '
        'cmsRegSample_List
        '
        Me.cmsRegSample_List.Name = "cmsRegSample_List"
        Me.cmsRegSample_List.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_List.Text = "範囲内の文字 []"
        '
        'cmsRegSample_NotList
        '
        Me.cmsRegSample_NotList.Name = "cmsRegSample_NotList"
        Me.cmsRegSample_NotList.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_NotList.Text = "範囲外の文字 [^]"
        '
        'cmsRegSample_Group
        '
        Me.cmsRegSample_Group.Name = "cmsRegSample_Group"
        Me.cmsRegSample_Group.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_Group.Text = "グループ ()"
        '
        'cmsRegSample_Start
        '
        Me.cmsRegSample_Start.Name = "cmsRegSample_Start"
        Me.cmsRegSample_Start.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_Start.Text = "行頭 ^"
        '
        'cmsRegSample_End
        '
        Me.cmsRegSample_End.Name = "cmsRegSample_End"
        Me.cmsRegSample_End.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_End.Text = "行末 $"
        '
        'cmsRegSample_One
        '
        Me.cmsRegSample_One.Name = "cmsRegSample_One"
        Me.cmsRegSample_One.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_One.Text = "任意の一文字 ."
        '
        'cmsRegSample_Or
        '
        Me.cmsRegSample_Or.Name = "cmsRegSample_Or"
        Me.cmsRegSample_Or.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_Or.Text = "または |"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(229, 6)
        '
        'cmsRegSample_ZeroOne
        '
        Me.cmsRegSample_ZeroOne.Name = "cmsRegSample_ZeroOne"
        Me.cmsRegSample_ZeroOne.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_ZeroOne.Text = "直前のパターン０回か１回 ?"
        '
        'cmsRegSample_ZeroUp
        '
        Me.cmsRegSample_ZeroUp.Name = "cmsRegSample_ZeroUp"
        Me.cmsRegSample_ZeroUp.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_ZeroUp.Text = "直前のパターン０回以上 *"
        '
        'cmsRegSample_OneUp
        '
        Me.cmsRegSample_OneUp.Name = "cmsRegSample_OneUp"
        Me.cmsRegSample_OneUp.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_OneUp.Text = "直前のパターン１回以上 +"
        '
        'cmsRegSample_ZeroUpShort
        '
        Me.cmsRegSample_ZeroUpShort.Name = "cmsRegSample_ZeroUpShort"
        Me.cmsRegSample_ZeroUpShort.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_ZeroUpShort.Text = "直前のパターン０回以上(最短) *?"
        '
        'cmsRegSample_OneUpShort
        '
        Me.cmsRegSample_OneUpShort.Name = "cmsRegSample_OneUpShort"
        Me.cmsRegSample_OneUpShort.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_OneUpShort.Text = "直前のパターン１回以上(最短) +?"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(229, 6)
        '
        'cmsRegSample_n
        '
        Me.cmsRegSample_n.Name = "cmsRegSample_n"
        Me.cmsRegSample_n.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_n.Text = "ｎ回 {n}"
        '
        'cmsRegSample_nUp
        '
        Me.cmsRegSample_nUp.Name = "cmsRegSample_nUp"
        Me.cmsRegSample_nUp.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_nUp.Text = "ｎ回以上 {n,}"
        '
        'cmsRegSample_n_m
        '
        Me.cmsRegSample_n_m.Name = "cmsRegSample_n_m"
        Me.cmsRegSample_n_m.Size = New System.Drawing.Size(232, 22)
        Me.cmsRegSample_n_m.Text = "ｎ回以上、m回以下 {n,m}"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(577, 355)
        Me.Controls.Add(Me.tabSyori)
        Me.Controls.Add(Me.stbWindow)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "Form1"
        Me.Text = "Word検索置換"
        Me.tabReplace.ResumeLayout(False)
        Me.grpReplace.ResumeLayout(False)
        Me.grpReplace.PerformLayout()
        Me.tabSyori.ResumeLayout(False)
        Me.tabSearch.ResumeLayout(False)
        Me.pnlSearch.ResumeLayout(False)
        Me.grpSearchOption.ResumeLayout(False)
        Me.grpSearchOption.PerformLayout()
        Me.grpTarget.ResumeLayout(False)
        Me.grpTarget.PerformLayout()
        Me.grpSearch.ResumeLayout(False)
        Me.grpSearch.PerformLayout()
        Me.stbWindow.ResumeLayout(False)
        Me.stbWindow.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.cmsList.ResumeLayout(False)
        Me.cmsTaskTray.ResumeLayout(False)
        Me.cmsRegSample.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
