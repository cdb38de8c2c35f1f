Option Explicit On

Imports System.Windows.Forms
Imports System.Configuration
Imports RenvoRio.MIDIWorks.modFuncs

Module modMain
    Sub Main(ByVal args As String())
        Dim objMainForm As New MainForm
        Dim objOptionsForm As New frmOptions
        Dim objPreviewForm As New frmPreview

        Dim clArgs As String()

        Try
            'find out if another instance of this proc is already running
            'if so, don't let this one run.
            'No need to allow multiple instances under any circumstances.
            If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).GetLength(0) > 1 Then Exit Sub

            ' Element 0 is the executable path, so a length of 1 means no arguments.
            clArgs = Environment.GetCommandLineArgs

            'Standard Windows Screensavers are called with:
            '/s to run the screen saver.
            '/p [HWND] to preview the screen saver in the little monitor of the Screen Properties dialog.
            '/c to show a Configuration dialog.


            Select Case clArgs.GetLength(0)
                Case 0, 1
                    'no command line args
                    Application.Run(objMainForm)
                Case Else
                    ' Only the first two characters are compared after lowercasing, so "/S" or
                    ' "/c:123" still match.
                    Select Case (Mid(clArgs(1).ToLower, 1, 2))
                        Case "/p" 'Preview
                            ' The preview window handle is expected as the third element; without
                            ' it the full form runs.
                            If clArgs.GetLength(0) > 2 Then
                                SetForm(objPreviewForm, clArgs(2))
                                Application.Run(objPreviewForm)
                            Else
                                Application.Run(objMainForm)
                            End If
                        Case "/c" 'Configuration dialog
                            Application.Run(objOptionsForm)
                        Case "/s" 'Screensaver
                            Application.Run(objMainForm)
                        Case Else
                            Application.Run(objMainForm)
                    End Select


            End Select

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Error Loading Screen Saver", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub SetForm(ByRef frm As Form, ByRef arg As String)
        Dim intPHandle As Integer
        Dim lngStyle As Integer
        Dim rectn As clsWinAPI.RECT

        ' A non-numeric handle throws here and ends in the message box in Main.
        intPHandle = Integer.Parse(arg)

        rectn = New clsWinAPI.RECT

        clsWinAPI.GetClientRect(intPHandle, rectn)

        With frm
            .WindowState = FormWindowState.Normal
            .FormBorderStyle = FormBorderStyle.None
            ' GetClientRect reports left and top as 0, so right and bottom are the width and
            ' height.
            .Width = rectn.right
            .Height = rectn.bottom
        End With

        lngStyle = clsWinAPI.GetWindowLong(frm.Handle.ToInt32(), -16)
        ' -16 is GWL_STYLE and &H40000000 is WS_CHILD, so the form becomes a child window of the
        ' preview.
        lngStyle = lngStyle Or &H40000000
        clsWinAPI.SetWindowLong(frm.Handle.ToInt32(), -16, lngStyle)
        clsWinAPI.SetParent(frm.Handle.ToInt32(), intPHandle)
        ' -8 is GWL_HWNDPARENT.
        clsWinAPI.SetWindowLong(frm.Handle.ToInt32, -8, intPHandle)

        ' 84 = SWP_NOZORDER (4) + SWP_NOACTIVATE (16) + SWP_SHOWWINDOW (64).
        clsWinAPI.SetWindowPos(frm.Handle.ToInt32, 0, rectn.left, 0, rectn.right, rectn.bottom, 84)
    End Sub


End Module
