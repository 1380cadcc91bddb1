''' <summary>
''' Empty form class; it adds no code of its own.
''' </summary>
Public Class frmWelcome

End Class
