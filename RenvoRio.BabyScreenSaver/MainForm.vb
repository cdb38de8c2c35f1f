' Keeps a form in front while a background Worker reacts to typing and clicks, until a configured
' quit word is typed. On load it reads settings from the executable's config XML and checks the
' licence key through frmOptions, which may show the Expiry window. It then hides the Start button
' through DisableStart and runs Worker.StartThread on its own thread. Each key and mouse press is
' forwarded to Worker.DoKeyPress, while typed keys also fill a rolling buffer that is matched
' against the quit word.
Imports System.Threading
Imports RenvoRio.Windows
Imports System.Xml

Public Class MainForm

  Private strURL As String = "http://www.vendor.example/Products/BSS"
  Private booRunning As Boolean = False
  Private conf_objXML As System.Xml.XmlDocument
  Private conf_strExitString As String = "exit"
  Friend conf_intMaxImageSize As Integer = 200
  ''' <summary>
  ''' Rolling buffer of the last 20 typed characters; it stays empty until booRunning is set after
  ''' the worker starts.
  ''' </summary>
  Private strKeyPresses As String = ""
  Friend _objWorker As Worker
  Private _objWorkerThread As Thread
  Private objDisableStart As DisableStart
  Private _objRandom As New Random
  Private _winExpiry As New Expiry

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    Me.SetStyle(ControlStyles.DoubleBuffer, True)

    AddHandler Me.Load, AddressOf MainForm_Load

  End Sub

  ''' <summary>
  ''' Starts the screen saver: reads the config, nags about a licence key that the check refuses or
  ''' that is temporary, disables the Start button and starts the worker.
  ''' </summary>
  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs)

    ' Config must load first, because the licence check reads LicenseKey through the default
    ' ConfigSetting property.
    LoadConfig()

    Dim strError As String = ""
    Dim dtExpiryDate As Date
    ' A Valid status, or any status without a case here, shows no window; every status goes on to
    ' start the worker.
    Select Case frmOptions.CheckLicenseKey(Me("LicenseKey"), strError, dtExpiryDate)
      Case frmOptions.LicenseKeyStatus.Invalid
        _winExpiry.ShowMessage("This license key is invalid", strURL, True)
        _winExpiry.Show(Me)
      Case frmOptions.LicenseKeyStatus.Expired
        _winExpiry.ShowMessage("This license key has expired on " & dtExpiryDate.ToString, strURL, True)
        _winExpiry.Show(Me)
      Case frmOptions.LicenseKeyStatus.Temporary
        _winExpiry.ShowMessage("This temporary license key expires on " & dtExpiryDate.ToString, strURL, False)
        _winExpiry.Show(Me)
    End Select

    objDisableStart = New DisableStart
    objDisableStart.EnableStartMenuButton(False)
    _objWorker = New Worker(Me)
    _objWorkerThread = New Thread(AddressOf _objWorker.StartThread)
    _objWorkerThread.Start()
    booRunning = True

  End Sub

#Region "Config events and methods"

  Private Sub LoadConfig()

    Me.Update()
    Dim strPath As String = Application.ExecutablePath
    ' Cuts the path at its last separator, so C:\App\x.exe becomes C:\App.
    strPath = Strings.Left(strPath, strPath.LastIndexOf(IO.Path.DirectorySeparatorChar))
    conf_objXML = New Xml.XmlDocument
    conf_objXML.Load(strPath.TrimEnd("\"c) & "\BabyScreenSaver.exe.config")
    ' A blank or missing QuitWord falls back to quit, replacing the field's initial value.
    conf_strExitString = Me.ConfigSetting("QuitWord")
    If Trim(conf_strExitString) = "" Then
      conf_strExitString = "quit"
    End If
    ' A missing or non-numeric value becomes 0 and so 200; a negative number is kept.
    conf_intMaxImageSize = Me.NotNullInt(Me.ConfigSetting("MaxImageSize"))
    If conf_intMaxImageSize = 0 Then
      conf_intMaxImageSize = 200
    End If

  End Sub
  Private Sub SaveConfig()

    Dim strThisPath As String = Application.ExecutablePath()
    Dim strPath As String = Strings.Left(strThisPath, strThisPath.LastIndexOf(IO.Path.DirectorySeparatorChar))
    ' LoadConfig must have run first, or conf_objXML is Nothing.
    conf_objXML.Save(strPath.TrimEnd("\"c) & "\BabyScreenSaver.exe.config")

  End Sub

  ''' <summary>
  ''' Default property, so Me(key) reads a setting. In the getter, a missing key makes
  ''' SelectSingleNode return Nothing, .Value throws, and the Catch returns an empty string. The
  ''' setter has no guard, and its changes stay in memory until SaveConfig.
  ''' </summary>
  Default Friend Property ConfigSetting(ByVal strKey As String) As String
    Get
      Try
        If conf_objXML Is Nothing Then LoadConfig()
        Return conf_objXML.SelectSingleNode("/configuration/appSettings/add[@key='" & strKey & "']/@value").Value
      Catch
        Return ""
      End Try
    End Get
    Set(ByVal Value As String)
      conf_objXML.SelectSingleNode("/configuration/appSettings/add[@key='" & strKey & "']/@value").Value = Value
    End Set
  End Property

#End Region

  Private Sub MainForm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

    If booRunning = True Then

      strKeyPresses = strKeyPresses & e.KeyChar
      ' Once 21 characters are held, Substring(1) drops the oldest, so a quit word longer than 20
      ' characters can never match.
      strKeyPresses = strKeyPresses.Substring(Math.Max(0, strKeyPresses.Length - 20))
      lblKeyPresses.Text = strKeyPresses
      ' The match is case-insensitive and only checks the end of the buffer, so earlier keys don't
      ' block it.
      If (strKeyPresses.ToLower.EndsWith(conf_strExitString.ToLower) = True) Then
        Try
          _objWorker.Instrument1.Dispose()
          Application.Exit()
        Catch eX As Exception
          Try
            Me.Dispose()
            Threading.Thread.CurrentThread.Abort()
          Catch eX2 As System.Exception
          End Try
        Finally
          ' Runs on every exit path, so the Start button is always restored.
          objDisableStart.EnableStartMenuButton(True)
        End Try
      End If

      _objWorker.DoKeyPress(e.KeyChar)

    End If

  End Sub

  Private Sub MainForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

    ' The upper bound of Next is exclusive, so codes 38 to 121 are sent. Clicks skip the quit-word
    ' buffer and the booRunning check.
    _objWorker.DoKeyPress(Chr(_objRandom.Next(38, 122)))

  End Sub

  Friend Function NotNullInt(ByVal str As Object) As Integer

    Try
      ' Nothing, DBNull, blank text and anything CInt rejects all give 0.
      If str Is DBNull.Value OrElse str Is Nothing OrElse Trim(CStr(str)) = "" Then Return 0
      Return CInt(Trim(CStr(str)))
    Catch
      Return 0
    End Try

  End Function

  Friend Function NotNull(ByVal str As Object) As String

    Try
      If str Is DBNull.Value OrElse str Is Nothing OrElse Trim(CStr(str)) = "" Then Return ""
      Return Trim(CStr(str))
    Catch
      Return ""
    End Try

  End Function

  Private Sub MainForm_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus

    If Me._winExpiry.Visible Then Exit Sub ' don't try to activate whilst the error message is showing
    Me.Focus()

  End Sub

  Private Sub MainForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate

    If Me._winExpiry.Visible Then Exit Sub ' don't try to activate whilst the error message is showing
    Activate()

  End Sub

  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

    ' Marks the key as handled, then reactivates the form for 101 rounds of 10 ms, blocking this
    ' thread for about a second.
    If e.KeyCode = Keys.LWin OrElse (e.KeyCode = Keys.Escape AndAlso e.Control) Then
      e.Handled = True

      For i As Integer = 0 To 100
        Threading.Thread.Sleep(10)
        Activate()
        Me.BringToFront()
      Next i

    End If

  End Sub

  ''' <summary>
  ''' XORs each character with the key character at the same position, with the key repeating, and
  ''' writes two hex digits. For example, A (65) with key B (66) gives 3, padded to 03. A non-empty
  ''' input needs a non-empty key, or Mod by zero throws.
  ''' </summary>
  Friend Shared Function Encrypt(ByVal strIn As String, ByVal strKey As String) As String

    Dim i As Integer
    Dim j As Integer

    Const HEX_LENGTH As Integer = 2

    Dim lngLenIn As Integer

    lngLenIn = Len(strIn)

    Dim lngLenKey As Integer

    lngLenKey = Len(strKey)

    Dim intAscKey As Integer
    Dim strHex As String
    Dim strOut As String

    strOut = ""

    'Encrypt each character of the string
    For i = 1 To lngLenIn

      'Find the position of the key to use
      j = ((i - 1) Mod lngLenKey) + 1
      intAscKey = Asc(Mid$(strKey, j, 1))

      strHex = Hex$(Asc(Mid$(strIn, i, 1)) Xor intAscKey)

      'Pad a zero at the front if 1 digit
      strHex = strHex.PadLeft(HEX_LENGTH, "0"c)
      strOut = strOut & strHex

    Next i

    Return strOut

  End Function

  ''' <summary>
  ''' Reverses Encrypt by reading two hex digits at a time and XORing each value with the same
  ''' cycling key. For example, 03 with key B gives 65, which is A.
  ''' </summary>
  Friend Shared Function Decrypt(ByVal strIn As String, ByVal strKey As String) As String
    Dim i As Integer
    Dim j As Integer

    Dim lngLenIn As Integer = CInt(Len(strIn) / 2)
    Dim lngLenKey As Integer = Len(strKey)

    Dim intAscKey As Integer
    Dim strHex As String
    Dim strOut As String = ""

    'Decrypt each character of the string
    For i = 1 To lngLenIn

      'Find the position of the key to use
      j = ((i - 1) Mod lngLenKey) + 1
      intAscKey = Asc(Mid$(strKey, j, 1))

      strHex = "&H" & Mid$(strIn, (i * 2) - 1, 2)
      intAscKey = CInt(Val(strHex)) Xor intAscKey
      strOut = strOut & Chr(intAscKey)

    Next i

    Return strOut

  End Function

  ''' <summary>
  ''' MainForm_Load switches on frmOptions.LicenseKeyStatus, not on this enum.
  ''' </summary>
  Private Enum LicenseKeyStatus
    Valid = 0
    Expired = 1
    Temporary = 2
    Invalid = 3
  End Enum

End Class
