Imports System.Text.RegularExpressions

Public Class ScreenSaverTests

    ''' <summary>
    ''' With an empty LicenseKey, one 400×300 photo and one file that is no image, loading must nag,
    ''' scale the photo and get past the bad file.
    ''' </summary>
    <Fact>
    Public Sub StartReadsTheConfigScalesThePhotosNagsAndFadesTheBackground()
        Dim folder = NewFolder()
        Using photo As New Bitmap(400, 300)
            photo.Save(Path.Combine(folder, "photo.jpg"), Imaging.ImageFormat.Jpeg)
        End Using
        File.WriteAllText(Path.Combine(folder, "broken.jpg"), "not a photo")
        WriteConfig("MaxImageSize", "120", "ImageDirectory", folder)
        Using form As New MainForm
            form.Show()
            ' Show raises Load, whose handler runs LoadConfig, so the setting of 120 is already in
            ' place.
            Assert.Equal(120, form.conf_intMaxImageSize)

            form._objWorker.AddImage()
            Dim sprite = form.Controls.OfType(Of PictureBox).Single()
            ' Scaling keeps the aspect ratio with the longer side at MaxImageSize: 400×300 becomes
            ' 120×90.
            Assert.Equal(New Size(120, 90), sprite.Image.Size)
            ' A file that is no photo is skipped, and the MIDI setup still runs.
            Assert.NotNull(form._objWorker.Instrument1)

            ' An empty key is refused: the nag shows over the screen saver, its OK held back.
            Dim expiry = form.OwnedForms.OfType(Of Expiry).Single()
            Assert.True(expiry.Visible)
            Assert.Equal("This license key is invalid", expiry.lblResult.Text)
            Assert.Contains("http://www.vendor.example/Products/BSS", expiry.lblURL.Text)
            Assert.False(expiry.btnOK.Enabled)

            ' The background must move off black within PumpUntil's default three seconds, and
            ' only while the message loop is pumped.
            Assert.True(PumpUntil(Function() form.BackColor <> Color.Black))
        End Using
    End Sub

    <Fact>
    Public Sub KeyPressesShowTheKeysAddDriftingSpritesAndPlayNotes()
        WriteConfig("MaxObjects", "50", "MinTextSize", "20", "MaxTextSize", "60")
        Dim standardOutput = Console.Out
        Dim midi As New StringWriter
        ' Instrument writes each MIDI message as a hex line to standard output; Finally restores
        ' the console even if an assertion fails.
        Console.SetOut(midi)
        Try
            Using form As New MainForm
                form.Show()
                For i As Integer = 1 To 4
                    ' Four runs give 100 key presses without ever spelling quit; the buffer keeps
                    ' the last 20 characters, which are f through y of the last run.
                    Type(form, "abcdefghijklmnopqrstuvwxy")
                Next
                Assert.Equal("fghijklmnopqrstuvwxy", form.lblKeyPresses.Text)

                Dim letters = LetterSprites(form)
                Assert.NotEmpty(letters)
                Assert.All(letters, Sub(letter)
                                        Assert.NotEqual(letter.ForeColor, letter.BackColor)
                                        ' The range stops at 59, one under MaxTextSize, so the
                                        ' largest configured size is never expected.
                                        Assert.InRange(letter.Font.Size, 20, 59)
                                    End Sub)
                Assert.Matches("^\d+ - \w+$", form.lblInstrument.Text)

                ' Every sprite drifts off the form and is dropped.
                Assert.True(PumpUntil(Function() form._objWorker._objects.Count = 0, 20000))

                ' One tick drops every sprite that has left the form.
                Type(form, "abcdefghijklmnopqrstuvwxy")
                ' At width 1 no sprite is inside the form; the timer handler is invoked directly
                ' through reflection, with Nothing for sender and arguments, so no timer wait is
                ' needed.
                form.Width = 1
                GetType(Worker).GetMethod("_objObjectTimer_Elapsed", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form._objWorker, {Nothing, Nothing})
                Assert.Empty(form._objWorker._objects)
            End Using
        Finally
            Console.SetOut(standardOutput)
        End Try
        ' Note on, then note off a second later, on channel 0 at velocity 32.
        Assert.Matches(New Regex("^90 [0-9A-F]{2} 20\r?$", RegexOptions.Multiline), midi.ToString())
        Assert.Matches(New Regex("^80 [0-9A-F]{2} 00\r?$", RegexOptions.Multiline), midi.ToString())
    End Sub

    <Fact>
    Public Sub AClickAddsARandomCharacterButTypesNoKey()
        WriteConfig("MaxObjects", "50")
        Using form As New MainForm
            form.Show()
            For i As Integer = 1 To 20
                Raise(form, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
            Next
            Dim letters = LetterSprites(form)
            Assert.NotEmpty(letters)
            Assert.All(letters, Sub(letter) Assert.InRange(AscW(letter.Text.Single()), 38, 121))
            ' Clicks call DoKeyPress directly and bypass the key-press buffer, so the label stays
            ' empty.
            Assert.Equal("", form.lblKeyPresses.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TheWindowsKeyAndCtrlEscAreSwallowedButNotEscapeAlone()
        WriteConfig()
        Using form As New MainForm
            form.Show()
            ' Keys.Escape Or Keys.Control makes the event's Control property true, which the
            ' Ctrl+Esc check needs; each swallowed key also blocks for about a second in the
            ' re-activation loop.
            Dim windowsKey As New KeyEventArgs(Keys.LWin), ctrlEscape As New KeyEventArgs(Keys.Escape Or Keys.Control), escape As New KeyEventArgs(Keys.Escape)
            For Each e In {windowsKey, ctrlEscape, escape}
                Raise(form, "OnKeyDown", e)
            Next
            Assert.True(windowsKey.Handled)
            Assert.True(ctrlEscape.Handled)
            Assert.False(escape.Handled)
        End Using
    End Sub

    ''' <summary>
    ''' "Bye" matches "xxbyE" because both sides are lowercased; an empty QuitWord falls back to
    ''' "quit", so "xxqui" plus "T" ends it.
    ''' </summary>
    <Theory>
    <InlineData("Bye", "xxby", "E")>
    <InlineData("", "xxqui", "T")>
    Public Sub TypingTheQuitWordInAnyCaseEndsTheScreenSaver(quitWord As String, firstKeys As String, lastKey As String)
        WriteConfig("QuitWord", quitWord)
        ' As in the program, the form runs its own message loop, which the quit word ends.
        OnOwnThread(Sub()
                        Dim form As New MainForm
                        Dim visibleBeforeTheLastKey As Boolean
                        AddHandler form.Shown, Sub()
                                                   Type(form, firstKeys)
                                                   ' Recorded before the last key, so the test proves
                                                   ' the final letter, not an earlier one, ends the
                                                   ' program.
                                                   visibleBeforeTheLastKey = form.Visible
                                                   Type(form, lastKey)
                                               End Sub
                        Application.Run(form)
                        Assert.True(visibleBeforeTheLastKey)
                        Assert.True(form.IsDisposed)
                        ' Dispose on Instrument1 clears Engaged, so this shows the quit path
                        ' disposed the instrument before exiting.
                        Assert.False(form._objWorker.Instrument1.Engaged)
                    End Sub)
    End Sub

    <Fact>
    Public Sub ASecondCopyEndsAtOnceWhileTheFirstRuns()
        WriteConfig()
        Using first = StartProgram("/s")
            Try
                ' The first copy has started once it has disabled the Start button.
                Dim started = Task.Run(Function()
                                           Dim line As String
                                           Do
                                               line = first.StandardError.ReadLine()
                                           Loop Until line Is Nothing OrElse line.StartsWith("EnableWindow(")
                                           Return line
                                       End Function)
                Assert.True(started.Wait(30000))
                ' A trailing ", 0)" is the disabling call that MainForm_Load makes through
                ' EnableStartMenuButton(False).
                Assert.EndsWith(", 0)", started.Result)

                ' The second copy ends before its screen saver starts and touches the Start button.
                Using second = StartProgram("/s")
                    Assert.True(second.WaitForExit(10000))
                    ' No EnableWindow line means the second copy never reached MainForm_Load,
                    ' where the Start button is disabled.
                    Assert.DoesNotContain("EnableWindow(", second.StandardError.ReadToEnd())
                End Using
                Assert.False(first.HasExited)
            Finally
                ' Kill runs even when an assertion fails, since the first copy otherwise keeps
                ' running until its quit word is typed.
                first.Kill()
            End Try
        End Using
    End Sub

    ''' <summary>Starts the built program the way its README does, on the Mono runtime named after it.</summary>
    Private Function StartProgram(arguments As String) As Process
        Dim folder = Path.GetDirectoryName(ConfigPath)
        Dim start As New ProcessStartInfo(Path.Combine(folder, "BabyScreenSaver"), "BabyScreenSaver.exe " & arguments) With {
            .WorkingDirectory = folder, .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True}
        ' MONO_IOMAP=all lets Mono accept the backslash that MainForm puts in the config path and
        ' match file names without regard to case.
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(start)
    End Function

End Class
