' Settings dialog that loads Form1's shared settings (the two regex patterns, the sort choices,
' the font and the output pause) into its controls when it opens. The user can pick a font or
' restore either default pattern, and changes stay in the controls and the two font fields. Apply
' checks both patterns first and only then writes everything back to Form1 and sets rtBox1's font.
' Cancel closes without writing anything.
Imports System.Text.RegularExpressions
Public Class FormSettings
    ''' <summary>
    ''' Pending font name and size. They are seeded from Form1 on load, changed only by a font
    ''' dialog that is not cancelled, and written back only by Apply.
    ''' </summary>
    Private m_FontName As String
    Private m_FontSize As Single
    Private Sub FormSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        tboxWordSplit.Text = Form1.strRegexForWordSplit
        tboxExactConnect.Text = Form1.strExactMatchConnect
        If Form1.bSortMatchRate Then
            rbSortMatchRate.Checked = True
        Else
            rbSortMatchRate.Checked = False
        End If
        If Form1.bSortDict Then
            rbSortDict.Checked = True
        Else
            rbSortDict.Checked = False
        End If
        m_FontName = Form1.fontName
        m_FontSize = Form1.fontSize
        tboxFontSample.Font = New Font(m_FontName, m_FontSize)
        nudOutPause.Value = Form1.numOutPause
    End Sub

    Private Sub btnFont_Click(sender As Object, e As EventArgs) Handles btnFont.Click
        Dim fdialog As FontDialog = New FontDialog()

        fdialog.FontMustExist = True
        ' 垂直フォントは選択させない
        fdialog.AllowVerticalFonts = False
        fdialog.ShowColor = False
        fdialog.ShowEffects = False
        ' 前回の結果のフォントを初期値に設定する
        fdialog.Font = New Font(m_FontName, m_FontSize)
        'ダイアログを表示する
        Dim result As DialogResult = fdialog.ShowDialog()
        ' Any result other than Cancel keeps the chosen font, and the sample box shows it before
        ' Apply.
        If result <> System.Windows.Forms.DialogResult.Cancel Then
            tboxFontSample.Font = fdialog.Font
            m_FontName = fdialog.Font.Name
            m_FontSize = fdialog.Font.Size
        End If
        fdialog.Dispose()
    End Sub

    Private Sub btnDefWordSplit_Click(sender As Object, e As EventArgs) Handles btnDefWordSplit.Click
        tboxWordSplit.Text = "[^A-Za-z_0-9]+"
    End Sub

    Private Sub btnDefExactConnect_Click(sender As Object, e As EventArgs) Handles btnDefExactConnect.Click
        tboxExactConnect.Text = "[\.\-\/\'_ ]+"
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        'check 
        Try
            ' The Regex is built only to see whether the pattern parses. A bad pattern throws,
            ' shows the message and exits before any Form1 setting changes.
            Dim btest As New System.Text.RegularExpressions.Regex(tboxWordSplit.Text)
        Catch ex As Exception
            MsgBox("[単語区切り文字の正規表現] に指定された正規表現に誤りがあります:" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "NorreTo")
            Exit Sub
        End Try
        Try
            Dim btest As New System.Text.RegularExpressions.Regex(tboxExactConnect.Text)
        Catch ex As Exception
            MsgBox("[完全一致の単語間の正規表現] に指定された正規表現に誤りがあります:" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "NorreTo")
            Exit Sub
        End Try

        ' Reached only when both patterns parse, so Form1 never gets an invalid pattern from this
        ' dialog.
        Form1.strRegexForWordSplit = tboxWordSplit.Text
        Form1.strExactMatchConnect = tboxExactConnect.Text
        Form1.numOutPause = CInt(nudOutPause.Value)
        Form1.fontName = m_FontName
        Form1.fontSize = m_FontSize
        Form1.bSortMatchRate = rbSortMatchRate.Checked
        Form1.bSortDict = rbSortDict.Checked
        Form1.rtBox1.Font = New Font(m_FontName, m_FontSize)

        Me.Close()
        Dispose()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Closes without writing back, so every edit made in this dialog is dropped.
        Me.Close()
        Dispose()
    End Sub
End Class
