Partial Class frmPreview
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

  Friend WithEvents lblName As System.Windows.Forms.Label


  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    lblName = New System.Windows.Forms.Label
    SuspendLayout()
    '
    'lblName
    '
    lblName.BackColor = System.Drawing.Color.Transparent
    lblName.Dock = System.Windows.Forms.DockStyle.Fill
    lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    lblName.ForeColor = System.Drawing.Color.Black
    lblName.Location = New System.Drawing.Point(0, 0)
    lblName.Name = "lblName"
    lblName.Size = New System.Drawing.Size(128, 128)
    lblName.TabIndex = 0
    lblName.Text = "My SCR"
    lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'frmPreview
    '
    AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    ClientSize = New System.Drawing.Size(128, 128)
    Controls.Add(lblName)
    FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Name = "frmPreview"
    Text = "frmPreview"
    ResumeLayout(False)

  End Sub

#End Region

End Class
