''' <summary>
''' The test starts the main form twice to check that settings survive a start and a close. The
''' first start reads a settings file holding tab-separated English history, the regex option, a
''' word count, a maximum hit count and the Japanese contains mode. It builds the main form through
''' the application object, and each control must show its stored value. It then ticks exact case
''' and closes the form, and closing must also create the DicSets folder. The second start uses the
''' default form instance. It must show the new tick beside the earlier values, with the one stored
''' Japanese term as that history.
''' </summary>
Public Class StartTests
    <Fact>
    Sub StartRestoresSettingsAndCloseSavesThem()
        Dim data As String = NewDataFolder()
        File.WriteAllText(Path.Combine(data, "NorreTo.ini"),
                          "FindEng=data set" & vbTab & "term" & vbCrLf & "FindJpn=データ" & vbCrLf &
                          "UseRegex=True" & vbCrLf & "WordNum=3" & vbCrLf & "MaxFound=700" & vbCrLf &
                          "JpnContains=含まない" & vbCrLf)
        OnUi(Sub()
                 ' What My.Application.Run does before its message loop, which Mono ends for good
                 ' on this thread when it returns: the program's MyApplication names the main form.
                 Dim app = NorreTo.My.MyProject.Application
                 Dim base As Type = GetType(ApplicationServices.WindowsFormsApplicationBase)
                 Const hidden = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                 base.GetMethod("OnCreateMainForm", hidden).Invoke(app, Nothing)
                 Dim main As NorreTo.Form1 = CType(base.GetProperty("MainForm", hidden).GetValue(app), NorreTo.Form1)
                 main.Show()
                 Assert.Equal("data set|term", String.Join("|", main.cbEng.Items.Cast(Of String)))
                 Assert.True(main.ckUseRegex.Checked)
                 Assert.Equal(3D, main.nudWordNum.Value)
                 Assert.Equal(700D, main.nudMaxFound.Value)
                 Assert.Equal("含まない", main.lblJpnContains.Text)
                 main.ckExactCase.Checked = True
                 main.Close()
             End Sub)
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
