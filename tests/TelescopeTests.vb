''' <summary>
''' Tests the driver against the stub guider and profile. Each test either stores settings with
''' Store or clears them by unregistering, then sets Connected to True before any pulse or
''' IsPulseGuiding query. It reads what the driver actually sent by capturing the stub's console
''' output through GuiderOutput. Tests share the profile file, Console.Out and the static
''' HidDevices.GuiderAttached flag, so each change to Console.Out or GuiderAttached is undone in a
''' Finally block.
''' </summary>
Public Class TelescopeTests

    Private Const ID As String = "ASCOM.USB_Guider.Telescope"
    Private ReadOnly P As New ASCOM.Helper.Profile()

    ' Starts each test from an empty profile, then stores the given reversal and strength values.
    Private Sub Store(ByVal RARev As String, ByVal RAAgg As String, ByVal DECRev As String, ByVal DECAgg As String)
        ' Unregistering removes every value stored under the driver's ID, so the four writes below
        ' are the only settings a test sees.
        Telescope.UnregisterASCOM(GetType(Telescope))
        P.WriteValue(ID, "RARev", RARev, "")
        P.WriteValue(ID, "RAAgg", RAAgg, "")
        P.WriteValue(ID, "DECRev", DECRev, "")
        P.WriteValue(ID, "DECAgg", DECAgg, "")
    End Sub

    ' What the stand-in guider prints while Act runs.
    Private Function GuiderOutput(ByVal Act As Action) As String
        ' Console.Out is restored in Finally, so an action that throws cannot leave later tests
        ' writing into this StringWriter.
        Dim Before = Console.Out
        Dim Out As New IO.StringWriter()
        Console.SetOut(Out)
        Try
            Act()
        Finally
            Console.SetOut(Before)
        End Try
        Return Out.ToString()
    End Function

    <Fact>
    Public Sub ConnectOpensTheGuiderAndDisconnectClosesIt()
        ' A host creates the driver by its ProgID.
        Dim T As ITelescope = CreateObject("ASCOM.USB_Guider.Telescope")
        T.Connected = True
        Assert.True(T.Connected)
        T.Connected = False
        Assert.False(T.Connected)
    End Sub

    <Fact>
    Public Sub ConnectWithoutAGuiderRaisesTheDriverError()
        Dim T As ITelescope = New Telescope()
        ' GuiderAttached is static, so it is reset in Finally; otherwise Enumerate would report no
        ' guider to every later test.
        HIDLibrary.HidDevices.GuiderAttached = False
        Try
            Dim E = Assert.ThrowsAny(Of Exception)(Sub() T.Connected = True)
            ' The failure is recognised by its Source string rather than by an exception type.
            Assert.Equal("ASCOM USB Guider Driver", E.Source)
        Finally
            HIDLibrary.HidDevices.GuiderAttached = True
        End Try
        ' A failed connect must leave the driver disconnected.
        Assert.False(T.Connected)
    End Sub

    <Fact>
    Public Sub PulseGuideScalesAndReversesWithinEachAxis()
        ' Worked case: RA is reversed with strength 15, so East 500 ms goes out as West 500 * 15 /
        ' 10 = 750 ms; Dec has no reversal and strength 10, so North 300 ms is sent unchanged.
        Store("1", "15", "0", "10")
        Dim T As ITelescope = New Telescope()
        T.Connected = True
        Dim Printed = GuiderOutput(Sub()
                                       T.PulseGuide(GuideDirections.guideEast, 500)
                                       T.PulseGuide(GuideDirections.guideNorth, 300)
                                   End Sub)
        Assert.Contains("USB Guider stand-in: West 750 ms", Printed)
        Assert.Contains("USB Guider stand-in: North 300 ms", Printed)
    End Sub

    <Fact>
    Public Sub PulseGuideWithNothingStoredSendsThePulseAsAsked()
        ' With nothing stored, the empty reversal and strength values must leave the pulse as
        ' asked: West 100 ms stays West 100 ms.
        Telescope.UnregisterASCOM(GetType(Telescope))
        Dim T As ITelescope = New Telescope()
        T.Connected = True
        Assert.Contains("USB Guider stand-in: West 100 ms", GuiderOutput(Sub() T.PulseGuide(GuideDirections.guideWest, 100)))
    End Sub

    <Fact>
    Public Sub IsPulseGuidingAsksTheGuider()
        Store("0", "10", "0", "10")
        Dim T As ITelescope = New Telescope()
        T.Connected = True
        ' Before any pulse the stub's PulseEnd is Date.MinValue, so its reply to the status query
        ' is 0, which reads as False.
        Assert.False(T.IsPulseGuiding)
        ' A 2000 ms pulse is long enough to still be running at the next query, so the stub
        ' answers &HB3, which reads as True.
        GuiderOutput(Sub() T.PulseGuide(GuideDirections.guideSouth, 2000))
        Assert.True(T.IsPulseGuiding)
    End Sub

    <Fact>
    Public Sub DebugWindowLogsEachCommand()
        Store("0", "15", "0", "10")
        Dim T As New Telescope()
        ' DebugMode and formdebug are private instance fields reached by reflection, and DebugMode
        ' is set before connecting because the window is shown on connect.
        GetType(Telescope).GetField("DebugMode", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(T, True)
        Dim Log = CType(GetType(Telescope).GetField("formdebug", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(T), frmDebug).txtDebug
        T.Connected = True
        GuiderOutput(Sub() T.PulseGuide(GuideDirections.guideEast, 500))
        ' The factor 1.5 is the stored strength 15 divided by 10: 500 * 1.5 gives 750 ms, and the
        ' reversal turns East into West.
        Assert.Contains("PulseGuide: East 750ms  (500 * 1.5 )", Log.Text)
        Assert.Contains("Command Acknowledged by USB Guider", Log.Text)
        Assert.True(T.IsPulseGuiding)
        ' EndsWith checks that the status query is logged last, after the pulse lines.
        Assert.EndsWith("IsPulseGuide: True" & vbCrLf, Log.Text)
    End Sub

    <Fact>
    Public Sub CapabilitiesAndUnsupportedMembers()
        Dim T As ITelescope = New Telescope()
        Assert.True(T.CanPulseGuide)
        Assert.False(T.CanSync)
        Assert.False(T.CanSlew)
        Assert.Equal(AlignmentModes.algPolar, T.AlignmentMode)
        Assert.Throws(Of ASCOM.Exceptions.MethodNotImplementedException)(Sub() T.SlewToTarget())
        Assert.Throws(Of ASCOM.Exceptions.PropertyNotImplementedException)(Function() T.Declination)
    End Sub

    <Fact>
    Public Sub RateCollections()
        Dim T As ITelescope = New Telescope()
        ' The primary axis reports an empty rate collection.
        Assert.Equal(0, T.AxisRates(TelescopeAxes.axisPrimary).Count)
        ' An axis value outside the enum returns Nothing rather than throwing.
        Assert.Null(T.AxisRates(CType(7, TelescopeAxes)))
        ' Index 1 returns sidereal and index 2 throws, so the collection holds one rate at index
        ' 1.
        Assert.Equal(DriveRates.driveSidereal, T.TrackingRates(1))
        Assert.Throws(Of IndexOutOfRangeException)(Function() T.TrackingRates(2))
    End Sub

End Class
