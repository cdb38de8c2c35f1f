' Shows a licence-expiry dialog. ShowMessage fills in the message and purchase URL, and when a
' delay is asked for, it keeps OK disabled until a timer elapses five seconds later. Both the
' purchase button and the URL label open the stored URL, so ShowMessage must run first or _strURL
' is still Nothing.
Imports System.Timers

Partial Public Class Expiry

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Dim _strURL As String
    Private WithEvents _objTimer As System.Timers.Timer

    Friend Sub ShowMessage(ByVal strMessage As String, ByVal strURL As String, ByVal boolDelay As Boolean)
        _strURL = strURL
        lblResult.Text = strMessage
        lblURL.Text = "Visit" & vbCrLf & strURL & vbCrLf & "to pruchase a new license"
        ' Without a delay, OK can be used at once and no timer is made.
        btnOK.Enabled = (Not boolDelay)
        If boolDelay Then
            _objTimer = New System.Timers.Timer
            _objTimer.Interval = 5000
            _objTimer.Start()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub btnPurchase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPurchase.Click
        OpenPurchasePage()
    End Sub

    Private Sub lblURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblURL.Click
        OpenPurchasePage()
    End Sub

    ''' <summary>
    ''' Opens the purchase URL in the desktop's browser. Mono does not shell-execute a URL, so there it
    ''' goes to xdg-open.
    ''' </summary>
    Private Sub OpenPurchasePage()
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Diagnostics.Process.Start("xdg-open", _strURL)
        Else
            Diagnostics.Process.Start(_strURL)
        End If
    End Sub

    Private Sub _objTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _objTimer.Elapsed
        btnOK.Enabled = True
        ' Stopping here makes the timer fire only once, so OK stays enabled.
        _objTimer.Stop()
    End Sub
End Class
