Partial Class MainForm
  Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

  'Form overrides dispose to clean up the component list.
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  Friend WithEvents lblKeyPresses As System.Windows.Forms.Label
  Friend WithEvents lblInstrument As System.Windows.Forms.Label

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    lblKeyPresses = New System.Windows.Forms.Label
    lblInstrument = New System.Windows.Forms.Label
    SuspendLayout()
    '
    'lblKeyPresses
    '
    lblKeyPresses.BackColor = System.Drawing.Color.Transparent
    lblKeyPresses.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    lblKeyPresses.ForeColor = System.Drawing.Color.White
    lblKeyPresses.Location = New System.Drawing.Point(0, 0)
    lblKeyPresses.Name = "lblKeyPresses"
    lblKeyPresses.Size = New System.Drawing.Size(600, 27)
    lblKeyPresses.TabIndex = 0
    lblKeyPresses.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'lblInstrument
    '
    lblInstrument.BackColor = System.Drawing.Color.Transparent
    lblInstrument.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    lblInstrument.ForeColor = System.Drawing.Color.White
    lblInstrument.Location = New System.Drawing.Point(0, 352)
    lblInstrument.Name = "lblInstrument"
    lblInstrument.Size = New System.Drawing.Size(600, 27)
    lblInstrument.TabIndex = 1
    lblInstrument.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'MainForm
    '
    AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    BackColor = System.Drawing.Color.Black
    ClientSize = New System.Drawing.Size(616, 376)
    ControlBox = False
    Controls.Add(lblInstrument)
    Controls.Add(lblKeyPresses)
    FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    ImeMode = System.Windows.Forms.ImeMode.Off
    MaximizeBox = False
    MinimizeBox = False
    Name = "MainForm"
    ShowInTaskbar = False
    SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
    StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Text = "Baby Screen Saver"
    TopMost = True
    WindowState = System.Windows.Forms.FormWindowState.Maximized
    ResumeLayout(False)

  End Sub

#End Region

End Class
