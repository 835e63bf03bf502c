<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.cbEng = New System.Windows.Forms.ToolStripComboBox()
        Me.btnFind = New Form1.ToolStripButton()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.cbJpn = New System.Windows.Forms.ToolStripComboBox()
        Me.lblJpnContains = New System.Windows.Forms.ToolStripLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.SplitButtonMenu = New System.Windows.Forms.ToolStripSplitButton()
        Me.menuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuDicSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnStop = New Form1.ToolStripButton()
        Me.btnFind2 = New Form1.ToolStripButton()
        Me.rtBox1 = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenu再検索 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuコピー = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenu検索 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ckUseRegex = New System.Windows.Forms.CheckBox()
        Me.ckExactCase = New System.Windows.Forms.CheckBox()
        Me.ckPluralAutoConv = New System.Windows.Forms.CheckBox()
        Me.ckExactMatch = New System.Windows.Forms.CheckBox()
        Me.ckSpecifyWordNum = New System.Windows.Forms.CheckBox()
        Me.nudWordNum = New System.Windows.Forms.NumericUpDown()
        Me.rbGetToEng = New System.Windows.Forms.RadioButton()
        Me.rbGetToJpn = New System.Windows.Forms.RadioButton()
        Me.ckGetFromClipboard = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.nudMaxFound = New System.Windows.Forms.NumericUpDown()
        Me.bgWorkerReadDic = New System.ComponentModel.BackgroundWorker()
        Me.bgWorkerFindTerms = New System.ComponentModel.BackgroundWorker()
        Me.btnTextSearch = New System.Windows.Forms.Button()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.nudWordNum, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMaxFound, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cbEng, Me.btnFind, Me.ToolStripLabel2, Me.cbJpn, Me.lblJpnContains})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(784, 32)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(30, 29)
        Me.ToolStripLabel1.Text = "英:"
        '
        'cbEng
        '
        Me.cbEng.AutoSize = False
        Me.cbEng.DropDownWidth = 450
        Me.cbEng.Name = "cbEng"
        Me.cbEng.Size = New System.Drawing.Size(350, 27)
        '
        'btnFind
        '
        Me.btnFind.Margin = New System.Windows.Forms.Padding(8, 1, 5, 2)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(54, 29)
        Me.btnFind.Text = "検 索"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(30, 29)
        Me.ToolStripLabel2.Text = "日:"
        '
        'cbJpn
        '
        Me.cbJpn.Name = "cbJpn"
        Me.cbJpn.Size = New System.Drawing.Size(200, 32)
        '
        'lblJpnContains
        '
        Me.lblJpnContains.Name = "lblJpnContains"
        Me.lblJpnContains.Size = New System.Drawing.Size(60, 29)
        Me.lblJpnContains.Text = "含まない"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SplitButtonMenu, Me.lblStatus, Me.btnStop, Me.btnFind2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 430)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(784, 31)
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'SplitButtonMenu
        '
        Me.SplitButtonMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SplitButtonMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuHelp, Me.menuSettings, Me.menuDicSelect})
        Me.SplitButtonMenu.Image = CType(resources.GetObject("SplitButtonMenu.Image"), System.Drawing.Image)
        Me.SplitButtonMenu.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SplitButtonMenu.Name = "SplitButtonMenu"
        Me.SplitButtonMenu.Size = New System.Drawing.Size(68, 29)
        Me.SplitButtonMenu.Text = "メニュー"
        Me.SplitButtonMenu.ToolTipText = "設定メニュー"
        '
        'menuHelp
        '
        Me.menuHelp.Name = "menuHelp"
        Me.menuHelp.Size = New System.Drawing.Size(150, 24)
        Me.menuHelp.Text = "ヘルプ"
        '
        'menuSettings
        '
        Me.menuSettings.Name = "menuSettings"
        Me.menuSettings.Size = New System.Drawing.Size(150, 24)
        Me.menuSettings.Text = "設定"
        '
        'menuDicSelect
        '
        Me.menuDicSelect.Name = "menuDicSelect"
        Me.menuDicSelect.Size = New System.Drawing.Size(150, 24)
        Me.menuDicSelect.Text = "辞書の選択"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = False
        Me.lblStatus.Margin = New System.Windows.Forms.Padding(8, 3, 0, 2)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(400, 26)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnStop
        '
        Me.btnStop.Enabled = False
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(60, 29)
        Me.btnStop.Text = "中止"
        '
        'btnFind2
        '
        Me.btnFind2.Name = "btnFind2"
        Me.btnFind2.Size = New System.Drawing.Size(60, 29)
        Me.btnFind2.Text = "検索"
        '
        'rtBox1
        '
        Me.rtBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rtBox1.BackColor = System.Drawing.SystemColors.Window
        Me.rtBox1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.rtBox1.HideSelection = False
        Me.rtBox1.Location = New System.Drawing.Point(0, 89)
        Me.rtBox1.Name = "rtBox1"
        Me.rtBox1.ReadOnly = True
        Me.rtBox1.Size = New System.Drawing.Size(784, 341)
        Me.rtBox1.TabIndex = 1
        Me.rtBox1.Text = ""
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenu再検索, Me.ToolStripMenuコピー, Me.ToolStripMenuItem1, Me.ToolStripMenu検索})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(196, 82)
        '
        'ToolStripMenu再検索
        '
        Me.ToolStripMenu再検索.Name = "ToolStripMenu再検索"
        Me.ToolStripMenu再検索.Size = New System.Drawing.Size(195, 24)
        Me.ToolStripMenu再検索.Text = "選択語句で再検索"
        '
        'ToolStripMenuコピー
        '
        Me.ToolStripMenuコピー.Name = "ToolStripMenuコピー"
        Me.ToolStripMenuコピー.Size = New System.Drawing.Size(195, 24)
        Me.ToolStripMenuコピー.Text = "コピー"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(192, 6)
        '
        'ToolStripMenu検索
        '
        Me.ToolStripMenu検索.Name = "ToolStripMenu検索"
        Me.ToolStripMenu検索.Size = New System.Drawing.Size(195, 24)
        Me.ToolStripMenu検索.Text = "検索"
        '
        'ckUseRegex
        '
        Me.ckUseRegex.AutoSize = True
        Me.ckUseRegex.Location = New System.Drawing.Point(12, 35)
        Me.ckUseRegex.Name = "ckUseRegex"
        Me.ckUseRegex.Size = New System.Drawing.Size(129, 23)
        Me.ckUseRegex.TabIndex = 2
        Me.ckUseRegex.Text = "正規表現を使用"
        Me.ckUseRegex.UseVisualStyleBackColor = True
        '
        'ckExactCase
        '
        Me.ckExactCase.AutoSize = True
        Me.ckExactCase.Location = New System.Drawing.Point(147, 35)
        Me.ckExactCase.Name = "ckExactCase"
        Me.ckExactCase.Size = New System.Drawing.Size(153, 23)
        Me.ckExactCase.TabIndex = 3
        Me.ckExactCase.Text = "大小文字を区別する"
        Me.ckExactCase.UseVisualStyleBackColor = True
        '
        'ckPluralAutoConv
        '
        Me.ckPluralAutoConv.AutoSize = True
        Me.ckPluralAutoConv.Location = New System.Drawing.Point(306, 35)
        Me.ckPluralAutoConv.Name = "ckPluralAutoConv"
        Me.ckPluralAutoConv.Size = New System.Drawing.Size(125, 23)
        Me.ckPluralAutoConv.TabIndex = 4
        Me.ckPluralAutoConv.Text = "単/複自動変換"
        Me.ckPluralAutoConv.UseVisualStyleBackColor = True
        '
        'ckExactMatch
        '
        Me.ckExactMatch.AutoSize = True
        Me.ckExactMatch.Location = New System.Drawing.Point(437, 35)
        Me.ckExactMatch.Name = "ckExactMatch"
        Me.ckExactMatch.Size = New System.Drawing.Size(113, 23)
        Me.ckExactMatch.TabIndex = 5
        Me.ckExactMatch.Text = "完全一致のみ"
        Me.ckExactMatch.UseVisualStyleBackColor = True
        '
        'ckSpecifyWordNum
        '
        Me.ckSpecifyWordNum.AutoSize = True
        Me.ckSpecifyWordNum.Location = New System.Drawing.Point(556, 35)
        Me.ckSpecifyWordNum.Name = "ckSpecifyWordNum"
        Me.ckSpecifyWordNum.Size = New System.Drawing.Size(129, 23)
        Me.ckSpecifyWordNum.TabIndex = 6
        Me.ckSpecifyWordNum.Text = "英単語数を指定"
        Me.ckSpecifyWordNum.UseVisualStyleBackColor = True
        '
        'nudWordNum
        '
        Me.nudWordNum.Location = New System.Drawing.Point(691, 34)
        Me.nudWordNum.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.nudWordNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudWordNum.Name = "nudWordNum"
        Me.nudWordNum.Size = New System.Drawing.Size(53, 27)
        Me.nudWordNum.TabIndex = 7
        Me.nudWordNum.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'rbGetToEng
        '
        Me.rbGetToEng.AutoSize = True
        Me.rbGetToEng.Location = New System.Drawing.Point(195, 60)
        Me.rbGetToEng.Name = "rbGetToEng"
        Me.rbGetToEng.Size = New System.Drawing.Size(57, 23)
        Me.rbGetToEng.TabIndex = 12
        Me.rbGetToEng.TabStop = True
        Me.rbGetToEng.Text = "英語"
        Me.rbGetToEng.UseVisualStyleBackColor = True
        '
        'rbGetToJpn
        '
        Me.rbGetToJpn.AutoSize = True
        Me.rbGetToJpn.Location = New System.Drawing.Point(258, 60)
        Me.rbGetToJpn.Name = "rbGetToJpn"
        Me.rbGetToJpn.Size = New System.Drawing.Size(72, 23)
        Me.rbGetToJpn.TabIndex = 13
        Me.rbGetToJpn.TabStop = True
        Me.rbGetToJpn.Text = "日本語"
        Me.rbGetToJpn.UseVisualStyleBackColor = True
        '
        'ckGetFromClipboard
        '
        Me.ckGetFromClipboard.AutoSize = True
        Me.ckGetFromClipboard.Location = New System.Drawing.Point(12, 61)
        Me.ckGetFromClipboard.Name = "ckGetFromClipboard"
        Me.ckGetFromClipboard.Size = New System.Drawing.Size(181, 23)
        Me.ckGetFromClipboard.TabIndex = 11
        Me.ckGetFromClipboard.Text = "クリップボードから取り込む:"
        Me.ckGetFromClipboard.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(351, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 19)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "最大検索数:"
        '
        'nudMaxFound
        '
        Me.nudMaxFound.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudMaxFound.Location = New System.Drawing.Point(447, 59)
        Me.nudMaxFound.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudMaxFound.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudMaxFound.Name = "nudMaxFound"
        Me.nudMaxFound.Size = New System.Drawing.Size(94, 27)
        Me.nudMaxFound.TabIndex = 14
        Me.nudMaxFound.Value = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'bgWorkerReadDic
        '
        Me.bgWorkerReadDic.WorkerReportsProgress = True
        Me.bgWorkerReadDic.WorkerSupportsCancellation = True
        '
        'bgWorkerFindTerms
        '
        Me.bgWorkerFindTerms.WorkerReportsProgress = True
        Me.bgWorkerFindTerms.WorkerSupportsCancellation = True
        '
        'btnTextSearch
        '
        Me.btnTextSearch.Location = New System.Drawing.Point(567, 59)
        Me.btnTextSearch.Name = "btnTextSearch"
        Me.btnTextSearch.Size = New System.Drawing.Size(103, 27)
        Me.btnTextSearch.TabIndex = 13
        Me.btnTextSearch.Text = "テキスト検索"
        Me.btnTextSearch.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 461)
        Me.Controls.Add(Me.btnTextSearch)
        Me.Controls.Add(Me.nudMaxFound)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.rbGetToJpn)
        Me.Controls.Add(Me.rbGetToEng)
        Me.Controls.Add(Me.ckGetFromClipboard)
        Me.Controls.Add(Me.nudWordNum)
        Me.Controls.Add(Me.ckSpecifyWordNum)
        Me.Controls.Add(Me.ckExactMatch)
        Me.Controls.Add(Me.ckPluralAutoConv)
        Me.Controls.Add(Me.ckExactCase)
        Me.Controls.Add(Me.ckUseRegex)
        Me.Controls.Add(Me.rtBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 500)
        Me.Name = "Form1"
        Me.Text = "NorreTo"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.nudWordNum, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMaxFound, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbEng As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents btnFind As Form1.ToolStripButton
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbJpn As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents lblJpnContains As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnStop As Form1.ToolStripButton
    Friend WithEvents btnFind2 As Form1.ToolStripButton
    Friend WithEvents rtBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ckUseRegex As System.Windows.Forms.CheckBox
    Friend WithEvents ckExactCase As System.Windows.Forms.CheckBox
    Friend WithEvents ckPluralAutoConv As System.Windows.Forms.CheckBox
    Friend WithEvents ckExactMatch As System.Windows.Forms.CheckBox
    Friend WithEvents ckSpecifyWordNum As System.Windows.Forms.CheckBox
    Friend WithEvents nudWordNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents SplitButtonMenu As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents menuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuDicSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents rbGetToEng As System.Windows.Forms.RadioButton
    Friend WithEvents rbGetToJpn As System.Windows.Forms.RadioButton
    Friend WithEvents ckGetFromClipboard As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As Label
    Friend WithEvents nudMaxFound As NumericUpDown
    Friend WithEvents bgWorkerReadDic As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgWorkerFindTerms As System.ComponentModel.BackgroundWorker
    Friend WithEvents btnTextSearch As Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ToolStripMenu再検索 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuコピー As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents ToolStripMenu検索 As ToolStripMenuItem
End Class
