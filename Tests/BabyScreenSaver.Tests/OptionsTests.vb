''' <summary>
''' Each test writes a config file, opens frmOptions on it, edits its controls and presses OK, then
''' reads the file back. The form must show the stored QuitWord and MaxObjects, keep txtMaxObjects
''' in step with selMaxObjects, and save MaxTextSize from selMaxFontSize. Leaving txtImageDirectory
''' checks the folder: an existing one is saved, while a missing one brings up "Image directory does
''' not exist" and keeps the old setting, though other edits such as the quit word still reach the
''' file.
''' </summary>
Public Class OptionsTests

    <Fact>
    Public Sub OkWritesTheSettingsBackToTheConfigFile()
        Dim folder = NewFolder()
        WriteConfig("QuitWord", "quit", "MaxObjects", "10")
        Using form As New frmOptions
            form.Show()
            Assert.Equal("quit", form.txtExitWord.Text)
            Assert.Equal("10", form.txtMaxObjects.Text)

            form.txtExitWord.Text = "bye"
            form.selMaxObjects.Value = 25
            Assert.Equal("25", form.txtMaxObjects.Text)
            form.selMaxFontSize.Value = 150
            form.txtImageDirectory.Text = folder
            Raise(form.txtImageDirectory, "OnLeave", EventArgs.Empty)
            form.btnOK.PerformClick()
            Assert.True(form.IsDisposed)
        End Using
        Assert.Equal("bye", ReadSetting("QuitWord"))
        Assert.Equal("25", ReadSetting("MaxObjects"))
        Assert.Equal("150", ReadSetting("MaxTextSize"))
        Assert.Equal(folder, ReadSetting("ImageDirectory"))
    End Sub

    <Fact>
    Public Sub AnImageFolderThatDoesNotExistIsRefusedAndNotSaved()
        Dim folder = NewFolder()
        WriteConfig("ImageDirectory", folder)
        Using form As New frmOptions
            form.Show()
            form.txtExitWord.Text = "bye"
            form.txtImageDirectory.Text = Path.Combine(folder, "missing")
            Dim messages = CloseMessageBoxes(Sub() Raise(form.txtImageDirectory, "OnLeave", EventArgs.Empty))
            Assert.Equal({"Image directory does not exist"}, messages)
            form.btnOK.PerformClick()
        End Using
        Assert.Equal(folder, ReadSetting("ImageDirectory"))
        Assert.Equal("bye", ReadSetting("QuitWord"))
    End Sub

End Class
