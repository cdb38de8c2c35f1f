Partial Class frmOptions
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend Label1 As System.Windows.Forms.Label
    Friend WithEvents txtLicenseKey As System.Windows.Forms.TextBox
    Friend WithEvents txtExitWord As System.Windows.Forms.TextBox
    Friend Label2 As System.Windows.Forms.Label
    Friend Label3 As System.Windows.Forms.Label
    Friend WithEvents selMaxObjects As System.Windows.Forms.TrackBar
    Friend WithEvents txtMaxObjects As System.Windows.Forms.TextBox
    Friend WithEvents txtMinFontSize As System.Windows.Forms.TextBox
    Friend WithEvents selMinFontSize As System.Windows.Forms.TrackBar
    Friend Label4 As System.Windows.Forms.Label
    Friend WithEvents txtMaxFontSize As System.Windows.Forms.TextBox
    Friend WithEvents selMaxFontSize As System.Windows.Forms.TrackBar
    Friend Label5 As System.Windows.Forms.Label
    Friend WithEvents txtMaxImageSize As System.Windows.Forms.TextBox
    Friend WithEvents selMaxImageSize As System.Windows.Forms.TrackBar
    Friend Label6 As System.Windows.Forms.Label
    Private components As System.ComponentModel.IContainer
    Friend Label7 As System.Windows.Forms.Label
    Friend WithEvents txtImageDirectory As System.Windows.Forms.TextBox
    Friend WithEvents btnImageDirectory As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ImageDirectoryBrowser As System.Windows.Forms.FolderBrowserDialog
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtLicenseKey = New System.Windows.Forms.TextBox
        Me.txtExitWord = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.selMaxObjects = New System.Windows.Forms.TrackBar
        Me.txtMaxObjects = New System.Windows.Forms.TextBox
        Me.txtMinFontSize = New System.Windows.Forms.TextBox
        Me.selMinFontSize = New System.Windows.Forms.TrackBar
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtMaxFontSize = New System.Windows.Forms.TextBox
        Me.selMaxFontSize = New System.Windows.Forms.TrackBar
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtMaxImageSize = New System.Windows.Forms.TextBox
        Me.selMaxImageSize = New System.Windows.Forms.TrackBar
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtImageDirectory = New System.Windows.Forms.TextBox
        Me.btnImageDirectory = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.ImageDirectoryBrowser = New System.Windows.Forms.FolderBrowserDialog
        CType(Me.selMaxObjects, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.selMinFontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.selMaxFontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.selMaxImageSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(280, 336)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 13
        Me.btnOK.Text = "OK"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(25, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "License Key:"
        '
        'txtLicenseKey
        '
        Me.txtLicenseKey.Location = New System.Drawing.Point(129, 16)
        Me.txtLicenseKey.Name = "txtLicenseKey"
        Me.txtLicenseKey.Size = New System.Drawing.Size(312, 20)
        Me.txtLicenseKey.TabIndex = 1
        Me.txtLicenseKey.Text = ""
        '
        'txtExitWord
        '
        Me.txtExitWord.Location = New System.Drawing.Point(129, 48)
        Me.txtExitWord.Name = "txtExitWord"
        Me.txtExitWord.Size = New System.Drawing.Size(312, 20)
        Me.txtExitWord.TabIndex = 2
        Me.txtExitWord.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(25, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Exit Word:"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(25, 184)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Maximum Objects:"
        '
        'selMaxObjects
        '
        Me.selMaxObjects.Location = New System.Drawing.Point(129, 184)
        Me.selMaxObjects.Maximum = 50
        Me.selMaxObjects.Name = "selMaxObjects"
        Me.selMaxObjects.Size = New System.Drawing.Size(264, 45)
        Me.selMaxObjects.TabIndex = 7
        Me.selMaxObjects.TickFrequency = 5
        '
        'txtMaxObjects
        '
        Me.txtMaxObjects.Enabled = False
        Me.txtMaxObjects.Location = New System.Drawing.Point(393, 184)
        Me.txtMaxObjects.Name = "txtMaxObjects"
        Me.txtMaxObjects.Size = New System.Drawing.Size(48, 20)
        Me.txtMaxObjects.TabIndex = 8
        Me.txtMaxObjects.Text = ""
        '
        'txtMinFontSize
        '
        Me.txtMinFontSize.Enabled = False
        Me.txtMinFontSize.Location = New System.Drawing.Point(394, 232)
        Me.txtMinFontSize.Name = "txtMinFontSize"
        Me.txtMinFontSize.Size = New System.Drawing.Size(48, 20)
        Me.txtMinFontSize.TabIndex = 10
        Me.txtMinFontSize.Text = ""
        '
        'selMinFontSize
        '
        Me.selMinFontSize.Location = New System.Drawing.Point(130, 232)
        Me.selMinFontSize.Maximum = 300
        Me.selMinFontSize.Minimum = 10
        Me.selMinFontSize.Name = "selMinFontSize"
        Me.selMinFontSize.Size = New System.Drawing.Size(264, 45)
        Me.selMinFontSize.TabIndex = 9
        Me.selMinFontSize.TickFrequency = 50
        Me.selMinFontSize.Value = 10
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(26, 232)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Min Font Size:"
        '
        'txtMaxFontSize
        '
        Me.txtMaxFontSize.Enabled = False
        Me.txtMaxFontSize.Location = New System.Drawing.Point(394, 280)
        Me.txtMaxFontSize.Name = "txtMaxFontSize"
        Me.txtMaxFontSize.Size = New System.Drawing.Size(48, 20)
        Me.txtMaxFontSize.TabIndex = 12
        Me.txtMaxFontSize.Text = ""
        '
        'selMaxFontSize
        '
        Me.selMaxFontSize.Location = New System.Drawing.Point(130, 280)
        Me.selMaxFontSize.Maximum = 300
        Me.selMaxFontSize.Minimum = 10
        Me.selMaxFontSize.Name = "selMaxFontSize"
        Me.selMaxFontSize.Size = New System.Drawing.Size(264, 45)
        Me.selMaxFontSize.TabIndex = 11
        Me.selMaxFontSize.TickFrequency = 50
        Me.selMaxFontSize.Value = 10
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(26, 280)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Max Font Size:"
        '
        'txtMaxImageSize
        '
        Me.txtMaxImageSize.Enabled = False
        Me.txtMaxImageSize.Location = New System.Drawing.Point(393, 80)
        Me.txtMaxImageSize.Name = "txtMaxImageSize"
        Me.txtMaxImageSize.Size = New System.Drawing.Size(48, 20)
        Me.txtMaxImageSize.TabIndex = 4
        Me.txtMaxImageSize.Text = ""
        '
        'selMaxImageSize
        '
        Me.selMaxImageSize.Location = New System.Drawing.Point(129, 80)
        Me.selMaxImageSize.Maximum = 500
        Me.selMaxImageSize.Minimum = 10
        Me.selMaxImageSize.Name = "selMaxImageSize"
        Me.selMaxImageSize.Size = New System.Drawing.Size(264, 45)
        Me.selMaxImageSize.TabIndex = 3
        Me.selMaxImageSize.TickFrequency = 50
        Me.selMaxImageSize.Value = 10
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(25, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Max Image Size:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(25, 136)
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Image Directory:"
        '
        'txtImageDirectory
        '
        Me.txtImageDirectory.Location = New System.Drawing.Point(129, 136)
        Me.txtImageDirectory.Name = "txtImageDirectory"
        Me.txtImageDirectory.Size = New System.Drawing.Size(280, 20)
        Me.txtImageDirectory.TabIndex = 5
        Me.txtImageDirectory.Text = ""
        '
        'btnImageDirectory
        '
        Me.btnImageDirectory.Location = New System.Drawing.Point(417, 136)
        Me.btnImageDirectory.Name = "btnImageDirectory"
        Me.btnImageDirectory.Size = New System.Drawing.Size(24, 23)
        Me.btnImageDirectory.TabIndex = 6
        Me.btnImageDirectory.Text = "..."
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(368, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "Cancel"
        '
        'frmOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(466, 376)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnImageDirectory)
        Me.Controls.Add(Me.txtImageDirectory)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtMaxImageSize)
        Me.Controls.Add(Me.selMaxImageSize)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtMaxFontSize)
        Me.Controls.Add(Me.selMaxFontSize)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtMinFontSize)
        Me.Controls.Add(Me.selMinFontSize)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtMaxObjects)
        Me.Controls.Add(Me.selMaxObjects)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtExitWord)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtLicenseKey)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmOptions"
        Me.Text = "Baby Screen Saver Options"
        CType(Me.selMaxObjects, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.selMinFontSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.selMaxFontSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.selMaxImageSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
