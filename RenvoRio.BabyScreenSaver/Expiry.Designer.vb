Partial Public Class Expiry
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

    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnPurchase As System.Windows.Forms.Button
    Friend WithEvents lblURL As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblResult = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnPurchase = New System.Windows.Forms.Button
        Me.lblURL = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblResult
        '
        Me.lblResult.Location = New System.Drawing.Point(8, 8)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(280, 40)
        Me.lblResult.TabIndex = 0
        Me.lblResult.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(65, 120)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnPurchase
        '
        Me.btnPurchase.Location = New System.Drawing.Point(153, 120)
        Me.btnPurchase.Name = "btnPurchase"
        Me.btnPurchase.TabIndex = 2
        Me.btnPurchase.Text = "Purchase"
        '
        'lblURL
        '
        Me.lblURL.Location = New System.Drawing.Point(6, 56)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(280, 48)
        Me.lblURL.TabIndex = 3
        Me.lblURL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Expiry
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 158)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblURL)
        Me.Controls.Add(Me.btnPurchase)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblResult)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Expiry"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Licensing"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
