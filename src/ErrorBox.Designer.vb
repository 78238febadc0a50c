<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents lbMessage As System.Windows.Forms.Label
    Friend WithEvents fmOK As System.Windows.Forms.Button
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbMessage = New System.Windows.Forms.Label
        Me.fmOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lbMessage
        '
        Me.lbMessage.Location = New System.Drawing.Point(8, 8)
        Me.lbMessage.Name = "lbMessage"
        Me.lbMessage.Size = New System.Drawing.Size(232, 40)
        Me.lbMessage.TabIndex = 0
        '
        'fmOK
        '
        Me.fmOK.Location = New System.Drawing.Point(80, 56)
        Me.fmOK.Name = "fmOK"
        Me.fmOK.Size = New System.Drawing.Size(88, 24)
        Me.fmOK.TabIndex = 1
        '
        'ErrorBox
        '
        Me.AcceptButton = Me.fmOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(248, 88)
        Me.Controls.Add(Me.lbMessage)
        Me.Controls.Add(Me.fmOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ErrorBox"
        Me.ResumeLayout(False)

    End Sub

End Class
