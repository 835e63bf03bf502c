<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSearchText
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSearchText))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblFoundNum = New System.Windows.Forms.Label()
        Me.cbSearchString = New System.Windows.Forms.ComboBox()
        Me.ckCaseExact = New System.Windows.Forms.CheckBox()
        Me.ckUseRegex = New System.Windows.Forms.CheckBox()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.btnSearchUp = New System.Windows.Forms.Button()
        Me.btnSearchDown = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "検索するテキスト:"
        '
        'lblFoundNum
        '
        Me.lblFoundNum.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblFoundNum.Location = New System.Drawing.Point(177, 9)
        Me.lblFoundNum.Name = "lblFoundNum"
        Me.lblFoundNum.Size = New System.Drawing.Size(179, 20)
        Me.lblFoundNum.TabIndex = 1
        Me.lblFoundNum.Text = "Found: --"
        Me.lblFoundNum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbSearchString
        '
        Me.cbSearchString.FormattingEnabled = True
        Me.cbSearchString.Location = New System.Drawing.Point(12, 32)
        Me.cbSearchString.Name = "cbSearchString"
        Me.cbSearchString.Size = New System.Drawing.Size(344, 27)
        Me.cbSearchString.TabIndex = 1
        '
        'ckCaseExact
        '
        Me.ckCaseExact.AutoSize = True
        Me.ckCaseExact.Location = New System.Drawing.Point(12, 65)
        Me.ckCaseExact.Name = "ckCaseExact"
        Me.ckCaseExact.Size = New System.Drawing.Size(129, 23)
        Me.ckCaseExact.TabIndex = 2
        Me.ckCaseExact.Text = "大小文字を区別"
        Me.ckCaseExact.UseVisualStyleBackColor = True
        '
        'ckUseRegex
        '
        Me.ckUseRegex.AutoSize = True
        Me.ckUseRegex.Location = New System.Drawing.Point(162, 65)
        Me.ckUseRegex.Name = "ckUseRegex"
        Me.ckUseRegex.Size = New System.Drawing.Size(124, 23)
        Me.ckUseRegex.TabIndex = 3
        Me.ckUseRegex.Text = "正規表現を使う"
        Me.ckUseRegex.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblMessage.Location = New System.Drawing.Point(12, 94)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(344, 24)
        Me.lblMessage.TabIndex = 5
        Me.lblMessage.Text = "メッセージ"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSearchUp
        '
        Me.btnSearchUp.Location = New System.Drawing.Point(95, 130)
        Me.btnSearchUp.Name = "btnSearchUp"
        Me.btnSearchUp.Size = New System.Drawing.Size(85, 30)
        Me.btnSearchUp.TabIndex = 4
        Me.btnSearchUp.Text = "検索↑"
        Me.btnSearchUp.UseVisualStyleBackColor = True
        '
        'btnSearchDown
        '
        Me.btnSearchDown.Location = New System.Drawing.Point(186, 130)
        Me.btnSearchDown.Name = "btnSearchDown"
        Me.btnSearchDown.Size = New System.Drawing.Size(85, 30)
        Me.btnSearchDown.TabIndex = 5
        Me.btnSearchDown.Text = "検索↓"
        Me.btnSearchDown.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(320, 191)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(8, 8)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'FormSearchText
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(368, 172)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.btnSearchDown)
        Me.Controls.Add(Me.btnSearchUp)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.ckUseRegex)
        Me.Controls.Add(Me.ckCaseExact)
        Me.Controls.Add(Me.cbSearchString)
        Me.Controls.Add(Me.lblFoundNum)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSearchText"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "NorreTo - テキスト検索"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents lblFoundNum As Label
    Friend WithEvents cbSearchString As ComboBox
    Friend WithEvents ckCaseExact As CheckBox
    Friend WithEvents ckUseRegex As CheckBox
    Friend WithEvents lblMessage As Label
    Friend WithEvents btnSearchUp As Button
    Friend WithEvents btnSearchDown As Button
    Friend WithEvents Button2 As Button
End Class
