' Stand-in for the ASCOM platform's ASCOM.Helper.Profile, the store in which drivers are registered
' and keep their settings. It keeps them in a plain text file in the user's application-data folder
' (ASCOM/Profile.txt), one value a line: device type, driver ID, subkey, name and value, separated
' by tabs.

Namespace ASCOM.Helper

    Public Class Profile

        Private Shared ReadOnly FilePath As String = IO.Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ASCOM", "Profile.txt")

        Public Property DeviceTypeV As String = "Telescope"

        ' The description is kept as the driver's value of the empty name.
        Public Sub Register(ByVal DriverID As String, ByVal Description As String)
            WriteValue(DriverID, "", Description, "")
        End Sub

        ' Removes the driver with all its values.
        Public Sub Unregister(ByVal DriverID As String)
            Save(Load().Where(Function(v) v(0) <> DeviceTypeV OrElse v(1) <> DriverID))
        End Sub

        ' Answers "" where nothing is stored.
        Public Function GetValue(ByVal DriverID As String, ByVal Name As String, ByVal SubKey As String) As String
            Dim Found = Load().FirstOrDefault(Function(v) Matches(v, DriverID, Name, SubKey))
            Return If(Found Is Nothing, "", Found(4))
        End Function

        Public Sub WriteValue(ByVal DriverID As String, ByVal Name As String, ByVal Value As String, ByVal SubKey As String)
            Dim Values = Load().Where(Function(v) Not Matches(v, DriverID, Name, SubKey)).ToList()
            Values.Add({DeviceTypeV, DriverID, SubKey, Name, Value})
            Save(Values)
        End Sub

        Private Function Matches(ByVal v As String(), ByVal DriverID As String, ByVal Name As String, ByVal SubKey As String) As Boolean
            Return v(0) = DeviceTypeV AndAlso v(1) = DriverID AndAlso v(2) = SubKey AndAlso v(3) = Name
        End Function

        Private Shared Function Load() As List(Of String())
            If Not IO.File.Exists(FilePath) Then Return New List(Of String())
            Return IO.File.ReadAllLines(FilePath).Select(Function(l) l.Split(ControlChars.Tab)).ToList()
        End Function

        Private Shared Sub Save(ByVal Values As IEnumerable(Of String()))
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FilePath))
            IO.File.WriteAllLines(FilePath, Values.Select(Function(v) String.Join(ControlChars.Tab, v)))
        End Sub

    End Class

End Namespace
