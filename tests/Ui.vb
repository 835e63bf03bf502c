Imports System.Threading
Imports NorreTo

' Settings and the data folder are process-wide, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test body as the program's UI thread runs it, in a fresh data folder.
''' </summary>
Module Ui
    Private ReadOnly Work As New Concurrent.BlockingCollection(Of Action)
    Private UiThread As Thread

    ''' <summary>
    ''' A new XDG_CONFIG_HOME, so Form1_Load finds its data folder there. Returns the data folder.
    ''' </summary>
    Function NewDataFolder() As String
        Dim home As String = Path.Combine(Path.GetTempPath(), "norreto-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home)
        Dim data As String = Path.Combine(home, "ValmeZo", "NorreTo")
        Directory.CreateDirectory(data)
        Return data
    End Function

    ''' <summary>
    ''' Runs body on the one STA thread that is the program's UI thread for every test, as Mono
    ''' posts all worker results to one thread. The forms' default instances (My.Forms) belong to
    ''' it; the forms left open are disposed when body ends.
    ''' </summary>
    Sub OnUi(body As Action)
        If UiThread Is Nothing Then
            UiThread = New Thread(Sub()
                                      ' Mono carries every posted worker result through one window, made
                                      ' by the thread that first makes a control, at times the runner's
                                      ' main thread: make it on this thread.
                                      Dim carrier As New Control
                                      carrier.CreateControl()
                                      GetType(WindowsFormsSynchronizationContext).GetField("invoke_control",
                                          Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, carrier)
                                      For Each a As Action In Work.GetConsumingEnumerable()
                                          a()
                                      Next
                                  End Sub) With {.IsBackground = True}
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.Start()
        End If
        Dim err As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        Work.Add(Sub()
                     Try
                         body()
                     Catch ex As Exception
                         err = ex
                     Finally
                         For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                             f.Dispose()
                         Next
                         done.Set()
                     End Try
                 End Sub)
        done.Wait()
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    ''' <summary>
    ''' Pumps messages until cond holds, as the message loop does while a worker runs.
    ''' </summary>
    Sub WaitUntil(cond As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim limit As Date = Now.AddSeconds(seconds)
        While Not cond()
            If Now > limit Then Throw New TimeoutException("condition not met in time")
            Application.DoEvents()
            Thread.Sleep(5)
        End While
    End Sub

    ''' <summary>
    ''' Writes a UTF-8 dictionary file of CRLF lines into the data folder and returns its path.
    ''' </summary>
    Function WriteDic(data As String, name As String, ParamArray lines() As String) As String
        Dim file As String = Path.Combine(data, name)
        IO.File.WriteAllText(file, String.Join(vbCrLf, lines) & vbCrLf)
        Return file
    End Function

    ''' <summary>
    ''' Makes a set "t" of the files the last one used, then shows Form1, which loads it at start.
    ''' With no files, Form1 starts with no set.
    ''' </summary>
    Function StartWithSet(data As String, ParamArray files() As String) As Form1
        Directory.CreateDirectory(Path.Combine(data, "DicSets"))
        If files.Length > 0 Then IO.File.WriteAllText(Path.Combine(data, "DicSets", "t.dicset"), String.Join(vbTab, files))
        If files.Length > 0 Then IO.File.WriteAllText(Path.Combine(data, "NorreTo.ini"), "curDicSetName=t" & vbCrLf)
        ' As the start script does, the program's own Plural.tab goes into the data folder.
        If Not IO.File.Exists(Path.Combine(data, "Plural.tab")) Then IO.File.Copy(Path.Combine(Path.GetDirectoryName(GetType(Form1).Assembly.Location), "Plural.tab"), Path.Combine(data, "Plural.tab"))
        Dim f As Form1 = NorreTo.My.MyProject.Forms.Form1
        f.Show()
        WaitUntil(Function() Not f.btnStop.Enabled)
        Return f
    End Function

    ''' <summary>
    ''' Searches as a press of Enter does, and returns the results text when the search ends.
    ''' </summary>
    Function Search(f As Form1, eng As String, Optional jpn As String = "") As String
        f.cbEng.Text = eng
        f.cbJpn.Text = jpn
        f.btnFind.PerformClick()
        WaitUntil(Function() Not f.btnStop.Enabled)
        Return f.rtBox1.Text
    End Function

    ''' <summary>
    ''' The English line of each printed hit, in printed order.
    ''' </summary>
    Function Hits(text As String) As String()
        Dim lines() As String = text.Replace(vbCr, "").Split(vbLf)
        Return Enumerable.Range(0, lines.Length - 1).Where(Function(i) lines(i).StartsWith("=== ")).
            Select(Function(i) lines(i + 1)).ToArray()
    End Function

    ''' <summary>
    ''' Runs body while tick runs every 50 ms on this thread, inside any modal loop that body opens.
    ''' </summary>
    Private Sub Ticking(tick As Action(Of Windows.Forms.Timer), body As Action)
        Dim timer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub() tick(timer)
        timer.Start()
        Try
            body()
        Finally
            timer.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs body and answers each message or input box that it opens, in order: an answer is the
    ''' button's text ("Yes", "No", "OK", "Cancel"), after ":" the text typed into an input box
    ''' first. Past the answers given, the first button is pressed. Returns the boxes' messages.
    ''' </summary>
    Function Answering(body As Action, ParamArray answers() As String) As List(Of String)
        Dim shown As New List(Of String)
        Ticking(Sub(timer)
                    For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If Not box.Modal OrElse box.GetType().Assembly IsNot GetType(Form).Assembly Then Continue For
                        Dim field = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        shown.Add(If(field IsNot Nothing, CStr(field.GetValue(box)), box.Controls.OfType(Of Label).First().Text))
                        Dim answer() As String = If(shown.Count <= answers.Length, answers(shown.Count - 1), "").Split({":"c}, 2)
                        If answer.Length > 1 Then box.Controls.OfType(Of TextBox).First().Text = answer(1)
                        Dim buttons = box.Controls.OfType(Of Button)
                        Dim pressed As Button = If(buttons.FirstOrDefault(Function(b) b.Text = answer(0)), buttons.First())
                        pressed.PerformClick()
                    Next
                End Sub, body)
        Return shown
    End Function

    ''' <summary>
    ''' Runs body and, once a form of type T shows (ShowDialog blocks body meanwhile), acts on it
    ''' inside its modal loop.
    ''' </summary>
    Sub WhenShown(Of T As Form)(act As Action(Of T), body As Action)
        Ticking(Sub(timer)
                    Dim shownForm As T = Application.OpenForms.OfType(Of T).FirstOrDefault()
                    If shownForm Is Nothing OrElse Not shownForm.Visible Then Return
                    timer.Stop()
                    act(shownForm)
                End Sub, body)
    End Sub
End Module
