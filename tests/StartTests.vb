Public Class StartTests
    <Fact>
    Sub StartRestoresSettingsAndCloseSavesThem()
        Dim data As String = NewDataFolder()
        File.WriteAllText(Path.Combine(data, "NorreTo.ini"),
                          "FindEng=data set" & vbTab & "term" & vbCrLf & "FindJpn=データ" & vbCrLf &
                          "UseRegex=True" & vbCrLf & "WordNum=3" & vbCrLf & "MaxFound=700" & vbCrLf &
                          "JpnContains=含まない" & vbCrLf)
        Dim history As String = "", regexOn As Boolean, wordNum As Decimal, maxFound As Decimal, contains As String = ""
        OnUi(Sub()
                 Dim app = NorreTo.My.MyProject.Application
                 Dim timer As New Timer With {.Interval = 200}
                 AddHandler timer.Tick,
                     Sub()
                         Dim main As NorreTo.Form1 = CType(app.ApplicationContext.MainForm, NorreTo.Form1)
                         If main Is Nothing OrElse Not main.Visible Then Return
                         timer.Stop()
                         history = String.Join("|", main.cbEng.Items.Cast(Of String))
                         regexOn = main.ckUseRegex.Checked
                         wordNum = main.nudWordNum.Value
                         maxFound = main.nudMaxFound.Value
                         contains = main.lblJpnContains.Text
                         main.ckExactCase.Checked = True
                         main.Close()
                     End Sub
                 timer.Start()
                 app.Run(New String() {})
             End Sub)
        Assert.Equal("data set|term", history)
        Assert.True(regexOn)
        Assert.Equal(3D, wordNum)
        Assert.Equal(700D, maxFound)
        Assert.Equal("含まない", contains)
        Assert.True(Directory.Exists(Path.Combine(data, "DicSets")))

        ' The next start reads back what closing wrote, the new tick included.
        OnUi(Sub()
                 Dim main As NorreTo.Form1 = NorreTo.My.MyProject.Forms.Form1
                 main.Show()
                 Assert.True(main.ckExactCase.Checked)
                 Assert.True(main.ckUseRegex.Checked)
                 Assert.Equal("data set|term", String.Join("|", main.cbEng.Items.Cast(Of String)))
                 Assert.Equal("データ", String.Join("|", main.cbJpn.Items.Cast(Of String)))
                 main.Close()
             End Sub)
    End Sub
End Class
