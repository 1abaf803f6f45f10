<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupDialogForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkRARev = New System.Windows.Forms.CheckBox()
        Me.chkDECRev = New System.Windows.Forms.CheckBox()
        Me.lblRAAgg = New System.Windows.Forms.Label()
        Me.txtRAAgg = New System.Windows.Forms.TextBox()
        Me.lblDECAgg = New System.Windows.Forms.Label()
        Me.txtDECAgg = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkRARev
        '
        Me.chkRARev.Location = New System.Drawing.Point(12, 12)
        Me.chkRARev.Name = "chkRARev"
        Me.chkRARev.Size = New System.Drawing.Size(120, 20)
        Me.chkRARev.TabIndex = 0
        Me.chkRARev.Text = "Reverse RA"
        '
        'chkDECRev
        '
        Me.chkDECRev.Location = New System.Drawing.Point(12, 38)
        Me.chkDECRev.Name = "chkDECRev"
        Me.chkDECRev.Size = New System.Drawing.Size(120, 20)
        Me.chkDECRev.TabIndex = 1
        Me.chkDECRev.Text = "Reverse Dec"
        '
        'lblRAAgg
        '
        Me.lblRAAgg.Location = New System.Drawing.Point(12, 70)
        Me.lblRAAgg.Name = "lblRAAgg"
        Me.lblRAAgg.Size = New System.Drawing.Size(150, 20)
        Me.lblRAAgg.Text = "RA strength (tenths)"
        '
        'txtRAAgg
        '
        Me.txtRAAgg.Location = New System.Drawing.Point(170, 67)
        Me.txtRAAgg.Name = "txtRAAgg"
        Me.txtRAAgg.Size = New System.Drawing.Size(50, 20)
        Me.txtRAAgg.TabIndex = 2
        '
        'lblDECAgg
        '
        Me.lblDECAgg.Location = New System.Drawing.Point(12, 98)
        Me.lblDECAgg.Name = "lblDECAgg"
        Me.lblDECAgg.Size = New System.Drawing.Size(150, 20)
        Me.lblDECAgg.Text = "Dec strength (tenths)"
        '
        'txtDECAgg
        '
        Me.txtDECAgg.Location = New System.Drawing.Point(170, 95)
        Me.txtDECAgg.Name = "txtDECAgg"
        Me.txtDECAgg.Size = New System.Drawing.Size(50, 20)
        Me.txtDECAgg.TabIndex = 3
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(66, 130)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 4
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Location = New System.Drawing.Point(147, 130)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 5
        Me.Cancel_Button.Text = "Cancel"
        '
        'SetupDialogForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(234, 165)
        Me.Controls.Add(Me.chkRARev)
        Me.Controls.Add(Me.chkDECRev)
        Me.Controls.Add(Me.lblRAAgg)
        Me.Controls.Add(Me.txtRAAgg)
        Me.Controls.Add(Me.lblDECAgg)
        Me.Controls.Add(Me.txtDECAgg)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetupDialogForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "USB_Guider Setup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkRARev As System.Windows.Forms.CheckBox
    Friend WithEvents chkDECRev As System.Windows.Forms.CheckBox
    Friend WithEvents lblRAAgg As System.Windows.Forms.Label
    Friend WithEvents txtRAAgg As System.Windows.Forms.TextBox
    Friend WithEvents lblDECAgg As System.Windows.Forms.Label
    Friend WithEvents txtDECAgg As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
