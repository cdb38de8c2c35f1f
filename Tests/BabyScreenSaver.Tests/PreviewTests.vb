''' <summary>
''' Reaches the non-public SetForm of modMain by reflection: handle text "1234" sizes the preview
''' form to 152×112, and text that is no number throws FormatException, which reflection wraps in
''' TargetInvocationException.
''' </summary>
Public Class PreviewTests

    <Fact>
    Public Sub PreviewFillsTheGivenWindowAndRefusesAHandleThatIsNoNumber()
        Dim setForm = GetType(MainForm).Assembly.GetType("RenvoRio.BabyScreenSaver.modMain").GetMethod("SetForm", BindingFlags.Static Or BindingFlags.NonPublic)
        Using preview As New frmPreview
            setForm.Invoke(Nothing, {preview, "1234"})
            Assert.Equal(New Size(152, 112), preview.Size)
            preview.Show()
            Assert.Equal("Baby Screen Saver", preview.lblName.Text)
        End Using
        Dim ex = Assert.Throws(Of TargetInvocationException)(Sub() setForm.Invoke(Nothing, {New frmPreview, "not a handle"}))
        Assert.IsType(Of FormatException)(ex.InnerException)
    End Sub

End Class
