''' <summary>
''' Form class whose lblWaitMessage label Wait fills and shows.
''' </summary>
Public Class frmWait

End Class
