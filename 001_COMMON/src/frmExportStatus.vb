''' <summary>
''' Declares a class whose body adds no members of its own.
''' </summary>
Public Class frmExportStatus

End Class
