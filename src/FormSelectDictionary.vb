' Lets the user choose, create, save, save under another name and delete dictionary sets. Each set
' is a file under Form1.strDicSetsPath that holds a tab-separated list of dictionary file paths.
' The combo box lists the sets by file name, and the list box holds the paths of the selected set,
' which the user edits with the browse, remove and reorder buttons. prevSelectedDicSet records
' which set the list box was loaded from, so a selection change can offer to save edits through
' dirtyCheckAndSave before the list is reloaded. dirtySkip must be set around each programmatic
' selection change so that the event it raises skips that prompt. Apply-and-close stores the
' chosen name in Form1.curDicSetName and returns OK.
Imports System.IO
Imports System.Text

Public Class FormSelectDictionary
    ''' <summary>
    ''' Name of the set whose contents are in the list box, or empty when none has been loaded; it
    ''' is the set that dirty checks compare against.
    ''' </summary>
    Private prevSelectedDicSet As String = ""
    ''' <summary>
    ''' While True, dirtyCheckAndSave returns OK at once, and a selection event that lands back on
    ''' prevSelectedDicSet exits at its first line.
    ''' </summary>
    Private dirtySkip As Boolean = False

    Private Sub FormSelectDictionary_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dicSets As String() = {""}

        Try
            ' GetFiles returns full paths; only the names without extension are put in the combo
            ' box, and they are turned back into paths by adding the folder and extension.
            dicSets = System.IO.Directory.GetFiles(Form1.strDicSetsPath, "*" & Form1.ExtOfDicSet)
        Catch ex As Exception
            MsgBox("辞書セットファイルの一覧の読み込みでエラーが発生しました：" & vbNewLine &
                   ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation,
                   "NorreTo")
            Exit Sub
        End Try

        ' ------------ 利用できる辞書セット一覧をコンボボックスにロード -------------
        cbDictionarySet.Items.Clear()

        ' ロード
        For Each str As String In dicSets
            cbDictionarySet.Items.Add(IO.Path.GetFileNameWithoutExtension(str))
        Next

        ' 初期選択：現在の辞書セット
        ' Form1がコンボボックスを操作すると SelectedIndexChanged が発生するが
        ' その中でダーティーチェックを行うと意図しない動作が起こり得る。
        ' このチェックを抑止するためのフラグ dirtySkip を導入。（使用前後で on/off）

        dirtySkip = True
        If Form1.curDicSetName <> "" Then
            ' Under dirtySkip, the event this raises still loads the set's paths into the list
            ' box, because prevSelectedDicSet is still empty and no dirty check runs.
            cbDictionarySet.SelectedItem = Form1.curDicSetName
            prevSelectedDicSet = cbDictionarySet.SelectedItem
        Else
            ' 現在選択されている辞書セットがない場合
            prevSelectedDicSet = ""
        End If
        dirtySkip = False

        ' The list box has no selected item yet, so the per-item buttons start disabled.
        btnRemoveOne.Enabled = False
        btnItemUp.Enabled = False
        btnItemDown.Enabled = False

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btnSaveDicSet_Click(sender As Object, e As EventArgs) Handles btnSaveDicSet.Click

        ' An empty set is not saved from here; the New button is the path that writes an empty
        ' set.
        If lboxDictionaries.Items.Count = 0 Then
            MsgBox("辞書ファイルが 1 つも選択されていません。[参照] をクリックして辞書ファイルを選択してください。",
                    MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation,
                    "NorreTo")
            Exit Sub
        End If

        ' 保存する辞書セットの名称を入手
        Dim dsName As String

        ' Text rather than SelectedItem, so an empty combo box means no set is current and a new
        ' name is asked for.
        dsName = cbDictionarySet.Text

        If dsName = "" Then
            ' 選択されていない場合 → 新規辞書セット作成
            ' 新規辞書セットの名称を入力してもらう
            dsName = askDicSetName("新規辞書セット", "保存する辞書セットの名前を指定してください。")

            If dsName = "" Then
                ' undefnedの場合 → 処理中止
                Exit Sub
            End If

            ' 同名の辞書セットが存在する場合
            If cbDictionarySet.Items.IndexOf(dsName) >= 0 Then
                If MsgBox("「" & dsName & "」という名前の辞書セットは既に存在します。上書き保存しますか?",
                MsgBoxStyle.YesNo, "NorreTo") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

        End If

        '--- 辞書セットを保存 ---

        If Not saveDicSetToFile(dsName) Then Exit Sub    ' ファイルに保存
        ' Selecting the saved name under dirtySkip reloads the list from the file just written,
        ' without prompting about the set that was shown before.
        dirtySkip = True
        If cbDictionarySet.Items.IndexOf(dsName) < 0 Then
            ' 新規の場合、コンボボックスのアイテムに追加
            cbDictionarySet.Items.Add(dsName)
        End If
        cbDictionarySet.SelectedItem = dsName   ' 選択
        dirtySkip = False
    End Sub

    Private Function askDicSetName(candidateName As String, promptMsg As String) As String

        Dim nName As String
        ' The prompt's default is the first numbered variant not yet in the combo box, for example
        ' "新規辞書セット(1)".
        Dim newName As String = MakeNewName(candidateName)

        Do While True
            nName = InputBox(promptMsg, "NorreTo", newName)

            ' InputBox returns an empty string both on Cancel and on an empty entry, so either one
            ' abandons the operation.
            If nName = "" Then Return ("")

            Dim invalidChar As String = InvalidCharInFileName(nName)
            If invalidChar = "" Then Exit Do

            ' ファイル名として無効な文字を含む場合
            MsgBox("「" & nName & "」という名前には無効な文字「 " & invalidChar & " 」が含まれています。別の名前を指定してください。",
                   MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "NorreTo")
            ' The rejected text becomes the next default, so the user can correct it instead of
            ' retyping it.
            newName = nName
        Loop

        Return (nName)
    End Function

    Private Sub btnNewDicSet_Click(sender As Object, e As EventArgs) Handles btnNewDicSet.Click
        Dim dsName As String  ' 新たに作成する辞書セット名称

        ' SelectedItem is Nothing when no set is selected; VB string comparison treats Nothing as
        ' equal to "", so dirtyCheckAndSave then returns OK and creation goes ahead.
        If dirtyCheckAndSave(cbDictionarySet.SelectedItem) = DialogResult.Cancel Then Exit Sub

        Dim nName As String = "新規辞書セット"

        Do While True

            ' 辞書セット名称の入力を指示
            dsName = askDicSetName(nName, "作成する辞書セットの名前を指定してください。")

            If dsName = "" Then Exit Sub

            ' 同名の辞書セットが存在する場合
            If cbDictionarySet.Items.IndexOf(dsName) >= 0 Then
                MsgBox("「" & dsName & "」という名前の辞書セットは既に存在します。別の名前を指定してください。",
                        MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "NorreTo")
                ' The duplicate name is passed back as the candidate, so the next prompt offers
                ' its first free numbered variant.
                nName = dsName
            Else
                Exit Do
            End If
        Loop

        ' The new set starts with no dictionaries, and the file is written from this cleared list.
        lboxDictionaries.Items.Clear()
        If Not saveDicSetToFile(dsName) Then Exit Sub  ' ファイルに保存

        ' Adding and selecting under dirtySkip loads the new, empty set without offering to save
        ' the set that was shown before.
        dirtySkip = True
        cbDictionarySet.Items.Add(dsName)
        cbDictionarySet.SelectedItem = dsName

        dirtySkip = False
    End Sub

    Private Sub btnSaveAs_Click(sender As Object, e As EventArgs) Handles btnSaveAs.Click
        Dim dsName As String  ' 新たに作成する辞書セット名称

        If lboxDictionaries.Items.Count = 0 Then
            MsgBox("辞書ファイルが 1 つも選択されていません。[参照] をクリックして辞書ファイルを選択してください。",
                    MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "NorreTo")
            Exit Sub
        End If

        ' The current set's name seeds the prompt, so its first free numbered variant is offered,
        ' for example "A(1)" when the current set is A.
        Dim nName = cbDictionarySet.Text  ' 初期の候補

        Do While True

            ' 辞書セット名称の入力を指示
            dsName = askDicSetName(nName, "保存する辞書セット名を指定してください。")
            If dsName = "" Then
                Exit Sub
            End If

            If cbDictionarySet.Items.IndexOf(dsName) >= 0 Then
                ' 既存の辞書セットを指定された場合
                Dim dr As DialogResult = MsgBox("「" & dsName & "」という名前の辞書セットは既に存在します。上書きしますか?",
                        MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation Or
                        MsgBoxStyle.YesNo, "NorreTo")

                If dr = DialogResult.Yes Then
                    ' 「はい」 （上書き保存）
                    If Not saveDicSetToFile(dsName) Then Exit Sub
                    dirtySkip = True
                    ' The name is already in the combo box, so it is only selected and not added
                    ' again.
                    cbDictionarySet.SelectedItem = dsName
                    dirtySkip = False

                    Exit Sub

                ElseIf dr = DialogResult.No Then
                    ' 「いいえ」 （別の名前で保存）
                    nName = dsName
                    ' The typed name becomes the candidate, so the next prompt proposes its first
                    ' free numbered variant.
                    Continue Do

                Else
                    Exit Sub

                End If
            Else
                If Not saveDicSetToFile(dsName) Then Exit Sub
                dirtySkip = True
                cbDictionarySet.Items.Add(dsName)
                cbDictionarySet.SelectedItem = dsName

                dirtySkip = False
                Exit Do
            End If

        Loop
    End Sub

    Private Sub btnDeleteDicSet_Click(sender As Object, e As EventArgs) Handles btnDeleteDicSet.Click
        Dim dsPath As String = ""
        Dim dsName As String = cbDictionarySet.Text

        ' The path is built the same way as in saveDicSetToFile, by joining the folder, the name
        ' and the extension.
        dsPath = Form1.strDicSetsPath & dsName & Form1.ExtOfDicSet

        If File.Exists(dsPath) = False Then
            MsgBox("辞書セットファイル " & dsPath & " は存在しません。",
                    MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "NorreTo")
            Exit Sub
        End If

        Dim res As MsgBoxResult

        res = MsgBox("辞書セット 【" & dsName & "】 を削除しますか?",
                       MsgBoxStyle.OkOnly Or MsgBoxStyle.YesNo,
                       "NorreTo")
        If res = MsgBoxResult.No Then
            '「いいえ」 → 処理中止
            Exit Sub
        End If

        ' ---- 辞書セットファイル削除 ----
        Try
            ' The file is deleted before the combo box is touched, so a failed delete leaves the
            ' list of sets unchanged.
            My.Computer.FileSystem.DeleteFile(dsPath)
        Catch ex As Exception
            MsgBox("辞書セットファイル " & dsPath & " の削除でエラーが発生しました: " & vbNewLine & ex.Message,
                   MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation,
                   "NorreTo")
            Exit Sub
        End Try

        ' ---- コンボボックス更新 ----

        ' 削除する項目のインデックスを入手
        Dim delItemIdx As Integer

        ' コンボボックスから削除
        delItemIdx = cbDictionarySet.Items.IndexOf(dsName)
        If delItemIdx >= 0 Then
            cbDictionarySet.Items.RemoveAt(delItemIdx)
        End If

        ' The neighbour chosen is the item above the deleted one, or the new first item when the
        ' first was deleted; deleting B from A, B, C selects A, and deleting A selects B.
        If cbDictionarySet.Items.Count >= 1 Then
            Dim selIdx As Integer

            ' 選択する項目を決定
            If delItemIdx = 0 Then
                '  → 先頭を選択 
                selIdx = 0
            Else
                '  → 削除する項目の1つ上を選択 (ひとつしかない場合は上項目を選択)
                selIdx = delItemIdx - 1
            End If

            ' Under dirtySkip, no save is offered for the deleted set, and the neighbour's paths
            ' are loaded into the list box.
            dirtySkip = True
            cbDictionarySet.SelectedIndex = selIdx
            dirtySkip = False

        Else
            '  → 項目がない：表示をクリア
            lboxDictionaries.Items.Clear()
        End If
    End Sub

    Private Sub cbDictionarySet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbDictionarySet.SelectedIndexChanged
        Dim newSel As String = cbDictionarySet.Text  ' 新しく選択された辞書セット
        ' Cancel below puts the old selection back; the list still holds its unsaved edits.
        If dirtySkip AndAlso newSel = prevSelectedDicSet Then Exit Sub

        Dim tYN As DialogResult

        ' 内容が変わっている場合のダーティー処理
        If prevSelectedDicSet <> "" Then
            ' ダーティーチェック & 保存 
            tYN = dirtyCheckAndSave(prevSelectedDicSet)

            ' OK and No both fall through to reloading the list, so declining to save or failing
            ' to save discards the list's edits.
            Select Case tYN
                Case DialogResult.OK
                    ' 「OK」（変更なし）

                Case DialogResult.No
                    ' 「いいえ」 (保存失敗)

                Case DialogResult.Yes
                    ' 「はい」 (保存成功）
                    cbDictionarySet.SelectedItem = newSel   ' 新規の辞書セットを選択しコンボボックスを戻す
                    ' Marking the new set as loaded here means the reload below compares against
                    ' the right name.
                    prevSelectedDicSet = newSel

                Case DialogResult.Cancel
                    ' 「キャンセル」　なにもせず戻る
                    dirtySkip = True    '　コンボボックスのSelectin処理後にイベントが発生している模様
                    cbDictionarySet.SelectedItem = prevSelectedDicSet   ' 元に戻す
                    dirtySkip = False
                    Exit Sub

            End Select
        End If

        ' No set is selected, so the list box and prevSelectedDicSet are left as they are.
        If cbDictionarySet.SelectedIndex < 0 Then

        Else
            ' ---- 辞書セットウィンドウに表示 ----
            getDicsFromDicSet(newSel)

            ' The list box was refilled with no selected item, so the reorder buttons must be
            ' turned off.
            btnItemUp.Enabled = False
            btnItemDown.Enabled = False

            prevSelectedDicSet = cbDictionarySet.Text

        End If
    End Sub

    Private Sub lboxDictionaries_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lboxDictionaries.SelectedIndexChanged
        ' アイテムが選択されていて、それが 0 以上ならば
        If lboxDictionaries.SelectedItem IsNot Nothing Then
            Dim ind = lboxDictionaries.SelectedIndex

            btnItemUp.Enabled = True
            btnItemDown.Enabled = True
            btnRemoveOne.Enabled = True
            If ind = 0 Then btnItemUp.Enabled = False
            ' When the list has one item, it is both first and last, so only Remove stays enabled.
            If ind = lboxDictionaries.Items.Count - 1 Then btnItemDown.Enabled = False
        Else
            btnItemUp.Enabled = False
            btnItemDown.Enabled = False
            btnRemoveOne.Enabled = False
        End If
    End Sub

    Private Sub btnItemUp_Click(sender As Object, e As EventArgs) Handles btnItemUp.Click
        If lboxDictionaries.SelectedItem Is Nothing Then Exit Sub
        If lboxDictionaries.Items.Count < 2 Then Exit Sub

        Dim ind = lboxDictionaries.SelectedIndex
        If ind <= 0 Then Exit Sub

        ' Removing and reinserting the item moves it one place up, for example a, b, c with c
        ' selected becomes a, c, b.
        Dim swapItem As String = lboxDictionaries.SelectedItem
        lboxDictionaries.Items.RemoveAt(ind)
        lboxDictionaries.Items.Insert(ind - 1, swapItem)
        ' Reselecting the moved item keeps it highlighted and raises the list box event, which
        ' recalculates which buttons are enabled.
        lboxDictionaries.SelectedIndex = ind - 1
    End Sub

    Private Sub btnItemDown_Click(sender As Object, e As EventArgs) Handles btnItemDown.Click
        If lboxDictionaries.SelectedItem Is Nothing Then Exit Sub
        If lboxDictionaries.Items.Count < 2 Then Exit Sub

        Dim ind = lboxDictionaries.SelectedIndex
        ' The last item cannot move down, which also covers a selected index at the end.
        If ind >= lboxDictionaries.Items.Count - 1 Then Exit Sub

        Dim swapItem As String = lboxDictionaries.SelectedItem
        lboxDictionaries.Items.RemoveAt(ind)
        lboxDictionaries.Items.Insert(ind + 1, swapItem)
        lboxDictionaries.SelectedIndex = ind + 1
    End Sub

    Private Sub btnRemoveOne_Click(sender As Object, e As EventArgs) Handles btnRemoveOne.Click
        If lboxDictionaries.SelectedItem Is Nothing Then Exit Sub

        ' Only the list box changes; the file is written when the user saves or accepts the
        ' dirty-check prompt.
        lboxDictionaries.Items.RemoveAt(lboxDictionaries.SelectedIndex)
    End Sub

    Private Sub btnRemoveAll_Click(sender As Object, e As EventArgs) Handles btnRemoveAll.Click
        lboxDictionaries.Items.Clear()
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Dim fdialog As New OpenFileDialog

        ' 初期フォルダ:
        '   既に選択されている辞書があれば　→ その辞書のフォルダ
        '   ない場合　→ 前回選択したフォルダ
        If lboxDictionaries.Items.Count > 0 Then
            ' The first entry is a full path, so its folder is where the dialog opens.
            fdialog.InitialDirectory = System.IO.Path.GetDirectoryName(lboxDictionaries.Items(0))
        Else
            fdialog.InitialDirectory = Form1.strLastDicPath
        End If

        fdialog.Filter = "csv/tsv/txtファイル|*.csv;*.txt;*tsv"
        fdialog.Title = "使用する辞書ファイルを指定してください(複数選択可)"

        fdialog.Multiselect = True

        ' RestoreDirectory puts the process's current folder back after the dialog closes, and the
        ' folder to reuse is recorded separately in strLastDicPath.
        fdialog.RestoreDirectory = True
        fdialog.CheckFileExists = True
        fdialog.CheckPathExists = True
        If fdialog.ShowDialog() = DialogResult.OK Then
            For Each sfn In fdialog.FileNames
                ' Paths already in the list are skipped by exact string match, so the same file is
                ' never listed twice under an identical path.
                If lboxDictionaries.Items.IndexOf(sfn) = -1 Then
                    lboxDictionaries.Items.Add(sfn)
                    ' The folder of the last newly added file wins, and nothing is recorded if
                    ' every chosen file was already listed.
                    Form1.strLastDicPath = System.IO.Path.GetDirectoryName(sfn)  '  前回選択したフォルダに記録
                End If
            Next
        End If
        fdialog.Dispose()
    End Sub

    Private Sub btnApplyClose_Click(sender As Object, e As EventArgs) Handles btnApplyClose.Click
        '「設定して閉じる」

        Dim rslt As DialogResult

        ' The check is made against the set the list was loaded from, not against the text now
        ' shown in the combo box.
        rslt = dirtyCheckAndSave(prevSelectedDicSet)

        ' Only Cancel stops the close; after a declined or failed save, the dialog still closes if
        ' the checks below pass.
        Select Case rslt
            Case DialogResult.Yes
                ' 「はい」 (保存成功）

            Case DialogResult.No
                ' 「いいえ」 (保存失敗)

            Case DialogResult.Abort
                '「中止」

            Case DialogResult.Retry
                '「再試行」

            Case DialogResult.Ignore
                ' 「無視」

            Case DialogResult.OK
                ' 「OK」（変更なし）

            Case DialogResult.Cancel
                ' 「キャンセル」　なにもせず戻る
                Exit Sub

        End Select

        ' A name and at least one dictionary are both required before the caller receives OK.
        If cbDictionarySet.Text = "" Then

            MsgBox("辞書セットが選択されていません。" & vbNewLine &
                   "[新規] ボタンをクリックして辞書セットを作成してください。",
                   MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "NorreTo")
            Exit Sub
        End If

        If lboxDictionaries.Items.Count = 0 Then
            MsgBox("現在の辞書セットには辞書が 1 つも指定されていません。[参照] ボタンをクリックして辞書を指定してください",
                   MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "NorreTo")
            Exit Sub
        End If

        '  ---- 現在の辞書セット名称を記録 ----
        Form1.curDicSetName = cbDictionarySet.Text

        ' Only the name is handed back through Form1.curDicSetName; the caller reads the
        ' dictionary list from the set file.
        Me.DialogResult = DialogResult.OK  ' 呼び出し側
        Me.Close()
        Me.Dispose()
    End Sub

    Private Function MakeNewName(ByVal baseName As String) As String
        ' 現在あるアイテムと重ならない名称を作る

        Dim curName = ""

        ' Tries baseName(1) to baseName(99) in order and returns the first not in the combo box;
        ' if "X(1)" exists, "X(2)" is returned.
        For i As Integer = 1 To 99
            curName = baseName & "(" & i.ToString & ")"
            If cbDictionarySet.Items.IndexOf(curName) = -1 Then
                Return (curName)
            End If
        Next

        ' When all 99 numbered names are taken, an empty default is returned, and the InputBox
        ' starts blank.
        Return ("")
    End Function

    Private Function InvalidCharInFileName(ByVal name As String) As String
        ' ファイル名として使えない文字が名前の中に含まれていればその文字を返す
        Dim invalidC As String = "\/:*?""<>|"

        ' The characters are tried in the order of invalidC, so the one reported is the earliest
        ' in that order and not the earliest in the name: "a:b/c" reports "/".
        For Each c In invalidC
            If name.Contains(c) = True Then
                Return c
            End If
        Next
        Return ""

    End Function

    Private Function saveDicSetToFile(dsName As String) As Boolean
        ' 辞書セットファイルを書き込む
        Dim dsPath As String = Form1.strDicSetsPath & dsName & Form1.ExtOfDicSet
        Dim dsText As StreamWriter = Nothing
        Dim retCode As Boolean = False

        '-- 辞書一覧を取得してファイルに書き込み ---
        Try
            ' Append is False, so an existing set file is overwritten.
            dsText = New StreamWriter(dsPath, False, encoding:=Encoding.UTF8)
            dsText.Write(Form1.convListToTsv(lboxDictionaries))
            retCode = True
        Catch ex As Exception
            MsgBox("辞書セットファイル " & dsPath & " を保存できませんでした:" & vbNewLine & ex.Message,
                    MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "NorreTo")
            retCode = False
        Finally
            ' The writer is closed in Finally, so the file handle is released whether or not Write
            ' threw.
            If dsText IsNot Nothing Then
                dsText.Close()
            End If
        End Try
        Return (retCode)
    End Function

    Private Sub getDicsFromDicSet(ByVal dsName As String)
        ' dsName で指定した辞書セットの内容を辞書セットウィンドウに表示
        If dsName <> "" Then
            Dim dsData As String
            dsData = Form1.getDicFilesToStr(dsName)

            lboxDictionaries.Items.Clear()

            ' Empty data leaves the list cleared, so a set saved with no dictionaries shows an
            ' empty list.
            If dsData <> "" Then
                ' Each tab-separated field becomes one list entry in the stored order, so the
                ' order set with Up and Down survives a save and reload.
                Dim tsvdata = dsData.Split(vbTab)
                lboxDictionaries.Items.AddRange(tsvdata)
            End If

        End If
    End Sub

    ' 現在のコンボボックスで選ばれている辞書セットのデータをファイルに書き込んでなければ書き込む
    Private Function dirtyCheckAndSave(ByVal strDicSet As String) As DialogResult
        ' 現在のコンボボックスで選ばれている辞書セットの内容が変更されていて、
        '   — 辞書セットファイルが存在しない場合： → ファイルを保存
        '   — 辞書セットファイルと異なる場合：　→ ファイルを上書き保存
        ' 戻り値：
        '      DialogResult.OK:     変更なし、または何もせず戻る（dirtySkipフラグ）
        '  保存が行われた場合：
        '      DialogResult.Yes:   保存成功
        '      DialogResult.No:    保存失敗
        '      DialogResult.Cancel: 何もせず戻る

        If dirtySkip Then
            ' 変更のチェックを抑止する旨の指示がある場合
            Return (DialogResult.OK)
        End If

        ' An empty name means nothing has been loaded, so there is nothing to compare and OK is
        ' returned.
        If strDicSet = "" Then
            Return (DialogResult.OK)
        End If

        If cbDictionarySet.Text = "" Then
            ' 選択されていない場合
            Return (DialogResult.OK)
        End If

        ' A name not among the combo box items has no file to compare with, so the user is only
        ' asked whether to save it as a new set.
        If cbDictionarySet.Items.IndexOf(strDicSet) = -1 Then
            ' 辞書ファイルを新規作成したとき（新規辞書セットコマンド、別名保存コマンド）
            Dim rYN As DialogResult

            rYN = MsgBox("新しい辞書セット 【" & strDicSet & "】 を保存しますか?", MsgBoxStyle.YesNoCancel, "NorreTo")
            If rYN = DialogResult.Yes Then
                If saveDicSetToFile(strDicSet) = True Then
                    Return (DialogResult.Yes)  ' 保存成功
                Else
                    Return (DialogResult.No)
                End If
            ElseIf rYN = DialogResult.No Then
                ' 何もせず戻る
                Return (DialogResult.No)    ' 保存失敗
            Else
                Return (DialogResult.Cancel)   ' キャンセル 
            End If
        End If

        ' Both sides are tab-joined strings, so reordering the paths counts as a change just as
        ' adding or removing one does.
        Dim tDicStr = Form1.convListToTsv(lboxDictionaries)
        If tDicStr <> Form1.getDicFilesToStr(strDicSet) Then
            Dim rYN As DialogResult

            rYN = MsgBox("辞書セットの内容が変更されています。辞書セット 【" & strDicSet & "】 を上書き保存しますか?",
                         MsgBoxStyle.YesNoCancel, "NorreTo")
            If rYN = DialogResult.Yes Then
                If saveDicSetToFile(strDicSet) = True Then
                    Return (DialogResult.Yes)  ' 保存成功
                Else
                    Return (DialogResult.No)
                End If
            ElseIf rYN = DialogResult.No Then
                ' 何もせず戻る
                Return (DialogResult.No)    ' 保存失敗
            Else
                Return (DialogResult.Cancel)   ' キャンセル 
            End If

        End If

        Return DialogResult.OK
    End Function

End Class
