' Runs the screen saver's scene: it scales the JPEG images it finds, opens a MIDI instrument, and
' then drives two timers and the key-press handler. The constructor fills the image array and the
' instrument. StartThread then starts a 50 ms object timer, which calls Draw on each DynamicObject
' in the shared list. It also starts a background timer, which eases the form's colour toward a
' random target. DoKeyPress adds text, images or a colour jump to that list and the form, and
' plays a random note. The timers fire on pool threads, so the object list is synchronized and is
' shared with key presses and KillObject.
Imports System.Threading
Imports System.Timers
Imports CarlsMIDITools
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Configuration
Imports RenvoRioFuncs



Public Class Worker
    ''' <summary>
    ''' Uses the default 100 ms interval, since StartThread only sets the interval of the object
    ''' timer.
    ''' </summary>
    Dim WithEvents _objBGTimer As Timers.Timer = New Timers.Timer
    Dim WithEvents _objObjectTimer As Timers.Timer = New Timers.Timer
    Friend WithEvents Instrument1 As Instrument

    ''' <summary>
    ''' Keeps the last chosen patch. A later random pick of 0 in DoKeyPress leaves it unchanged.
    ''' </summary>
    Private bPatchNo As Byte = 1

    ''' <summary>
    ''' Holds the live DynamicImage and DynamicText objects. Its count is checked against
    ''' _intMaxObjects before anything is added.
    ''' </summary>
    Friend _objects As ArrayList
    Private _objMainForm As MainForm
    Private _objRandom As Random
    Private _intBackgroundCycleSpeed As Integer
    Private _strImagePath As String
    Private _intMaxObjects As Integer

    Private _intTargetRed As Integer
    Private _intTargetGreen As Integer
    Private _intTargetBlue As Integer
    Private _dblTargetTransparency As Double


    ''' <summary>
    ''' Stays empty when no usable image is found, and AddImage then does nothing.
    ''' </summary>
    Private _aryImages As Image() = {}

    Friend Sub New(ByRef objMainForm As MainForm)
        'Initialize variables and set up the object queue
        'Load images if any
        Dim strImageFiles As String() = {}
        ' Any exception here ends construction silently, so fields set after the failing step keep
        ' their defaults.
        Try
            _objects = ArrayList.Synchronized(New ArrayList)

            _objMainForm = objMainForm
            _objRandom = New Random

            ' Random.Next excludes its upper bound, so each target channel falls in 0..254.
            _intTargetRed = _objRandom.Next(0, 255)
            _intTargetGreen = _objRandom.Next(0, 255)
            _intTargetBlue = _objRandom.Next(0, 255)

            ' Gives a value from 128/255 to 254/255, about 0.50 to 0.996.
            _dblTargetTransparency = _objRandom.Next(128, 255) / 255

            _intBackgroundCycleSpeed = _objMainForm.NotNullInt(_objMainForm("BackgroundCycleSpeed"))
            ' A missing or zero setting falls back to a step of 2 per tick.
            If _intBackgroundCycleSpeed = 0 Then _intBackgroundCycleSpeed = 2
            _intMaxObjects = _objMainForm.NotNullInt(_objMainForm("MaxObjects"))
            ' A missing or zero setting allows 10 objects at once.
            If _intMaxObjects = 0 Then _intMaxObjects = 10

            _objMainForm.lblKeyPresses.Text = "Scaling images..."
            _objMainForm.lblKeyPresses.Refresh()

            '----------------------------------------------
            'Get all of the images from the image directory

            _strImagePath = _objMainForm("ImageDirectory")
            ' The configured path is tried as given first, then in the else branch relative to the
            ' executable's folder.
            If System.IO.Directory.Exists(_strImagePath) = True Then
                strImageFiles = System.IO.Directory.GetFiles(_strImagePath, "*.jpg")
                If strImageFiles.Length > 0 Then
                    Dim i As Integer
                    Dim objImg As Image
                    ' Sizes the array to one slot per file. Slots for files that fail to load stay
                    ' Nothing until the FindAll filter below.
                    ReDim _aryImages(UBound(strImageFiles))
                    For i = 0 To UBound(strImageFiles)
                        _objMainForm.lblKeyPresses.Text = "Scaling images... " & i + 1 & " of " & UBound(strImageFiles) + 1
                        _objMainForm.lblKeyPresses.Refresh()

                        ' A file that is not a readable image is skipped.
                        Try
                            objImg = System.Drawing.Image.FromFile(strImageFiles(i))

                            _aryImages(i) = ProcessImage(objImg)
                            objImg.Dispose()
                        Catch
                        End Try
                    Next
                End If
            Else
                'try relative to executing app as well
                Dim strRelativePath As String = Application.ExecutablePath
                ' Left keeps everything before the last directory separator. Example: "C:\a\b.scr" becomes
                ' "C:\a".
                strRelativePath = Left(strRelativePath, strRelativePath.LastIndexOf(IO.Path.DirectorySeparatorChar))
                If System.IO.Directory.Exists(IO.Path.Combine(strRelativePath, _strImagePath)) Then

                    strImageFiles = System.IO.Directory.GetFiles(IO.Path.Combine(strRelativePath, _strImagePath), "*.jpg")

                    If strImageFiles.Length > 0 Then
                        Dim i As Integer
                        Dim objImg As Image
                        ReDim _aryImages(UBound(strImageFiles))
                        For i = 0 To UBound(strImageFiles)
                            _objMainForm.lblKeyPresses.Text = "Scaling images... " & i + 1 & " of " & UBound(strImageFiles) + 1
                            _objMainForm.lblKeyPresses.Refresh()

                            Try
                                objImg = System.Drawing.Image.FromFile(strImageFiles(i))
                                _aryImages(i) = ProcessImage(objImg)
                                objImg.Dispose()
                            Catch
                            End Try
                        Next
                    End If
                End If
            End If
            ' Drops the empty slots, so AddImage's random index always lands on a loaded image.
            ' Example: 5 files with 1 unreadable leaves 4.
            _aryImages = Array.FindAll(_aryImages, Function(objImage) objImage IsNot Nothing)

            _objMainForm.lblKeyPresses.Text = ""
            _objMainForm.lblKeyPresses.Refresh()

            'MIDI stuff
            Try
                ' The first block resets every setting. The second opens the first output device,
                ' so with no device the index throws, is caught, and the instrument stays
                ' unengaged.
                Instrument1 = New Instrument
                With Instrument1
                    .Engaged = False

                    .FilterAfterTouch = True
                    .InputChannel = 0
                    .InputDeviceName = ""
                    .NoteDuration = 0
                    .OutputChannel = 0
                    .OutputDeviceName = ""
                    .Transpose = 0
                End With

                With Instrument1
                    .OutputDeviceName = Instrument.OutDeviceNames()(0)
                    .OutputChannel = 0
                    .Engaged = True
                    .SetVolume(127)
                    .ChangePatch(46)
                    .NoteDuration = 1
                End With
            Catch ex As Exception

            End Try

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Must be called after construction, because both timers are created stopped.
    ''' </summary>
    Friend Sub StartThread()
        _objObjectTimer.Interval = 50
        _objObjectTimer.Start()
        _objBGTimer.Start()
    End Sub

    ''' <summary>
    ''' Each tick moves every colour channel one step of _intBackgroundCycleSpeed toward its target.
    ''' A channel snaps to the target when it is within one step, so it never overshoots and stays
    ''' in 0..255. Example with step 2: R=100 and target 103 goes to 102, then snaps to 103.
    ''' </summary>
    Private Sub _objBGTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _objBGTimer.Elapsed
        Dim dblOpacity As Double
        Dim intBlue, intGreen, intRed As Integer
        If _objMainForm.BackColor.R > _intTargetRed Then
            intRed = _objMainForm.BackColor.R - _intBackgroundCycleSpeed
        Else
            intRed = _objMainForm.BackColor.R + _intBackgroundCycleSpeed
        End If
        If _objMainForm.BackColor.G > _intTargetGreen Then
            intGreen = _objMainForm.BackColor.G - _intBackgroundCycleSpeed
        Else
            intGreen = _objMainForm.BackColor.G + _intBackgroundCycleSpeed
        End If
        If _objMainForm.BackColor.B > _intTargetBlue Then
            intBlue = _objMainForm.BackColor.B - _intBackgroundCycleSpeed
        Else
            intBlue = _objMainForm.BackColor.B + _intBackgroundCycleSpeed
        End If

        If _objMainForm.Opacity > _dblTargetTransparency Then
            dblOpacity = _objMainForm.Opacity - _intBackgroundCycleSpeed / 255
        Else
            dblOpacity = _objMainForm.Opacity + _intBackgroundCycleSpeed / 255
        End If

        If Math.Abs(_intTargetRed - _objMainForm.BackColor.R) < _intBackgroundCycleSpeed + 1 Then intRed = _intTargetRed
        If Math.Abs(_intTargetGreen - _objMainForm.BackColor.G) < _intBackgroundCycleSpeed + 1 Then intGreen = _intTargetGreen
        If Math.Abs(_intTargetBlue - _objMainForm.BackColor.B) < _intBackgroundCycleSpeed + 1 Then intBlue = _intTargetBlue

        _objMainForm.BackColor = Color.FromArgb(255, intRed, intGreen, intBlue)

        ' Only the three colour channels decide when the target is reached. The timer then stops
        ' and new targets are drawn.
        If intRed = _intTargetRed And intGreen = _intTargetGreen And intBlue = _intTargetBlue Then
            _objBGTimer.Stop()
            _intTargetRed = _objRandom.Next(0, 255)
            _intTargetGreen = _objRandom.Next(0, 255)
            _intTargetBlue = _objRandom.Next(0, 255)
            _dblTargetTransparency = _objRandom.Next(128, 255) / 255
        End If
    End Sub

    Private Sub _objObjectTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _objObjectTimer.Elapsed
        Dim obj As DynamicObject
        ' A failing Draw is swallowed so the remaining objects still get their turn this tick. The
        ' loop walks a copy, since Draw may remove its object from the list.
        For Each obj In _objects.ToArray()
            Try
                obj.Draw()
            Catch
            End Try
        Next
    End Sub

    ''' <summary>
    ''' intPlay is 0..4, so about one press in five adds nothing. Even a background change is
    ''' blocked once the object limit is reached.
    ''' </summary>
    Friend Sub DoKeyPress(ByVal chrChar As Char)
        Dim intPlay, intPitch As Integer
        Try
            intPlay = _objRandom.Next(0, 5)
            If _objects.Count < _intMaxObjects Then
                Select Case intPlay
                    Case 0 'change background
                        ChangeBackground()
                    Case 1 'add an image
                        AddImage()
                    Case 2, 3 'add some text
                        AddText(chrChar)
                End Select
            End If

        Catch
        End Try

        ' About three presses in five play a note.
        If _objRandom.Next(0, 5) < 3 Then

            ' The pitch is 50–74. The clamps keep CByte from overflowing if the
            ' range is widened; with this range they never fire.
            intPitch = _objRandom.Next(50, 75)
            If intPitch > 255 Then intPitch = 255
            If intPitch < 0 Then intPitch = 0

            Dim byPitch As Byte = CByte(intPitch)

            Try
                Instrument1.PlayNote(byPitch, 32)
            Catch ex As Exception
            End Try

            Try
                ' Only pitches 50..54 (5 of the 25 values) can change the patch. A random 0
                ' re-sends the current patch and relabels it.
                If intPitch < 55 Then
                    Select Case _objRandom.Next(0, 10)
                        Case 1
                            bPatchNo = 1
                        Case 2
                            bPatchNo = 9
                        Case 3
                            bPatchNo = 10
                        Case 4
                            bPatchNo = 14
                        Case 5
                            bPatchNo = 40
                        Case 6
                            bPatchNo = 8
                        Case 7
                            bPatchNo = 0
                        Case 8
                            bPatchNo = 52
                        Case 9
                            bPatchNo = 48

                    End Select

                    Instrument1.ChangePatch(bPatchNo)
                    _objMainForm.lblInstrument.Text = bPatchNo & " - " & System.Enum.GetName(GetType(GMInstruments), bPatchNo)
                End If

            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets the colour at once and makes it the target. If the background timer is running, its
    ''' next tick finds every channel already on target, stops itself and draws new targets.
    ''' </summary>
    Private Sub ChangeBackground()
        Try

            _intTargetRed = _objRandom.Next(0, 255)
            _intTargetGreen = _objRandom.Next(0, 255)
            _intTargetBlue = _objRandom.Next(0, 255)
            _objMainForm.BackColor = Color.FromArgb(255, _intTargetRed, _intTargetGreen, _intTargetBlue)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Places the image in the middle half of the form. Example: width 1024 gives x from 256 to
    ''' 767, since the upper bound is excluded.
    ''' </summary>
    Friend Sub AddImage()
        'Add an image to the scene
        Dim image As DynamicImage
        Dim intPicChoice, intX, intY As Integer
        If _aryImages.Length > 0 Then
            intPicChoice = _objRandom.Next(0, _aryImages.Length)

            intX = _objRandom.Next(_objMainForm.Width / 4, _objMainForm.Width / 4 * 3)
            intY = _objRandom.Next(_objMainForm.Height / 4, _objMainForm.Height / 4 * 3)
            image = New DynamicImage(_objMainForm, _aryImages(intPicChoice), intX, intY)
            _objects.Add(image)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same middle-half placement as AddImage and adds no check of its own against the
    ''' object limit.
    ''' </summary>
    Private Sub AddText(ByVal chrChar As Char)
        Dim objDText As DynamicText
        Dim intX, intY As Integer
        intX = _objRandom.Next(_objMainForm.Width / 4, _objMainForm.Width / 4 * 3)
        intY = _objRandom.Next(_objMainForm.Height / 4, _objMainForm.Height / 4 * 3)
        objDText = New DynamicText(_objMainForm, chrChar, intX, intY)
        _objects.Add(objDText)
    End Sub

    ''' <summary>
    ''' Removes the object before disposing it, so a running object-timer tick works on its own
    ''' copy. The ByRef parameter clears the caller's variable.
    ''' </summary>
    Friend Sub KillObject(ByRef obj As DynamicObject)
        'Kill a finished object to free resources
        _objects.Remove(obj)
        obj.Dispose()
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Keeps the aspect ratio and fits the longer side to conf_intMaxImageSize. Smaller images are
    ''' scaled up too. Example with a max of 400: 200x100 becomes 400x200. The division gives a
    ''' Double that is rounded on assignment to Integer.
    ''' </summary>
    Private Function ProcessImage(ByRef img As Image) As Image
        'resize images to improve performance
        Dim intWidth, intHeight, intMaxWidth, intMaxHeight As Integer

        intWidth = img.Width
        intHeight = img.Height

        'figure out which dimension is greater proportionately, 
        'and set both max values accordingly 
        ' Square images take the Else branch. Example: 1600x1200 with a max of 400 gives 400x300,
        ' since 1200*400/1600 = 300.
        If intWidth > intHeight Then
            intMaxWidth = _objMainForm.conf_intMaxImageSize
            intMaxHeight = intHeight * intMaxWidth / intWidth
        Else
            intMaxHeight = _objMainForm.conf_intMaxImageSize
            intMaxWidth = intWidth * intMaxHeight / intHeight
        End If

        Return Me.resampleImage(img, intMaxWidth, intMaxHeight, False)
    End Function

    ''' <summary>
    ''' Draws the watermark only when the caller asks for it and the AddWatermark setting is exactly
    ''' "true". ProcessImage passes False, so images scaled here get no watermark. The returned
    ''' bitmap belongs to the caller.
    ''' </summary>
    Private Function resampleImage(ByVal origImage As Image, ByVal newX As Integer, ByVal newY As Integer, ByVal boolWatermark As Boolean) As Image
        If boolWatermark AndAlso ConfigurationSettings.AppSettings("AddWatermark") = "true" Then boolWatermark = True Else boolWatermark = False

        Dim objGraphic As Graphics
        Dim objBitmap As Bitmap
        Dim strWatermarkText = ConfigurationSettings.AppSettings("WatermarkText")

        'Creating the new bitmap and associated graphics object 
        objBitmap = New Bitmap(newX, newY)
        objGraphic = Graphics.FromImage(objBitmap)

        ' Setting the resize quality 
        objGraphic.InterpolationMode = InterpolationMode.Default
        objGraphic.CompositingQuality = CompositingQuality.Default

        ' Draw the given image onto the canvas. We're drawing the image 
        ' back at 0,0 but at the new size, overlaying the existing image 
        objGraphic.DrawImage(origImage, 0, 0, newX, newY)

        ' Draw a watermark across the given image.  
        If boolWatermark Then
            Dim objDrawWhite As New SolidBrush(Color.FromArgb(128, 255, 255, 255))
            Dim objDrawBlack As New SolidBrush(Color.FromArgb(128, 0, 0, 0))

            Dim objPen1 As New Pen(objDrawWhite, 2)
            Dim objPen2 As New Pen(objDrawBlack, 2)
            ' Draws two crossing diagonals from corner to corner.
            objGraphic.DrawLine(objPen1, 0, 0, newX, newY)
            objGraphic.DrawLine(objPen1, newX, 0, 0, newY)
            objPen1.Dispose()
            objPen2.Dispose()

            If strWatermarkText <> "" Then
                Dim objfont As New Font(FontFamily.GenericSansSerif, CInt(ConfigurationSettings.AppSettings("WatermarkTextSize")), FontStyle.Regular)
                Dim objStringFormat As New StringFormat
                objStringFormat.Alignment = StringAlignment.Center
                ' The black copy, offset by 2 pixels, is drawn first, so the white text sits on
                ' top of it as a shadow. The band starts just below the vertical middle, at 1.05
                ' times half the height.
                objGraphic.DrawString("© " & Now.Year & " " & strWatermarkText, objfont, objDrawBlack, New RectangleF(2, newY / 2 * 1.05 + 2, newX, 40), objStringFormat)
                objGraphic.DrawString("© " & Now.Year & " " & strWatermarkText, objfont, objDrawWhite, New RectangleF(0, newY / 2 * 1.05, newX, 40), objStringFormat)
                objfont.Dispose()
                objStringFormat.Dispose()
            End If
            objDrawWhite.Dispose()
            objDrawBlack.Dispose()
        End If


        objGraphic.Dispose()

        'Return the finished image 
        Return objBitmap
    End Function

    ''' <summary>
    ''' Releases the MIDI instrument when the worker is collected. Instrument1 is Nothing when it
    ''' could not be created.
    ''' </summary>
    Protected Overrides Sub Finalize()
        MyBase.Finalize()

        If Instrument1 IsNot Nothing Then Instrument1.Dispose()
    End Sub
End Class
