<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSelectDictionary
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSelectDictionary))
        lboxDictionaries = New ListBox()
        btnCancel = New Button()
        Label1 = New Label()
        cbDictionarySet = New ComboBox()
        btnApplyClose = New Button()
        btnBrowse = New Button()
        btnRemoveAll = New Button()
        btnRemoveOne = New Button()
        btnSaveDicSet = New Button()
        btnDeleteDicSet = New Button()
        btnItemDown = New Button()
        btnItemUp = New Button()
        btnNewDicSet = New Button()
        btnSaveAs = New Button()
        SuspendLayout()
        ' 
        ' lboxDictionaries
        ' 
        lboxDictionaries.FormattingEnabled = True
        lboxDictionaries.HorizontalScrollbar = True
        lboxDictionaries.ItemHeight = 19
        lboxDictionaries.Location = New Point(12, 55)
        lboxDictionaries.Name = "lboxDictionaries"
        lboxDictionaries.Size = New Size(750, 346)
        lboxDictionaries.TabIndex = 6
        ' 
        ' btnCancel
        ' 
        btnCancel.Location = New Point(632, 407)
        btnCancel.Name = "btnCancel"
        btnCancel.Size = New Size(130, 31)
        btnCancel.TabIndex = 0
        btnCancel.Text = "キャンセル"
        btnCancel.UseVisualStyleBackColor = True
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(12, 22)
        Label1.Name = "Label1"
        Label1.Size = New Size(77, 19)
        Label1.TabIndex = 11
        Label1.Text = "辞書セット:"
        ' 
        ' cbDictionarySet
        ' 
        cbDictionarySet.DropDownStyle = ComboBoxStyle.DropDownList
        cbDictionarySet.FormattingEnabled = True
        cbDictionarySet.Location = New Point(95, 19)
        cbDictionarySet.Name = "cbDictionarySet"
        cbDictionarySet.Size = New Size(220, 27)
        cbDictionarySet.Sorted = True
        cbDictionarySet.TabIndex = 1
        ' 
        ' btnApplyClose
        ' 
        btnApplyClose.Location = New Point(496, 407)
        btnApplyClose.Name = "btnApplyClose"
        btnApplyClose.Size = New Size(130, 31)
        btnApplyClose.TabIndex = 10
        btnApplyClose.Text = "設定して閉じる"
        btnApplyClose.UseVisualStyleBackColor = True
        ' 
        ' btnBrowse
        ' 
        btnBrowse.Location = New Point(360, 407)
        btnBrowse.Name = "btnBrowse"
        btnBrowse.Size = New Size(130, 31)
        btnBrowse.TabIndex = 9
        btnBrowse.Text = "参照..."
        btnBrowse.UseVisualStyleBackColor = True
        ' 
        ' btnRemoveAll
        ' 
        btnRemoveAll.Location = New Point(224, 407)
        btnRemoveAll.Name = "btnRemoveAll"
        btnRemoveAll.Size = New Size(130, 31)
        btnRemoveAll.TabIndex = 8
        btnRemoveAll.Text = "すべて選択解除"
        btnRemoveAll.UseVisualStyleBackColor = True
        ' 
        ' btnRemoveOne
        ' 
        btnRemoveOne.Location = New Point(88, 407)
        btnRemoveOne.Name = "btnRemoveOne"
        btnRemoveOne.Size = New Size(130, 31)
        btnRemoveOne.TabIndex = 7
        btnRemoveOne.Text = "選択解除"
        btnRemoveOne.UseVisualStyleBackColor = True
        ' 
        ' btnSaveDicSet
        ' 
        btnSaveDicSet.Location = New Point(321, 16)
        btnSaveDicSet.Name = "btnSaveDicSet"
        btnSaveDicSet.Size = New Size(70, 31)
        btnSaveDicSet.TabIndex = 2
        btnSaveDicSet.Text = "保存"
        btnSaveDicSet.UseVisualStyleBackColor = True
        ' 
        ' btnDeleteDicSet
        ' 
        btnDeleteDicSet.Location = New Point(569, 16)
        btnDeleteDicSet.Name = "btnDeleteDicSet"
        btnDeleteDicSet.Size = New Size(70, 31)
        btnDeleteDicSet.TabIndex = 3
        btnDeleteDicSet.Text = "削除"
        btnDeleteDicSet.UseVisualStyleBackColor = True
        ' 
        ' btnItemDown
        ' 
        btnItemDown.Location = New Point(656, 14)
        btnItemDown.Name = "btnItemDown"
        btnItemDown.Size = New Size(50, 31)
        btnItemDown.TabIndex = 4
        btnItemDown.Text = "↓"
        btnItemDown.UseVisualStyleBackColor = True
        ' 
        ' btnItemUp
        ' 
        btnItemUp.Location = New Point(712, 15)
        btnItemUp.Name = "btnItemUp"
        btnItemUp.Size = New Size(50, 31)
        btnItemUp.TabIndex = 5
        btnItemUp.Text = "↑"
        btnItemUp.UseVisualStyleBackColor = True
        ' 
        ' btnNewDicSet
        ' 
        btnNewDicSet.Location = New Point(493, 16)
        btnNewDicSet.Name = "btnNewDicSet"
        btnNewDicSet.Size = New Size(70, 31)
        btnNewDicSet.TabIndex = 12
        btnNewDicSet.Text = "新規"
        btnNewDicSet.UseVisualStyleBackColor = True
        ' 
        ' btnSaveAs
        ' 
        btnSaveAs.Location = New Point(397, 16)
        btnSaveAs.Name = "btnSaveAs"
        btnSaveAs.Size = New Size(90, 31)
        btnSaveAs.TabIndex = 13
        btnSaveAs.Text = "別名保存"
        btnSaveAs.UseVisualStyleBackColor = True
        ' 
        ' FormSelectDictionary
        ' 
        AutoScaleDimensions = New SizeF(9F, 19F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(774, 450)
        Controls.Add(btnSaveAs)
        Controls.Add(btnNewDicSet)
        Controls.Add(btnItemUp)
        Controls.Add(btnItemDown)
        Controls.Add(btnDeleteDicSet)
        Controls.Add(btnSaveDicSet)
        Controls.Add(btnRemoveOne)
        Controls.Add(btnRemoveAll)
        Controls.Add(btnBrowse)
        Controls.Add(btnApplyClose)
        Controls.Add(cbDictionarySet)
        Controls.Add(Label1)
        Controls.Add(btnCancel)
        Controls.Add(lboxDictionaries)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximizeBox = False
        MinimizeBox = False
        Name = "FormSelectDictionary"
        StartPosition = FormStartPosition.CenterParent
        Text = "NorreTo - 辞書の選択"
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents lboxDictionaries As ListBox
    Friend WithEvents btnCancel As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents cbDictionarySet As ComboBox
    Friend WithEvents btnApplyClose As Button
    Friend WithEvents btnBrowse As Button
    Friend WithEvents btnRemoveAll As Button
    Friend WithEvents btnRemoveOne As Button
    Friend WithEvents btnSaveDicSet As Button
    Friend WithEvents btnDeleteDicSet As Button
    Friend WithEvents btnItemDown As Button
    Friend WithEvents btnItemUp As Button
    Friend WithEvents btnNewDicSet As Button
    Friend WithEvents btnSaveAs As Button
End Class
