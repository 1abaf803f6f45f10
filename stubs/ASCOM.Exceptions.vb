' Stand-in for the ASCOM platform's ASCOM.Exceptions assembly: the not-implemented exceptions that
' the driver throws, whose messages name the member.

Namespace ASCOM.Exceptions

    Public Class MethodNotImplementedException
        Inherits Exception

        Public Sub New(ByVal method As String)
            MyBase.New("Method " & method & " is not implemented in this driver.")
        End Sub
    End Class

    Public Class PropertyNotImplementedException
        Inherits Exception

        Public Sub New(ByVal [property] As String, ByVal accessorSet As Boolean)
            MyBase.New("Property " & If(accessorSet, "write ", "read ") & [property] & " is not implemented in this driver.")
        End Sub
    End Class

End Namespace
