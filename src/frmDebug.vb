''' <summary>
''' Debug window that Telescope shows on connect when its debug constant is True and fills with
''' each command it sends.
''' </summary>
Public Class frmDebug

End Class
