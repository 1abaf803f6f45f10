' The profile and standard output are shared by every test, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test first unregisters the driver and relies on this to clear every value stored under its
''' ID, so settings written by an earlier test cannot show up.
''' </summary>
Public Class SetupTests

    Private Const ID As String = "ASCOM.USB_Guider.Telescope"
    Private ReadOnly P As New ASCOM.Helper.Profile()

    <Fact>
    Public Sub RegisterEntersTheDriverAndUnregisterRemovesIt()
        Telescope.RegisterASCOM(GetType(Telescope))
        ' The profile stub keeps the registration description as the value of the empty name; once
        ' the driver is unregistered, that entry is gone and the stub answers "".
        Assert.Equal("USB_Guider Telescope", P.GetValue(ID, "", ""))
        Telescope.UnregisterASCOM(GetType(Telescope))
        Assert.Equal("", P.GetValue(ID, "", ""))
    End Sub

    <Fact>
    Public Sub OkSavesTheSettingsAndANewDialogShowsThem()
        Telescope.UnregisterASCOM(GetType(Telescope))
        ' Show raises Load, which is the step that fills the controls from the profile.
        Using F As New SetupDialogForm
            F.Show()
            Assert.False(F.chkRARev.Checked)
            ' With no strength stored, the load handler shows "10".
            Assert.Equal("10", F.txtRAAgg.Text)
            F.chkRARev.Checked = True
            F.txtRAAgg.Text = "15"
            F.txtDECAgg.Text = "5"
            F.OK_Button.PerformClick()
        End Using
        ' Reversal is written as "1" or "0", while strengths are written exactly as typed.
        Assert.Equal({"1", "0", "15", "5"}, {P.GetValue(ID, "RARev", ""), P.GetValue(ID, "DECRev", ""), P.GetValue(ID, "RAAgg", ""), P.GetValue(ID, "DECAgg", "")})
        ' A fresh form must read the saved values back from the profile file, not from the earlier
        ' form's controls.
        Using F As New SetupDialogForm
            F.Show()
            Assert.True(F.chkRARev.Checked)
            Assert.False(F.chkDECRev.Checked)
            Assert.Equal("15", F.txtRAAgg.Text)
            Assert.Equal("5", F.txtDECAgg.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CancelWritesNothing()
        Telescope.UnregisterASCOM(GetType(Telescope))
        Using F As New SetupDialogForm
            F.Show()
            F.chkDECRev.Checked = True
            F.txtDECAgg.Text = "20"
            F.Cancel_Button.PerformClick()
        End Using
        ' The joined string is "" only if neither key was written, since the stub answers "" for a
        ' missing entry.
        Assert.Equal("", P.GetValue(ID, "DECRev", "") & P.GetValue(ID, "DECAgg", ""))
    End Sub

End Class
