Imports System.Text
Imports NorreTo

Public Class DictionaryTests
    ''' <summary>
    ''' Writes a two-entry tab-separated dictionary in code page 932 and returns its path. Code page
    ''' encodings other than the built-in ones can be fetched only after CodePagesEncodingProvider
    ''' is registered. The first line has a third field, which the load test expects to see printed
    ''' in braces after the reading.
    ''' </summary>
    Private Shared Function ShiftJisDic(data As String) As String
        Dim file As String = Path.Combine(data, "sj.tsv")
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        IO.File.WriteAllBytes(file, Encoding.GetEncoding(932).GetBytes("network" & vbTab & "ネットワーク" & vbTab & "通信" & vbCrLf & "node" & vbTab & "節点" & vbCrLf))
        Return file
    End Function

    <Fact>
    Sub SetMadeInTheDialogIsSavedAndLoadedIntoTheMainWindow()
        Dim data As String = NewDataFolder()
        Dim csv As String = WriteDic(data, "d.csv", "data set,データセット", "database,データベース")
        Dim tsv As String = ShiftJisDic(data)
        OnUi(Sub()
                 Dim f As Form1 = StartWithSet(data)
                 IO.File.WriteAllText(Path.Combine(data, "DicSets", "other.dicset"), csv)
                 Dim kept As Integer
                 ' Boxes take the answers in the order they open. The name prompt gets "mine". The
                 ' overwrite prompt raised by switching to "other" gets Cancel. The one raised by
                 ' apply-and-close gets No, so the removal is never written.
                 Dim shown = Answering(
                     Sub() WhenShown(Of FormSelectDictionary)(
                         Sub(d)
                             d.btnNewDicSet.PerformClick()
                             ' What 参照 adds from the file dialog.
                             d.lboxDictionaries.Items.AddRange({tsv, csv})
                             ' Moving the second item (the CSV) up puts it first, which is why the
                             ' saved set lists the CSV before the TSV.
                             d.lboxDictionaries.SelectedIndex = 1
                             d.btnItemUp.PerformClick()
                             d.btnSaveDicSet.PerformClick()
                             ' An unsaved removal stays when the save prompt for another set is cancelled.
                             d.lboxDictionaries.SelectedIndex = 1
                             d.btnRemoveOne.PerformClick()
                             d.cbDictionarySet.SelectedItem = "other"
                             ' The count is taken only if the cancelled prompt left the combo on
                             ' "mine"; -1 records that it switched.
                             kept = If(d.cbDictionarySet.Text = "mine", d.lboxDictionaries.Items.Count, -1)
                             d.btnApplyClose.PerformClick()
                         End Sub,
                         Sub() f.menuDicSelect.PerformClick()),
                     "OK:mine", "Cancel", "No")
                 ' Apply-and-close loads the set in the background, so the test pumps messages
                 ' until Stop is disabled again.
                 WaitUntil(Function() Not f.btnStop.Enabled)
                 Dim changed As String = "辞書セットの内容が変更されています。辞書セット 【mine】 を上書き保存しますか?"
                 Assert.Equal({"作成する辞書セットの名前を指定してください。", changed, changed}, shown)
                 Assert.Equal(1, kept)
                 Assert.Equal(csv & vbTab & tsv, IO.File.ReadAllText(Path.Combine(data, "DicSets", "mine.dicset")))
                 Assert.StartsWith("【mine】 辞書数: 2  項目数: 4", f.lblStatus.Text)
             End Sub)
    End Sub

    <Fact>
    Sub Utf8CsvAndShiftJisTsvLoadWithTheirEntries()
        Dim data As String = NewDataFolder()
        ' Five entries come from two sources. The CSV gives three, because the blank line adds
        ' none and the line with an unclosed quote still counts. The TSV gives two.
        Dim csv As String = WriteDic(data, "d.csv", "data set,データセット,統計", "", """a, ""b"""",c"",エー,x,y,z,extra", "p,q,r,s,t,""u")
        Dim tsv As String = ShiftJisDic(data)
        OnUi(Sub()
                 Dim f As Form1 = StartWithSet(data, csv, tsv)
                 Assert.StartsWith("【t】 辞書数: 2  項目数: 5", f.lblStatus.Text)
                 Dim text As String = Search(f, "network")
                 Assert.Contains("ネットワーク {通信}", text)
                 text = Search(f, "a")
                 ' The quoted first field keeps its comma, and its doubled quotes become one.
                 ' Fields three to five print in braces joined by " | ". CRs are stripped so the
                 ' check holds whether the box uses CRLF or LF.
                 Assert.Contains("a, ""b"",c" & vbLf & "エー {x | y | z}", text.Replace(vbCr, ""))
             End Sub)
    End Sub

    <Fact>
    Sub MissingFileAndEmptySetAreReported()
        Dim data As String = NewDataFolder()
        Dim csv As String = WriteDic(data, "d.csv", "data set,データセット")
        OnUi(Sub()
                 Dim f As Form1 = Nothing
                 ' With no answers given, each box gets its first button. The missing file is
                 ' reported once, and the other file still loads.
                 Dim shown = Answering(Sub() f = StartWithSet(data, csv, Path.Combine(data, "gone.csv")))
                 Assert.Single(shown)
                 Assert.Contains("◇ 辞書ファイル " & Path.Combine(data, "gone.csv") & " が存在しません。", shown(0))
                 Assert.StartsWith("【t】 辞書数: 1  項目数: 1", f.lblStatus.Text)

                 IO.File.WriteAllText(Path.Combine(data, "DicSets", "empty.dicset"), "")
                 shown = Answering(Sub()
                                       ' The wait stays inside the body so that the box raised
                                       ' when loading ends appears while the answering timer still
                                       ' runs.
                                       f.LoadDictionaries("empty")
                                       WaitUntil(Function() Not f.btnStop.Enabled)
                                   End Sub)
                 Assert.Contains("辞書セット 【empty】 の内容が空です。", shown(0))
                 Assert.Equal(0, f.numTermEntry)
             End Sub)
    End Sub

    <Fact>
    Sub StopCancelsLoading()
        Dim data As String = NewDataFolder()
        ' With 5000 lines, loading reports progress before it finishes, which gives the handler a
        ' chance to press Stop.
        Dim csv As String = WriteDic(data, "d.csv", Enumerable.Range(1, 5000).Select(Function(i) "term " & i & ",用語").ToArray())
        OnUi(Sub()
                 Dim f As Form1 = StartWithSet(data)
                 AddHandler f.bgWorkerReadDic.ProgressChanged, Sub() f.btnStop.PerformClick()
                 IO.File.WriteAllText(Path.Combine(data, "DicSets", "big.dicset"), csv)
                 Dim shown = Answering(Sub()
                                           f.LoadDictionaries("big")
                                           WaitUntil(Function() Not f.btnStop.Enabled)
                                       End Sub)
                 Assert.Equal({"辞書の読み込みがキャンセルされました。"}, shown)
                 Assert.Equal("辞書の読み込みが取り消されました", f.lblStatus.Text)
                 Assert.Equal(0, f.numTermEntry)
             End Sub)
    End Sub

    <Fact>
    Sub DelimitedTextRules()
        OnUi(Sub()
                 Dim f As New Form1
                 Dim text As String = """a,b"",""c""""d""" & vbCrLf & "1,2,3,4,5,6" & vbCrLf & "e" & vbTab & """f"""
                 Dim length As Integer
                 ' A quoted field may hold the delimiter and a doubled quote. Every line comes
                 ' back as five fields, padded with empty strings.
                 Assert.Equal({"a,b", "c""d", "", "", ""}, f.ReadOneLineFromDelimitedText(text, 0, length, ","))
                 ' The returned length includes the CRLF, so it lands on the start of the next
                 ' line.
                 Assert.Equal(text.IndexOf("1,2"), length)
                 Dim start As Integer = length
                 ' The sixth field is dropped.
                 Assert.Equal({"1", "2", "3", "4", "5"}, f.ReadOneLineFromDelimitedText(text, start, length, ","))
                 start += length
                 ' The last line has no newline, and its length runs to the end of the text.
                 Assert.Equal({"e", "f", "", "", ""}, f.ReadOneLineFromDelimitedText(text, start, length, vbTab))
                 Assert.Equal(text.Length, start + length)
             End Sub)
    End Sub

    <Fact>
    Sub ShiftJisIsToldFromUtf8AndAscii()
        OnUi(Sub()
                 Dim f As New Form1
                 Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
                 Assert.True(f.IsShiftJis(Encoding.GetEncoding(932).GetBytes("ネットワーク,network")))
                 Assert.False(f.IsShiftJis(Encoding.UTF8.GetBytes("ネットワーク,network")))
                 ' Pure ASCII bytes are also valid code page 932, yet they are not reported as
                 ' Shift_JIS.
                 Assert.False(f.IsShiftJis(Encoding.ASCII.GetBytes("network,net")))
             End Sub)
    End Sub
End Class
