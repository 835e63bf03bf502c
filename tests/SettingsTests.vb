Imports NorreTo

Public Class SettingsTests
    ''' <summary>
    ''' "state-of-the-art set" has five words under the default split. It has two when "-" counts as
    ''' part of a word.
    ''' </summary>
    Private Shared ReadOnly Terms() As String = {"set of data values,a", "state-of-the-art set,b", "set,c"}

    <Fact>
    Sub AppliedSettingsChangeTheSearchAndAreSavedAtClose()
        Dim data As String = NewDataFolder()
        OnUi(Sub()
                 Dim f As Form1 = StartWithSet(data, WriteDic(data, "d.csv", Terms))
                 ' Applied unchanged, the dialog keeps the sort by match rate.
                 WhenShown(Of FormSettings)(Sub(d) d.btnApply.PerformClick(), Sub() f.menuSettings.PerformClick())
                 Assert.Equal({"set", "set of data values", "state-of-the-art set"}, Hits(Search(f, "set")))

                 WhenShown(Of FormSettings)(
                     Sub(d)
                         ' Adding "\-" to the split's excluded characters keeps hyphenated words
                         ' whole.
                         d.tboxWordSplit.Text = "[^A-Za-z_0-9\-]+"
                         d.rbSortDict.Checked = True
                         d.nudOutPause.Value = 20
                         d.btnApply.PerformClick()
                     End Sub,
                     Sub() f.menuSettings.PerformClick())
                 Assert.Equal(2, f.calcWordNum("state-of-the-art set"))
                 ' Sorting by dictionary order returns the file's order.
                 Assert.Equal(Terms.Select(Function(t) t.Split(","c)(0)), Hits(Search(f, "set")))
                 ' Closing writes each applied value to the settings file as a CRLF line.
                 f.Close()
                 Dim ini As String = IO.File.ReadAllText(Path.Combine(data, "NorreTo.ini"))
                 Assert.Contains("WordSplit=[^A-Za-z_0-9\-]+" & vbCrLf, ini)
                 Assert.Contains("SortMatchRate=False" & vbCrLf, ini)
                 Assert.Contains("OutPause=20" & vbCrLf, ini)
             End Sub)
    End Sub

    <Fact>
    Sub BadRegexIsRefusedWithTheDialogLeftOpenAndCancelChangesNothing()
        Dim data As String = NewDataFolder()
        OnUi(Sub()
                 Dim f As Form1 = StartWithSet(data)
                 Dim stillOpen As Boolean
                 Dim shown = Answering(Sub() WhenShown(Of FormSettings)(
                     Sub(d)
                         ' "[ " is not a valid pattern. Apply reports it in one box and leaves the
                         ' dialog open.
                         d.tboxExactConnect.Text = "[ "
                         d.btnApply.PerformClick()
                         stillOpen = d.Visible
                         d.btnDefExactConnect.PerformClick()
                         d.tboxWordSplit.Text = " "
                         ' Cancel discards both the restored default and the new split, so the
                         ' main window keeps its defaults.
                         d.btnCancel.PerformClick()
                     End Sub,
                     Sub() f.menuSettings.PerformClick()))
                 Assert.True(stillOpen)
                 Assert.Single(shown)
                 Assert.StartsWith("[完全一致の単語間の正規表現]", shown(0))
                 Assert.Equal("[^A-Za-z_0-9]+", f.strRegexForWordSplit)
                 Assert.Equal("[\.\-\/\'_ ]+", f.strExactMatchConnect)
             End Sub)
    End Sub
End Class
