''' <summary>
''' Moves images and text across MainForm. Each subclass constructor puts a new PictureBox or Label
''' on the form at a given point and gives it a random velocity. Each Draw call then moves it one
''' step. Once the control has fully left the form's area, Draw hands the object to
''' _objMainForm._objWorker.KillObject. The base Draw does nothing, so a caller can call Draw on any
''' DynamicObject in turn.
''' </summary>
Public Class DynamicObject
    Implements System.IDisposable

#Region " IDisposable Support "
    Protected disposed As Boolean = False
    Protected _objMainForm As MainForm
    Protected _objRandom As System.Random

    Friend Overridable Sub Draw()

    End Sub
    Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' The base holds no resources, so disposing only sets the flag that marks the object as
    ''' disposed.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
            End If
        End If
        Me.disposed = True
    End Sub

#End Region

End Class

Public Class DynamicImage
    Inherits DynamicObject

    Dim dblX, dblY, dblDX, dblDy As Double
    Dim img As Image
    Dim picturebox As PictureBox

    Friend Sub New(ByRef objMainForm As MainForm, ByRef img As Image, ByVal intX As Integer, ByVal intY As Integer)
        _objMainForm = objMainForm
        Me.img = img

        ' Seeding from a new Guid's hash gives objects created in quick succession different
        ' sequences, which a clock-based seed might not.
        _objRandom = New Random(Guid.NewGuid().GetHashCode())
        dblX = intX
        dblY = intY
        ' Next(20, 50) returns 20 to 49, so each speed is 5.0 to 12.25 pixels per Draw. The coin
        ' flips below choose its sign.
        dblDX = _objRandom.Next(20, 50) / 4
        dblDy = _objRandom.Next(20, 50) / 4

        If _objRandom.Next(0, 2) = 0 Then dblDX = dblDX * -1
        If _objRandom.Next(0, 2) = 0 Then dblDy = dblDy * -1

        picturebox = New PictureBox
        _objMainForm.Controls.Add(picturebox)
        picturebox.BringToFront()

        picturebox.Width = img.Width
        picturebox.Height = img.Height
        picturebox.Image = img
        picturebox.Left = CInt(dblX)
        picturebox.Top = CInt(dblY)
    End Sub

    Friend Overrides Sub Draw()
        dblX += dblDX
        dblY += dblDy
        picturebox.Left = CInt(dblX)
        picturebox.Top = CInt(dblY)
        ' The bounds allow for the control's size: a 100-wide image is passed on only when dblX
        ' drops below -100, that is, once its right edge has left the form's left side.
        If dblX > _objMainForm.Width OrElse dblX < (0 - img.Width) OrElse _
        dblY > _objMainForm.Height OrElse dblY < (0 - img.Height) Then _
            _objMainForm._objWorker.KillObject(Me)
    End Sub

End Class

Public Class DynamicText
    Inherits DynamicObject

    Dim dblX, dblY, dblDX, dblDy As Double
    Dim intFontSize As Integer
    Dim label As Label
    Dim aryColours() As Color = {Color.Red, Color.Green, Color.Blue, Color.Yellow, Color.Magenta, Color.Cyan}

    Friend Sub New(ByRef objMainForm As MainForm, ByVal strString As String, ByVal intX As Integer, ByVal intY As Integer)
        Dim intForeColour As Integer
        Dim intColour As Integer

        _objMainForm = objMainForm

        _objRandom = New Random(Guid.NewGuid().GetHashCode())
        dblX = intX
        dblY = intY
        dblDX = _objRandom.Next(20, 50) / 4
        dblDy = _objRandom.Next(20, 50) / 4

        If _objRandom.Next(0, 2) = 0 Then dblDX = dblDX * -1
        If _objRandom.Next(0, 2) = 0 Then dblDy = dblDy * -1

        ' Next never returns its upper bound, so MaxTextSize is chosen only when it equals
        ' MinTextSize. A minimum above the maximum makes Next throw.
        intFontSize = _objRandom.Next(_objMainForm.NotNullInt(_objMainForm("MinTextSize")), _objMainForm.NotNullInt(_objMainForm("MaxTextSize")))
        label = New Label
        label.BringToFront()
        label.Font = New Font(label.Font.FontFamily, intFontSize)
        ' The text is measured with the form's graphics in the chosen font so the label is sized
        ' to fit it.
        Dim objGraphics As Graphics = Graphics.FromHwnd(_objMainForm.Handle)
        Dim sizeF As SizeF = objGraphics.MeasureString(strString, label.Font)
        objGraphics.Dispose()
        label.Width = CInt(sizeF.Width)
        label.Height = CInt(sizeF.Height)
        label.TextAlign = ContentAlignment.MiddleCenter
        label.Text = strString

        intColour = _objRandom.Next(0, aryColours.Length)
        label.ForeColor = aryColours(intColour)
        intForeColour = intColour
        ' Draws again until the background differs from the text colour. With six colours, each
        ' retry succeeds five times in six.
        Do While intColour = intForeColour
            intColour = _objRandom.Next(0, aryColours.Length)
        Loop
        label.BackColor = aryColours(intColour)
        _objMainForm.Controls.Add(label)

        label.Left = CInt(dblX)
        label.Top = CInt(dblY)
    End Sub

    Friend Overrides Sub Draw()
        dblX += dblDX
        dblY += dblDy
        label.Left = CInt(dblX)
        label.Top = CInt(dblY)
        If dblX > _objMainForm.Width OrElse dblX < (0 - label.Width) OrElse _
        dblY > _objMainForm.Height OrElse dblY < (0 - label.Height) Then _
            _objMainForm._objWorker.KillObject(Me)
    End Sub
End Class
