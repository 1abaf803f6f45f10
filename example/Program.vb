''' <summary>
''' Plays the host's part for the driver: what regasm does at install and uninstall, what the
''' ASCOM Chooser's Properties button does, and what a guiding program does.
''' </summary>
Module Program

    Sub Main(ByVal args As String())
        Try
            Select Case If(args.Length > 0, args(0), "")
                Case "register"
                    Telescope.RegisterASCOM(GetType(Telescope))
                Case "unregister"
                    Telescope.UnregisterASCOM(GetType(Telescope))
                Case "setup"
                    Dim T As New Telescope()
                    T.SetupDialog()
                Case "guide"
                    Guide(args)
                Case Else
                    Console.WriteLine("usage: Example register | unregister | setup | guide DIRECTION MS [DIRECTION MS ...]")
            End Select
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ' Creates the driver by its ProgID, connects, sends each pulse and waits until it has run.
    Private Sub Guide(ByVal args As String())
        Dim Scope = CreateObject("ASCOM.USB_Guider.Telescope")
        Scope.Connected = True
        For i = 1 To args.Length - 2 Step 2
            Scope.PulseGuide([Enum].Parse(GetType(ASCOM.Interface.GuideDirections), "guide" & args(i), True), CInt(args(i + 1)))
            Console.WriteLine("IsPulseGuiding: " & Scope.IsPulseGuiding)
            Do While Scope.IsPulseGuiding
                Threading.Thread.Sleep(50)
            Loop
        Next
        Scope.Connected = False
    End Sub

End Module
