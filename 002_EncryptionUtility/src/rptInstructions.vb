''' <summary>
''' Layout is in the designer file; tbMessage is Friend and never grows.
''' </summary>
Public Class rptInstructions

End Class
