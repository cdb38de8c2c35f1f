<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program reads BabyScreenSaver.exe.config beside Application.ExecutablePath, which in a test
''' run is the runner in the output folder; these helpers write and read that file and drive forms.
''' </summary>
Friend Module TestSupport

    Friend ReadOnly ConfigPath As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "BabyScreenSaver.exe.config")

    ''' <summary>Writes the config file: these settings, then each key and value of changes in turn.</summary>
    Friend Sub WriteConfig(ParamArray changes As String())
        Dim settings As New Dictionary(Of String, String) From {
            {"LicenseKey", ""}, {"QuitWord", "quit"}, {"MaxImageSize", "200"}, {"ImageDirectory", ""},
            {"MaxObjects", "10"}, {"MinTextSize", "20"}, {"MaxTextSize", "60"}, {"BackgroundCycleSpeed", "2"}}
        For i As Integer = 0 To changes.Length - 1 Step 2
            settings(changes(i)) = changes(i + 1)
        Next
        Dim config = <configuration><appSettings>
                         <%= From setting In settings Select <add key=<%= setting.Key %> value=<%= setting.Value %>/> %>
                     </appSettings></configuration>
        config.Save(ConfigPath)
    End Sub

    Friend Function ReadSetting(key As String) As String
        Return XDocument.Load(ConfigPath).<configuration>.<appSettings>.<add>.First(Function(add) add.@key = key).@value
    End Function

    ''' <summary>Runs the message loop until the condition holds or the time is up.</summary>
    Friend Function PumpUntil(condition As Func(Of Boolean), Optional milliseconds As Integer = 3000) As Boolean
        Dim watch = Diagnostics.Stopwatch.StartNew()
        Do Until condition() OrElse watch.ElapsedMilliseconds > milliseconds
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    ''' <summary>Raises a control's event through its protected On... method, as the window system would.</summary>
    Friend Sub Raise(control As Control, onMethod As String, e As EventArgs)
        GetType(Control).GetMethod(onMethod, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {e})
    End Sub

    ''' <summary>The letters that key presses and clicks added: every label but the form's own two.</summary>
    Friend Function LetterSprites(form As MainForm) As List(Of Label)
        Return form.Controls.OfType(Of Label).Except({form.lblKeyPresses, form.lblInstrument}).ToList()
    End Function

    Friend Sub Type(form As Form, keys As String)
        For Each key In keys
            Raise(form, "OnKeyPress", New KeyPressEventArgs(key))
        Next
    End Sub

    ''' <summary>Runs the action, closing each message box that it shows; returns their texts.</summary>
    Friend Function CloseMessageBoxes(action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                        texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)))
                        box.Close()
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    Friend Sub OnOwnThread(action As Action)
        Dim failure As Exception = Nothing
        Dim thread As New Threading.Thread(Sub()
                                               Try
                                                   action()
                                               Catch ex As Exception
                                                   failure = ex
                                               End Try
                                           End Sub)
        thread.Start()
        Assert.True(thread.Join(30000), "The thread did not end")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Friend Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

End Module
