''' <summary>
''' frmmain fills pMappings with a row per field of the title; OK and Cancel close it.
''' </summary>
Public Class frmEditMappings

End Class
