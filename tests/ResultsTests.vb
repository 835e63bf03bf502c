Imports NorreTo

Public Class ResultsTests
    Private Shared ReadOnly Terms() As String = {"data set,データセット", "Data Set Name,データセット名", "database,データベース"}

    ''' <summary>
    ''' Each test starts with the results of searching "data" in the main window.
    ''' </summary>
    Private Shared Sub WithResults(test As Action(Of Form1))
        Dim data As String = NewDataFolder()
        OnUi(Sub()
                 Dim f As Form1 = StartWithSet(data, WriteDic(data, "d.csv", Terms))
                 Search(f, "data")
                 test(f)
             End Sub)
    End Sub

    <Fact>
    Sub TextSearchStepsThroughTheMatchesAndKeepsItsHistory()
        WithResults(Sub(f)
                        f.btnTextSearch.PerformClick()
                        Dim s As FormSearchText = NorreTo.My.MyProject.Forms.FormSearchText
                        ' A search with an empty string only shows a message.
                        s.btnSearchDown.PerformClick()
                        Assert.Equal("検索文字列が空です", s.lblMessage.Text)
                        s.cbSearchString.Text = "data set"
                        ' The caret goes to the start so that searching down covers the whole
                        ' results text.
                        f.rtBox1.SelectionStart = 0
                        s.btnSearchDown.PerformClick()
                        ' Matching ignores case by default. "data set" is therefore found twice:
                        ' in "data set" and in "Data Set Name".
                        Assert.Equal("Found: 2", s.lblFoundNum.Text)
                        Assert.Equal("2 個中 1 個目", s.lblMessage.Text)
                        Dim first As Integer = f.rtBox1.SelectionStart
                        Assert.Equal("data set", f.rtBox1.Text.Substring(first, 8))
                        s.btnSearchDown.PerformClick()
                        Assert.Equal("2 個中 2 個目", s.lblMessage.Text)
                        ' A third press past the last match reports the end of the text.
                        s.btnSearchDown.PerformClick()
                        Assert.Equal("末尾まで検索終了", s.lblMessage.Text)
                        ' Searching up from there returns to the first match.
                        s.btnSearchUp.PerformClick()
                        Assert.Equal("2 個中 1 個目", s.lblMessage.Text)
                        ' Closing the main form writes the settings file. That file is read only
                        ' after the test body has finished.
                        s.Close()
                        f.Close()
                    End Sub)
        ' The search dialog's history is stored under SearchText in the settings file inside
        ' XDG_CONFIG_HOME.
        Assert.Contains("SearchText=data set" & vbCrLf, IO.File.ReadAllText(Path.Combine(Environment.GetEnvironmentVariable("XDG_CONFIG_HOME"), "ValmeZo", "NorreTo", "NorreTo.ini")))
    End Sub

    <Fact>
    Sub TextSearchCaseAndRegexOptions()
        WithResults(Sub(f)
                        f.btnTextSearch.PerformClick()
                        Dim s As FormSearchText = NorreTo.My.MyProject.Forms.FormSearchText
                        s.cbSearchString.Text = "Data Set"
                        s.ckCaseExact.Checked = True
                        ' With exact case on, only "Data Set Name" matches.
                        s.btnSearchDown.PerformClick()
                        Assert.Equal("Found: 1", s.lblFoundNum.Text)
                        s.cbSearchString.Text = "データ(セット|ベース)"
                        s.btnSearchDown.PerformClick()
                        ' Without the regex option, the parentheses and "|" are taken literally,
                        ' so nothing matches.
                        Assert.Equal("見つかりません", s.lblMessage.Text)
                        s.ckUseRegex.Checked = True
                        ' The caret is reset so the regex search starts from the top.
                        f.rtBox1.SelectionStart = 0
                        s.btnSearchDown.PerformClick()
                        Assert.Equal("Found: 2", s.lblFoundNum.Text)
                        ' The first regex match becomes the selection in the results box.
                        Assert.Equal("データセット", f.rtBox1.SelectedText)
                    End Sub)
    End Sub

    <Fact>
    Sub ContextMenuSearchesAndCopiesTheSelection()
        WithResults(Sub(f)
                        Dim at As Integer = f.rtBox1.Text.IndexOf("Data Set Name")
                        ' The selection covers exactly the 13 characters of "Data Set Name".
                        f.rtBox1.Select(at, 13)
                        f.ToolStripMenuコピー.PerformClick()
                        Assert.Equal("Data Set Name", Clipboard.GetText())
                        ' The same range is selected again before the re-search, so that the
                        ' re-search takes exactly this text.
                        f.rtBox1.Select(at, 13)
                        f.ToolStripMenu再検索.PerformClick()
                        WaitUntil(Function() Not f.btnStop.Enabled)
                        Assert.Equal("Data Set Name", f.cbEng.Text)
                        ' The re-search puts the selection into the English box and yields that
                        ' entry alone.
                        Assert.Equal({"Data Set Name"}, Hits(f.rtBox1.Text))
                    End Sub)
    End Sub

    <Fact>
    Sub ActivatingTheWindowTakesInTheClipboard()
        WithResults(Sub(f)
                        f.ckGetFromClipboard.Checked = True
                        ' A click on 英語 reaches the radio button, not the check box's caption over it.
                        CType(f.GetChildAtPoint(f.rbGetToEng.Location + New Drawing.Size(4, 8)), RadioButton).PerformClick()
                        ' With capture on, a search puts its text on the clipboard from the program.
                        Search(f, "data")
                        ' Then another program owns the clipboard.
                        Dim other As Process = Process.Start(New ProcessStartInfo("xclip", "-selection clipboard -t UTF8_STRING -quiet") With {
                            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardError = True})
                        Try
                            other.StandardInput.Write("database")
                            other.StandardInput.Close()
                            ' What the window system raises when the window comes to the front.
                            WaitUntil(Function()
                                          ' OnActivated is protected, so it is called through
                                          ' reflection. It is retried until the English box takes
                                          ' the new text or the ten seconds run out.
                                          GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
                                          Return f.cbEng.Text = "database"
                                      End Function, 10)
                        Finally
                            ' The clipboard process may still be running and is killed so it does
                            ' not outlive the test.
                            If Not other.HasExited Then other.Kill()
                        End Try
                        Assert.Equal({"database"}, Hits(Search(f, f.cbEng.Text)))
                    End Sub)
    End Sub
End Class
