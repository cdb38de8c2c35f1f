' Stand-in for the third-party CarlsMIDITools library, which no registry serves: only the members
' that Worker uses. Instrument builds real MIDI messages, but the MIDI device is not rebuilt: its one
' output device writes each message it receives as a line of hex bytes to standard output.

''' <summary>
''' General MIDI patch numbers, named for the patches that Worker picks.
''' </summary>
Public Enum GMInstruments
    AcousticGrandPiano = 0
    BrightAcousticPiano = 1
    Celesta = 8
    Glockenspiel = 9
    MusicBox = 10
    TubularBells = 14
    Violin = 40
    OrchestralHarp = 46
    StringEnsemble1 = 48
    ChoirAahs = 52
End Enum

Public Class Instrument
    Implements IDisposable

    Private Const STANDARD_OUTPUT_DEVICE As String = "Standard output"

    Public Property Engaged As Boolean
    Public Property FilterAfterTouch As Boolean
    Public Property InputChannel As Integer
    Public Property InputDeviceName As String
    ''' <summary>Seconds between a note's note-on and note-off messages.</summary>
    Public Property NoteDuration As Double
    Public Property OutputChannel As Integer
    Public Property OutputDeviceName As String
    ''' <summary>Semitones added to each played pitch.</summary>
    Public Property Transpose As Integer

    Public Shared Function OutDeviceNames() As String()
        Return New String() {STANDARD_OUTPUT_DEVICE}
    End Function

    Public Sub SetVolume(ByVal bytVolume As Byte)
        Send(&HB0, 7, bytVolume)
    End Sub

    Public Sub ChangePatch(ByVal bytPatch As Byte)
        Send(&HC0, bytPatch)
    End Sub

    Public Sub PlayNote(ByVal bytPitch As Byte, ByVal bytVelocity As Byte)
        Dim bytNote As Byte = CByte(bytPitch + Transpose)
        Send(&H90, bytNote, bytVelocity)
        Threading.Tasks.Task.Delay(TimeSpan.FromSeconds(NoteDuration)).ContinueWith(Sub(t) Send(&H80, bytNote, 0))
    End Sub

    ''' <summary>
    ''' Sends one message on OutputChannel. Throws unless engaged with a known output device.
    ''' </summary>
    Private Sub Send(ByVal intStatus As Integer, ByVal ParamArray bytData As Byte())
        If Not Engaged OrElse Array.IndexOf(OutDeviceNames(), OutputDeviceName) < 0 Then
            Throw New InvalidOperationException("No MIDI output device is engaged")
        End If
        Dim strMessage As String = (intStatus Or (OutputChannel And &HF)).ToString("X2")
        For Each bytValue As Byte In bytData
            strMessage &= " " & bytValue.ToString("X2")
        Next
        Console.WriteLine(strMessage)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Engaged = False
    End Sub

End Class
