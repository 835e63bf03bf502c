Imports NorreTo

Public Class PluralTests
    <Fact>
    Sub AutoConversionFindsTheOtherFormButNotForNotConvertWords()
        Dim data As String = NewDataFolder()
        OnUi(Sub()
                 Dim f As Form1 = StartWithSet(data, WriteDic(data, "d.csv",
                     "data set,データセット", "sets of data,データの集合", "news,ニュース", "new,新しい", "boxes,箱", "policy,方針"))
                 ' Once the rules file copied into the data folder has been read, the status line
                 ' carries a two-digit figure after the auto-conversion label.
                 Assert.Matches("単複自動変換: \d\d", f.lblStatus.Text)
                 f.ckPluralAutoConv.Checked = True
                 ' With auto conversion on, "set" and "sets" both reach "data set" and "sets of
                 ' data".
                 Assert.Equal({"data set", "sets of data"}, Hits(Search(f, "set")).OrderBy(Function(x) x))
                 Assert.Equal({"data set", "sets of data"}, Hits(Search(f, "sets")).OrderBy(Function(x) x))
                 Assert.Equal({"boxes"}, Hits(Search(f, "box")))
                 Assert.Equal({"policy"}, Hits(Search(f, "policies")))
                 ' "news" does not also find "new".
                 Assert.Equal({"news"}, Hits(Search(f, "news")))
             End Sub)
    End Sub

    <Fact>
    Sub RulesFileSectionsCommentsAndBadRules()
        Dim file As String = Path.Combine(NewDataFolder(), "Plural.tab")
        ' This rules file exercises several cases. Lines before any header go to the not-convert
        ' list. Lines starting with "*" are comments, and a line without a tab is dropped. The
        ' invalid pattern is reported once and left out. The padded entry is trimmed and
        ' lowercased, the blank line is skipped, and a second Convert section adds to the first.
        IO.File.WriteAllText(file, String.Join(vbCrLf,
            "before", "*** Convert", "* a comment", "^(.+)s$" & vbTab & "$1", "^(bad$" & vbTab & "x", "no tab",
            "*** NotConvert", "  News  ", "", "*** Convert", "^(.+)$" & vbTab & "$1s"))
        Dim info As Form1.PluralConvInfo = Nothing
        Dim shown = Answering(Sub() info = New Form1.PluralConvInfo(file, "t"))
        Assert.Equal({"before", "news"}, info.notConvInfo)
        Assert.Equal({"^(.+)s$", "^(.+)$"}, info.convInfo.Select(Function(c) c.rxFrom.ToString()))
        Assert.Equal(1, shown.Count)
        Assert.Contains("^(bad$", shown(0))
    End Sub
End Class
