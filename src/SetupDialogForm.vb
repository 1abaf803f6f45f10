''' <summary>
''' Setup dialog opened by Telescope.SetupDialog. It shows and saves the RA and Dec reversal and
''' strength (in tenths: 10 leaves pulses as asked) that PulseGuide reads from the profile.
''' </summary>
Public Class SetupDialogForm

    Private Sub SetupDialogForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim P As New ASCOM.Helper.Profile()
        chkRARev.Checked = (P.GetValue(Telescope.ID, "RARev", "") = "1")
        chkDECRev.Checked = (P.GetValue(Telescope.ID, "DECRev", "") = "1")
        ' Where no strength is stored yet, 10 is shown.
        txtRAAgg.Text = P.GetValue(Telescope.ID, "RAAgg", "")
        If txtRAAgg.Text = "" Then txtRAAgg.Text = "10"
        txtDECAgg.Text = P.GetValue(Telescope.ID, "DECAgg", "")
        If txtDECAgg.Text = "" Then txtDECAgg.Text = "10"
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim P As New ASCOM.Helper.Profile()
        P.WriteValue(Telescope.ID, "RARev", If(chkRARev.Checked, "1", "0"), "")
        P.WriteValue(Telescope.ID, "DECRev", If(chkDECRev.Checked, "1", "0"), "")
        P.WriteValue(Telescope.ID, "RAAgg", txtRAAgg.Text, "")
        P.WriteValue(Telescope.ID, "DECAgg", txtDECAgg.Text, "")
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
