Imports System.Threading

' Settings and the data folder are process-wide, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test body as the program's UI thread runs it, in a fresh data folder.
''' </summary>
Module Ui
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
    ''' Runs body on a new STA thread: the forms' default instances (My.Forms) belong to it.
    ''' </summary>
    Sub OnUi(body As Action)
        Dim err As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    body()
                                Catch ex As Exception
                                    err = ex
                                End Try
                                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                    f.Dispose()
                                Next
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        t.Join()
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
End Module
