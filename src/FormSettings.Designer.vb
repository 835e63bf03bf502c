<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSettings))
        btnFont = New Button()
        tboxFontSample = New TextBox()
        Label2 = New Label()
        tboxWordSplit = New TextBox()
        Label3 = New Label()
        tboxExactConnect = New TextBox()
        btnApply = New Button()
        btnCancel = New Button()
        GroupBox1 = New GroupBox()
        rbSortMatchRate = New RadioButton()
        rbSortDict = New RadioButton()
        btnDefWordSplit = New Button()
        btnDefExactConnect = New Button()
        Label1 = New Label()
        nudOutPause = New NumericUpDown()
        GroupBox1.SuspendLayout()
        CType(nudOutPause, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' btnFont
        ' 
        btnFont.Location = New Point(34, 25)
        btnFont.Name = "btnFont"
        btnFont.Size = New Size(84, 28)
        btnFont.TabIndex = 0
        btnFont.Text = "フォント"
        btnFont.UseVisualStyleBackColor = True
        ' 
        ' tboxFontSample
        ' 
        tboxFontSample.BackColor = SystemColors.Window
        tboxFontSample.Location = New Point(137, 26)
        tboxFontSample.Name = "tboxFontSample"
        tboxFontSample.ReadOnly = True
        tboxFontSample.Size = New Size(365, 27)
        tboxFontSample.TabIndex = 1
        tboxFontSample.Text = "English 123 日本語あいう"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(34, 191)
        Label2.Name = "Label2"
        Label2.Size = New Size(186, 19)
        Label2.TabIndex = 4
        Label2.Text = "単語区切り文字の正規表現:"
        ' 
        ' tboxWordSplit
        ' 
        tboxWordSplit.Location = New Point(34, 213)
        tboxWordSplit.Name = "tboxWordSplit"
        tboxWordSplit.Size = New Size(396, 27)
        tboxWordSplit.TabIndex = 5
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(34, 257)
        Label3.Name = "Label3"
        Label3.Size = New Size(204, 19)
        Label3.TabIndex = 6
        Label3.Text = "完全一致の単語間の正規表現:"
        ' 
        ' tboxExactConnect
        ' 
        tboxExactConnect.Location = New Point(34, 279)
        tboxExactConnect.Name = "tboxExactConnect"
        tboxExactConnect.Size = New Size(396, 27)
        tboxExactConnect.TabIndex = 7
        ' 
        ' btnApply
        ' 
        btnApply.Location = New Point(128, 328)
        btnApply.Name = "btnApply"
        btnApply.Size = New Size(121, 35)
        btnApply.TabIndex = 8
        btnApply.Text = "適用して終了"
        btnApply.UseVisualStyleBackColor = True
        ' 
        ' btnCancel
        ' 
        btnCancel.Location = New Point(279, 328)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(121, 35)
        btnCancel.TabIndex = 9
        btnCancel.Text = "キャンセル"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(rbSortMatchRate)
        GroupBox1.Controls.Add(rbSortDict)
        GroupBox1.Location = New Point(34, 74)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(464, 58)
        GroupBox1.TabIndex = 10
        GroupBox1.TabStop = False
        GroupBox1.Text = "検索結果のソート"
        ' 
        ' rbSortMatchRate
        ' 
        rbSortMatchRate.AutoSize = True
        rbSortMatchRate.Location = New Point(38, 23)
        rbSortMatchRate.Name = "rbSortMatchRate"
        rbSortMatchRate.Size = New Size(128, 23)
        rbSortMatchRate.TabIndex = 1
        rbSortMatchRate.TabStop = True
        rbSortMatchRate.Text = "マッチ率の高い順"
        rbSortMatchRate.UseVisualStyleBackColor = True
        ' 
        ' rbSortDict
        ' 
        rbSortDict.AutoSize = True
        rbSortDict.Location = New Point(192, 23)
        rbSortDict.Name = "rbSortDict"
        rbSortDict.Size = New Size(138, 23)
        rbSortDict.TabIndex = 0
        rbSortDict.TabStop = True
        rbSortDict.Text = "辞書に登場する順"
        rbSortDict.UseVisualStyleBackColor = True
        ' 
        ' btnDefWordSplit
        ' 
        btnDefWordSplit.Location = New Point(436, 213)
        btnDefWordSplit.Name = "btnDefWordSplit"
        btnDefWordSplit.Size = New Size(85, 30)
        btnDefWordSplit.TabIndex = 11
        btnDefWordSplit.Text = "既定値"
        btnDefWordSplit.UseVisualStyleBackColor = True
        ' 
        ' btnDefExactConnect
        ' 
        btnDefExactConnect.Location = New Point(436, 279)
        btnDefExactConnect.Name = "btnDefExactConnect"
        btnDefExactConnect.Size = New Size(85, 30)
        btnDefExactConnect.TabIndex = 12
        btnDefExactConnect.Text = "既定値"
        btnDefExactConnect.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(34, 152)
        Label1.Name = "Label1"
        Label1.Size = New Size(276, 19)
        Label1.TabIndex = 13
        Label1.Text = "検索結果の出力速度の調整 (推奨値 10):"
        ' 
        ' nudOutPause
        ' 
        nudOutPause.Location = New Point(316, 150)
        nudOutPause.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        nudOutPause.Name = "nudOutPause"
        nudOutPause.Size = New Size(54, 27)
        nudOutPause.TabIndex = 14
        nudOutPause.Value = New Decimal(New Integer() {10, 0, 0, 0})
        ' 
        ' FormSettings
        ' 
        AutoScaleDimensions = New SizeF(9F, 19F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(533, 375)
        Controls.Add(nudOutPause)
        Controls.Add(Label1)
        Controls.Add(btnDefExactConnect)
        Controls.Add(btnDefWordSplit)
        Controls.Add(GroupBox1)
        Controls.Add(btnCancel)
        Controls.Add(btnApply)
        Controls.Add(tboxExactConnect)
        Controls.Add(Label3)
        Controls.Add(tboxWordSplit)
        Controls.Add(Label2)
        Controls.Add(tboxFontSample)
        Controls.Add(btnFont)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximizeBox = False
        MinimizeBox = False
        Name = "FormSettings"
        StartPosition = FormStartPosition.CenterParent
        Text = "NorreTo の設定"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        CType(nudOutPause, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents btnFont As Button
    Friend WithEvents tboxFontSample As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents tboxWordSplit As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents tboxExactConnect As TextBox
    Friend WithEvents btnApply As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents rbSortDict As RadioButton
    Friend WithEvents rbSortMatchRate As RadioButton
    Friend WithEvents btnDefWordSplit As Button
    Friend WithEvents btnDefExactConnect As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents nudOutPause As NumericUpDown
End Class
