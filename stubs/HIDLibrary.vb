' Stand-in for HIDLibrary, the USB HID access library. This machine has no HID devices, so the only
' device attached is a stand-in for the USB Guider (vendor 1240, product 64455). It answers as the
' driver expects of the guider's firmware and writes each pulse it takes to standard output.

Namespace HIDLibrary

    Public Class HidDevices

        ' The stand-in guider is attached from the start; only a test detaches it.
        Public Shared GuiderAttached As Boolean = True

        Public Shared Function Enumerate(ByVal vendorId As Integer, ByVal productId As Integer) As HidDevice()
            If GuiderAttached AndAlso vendorId = 1240 AndAlso productId = 64455 Then
                Return {New HidDevice()}
            End If
            Return New HidDevice() {}
        End Function

    End Class

    Public Class HidDeviceCapabilities
        ' Report id in byte 0, then 64 bytes of data.
        Public ReadOnly Property OutputReportByteLength As Short = 65
    End Class

    Public Class HidDeviceData
        Public ReadOnly Property Data As Byte()

        Public Sub New(ByVal data As Byte())
            Me.Data = data
        End Sub
    End Class

    ''' <summary>
    ''' The stand-in guider. Byte 1 of an output report is the command: a pulse (&amp;HC8 North,
    ''' &amp;HD2 South, &amp;HDC East, &amp;HE6 West, with the duration in ms in bytes 2 and 3) is
    ''' answered with &amp;HC7; &amp;HB4 is answered with &amp;HB3 while a pulse runs, else 0.
    ''' </summary>
    Public Class HidDevice

        Private Shared ReadOnly Pulses As New Dictionary(Of Byte, String) From {
            {&HC8, "North"}, {&HD2, "South"}, {&HDC, "East"}, {&HE6, "West"}}

        Public ReadOnly Property Capabilities As New HidDeviceCapabilities
        Private ReadOnly Replies As New Queue(Of Byte())
        Private PulseEnd As Date = Date.MinValue

        ' The stand-in has no handle to open or close.
        Public Sub OpenDevice()
        End Sub

        Public Sub CloseDevice()
        End Sub

        Public Function Write(ByVal data As Byte()) As Boolean
            Dim Reply(Capabilities.OutputReportByteLength - 1) As Byte
            If Pulses.ContainsKey(data(1)) Then
                Dim Ms As Integer = data(2) * 256 + data(3)
                PulseEnd = Date.Now.AddMilliseconds(Ms)
                Console.WriteLine("USB Guider stand-in: " & Pulses(data(1)) & " " & Ms & " ms")
                Reply(1) = &HC7
            ElseIf data(1) = &HB4 AndAlso Date.Now < PulseEnd Then
                Reply(1) = &HB3
            End If
            Replies.Enqueue(Reply)
            Return True
        End Function

        ' With nothing to answer, the guider sends an empty report.
        Public Function Read() As HidDeviceData
            Return New HidDeviceData(If(Replies.Count > 0, Replies.Dequeue(), New Byte(Capabilities.OutputReportByteLength - 1) {}))
        End Function

    End Class

End Namespace
