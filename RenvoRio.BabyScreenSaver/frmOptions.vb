' Edits the screen saver's settings, which are kept as appSettings entries in the XML config file
' beside the executable. On load the file is read once into an XmlDocument. Each value is then
' pushed into a text box or a TrackBar, and each bar's paired text box mirrors it, after which the
' licence key and image folder are checked. The TrackBar and text box handlers feed each other,
' clamping typed numbers to the bar's range. OK writes the values back through the default
' ConfigSetting property and saves the whole document, storing the key and folder only when their
' last check passed.
Imports System.Xml
Imports System.Xml.XPath


Public Class frmOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loaded by LoadConfig when the form loads and reused by ConfigSetting and SaveConfig, so
    ''' edits made through the setter reach disk only when SaveConfig runs.
    ''' </summary>
    Private conf_objXML As XmlDocument
    ''' <summary>
    ''' Set by the Leave checks; btnOK_Click saves the key or folder only while its flag is True.
    ''' Both start False, so a value that was never checked is not written.
    ''' </summary>
    Private boolLicenseKeyValid As Boolean = False
    Private boolImageDirectoryValid As Boolean = False
    ''' <summary>
    ''' Text as it was when the box gained focus; the Leave handlers recheck only when the current
    ''' text differs from it.
    ''' </summary>
    Private _strLicenseKey As String
    Private _strImageDirectory As String

    ''' <summary>
    ''' txtLicenseKey_Leave treats Temporary like Valid; Expired and Invalid each show a message and
    ''' clear the flag.
    ''' </summary>
    Friend Enum LicenseKeyStatus
        Valid = 0
        Expired = 1
        Temporary = 2
        Invalid = 3
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Form Events "

    Private Sub frmOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadConfig()

        txtLicenseKey.Text = Me.ConfigSetting("LicenseKey")
        txtExitWord.Text = Me.ConfigSetting("QuitWord")
        ' Each stored value is clamped into its TrackBar range (image 10-500, objects 0-50, fonts
        ' 10-300), because setting Value outside that range throws. A missing setting reads as 0.
        selMaxImageSize.Value = Math.Max(Math.Min(NotNullInt(Me.ConfigSetting("MaxImageSize")), selMaxImageSize.Maximum), selMaxImageSize.Minimum)
        ' When the clamped value equals the bar's current value, ValueChanged does not fire, so
        ' this line fills the box in that case.
        txtMaxImageSize.Text = selMaxImageSize.Value
        txtImageDirectory.Text = Me.ConfigSetting("ImageDirectory")
        selMaxObjects.Value = Math.Max(Math.Min(NotNullInt(Me.ConfigSetting("MaxObjects")), selMaxObjects.Maximum), selMaxObjects.Minimum)
        txtMaxObjects.Text = selMaxObjects.Value
        selMinFontSize.Value = Math.Max(Math.Min(NotNullInt(Me.ConfigSetting("MinTextSize")), selMinFontSize.Maximum), selMinFontSize.Minimum)
        txtMinFontSize.Text = selMinFontSize.Value
        selMaxFontSize.Value = Math.Max(Math.Min(NotNullInt(Me.ConfigSetting("MaxTextSize")), selMaxFontSize.Maximum), selMaxFontSize.Minimum)
        txtMaxFontSize.Text = selMaxFontSize.Value

        ' The remembered values start as Nothing, so a stored non-empty key and folder are checked
        ' once here. Empty ones compare equal to Nothing in Visual Basic and leave their flags
        ' False.
        txtLicenseKey_Leave(sender, e)
        txtImageDirectory_Leave(sender, e)
    End Sub

#Region " TrackBar Events "

    Private Sub selMaxImageSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles selMaxImageSize.ValueChanged
        ' Setting Text fires txtMaxImageSize_TextChanged, which writes the same number back to
        ' Value; since the value is unchanged, ValueChanged does not fire again and the pair
        ' stops.
        txtMaxImageSize.Text = selMaxImageSize.Value
    End Sub

    Private Sub selMaxObjects_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles selMaxObjects.ValueChanged
        txtMaxObjects.Text = selMaxObjects.Value
    End Sub

    Private Sub selMinFontSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles selMinFontSize.ValueChanged
        txtMinFontSize.Text = selMinFontSize.Value
    End Sub

    Private Sub selMaxFontSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles selMaxFontSize.ValueChanged
        txtMaxFontSize.Text = selMaxFontSize.Value
    End Sub

#End Region

#Region " Textbox Events "

    Private Sub txtMaxImageSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxImageSize.TextChanged
        Try
            ' CInt throws for blank or non-numeric text, and the empty Catch leaves the bar as it
            ' was while the user types. For example, typing 600 clamps to 500; if the bar was not
            ' already at 500, it moves there and its ValueChanged rewrites the box to 500.
            Dim intNewValue As Integer = Math.Max(Math.Min(CInt(txtMaxImageSize.Text), selMaxImageSize.Maximum), selMaxImageSize.Minimum)
            selMaxImageSize.Value = intNewValue
        Catch
        End Try
    End Sub

    Private Sub txtMaxObjects_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxObjects.TextChanged
        Try
            ' Same typed-number clamping as txtMaxImageSize_TextChanged, against this bar's own
            ' range.
            Dim intNewValue As Integer = Math.Max(Math.Min(CInt(txtMaxObjects.Text), selMaxObjects.Maximum), selMaxObjects.Minimum)
            selMaxObjects.Value = intNewValue
        Catch
        End Try
    End Sub

    Private Sub txtMinFontSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinFontSize.TextChanged
        Try
            Dim intNewValue As Integer = Math.Max(Math.Min(CInt(txtMinFontSize.Text), selMinFontSize.Maximum), selMinFontSize.Minimum)
            selMinFontSize.Value = intNewValue
        Catch
        End Try
    End Sub

    Private Sub txtMaxFontSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxFontSize.TextChanged
        Try
            Dim intNewValue As Integer = Math.Max(Math.Min(CInt(txtMaxFontSize.Text), selMaxFontSize.Maximum), selMaxFontSize.Minimum)
            selMaxFontSize.Value = intNewValue
        Catch
        End Try
    End Sub

    Private Sub txtImageDirectory_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImageDirectory.Enter
        _strImageDirectory = txtImageDirectory.Text
    End Sub

    Private Sub txtLicenseKey_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLicenseKey.Enter
        _strLicenseKey = txtLicenseKey.Text
    End Sub

    Private Sub txtLicenseKey_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLicenseKey.Leave
        ' Unchanged text keeps the earlier result, so leaving the box again without editing shows
        ' no repeated message.
        If txtLicenseKey.Text <> _strLicenseKey Then
            Dim intReturn As LicenseKeyStatus
            Dim dtExpiryDate As Date
            Dim strError As String

            strError = ""
            ' strError is filled by the check but not shown; only the expiry date is used, for the
            ' Expired message.
            intReturn = Me.CheckLicenseKey(txtLicenseKey.Text, strError, dtExpiryDate)
            Select Case intReturn
                Case LicenseKeyStatus.Expired
                    boolLicenseKeyValid = False
                    MsgBox("This license key has expired on " & dtExpiryDate.ToString)
                Case LicenseKeyStatus.Invalid
                    boolLicenseKeyValid = False
                    MsgBox("This license key is invalid")
                Case LicenseKeyStatus.Temporary, LicenseKeyStatus.Valid
                    boolLicenseKeyValid = True
            End Select
        End If
    End Sub

    Private Sub txtImageDirectory_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImageDirectory.Leave
        ' Unchanged text keeps the earlier result, as for the licence key.
        If txtImageDirectory.Text <> _strImageDirectory Then
            If System.IO.Directory.Exists(txtImageDirectory.Text) Then
                boolImageDirectoryValid = True
            Else
                'also check relative to the executable
                Dim strAppPath As String = Application.ExecutablePath
                ' This keeps the folder part of the path without the trailing directory separator. For
                ' example, C:\App\x.exe becomes C:\App.
                strAppPath = Strings.Left(strAppPath, strAppPath.LastIndexOf(IO.Path.DirectorySeparatorChar))
                ' A relative entry such as Images is tried as a subfolder of the executable's
                ' folder. The text is saved as typed, not as the combined path.
                If System.IO.Directory.Exists(strAppPath.TrimEnd("\"c) + "\" + txtImageDirectory.Text) Then
                    boolImageDirectoryValid = True
                Else
                    boolImageDirectoryValid = False
                    MsgBox("Image directory does not exist")
                End If
            End If
        End If
    End Sub

#End Region

#Region " Button Events "

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The default property writes each value into the cached document. Its setter needs an
        ' existing add element with that key; otherwise the lookup returns Nothing and setting
        ' Value throws. Numbers are converted to strings on assignment.
        Me("QuitWord") = txtExitWord.Text
        Me("MaxImageSize") = selMaxImageSize.Value
        Me("MaxObjects") = selMaxObjects.Value
        Me("MinTextSize") = selMinFontSize.Value
        Me("MaxTextSize") = selMaxFontSize.Value
        ' A key or folder that its check refused is not saved.
        If boolLicenseKeyValid Then Me("LicenseKey") = txtLicenseKey.Text
        If boolImageDirectoryValid Then Me("ImageDirectory") = txtImageDirectory.Text
        ' Nothing reaches disk before this call, so closing through Cancel discards every edit.
        SaveConfig()
        Me.Close()
    End Sub

    Private Sub btnImageDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImageDirectory.Click
        ' Starting the browser at the current text opens it at that folder when it exists; Cancel
        ' leaves the text as it was.
        ImageDirectoryBrowser.SelectedPath = txtImageDirectory.Text
        ImageDirectoryBrowser.ShowNewFolderButton = True
        ImageDirectoryBrowser.Description = "Select the directory that contains your images"
        Dim dlResult As DialogResult = ImageDirectoryBrowser.ShowDialog
        Select Case dlResult
            Case DialogResult.OK
                txtImageDirectory.Text = ImageDirectoryBrowser.SelectedPath
            Case Else
        End Select
    End Sub

#End Region

#End Region

#Region " Config "

    Private Sub LoadConfig()
        ' Update repaints the form before the file is read.
        Me.Update()
        Dim strAppPath As String = Application.ExecutablePath
        strAppPath = Strings.Left(strAppPath, strAppPath.LastIndexOf(IO.Path.DirectorySeparatorChar))

        conf_objXML = New XmlDocument()
        ' Load throws if the file is missing or not well-formed. When called from ConfigSetting,
        ' the getter's Catch turns that into an empty string.
        conf_objXML.Load(strAppPath.TrimEnd("\"c) & "\BabyScreenSaver.exe.config")
    End Sub

    Private Sub SaveConfig()
        Dim strAppPath As String = Application.ExecutablePath
        strAppPath = Strings.Left(strAppPath, strAppPath.LastIndexOf(IO.Path.DirectorySeparatorChar))
        ' Writes the whole cached document back to the same path, so every setting edited in
        ' memory is saved together with the rest of the file.
        conf_objXML.Save(strAppPath.TrimEnd("\"c) & "\BabyScreenSaver.exe.config")
    End Sub

    Default Friend Property ConfigSetting(ByVal strKey As String) As String
        Get
            Try
                If conf_objXML Is Nothing Then LoadConfig()
                ' The key is placed inside the XPath literal, selecting the value attribute of the
                ' matching add element. Any failure, including a missing element, returns an empty
                ' string, which NotNullInt turns into 0.
                Return conf_objXML.SelectSingleNode("/configuration/appSettings/add[@key='" & strKey & "']/@value").Value
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal Value As String)
            conf_objXML.SelectSingleNode("/configuration/appSettings/add[@key='" & strKey & "']/@value").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 for Nothing, DBNull, blank text or text CInt cannot convert. CInt rounds decimal
    ''' text, so " 12.6 " gives 13.
    ''' </summary>
    Friend Function NotNullInt(ByVal str As Object) As Integer
        Try
            If str Is DBNull.Value OrElse str Is Nothing OrElse Trim(str) = "" Then
                Return 0
            Else
                Return CInt(Trim(str))
            End If
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Same rules as NotNullInt, but returns the trimmed text, or an empty string.
    ''' </summary>
    Friend Function NotNull(ByVal str As Object) As String
        Try
            If str Is DBNull.Value OrElse str Is Nothing OrElse Trim(str) = "" Then
                Return ""
            Else
                Return Trim(str)
            End If
        Catch
            Return ""
        End Try
    End Function

#End Region

#Region " licence key "

    ''' <summary>
    ''' Returns Invalid at the first failing part, with strError naming the part and sub-check (for
    ''' example Part 2.1) or carrying an exception message. dtExpiryDate is set only for Temporary
    ''' keys and dated keys. Shared, so it needs no form instance.
    ''' </summary>
    Friend Shared Function CheckLicenseKey(ByVal strKey As String, ByRef strError As String, ByRef dtExpiryDate As Date) As LicenseKeyStatus
        Dim strParts() As String
        Dim l1, l2, l3, l4 As Long
        Dim strDecryptedKey As String
        Dim dtDateValue As Date

        Try
            strDecryptedKey = MainForm.Decrypt(strKey, "LICENSE_DECRYPTION_KEY_PLACEHOLDER")

            ' The decrypted text must split on | into exactly five fields. For a first field of
            ' 1234, the third must be 1522756 and the fifth 1879080904; the fourth is a tick count
            ' or 0.
            strParts = Split(strDecryptedKey, "|")

            If strParts.Length() <> 5 Then
                strError = "String has " & strParts.Length() & " parts"
                Return LicenseKeyStatus.Invalid
            End If

            ' first part
            If Len(Trim(strParts(0))) > 0 Then
                Try
                    l1 = Long.Parse(Trim(strParts(0)))
                    ' must be a number between 1000 and 9999 - just a random check
                    If l1 > 9999 OrElse l1 < 1000 Then
                        strError = "Part 0.1 = '" & l1 & "'"
                        Return LicenseKeyStatus.Invalid
                    End If
                Catch ex As Exception
                    ' must be able to be parsed to a long integer
                    strError = "Part 0.2 = '" & Trim(strParts(0)) & "'"
                    Return LicenseKeyStatus.Invalid
                End Try
            Else
                ' must not be blank
                strError = "Part 0.3 = '" & Trim(strParts(0)) & "'"
                Return LicenseKeyStatus.Invalid
            End If

            ' second part
            If Len(Trim(strParts(1))) > 0 Then
                Try
                    ' must be a normal string 'bss'
                    If Trim(strParts(1)) <> "bss" Then
                        strError = "Part 1.1 = '" & Trim(strParts(1)) & "'"
                        Return LicenseKeyStatus.Invalid
                    End If
                Catch ex As Exception
                    strError = "Part 1.2 = '" & Trim(strParts(1)) & "'"
                    Return LicenseKeyStatus.Invalid
                End Try
            Else
                ' must not be blank
                strError = "Part 1.3 = '" & Trim(strParts(1)) & "'"
                Return LicenseKeyStatus.Invalid
            End If

            ' third part
            If Len(Trim(strParts(2))) > 0 Then
                Try
                    l2 = Long.Parse(Trim(strParts(2)))
                    ' must be = first part * first part - simple check
                    If l2 <> (l1 * l1) Then
                        strError = "Part 2.1 = '" & Trim(strParts(2)) & "'"
                        Return LicenseKeyStatus.Invalid
                    End If
                Catch ex As Exception
                    ' must be able to be parsed to a long integer
                    strError = "Part 2.2 = '" & Trim(strParts(2)) & "'"
                    Return LicenseKeyStatus.Invalid
                End Try
            Else
                ' must not be blank
                strError = "Part 2.3 = '" & Trim(strParts(2)) & "'"
                Return LicenseKeyStatus.Invalid
            End If

            ' fourth part
            If Len(Trim(strParts(3))) > 0 Then
                Try
                    l3 = Long.Parse(Trim(strParts(3)))
                    ' The field is a tick count, so 0 gives Date.MinValue. A count outside Date's
                    ' range makes the constructor throw, which the Catch below reports as Part
                    ' 3.2.
                    dtDateValue = New Date(l3)
                    ' check if a temporary license (zero date)
                    If dtDateValue = Date.MinValue Then
                        ' temporary - generate an expiry date for it so it appears that it will
                        ' expire in 5 days, even if multiple people try it.
                        ' no having to keep state then.
                        dtExpiryDate = Now.AddDays(5)
                        ' A temporary key returns here, so the fifth field is not examined for it.
                        Return LicenseKeyStatus.Temporary
                    Else
                        ' not a temporary license
                        'set expiry date
                        dtExpiryDate = dtDateValue
                        ' check if the license key has expired.
                        If dtDateValue < Now Then
                            ' expired
                            strError = "Expired on '" & dtDateValue.ToString & "'"
                            ' dtExpiryDate is already set, so the caller can show the expiry date
                            ' in its message.
                            Return LicenseKeyStatus.Expired
                        End If
                    End If
                Catch ex As Exception
                    ' must be able to be parsed to a date
                    strError = "Part 3.2 = '" & Trim(strParts(3)) & "'"
                    Return LicenseKeyStatus.Invalid
                End Try
            Else
                ' must not be blank
                strError = "Part 3.3 = '" & Trim(strParts(3)) & "'"
                Return LicenseKeyStatus.Invalid
            End If

            ' fifth and last part
            If Len(Trim(strParts(4))) > 0 Then
                Try
                    l4 = Long.Parse(Trim(strParts(4)))
                    ' must be = third part * first part - simple check
                    If l4 <> (l2 * l1) Then
                        strError = "Part 4.1 = '" & Trim(strParts(4)) & "'"
                        Return LicenseKeyStatus.Invalid
                    End If
                Catch ex As Exception
                    ' must be able to be parsed to a long integer
                    strError = "Part 4.2 = '" & Trim(strParts(4)) & "'"
                    Return LicenseKeyStatus.Invalid
                End Try
            Else
                ' must not be blank
                strError = "Part 4.3 = '" & Trim(strParts(4)) & "'"
                Return LicenseKeyStatus.Invalid
            End If

            ' Only a dated key that has not yet expired reaches here, after all five fields pass.
            Return LicenseKeyStatus.Valid
        Catch ex As Exception
            ' Failures outside the per-part checks, such as Decrypt throwing, land here with the
            ' exception's message.
            strError = ex.Message
            Return LicenseKeyStatus.Invalid
        End Try

    End Function

#End Region

End Class
