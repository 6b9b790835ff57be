''' <summary>
''' Layout is in the designer file; tbMessage is Friend and never grows.
''' </summary>
Partial Public Class rptInstructions

End Class
