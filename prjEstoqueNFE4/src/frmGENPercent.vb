''' <summary>
''' A form class whose shown body declares no members.
''' </summary>
Public Class frmGENPercent

End Class
