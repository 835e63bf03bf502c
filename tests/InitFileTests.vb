Imports NorreTo

Public Class InitFileTests
    <Fact>
    Sub ValuesSplitAtFirstEqualsEmptyGivesDefaultLinesWithoutEqualsIgnored()
        Dim ini As String = Path.Combine(NewDataFolder(), "t.ini")
        ' Lines are parsed by splitting at the first "=". The values "[^=]+=x" and "x=y" therefore
        ' survive whole, an empty value falls back to the default, and a line without "=" is never
        ' read as a key.
        File.WriteAllText(ini, "WordSplit=[^=]+=x" & vbCrLf & "FontName=" & vbCrLf & "no separator" & vbCrLf & "a=1")
        Dim info As New Form1.InitFile(ini, "t")
        Assert.Equal("[^=]+=x", info.getValue("WordSplit", "d"))
        Assert.Equal("メイリオ", info.getValue("FontName", "メイリオ"))
        Assert.Equal("d", info.getValue("no separator", "d"))
        Assert.Equal("1", info.getValue("a", "d"))

        info.setValue("a", "2")
        info.setValue("b", "x=y")
        ' After saving and reopening, changed, added and untouched keys all read back.
        info.SaveToFile()
        Dim again As New Form1.InitFile(ini, "t")
        Assert.Equal("2", again.getValue("a", "d"))
        Assert.Equal("x=y", again.getValue("b", "d"))
        Assert.Equal("[^=]+=x", again.getValue("WordSplit", "d"))
    End Sub
End Class
