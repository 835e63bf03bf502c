Imports NorreTo

Public Class HelpTests
    <Fact>
    Sub HelpMenuStartsTheViewerWithTheHelpFile()
        Dim data As String = NewDataFolder()
        Dim record As String = Path.Combine(data, "viewer-arg")
        Dim viewer As String = Path.Combine(data, "viewer")
        ' The script writes its first argument to the record file, which tells the test what the
        ' help menu asked the viewer to open.
        IO.File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "printf %s ""$1"" > '" & record & "'" & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & viewer).WaitForExit()
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
        OnUi(Sub()
                 Dim f As Form1 = StartWithSet(data)
                 ' Form1_Load takes the program's folder from the entry program, which here is the test runner.
                 f.strExePath = Path.GetDirectoryName(GetType(Form1).Assembly.Location) & "\"
                 f.menuHelp.PerformClick()
                 ' The viewer runs as its own process, so the test polls until the record has
                 ' content.
                 WaitUntil(Function() IO.File.Exists(record) AndAlso IO.File.ReadAllText(record) <> "")
             End Sub)
        Dim chm As String = IO.File.ReadAllText(record)
        Assert.EndsWith("Help_NorreTo.chm", chm)
        ' A compiled help file begins with the signature "ITSF".
        Assert.Equal("ITSF", IO.File.ReadAllText(chm).Substring(0, 4))
    End Sub
End Class
