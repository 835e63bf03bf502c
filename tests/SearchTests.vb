Imports NorreTo

Public Class SearchTests
    ''' <summary>
    ''' The entries differ in word order, plurals, connectors and case, which tells the search modes
    ''' apart.
    ''' </summary>
    Private Shared ReadOnly Terms() As String = {
        "data set,データセット", "sets of data,データの集合", "set data,データを設定する",
        "data-set,データ・セット", "Data Set Name,データセット名", "database,データベース"}

    ''' <summary>
    ''' Ordinal order puts upper case first, so "Data Set Name" heads each joined list.
    ''' </summary>
    Private Shared Function Sorted(items As IEnumerable(Of String)) As String
        Return String.Join("|", items.OrderBy(Function(x) x, StringComparer.Ordinal))
    End Function

    Private Shared Sub WithTerms(test As Action(Of Form1))
        Dim data As String = NewDataFolder()
        OnUi(Sub() test(StartWithSet(data, WriteDic(data, "d.csv", Terms))))
    End Sub

    <Fact>
    Sub WordSearchPrintsHeaderHitsAndClosingLine()
        WithTerms(Sub(f)
                      Dim text As String = Search(f, "data set")
                      Assert.Contains("辞書セット: t  (辞書数: 1  項目数: 6", text)
                      Assert.Contains("検索語句: data set", text)
                      Assert.Contains("=== d.csv ===", text)
                      ' A word search needs both words, in any order. Under the default split
                      ' "[^A-Za-z_0-9]+", "data-set" yields "data" and "set". "sets of data" fails
                      ' on "sets", and "database" is one word.
                      Assert.Equal("Data Set Name|data set|data-set|set data", Sorted(Hits(text)))
                      Assert.Contains("データを設定する", text)
                      Assert.Contains("===== (完全検索) 見つかった数: 4", text)
                      ' The term just searched heads the history.
                      Assert.Equal("data set", f.cbEng.Items(0))
                  End Sub)
    End Sub

    <Fact>
    Sub RegexAndCaseOptions()
        WithTerms(Sub(f)
                      f.ckUseRegex.Checked = True
                      ' "^data" ignores case here, so four entries start with it. "set data" and
                      ' "sets of data" do not.
                      Assert.Equal("Data Set Name|data set|data-set|database", Sorted(Hits(Search(f, "^data"))))
                      f.ckExactCase.Checked = True
                      Assert.Equal("data set|data-set|database", Sorted(Hits(Search(f, "^data"))))
                      f.ckUseRegex.Checked = False
                      ' With regex off but exact case on, "Set Data" still matches its words in
                      ' any order. It keeps only the entry written with those capitals.
                      Assert.Equal("Data Set Name", Sorted(Hits(Search(f, "Set Data"))))
                  End Sub)
    End Sub

    <Fact>
    Sub ExactMatchJoinsWordsInOrderAcrossTheConnector()
        WithTerms(Sub(f)
                      f.ckExactMatch.Checked = True
                      ' An exact match wants the words adjacent and in order, joined by the
                      ' connector pattern, so "set data" drops out. "Data Set Name" starts with
                      ' the phrase.
                      Assert.Equal("Data Set Name|data set|data-set", Sorted(Hits(Search(f, "data set"))))
                  End Sub)
    End Sub

    <Fact>
    Sub WordCountFilterKeepsEntriesOfThatLength()
        WithTerms(Sub(f)
                      f.ckSpecifyWordNum.Checked = True
                      f.nudWordNum.Value = 3
                      ' Only the two entries of exactly three words remain.
                      Assert.Equal("Data Set Name|sets of data", Sorted(Hits(Search(f, "data"))))
                      ' After a refused search, a term picked from the history still sets the count.
                      Assert.Equal({"検索語句が指定されていません。"}, Answering(Sub() Search(f, "")))
                      f.cbEng.SelectedIndex = -1
                      ' Passing through -1 makes the re-selection raise the change. The history's
                      ' first term, "data", sets the word count to 1.
                      f.cbEng.SelectedIndex = 0
                      Assert.Equal(1D, f.nudWordNum.Value)
                  End Sub)
    End Sub

    <Fact>
    Sub JapaneseMustOrMustNotMatch()
        WithTerms(Sub(f)
                      Assert.Equal("sets of data", Sorted(Hits(Search(f, "data", "集合"))))
                      f.lblJpnContains.PerformClick()
                      Assert.Equal("含まない", f.lblJpnContains.Text)
                      ' The contains label toggles to 含まない. Every "data" hit whose reading lacks
                      ' 集合 is now shown.
                      Assert.Equal("Data Set Name|data set|data-set|set data", Sorted(Hits(Search(f, "data", "集合"))))
                      f.lblJpnContains.PerformClick()
                      ' With the label toggled back, the Japanese text alone is enough to search.
                      Assert.Equal("database", Sorted(Hits(Search(f, "", "ベース"))))
                  End Sub)
    End Sub

    <Fact>
    Sub MatchRateSortAgainstDictionaryOrder()
        Dim data As String = NewDataFolder()
        OnUi(Sub()
                 Dim f As Form1 = StartWithSet(data, WriteDic(data, "d.csv", "set of data values,a", "data set,b", "set,c"))
                 ' Ranked by match rate, the entries appear in rising word counts of 1, 2 and 4.
                 ' With that ranking off, they follow the file's order.
                 Assert.Equal({"set", "data set", "set of data values"}, Hits(Search(f, "set")))
                 f.bSortMatchRate = False
                 Assert.Equal({"set of data values", "data set", "set"}, Hits(Search(f, "set")))
             End Sub)
    End Sub

    <Fact>
    Sub MaxFoundStopsTheSearchAndStopCancelsIt()
        Dim data As String = NewDataFolder()
        Dim lines = Enumerable.Range(1, 3000).Select(Function(i) "term " & i & ",用語").ToArray()
        OnUi(Sub()
                 Dim f As Form1 = StartWithSet(data, WriteDic(data, "d.csv", lines))
                 f.nudMaxFound.Value = 100
                 Dim text As String = Search(f, "term")
                 ' The search stops at the limit and labels its closing line with the count of
                 ' 100.
                 Assert.Contains("===== (最大検索数に到達) 見つかった数: 100", text)
                 Assert.Equal(100, Hits(text).Length)

                 ' The limit is raised so that only Stop can end the second search.
                 f.nudMaxFound.Value = 1000000
                 ' 中止 pressed while the first hits are printed.
                 Dim printed As Integer = 0
                 AddHandler f.bgWorkerFindTerms.ProgressChanged,
                     Sub()
                         printed += 1
                         If printed = 1 Then f.btnStop.PerformClick()
                     End Sub
                 Search(f, "term")
                 ' At least one hit was printed, but not all 3000, so the cancel took effect
                 ' partway through.
                 Assert.InRange(printed, 1, 2999)
                 Assert.Equal("検索がキャンセルされました", f.lblStatus.Text)
                 Assert.Contains("===== (途中でキャンセルされました)", f.rtBox1.Text)
             End Sub)
    End Sub

    <Fact>
    Sub ClickOnTheHostedButtonSearchesOnce()
        WithTerms(Sub(f)
                      Dim clicks As Integer = 0
                      AddHandler f.btnFind.Click, Sub() clicks += 1
                      f.cbEng.Text = "database"
                      ' btnFind hosts a Button. A click on that Button must raise btnFind.Click
                      ' exactly once, so the search runs a single time.
                      CType(f.btnFind.Control, Button).PerformClick()
                      WaitUntil(Function() Not f.btnStop.Enabled)
                      Assert.Equal(1, clicks)
                      Assert.Equal({"database"}, Hits(f.rtBox1.Text))
                  End Sub)
    End Sub
End Class
