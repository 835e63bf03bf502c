' Provides a find dialog over Form1's rich text box. It collects every match of the search term,
' paints them all with the match background, and moves the selection up or down through them. Each
' Up or Down click runs searchAll again only when the term or one of the two option checkboxes has
' changed; otherwise it reuses foundPositions. Each match's original background is kept in its
' FoundEntry, so ClearHighlightAll can restore it before a new search and when the form closes.
' Search history is read from Form1.initInfo under the key SearchText and written back there on
' close.
Imports System.Text.RegularExpressions

Public Class FormSearchText
    ''' <summary>
    ''' Matches are stored in ascending start order, since both search paths produce them that way.
    ''' The Up and Down scans depend on this order.
    ''' </summary>
    Private foundPositions As New List(Of FoundEntry)
    ''' <summary>
    ''' Term that produced the current foundPositions. A different combo text forces a new search.
    ''' </summary>
    Private curFoundText As String = ""
    ''' <summary>
    ''' Checkbox states as of the last check, compared and updated by optionsChanged.
    ''' </summary>
    Private prevCaseExact As Boolean
    Private prevUseRegex As Boolean
    ''' <summary>
    ''' One match, with its start and length in rtBox1's text plus the background it had before
    ''' highlighting.
    ''' </summary>
    Public Class FoundEntry
        Public start As Integer         ' 見つかった場所の先頭位置
        Public length As Integer        ' マッチした文字列の長さ
        Public backCol As Color         ' 背景色
    End Class
    Private Sub FormSearchText_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' メモリー上の履歴をフォームへコピー
        Dim scmb As String = Form1.initInfo.getValue("SearchText", "")
        If (scmb <> "") Then
            ' History is held as a single string of tab-separated items.
            Dim items As String() = scmb.Split(vbTab)
            cbSearchString.Items.AddRange(items)
        End If
        lblMessage.Text = ""
        curFoundText = ""
        prevUseRegex = ckUseRegex.Checked
        prevCaseExact = ckCaseExact.Checked
    End Sub

    Private Sub FormSearchText_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Puts back the original backgrounds, so no match colouring stays in the editor after the
        ' dialog closes.
        ClearHighlightAll()
        ' 検索語を保存
        Form1.initInfo.setValue("SearchText", Form1.convComboToString(cbSearchString))
        MyBase.Dispose()
    End Sub

    Private Sub btnSearchUp_Click(sender As Object, e As EventArgs) Handles btnSearchUp.Click
        ' 検索語を取得
        Dim findStr = cbSearchString.Text
        If findStr = "" Then
            lblMessage.Text = "検索文字列が空です"
            lblFoundNum.Text = "Found: --"
            Return
        End If
        ' VB's Or does not short-circuit, so optionsChanged runs on every click and keeps its
        ' saved flags current even when the text also changed.
        If findStr <> curFoundText Or optionsChanged() Then
            ' 検索語がこれまでと違ったり、検索オプションが変わっている場合は再検索
            Form1.setComboHistory(cbSearchString, findStr, 20)
            curFoundText = findStr
            ' すべての一致する位置を列記
            Dim numberOfFound As Integer = searchAll()
            If (numberOfFound > 0) Then
                ' 見つかった
                lblMessage.Text = ""
                lblFoundNum.Text = "Found: " & numberOfFound.ToString("#,0")
            Else
                ' 見つからなかった
                lblMessage.Text = "見つかりません"
                lblFoundNum.Text = "Found: 0"
            End If
        End If
        ' 検索位置より一つ前を探す
        If (foundPositions.Count = 0) Then
            Return
        End If
        Dim curPos As Integer = Form1.rtBox1.SelectionStart  ' 選択位置（＝現在位置）
        Dim lastFound As Integer = foundPositions.Count - 1
        Dim prev As Integer = -1
        ' Scans backwards for the last match that starts strictly before the caret. For matches at
        ' 5, 20 and 40 with the caret at 20, prev is 0. The match at 20 returns to the plain match
        ' colour, and the match at 5 gets the current-match colour.
        For i As Integer = lastFound To 0 Step -1
            If (foundPositions(i).start < curPos) Then
                prev = i
                Exit For
            End If
        Next
        If prev >= 0 Then
            ' The counts shown are 1-based. "#,0" groups thousands, so 1234 is shown as 1,234.
            lblMessage.Text = (lastFound + 1).ToString("#,0") & " 個中 " & (prev + 1).ToString("#,0") & " 個目"
            If (prev < lastFound) Then
                Form1.rtBox1.SelectionStart = foundPositions(prev + 1).start
                Form1.rtBox1.SelectionLength = foundPositions(prev + 1).length
                Form1.rtBox1.SelectionBackColor = Form1.colGreenForMatch
            End If
            ' Selecting the match moves the caret to its start, so the next Up click searches
            ' before it.
            Form1.rtBox1.SelectionStart = foundPositions(prev).start
            Form1.rtBox1.SelectionLength = foundPositions(prev).length
            Form1.rtBox1.SelectionBackColor = Form1.colGreenForCurMatch
        Else
            lblMessage.Text = "先頭まで検索終了"
            ' When no match lies before the caret, only the caret moves to the first match and no
            ' colours change.
            Form1.rtBox1.SelectionStart = foundPositions(0).start
        End If
        Form1.rtBox1.ScrollToCaret()
    End Sub

    Private Sub btnSearchDown_Click(sender As Object, e As EventArgs) Handles btnSearchDown.Click
        ' 検索語を取得
        Dim findStr = cbSearchString.Text
        If findStr = "" Then
            lblMessage.Text = "検索文字列が空です"
            lblFoundNum.Text = "Found: --"
            Return
        End If
        If findStr <> curFoundText Or optionsChanged() Then
            ' 検索語がこれまでと違ったり、検索オプションが変わっている場合は再検索
            Form1.setComboHistory(cbSearchString, findStr, 20)
            curFoundText = findStr
            ' すべての一致する位置を列記
            Dim numberOfFound As Integer = searchAll()
            If (numberOfFound > 0) Then
                ' 見つかった
                lblMessage.Text = ""
                lblFoundNum.Text = "Found: " & numberOfFound.ToString("#,0")
            Else
                ' 見つからなかった
                lblMessage.Text = "見つかりません"
                lblFoundNum.Text = "Found: 0"
            End If
        End If
        ' 検索位置より一つ後を探す
        If (foundPositions.Count = 0) Then
            Return
        End If
        Dim curPos As Integer = Form1.rtBox1.SelectionStart  ' 選択位置（＝現在位置）
        Dim lastFound As Integer = foundPositions.Count - 1
        Dim nextFound As Integer = -1
        For i As Integer = 0 To lastFound
            ' The comparison is strict, so a match starting exactly at the caret (the one just
            ' selected) is skipped and the next one is taken.
            If (foundPositions(i).start > curPos) Then
                ' それより大きい位置を探す
                nextFound = i
                Exit For
            End If
        Next
        If nextFound >= 0 Then
            lblMessage.Text = (lastFound + 1).ToString("#,0") & " 個中 " & (nextFound + 1).ToString("#,0") & " 個目"
            ' Only the match just before the new one is reset to the plain colour. It is normally
            ' the previously selected one.
            If (nextFound >= 1) Then
                Form1.rtBox1.SelectionStart = foundPositions(nextFound - 1).start
                Form1.rtBox1.SelectionLength = foundPositions(nextFound - 1).length
                Form1.rtBox1.SelectionBackColor = Form1.colGreenForMatch
            End If
            Form1.rtBox1.SelectionStart = foundPositions(nextFound).start
            Form1.rtBox1.SelectionLength = foundPositions(nextFound).length
            Form1.rtBox1.SelectionBackColor = Form1.colGreenForCurMatch
        Else
            lblMessage.Text = "末尾まで検索終了"
            ' When no match lies after the caret, the caret moves to the last match without
            ' recolouring.
            Form1.rtBox1.SelectionStart = foundPositions(lastFound).start
        End If
        Form1.rtBox1.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' 検索対象の文字列に指定された文字列があるかどうか
    ''' </summary>
    ''' <returns>見つかったときの該当数（0:ない）</returns>
    Private Function searchAll() As Integer
        Dim regexUsed As Regex = Nothing
        Dim str As String = Form1.rtBox1.Text
        Dim findStr = cbSearchString.Text
        If findStr = "" Then Return 0

        ' This must run before Clear, because restoring colours relies on the old entries' saved
        ' backgrounds.
        ClearHighlightAll()
        foundPositions.Clear()

        If (ckUseRegex.Checked) Then
            ' 正規表現を使う
            Dim ropt As Integer
            If (ckCaseExact.Checked) Then
                ropt = RegexOptions.None
            Else
                ropt = RegexOptions.IgnoreCase
            End If
            Try
                regexUsed = New Regex(findStr, CType(ropt, RegexOptions))
            Catch ex As Exception
                ' On an invalid pattern the list has already been cleared, so the caller reports
                ' zero matches.
                MsgBox("正規表現に誤りがあります。" + vbCrLf + ex.Message, MsgBoxStyle.Exclamation, "NorreTo")
                Return 0
            End Try
            Dim mc As MatchCollection = regexUsed.Matches(str)
            ' Regex matches come back non-overlapping and in text order, which keeps
            ' foundPositions sorted.
            For Each m As Match In mc
                Dim fe As New FoundEntry()
                fe.start = m.Index
                fe.length = m.Length
                foundPositions.Add(fe)
            Next
            highlightAll()
            Return foundPositions.Count()
        End If

        ' 普通の文字列検索を使う

        If ckCaseExact.Checked = False Then
            ' 大小文字を同一視する場合、変換してから検索オブジェクトに食わせる
            str = str.ToLower()
            findStr = findStr.ToLower()
        End If

        ' Matches never overlap, because each search resumes after the previous match. For text
        ' "aaaa" and term "aa", matches are found at 0 and 2. Then nextPos is 4, which exceeds the
        ' last index 3, so the loop ends.
        Dim current As Integer = str.IndexOf(findStr)
        While current >= 0
            Dim fe As New FoundEntry()
            fe.start = current
            fe.length = findStr.Length
            foundPositions.Add(fe)
            Dim nextPos As Integer = current + findStr.Length
            If nextPos > str.Length - 1 Then
                current = -1
            Else
                current = str.IndexOf(findStr, nextPos)
            End If
        End While
        highlightAll()
        Return foundPositions.Count()
    End Function

    Private Sub highlightAll()
        ' Hiding the box keeps the many selection changes from being drawn one by one.
        Form1.rtBox1.Visible = False
        Dim save1 = Form1.rtBox1.SelectionStart
        For i As Integer = 0 To foundPositions.Count - 1
            Form1.rtBox1.SelectionStart = foundPositions(i).start
            Form1.rtBox1.SelectionLength = foundPositions(i).length
            ' The background is read before painting, and this saved value is what
            ' ClearHighlightAll restores.
            foundPositions(i).backCol = Form1.rtBox1.SelectionBackColor   ' 本来の背景色を記録
            Form1.rtBox1.SelectionBackColor = Form1.colGreenForMatch
        Next
        ' Returns the caret to where it was before highlighting.
        Form1.rtBox1.SelectionStart = save1
        Form1.rtBox1.Visible = True
    End Sub
    Private Sub ClearHighlightAll()
        Form1.rtBox1.Visible = False
        Dim save1 = Form1.rtBox1.SelectionStart
        For i As Integer = 0 To foundPositions.Count - 1
            Form1.rtBox1.SelectionStart = foundPositions(i).start
            Form1.rtBox1.SelectionLength = foundPositions(i).length
            Form1.rtBox1.SelectionBackColor = foundPositions(i).backCol
        Next
        Form1.rtBox1.SelectionStart = save1
        Form1.rtBox1.Visible = True
    End Sub

    ''' <summary>
    ''' オプションが変わっているかどうかを返す
    ''' </summary>
    Private Function optionsChanged() As Boolean
        ' Only one flag is synced per call. If both checkboxes changed, the case flag is noticed
        ' on the following call, which then searches again.
        If (ckUseRegex.Checked <> prevUseRegex) Then
            prevUseRegex = Not prevUseRegex
            Return True
        End If
        If (ckCaseExact.Checked <> prevCaseExact) Then
            prevCaseExact = Not prevCaseExact
            Return True
        End If
        Return False
    End Function

    Private Sub cbSearchString_KeyDown(sender As Object, e As KeyEventArgs) Handles cbSearchString.KeyDown
        If e.KeyCode = Keys.Delete Then
            'Del キーで履歴を削除
            Dim cpos As Integer = cbSearchString.SelectedIndex
            ' Index 0 is never removed this way. When nothing is selected, SelectedIndex is -1 and
            ' nothing happens.
            If (cpos > 0) Then
                Try
                    cbSearchString.Items.RemoveAt(cpos)
                    ' Marking the key as handled stops the combo box from processing Delete
                    ' itself. If the removal fails, the exception is ignored.
                    e.Handled = True
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
End Class
