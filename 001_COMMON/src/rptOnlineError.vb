' Constructing an instance runs InitializeComponent before the new object is returned to the
' caller.
Partial Public Class rptOnlineError

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
