' Implements a COM-registered ASCOM telescope driver whose only working capability is pulse
' guiding through a USB HID guider. Setting Connected to True finds the first HID device with the
' vendor and product IDs below and opens it; PulseGuide and IsPulseGuiding then send output
' reports through that device and read its replies. PulseGuide reads per-axis reversal and
' strength settings from the ASCOM profile on every call, scales the pulse length, packs it into a
' report and waits for the acknowledgement code. Most other members return fixed values or throw
' ASCOM not-implemented exceptions. Rate, AxisRates and TrackingRates supply the collections the
' interface requires: every axis has an empty rate list, and sidereal is the only tracking rate.
Imports System.Runtime.InteropServices
Imports ASCOM.Interface
Imports ASCOM.Exceptions
Imports System.Runtime.InteropServices.Marshal

<Guid("8987b3cf-0d89-4098-923a-54d91f62d58b")>
<ClassInterface(ClassInterfaceType.None)>
Public Class Telescope
    Implements ITelescope

    ''' <summary>
    ''' USB vendor and product IDs passed to HidDevices.Enumerate when connecting; only a device
    ''' matching both is opened.
    ''' </summary>
    Private Const VendorID As Long = 1240
    Private Const ProductID As Long = 64455
    Private Const debug As Boolean = False  'If True, the debug form is displayed

    ' The Guid attribute sets the CLSID for ASCOM.USB_Guider.Telescope
    ' The ClassInterface/None attribute prevents an empty interface called
    ' _USB_Guider from being created and used as the [default] interface


    Friend Const ID As String = "ASCOM.USB_Guider.Telescope"

    '
    ' Driver Error numbers (add errors as needed, starting at 1).
    '
    Private Const myErr_COULD_NOT_LINK As Integer = 1
    Private Const myErr_COULD_NOT_OPEN As Integer = 2
    Private Const myErr_COULD_NOT_MOVE As Integer = 3
    Private Const myErr_COULD_NOT_BACKLASH As Integer = 4
    Private Const myErr_NO_TEMP As Integer = 5

    '
    ' Driver ID and descriptive string that shows in the Chooser
    '
    Private Shared s_csDriverID As String = "ASCOM.USB_Guider.Telescope"
    Private Shared s_csDriverDescription As String = "USB_Guider Telescope"

    '
    ' Driver constants
    '
    Private Const ERR_SOURCE As String = "ASCOM USB Guider Driver"


    ''' <summary>
    ''' Every device that matched the IDs at the last connect; only the first entry is used.
    ''' </summary>
    Private HidDeviceList() As HIDLibrary.HidDevice
    ''' <summary>
    ''' The opened guider, assigned only by Connected = True, so PulseGuide and IsPulseGuiding
    ''' require a prior connect before they can build or send a report.
    ''' </summary>
    Private HidDevice As HIDLibrary.HidDevice
    Private ConnectedStatus As Boolean

    ''' <summary>
    ''' Starts from the debug constant and gates all writes to the debug text box in PulseGuide and
    ''' IsPulseGuiding.
    ''' </summary>
    Private DebugMode As Boolean = debug
    ''' <summary>
    ''' Created with every driver instance, even when debugging is off; only shown by Connected when
    ''' the debug constant is True.
    ''' </summary>
    Private formdebug As New frmDebug


    ''' <summary>
    ''' Shared by the COM register and unregister hooks: it sets the device type to Telescope, then
    ''' adds or removes the driver ID in the ASCOM profile, with the description shown in the
    ''' Chooser.
    ''' </summary>
    Private Shared Sub RegUnregASCOM(ByVal bRegister As Boolean)

        Dim P As New ASCOM.Helper.Profile()

        P.DeviceTypeV = "Telescope"
        If (bRegister) Then
            P.Register(s_csDriverID, s_csDriverDescription)
        Else
            P.Unregister(s_csDriverID)
        End If
        ' A failure to release the profile object is ignored, so registration or unregistration
        ' still completes.
        Try
            ReleaseComObject(P)
        Catch ex As Exception

        End Try
        P = Nothing
    End Sub

    '
    ' Register or unregister driver for ASCOM
    '
    <ComRegisterFunction()> _
    Public Shared Sub RegisterASCOM(ByVal T As Type)
        RegUnregASCOM(True)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub UnregisterASCOM(ByVal T As Type)
        RegUnregASCOM(False)
    End Sub

    ''' <summary>
    ''' Builds one empty AxisRates per axis and a TrackingRates list holding only sidereal; the
    ''' AxisRates and TrackingRates members hand out these same instances on every call.
    ''' </summary>
    Public Sub New()
        m_AxisRates(0) = New AxisRates(TelescopeAxes.axisPrimary)
        m_AxisRates(1) = New AxisRates(TelescopeAxes.axisSecondary)
        m_AxisRates(2) = New AxisRates(TelescopeAxes.axisTertiary)
        m_TrackingRates = New TrackingRates
    End Sub

    '
    ' PUBLIC COM INTERFACE ITelescope IMPLEMENTATION
    '
#Region "ITelescope Members"

    ''' <summary>
    ''' Throws because CanSlew is False, so a client has no slew to abort.
    ''' </summary>
    Public Sub AbortSlew() Implements ASCOM.Interface.ITelescope.AbortSlew
        ' Does nothing; CanSlew = False
        Throw New MethodNotImplementedException("AbortSlew")
    End Sub

    ''' <summary>
    ''' Always reports a polar (equatorial) mount; nothing here reads the mount's geometry from the
    ''' guider.
    ''' </summary>
    Public ReadOnly Property AlignmentMode() As ASCOM.Interface.AlignmentModes _
        Implements ASCOM.Interface.ITelescope.AlignmentMode
        Get
            Return ASCOM.Interface.AlignmentModes.algPolar
        End Get
    End Property

    ''' <summary>
    ''' Position and optics values below are fixed zeros; the guider reports no position or optics
    ''' values to this class.
    ''' </summary>
    Public ReadOnly Property Altitude() As Double Implements ASCOM.Interface.ITelescope.Altitude
        Get
            Return 0.0#
        End Get
    End Property

    Public ReadOnly Property ApertureArea() As Double Implements ASCOM.Interface.ITelescope.ApertureArea
        Get
            Return 0.0#
        End Get
    End Property

    Public ReadOnly Property ApertureDiameter() As Double Implements ASCOM.Interface.ITelescope.ApertureDiameter
        Get
            Return 0.0#
        End Get
    End Property

    ''' <summary>
    ''' Always False, matching CanFindHome and CanPark being False.
    ''' </summary>
    Public ReadOnly Property AtHome() As Boolean Implements ASCOM.Interface.ITelescope.AtHome
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property AtPark() As Boolean Implements ASCOM.Interface.ITelescope.AtPark
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Maps each axis to its slot in m_AxisRates (primary 0, secondary 1, tertiary 2); any other
    ''' enum value gets Nothing rather than an exception.
    ''' </summary>
    Public Function AxisRates(ByVal Axis As ASCOM.Interface.TelescopeAxes) As ASCOM.Interface.IAxisRates Implements ASCOM.Interface.ITelescope.AxisRates
        Select Case Axis
            Case TelescopeAxes.axisPrimary
                Return m_AxisRates(0)
            Case TelescopeAxes.axisSecondary
                Return m_AxisRates(1)
            Case TelescopeAxes.axisTertiary
                Return m_AxisRates(2)
            Case Else
                Return Nothing
        End Select
    End Function

    Public ReadOnly Property Azimuth() As Double Implements ASCOM.Interface.ITelescope.Azimuth
        Get
            Return 0.0#
        End Get
    End Property

    ''' <summary>
    ''' Of all the Can* members, only CanPulseGuide returns True; each of the rest returns False,
    ''' and the matching operations throw.
    ''' </summary>
    Public ReadOnly Property CanFindHome() As Boolean Implements ASCOM.Interface.ITelescope.CanFindHome
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' False for every axis, matching MoveAxis, which throws.
    ''' </summary>
    Public Function CanMoveAxis(ByVal Axis As ASCOM.Interface.TelescopeAxes) As Boolean Implements ASCOM.Interface.ITelescope.CanMoveAxis
        Return False ' Will be released in ACP2
    End Function

    Public ReadOnly Property CanPark() As Boolean Implements ASCOM.Interface.ITelescope.CanPark
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Tells ASCOM clients that PulseGuide and IsPulseGuiding are usable.
    ''' </summary>
    Public ReadOnly Property CanPulseGuide() As Boolean Implements ASCOM.Interface.ITelescope.CanPulseGuide
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property CanSetDeclinationRate() As Boolean Implements ASCOM.Interface.ITelescope.CanSetDeclinationRate
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property CanSetGuideRates() As Boolean Implements ASCOM.Interface.ITelescope.CanSetGuideRates
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property CanSetPark() As Boolean Implements ASCOM.Interface.ITelescope.CanSetPark
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property CanSetPierSide() As Boolean Implements ASCOM.Interface.ITelescope.CanSetPierSide
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property CanSetRightAscensionRate() As Boolean Implements ASCOM.Interface.ITelescope.CanSetRightAscensionRate
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property CanSetTracking() As Boolean Implements ASCOM.Interface.ITelescope.CanSetTracking
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property CanSlew() As Boolean Implements ASCOM.Interface.ITelescope.CanSlew
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property CanSlewAltAz() As Boolean Implements ASCOM.Interface.ITelescope.CanSlewAltAz
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property CanSlewAltAzAsync() As Boolean Implements ASCOM.Interface.ITelescope.CanSlewAltAzAsync
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property CanSlewAsync() As Boolean Implements ASCOM.Interface.ITelescope.CanSlewAsync
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property CanSync() As Boolean Implements ASCOM.Interface.ITelescope.CanSync
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property CanSyncAltAz() As Boolean Implements ASCOM.Interface.ITelescope.CanSyncAltAz
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property CanUnpark() As Boolean Implements ASCOM.Interface.ITelescope.CanUnpark
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' No pass-through command channel exists; all three Command members throw.
    ''' </summary>
    Public Sub CommandBlind(ByVal Command As String, Optional ByVal Raw As Boolean = False) Implements ASCOM.Interface.ITelescope.CommandBlind
        Throw New MethodNotImplementedException("CommandBlind")
    End Sub

    Public Function CommandBool(ByVal Command As String, Optional ByVal Raw As Boolean = False) As Boolean Implements ASCOM.Interface.ITelescope.CommandBool
        Throw New MethodNotImplementedException("CommandBool")
    End Function

    Public Function CommandString(ByVal Command As String, Optional ByVal Raw As Boolean = False) As String Implements ASCOM.Interface.ITelescope.CommandString
        Throw New MethodNotImplementedException("CommandString")
    End Function

    ''' <summary>
    ''' The getter returns ConnectedStatus. On True the setter finds the guider over HID and opens
    ''' it, raising myErr_COULD_NOT_LINK where none is attached; on False it closes the guider.
    ''' With the debug constant True, it also shows the debug form on True and hides and disposes
    ''' it on False.
    ''' </summary>
    Public Property Connected() As Boolean Implements ASCOM.Interface.ITelescope.Connected
        Get
            Return ConnectedStatus
        End Get
        Set(ByVal Value As Boolean)
            If Value = False Then
                If debug Then
                    formdebug.Hide()
                    formdebug.Dispose()
                End If
                ' Close goes through the device opened on connect; ConnectedStatus is cleared only
                ' after CloseDevice returns.
                HidDevice.CloseDevice()
                ConnectedStatus = False
            Else
                ' Enumerate is re-run on every connect, so a guider plugged in after the driver
                ' was created is still found.
                HidDeviceList = HIDLibrary.HidDevices.Enumerate(VendorID, ProductID)
                If HidDeviceList.Length = 0 Then
                    ' Err.Raise throws, so HidDevice is not assigned and ConnectedStatus stays
                    ' False when no guider matches.
                    Err.Raise(vbObjectError + myErr_COULD_NOT_LINK, ERR_SOURCE, "USB Guider not found")
                End If
                ' When several guiders are attached, the first one enumerated is used.
                HidDevice = HidDeviceList(0)
                HidDevice.OpenDevice()
                ' Set only after OpenDevice returns, so a throwing open leaves the driver reported
                ' as disconnected.
                ConnectedStatus = True
                If debug Then
                    formdebug.Show()
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' From here on, the Boolean passed to PropertyNotImplementedException is False in getters and
    ''' True in setters, marking whether the failed access was a write.
    ''' </summary>
    Public ReadOnly Property Declination() As Double Implements ASCOM.Interface.ITelescope.Declination
        Get
            Throw New PropertyNotImplementedException("Declination", False)
        End Get
    End Property

    Public Property DeclinationRate() As Double Implements ASCOM.Interface.ITelescope.DeclinationRate
        Get
            Throw New PropertyNotImplementedException("DeclinationRate", False)
        End Get
        Set(ByVal Value As Double)
            Throw New PropertyNotImplementedException("DeclinationRate", True)
        End Set
    End Property


    Public ReadOnly Property Description() As String Implements ASCOM.Interface.ITelescope.Description
        Get
            Throw New PropertyNotImplementedException("Description", False)
        End Get
    End Property

    Public Function DestinationSideOfPier(ByVal RightAscension As Double, ByVal Declination As Double) As PierSide Implements ITelescope.DestinationSideOfPier
        Throw New MethodNotImplementedException("DestinationSideOfPier")
    End Function

    Public Property DoesRefraction() As Boolean Implements ITelescope.DoesRefraction
        Get
            Throw New PropertyNotImplementedException("DoesRefraction", False)
        End Get
        Set(ByVal Value As Boolean)
            Throw New PropertyNotImplementedException("DoesRefraction", True)
        End Set
    End Property

    Public ReadOnly Property DriverInfo() As String Implements ITelescope.DriverInfo
        Get
            Throw New PropertyNotImplementedException("DriverInfo", False)
        End Get
    End Property

    Public ReadOnly Property DriverVersion() As String Implements ITelescope.DriverVersion
        Get
            Throw New PropertyNotImplementedException("DriverVersion", False)
        End Get
    End Property

    Public ReadOnly Property EquatorialSystem() As EquatorialCoordinateType Implements ITelescope.EquatorialSystem
        Get
            Throw New PropertyNotImplementedException("EquatorialCoordinateType", False)
        End Get
    End Property

    Public Sub FindHome() Implements ITelescope.FindHome
        Throw New MethodNotImplementedException("FindHome")
    End Sub

    Public ReadOnly Property FocalLength() As Double Implements ITelescope.FocalLength
        Get
            Throw New PropertyNotImplementedException("FocalLength", False)
        End Get
    End Property

    ''' <summary>
    ''' Fixed at 1.0 and cannot be set; PulseGuide does not use it and scales pulses with the
    ''' profile strength factors instead.
    ''' </summary>
    Public Property GuideRateDeclination() As Double Implements ITelescope.GuideRateDeclination
        Get
            Return 1.0
        End Get
        Set(ByVal Value As Double)
            Throw New PropertyNotImplementedException("GuideRateDeclination", True)
        End Set
    End Property

    Public Property GuideRateRightAscension() As Double Implements ITelescope.GuideRateRightAscension
        Get
            Return 1.0
        End Get
        Set(ByVal Value As Double)
            Throw New PropertyNotImplementedException("GuideRateRightAscension", True)
        End Set
    End Property

    Public ReadOnly Property InterfaceVersion() As Short Implements ITelescope.InterfaceVersion
        Get
            Throw New PropertyNotImplementedException("InterfaceVersion", False)
        End Get
    End Property

    ''' <summary>
    ''' Sends a one-command query report and reads a single reply; the guider is reported as pulse
    ''' guiding only when byte 1 of that reply equals &amp;HB3, and any other value gives False.
    ''' </summary>
    Public ReadOnly Property IsPulseGuiding() As Boolean Implements ITelescope.IsPulseGuiding
        Get
            Dim ReturnReport As HIDLibrary.HidDeviceData
            ' The array has exactly OutputReportByteLength bytes; byte 0 stays zero and the
            ' command code goes in byte 1, the same layout PulseGuide uses.
            Dim OutReport(HidDevice.Capabilities.OutputReportByteLength - 1) As Byte
            Dim ReturnVal As Boolean

            'Ensure debug form is clear to avoid spurious lines
            If DebugMode = True Then
                formdebug.txtDebug.Text &= (vbCrLf)
            End If

            OutReport(1) = &HB4
            HidDevice.Write(OutReport)
            ' Read blocks until the guider returns a report, so this getter waits for the reply.
            ReturnReport = HidDevice.Read()

            ' Create Get Pulse Guiding report

            If ReturnReport.Data(1) = &HB3 Then
                If DebugMode = True Then
                    formdebug.txtDebug.Text &= ("IsPulseGuide: True" & vbCrLf)
                End If
                ReturnVal = True
            Else
                If DebugMode = True Then
                    formdebug.txtDebug.Text &= ("IsPulseGuide: False" & vbCrLf)
                End If
                ReturnVal = False
            End If

            ' Reset debug form scroll and focus
            If DebugMode = True Then
                formdebug.txtDebug.SelectionLength = 0
                formdebug.txtDebug.SelectionStart = formdebug.txtDebug.Text.Length
                formdebug.txtDebug.ScrollToCaret()
            End If

            Return ReturnVal
        End Get
    End Property

    Public Sub MoveAxis(ByVal Axis As ASCOM.Interface.TelescopeAxes, ByVal Rate As Double) Implements ASCOM.Interface.ITelescope.MoveAxis
        Throw New MethodNotImplementedException("MoveAxis")
    End Sub

    Public ReadOnly Property Name() As String Implements ASCOM.Interface.ITelescope.Name
        Get
            ' A fixed name; it does not depend on the connected device.
            Return "USB_Guider"
        End Get
    End Property

    Public Sub Park() Implements ASCOM.Interface.ITelescope.Park
        Throw New MethodNotImplementedException("Park")
    End Sub

    ''' <summary>
    ''' Translates an ASCOM guide request into one HID output report: byte 1 is a direction command
    ''' code, bytes 2 and 3 are the scaled duration in milliseconds, high byte first. It then blocks
    ''' until the guider echoes the acknowledgement code. Reversal and strength are read from the
    ''' profile under ID on every call, so a value changed in the profile applies from the next
    ''' pulse without reconnecting.
    ''' </summary>
    Public Sub PulseGuide(ByVal Direction As ASCOM.Interface.GuideDirections, ByVal Duration As Integer) Implements ASCOM.Interface.ITelescope.PulseGuide

        'Declare profile instance
        Dim P As New ASCOM.Helper.Profile()

        'Declare variable to hold the unadjusted duration value
        Dim nUnadjustedDuration As Integer

        'Declare variables to hold DurationA & B correction factors
        Dim DurationAFactor As Single = 1.0!
        ' Factor A scales East/West (RA) pulses and factor B scales North/South (Dec) pulses; both
        ' stay 1.0 when the profile holds no value.
        Dim DurationBFactor As Single = 1.0!

        ' Declare Aggression Factor Strings
        Dim ProfileRAAggAfterConversion As String = ""
        Dim ProfileDecAggAfterConversion As String = ""
        Dim DurationFactorString As String = ""

        ' Default Axis reversal to no reversal
        Dim RAAxisRev As Integer
        ' A reversal flag is 1 only when the profile holds exactly "1"; an absent or any other
        ' value leaves that axis unreversed.
        Dim DecAxisRev As Integer

        ' Get the profile RA Axis Reversal value and test for 1 before setting the numeric equivalent
        If P.GetValue(ID, "RARev", "") = "1" Then
            RAAxisRev = 1
        Else
            RAAxisRev = 0
        End If

        ' As above but for Dec Axis
        If P.GetValue(ID, "DECRev", "") = "1" Then
            DecAxisRev = 1
        Else
            DecAxisRev = 0
        End If


        ProfileRAAggAfterConversion = P.GetValue(ID, "RAAgg", "")
        ProfileDecAggAfterConversion = P.GetValue(ID, "DECAgg", "")

        ' Stored strength values are in tenths. "10" leaves pulses unchanged, "15" gives 1.5
        ' and "5" gives 0.5. Where nothing is stored yet, the factor stays 1.0. Val reads only a
        ' leading number and returns 0 for text it cannot read, which makes every pulse on that
        ' axis 0 ms long.
        If ProfileRAAggAfterConversion <> "" Then DurationAFactor = Val(ProfileRAAggAfterConversion) / 10
        If ProfileDecAggAfterConversion <> "" Then DurationBFactor = Val(ProfileDecAggAfterConversion) / 10

        ' Set the text characters that will be passed to the Guider firmware
        Dim CommandTypeString As String = ""

        ' Assigning the Single product back to the Integer Duration rounds it to the nearest whole
        ' millisecond. Example: 250 ms North with DECAgg "15" gives 250 * 1.5 = 375 ms, and
        ' DurationFactorString becomes "1.5".
        If Direction = GuideDirections.guideSouth Or Direction = GuideDirections.guideNorth Then     'adjust Dec or RA duration
            nUnadjustedDuration = Duration
            Duration = Duration * DurationBFactor       'adjust Duration using correction factor
            DurationFactorString = Format(DurationBFactor, "0.0")
        Else
            ' East and West take the RA factor A; the unscaled value is kept only for the debug
            ' line.
            nUnadjustedDuration = Duration
            Duration = Duration * DurationAFactor       'adjust Duration using correction factor
            DurationFactorString = Format(DurationAFactor, "0.0")
        End If

        'Setup data packet
        Dim ReturnReport As HIDLibrary.HidDeviceData
        ' Sized to the device's output report length; the unused trailing bytes stay zero.
        Dim OutReport(HidDevice.Capabilities.OutputReportByteLength - 1) As Byte
        Dim EndByte As Byte
        Dim MidByte As Byte


        ' Create Pulse Guide command bytes for GN, GS, GE, GW and set command type
        ' Changes made below to introduce Axis reversal
        MidByte = Int(Duration / 256)
        EndByte = Duration - (MidByte * 256)
        ' A reversed axis swaps the command code and the debug label for the opposite direction,
        ' e.g. North with DECRev "1" sends the South code. There is no Case Else, so an
        ' unrecognised direction leaves byte 1 at zero.
        Select Case Direction
            Case GuideDirections.guideNorth
                If DecAxisRev = 1 Then
                    OutReport(1) = &HD2
                    CommandTypeString = "South"
                Else
                    OutReport(1) = &HC8
                    CommandTypeString = "North"
                End If
            Case GuideDirections.guideSouth
                If DecAxisRev = 1 Then
                    OutReport(1) = &HC8
                    CommandTypeString = "North"
                Else
                    OutReport(1) = &HD2
                    CommandTypeString = "South"
                End If
            Case GuideDirections.guideEast
                If RAAxisRev = 1 Then
                    OutReport(1) = &HE6
                    CommandTypeString = "West"
                Else
                    OutReport(1) = &HDC
                    CommandTypeString = "East"
                End If
            Case GuideDirections.guideWest
                If RAAxisRev = 1 Then
                    OutReport(1) = &HDC
                    CommandTypeString = "East"
                Else
                    OutReport(1) = &HE6
                    CommandTypeString = "West"
                End If
        End Select
        ' High byte first: 375 ms is sent as bytes 2 = 1 and 3 = 119.
        OutReport(2) = MidByte
        OutReport(3) = EndByte

        'Ensure debug form is clear to avoid spurious lines
        If DebugMode = True Then
            ' Example debug output: "PulseGuide: East 300ms" followed by " (200 * 1.5 )" when the
            ' factor is not 1.0; a factor of exactly 1.0 ends the line without the breakdown.
            formdebug.txtDebug.Text = (formdebug.txtDebug.Text & "PulseGuide: " & CommandTypeString & " " & Duration.ToString & "ms ")
            If DurationFactorString = "1.0" Then
                formdebug.txtDebug.Text = (formdebug.txtDebug.Text & vbCrLf)
            Else
                formdebug.txtDebug.Text = (formdebug.txtDebug.Text & " (" & nUnadjustedDuration.ToString & " * " & DurationFactorString & " )" & vbCrLf)
            End If

        End If


        'Send the PulseGuide command packet
        HidDevice.Write(OutReport)

        'Read return packet until Command Acknowledged code is received
        ReturnReport = HidDevice.Read()
        ' Reports whose byte 1 is not &HC7 are read and discarded. If the first read already
        ' carries the code, no second read is made. PulseGuide returns only once the
        ' acknowledgement arrives, so the caller is held until then.
        Do Until ReturnReport.Data(1) = &HC7
            ReturnReport = HidDevice.Read()
        Loop

        'Write update to debug form 
        If DebugMode = True Then
            formdebug.txtDebug.Text = (formdebug.txtDebug.Text & "Command Acknowledged by USB Guider" & vbCrLf)
        End If

        ReturnReport.Data(1) = 0  ' to prepare for next output report we clear this field

        ' Reset debug form scroll and focus
        If DebugMode = True Then
            ' Same caret reset as in IsPulseGuiding, so the latest line stays in view.
            formdebug.txtDebug.SelectionLength = 0
            formdebug.txtDebug.SelectionStart = formdebug.txtDebug.Text.Length
            formdebug.txtDebug.ScrollToCaret()
        End If


    End Sub


    Public ReadOnly Property RightAscension() As Double Implements ASCOM.Interface.ITelescope.RightAscension
        Get
            Throw New PropertyNotImplementedException("RightAscension", False)
        End Get
    End Property

    Public Property RightAscensionRate() As Double Implements ASCOM.Interface.ITelescope.RightAscensionRate
        Get
            Throw New PropertyNotImplementedException("RightAscensionRate", False)
        End Get
        Set(ByVal Value As Double)
            Throw New PropertyNotImplementedException("RightAscensionRate", True)
        End Set
    End Property

    Public Sub SetPark() Implements ASCOM.Interface.ITelescope.SetPark
        Throw New MethodNotImplementedException("SetPark")
    End Sub

    ''' <summary>
    ''' Shows the setup form modally; nothing is read back from it here, and PulseGuide picks up the
    ''' profile values on its next call.
    ''' </summary>
    Public Sub SetupDialog() Implements ASCOM.Interface.ITelescope.SetupDialog
        Dim F = New SetupDialogForm
        F.ShowDialog()
        Return
    End Sub

    Public Property SideOfPier() As ASCOM.Interface.PierSide Implements ASCOM.Interface.ITelescope.SideOfPier
        Get
            Throw New PropertyNotImplementedException("SideOfPier", False)
        End Get
        Set(ByVal Value As ASCOM.Interface.PierSide)
            Throw New PropertyNotImplementedException("SideOfPier", True)
        End Set
    End Property

    Public ReadOnly Property SiderealTime() As Double Implements ASCOM.Interface.ITelescope.SiderealTime
        Get
            Throw New PropertyNotImplementedException("SiderealTime", False)
        End Get
    End Property

    Public Property SiteElevation() As Double Implements ASCOM.Interface.ITelescope.SiteElevation
        Get
            Throw New PropertyNotImplementedException("SiteElevation", False)
        End Get
        Set(ByVal value As Double)
            Throw New PropertyNotImplementedException("SiteElevation", True)
        End Set
    End Property

    Public Property SiteLatitude() As Double Implements ASCOM.Interface.ITelescope.SiteLatitude
        Get
            Throw New PropertyNotImplementedException("SiteLatitude", False)
        End Get
        Set(ByVal value As Double)
            Throw New PropertyNotImplementedException("SiteLatitude", True)
        End Set
    End Property

    Public Property SiteLongitude() As Double Implements ASCOM.Interface.ITelescope.SiteLongitude
        Get
            Throw New PropertyNotImplementedException("SiteLongitude", False)
        End Get
        Set(ByVal value As Double)
            Throw New PropertyNotImplementedException("SiteLongitude", True)
        End Set
    End Property

    Public Property SlewSettleTime() As Short Implements ASCOM.Interface.ITelescope.SlewSettleTime
        Get
            Throw New PropertyNotImplementedException("SlewSettleTime", False)
        End Get
        Set(ByVal value As Short)
            Throw New PropertyNotImplementedException("SlewSettleTime", True)
        End Set
    End Property

    Public Sub SlewToAltAz(ByVal Azimuth As Double, ByVal Altitude As Double) Implements ASCOM.Interface.ITelescope.SlewToAltAz
        Throw New MethodNotImplementedException("SlewToAltAz")
    End Sub

    Public Sub SlewToAltAzAsync(ByVal Azimuth As Double, ByVal Altitude As Double) Implements ASCOM.Interface.ITelescope.SlewToAltAzAsync
        Throw New MethodNotImplementedException("SlewToAltAzAsync")
    End Sub

    Public Sub SlewToCoordinates(ByVal RightAscension As Double, ByVal Declination As Double) Implements ASCOM.Interface.ITelescope.SlewToCoordinates
        Throw New MethodNotImplementedException("SlewToCoordinates")
    End Sub

    Public Sub SlewToCoordinatesAsync(ByVal RightAscension As Double, ByVal Declination As Double) Implements ASCOM.Interface.ITelescope.SlewToCoordinatesAsync
        Throw New MethodNotImplementedException("SlewToCoordinatesAsync")
    End Sub

    Public Sub SlewToTarget() Implements ASCOM.Interface.ITelescope.SlewToTarget
        Throw New MethodNotImplementedException("SlewToTarget")
    End Sub

    Public Sub SlewToTargetAsync() Implements ASCOM.Interface.ITelescope.SlewToTargetAsync
        Throw New MethodNotImplementedException("SlewToTargetAsync")
    End Sub

    ''' <summary>
    ''' Always False, consistent with every slew method throwing.
    ''' </summary>
    Public ReadOnly Property Slewing() As Boolean Implements ASCOM.Interface.ITelescope.Slewing
        Get
            Return False
        End Get
    End Property

    Public Sub SyncToAltAz(ByVal Azimuth As Double, ByVal Altitude As Double) Implements ASCOM.Interface.ITelescope.SyncToAltAz
        Throw New MethodNotImplementedException("SyncToAltAz")
    End Sub

    Public Sub SyncToCoordinates(ByVal RightAscension As Double, ByVal Declination As Double) Implements ASCOM.Interface.ITelescope.SyncToCoordinates
        Throw New MethodNotImplementedException("SyncToCoordinates")
    End Sub

    Public Sub SyncToTarget() Implements ASCOM.Interface.ITelescope.SyncToTarget
        Throw New MethodNotImplementedException("SyncToTarget")
    End Sub


    Public Property TargetDeclination() As Double Implements ASCOM.Interface.ITelescope.TargetDeclination
        Get
            Throw New PropertyNotImplementedException("TargetDeclination", False)
        End Get
        Set(ByVal value As Double)
            Throw New PropertyNotImplementedException("TargetDeclination", True)
        End Set
    End Property

    Public Property TargetRightAscension() As Double Implements ASCOM.Interface.ITelescope.TargetRightAscension
        Get
            Throw New PropertyNotImplementedException("TargetRightAscension", False)
        End Get
        Set(ByVal value As Double)
            Throw New PropertyNotImplementedException("TargetRightAscension", True)
        End Set
    End Property

    Public Property Tracking() As Boolean Implements ASCOM.Interface.ITelescope.Tracking
        Get
            Throw New PropertyNotImplementedException("Tracking", False)
        End Get
        Set(ByVal value As Boolean)
            Throw New PropertyNotImplementedException("Tracking", True)
        End Set
    End Property

    Public Property TrackingRate() As ASCOM.Interface.DriveRates Implements ASCOM.Interface.ITelescope.TrackingRate
        Get
            Throw New PropertyNotImplementedException("TrackingRate", False)
        End Get
        Set(ByVal value As ASCOM.Interface.DriveRates)
            Throw New PropertyNotImplementedException("TrackingRate", True)
        End Set
    End Property

    ''' <summary>
    ''' Returns the single TrackingRates instance built in the constructor, which lists only
    ''' sidereal.
    ''' </summary>
    Public ReadOnly Property TrackingRates() As ASCOM.Interface.ITrackingRates Implements ASCOM.Interface.ITelescope.TrackingRates
        Get
            Return m_TrackingRates
        End Get
    End Property

    Public Property UTCDate() As Date Implements ASCOM.Interface.ITelescope.UTCDate
        Get
            Throw New PropertyNotImplementedException("UTCDate", False)
        End Get
        Set(ByVal value As Date)
            Throw New PropertyNotImplementedException("UTCDate", True)
        End Set
    End Property

    Public Sub Unpark() Implements ASCOM.Interface.ITelescope.Unpark
        Throw New MethodNotImplementedException("Unpark")
    End Sub

#End Region


    ''' <summary>
    ''' Upper bound 2, so three slots, one per axis, filled in the constructor and indexed by the
    ''' AxisRates function.
    ''' </summary>
    Private m_AxisRates(2) As AxisRates

    Private m_TrackingRates As TrackingRates

End Class

''' <summary>
''' A minimum/maximum rate pair exposed through IRate. The Friend constructor limits creation to
''' this assembly, while the public setters let callers overwrite either bound; no ordering between
''' the two is enforced.
''' </summary>
<Guid("cfeeb57b-6a74-4f6b-ad4c-9bb17da3d07c")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class Rate
    Implements ASCOM.Interface.IRate

    Private m_dMaximum As Double = 0.0
    Private m_dMinimum As Double = 0.0

    Friend Sub New(ByVal Minimum As Double, ByVal Maximum As Double)
        m_dMaximum = Maximum
        m_dMinimum = Minimum
    End Sub

    Public Property Maximum() As Double Implements ASCOM.Interface.IRate.Maximum
        Get
            Return m_dMaximum
        End Get
        Set(ByVal value As Double)
            m_dMaximum = value
        End Set
    End Property

    Public Property Minimum() As Double Implements ASCOM.Interface.IRate.Minimum
        Get
            Return m_dMinimum
        End Get
        Set(ByVal value As Double)
            m_dMinimum = value
        End Set
    End Property

End Class

''' <summary>
''' The rate list for one axis, exposed through IAxisRates with 1-based indexing and plain
''' enumeration over the backing array.
''' </summary>
<Guid("dc312a53-f57d-435c-8e0b-84638a9109d6")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class AxisRates
    Implements IAxisRates
    Implements System.Collections.IEnumerable


    Private m_Axis As ASCOM.Interface.TelescopeAxes
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so Count returns 0 and enumeration yields
    ''' nothing instead of throwing.
    ''' </summary>
    Private m_Rates() As Rate = New Rate() {}
    Friend Sub New(ByVal Axis As ASCOM.Interface.TelescopeAxes)
        m_Axis = Axis

        ' Every branch is empty, so each axis keeps the empty list from the field initializer:
        ' Count is 0 and any Item index is out of range.
        Select Case Axis
            Case TelescopeAxes.axisPrimary
            Case TelescopeAxes.axisSecondary
            Case TelescopeAxes.axisTertiary

        End Select
    End Sub


    Public ReadOnly Property Count() As Integer Implements ASCOM.Interface.IAxisRates.Count
        Get
            Return m_Rates.Length
        End Get
    End Property


    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator, ASCOM.Interface.IAxisRates.GetEnumerator
        Return m_Rates.GetEnumerator
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As ASCOM.Interface.IRate Implements IAxisRates.Item
        Get
            ' ASCOM collections are 1-based, so Item(1) reads array slot 0; Index 0 or below, or
            ' above Count, throws IndexOutOfRangeException.
            Return m_Rates(Index - 1)
        End Get
    End Property
End Class


''' <summary>
''' The list of tracking rates a client may choose from, with the same 1-based indexing as
''' AxisRates; the constructor fills it with sidereal only.
''' </summary>
<Guid("329d360b-aba7-4047-95d7-70c8604bfd3f")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class TrackingRates
    Implements ASCOM.Interface.ITrackingRates
    Implements System.Collections.IEnumerable


    Private m_TrackingRates() As ASCOM.Interface.DriveRates = New ASCOM.Interface.DriveRates() {}

    Friend Sub New()
        ' ReDim with upper bound 0 makes a one-element array, so Count is 1 and Item(1) returns
        ' driveSidereal.
        ReDim m_TrackingRates(0)
        m_TrackingRates(0) = DriveRates.driveSidereal
    End Sub

    Public ReadOnly Property Count() As Integer Implements ITrackingRates.Count
        Get
            Return m_TrackingRates.Length
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As ASCOM.Interface.DriveRates Implements ITrackingRates.Item
        Get
            ' Index is 1-based: Item(1) is slot 0, and any other index throws
            ' IndexOutOfRangeException for this one-entry list.
            Return m_TrackingRates(Index - 1)
        End Get
    End Property

    ''' <summary>
    ''' Enumerates the backing array directly, yielding the DriveRates values in slot order.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator, ASCOM.Interface.ITrackingRates.GetEnumerator
        Return m_TrackingRates.GetEnumerator
    End Function


End Class
